' Stand-in for ComponentOne's C1.Win.C1FlexGrid (see README, "Stand-ins"): the grid's rows.
' Written from the callers; only the members part 001 uses.

''' <summary>
''' One row in grid numbering: row 0 is the header row, row k (k ≥ 1) is item k-1 of the data
''' source.
''' </summary>
Public NotInheritable Class Row

    Private mGrid As DataGridView
    Private mIndex As Integer

    Friend Sub New(ByVal grid As DataGridView, ByVal index As Integer)
        If index < 0 OrElse index > grid.Rows.Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
        mGrid = grid
        mIndex = index
    End Sub

    ''' <summary>The bound item of a data row; Nothing on the header row.</summary>
    Public ReadOnly Property DataSource() As Object
        Get
            If mIndex < RowCollection.FixedRows Then Return Nothing
            Return mGrid.Rows(mIndex - RowCollection.FixedRows).DataBoundItem
        End Get
    End Property

    ''' <summary>
    ''' The row's style (Nothing: the grid's own look). It lasts until the data source is reset,
    ''' which makes the rows again.
    ''' </summary>
    Public Property Style() As CellStyle
        Get
            If mIndex < RowCollection.FixedRows Then Return Nothing
            Return TryCast(mGrid.Rows(mIndex - RowCollection.FixedRows).Tag, CellStyle)
        End Get
        Set(ByVal value As CellStyle)
            If mIndex < RowCollection.FixedRows Then
                mGrid.ColumnHeadersDefaultCellStyle = If(value Is Nothing, New DataGridViewCellStyle, value.GridStyle)
                Return
            End If
            Dim r As DataGridViewRow = mGrid.Rows(mIndex - RowCollection.FixedRows)
            ' Set only on a change: OwnerDrawCell handlers set the style while the row paints,
            ' and each change repaints the row.
            If r.Tag Is value Then Return
            r.Tag = value
            r.DefaultCellStyle = If(value Is Nothing, Nothing, value.GridStyle)
        End Set
    End Property

End Class

''' <summary>The grid's rows: the header row (0) followed by one row per data item.</summary>
Public NotInheritable Class RowCollection

    ''' <summary>Number of header rows before the data rows.</summary>
    Friend Const FixedRows As Integer = 1

    Private mGrid As DataGridView

    Friend Sub New(ByVal grid As DataGridView)
        mGrid = grid
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Row
        Get
            Return New Row(mGrid, index)
        End Get
    End Property

    ''' <summary>Number of header rows (1): the first data row is Fixed.</summary>
    Public ReadOnly Property Fixed() As Integer
        Get
            Return FixedRows
        End Get
    End Property

    ''' <summary>
    ''' Header row plus data rows. A bound grid has one data row per item, so setting it only
    ''' changes an unbound grid that has columns.
    ''' </summary>
    Public Property Count() As Integer
        Get
            Return FixedRows + mGrid.Rows.Count
        End Get
        Set(ByVal value As Integer)
            If mGrid.DataSource Is Nothing AndAlso mGrid.Columns.Count > 0 Then
                mGrid.RowCount = Math.Max(0, value - FixedRows)
            End If
        End Set
    End Property

    ''' <summary>Height of the data rows in pixels.</summary>
    Public Property DefaultSize() As Integer
        Get
            Return mGrid.RowTemplate.Height
        End Get
        Set(ByVal value As Integer)
            ' Never lower than the text needs: the grid's font may be taller than C1's default.
            value = Math.Max(value, mGrid.Font.Height + 6)
            mGrid.RowTemplate.Height = value
            For Each r As DataGridViewRow In mGrid.Rows
                r.Height = value
            Next
        End Set
    End Property

End Class
