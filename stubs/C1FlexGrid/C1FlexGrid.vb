' Stand-in for ComponentOne's C1.Win.C1FlexGrid grid control (see README, "Stand-ins"), which no
' package registry serves. Written from part 001's callers; only the members
' they use. A UserControl hosting a DataGridView, so that Form.ActiveControl is the grid itself.
' Numbering as the callers expect: row 0 is the header row, data item k is row k+1; column 0 is
' the first column of the layout. The columns come from ColumnLayout, set through the form's
' .resx by ComponentResourceManager.ApplyResources ("<grid name>.ColumnLayout").
Imports System.ComponentModel

''' <summary>
''' A data-bound grid of whole-row selection. Columns (name, caption, bound property, width) come
''' from <see cref="ColumnLayout"/>, named styles from <see cref="StyleInfo"/>. Events:
''' BeforeSort/AfterSort on a header click (the handlers sort the data themselves), OwnerDrawCell
''' for every painted cell when DrawMode is OwnerDraw, SelChange when the selection changes.
''' </summary>
Public Class C1FlexGrid
    Inherits UserControl
    Implements ISupportInitialize

    Private WithEvents mGrid As GrigliaInterna
    Private mCols As ColumnCollection
    Private mRows As RowCollection
    Private mStyles As New CellStyleCollection

    Private mColumnLayout As String = String.Empty
    Private mStyleInfo As String = String.Empty
    Private mAllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
    Private mAllowResizing As AllowResizingEnum = AllowResizingEnum.Both
    Private mAllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
    Private mAutoResize As Boolean = True
    Private mDrawMode As DrawModeEnum = DrawModeEnum.Normal
    Private mExtendLastCol As Boolean
    Private mFocusRect As FocusRectEnum = FocusRectEnum.Light
    Private mKeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
    Private mKeyActionTab As KeyActionEnum = KeyActionEnum.None
    Private mSelectionMode As SelectionModeEnum = SelectionModeEnum.RowRange

    Private mSortCol As Integer = -1
    Private mSortOrder As SortFlags = SortFlags.None
    Private mInSelectionFix As Boolean

    Public Event BeforeSort As SortColEventHandler
    Public Event AfterSort As SortColEventHandler
    Public Event OwnerDrawCell As OwnerDrawCellEventHandler
    Public Event SelChange As EventHandler

#Region " Construction "

    Public Sub New()
        mGrid = New GrigliaInterna(Me)
        With mGrid
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = True
            .StandardTab = True
            .RowTemplate.Height = 18
        End With
        mCols = New ColumnCollection(mGrid)
        mRows = New RowCollection(mGrid)
        Controls.Add(mGrid)
    End Sub

#End Region

#Region " ISupportInitialize "

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        CType(mGrid, ISupportInitialize).BeginInit()
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        CType(mGrid, ISupportInitialize).EndInit()
    End Sub

#End Region

#Region " Layout and data "

    ''' <summary>
    ''' The columns, set through the form's .resx. Entries separated by "|", each
    ''' "Name;Caption;Property;Width": Name is what Cols(name) finds, Caption the header text,
    ''' Property the bound property of the data item (empty: an unbound column), Width in pixels
    ''' (optional). Example: "Status;Stato;Status;40|Name;Nome;Name;120". Setting a different
    ''' layout makes the columns again; settings made in code (ImageMap, DataMap...) stay with the
    ''' columns of the same name.
    ''' </summary>
    <Localizable(True)>
    Public Property ColumnLayout() As String
        Get
            Return mColumnLayout
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If value = mColumnLayout Then Return
            mColumnLayout = value
            CreaColonne()
        End Set
    End Property

    ''' <summary>Named styles (see <see cref="CellStyleCollection"/> for the format).</summary>
    Public Property StyleInfo() As String
        Get
            Return mStyleInfo
        End Get
        Set(ByVal value As String)
            mStyleInfo = If(value, String.Empty)
            mStyles.Load(mStyleInfo)
            mGrid.Invalidate()
        End Set
    End Property

    ''' <summary>The data: a BindingSource or any list; each item is one data row.</summary>
    Public Property DataSource() As Object
        Get
            Return mGrid.DataSource
        End Get
        Set(ByVal value As Object)
            mGrid.DataSource = value
        End Set
    End Property

    Public Property AutoGenerateColumns() As Boolean
        Get
            Return mGrid.AutoGenerateColumns
        End Get
        Set(ByVal value As Boolean)
            mGrid.AutoGenerateColumns = value
        End Set
    End Property

    Public ReadOnly Property Cols() As ColumnCollection
        Get
            Return mCols
        End Get
    End Property

    Public ReadOnly Property Rows() As RowCollection
        Get
            Return mRows
        End Get
    End Property

    Public ReadOnly Property Styles() As CellStyleCollection
        Get
            Return mStyles
        End Get
    End Property

    ''' <summary>The selected rows (grid numbering); not valid when no data row is selected.</summary>
    Public ReadOnly Property Selection() As CellRange
        Get
            Dim top As Integer = Integer.MaxValue
            Dim bottom As Integer = -1
            For Each r As DataGridViewRow In mGrid.SelectedRows
                top = Math.Min(top, r.Index)
                bottom = Math.Max(bottom, r.Index)
            Next
            If bottom < 0 Then Return New CellRange(-1, -1)
            Return New CellRange(top + RowCollection.FixedRows, bottom + RowCollection.FixedRows)
        End Get
    End Property

    Private Sub CreaColonne()
        Dim vecchie As New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)
        For Each c As DataGridViewColumn In mGrid.Columns
            vecchie(c.Name) = Column.Of(c)
        Next
        mGrid.Columns.Clear()
        For Each entry As String In mColumnLayout.Split("|"c)
            Dim fields() As String = entry.Split(";"c)
            Dim name As String = fields(0).Trim
            If name.Length = 0 Then Continue For
            Dim c As New DataGridViewTextBoxColumn
            c.Name = name
            c.HeaderText = If(fields.Length > 1, fields(1).Trim, name)
            If fields.Length > 2 Then c.DataPropertyName = fields(2).Trim
            Dim width As Integer
            If fields.Length > 3 AndAlso Integer.TryParse(fields(3).Trim, width) AndAlso width > 0 Then c.Width = width
            Dim col As New Column(c)
            Dim vecchia As Column = Nothing
            If vecchie.TryGetValue(name, vecchia) Then col.CopySettings(vecchia)
            c.Tag = col
            mGrid.Columns.Add(c)
        Next
        ApplicaModoColonne()
    End Sub

    ''' <summary>Sort mode of every column, and the last one filling the rest of the width when ExtendLastCol.</summary>
    Private Sub ApplicaModoColonne()
        Dim last As Integer = mGrid.Columns.Count - 1
        For Each c As DataGridViewColumn In mGrid.Columns
            c.SortMode = If(mAllowSorting = AllowSortingEnum.None, DataGridViewColumnSortMode.NotSortable, DataGridViewColumnSortMode.Programmatic)
            If c.Index = last AndAlso mExtendLastCol Then
                c.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ElseIf c.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then
                c.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            End If
        Next
    End Sub

    Private Sub mGrid_ColumnAdded(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles mGrid.ColumnAdded
        ' Columns that AutoGenerateColumns adds get their grid column here.
        Column.Of(e.Column)
        ApplicaModoColonne()
    End Sub

    Private Sub mGrid_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles mGrid.DataBindingComplete
        ' The columns fit their content and header; without data they keep the layout's widths.
        If Not mAutoResize OrElse mGrid.Rows.Count = 0 Then Return
        For Each c As DataGridViewColumn In mGrid.Columns
            If c.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then Continue For
            c.Width = Math.Max(c.GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCellsExceptHeader, True),
                               c.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True))
        Next
    End Sub

#End Region

#Region " Behaviour properties "

    Public Property AllowDragging() As AllowDraggingEnum
        Get
            Return mAllowDragging
        End Get
        Set(ByVal value As AllowDraggingEnum)
            mAllowDragging = value
            mGrid.AllowUserToOrderColumns = value <> AllowDraggingEnum.None
        End Set
    End Property

    ''' <summary>False makes every cell read-only; True leaves read-only only the columns of read-only properties.</summary>
    Public Property AllowEditing() As Boolean
        Get
            Return Not mGrid.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            mGrid.ReadOnly = Not value
        End Set
    End Property

    Public Property AllowResizing() As AllowResizingEnum
        Get
            Return mAllowResizing
        End Get
        Set(ByVal value As AllowResizingEnum)
            mAllowResizing = value
            mGrid.AllowUserToResizeColumns = value <> AllowResizingEnum.None
            mGrid.AllowUserToResizeRows = value <> AllowResizingEnum.None
        End Set
    End Property

    ''' <summary>None: a header click does nothing; otherwise it raises BeforeSort and AfterSort.</summary>
    Public Property AllowSorting() As AllowSortingEnum
        Get
            Return mAllowSorting
        End Get
        Set(ByVal value As AllowSortingEnum)
            mAllowSorting = value
            ApplicaModoColonne()
        End Set
    End Property

    ''' <summary>True: the columns fit their content each time the data is bound.</summary>
    Public Property AutoResize() As Boolean
        Get
            Return mAutoResize
        End Get
        Set(ByVal value As Boolean)
            mAutoResize = value
        End Set
    End Property

    Public Property DrawMode() As DrawModeEnum
        Get
            Return mDrawMode
        End Get
        Set(ByVal value As DrawModeEnum)
            mDrawMode = value
            mGrid.Invalidate()
        End Set
    End Property

    ''' <summary>True: the last column takes the width left over.</summary>
    Public Property ExtendLastCol() As Boolean
        Get
            Return mExtendLastCol
        End Get
        Set(ByVal value As Boolean)
            mExtendLastCol = value
            ApplicaModoColonne()
        End Set
    End Property

    Public Property FocusRect() As FocusRectEnum
        Get
            Return mFocusRect
        End Get
        Set(ByVal value As FocusRectEnum)
            mFocusRect = value
            mGrid.Invalidate()
        End Set
    End Property

    Public Property KeyActionEnter() As KeyActionEnum
        Get
            Return mKeyActionEnter
        End Get
        Set(ByVal value As KeyActionEnum)
            mKeyActionEnter = value
        End Set
    End Property

    Public Property KeyActionTab() As KeyActionEnum
        Get
            Return mKeyActionTab
        End Get
        Set(ByVal value As KeyActionEnum)
            mKeyActionTab = value
            mGrid.StandardTab = value = KeyActionEnum.None
        End Set
    End Property

    ''' <summary>Row: one row at a time; RowRange: a contiguous range of rows.</summary>
    Public Property SelectionMode() As SelectionModeEnum
        Get
            Return mSelectionMode
        End Get
        Set(ByVal value As SelectionModeEnum)
            mSelectionMode = value
            mGrid.MultiSelect = value = SelectionModeEnum.RowRange
        End Set
    End Property

    ''' <summary>The inner grid shows the same context menu.</summary>
    Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
        mGrid.ContextMenuStrip = ContextMenuStrip
        MyBase.OnContextMenuStripChanged(e)
    End Sub

#End Region

#Region " Sorting "

    ''' <summary>Shows the sort glyph of that direction on one column and clears it from the others.</summary>
    Public Sub ShowSortAt(ByVal order As SortFlags, ByVal col As Integer)
        For Each c As DataGridViewColumn In mGrid.Columns
            If c.SortMode = DataGridViewColumnSortMode.NotSortable Then Continue For
            If c.Index <> col OrElse order = SortFlags.None Then
                c.HeaderCell.SortGlyphDirection = SortOrder.None
            ElseIf (order And SortFlags.Descending) <> 0 Then
                c.HeaderCell.SortGlyphDirection = SortOrder.Descending
            Else
                c.HeaderCell.SortGlyphDirection = SortOrder.Ascending
            End If
        Next
    End Sub

    Private Sub mGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles mGrid.ColumnHeaderMouseClick
        If mAllowSorting = AllowSortingEnum.None OrElse e.Button <> MouseButtons.Left OrElse e.ColumnIndex < 0 Then Return
        ' A second click on the same column turns the order round.
        Dim order As SortFlags = SortFlags.Ascending
        If e.ColumnIndex = mSortCol AndAlso mSortOrder = SortFlags.Ascending Then order = SortFlags.Descending
        Dim args As New SortColEventArgs(e.ColumnIndex, order)
        RaiseEvent BeforeSort(Me, args)
        If args.Cancel Then Return
        mSortCol = e.ColumnIndex
        mSortOrder = order
        RaiseEvent AfterSort(Me, New SortColEventArgs(e.ColumnIndex, order))
    End Sub

#End Region

#Region " Painting "

    Private Sub mGrid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles mGrid.CellFormatting
        If e.ColumnIndex < 0 OrElse e.Value Is Nothing OrElse e.Value Is DBNull.Value Then Return
        Dim map As IDictionary = Column.Of(mGrid.Columns(e.ColumnIndex)).DataMap
        If map IsNot Nothing AndAlso map.Contains(e.Value) Then
            e.Value = Convert.ToString(map(e.Value))
            e.FormattingApplied = True
        End If
    End Sub

    Private Sub mGrid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles mGrid.CellPainting
        If e.ColumnIndex < 0 Then Return
        If mDrawMode = DrawModeEnum.OwnerDraw Then
            RaiseEvent OwnerDrawCell(Me, New OwnerDrawCellEventArgs(e.RowIndex + RowCollection.FixedRows, e.ColumnIndex))
        End If
        If e.RowIndex < 0 Then Return

        ' A style the handler has just given the row applies to this paint already.
        Dim style As CellStyle = TryCast(mGrid.Rows(e.RowIndex).Tag, CellStyle)
        If style IsNot Nothing Then style.ApplyTo(e.CellStyle)

        Dim col As Column = Column.Of(mGrid.Columns(e.ColumnIndex))
        Dim img As Image = col.ImageFor(e.Value)
        Dim cur As DataGridViewCell = mGrid.CurrentCell
        Dim heavy As Boolean = mFocusRect = FocusRectEnum.Heavy AndAlso mGrid.Focused AndAlso cur IsNot Nothing AndAlso
                               cur.RowIndex = e.RowIndex AndAlso cur.ColumnIndex = e.ColumnIndex
        If img Is Nothing AndAlso Not heavy Then Return

        Dim parts As DataGridViewPaintParts = e.PaintParts
        If heavy Then parts = parts And Not DataGridViewPaintParts.Focus
        If img IsNot Nothing AndAlso Not col.ImageAndText Then parts = parts And Not DataGridViewPaintParts.ContentForeground
        e.Paint(e.CellBounds, parts)
        If img IsNot Nothing Then
            ' ImageAlignEnum.CenterCenter: the image in the middle of the cell, shrunk to fit.
            Dim b As Rectangle = e.CellBounds
            Dim scale As Double = Math.Min(1.0, Math.Min((b.Width - 2) / Math.Max(1, img.Width), (b.Height - 2) / Math.Max(1, img.Height)))
            Dim w As Integer = CInt(img.Width * Math.Max(0.0, scale))
            Dim h As Integer = CInt(img.Height * Math.Max(0.0, scale))
            e.Graphics.DrawImage(img, b.X + (b.Width - w) \ 2, b.Y + (b.Height - h) \ 2, w, h)
        End If
        If heavy Then
            Dim r As Rectangle = e.CellBounds
            r.Width -= 2
            r.Height -= 2
            Using p As New Pen(e.CellStyle.SelectionForeColor, 2)
                e.Graphics.DrawRectangle(p, r.X + 1, r.Y + 1, r.Width - 1, r.Height - 1)
            End Using
        End If
        e.Handled = True
    End Sub

    ''' <summary>The Paint event of the grid is raised when the inner grid paints.</summary>
    Private Sub mGrid_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles mGrid.Paint
        OnPaint(e)
    End Sub

#End Region

#Region " Selection "

    Private Sub mGrid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mGrid.SelectionChanged
        If mInSelectionFix Then Return
        Dim sel As CellRange = Selection
        ' RowRange is contiguous: a Ctrl+click that leaves a gap selects the rows in between.
        If sel.IsValid AndAlso mSelectionMode = SelectionModeEnum.RowRange AndAlso
           mGrid.SelectedRows.Count <> sel.BottomRow - sel.TopRow + 1 Then
            mInSelectionFix = True
            Try
                For i As Integer = sel.TopRow To sel.BottomRow
                    mGrid.Rows(i - RowCollection.FixedRows).Selected = True
                Next
            Finally
                mInSelectionFix = False
            End Try
        End If
        ' Only a selection of data rows is reported: the handlers read the item of Selection.TopRow.
        If sel.IsValid Then RaiseEvent SelChange(Me, EventArgs.Empty)
    End Sub

#End Region

#Region " Inner grid "

    ''' <summary>The DataGridView inside, with Enter handled as KeyActionEnter says.</summary>
    Private NotInheritable Class GrigliaInterna
        Inherits DataGridView

        Private mOwner As C1FlexGrid

        Public Sub New(ByVal owner As C1FlexGrid)
            mOwner = owner
            DoubleBuffered = True
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter AndAlso GestisciInvio() Then Return True
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            If e.KeyData = Keys.Enter AndAlso GestisciInvio() Then Return True
            Return MyBase.ProcessDataGridViewKey(e)
        End Function

        ''' <summary>True when Enter has been dealt with here (KeyActionEnter None or MoveAcrossOut).</summary>
        Private Function GestisciInvio() As Boolean
            Select Case mOwner.KeyActionEnter
                Case KeyActionEnum.None
                    If IsCurrentCellInEditMode Then EndEdit()
                    Return True
                Case KeyActionEnum.MoveAcrossOut
                    If IsCurrentCellInEditMode Then EndEdit()
                    Return ProcessTabKey(Keys.Tab)
                Case Else
                    Return False
            End Select
        End Function

    End Class

#End Region

End Class
