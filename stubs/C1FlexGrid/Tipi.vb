' Stand-in for ComponentOne's C1.Win.C1FlexGrid (see README, "Stand-ins"): the enums, the cell
' range, the event arguments and the cell styles that part 001 uses. Namespace C1.Win.C1FlexGrid
' comes from the project's RootNamespace. Written from the callers; only the members they use.
Imports System.ComponentModel

#Region " Enums "

''' <summary>Whether the user may drag columns to a new position.</summary>
Public Enum AllowDraggingEnum
    None
    Columns
End Enum

''' <summary>Whether the user may resize columns and rows with the mouse.</summary>
Public Enum AllowResizingEnum
    None
    Both
End Enum

''' <summary>What a click on a column header does: nothing, or the BeforeSort/AfterSort pair.</summary>
Public Enum AllowSortingEnum
    None
    SingleColumn
End Enum

''' <summary>OwnerDraw raises OwnerDrawCell for every painted cell.</summary>
Public Enum DrawModeEnum
    Normal
    OwnerDraw
End Enum

''' <summary>Heavy draws a thick frame around the current cell while the grid has the focus.</summary>
Public Enum FocusRectEnum
    Light
    Heavy
End Enum

''' <summary>What Enter (KeyActionEnter) or Tab (KeyActionTab) does.</summary>
Public Enum KeyActionEnum
    ''' <summary>Enter: nothing (an edit is committed). Tab: the focus leaves the grid.</summary>
    None
    ''' <summary>To the cell below.</summary>
    MoveDown
    ''' <summary>To the next cell of the row, then the next row; after the last cell the focus leaves the grid.</summary>
    MoveAcrossOut
End Enum

''' <summary>Whole rows are selected: one (Row) or a contiguous range (RowRange).</summary>
Public Enum SelectionModeEnum
    Row
    RowRange
End Enum

''' <summary>Where a column's ImageMap image sits in the cell.</summary>
Public Enum ImageAlignEnum
    CenterCenter
End Enum

''' <summary>Sort direction of a column.</summary>
<Flags()>
Public Enum SortFlags
    None = 0
    Ascending = 1
    Descending = 2
End Enum

#End Region

#Region " CellRange "

''' <summary>
''' The selected rows, as grid row numbers (row 0 is the header row, so the first data row is 1).
''' </summary>
Public Structure CellRange

    Private mTopRow As Integer
    Private mBottomRow As Integer
    Private mValid As Boolean

    Friend Sub New(ByVal topRow As Integer, ByVal bottomRow As Integer)
        mTopRow = topRow
        mBottomRow = bottomRow
        mValid = topRow >= 1 AndAlso bottomRow >= topRow
    End Sub

    ''' <summary>True when at least one data row is selected.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return mValid
        End Get
    End Property

    ''' <summary>First selected row, or -1 when nothing is selected.</summary>
    Public ReadOnly Property TopRow() As Integer
        Get
            Return If(mValid, mTopRow, -1)
        End Get
    End Property

    ''' <summary>Last selected row, or -1 when nothing is selected.</summary>
    Public ReadOnly Property BottomRow() As Integer
        Get
            Return If(mValid, mBottomRow, -1)
        End Get
    End Property

End Structure

#End Region

#Region " Event arguments "

''' <summary>Arguments of BeforeSort and AfterSort.</summary>
Public Class SortColEventArgs
    Inherits EventArgs

    Private mCol As Integer
    Private mOrder As SortFlags
    Private mCancel As Boolean

    Public Sub New(ByVal col As Integer, ByVal order As SortFlags)
        mCol = col
        mOrder = order
    End Sub

    ''' <summary>The column whose header was clicked (0 = first column).</summary>
    Public ReadOnly Property Col() As Integer
        Get
            Return mCol
        End Get
    End Property

    ''' <summary>The direction asked for: Ascending, or Descending on a second click of the same column.</summary>
    Public ReadOnly Property Order() As SortFlags
        Get
            Return mOrder
        End Get
    End Property

    ''' <summary>Set in BeforeSort to stop the sort: AfterSort is then not raised.</summary>
    Public Property Cancel() As Boolean
        Get
            Return mCancel
        End Get
        Set(ByVal value As Boolean)
            mCancel = value
        End Set
    End Property

End Class

''' <summary>Arguments of OwnerDrawCell, in grid numbering (row 0 is the header row).</summary>
Public Class OwnerDrawCellEventArgs
    Inherits EventArgs

    Private mRow As Integer
    Private mCol As Integer

    Public Sub New(ByVal row As Integer, ByVal col As Integer)
        mRow = row
        mCol = col
    End Sub

    Public ReadOnly Property Row() As Integer
        Get
            Return mRow
        End Get
    End Property

    Public ReadOnly Property Col() As Integer
        Get
            Return mCol
        End Get
    End Property

End Class

Public Delegate Sub SortColEventHandler(ByVal sender As Object, ByVal e As SortColEventArgs)

Public Delegate Sub OwnerDrawCellEventHandler(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

#End Region

#Region " Styles "

''' <summary>
''' A named cell style: back colour, fore colour and font, each optional (an unset one is taken
''' from the grid). It is given to a row through Row.Style.
''' </summary>
Public NotInheritable Class CellStyle

    Private mName As String
    Private mGridStyle As New DataGridViewCellStyle

    Friend Sub New(ByVal name As String)
        mName = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property

    ''' <summary>The same settings as the DataGridView style that the rows using it share.</summary>
    Friend ReadOnly Property GridStyle() As DataGridViewCellStyle
        Get
            Return mGridStyle
        End Get
    End Property

    ''' <summary>
    ''' Reads the fields "BackColor;ForeColor;Font" of a StyleInfo entry; an empty field leaves
    ''' that setting unset.
    ''' </summary>
    Friend Sub Parse(ByVal fields() As String)
        If fields.Length > 0 AndAlso fields(0).Trim.Length > 0 Then mGridStyle.BackColor = ColorTranslator.FromHtml(fields(0).Trim)
        If fields.Length > 1 AndAlso fields(1).Trim.Length > 0 Then mGridStyle.ForeColor = ColorTranslator.FromHtml(fields(1).Trim)
        If fields.Length > 2 AndAlso fields(2).Trim.Length > 0 Then
            mGridStyle.Font = CType(TypeDescriptor.GetConverter(GetType(Font)).ConvertFromInvariantString(fields(2).Trim), Font)
        End If
    End Sub

    ''' <summary>Puts the settings this style has on a cell style about to be painted.</summary>
    Friend Sub ApplyTo(ByVal target As DataGridViewCellStyle)
        If Not mGridStyle.BackColor.IsEmpty Then target.BackColor = mGridStyle.BackColor
        If Not mGridStyle.ForeColor.IsEmpty Then target.ForeColor = mGridStyle.ForeColor
        If mGridStyle.Font IsNot Nothing Then target.Font = mGridStyle.Font
    End Sub

End Class

''' <summary>
''' The grid's named styles, read from StyleInfo. Format of StyleInfo: entries separated by "|",
''' each "Name;BackColor;ForeColor;Font" (colours as HTML names or #RRGGBB, the font as
''' FontConverter writes it, e.g. "Microsoft Sans Serif, 8.25pt, style=Bold"); empty fields are
''' left unset. Example: "New;#FFFFE0;Blue;".
''' </summary>
Public NotInheritable Class CellStyleCollection

    Private mStyles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' The style with that name. A name that StyleInfo does not define gets an empty style (the
    ''' grid's own look), kept for later calls.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
        Get
            Dim style As CellStyle = Nothing
            If Not mStyles.TryGetValue(name, style) Then
                style = New CellStyle(name)
                mStyles.Add(name, style)
            End If
            Return style
        End Get
    End Property

    ''' <summary>Replaces the styles with those of a StyleInfo string (Nothing: no styles).</summary>
    Friend Sub Load(ByVal styleInfo As String)
        mStyles.Clear()
        If String.IsNullOrEmpty(styleInfo) Then Return
        For Each entry As String In styleInfo.Split("|"c)
            Dim fields() As String = entry.Split(";"c)
            Dim name As String = fields(0).Trim
            If name.Length = 0 Then Continue For
            Dim style As New CellStyle(name)
            style.Parse(fields.Skip(1).ToArray)
            mStyles(name) = style
        Next
    End Sub

End Class

#End Region
