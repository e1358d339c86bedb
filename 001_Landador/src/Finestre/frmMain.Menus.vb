' Drives the main window's menus, toolbar, tray icon, recent-file list and window-layout
' persistence, and routes file and edit commands to the project held by Application2. Toolbar
' clicks and tray entries are forwarded to the same handlers as the menu items, with Nothing as
' sender and arguments. Opening, creating and saving projects all pass through checkModificato,
' which tests Application2.IsRunning; saving or loading clears that flag and deleting sets it. A
' successful save or load also puts the file at the top of the recent-files submenu, whose item
' labels carry both a number and the path. The copy and cut commands fill the mAppunti list from
' whichever tree or grid is active.
Imports System.IO
Imports Landador.Driver
Imports Landador.Utility
Imports Landador.Utility.DeepClone
Imports Landador.Background
Imports Landador.Background.ThreadServer
Imports C1.Win.C1FlexGrid

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private WithEvents mTimerChiusura As Timer


    ''' <summary>
    ''' Disposes the designer's component container only on an explicit dispose, then lets the base
    ''' form release its own resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " File recenti "

    ''' <summary>
    ''' The getter rebuilds a path list from the submenu labels; the setter inserts one numbered
    ''' entry per path and takes no part in later reordering, which aggiornaFileRecenti handles.
    ''' </summary>
    Public Property FileRecenti() As ArrayList
        Get
            ' Drops the first three characters of each label, which are taken to be the numbering
            ' prefix, so the returned strings are the plain paths again.
            Dim FR As New ArrayList
            For i As Integer = 0 To msFileProgettiRecenti.DropDownItems.Count - 1
                ' rimuovo la numerazione
                FR.Add(msFileProgettiRecenti.DropDownItems.Item(i).Text.Substring(3))
            Next
            Return FR
        End Get
        Set(ByVal value As ArrayList)
            ' indice counts only the accepted paths, so the numbers have no gaps: for the input
            ' {a, missing, c} the entries are numbered 1 for a and 2 for c.
            Dim indice As Integer = 0
            Dim i As Integer
            For i = 0 To value.Count - 1
                Dim file As String = value.Item(i).ToString
                ' Empty strings and files that no longer exist on disk are skipped silently.
                If file.Length > 0 AndAlso IO.File.Exists(file) Then
                    Dim m As New ToolStripMenuItem
                    m.Text = StringResolver.ResolveString(-1299193710) & (indice + 1).ToString & StringResolver.ResolveString(-1299209449) & file
                    AddHandler m.Click, mEventHandlerFileRecenti
                    ' Inserting at indice rather than appending puts the restored entries, in
                    ' input order, ahead of any items already in the submenu.
                    msFileProgettiRecenti.DropDownItems.Insert(indice, m)
                    indice += 1
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Puts nomeFile at the top of the recent list, removes an older entry for the same path,
    ''' renumbers the rest and trims the list to MAX_FILE_RECENTI entries.
    ''' </summary>
    Private Sub aggiornaFileRecenti(ByVal nomeFile As String)

        Dim i As Integer
        ' aggiungo una voce all'inizio
        Dim mi As New ToolStripMenuItem
        mi.Text = StringResolver.ResolveString(-1299193718) & nomeFile
        AddHandler mi.Click, mEventHandlerFileRecenti
        msFileProgettiRecenti.DropDownItems.Insert(0, mi)

        ' se esiste un'altra voce con uguale nome rimuoverla
        For i = 1 To msFileProgettiRecenti.DropDownItems.Count - 1
            ' After the insert at index 0, the old entry numbered k sits at index k, so comparing
            ' index i with the label numbered i finds the duplicate: with "1 a" and "2 b" and b
            ' reopened, b's old entry is found at index 2 with number 2.
            If msFileProgettiRecenti.DropDownItems.Item(i).Text = (StringResolver.ResolveString(-1299193710) & i & StringResolver.ResolveString(-1299209449) & nomeFile) Then
                RemoveHandler msFileProgettiRecenti.DropDownItems.Item(i).Click, mEventHandlerFileRecenti
                msFileProgettiRecenti.DropDownItems.RemoveAt(i)
                Exit For
            End If
        Next
        ' rinumerare
        For i = 1 To msFileProgettiRecenti.DropDownItems.Count - 1
            ' Every entry below the new top one is rewritten with the number i + 1, keeping the
            ' label text that follows its first two characters.
            msFileProgettiRecenti.DropDownItems.Item(i).Text = StringResolver.ResolveString(-1299193710) & (i + 1).ToString & msFileProgettiRecenti.DropDownItems.Item(i).Text.Substring(2)
        Next
        ' se sono 10, eliminare l'ultimo
        If msFileProgettiRecenti.DropDownItems.Count = MAX_FILE_RECENTI + 1 Then
            ' elimino il più vecchio
            RemoveHandler msFileProgettiRecenti.DropDownItems.Item(MAX_FILE_RECENTI).Click, mEventHandlerFileRecenti
            ' Only one entry is removed because each call adds one: if the limit were 5, a sixth
            ' entry would sit at index 5 and be dropped.
            msFileProgettiRecenti.DropDownItems.RemoveAt(MAX_FILE_RECENTI)
        End If

    End Sub

    ''' <summary>
    ''' Shared Click handler for all recent-file entries; the path is the label minus its
    ''' three-character prefix, and fileApri handles the save prompt and the loading.
    ''' </summary>
    Private Sub msFileRecentiClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim m As ToolStripMenuItem = sender
        fileApri(m.Text.Substring(3))
    End Sub

#End Region

#Region " dimensioni finestra "

    ''' <summary>
    ''' The getter takes the window's state and bounds from the fields that dimensioni_Resize
    ''' records, not from the live form, together with the splitter position and the column widths
    ''' of both grids; the setter applies the same values back.
    ''' </summary>
    Public Property Impostazioni() As ImpostazioniFinestra
        Get
            Dim ret As New ImpostazioniFinestra()
            With ret
                ' A window minimized to the tray saves the state it is restored to.
                .WindowState = mStatoFinestra
                .Left = mLeft
                .Top = mTop
                .Width = mWidth
                .Height = mHeight
                .PosSplitter = Splitter.SplitPosition
                ' le larghezze delle colonne in grids
                .LogColumnsWidths.Clear()
                ' Widths are stored by column index, so the setter relies on the columns being in
                ' the same order when they are restored.
                For i As Integer = 0 To LogOutput.Columns.Count - 1
                    .LogColumnsWidths.Add(LogOutput.Columns.Item(i).Width)
                Next
                .VarColumnsWidths.Clear()
                For i As Integer = 0 To Me.grdVariabili.Cols.Count - 1
                    .VarColumnsWidths.Add(Me.grdVariabili.Cols.Item(i).Width)
                Next
            End With
            Return ret
        End Get
        Set(ByVal value As ImpostazioniFinestra)
            With value
                MyClass.WindowState = .WindowState
                Me.SetBounds(.Left, .Top, .Width, .Height)
                Splitter.SplitPosition = .PosSplitter
                ' le larghezze delle colonne in grids
                For i As Integer = 0 To Math.Min(LogOutput.Columns.Count, .LogColumnsWidths.Count) - 1
                    LogOutput.Columns.Item(i).Width = .LogColumnsWidths.Item(i)
                Next
                For i As Integer = 0 To Math.Min(Me.grdVariabili.Cols.Count, .VarColumnsWidths.Count) - 1
                    Me.grdVariabili.Cols.Item(i).Width = .VarColumnsWidths.Item(i)
                Next
            End With
        End Set
    End Property

    ''' <summary>
    ''' Handles both Resize and Move, so the stored normal-state bounds follow every change made
    ''' while the window is in the normal state.
    ''' </summary>
    Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Move
        If WindowState = FormWindowState.Normal Then
            ' A coordinate of -32000 is never stored as the window position.
            If Left <> -32000 Then
                mLeft = Left
            End If
            If Top <> -32000 Then
                mTop = Top
            End If
            mWidth = Width
            mHeight = Height
        End If
        If WindowState = FormWindowState.Minimized Then
            ' Minimizing hides the form and returns before mStatoFinestra is updated, so the
            ' stored state stays the last non-minimized one; the tray icon's show command later
            ' restores that state.
            Me.Hide()
            Return
        End If
        mStatoFinestra = WindowState
    End Sub

#End Region

#Region " NotifyIcon "

    Private Sub cmNiNascondi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmNiNascondi.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Shows only the tray menu entry that makes sense: hide while the form is visible, show while
    ''' it is hidden.
    ''' </summary>
    Private Sub cmNI_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmNI.Opening
        cmNiNascondi.Visible = Visible
        cmNiVisualizza.Visible = Not Visible
    End Sub

    ''' <summary>
    ''' Window settings are read only on the first show from the tray; mSettingsReaded prevents
    ''' later calls from overwriting what the user has changed since.
    ''' </summary>
    Private Sub NI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NI.DoubleClick, cmNiVisualizza.Click
        If Not mSettingsReaded Then
            mSettingsReaded = True
            ' Any exception while applying the saved settings is swallowed, so the form is still
            ' shown with whatever bounds it already had.
            Try
                If Application2.Settings.SettingsFinestra IsNot Nothing Then
                    Impostazioni = Application2.Settings.SettingsFinestra
                    MyClass.mStatoFinestra = Application2.Settings.SettingsFinestra.WindowState
                Else
                    MyBase.StartPosition = FormStartPosition.WindowsDefaultLocation
                    MyClass.WindowState = FormWindowState.Normal
                    MyClass.mStatoFinestra = FormWindowState.Normal
                End If
            Catch ex As Exception
            End Try
        End If
        Me.Show()
        ' Restores the state recorded before the form was hidden, instead of leaving it minimized.
        MyClass.WindowState = MyClass.mStatoFinestra
    End Sub

#End Region

#Region " shown "

    ''' <summary>
    ''' When the reduced option is checked, the form hides as soon as it is first shown, so only the
    ''' tray icon remains until the user opens the window again.
    ''' </summary>
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If msStrumentiRidotto.Checked Then
            Me.Hide()
        End If
    End Sub

#End Region

#Region " Is... "

    ''' <summary>
    ''' Returns the data objects bound to the selected rows as an array, empty when the selection is
    ''' invalid.
    ''' </summary>
    Public ReadOnly Property SelectedVars() As Landador.Driver.Variabile()
        Get
            Dim vds(-1) As Landador.Driver.Variabile
            Dim r As CellRange = grdVariabili.Selection
            If r.IsValid Then
                ' ReDim takes an upper bound, so rows 3 to 5 give a bound of 2 and three entries;
                ' each row's DataSource is assumed to hold a Variabile.
                ReDim vds(grdVariabili.Selection.BottomRow - grdVariabili.Selection.TopRow)
                For i As Integer = 0 To vds.Length - 1
                    vds(i) = CType(grdVariabili.Rows(grdVariabili.Selection.TopRow + i).DataSource, Variabile)
                Next
            End If
            Return vds
        End Get
    End Property
    ''' <summary>
    ''' Same as SelectedVars, for the device grid, with each selected row's DataSource cast to
    ''' Dispositivo.
    ''' </summary>
    Public ReadOnly Property SelectedDisp() As Landador.Driver.Dispositivo()
        Get
            Dim r As CellRange = grdDisp.Selection
            Dim vds(-1) As Landador.Driver.Dispositivo
            If r.IsValid Then
                ReDim vds(r.BottomRow - r.TopRow)
                For i As Integer = 0 To vds.Length - 1
                    vds(i) = CType(grdDisp.Rows(r.TopRow + i).DataSource, Dispositivo)
                Next
            End If
            Return vds
        End Get
    End Property


    ''' <summary>
    ''' Compares the exact runtime type, so a subclass of ConnectionTreeNode would return False;
    ''' Nothing also returns False.
    ''' </summary>
    Public Function IsNodoConnessione(ByVal n As TreeNode) As Boolean
        If n Is Nothing OrElse Not n.GetType Is GetType(ConnectionTreeNode) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Exact type check for device nodes, with the same rules for Nothing and subclasses as
    ''' IsNodoConnessione.
    ''' </summary>
    Public Function IsNodoDispositivo(ByVal n As TreeNode) As Boolean
        If n Is Nothing OrElse Not n.GetType Is GetType(DeviceTreeNode) Then Return False
        Return True
    End Function

#End Region

#Region " ToolStrip "

    ''' <summary>
    ''' Each clicked toolbar item calls the handler of the matching menu item with Nothing
    ''' arguments, so those handlers must not read sender or e.
    ''' </summary>
    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        If e.ClickedItem Is tsNuovo Then
            msFileNuovo_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsApri Then
            msFileApri_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsSalva Then
            msFileSalva_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsConnessione Then
            msAddConnessione_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsDispositivo Then
            msAddDispositivo_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsVariabile Then
            msAddVariabile_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsTaglia Then
            msEditTaglia_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsCopia Then
            msEditCopia_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsIncolla Then
            msEditIncolla_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsElimina Then
            msEditElimina_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsProperty Then
            msEditProprietà_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsStart Then
            msStart_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsStop Then
            msStop_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsEsci Then
            msFileEsci_Click(Nothing, Nothing)
        End If
        If e.ClickedItem Is tsHelp Then
            msAiutoGuida_Click(Nothing, Nothing)
        End If
    End Sub

#End Region

#Region " ThreadServer "

    ''' <summary>
    ''' Exposes the Stato instance held in mStatusForm.
    ''' </summary>
    Public ReadOnly Property StatusForm() As Stato
        Get
            Return mStatusForm
        End Get
    End Property

#End Region

#Region " azione dal menu "

    ''' <summary>
    ''' Opens the device dialog modally and then runs the follow-up action the dialog recorded in
    ''' Azione; any other value leads to no further action.
    ''' </summary>
    Private Sub showFormDispositivo(ByVal conn As ConnectionTreeNode, ByVal disp As DeviceTreeNode)
        Dim fm As New DeviceForm(conn, disp)
        fm.ShowDialog(Me)
        Select Case fm.Azione
            Case DeviceForm.DeviceFormAction.ReadOut
                ReadoutDevice()
            Case DeviceForm.DeviceFormAction.ReadObjectList
                ReadObjectList()
            Case DeviceForm.DeviceFormAction.ReadSAP
                ReadSapAssignmentList()
            Case DeviceForm.DeviceFormAction.ShowObjectList
                ShowObjectList()
            Case DeviceForm.DeviceFormAction.GenericProfile
                GenericProfile()
        End Select
    End Sub
    ''' <summary>
    ''' Overload for adding a new device under conn, with no existing device node passed to the
    ''' dialog.
    ''' </summary>
    Private Sub showFormDispositivo(ByVal conn As ConnectionTreeNode)
        showFormDispositivo(conn, Nothing)
    End Sub

    Private Sub msAddConnessione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddConnessione.Click, cmConnessione.Click
        Dim f As New ConnectionForm
        f.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' A selected device node is resolved to its parent connection, so a device can be added with
    ''' either kind of node selected; with any other selection an error message is shown.
    ''' </summary>
    Private Sub msAddDispositivo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddDispositivo.Click, cmDispositivo.Click
        If IsNodoConnessione(TV.SelectedNode) Then
            showFormDispositivo(CType(TV.SelectedNode, ConnectionTreeNode))
        ElseIf IsNodoDispositivo(TV.SelectedNode) Then
            showFormDispositivo(CType(TV.SelectedNode.Parent, ConnectionTreeNode))
        Else
            MsgBox(My.Resources.TestiCommon.mnuAddDispositivo_Click, MsgBoxStyle.Critical)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Picks the device that will own the new variable: a device node directly, or a connection
    ''' only when it has exactly one device.
    ''' </summary>
    Private Sub msAddVariabile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddVariabile.Click, cmVariabile.Click
        If TV.SelectedNode Is Nothing Then
            MsgBox(My.Resources.TestiCommon.mnuAddDispositivo_Click, MsgBoxStyle.Critical)
            Return
        End If
        Dim f As VariableForm
        If IsNodoConnessione(TV.SelectedNode) Then
            ' A connection with no devices and a connection with several devices get two different
            ' error messages, since in neither case can a single target device be chosen.
            If TV.SelectedNode.Nodes.Count = 0 Then
                MsgBox(My.Resources.TestiCommon.mnuAddVariabile_Click, MsgBoxStyle.Critical)
                Return
            ElseIf TV.SelectedNode.Nodes.Count = 1 Then
                Dim nd As DeviceTreeNode = CType(TV.SelectedNode.Nodes(0), DeviceTreeNode)
                f = New VariableForm(nd)
            Else
                MsgBox(My.Resources.TestiCommon.mnuAddVariabile_Click2, MsgBoxStyle.Critical)
                Return
            End If
        Else
            ' Any selected node that is not a connection is cast to a device node here.
            Dim nd As DeviceTreeNode = CType(TV.SelectedNode, DeviceTreeNode)
            f = New VariableForm(nd)
        End If
        f.ShowDialog(Me)
        ' Refreshes the variables binding after the dialog so that any variable it added shows up
        ' in the grid.
        bsVariabile.ResetBindings(False)
    End Sub

#End Region

#Region " Help "

    Private Sub msAiutoGuida_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAiutoGuida.Click
        ' Opens the help document at a topic given by a resolved key.
        Application2.HelpDocument.VisualizzaTopic(StringResolver.ResolveString(-1299193604), Nothing)
    End Sub

    Private Sub msAiutoAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAiutoAbout.Click
        ' Fills the about dialog from the application configuration and the common resources, then
        ' shows it modally.
        Dim fa As New frmAbout
        With fa
            .LogoImage = AppSettingsModule.LogoAzienda()
            .Web = Res.CommonRes.CompanyWEB
            .Email = Res.CommonRes.CompanyEmail
            .ApplicationName = Configurazione.App.Descrizione
            .Version = Configurazione.App.VersioneConRevisione
            .Company = Configurazione.App.Azienda
            .Copyright = Configurazione.App.Copyright
            .ByLandador = False
            .ShowDialog(Me)
        End With
    End Sub

    Private Sub msAiutoRegistrazione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAiutoRegistrazione.Click
        showLicenceForm()
    End Sub

    ''' <summary>
    ''' Shows the software licence form or the licence information dialog, depending on the licence
    ''' settings, and calls itself again after each Cancel, so the dialog keeps coming back until it
    ''' is closed another way.
    ''' </summary>
    Private Sub showLicenceForm()
        If Application2.LicenceSettings.SoftwareLicence Then
            Dim f As New SoftwareLicenceForm(True)
            If f.ShowDialog(Me) = DialogResult.Cancel Then
                showLicenceForm()
            End If
        Else
            Dim f As New LicenseInfoDialog(True)
            If f.ShowDialog(Me) = DialogResult.Cancel Then
                showLicenceForm()
            End If
        End If
    End Sub


#End Region

#Region " visualizza "

    ''' <summary>
    ''' Brings the log tab to the front.
    ''' </summary>
    Public Sub ShowLogger()
        TabControl.SelectedTab = tpLog
    End Sub


#End Region

#Region " progetto "

    ''' <summary>
    ''' Closes the form; the tray menu's exit entry uses the same handler.
    ''' </summary>
    Private Sub msFileEsci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileEsci.Click, cmNiEsci.Click
        Me.Close()
    End Sub
    Private Sub msFileSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileSalva.Click
        fileSalva()
    End Sub
    Private Sub msFileSalvaConNome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileSalvaConNome.Click
        fileSalvaConNome()
    End Sub
    ''' <summary>
    ''' Builds the file-dialog filter by splitting strFilterProject on semicolons and making one
    ''' entry per extension, using the extension without its first character as part of the text;
    ''' the final Substring removes the string's last character.
    ''' </summary>
    Private Function getExtensionFilter() As String
        Dim fltr() As String = strFilterProject.Split(";"c)
        Dim i As Integer
        Dim f As String = String.Empty
        For i = 0 To fltr.Length - 1
            f &= StringResolver.ResolveString(-1299193618) & fltr(i).Substring(1) & StringResolver.ResolveString(-1299193630) & fltr(i) & StringResolver.ResolveString(-1299193644) & fltr(i) & StringResolver.ResolveString(-1299193650)
        Next
        f = f.Substring(0, f.Length - 1)
        Return f
    End Function

    Private Sub msFileApri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileApri.Click
        Dim f As New OpenFileDialog
        With f
            .Filter = getExtensionFilter()
            .Multiselect = False
            ' FilterIndex is 1-based, so the second filter entry is selected when the dialog
            ' opens.
            .FilterIndex = 2
            .RestoreDirectory = True
            If .ShowDialog() = DialogResult.OK Then
                fileApri(.FileName)
            End If
        End With
    End Sub
    Private Sub msFileNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileNuovo.Click
        fileNuovo()
    End Sub
    Private Sub msFileImporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileImporta.Click
        ImportaVariabili()
    End Sub
    Private Sub msFileEsporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileEsporta.Click
        EsportaVariabili()
    End Sub

    ''' <summary>
    ''' Resets to an empty project after the save prompt: the connections are removed, the file name
    ''' is set to the placeholder that fileSalva tests for an unnamed project, and the tree and
    ''' grids are rebuilt.
    ''' </summary>
    Private Sub fileNuovo()
        ' controllo se devo salvare
        If Not checkModificato() Then Return
        Application2.Project.Connessioni.RemoveAll()
        mNomeFile = StringResolver.ResolveString(-1299197006)
        Application2.TagProjectFile.Value = My.Resources.TestiCommon.SenzaNome
        Me.TV.Nodes.Clear()
        AggiornaGrids()
        Application2.SetProject(New Project)
        ' Clears the flag that checkModificato tests, so a fresh project does not ask to be saved.
        Application2.SetRunning(False)
        updateTV()
    End Sub

    ''' <summary>
    ''' Asks for a file name, suggesting the current folder and name when the project already has
    ''' one; returns False on cancel, otherwise the result of the save.
    ''' </summary>
    Private Function fileSalvaConNome() As Boolean
        Dim f As New SaveFileDialog
        With f
            .Filter = getExtensionFilter()
            .FilterIndex = 2
            .RestoreDirectory = True
            If mNomeFile <> StringResolver.ResolveString(-1299197006) Then
                .InitialDirectory = Path.GetDirectoryName(mNomeFile)
                .FileName = Path.GetFileNameWithoutExtension(mNomeFile)
            End If
            If .ShowDialog = DialogResult.OK Then
                mNomeFile = .FileName
                Return fileSalva(mNomeFile)
            End If
        End With
        Return False
    End Function

    ' salva il progetto se non c'è un nome file, lo chiede e basta
    Private Function fileSalva() As Boolean
        If mNomeFile = StringResolver.ResolveString(-1299197006) Then
            Return fileSalvaConNome()
        End If
        Return fileSalva(mNomeFile)
    End Function
    ''' <summary>
    ''' Saves to the given path and then updates the project-file tag, clears the flag tested by
    ''' checkModificato and moves the file to the top of the recent list; any exception is logged,
    ''' reported in a message box and returns False.
    ''' </summary>
    Private Function fileSalva(ByVal file As String) As Boolean
        Try
            Application2.Project.Save(file)
            Application2.TagProjectFile.Value = file
            Application2.SetRunning(False)
            ' inserisco nei file recenti
            aggiornaFileRecenti(file)
        Catch ex As Exception
            Application2.Log.WriteException(ex.ToString)
            MessageBox.Show(My.Resources.TestiCommon.ErrorWriteFile, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ' chiede se salvare, ritorna false se annullare 
    Private Function checkModificato() As Boolean
        ' controllo se devo salvare
        If Application2.IsRunning Then
            ' Returns False on Cancel and the save result on Yes, and True for any other answer.
            Select Case MsgBox(My.Resources.TestiCommon.strModifiche, MsgBoxStyle.Information + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, My.Resources.TestiCommon.strModifiche2)
                Case MsgBoxResult.Cancel
                    Return False
                Case MsgBoxResult.Yes
                    Return fileSalva()
            End Select
        End If
        ' When the flag is not set there is nothing to ask about, and the caller may go on.
        Return True
    End Function

    ''' <summary>
    ''' Loads a project file, replacing the current project; if loading fails it falls back to an
    ''' empty project, and the tree is redrawn in both cases.
    ''' </summary>
    Private Sub fileApri(ByVal f As String)
        If Not checkModificato() Then Return
        ' Clearing the flag right after the prompt keeps the fileNuovo calls below from asking
        ' about saving a second time.
        Application2.SetRunning(False)
        Cursor.Current = Cursors.WaitCursor
        fileNuovo() ' elimino quelli attuali
        If Not leggiFileConfigurazione(f) Then
            Application2.SetRunning(False)
            ' A failed read may leave part of the state changed, so the project is reset to empty
            ' again.
            fileNuovo()
        End If
        ' scrivo nel TV
        updateTV()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores the project from the file, records it as the current file, adds it to the recent
    ''' list and copies the project's OPC rate to the server; any exception is logged, reported in a
    ''' message box and returns False.
    ''' </summary>
    Private Function leggiFileConfigurazione(ByVal file As String) As Boolean
        Try
            ' leggo dei progetti
            Application2.SetProject(Project.Restore(file))
            mNomeFile = file
            Application2.TagProjectFile.Value = file
            Application2.SetRunning(False)
            ' inserisco nei file recenti
            aggiornaFileRecenti(file)
            ' ----
            Application2.GetServerOpc.ServerRate = Application2.Project.OpzioniProgetto.OPCServerRate
            ' log
            Application2.Log.WriteInfo(My.Resources.TestiCommon.ProjectLoadFormat(file))
            Return True
        Catch ex As Exception
            Application2.Log.WriteError(ex.ToString)
            MessageBox.Show(My.Resources.TestiCommon.ErrorReadFile, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

#Region " edit "

    ''' <summary>
    ''' Opens the properties of whatever the focused control has selected; for the grids, only the
    ''' top row of the selection is used.
    ''' </summary>
    Private Sub msEditProprietà_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msEditProprietà.Click, cmProprietà.Click
        If ActiveControl Is TV Then
            TV_Proprietà()
        ElseIf ActiveControl Is grdVariabili Then
            varPropertyFromRow(Me.grdVariabili.Selection.TopRow)
        ElseIf ActiveControl Is grdConnessioni Then
            connPropertyFromRow(Me.grdConnessioni.Selection.TopRow)
        ElseIf ActiveControl Is grdDisp Then
            dispPropertyFromRow(Me.grdDisp.Selection.TopRow)
        End If
    End Sub

    Private Sub msEditElimina_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msEditElimina.Click, cmElimina.Click
        Try
            ' The branch is chosen by matching the active control's name against resolved strings;
            ' the three branch bodies act on the tree, the variables grid and the device grid.
            Select Case ActiveControl.Name
                Case StringResolver.ResolveString(-1299197040)
                    Dim t As TreeNode = TV.SelectedNode
                    If t Is Nothing Then Return
                    If IsNodoConnessione(t) Then
                        Dim c As ConnectionTreeNode = CType(t, ConnectionTreeNode)
                        Dim i As Integer
                        ' The loop bound is evaluated once, and each pass removes the node
                        ' currently at index 0: with 3 devices, Item(0) is removed three times.
                        For i = 0 To c.Nodes.Count - 1
                            eliminaDispositivo(CType(c.Nodes.Item(0), DeviceTreeNode))
                        Next
                        ' The devices are removed first, then the connection is closed, removed
                        ' from the project and removed from the tree.
                        c.GetConnection.ChiudiConnessione()
                        Application2.Project.Connessioni.Remove(c.GetConnection)
                        TV.Nodes.Remove(c)
                        If TV.Nodes.Count = 0 Then
                            AggiornaGrids()
                        End If
                    Else
                        eliminaDispositivo(CType(t, DeviceTreeNode))
                    End If
                    ' Sets the flag that checkModificato tests, so a later new or open asks about
                    ' saving.
                    Application2.SetRunning(True)
                Case StringResolver.ResolveString(-1299196863)
                    Dim cr As CellRange = Me.grdVariabili.Selection
                    If cr.IsValid Then
                        ' rimuovo!
                        Dim i As Integer
                        ' Walks from the bottom of the selection upward, taking each row's
                        ' Variabile and removing it from mVariabili, if present, and from its
                        ' device's list.
                        For i = cr.BottomRow To cr.TopRow Step -1
                            Dim vd As Variabile = CType(Me.grdVariabili.Rows(i).DataSource, Variabile)
                            Dim d As Dispositivo = vd.Dispositivo
                            If mVariabili.Contains(vd) Then mVariabili.Remove(vd)
                            d.Variabili.Remove(vd)
                        Next i
                    End If
                    ' Refreshes the binding only after every removal, so the grid is redrawn once.
                    bsVariabile.ResetBindings(False)
                    Application2.SetRunning(True)
                Case StringResolver.ResolveString(-1299196807)
                    Dim cr As CellRange = Me.grdDisp.Selection
                    If cr.IsValid Then
                        ' rimuovo!
                        Dim i As Integer
                        ' Deletes bottom-up as well; each device is mapped back to its tree node
                        ' so that eliminaDispositivo removes it from the model and from the tree.
                        For i = cr.BottomRow To cr.TopRow Step -1
                            eliminaDispositivo(GetNodoDispositivo(CType(grdDisp.Rows(i).DataSource, Dispositivo)))
                        Next i
                    End If
                    bsDispositivo.ResetBindings(False)
                    Application2.SetRunning(True)
            End Select
        Catch ex As Exception
            ' Exceptions from any branch are only logged, so a failure part-way through leaves the
            ' items already removed.
            Application2.Log.WriteException(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the device from its connection's list and its node from the parent's nodes; the node
    ''' must have a parent.
    ''' </summary>
    Private Sub eliminaDispositivo(ByVal nodoDisp As DeviceTreeNode)
        Dim d As Dispositivo = nodoDisp.GetDevice
        d.Connessione.Dispositivi.Remove(d)
        nodoDisp.Parent.Nodes.Remove(nodoDisp)
    End Sub

    Private Sub msEditCopia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msEditCopia.Click, cmCopia.Click
        ' faccio il check su control corrente
        mAppunti.Clear()
        Select Case getSelectedControl()
            Case SelectedControlKind.NodoConnessione
                Dim n As ConnectionTreeNode = CType(TV.SelectedNode, ConnectionTreeNode)
                ' aggiungo oggetto copiato
                mAppunti.Add(n.GetConnection.DeepClone())
            Case SelectedControlKind.NodoDispositivo
                Dim n As DeviceTreeNode = CType(TV.SelectedNode, DeviceTreeNode)
                ' aggiungo oggetto copiato
                mAppunti.Add(n.GetDevice.DeepClone())
            Case SelectedControlKind.GrigliaVariabili
                Dim vds() As Variabile = SelectedVars()
                Dim i As Integer
                For i = 0 To vds.Length - 1
                    ' aggiungo oggetto copiato
                    mAppunti.Add(vds(i).DeepClone())
                Next
            Case SelectedControlKind.GrigliaDispositivi
                Dim ds() As Dispositivo = SelectedDisp()
                Dim i As Integer
                For i = 0 To ds.Length - 1
                    mAppunti.Add(ds(i).DeepClone)
                Next
        End Select
        ' Updates the edit menu to match the new clipboard contents.
        aggiornaMenuEdit()
    End Sub

    ''' <summary>
    ''' Cut runs when something is selected, and for the variables grid only when its selection is
    ''' valid.
    ''' </summary>
    Private Sub msEditTaglia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msEditTaglia.Click, cmTaglia.Click
        ' faccio il check su control corrente
        ' taglia = copia + elimina
        Dim kind As SelectedControlKind = getSelectedControl()
        If kind <> SelectedControlKind.Nessuno AndAlso (kind <> SelectedControlKind.GrigliaVariabili OrElse Me.grdVariabili.Selection.IsValid) Then
            ' Copy must run before delete, because the delete takes away the selection that the
            ' copy reads.
            msEditCopia_Click(Nothing, Nothing)
            msEditElimina_Click(Nothing, Nothing)
        End If
    End Sub


#End Region

End Class
End Namespace
