' Stand-in for ComponentOne's C1.Win.C1FlexGrid (see README, "Stand-ins"): the grid's columns.
' Written from the callers; only the members part 001 uses.

''' <summary>
''' One column of the grid, over a column of the inner DataGridView. Column 0 is the first
''' column of the layout (the grid has no fixed column).
''' </summary>
Public NotInheritable Class Column

    Private mColumn As DataGridViewColumn
    Private mImageMap As IDictionary
    Private mImageAndText As Boolean = True
    Private mImageAlign As ImageAlignEnum = ImageAlignEnum.CenterCenter
    Private mDataMap As IDictionary

    Friend Sub New(ByVal column As DataGridViewColumn)
        mColumn = column
    End Sub

    ''' <summary>The column object of the DataGridView that a grid column stands on; made on first use.</summary>
    Friend Shared Function [Of](ByVal column As DataGridViewColumn) As Column
        Dim c As Column = TryCast(column.Tag, Column)
        If c Is Nothing Then
            c = New Column(column)
            column.Tag = c
        End If
        Return c
    End Function

    Friend ReadOnly Property GridColumn() As DataGridViewColumn
        Get
            Return mColumn
        End Get
    End Property

    ''' <summary>The column's name in the layout (ColumnLayout).</summary>
    Public ReadOnly Property Name() As String
        Get
            Return mColumn.Name
        End Get
    End Property

    ''' <summary>Header text.</summary>
    Public Property Caption() As String
        Get
            Return mColumn.HeaderText
        End Get
        Set(ByVal value As String)
            mColumn.HeaderText = value
        End Set
    End Property

    ''' <summary>Width in pixels. The last column of a grid with ExtendLastCol keeps the width left over.</summary>
    Public Property Width() As Integer
        Get
            Return mColumn.Width
        End Get
        Set(ByVal value As Integer)
            If mColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then Return
            mColumn.Width = Math.Max(value, mColumn.MinimumWidth)
        End Set
    End Property

    ''' <summary>Cell value → Image drawn in the cell. Values not in the map are shown as text.</summary>
    Public Property ImageMap() As IDictionary
        Get
            Return mImageMap
        End Get
        Set(ByVal value As IDictionary)
            mImageMap = value
            mColumn.DataGridView?.InvalidateColumn(mColumn.Index)
        End Set
    End Property

    ''' <summary>False: a cell with an ImageMap image shows the image only; True: the text too.</summary>
    Public Property ImageAndText() As Boolean
        Get
            Return mImageAndText
        End Get
        Set(ByVal value As Boolean)
            mImageAndText = value
            mColumn.DataGridView?.InvalidateColumn(mColumn.Index)
        End Set
    End Property

    Public Property ImageAlign() As ImageAlignEnum
        Get
            Return mImageAlign
        End Get
        Set(ByVal value As ImageAlignEnum)
            mImageAlign = value
        End Set
    End Property

    ''' <summary>Cell value → text shown in its place. Values not in the map are shown as they are.</summary>
    Public Property DataMap() As IDictionary
        Get
            Return mDataMap
        End Get
        Set(ByVal value As IDictionary)
            mDataMap = value
            mColumn.DataGridView?.InvalidateColumn(mColumn.Index)
        End Set
    End Property

    ''' <summary>The ImageMap image for a cell value, or Nothing.</summary>
    Friend Function ImageFor(ByVal value As Object) As Image
        If mImageMap Is Nothing OrElse value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        If Not mImageMap.Contains(value) Then Return Nothing
        Return TryCast(mImageMap(value), Image)
    End Function

    ''' <summary>Takes over the settings made in code from the column this one replaces.</summary>
    Friend Sub CopySettings(ByVal other As Column)
        mImageMap = other.mImageMap
        mImageAndText = other.mImageAndText
        mImageAlign = other.mImageAlign
        mDataMap = other.mDataMap
    End Sub

End Class

''' <summary>The grid's columns, by position or by name.</summary>
Public NotInheritable Class ColumnCollection

    Private mGrid As DataGridView

    Friend Sub New(ByVal grid As DataGridView)
        mGrid = grid
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mGrid.Columns.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Column
        Get
            Return Column.Of(mGrid.Columns(index))
        End Get
    End Property

    ''' <summary>The column with that name, or Nothing when the layout has none.</summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Column
        Get
            If Not mGrid.Columns.Contains(name) Then Return Nothing
            Return Column.Of(mGrid.Columns(name))
        End Get
    End Property

End Class
