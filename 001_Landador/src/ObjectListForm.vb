' Shows one device's object list in a sortable grid, optionally filtered to managed objects, and
' turns managed objects into variables of that device. The constructor takes the device from its
' tree node. RestoreDataInControlli rebuilds the bound list from the device whenever the device or
' the filter changes, and ApplicaControlliPersonalizzabili then enables OK and shows the row
' count. PageUp and PageDown move to a neighbouring device of the same connection, but only after
' a load has run. Window bounds are kept in shared fields and column widths in the application
' settings, so both carry over to the next opening.
Imports Landador.Driver
Imports Landador.Driver.CosemIC
Imports Landador.Controlli

Friend NotInheritable Class ObjectListForm

#Region "Dichiarazioni"
    ''' <summary>
    ''' Bounds saved by the last closed instance; -1 means no instance has closed yet.
    ''' </summary>
    Private Shared x As Integer = -1
    Private Shared y As Integer = -1
    Private Shared h As Integer = -1
    Private Shared w As Integer = -1
    Private mDispositivo As Dispositivo
    Private mConnessione As Connessione
    Private mNodoDispositivo As DeviceTreeNode
    Private mParent As ConnectionTreeNode
    ''' <summary>
    ''' False after a reload, True after an edit or validation; both are set through
    ''' ApplicaControlliPersonalizzabili.
    ''' </summary>
    Private IsSelezioneCambiata As Boolean
    ''' <summary>
    ''' Becomes True on the first ApplicaControlliPersonalizzabili call and is never reset; until
    ''' then PageUp and PageDown do nothing.
    ''' </summary>
    Private mCaricamentoCompletato As Boolean
    Private mErrorProvider As New ErrorProvider()
    ''' <summary>
    ''' The device's objects, after the filter, that the binding source shows; sorting reorders this
    ''' list, not the device's own ObjectList.
    ''' </summary>
    Private mListaObjElment As List(Of ObjectListElement) = New List(Of ObjectListElement)
#End Region

    Public Sub New(ByVal nodoConn As ConnectionTreeNode, ByVal nodoDisp As DeviceTreeNode)
        InitializeComponent()
        mParent = nodoConn
        ' The connection is read before the device, because keyboard navigation looks devices up
        ' in this connection's list.
        mConnessione = mParent.GetConnection()
        mNodoDispositivo = nodoDisp
        ' nodoDisp may be Nothing. The device then stays unset and the grid stays empty.
        If nodoDisp IsNot Nothing Then
            mDispositivo = mNodoDispositivo.GetDevice()
        End If
        Init()
    End Sub

    Private Sub Init()
        ' Form_Closing writes all four values together, so they are either all -1 or all set from
        ' a previous window.
        If x <> -1 OrElse y <> -1 OrElse w <> -1 OrElse h <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.SetBounds(x, y, w, h)
        End If
    End Sub


    Private Sub OK(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        ' The dialog closes with OK whatever these two flags hold.
        If IsSelezioneCambiata Then
            If mCaricamentoCompletato Then
            Else
            End If
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

#Region "Help"
    Private Sub Help()
        TipProvider.SetToolTip(BtnHelp, My.Resources.TestiCommon.btnHelp)
    End Sub 'Help

    ''' <summary>
    ''' Appends the title and description below any tooltip text the control already has, separated
    ''' by line breaks.
    ''' </summary>
    Private Sub AggiungiHelpToolToolTip(ByVal C As Control, ByVal Titolo As String, ByVal Descrizione As String)
        TipProvider.SetToolTip(C, TipProvider.GetToolTip(C) & vbNewLine & Titolo & _
                      vbNewLine & vbNewLine & Descrizione & StringResolver.ResolveString(-1299217664))
    End Sub

#End Region

#Region "Form Event Handler"

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = AppSettingsModule.FormIcon()
        Help()
        RestoreDataInControlli()
        'SWF-3083 si setta la larghezza delle colonne per evitare casini sullo schermo
        For i = 0 To Math.Min(Application2.Settings.ObjectListColumnsWidths.Count, GrdObjList.Cols.Count) - 1
            GrdObjList.Cols(i).Width = Application2.Settings.ObjectListColumnsWidths(i)
        Next

    End Sub 'Form_Load

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If mCaricamentoCompletato Then
            If e.KeyCode = Keys.PageDown Then 'PageDown
                ' IndexOf gives -1 when the current device is not in the list; PageDown then
                ' selects index 0, while PageUp does nothing because -1 is not greater than 0.
                Dim NewPos As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
                If NewPos < mConnessione.Dispositivi.Count - 1 Then
                    SelezioneDispositivo(NewPos + 1)
                End If
            ElseIf e.KeyCode = Keys.PageUp Then 'pageup
                Dim NewPos As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
                If NewPos > 0 Then
                    SelezioneDispositivo(NewPos - 1)
                End If
            End If
        End If
    End Sub 'Form_KeyDown
    ''' <summary>
    ''' Only mDispositivo changes; mNodoDispositivo keeps the node passed to the constructor.
    ''' </summary>
    Private Sub SelezioneDispositivo(ByVal Indice As Integer)
        mDispositivo = mConnessione.Dispositivi(Indice)
        RestoreDataInControlli()
    End Sub

    Private Sub MaskedTextBox_Validating(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shows the box's own error message next to it when invalid, clears it when valid, then
        ' marks the selection as changed.
        Dim mtxt As RegExTextBox = CType(sender, RegExTextBox)
        'Si controlla la validità del dato.
        If mtxt.IsValid Then
            mErrorProvider.SetError(mtxt, String.Empty)
        Else
            mErrorProvider.SetError(mtxt, mtxt.GetErrorMessage())
        End If
        ApplicaControlliPersonalizzabili(True)
    End Sub

#End Region

#Region "ApplicaDatiControlli"

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHelp.Click
        ' The form's Tag holds the help topic key and must be set before the button is used.
        Application2.HelpDocument.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub 'btnHelp_Click

    Private Sub CambioDispositivo(ByVal sender As Object, ByVal e As System.EventArgs)
        Select_All(sender)
    End Sub 'CambioDispositivo

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Kept in shared fields so that Init of the next instance reopens the window at the same
        ' place and size.
        x = Me.Left
        y = Me.Top
        h = Me.Height
        w = Me.Width
        ' The saved widths are replaced, in column order, by the current ones; Form_Load reads
        ' them back by index.
        Application2.Settings.ObjectListColumnsWidths.Clear()
        For i As Integer = 0 To GrdObjList.Cols.Count - 1
            Application2.Settings.ObjectListColumnsWidths.Add(GrdObjList.Cols(i).Width)
        Next
    End Sub

    Private Sub RestoreDataInControlli()
        ' With no device the grid, the count and the OK button are left as they are.
        If mDispositivo Is Nothing Then
            Exit Sub
        End If
        Dim obj As ObjectListElement
        With mDispositivo
            ' The data source is detached before the list is cleared and refilled, then
            ' reattached, so the grid is bound to the finished list.
            BsObjListElement.DataSource = Nothing
            LblName.Text = .Name
            mListaObjElment.Clear()
            ' E.g. a device with 10 objects, 3 of them managed, shows 3 rows when checked and 10
            ' when unchecked.
            If ChkOnlyManagedObjects.Checked Then
                For Each obj In mDispositivo.ObjectList
                    If obj.IsManaged Then
                        mListaObjElment.Add(obj)
                    End If
                Next
            Else
                mListaObjElment.AddRange(mDispositivo.ObjectList)
            End If
            BsObjListElement.DataSource = mListaObjElment
        End With
        ' False marks a fresh load as not changed by the user.
        ApplicaControlliPersonalizzabili(False)
        ' If the focused control is a text box or numeric box, its text is selected.
        Select_All(Me.ActiveControl)
    End Sub

    Private Sub Controllo_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        ApplicaControlliPersonalizzabili(True)
    End Sub

    ''' <summary>
    ''' imposta un valore all'interno del controllo numerico rispettando massimi e minimi
    ''' </summary>
    ''' <param name="nudId"></param>
    ''' <param name="shValore"></param>
    ''' <remarks></remarks>
    Private Sub SetValoreNumericUpDown(ByVal nudId As NumericUpDown, ByVal shValore As Integer)
        ' Clamps to the control's range; e.g. with Minimum 0 and Maximum 100, 150 sets 100 and -5
        ' sets 0.
        Dim setto As Decimal = shValore
        If shValore < nudId.Minimum Then
            setto = nudId.Minimum
        End If
        If shValore > nudId.Maximum Then
            setto = nudId.Maximum
        End If
        nudId.Value = setto
    End Sub

    Private Sub ApplicaControlliPersonalizzabili(ByVal blDirty As Boolean)
        IsSelezioneCambiata = blDirty
        mCaricamentoCompletato = True
        BtnOK.Enabled = True
        ' The count is of the filtered list, not of the whole device list.
        LblNumeroElementi.Text = mListaObjElment.Count.ToString
    End Sub

    ''' <summary>
    ''' Per il controllo passato, se applicabile, si seleziona tutto il testo
    ''' </summary>
    ''' <param name="c"></param>
    ''' <remarks></remarks>
    Private Sub Select_All(ByVal c As Object)
        ' Exact type comparison, so subclasses other than RegExTextBox are left unselected.
        If c Is Nothing Then
            Exit Sub
        ElseIf c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(RegExTextBox) Then
            CType(c, TextBox).SelectAll()
        ElseIf c.GetType Is GetType(NumericUpDown) Then
            Dim nud As NumericUpDown = CType(c, NumericUpDown)
            nud.Select(0, nud.Text.Length)
        End If
    End Sub

    ''' <summary>
    ''' Returns the device shown last, which may differ from the one passed in after PageUp or
    ''' PageDown.
    ''' </summary>
    Public Function GetSelectedDevice() As Dispositivo
        Return mDispositivo
    End Function

#End Region

    Private Sub ObjectListElement_ChangeFilterType(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkOnlyManagedObjects.CheckedChanged
        RestoreDataInControlli()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        ' Only managed objects become variables, so a list of unmanaged ones shows the message.
        If mListaObjElment.Exists(Function(o) o.IsManaged) Then
            AggiungiVariabili(mListaObjElment)
        Else
            MsgBox(My.Resources.TestiDlms.NoObject)
        End If
    End Sub

    Private Sub AggiungiVariabili(ByVal SelectedObject As List(Of ObjectListElement))

        ' Unmanaged objects are skipped, so a mixed list adds variables only for its managed
        ' entries.
        For Each obj As ObjectListElement In SelectedObject
            If obj.IsManaged Then
                ' One variable per class variable, with attribute IDs starting at 2; e.g.
                ' NumberOfVariables 3 gives attributes 2, 3 and 4.
                For Ix As Integer = 0 To obj.ClassInstance.NumberOfVariables - 1
                    Dim v As New Variabile()
                    With v
                        ' Each variable gets its own Clone of the element before its AttributeID
                        ' is overwritten.
                        .Element = obj.Clone
                        ' cambio id
                        .Element.AttributeID = Ix + 2
                        ' propongo il nome come Logicalname + il nomee dell'attrabuto associato 
                        Dim NomeAttributo As String = Application2.ObisConfig.ObisDS.DLMS.GetAttribute(.Element.ClassID, Ix + 2).AttributeName
                        ' Logical name in decimal form, a space and the attribute name, with
                        ' dashes turned into underscores and colons removed; the device's
                        ' GetUniqueVarName then gives the final name.
                        Dim NomeCompleto As String = (.Element.LogicalName.ToStringDec & " " & NomeAttributo).Replace("-"c, "_"c).Replace(":", String.Empty)
                        .Name = mDispositivo.GetUniqueVarName(NomeCompleto)
                        .Attivo = True
                        .Description = .Element.Description
                        ' Enum data is stored as unsigned 8-bit; any other type casts its DataType
                        ' value to a byte.
                        If .Element.DataType = Landador.Driver.Cosem.Data.DataType.TypeEnum Then
                            .TipoDati = ProtocolDataType.TypeUnsigned8
                        Else
                            .TipoDati = CByte(.Element.DataType)
                        End If
                    End With
                    mDispositivo.Variabili.Add(v)
                Next
            End If
        Next
        ' Both buttons pass at least one managed object, so a variable was added.
        Application2.SetRunning(True)
        ' Closes with OK after adding, so the caller can read the device through
        ' GetSelectedDevice.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAddSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddSelected.Click
        ' Unlike the Add button, only the grid's selected rows are used, and unmanaged ones are
        ' dropped first.
        Dim objs As List(Of ObjectListElement) = GetManagedSelection()
        If objs.Count > 0 Then
            AggiungiVariabili(objs)
        Else
            MsgBox(My.Resources.TestiDlms.NoObject)
        End If
    End Sub

    Public Function GetManagedSelection() As List(Of ObjectListElement)
        Dim MyreturnList As New List(Of ObjectListElement)
        'se il range tra le celle è valido
        If GrdObjList.Selection.IsValid Then
            ' The row range is inclusive and columns are ignored; e.g. TopRow 3 and BottomRow 5
            ' give 3 rows.
            Dim totalRowsSelected As Integer = GrdObjList.Selection.BottomRow - GrdObjList.Selection.TopRow + 1
            For Ix As Integer = 0 To totalRowsSelected - 1
                ' Each grid row is bound to an ObjectListElement of the list, read back here
                ' through the row's DataSource.
                Dim objEl As ObjectListElement = CType(GrdObjList.Rows(GrdObjList.Selection.TopRow + Ix).DataSource, ObjectListElement)
                If objEl.IsManaged Then
                    MyreturnList.Add(objEl)
                End If
            Next
        End If
        ' Empty when the selection is invalid or holds no managed objects; btnAddSelected_Click
        ' then shows the message.
        Return MyreturnList
    End Function

    Private Sub OrdinaBy(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles GrdObjList.AfterSort
        ' Shows the sort mark on the column the grid has just sorted.
        GrdObjList.ShowSortAt(e.Order, e.Col)
    End Sub

    Private Sub OnOrderChanged(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs) Handles GrdObjList.BeforeSort
        ' Maps the column's name to a key of the shared ObjectListSorter.Default; a name not
        ' listed cancels the grid's own sort.
        Dim ColName As String = GrdObjList.Cols(e.Col).Name
        With ObjectListSorter.Default
            Select Case ColName
                Case "ID"
                    .SetSortColumn(ObjectListSorter.SortColumn.ID)
                Case "Logical Name"
                    .SetSortColumn(ObjectListSorter.SortColumn.LN)
                Case "Description"
                    .SetSortColumn(ObjectListSorter.SortColumn.Description)
                Case "ClassName"
                    .SetSortColumn(ObjectListSorter.SortColumn.ClassName)
                Case "View Name"
                    .SetSortColumn(ObjectListSorter.SortColumn.View)
                Case "Data Type"
                    .SetSortColumn(ObjectListSorter.SortColumn.DataType)
                Case "Data Value"
                    .SetSortColumn(ObjectListSorter.SortColumn.Value)
                Case Else
                    e.Cancel = True
                    Exit Sub
            End Select
        End With
        ' The backing list is sorted by the sorter and rebound, so the new order also holds in the
        ' list that the Add buttons use.
        BsObjListElement.DataSource = Nothing
        mListaObjElment.Sort(ObjectListSorter.Default)
        BsObjListElement.DataSource = mListaObjElment
    End Sub

    Private Sub grdObjList_OwnerDrawCell(sender As Object, e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles GrdObjList.OwnerDrawCell
        ' Only column 1 triggers the check, but the style is set on the whole row.
        If e.Col = 1 Then
            ' Rows below Rows.Fixed are data rows; fixed header rows have no bound element.
            If e.Row >= GrdObjList.Rows.Fixed Then
                Dim obj As ObjectListElement = CType(GrdObjList.Rows(e.Row).DataSource, ObjectListElement)
                If obj.IsManaged Then
                    ' Managed objects are shown in the grid's "New" style, so the rows that can
                    ' become variables stand out.
                    GrdObjList.Rows(e.Row).Style = GrdObjList.Styles("New")
                End If
            End If
        End If
    End Sub

End Class
