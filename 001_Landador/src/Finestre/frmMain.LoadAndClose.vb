' Handles the main window's startup and shutdown, keeps its menus and grids in step with whether
' tag writing is running, and starts one-off device reads from the tree. frm_Load runs
' loadMenuIcons, then init, which ends in setLanguage; it then restores settings, prepares the OPC
' server and opens a project. frm_Closing saves settings and, while OPC clients are connected,
' cancels the close and hands the exit to TimerChiusura_Tick. aggiornaMenu and aggiornaMenuEdit
' both key off Application2.IsTagWriteEnabled, and setLanguage calls them to refresh the UI. The
' read commands all follow one order: select the device on its connection, start a task, wait on
' the modal status form, stop, then inspect the result.
Imports Landador.Configurazione
Imports Landador.Driver
Imports Landador.Controlli
Imports Landador.Background
Imports Landador.Utils
Imports System.Globalization
Imports Landador.Reports
Imports Landador.Finestre.Componenti
Imports Landador.Controlli.Impostazioni
Imports Landador.DirectPing
Imports Landador.Driver.Dlms
Imports Landador.DriverTask
Imports Landador.Testi
Imports C1.Win.C1FlexGrid

Namespace Finestre
  Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Init "

    ''' <summary>
    ''' Builds the shared status image map and column setup once; frm_Load calls it before any menu
    ''' or settings are applied.
    ''' </summary>
    Private Sub init()

      Icon = AppSettingsModule.AppIcon
      NI.Icon = Icon
      SetText()
      NI.Text = App.Descrizione & mForCitect
      NI.Visible = True

      TabControl.Dock = DockStyle.Fill
      grdVariabili.Dock = DockStyle.Fill
      grdDisp.Dock = DockStyle.Fill
      grdConnessioni.Dock = DockStyle.Fill

      With mImgVariableMap
        ' Each image is fetched by the enum member's name, so the image list keys must spell the
        ' StatoEnum names exactly.
        .Add(StatoEnum.Disconnesso, MyImageList1.ImageList.Images(StatoEnum.Disconnesso.ToString))
        .Add(StatoEnum.Connesso, MyImageList1.ImageList.Images(StatoEnum.Connesso.ToString))
        .Add(StatoEnum.Errore, MyImageList1.ImageList.Images(StatoEnum.Errore.ToString))
        .Add(StatoEnum.Indefinito, MyImageList1.ImageList.Images(StatoEnum.Indefinito.ToString))
        .Add(StatoEnum.LastKnowValue, MyImageList1.ImageList.Images(StatoEnum.LastKnowValue.ToString))
      End With

      ' All three grids share one image map in column 0, so a cell whose value is a StatoEnum is
      ' drawn as its icon alone, centred.
      With grdVariabili.Cols(0)
        .ImageMap = mImgVariableMap
        .ImageAndText = False
        .ImageAlign = ImageAlignEnum.CenterCenter
      End With

      With grdDisp.Cols(0)
        .ImageMap = mImgVariableMap
        .ImageAndText = False
        .ImageAlign = ImageAlignEnum.CenterCenter
      End With

      With grdConnessioni.Cols(0)
        .ImageMap = mImgVariableMap
        .ImageAndText = False
        .ImageAlign = ImageAlignEnum.CenterCenter
      End With

      With grdConnessioni.Cols(StringResolver.ResolveString(-1299193761))
        ' Maps each connection type to its description so the column shows text instead of the
        ' stored value; Hashtable.Add throws if two entries share a TipoConnessione.
        Dim mapAllTipoConnDesc As New Hashtable
        For i As Integer = 0 To Application2.LanguageSetup.TipoConnessioneManager.Count - 1
          mapAllTipoConnDesc.Add(Application2.LanguageSetup.TipoConnessioneManager.Item(i).TipoConnessione, Application2.LanguageSetup.TipoConnessioneManager.Item(i).TipoConnessioneDescrizione)
        Next

        .DataMap = mapAllTipoConnDesc
      End With

      ' The tpStato page is removed at startup, so it is not shown unless other code adds it back.
      TabControl.TabPages.Remove(tpStato)

      ' The language usually equals the saved one here, so setLanguage skips the culture switch
      ' but still runs its caption, menu and grid refresh.
      setLanguage(Application2.Settings.Language)
    End Sub

#End Region

#Region " Form "
    'frm apertura
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Menu icons are loaded before init; setLanguage later reloads them with True.
      loadMenuIcons(False)

      init()


      msFileGeneraDBF.Visible = False

      msFileSep2.Visible = AppSettingsModule.IsImportExportVisible()
      msFileImporta.Visible = AppSettingsModule.IsImportExportVisible()
      msFileEsporta.Visible = AppSettingsModule.IsImportExportVisible()

      FileRecenti = Application2.Settings.FileRecenti

      With Application2.LicenceSettings
        ' Both counters are set from the stored codes first; the branch below then zeroes one of
        ' them depending on the licence kind.
        Application2.LicenceCounter.SetSerialNumber(.InstallationCode)
        Application2.LicenceCounter.SetLicenceNumber(.RegistrationCode)
      End With
      If Application2.LicenceSettings.SoftwareLicence Then
        Application2.LicenceCounter.SetLicenceNumber(0)
      Else
        Application2.ConnectionCounter.GetData()
        ' Only ConnectionCounter is read here, and its locked state decides which counter has its
        ' licence number set to 0.
        If Application2.ConnectionCounter.IsLocked() Then Application2.ConnectionCounter.SetLicenceNumber(0) Else Application2.LicenceCounter.SetLicenceNumber(0)
      End If

      With Application2.Settings
        msStrumentiAvvio.Checked = .Avviato
        msStrumentiExitWithNoClient.Checked = .ExitWithNoClient
        If .CaricaUltimaConf Then
          ' With no recent files there is nothing to reload, so both the reload flag and the
          ' reduced start are cleared; e.g. CaricaUltimaConf=True with an empty list opens a new
          ' project and never starts polling.
          If .FileRecenti.Count > 0 Then
            mNomeFile = .FileRecenti.Item(0).ToString()
          Else
            .CaricaUltimaConf = False
            .AvviaRidotto = False
          End If
        End If
        msStrumentiUltimoProgetto.Checked = .CaricaUltimaConf
        msStrumentiRidotto.Checked = .AvviaRidotto
        msStrumentiSimulation.Checked = .Simulation
      End With

      ' The last argument is True when the licence check fails.
      Application2.GetServerOpc().Initialize(500, Application2.Log, Not Application2.CheckLicence())
      Application2.RegisterTags()

      If Application2.Settings.AvviaRidotto Then
        ' In a reduced start the saved window settings are not applied and mSettingsReaded stays
        ' False, so frm_Closing will not overwrite them.
        Left = -32000 : Top = -32000
        WindowState = FormWindowState.Normal
      Else
        ' Marks that window settings were handled at startup; frm_Closing saves Impostazioni back
        ' only when this is True.
        mSettingsReaded = True

        Try
          ' Any exception while applying the saved window settings is swallowed, so a bad stored
          ' layout never stops startup.
          If Application2.Settings.SettingsFinestra IsNot Nothing Then
            Impostazioni = Application2.Settings.SettingsFinestra
          Else
            StartPosition = FormStartPosition.WindowsDefaultLocation
            WindowState = FormWindowState.Normal
          End If
        Catch ex As Exception
        End Try

      End If

      If msStrumentiUltimoProgetto.Checked Then
        fileApri(mNomeFile)
      Else
        msFileNuovo.PerformClick()
      End If

      ' Polling starts automatically only when both options are checked, so it always runs on the
      ' project just reopened and never on an empty new one.
      If msStrumentiAvvio.Checked AndAlso _
         msStrumentiUltimoProgetto.Checked Then
        startConnection(Connessione.TaskType.Polling)
      End If
    End Sub

    ' Set before Application.Exit: Mono's Exit raises Closing again for each open form.
    Private mUscita As Boolean

    'frm chiusura
    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
      ' Once an exit is under way, the repeated Closing events pass straight through without
      ' prompting or saving again.
      If mUscita Then Exit Sub
      If Application2.IsRunning() Then
        ' Only Yes and Cancel are handled: Yes saves first, Cancel aborts the close, and any other
        ' answer goes on closing without saving.
        Select Case MsgBox(My.Resources.TestiCommon.strModifiche, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel _
                           Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton1, _
                          My.Resources.TestiCommon.strModifiche2)
          Case MsgBoxResult.Yes : msFileSalva.PerformClick()
          Case MsgBoxResult.Cancel : e.Cancel = True : Exit Sub
        End Select
      End If

      With Application2.Settings
        .SettingsLog = Application2.Log.Impostazioni

        ' Window layout is stored only if it was applied at startup, i.e. not after a reduced
        ' start.
        If mSettingsReaded Then .SettingsFinestra = Impostazioni

        .FileRecenti = FileRecenti
        .Avviato = msStrumentiAvvio.Checked
        .CaricaUltimaConf = msStrumentiUltimoProgetto.Checked
        .AvviaRidotto = msStrumentiRidotto.Checked
        .Simulation = msStrumentiSimulation.Checked
        .Save(Application2.SettingsFilePath)
      End With

      ' Read after settings are saved, so settings persist whichever exit path follows.
      Dim clCount As Integer = Application2.GetServerOpc().ClientConnections
      If clCount = 0 AndAlso Application2.IsTagWriteEnabled() = False Then
        mUscita = True
        Application.Exit()
      Else
        If Application2.IsTagWriteEnabled() = True Then
          msStop.PerformClick()
        End If
        If clCount > 0 Then
          ' With clients connected the close is cancelled and the disconnect request is given
          ' IntervalTimerChiusura to act before TimerChiusura_Tick decides.
          mTimerChiusura = New System.Windows.Forms.Timer
          mTimerChiusura.Interval = IntervalTimerChiusura
          Application2.SetClientNotifyEnabled(True)
          Application2.Log.WriteInfo(My.Resources.TestiCommon.OPC_RequestDisconnect)
          Application2.GetServerOpc().RequestDisconnect()
          e.Cancel = True
          mTimerChiusura.Start()
        End If
      End If
    End Sub

    'frm chiusura (timer)
    Private Sub TimerChiusura_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerChiusura.Tick
      ' One-shot timer: stopped at once so the check below runs only once for each close attempt.
      mTimerChiusura.Stop()

      ' While client notification is still enabled the user decides; answering No leaves the form
      ' open, since frm_Closing already cancelled the close, and clears the flag.
      If Application2.IsClientNotifyEnabled() Then
        If MsgBox(My.Resources.TestiCommon.strOPC1, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, My.Resources.TestiCommon.strOPCServer3) = MsgBoxResult.Yes Then
          mUscita = True
          Application.Exit()
        End If
        Application2.SetClientNotifyEnabled(False)
      Else
        ' With notification already off, the app exits without asking.
        mUscita = True
        Application.Exit()
      End If
    End Sub

    Private Sub mTimerLicenza_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimerLicenza.Tick
      ' A failed licence check during a run stops writing the same way the Stop menu does and logs
      ' the demo message.
      If Application2.CheckLicence() = False Then
        msStop.PerformClick()
        Application2.Log.WriteInfo(My.Resources.TestiCommon.strDemoMode)
      End If
    End Sub

    'azzero menu di start stop
    Private Sub aggiornaMenu()
      msStart.Visible = Not Application2.IsTagWriteEnabled()
      msStop.Visible = Application2.IsTagWriteEnabled()

      tsStart.Enabled = Not Application2.IsTagWriteEnabled()
      tsStop.Enabled = Application2.IsTagWriteEnabled()

      msFileNuovo.Enabled = Not Application2.IsTagWriteEnabled()
      msFileApri.Enabled = Not Application2.IsTagWriteEnabled()
      tsNuovo.Enabled = Not Application2.IsTagWriteEnabled()
      tsApri.Enabled = Not Application2.IsTagWriteEnabled()

      tsConnessione.Enabled = Not Application2.IsTagWriteEnabled()
      tsDispositivo.Enabled = Not Application2.IsTagWriteEnabled()
      cmConnessione.Enabled = Not Application2.IsTagWriteEnabled()
      cmDispositivo.Enabled = Not Application2.IsTagWriteEnabled()
      tsVariabile.Enabled = Not Application2.IsTagWriteEnabled()
      cmVariabile.Enabled = Not Application2.IsTagWriteEnabled()

      msAddConnessione.Enabled = Not Application2.IsTagWriteEnabled()
      msAddDispositivo.Enabled = Not Application2.IsTagWriteEnabled()
      msAddVariabile.Enabled = Not Application2.IsTagWriteEnabled()

      ' Edit commands depend on focus as well, so they are recomputed right after.
      aggiornaMenuEdit()
    End Sub

    'azzero menu edit
    Private Sub aggiornaMenuEdit()
      ' Any exception is swallowed, so a failing check leaves the menu states as they were.
      Try
        Dim mCanEdit As Boolean
        ' Editing needs a selection in whichever of the tree or three grids has focus; any other
        ' focused control disables it.
        If Me.ActiveControl Is TV Then
          mCanEdit = TV.SelectedNode IsNot Nothing
        ElseIf Me.ActiveControl Is grdConnessioni Then
          mCanEdit = grdConnessioni.Selection.IsValid
        ElseIf Me.ActiveControl Is grdVariabili Then
          mCanEdit = grdVariabili.Selection.IsValid
        ElseIf Me.ActiveControl Is grdDisp Then
          mCanEdit = grdDisp.Selection.IsValid
        Else
          mCanEdit = False
        End If

        If Application2.IsTagWriteEnabled() Then
          msFileImporta.Enabled = False
          msFileEsporta.Enabled = False

          msEditTaglia.Enabled = False
          msEditCopia.Enabled = False
          msEditIncolla.Enabled = False
          msEditElimina.Enabled = False

          tsTaglia.Enabled = False
          tsCopia.Enabled = False
          tsIncolla.Enabled = False
          tsElimina.Enabled = False

          cmTaglia.Enabled = False
          cmCopia.Enabled = False
          cmIncolla.Enabled = False
          cmElimina.Enabled = False

        Else
          ' Import and export are offered only when a device node is selected in the tree.
          msFileImporta.Enabled = IsNodoDispositivo(TV.SelectedNode)
          msFileEsporta.Enabled = msFileImporta.Enabled

          msEditTaglia.Enabled = mCanEdit
          tsTaglia.Enabled = mCanEdit
          cmTaglia.Enabled = mCanEdit

          msEditCopia.Enabled = mCanEdit
          tsCopia.Enabled = mCanEdit
          cmCopia.Enabled = mCanEdit

          Dim canpaste As Boolean = False
          ' Only the first clipboard item's type is checked: variables paste only into a selected
          ' device from the tree or variables grid, while devices and connections can always be
          ' pasted.
          If mAppunti.Count > 0 Then
            If mAppunti(0).GetType Is GetType(Variabile) Then
              If Me.ActiveControl Is TV OrElse Me.ActiveControl Is grdVariabili Then
                canpaste = IsNodoDispositivo(TV.SelectedNode)
              End If
            ElseIf mAppunti(0).GetType Is GetType(Dispositivo) OrElse mAppunti(0).GetType Is GetType(Connessione) Then
              canpaste = True
            End If
          End If
          msEditIncolla.Enabled = canpaste
          tsIncolla.Enabled = canpaste
          cmIncolla.Enabled = canpaste

          msEditElimina.Enabled = mCanEdit
          tsElimina.Enabled = mCanEdit
          cmElimina.Enabled = mCanEdit
        End If

        ' Properties stays available even while writing, because it sits outside the
        ' IsTagWriteEnabled branch.
        msEditProprietà.Enabled = mCanEdit
        tsProperty.Enabled = mCanEdit
        cmProprietà.Enabled = mCanEdit

      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Focus changes and menu openings recompute the edit commands, because their state depends on
    ''' which control is active.
    ''' </summary>
    Private Sub eventiRicalcolaMenuEdit(ByVal sender As Object, ByVal e As EventArgs) Handles _
                    TV.Leave, TV.Enter, tpVariabili.Enter, msEdit.DropDownOpening, cmsTV.Opening, _
                    grdVariabili.Enter, grdDisp.Enter, tpDispositivi.Enter, tpConnessioni.Enter, _
                    grdConnessioni.Enter
      aggiornaMenuEdit()
    End Sub

#End Region

#Region "Estensioni"
    'GetNodoConnessione
    Public Function GetNodoConnessione(ByVal conn As Connessione) As ConnectionTreeNode
      ' Connections are root nodes keyed by name; the string indexer returns Nothing when no key
      ' matches.
      Dim ret As TreeNode = TV.Nodes.Item(conn.Name)
      If ret Is Nothing Then
        Return Nothing
      Else
        Return ret
      End If
    End Function

    'GetNodoDispositivo
    Public Function GetNodoDispositivo(ByVal disp As Dispositivo) As DeviceTreeNode
      ' A device is found in two steps, connection node then child keyed by device name; a device
      ' with no connection, or any missing node, gives Nothing.
      If disp.Connessione IsNot Nothing Then
        Dim tnConnessione As TreeNode = TV.Nodes.Item(disp.Connessione.Name)
        If tnConnessione IsNot Nothing Then
          Dim tnDisp As TreeNode = tnConnessione.Nodes.Item(disp.Name)
          If tnDisp IsNot Nothing Then
            Return tnDisp
          End If
        End If
      End If
      Return Nothing
    End Function

#End Region

#Region " Lingua "

    Private Sub msStrumentiItaliano_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiItaliano.Click
      setLanguage(Lingue.Italiano)
    End Sub

    Private Sub msStrumentiInglese_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiInglese.Click
      setLanguage(Lingue.Inglese)
    End Sub

    ''' <summary>
    ''' Cultures, help, language setup, icons and grid resources change only when the language
    ''' really changes; everything after the If runs on every call.
    ''' </summary>
    Private Sub setLanguage(ByVal lang As Lingue)
      With Application2.Settings
        If .Language <> lang Then
          .Language = lang
          Application2.HelpDocument.Chiudi()
          If .Language = Lingue.Inglese Then
            ' English uses the invariant culture for formatting while the other language sets UI
            ' and formatting culture alike.
            CultureManager.ApplicationUICulture = New CultureInfo(StringResolver.ResolveString(-1299193787))
            Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
          Else
            CultureManager.ApplicationUICulture = New CultureInfo(StringResolver.ResolveString(-1299193410))
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(StringResolver.ResolveString(-1299193410))
          End If

          Application2.SetHelpForLanguage(.Language)
          Application2.SetLanguageSetup(New ResourceDataLoader)

          ' Image keys are set again from their own values so the images resolve under the new
          ' language; each top-level menu item is cast to ToolStripMenuItem and only its direct
          ' dropdown items are handled.
          For Each tsiMain As ToolStripItem In mnuStrip.Items
            For Each tsiSub As ToolStripItem In CType(tsiMain, ToolStripMenuItem).DropDownItems
              MyImageList1.SetImageKeyTSI(tsiSub, MyImageList1.GetImageKeyTSI(tsiSub))
            Next
          Next
          For Each tsi As ToolStripItem In ts.Items
            MyImageList1.SetImageKeyTSI(tsi, MyImageList1.GetImageKeyTSI(tsi))
          Next

          Dim resources As New ComponentModel.ComponentResourceManager(GetType(frmMain))
          ' Resources are applied between BeginInit and EndInit so each grid takes the new layout
          ' in one update.
          grdVariabili.BeginInit()
          grdDisp.BeginInit()
          resources.ApplyResources(grdVariabili, StringResolver.ResolveString(-1299196863))
          resources.ApplyResources(grdDisp, StringResolver.ResolveString(-1299196807))
          grdVariabili.EndInit()
          grdDisp.EndInit()
        End If
      End With

      ' The suffix is appended only when not already present, so repeated calls do not stack it.
      If Not msAiutoAbout.Text.EndsWith(Landador.Configurazione.App.Descrizione & StringResolver.ResolveString(-1299193422)) Then msAiutoAbout.Text += Landador.Configurazione.App.Descrizione & StringResolver.ResolveString(-1299193422)

      SetText()
      ' The running marker is re-added because SetText rebuilds the title.
      If Application2.IsRunning() Then Text &= StringResolver.ResolveString(-1299206981)

      'switch delle lingue
      With Application2.Settings
        msStrumentiInglese.Checked = .Language = Lingue.Inglese
        msStrumentiItaliano.Checked = .Language = Lingue.Italiano
      End With
      setGridCaptionName()
      loadMenuIcons(True)
      aggiornaMenu()
      AggiornaGrids()
      TV.ExpandAll()

      '      L' OPC DA 20 al momento non lo usiamo e non credo lo useremo mai
      '      Pertanto, per non confondere il cliente si consiglia di disabilitare il menù OPC
      msStrumentiConfigServer.Visible = False
    End Sub

#End Region

#Region " Grid "

#Region " CaptionName "
    ''' <summary>
    ''' All three grids share this handler, so the Static flag is shared too: only the first paint
    ''' of any grid sets captions, and later language changes rely on setLanguage.
    ''' </summary>
    Private Sub grd_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _
                    grdVariabili.Paint, grdDisp.Paint, grdConnessioni.Paint
      Static changedLanguage As Boolean = True
      If changedLanguage Then
        setGridCaptionName()
        changedLanguage = False
      End If
    End Sub

    ''' <summary>
    ''' Connection and device columns are found by name, but variable columns by position 0 to 11,
    ''' so reordering grdVariabili columns would mislabel them.
    ''' </summary>
    Private Sub setGridCaptionName()
      With grdConnessioni
        .Cols(StringResolver.ResolveString(-1299217722)).Caption = My.Resources.TestiCommon.Status
        .Cols(StringResolver.ResolveString(-1299193435)).Caption = TestiComuni.Active
        .Cols(StringResolver.ResolveString(-1299209248)).Caption = TestiComuni.Nome

        .Cols(StringResolver.ResolveString(-1299193761)).Caption = My.Resources.TestiCommon.TipoConnessione
        .Cols(StringResolver.ResolveString(-1299193446)).Caption = My.Resources.TestiCommon.HostRemoto
        .Cols(StringResolver.ResolveString(-1299193461)).Caption = My.Resources.TestiCommon.PortaRemota
        .Cols(StringResolver.ResolveString(-1299193355)).Caption = My.Resources.TestiCommon.PortaCOM
        .Cols(StringResolver.ResolveString(-1299193372)).Caption = TestiComuni.Descrizione
      End With

      With grdDisp
        .Cols(StringResolver.ResolveString(-1299217722)).Caption = My.Resources.TestiCommon.Status
        .Cols(StringResolver.ResolveString(-1299209248)).Caption = TestiComuni.Nome
        .Cols(StringResolver.ResolveString(-1299193435)).Caption = TestiComuni.Active
        .Cols(StringResolver.ResolveString(-1299193372)).Caption = TestiComuni.Descrizione
      End With

      With grdVariabili
        .Cols(0).Caption = My.Resources.TestiCommon.Status
        .Cols(1).Caption = My.Resources.TestiCommon.Dispositivo
        .Cols(2).Caption = TestiComuni.Nome
        .Cols(3).Caption = TestiComuni.Valore
        .Cols(4).Caption = My.Resources.TestiCommon.NuovoValore
        .Cols(5).Caption = My.Resources.TestiCommon.LastReadTime
        .Cols(6).Caption = TestiComuni.Indirizzo
        .Cols(7).Caption = TestiComuni.TipoDato
        .Cols(8).Caption = My.Resources.TestiCommon.Scaled
        .Cols(9).Caption = TestiComuni.Active
        .Cols(10).Caption = My.Resources.TestiCommon.Sottoscritto
        .Cols(11).Caption = TestiComuni.Descrizione
      End With
    End Sub

#End Region

#End Region

#Region "  Menu "

#Region "  Dispositivi "

    ''' <summary>
    ''' Needs a device node, whose parent connection node is passed along; an OK result refreshes
    ''' the variable binding.
    ''' </summary>
    Public Sub ShowObjectList()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      If IsNodoConnessione(mNode) Then Exit Sub
      Dim ofrm As New ObjectListForm(mNode.Parent, mNode)
      If ofrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        bsVariabile.ResetBindings(False)
      End If
    End Sub

    Public Sub ReadObjectList()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      ' Only device nodes start a read; other nodes do nothing.
      If IsNodoDispositivo(mNode) Then
        Dim nodoDisp As DeviceTreeNode = mNode
        With nodoDisp
          ' The connection reads whichever device index is selected, so it is set before starting
          ' the task.
          .GetConnection().SelectedDeviceIndex = .Index
        End With
        TabControl.SelectedTab = tpLog
        Application2.SetRunning(True)

        ' The modal status form below blocks until the task ends or is closed, and msStop then
        ' stops it.
        startConnection(Connessione.TaskType.ReadObjectList)

        mStatusForm.Show(My.Resources.TestiDlms.ReadFromDeviceFormat(StringResolver.ResolveString(-1299193386)) & nodoDisp.Text, WindowOptions.Modal)
        msStop.PerformClick()

        With nodoDisp.GetDevice()
          ' An empty object list after the read is reported; otherwise the list dialog opens on
          ' the same node.
          If .ObjectList.Count = 0 Then
            MsgBox(My.Resources.TestiDlms.BadObjectList, MsgBoxStyle.OkOnly, StringResolver.ResolveString(-1299193386))
          Else
            ShowObjectList()
          End If
        End With
      End If
    End Sub

    Public Sub ReadSapAssignmentList()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      If IsNodoDispositivo(mNode) Then
        Dim nodoDisp As DeviceTreeNode = mNode

        With nodoDisp
          .GetConnection().SelectedDeviceIndex = .Index
        End With
        TabControl.SelectedTab = tpLog
        Application2.SetRunning(True)

        startConnection(Connessione.TaskType.ReadSapAssignmentList)

        mStatusForm.Show(My.Resources.TestiDlms.ReadFromDeviceFormat(StringResolver.ResolveString(-1299193408)) & nodoDisp.Text, WindowOptions.Modal)
        msStop.PerformClick()

        With nodoDisp.GetDevice()
          Dim StrVariables As String
          ' With an empty list a failure message is shown; otherwise one entry per element, with
          ' its SAP number and logical device name, is appended to the text.
          If .SapAssignmentList.Count = 0 Then
            StrVariables = My.Resources.TestiDlms.BadSapAssignment
          Else
            StrVariables = StringResolver.ResolveString(-1299193558)
            For Each sa As Landador.Driver.CosemIC.AssignmentElement In .SapAssignmentList
              StrVariables = StrVariables & StringResolver.ResolveString(-1299217297) & sa.Sap.ToString & StringResolver.ResolveString(-1299193484) & sa.LogicalDeviceName
            Next
          End If
          MsgBox(StrVariables, MsgBoxStyle.OkOnly, StringResolver.ResolveString(-1299193408))
        End With
      End If
    End Sub

    Public Sub ReadoutDevice()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      If IsNodoDispositivo(mNode) Then
        Dim nodoDisp As DeviceTreeNode = mNode
        With nodoDisp
          .GetConnection().SelectedDeviceIndex = .Index
        End With
        ' Unlike the other reads, SetRunning is called only after a readout that returned items.
        TabControl.SelectedTab = tpLog

        startConnection(Connessione.TaskType.Readout)

        mStatusForm.Show(My.Resources.TestiDlms.ReadFromDeviceFormat(StringResolver.ResolveString(-1299193492)) & nodoDisp.Text, WindowOptions.Modal)
        msStop.PerformClick()

        With nodoDisp
          If .GetConnection().ReadoutObjectList.Count > 0 Then
            TabControl.SelectedTab = tpVariabili
            Dim disp As Dispositivo = .GetDevice()
            ' The device selection is cleared and the variable binding detached before the
            ' device's variables are replaced.
            .GetConnection().SelectedDeviceIndex = -1
            bsVariabile.DataSource = Nothing

            ' A readout replaces every variable of the device. For a repeated address only the
            ' first item is kept. Names are numbered from the highest storage number in the list.
            disp.Variabili.Clear()
            Dim memorizzazioneMassima As Integer = DataItemHelper.MaxStorageNumber(.GetConnection().ReadoutObjectList)
            For Each obj As DataItem In .GetConnection().ReadoutObjectList
              With obj

                Dim v As New Variabile
                v.Name = obj.FormatName(memorizzazioneMassima)
                v.Indirizzo = .Code
                v.TipoDati = .DataType
                v.Description = .LookupDescription()
                ' An empty looked-up description falls back to the item's unit.
                If String.IsNullOrEmpty(v.Description) Then v.Description = .Unit
                v.Attivo = True
                v.Subscribed = False

                ' HasTimestamp is set from the item's qualifier only on variables that were added.
                If Not disp.IsPresentAddress(v.Indirizzo) Then
                  disp.Variabili.Add(v)

                  Dim readoutDate As Date
                  v.HasTimestamp = v.IsQualifierTimestamp(.Qualifier, readoutDate)
                End If
              End With
            Next
            ' Grids are refreshed once, after the whole list has been turned into variables.
            Application2.SetRunning(True)
            AggiornaGrids()
          Else
            ' An empty readout leaves the device's variables unchanged and shows a message.
            MsgBox(My.Resources.TestiDlms.BadReadout, MsgBoxStyle.OkOnly, StringResolver.ResolveString(-1299193492))
          End If
        End With
      End If
    End Sub

    Public Sub GenericProfile()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      If IsNodoConnessione(mNode) Then Exit Sub
      Dim ofrm As New ProfileReadForm(mNode.Parent, mNode)
      ' The profile dialog starts the read only when it returns Yes.
      If ofrm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
        ReadGenericProfile()
      End If
    End Sub

    Public Sub ReadGenericProfile()
      Dim mNode As TreeNode = TV.SelectedNode
      If mNode Is Nothing Then Exit Sub
      If IsNodoDispositivo(mNode) Then
        Dim nodoDisp As DeviceTreeNode = mNode
        With nodoDisp
          .GetConnection().SelectedDeviceIndex = .Index
        End With
        TabControl.SelectedTab = tpLog

        ' Nothing is checked after the stop; the read result is not inspected here.
        startConnection(Connessione.TaskType.ReadGenericProfile)

        mStatusForm.Show(My.Resources.TestiDlms.ReadFromDeviceFormat(StringResolver.ResolveString(-1299193502)) & nodoDisp.Text, WindowOptions.Modal)
        msStop.PerformClick()
      End If
    End Sub

#End Region

#End Region

  End Class
End Namespace
