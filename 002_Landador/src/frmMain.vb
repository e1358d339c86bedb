#Region " Imports "
Imports System.Windows.Forms
Imports System.Drawing
Imports Landador.Configurazione
Imports System.IO
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.ServiceModel
Imports System.Timers
Imports System.Threading
Imports Landador.Controlli.Renderer
Imports Landador.Communication
#End Region

''' <summary>
''' Main window of the service manager. One side installs, uninstalls, starts and stops the Windows
''' service and registers it as an OPC server. The other side connects to the service over a duplex
''' net.tcp channel to edit its settings and start or stop its application. Nearly every action ends
''' in isInstalledToForm or UpdateUI, which recompute which buttons are enabled from the service
''' status and the channel state.
''' </summary>
Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private Const SUFFISSO_MODIFICATO As String = " *"

    ''' <summary>
    ''' Variabile che serve per l'installazione e la disinstallazione del servizio
    ''' </summary>
    ''' <remarks></remarks>
    Private mServiceController As System.ServiceProcess.ServiceController = Nothing

#Region " Impostazioni Finestra "

    ''' <summary>
    ''' The getter builds a fresh snapshot from mLeft/mTop/mWidth/mHeight rather than the live
    ''' bounds, so a maximized window saves its last normal rectangle together with WindowState
    ''' Maximized.
    ''' </summary>
    Public Property Impostazioni() As ImpostazioniFinestra
        Get
            Dim imp As New ImpostazioniFinestra
            With imp
                .Left = Me.mLeft
                .Top = Me.mTop
                .Width = Me.mWidth
                .Height = Me.mHeight
                .WindowState = Me.WindowState
                .LoggerColumnsWidths.Clear()
                For t As Integer = 0 To LogServizio.Columns.Count - 1
                    .LoggerColumnsWidths.Add(LogServizio.Columns(t).Width)
                Next
            End With
            Return imp
        End Get
        Set(ByVal value As ImpostazioniFinestra)
            ' SetBounds runs first so the normal rectangle is in place before any maximize. A
            ' saved Minimized state is never applied, so a restored window never opens minimized.
            With value
                Me.SetBounds(.Left, .Top, .Width, .Height)
                If value.WindowState <> FormWindowState.Minimized Then
                    Me.WindowState = .WindowState
                End If
                ' Lets the pending layout messages run before the log columns are resized.
                Application.DoEvents()
                ' Saved widths are applied only when their count matches the current columns. For
                ' example, 4 saved widths against a 5-column log are ignored and the designer
                ' widths stay.
                If (Not value.LoggerColumnsWidths Is Nothing) AndAlso (LogServizio.Columns.Count = value.LoggerColumnsWidths.Count) Then
                    For j As Integer = 0 To LogServizio.Columns.Count - 1
                        LogServizio.Columns(j).Width = value.LoggerColumnsWidths(j)
                    Next
                End If
            End With
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Settings of the remote service as last assigned through ServiceSetting. The option handlers
    ''' write into this object, and btnInviaModifiche sends it back.
    ''' </summary>
    Dim mServiceSetting As ServiceSettings

    ''' <summary>
    ''' One callback context shared by every channel factory that startClientChannel creates.
    ''' Messages pushed by the service land in its ChannelCallbackHandler.
    ''' </summary>
    Private mInstanceContext As InstanceContext = New InstanceContext(New ChannelCallbackHandler)

    ''' <summary>
    ''' Same object as mClientChannel, seen as IChannel so its state events reach the mChannel_*
    ''' handlers. Nothing means disconnected, and UpdateUI relies on that.
    ''' </summary>
    Private WithEvents mChannel As System.ServiceModel.Channels.IChannel

    Private mClientChannel As IServiceChannel

    ''' <summary>
    ''' Dirty flag for mServiceSetting. While True and connected, the send-changes button is
    ''' enabled.
    ''' </summary>
    Private mModificato As Boolean = False


    ''' <summary>
    ''' Polls every 100 ms while the service is changing state. The form's Load sets
    ''' SynchronizingObject so Elapsed runs on the UI thread.
    ''' </summary>
    Private WithEvents mServiceStatusTimer As New Timers.Timer(100)

    Private mEP As New ErrorProvider

    ''' <summary>
    ''' Last bounds seen while the window was in Normal state, kept by dimensioni_Resize and read by
    ''' the Impostazioni getter.
    ''' </summary>
    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer

    Private mColor As Color = System.Drawing.Color.AliceBlue

#Region " Resize "
    ''' <summary>
    ''' Updates only in Normal state, so maximizing or minimizing never overwrites the rectangle
    ''' that will be saved.
    ''' </summary>
    Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move, Me.Resize

        If Me.WindowState = FormWindowState.Normal Then
            mLeft = Me.Left
            mTop = Me.Top
            mWidth = Me.Width
            mHeight = Me.Height
        End If
    End Sub
#End Region

    Public Property ServiceSetting() As ServiceSettings
        Get
            Return mServiceSetting
        End Get
        Set(ByVal value As ServiceSettings)
            ' Assigning the checkboxes and radio buttons below raises their CheckedChanged
            ' handlers, which set mModificato to True. That is why the flag is reset only after
            ' all controls are filled.
            mServiceSetting = value
            With mServiceSetting
                Me.chkStartChannelOnStart.Checked = .StartChannelOnStart
                Me.chkStartAppOnStart.Checked = .StartAppOnStart
                Me.chkExitWithNoClient.Checked = .ExitWithNoClient
                Me.lblProjectFile.Text = .ProjectFile
                Me.rbItaliano.Checked = .Language = Lingue.Italiano
                ' The two radio buttons stay complementary: any language other than Italiano shows
                ' as Inglese.
                Me.rbInglese.Checked = Not (Me.rbItaliano.Checked)
            End With
            mModificato = False
            Me.UpdateUI()
        End Set
    End Property


    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Selects the large renderer after the designer controls exist.
        Controlli.Renderer.Utils.SetManagerRenderer(Controlli.Renderer.Utils.RendererType.Large)
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Landador

        ' Without this, Elapsed would fire on a thread-pool thread and touch controls off the UI
        ' thread.
        mServiceStatusTimer.SynchronizingObject = Me
        mServiceStatusTimer.AutoReset = True

        rendering()

        ' The service status is read before UpdateUI so the service buttons are correct at first
        ' paint.
        Me.isInstalledToForm()
        Me.UpdateUI()

        ' Any failure while restoring the saved window leaves the designer layout in place.
        Try

            'Accedi alle impostazioni dell'utente dalla finestra visuale 
            'ripristina frmMain nella posizione, dimensione e stato
            If Not Landador.Setting.SettingsFinestra Is Nothing Then Me.Impostazioni() = Landador.Setting.SettingsFinestra
        Catch ex As Exception

        End Try


        With Landador.Setting
            txtServer.Text = .Server
            lblServiceFilePath.Text = .ServiceFilePath
            msServiceAutoscroll.Checked = ServiceLogger.Autoscroll
            msAppAutoscroll.Checked = ApplicationLogger.Autoscroll

        End With

        ' Setting.Language already equals the argument here, so setLanguage skips the culture
        ' switch and only completes the About menu text, the caption and the language checkmarks.
        Me.setLanguage(Setting.Language)

    End Sub

    ''' <summary>
    ''' Verifica che il file path di setup (Dlms.EXE) sia corretto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isServiceFilePathOK() As Boolean
        ' Returns False when the configured executable is missing. It then also writes the missing
        ' path to the service log and brings that log tab forward so the user sees why the action
        ' stopped.
        Dim imp As Landador.Settings = Setting

        If File.Exists(imp.ServiceFilePath) = False Then
            ServiceLogger.WriteError(My.Resources.Testi.FileNotFoundFormat(imp.ServiceFilePath))
            Me.TabControl.SelectedTab = Me.tpLogSrv
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Saves the service-log settings, the window snapshot and the server address before the base
    ''' close proceeds.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        With Landador.Setting
            .SettingsServiceLog = ServiceLogger.Impostazioni
            .SettingsFinestra = Impostazioni
            .Server = txtServer.Text
            .Save()
        End With
        MyBase.OnClosing(e)
    End Sub

    Private Sub rendering()
        mColor = Color.FromArgb(255, 196, 218, 250)
        Me.BackColor = mColor
        Me.mnuStrip.BackColor = mColor
        Me.ss.BackColor = mColor

    End Sub

#Region " Install Service "


    ''' <summary>
    ''' Lets UpdateUI re-post itself to the UI thread through BeginInvoke.
    ''' </summary>
    Private delegate Sub UpdateUIDel()

    ''' <summary>
    ''' Besides the clock, each tick re-reads the service status, so changes made outside this
    ''' window also show up.
    ''' </summary>
    Private Sub Timer1Secondo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1Secondo.Tick
        slOra.Text = Now.ToLongTimeString
        slData.Text = Now.ToShortDateString
        Me.isInstalledToForm()

    End Sub

    Private Sub msFileEsci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileEsci.Click
        Me.Close()

    End Sub

    Private Sub msStrumentiOpzioni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msStrumentiOpzioni.Click
        ' The dialog result is not used here. Whatever the dialog does to ServiceLogger stays
        ' local to it.
        ServiceLogger.ShowSettingForm(Me.Icon, Nothing, True, True, True, True, True, True)
    End Sub

    Private Sub msAiutoAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAiutoAbout.Click

        ' The About dialog is shown modally and disposed right after it closes.
        Dim frm As Landador.Finestre.frmAbout = New Landador.Finestre.frmAbout
        With frm
            .Width += 50
            .LogoImage = Landador.Res.CommonRes.LogoAboutLandador
            .Web = Landador.Res.CommonRes.CompanyWEB
            .Email = Landador.Res.CommonRes.CompanyEmail
            .ApplicationName = App.Descrizione
            .Version = App.VersioneConRevisione
            .Company = App.Azienda
            .Copyright = App.Copyright
            .ByLandador = False
            .ShowDialog(Me)
            .Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Disposes the previous controller, then scans all installed services for the exact name
    ''' "DlmsService". mServiceController stays Nothing when no match is found or when enumeration
    ''' throws NotImplementedException. Every caller treats Nothing as not installed.
    ''' </summary>
    Private Sub getServiceController()
        If Not mServiceController Is Nothing Then mServiceController.Dispose()
        mServiceController = Nothing
        Try
            Dim controllers As ServiceController() = ServiceController.GetServices
            For Each sc As ServiceController In controllers
                If sc.ServiceName = "DlmsService" Then
                    mServiceController = sc
                    Return
                End If
            Next
        Catch ex As NotImplementedException
            'Mono non gestisce i servizi (ServiceController): nessun servizio trovato, cioè servizio non installato
        End Try
    End Sub

    ''' <summary>
    ''' Statuses without their own text fall to the enum name in upper case. For example,
    ''' PausePending shows as "PAUSEPENDING".
    ''' </summary>
    Private Function srvStatusToString(ByVal s As ServiceControllerStatus) As String
        Select Case s
            Case ServiceControllerStatus.Running
                Return My.Resources.Testi.SrvStateRunning
            Case ServiceControllerStatus.Paused
                Return My.Resources.Testi.SrvStatePaused
            Case ServiceControllerStatus.Stopped
                Return My.Resources.Testi.SrvStateStopped
            Case ServiceControllerStatus.StartPending
                Return My.Resources.Testi.SrvStateStartPending
            Case ServiceControllerStatus.StopPending
                Return My.Resources.Testi.SrvStateStopPending
            Case Else : Return s.ToString.ToUpper
        End Select
    End Function
    ''' <summary>
    ''' Central refresh of the service side of the window, called by the clock tick, the status
    ''' timer, the install and start/stop buttons and setLanguage. Start is enabled only when the
    ''' service is Stopped and Stop only when it is Running. Uninstall needs an installed, stopped
    ''' service. The registry buttons need the service either stopped or not installed.
    ''' </summary>
    Private Sub isInstalledToForm()
        getServiceController()
        If Not mServiceController Is Nothing Then
            Me.lblIsInstalled.Text = My.Resources.Testi.ServiceInstalled
            Me.lblStatoServizio.Text = srvStatusToString(mServiceController.Status)

            ' Example: Running gives start off, stop on, uninstall off and registry off.
            ' StartPending disables both start and stop until the status timer sees a final state.
            Select Case mServiceController.Status
                Case ServiceControllerStatus.Stopped
                    Me.btnServiceStart.Enabled = True
                    Me.btnServiceStop.Enabled = False
                Case ServiceControllerStatus.Running
                    Me.btnServiceStart.Enabled = False
                    Me.btnServiceStop.Enabled = True
                Case Else
                    Me.btnServiceStart.Enabled = False
                    Me.btnServiceStop.Enabled = False
            End Select

        Else
            Me.lblIsInstalled.Text = My.Resources.Testi.ServiceNotInstalled
            Me.lblStatoServizio.Text = String.Empty

            Me.btnServiceStart.Enabled = False
            Me.btnServiceStop.Enabled = False
        End If

        Me.btnInstalla.Enabled = (mServiceController Is Nothing)
        Me.btnDisinstalla.Enabled = ((Not (mServiceController Is Nothing)) AndAlso (mServiceController.Status = ServiceControllerStatus.Stopped))

        If ((Not (mServiceController Is Nothing)) AndAlso (mServiceController.Status = ServiceControllerStatus.Stopped)) OrElse (mServiceController Is Nothing) Then
            Me.btnRegistryAdd.Enabled = True
            Me.btnRegistryRemove.Enabled = True
        Else
            Me.btnRegistryAdd.Enabled = False
            Me.btnRegistryRemove.Enabled = False
        End If

        ' Applied last so it overrides every rule above. Without administrator rights all service
        ' and registry actions stay disabled and the warning is shown.
        If Utils.UserUtils.IsAdministrator = False Then
            Me.btnServiceStart.Enabled = False
            Me.btnServiceStop.Enabled = False
            Me.btnRegistryAdd.Enabled = False
            Me.btnRegistryRemove.Enabled = False
            Me.btnInstalla.Enabled = False
            Me.btnDisinstalla.Enabled = False
            Me.lblAvvertimento.Visible = True
            Me.pbWarning.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Runs the installer on the configured executable and captures whatever it writes to Console
    ''' into a memory stream. That text is then written to the service log as one info entry.
    ''' </summary>
    Private Sub btnInstalla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstalla.Click
        If isServiceFilePathOK() = False Then Return

        ' The original console writer is kept outside the Try so the Catch can restore it when the
        ' installer throws.
        Dim tw As TextWriter = Console.Out
        Try
            Me.Cursor = Cursors.WaitCursor
            'Mi creo uno stream di memoria, dove dirotterò l'output della installazione
            Dim ms As New MemoryStream
            'Uno stream writer per la conversione da char a byte
            Dim sw As New StreamWriter(ms)
            Dim sr As StreamReader
            'Dirotto la console sul mio stream
            Console.SetOut(sw)
            'Non mi rimane che fare l'installazione
            ManagedInstallerClass.InstallHelper(New String() {Landador.Setting.ServiceFilePath})
            'Ripristino il vecchio Output
            Console.SetOut(tw)
            'A questo punto ho in ms la registrazione di quello che è uscito, lo leggo
            sw.Flush()
            sr = New StreamReader(ms)
            ' The writer left the stream positioned at its end. Rewinding to 0 is needed or
            ' ReadToEnd returns nothing.
            ms.Position = 0
            Dim str As String = sr.ReadToEnd
            sr.Close()
            sw.Close()
            ServiceLogger.WriteInfo(str.Trim)
        Catch ex As Exception
            Console.SetOut(tw)
            ServiceLogger.WriteError(ex.ToString())
        End Try
        Me.Cursor = Cursors.Default

        ' Re-read the service so the install and uninstall buttons swap.
        Me.isInstalledToForm()
    End Sub

    ''' <summary>
    ''' Same capture sequence as btnInstalla_Click, with the uninstall switch added.
    ''' </summary>
    Private Sub btnDisinstalla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisinstalla.Click
        If isServiceFilePathOK() = False Then Return
        Dim tw As TextWriter = Console.Out
        Try
            Me.Cursor = Cursors.WaitCursor
            'Mi creo uno stream di memoria, dove dirotterò l'output della installazione
            Dim ms As New MemoryStream
            'Uno stream writer per la conversione da char a byte
            Dim sw As New StreamWriter(ms)
            Dim sr As StreamReader
            'Dirotto la console sul mio stream
            Console.SetOut(sw)

            ' "/u" makes InstallHelper uninstall instead of install.
            ManagedInstallerClass.InstallHelper(New String() {"/u", Landador.Setting.ServiceFilePath})

            'Ripristino il vecchio Output
            Console.SetOut(tw)
            'A questo punto ho in ms la registrazione di quello che è uscito, lo leggo
            sw.Flush()
            sr = New StreamReader(ms)
            ms.Position = 0
            Dim str As String = sr.ReadToEnd
            sr.Close()
            sw.Close()
            ServiceLogger.WriteInfo(str.Trim)
        Catch ex As Exception
            Console.SetOut(tw)
            ServiceLogger.WriteError(ex.ToString())
        End Try
        Me.Cursor = Cursors.Default
        Me.isInstalledToForm()
    End Sub

    ''' <summary>
    ''' The button is enabled only while a controller exists and is Stopped. The status timer starts
    ''' only when Start did not throw, and it then polls until the service settles.
    ''' </summary>
    Private Sub btnServiceStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceStart.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            mServiceController.Start()
            Me.mServiceStatusTimer.Start()
            Me.isInstalledToForm()
        Catch ex As Exception
            ServiceLogger.WriteException(ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnServiceStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceStop.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' A failed Stop is only logged. The timer and the refresh below still run, so the
            ' buttons reflect the real state.
            mServiceController.Stop()

        Catch ex As Exception
            ServiceLogger.WriteException(ex.Message)
        End Try
        Me.mServiceStatusTimer.Start()
        Me.isInstalledToForm()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Client "
    Private Sub btnConnetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnetti.Click
        startClientChannel()
    End Sub

    Private Sub btnDisconnetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnetti.Click
        stopClientChannel()
    End Sub


    Private Sub startClientChannel()
        ' 52428800 bytes is 50 × 1024 × 1024, i.e. 50 MiB. It is used for the message, buffer and
        ' per-read limits alike.
        Dim maxMessageSize As Integer = 52428800
        Dim endpoint As New EndpointAddress("net.tcp://" & Landador.Setting.Server & "/ServiceServer")
        Dim binding As New NetTcpBinding(SecurityMode.Transport)
        binding.MaxReceivedMessageSize = maxMessageSize
        binding.MaxBufferSize = maxMessageSize
        binding.ReaderQuotas.MaxBytesPerRead = maxMessageSize

        Dim channelFactory As New DuplexChannelFactory(Of IServiceChannel)(mInstanceContext, binding, endpoint)

        mClientChannel = channelFactory.CreateChannel()
        ' Assigned before Connect so the Opening/Opened/Faulted events of this attempt already
        ' reach the handlers.
        Me.mChannel = mClientChannel

        Try
            ' After a successful Connect, the service is asked for its settings and application
            ' state, and the dirty flag is cleared. If any call throws, only the message is
            ' logged.
            Me.mClientChannel.Connect()
            ServiceLogger.WriteInfo(My.Resources.Testi.InitConnectionOKFormat(Landador.Setting.Server))
            Me.mClientChannel.GetSettings()
            Me.mClientChannel.RefreshApplication()
            mModificato = False
            Me.UpdateUI()
        Catch ex As Exception
            ServiceLogger.WriteError(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Sends Disconnect only while the channel is Opened, since a closed or faulted channel cannot
    ''' carry it. Abort then tears the channel down in every case, and both references are cleared
    ''' before the UI refresh.
    ''' </summary>
    Public Sub stopClientChannel()
        If (Not mChannel Is Nothing) AndAlso (mChannel.State = CommunicationState.Opened) Then
            Try
                Me.mClientChannel.Disconnect()
            Catch ex As Exception
                ServiceLogger.WriteError(ex.ToString)
            End Try
        End If
        If Not mChannel Is Nothing Then mChannel.Abort()
        Me.mChannel = Nothing
        Me.mClientChannel = Nothing
        Me.UpdateUI()
    End Sub


    Friend ReadOnly Property ClientChannel() As IServiceChannel
        Get
            Return Me.mClientChannel
        End Get
    End Property

    ''' <summary>
    ''' mClientChannel and mChannel are always set and cleared together, so checking one and reading
    ''' the state of the other refers to the same channel.
    ''' </summary>
    Friend ReadOnly Property ClientChannelConnected() As Boolean
        Get
            Return ((Not Me.mClientChannel Is Nothing) AndAlso (Me.mChannel.State = CommunicationState.Opened))
        End Get
    End Property


    ''' <summary>
    ''' Closed and Faulted both drop the channel references, so UpdateUI switches the window back to
    ''' the disconnected layout.
    ''' </summary>
    Private Sub mChannel_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Closed
        Me.mChannel = Nothing
        Me.mClientChannel = Nothing
        ServiceLogger.WriteTrace("Channel Closed.")
        Me.UpdateUI()
    End Sub

    Private Sub mChannel_Opening(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Opening
        ServiceLogger.WriteTrace("Channel Opening.")
    End Sub

    Private Sub mChannel_Closing(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Closing
        ServiceLogger.WriteTrace("Channel Closing.")
    End Sub

    Private Sub mChannel_Faulted(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Faulted
        Me.mChannel = Nothing
        Me.mClientChannel = Nothing
        ServiceLogger.WriteTrace("Channel Faulted.")
        Me.UpdateUI()
    End Sub

    Private Sub mChannel_Opened(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Opened
        ServiceLogger.WriteTrace("Channel Opened.")
    End Sub

    ''' <summary>
    ''' Edits a copy of the service log settings through a temporary Log object. Only OK writes them
    ''' into mServiceSetting and marks them dirty. Nothing reaches the service until the
    ''' send-changes button is used.
    ''' </summary>
    Private Sub btnServiceLogOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceLogOptions.Click
        Dim esito As DialogResult
        Dim serviceLog As New Landador.McLog.Log("Log del servizio", False)

        serviceLog.Impostazioni = Me.mServiceSetting.SettingsServiceLog
        esito = serviceLog.ShowSettingForm(Me.Icon, Nothing, True, True, True, True, True, True)

        If esito = DialogResult.OK Then
            Me.mServiceSetting.SettingsServiceLog = serviceLog.Impostazioni
            Me.mModificato = True
            Me.UpdateUI()
        End If

        serviceLog.Dispose()
    End Sub


    ''' <summary>
    ''' Each option handler copies its control into mServiceSetting and marks it dirty. The
    ''' ServiceSetting setter clears the flag again after it fills these controls.
    ''' </summary>
    Private Sub chkStartChannelOnStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartChannelOnStart.CheckedChanged
        Me.mServiceSetting.StartChannelOnStart = Me.chkStartChannelOnStart.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    Private Sub chkStartAppOnStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartAppOnStart.CheckedChanged
        Me.mServiceSetting.StartAppOnStart = Me.chkStartAppOnStart.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    Private Sub chkExitWithNoClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExitWithNoClient.CheckedChanged
        Me.mServiceSetting.ExitWithNoClient = Me.chkExitWithNoClient.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so one switch fires twice: once for the one unchecked and once
    ''' for the one checked. Both calls store the same language.
    ''' </summary>
    Private Sub rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItaliano.CheckedChanged, rbInglese.CheckedChanged
        If Me.rbItaliano.Checked Then
            Me.mServiceSetting.Language = Lingue.Italiano
        Else
            Me.mServiceSetting.Language = Lingue.Inglese
        End If
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    Private Sub btnInviaModifiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInviaModifiche.Click
        ' Sends the whole settings object, not only the changed fields.
        Me.mClientChannel.SetSettings(Me.mServiceSetting)
    End Sub

    ''' <summary>
    ''' Safe to call from any thread: off the UI thread it re-posts itself with BeginInvoke and
    ''' returns, so channel events can call it directly.
    ''' </summary>
    Public Sub UpdateUI()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New UpdateUIDel(AddressOf UpdateUI))
            Return
        End If

        ' "Connected" here means only that a channel object exists, not that its state is Opened.
        Dim cliOpened As Boolean = (Not Me.mChannel Is Nothing)

        'Gruppo Connessione
        Me.txtServer.Enabled = Not cliOpened
        ' Connect also needs a server address that passes the text box's pattern check.
        Me.btnConnetti.Enabled = (Not cliOpened) AndAlso (Me.txtServer.IsValid)
        Me.btnDisconnetti.Enabled = cliOpened

        'Gruppo Opzioni
        Me.btnServiceLogOptions.Enabled = cliOpened
        Me.gbOpzioni.Enabled = cliOpened
        Me.btnInviaModifiche.Enabled = cliOpened AndAlso mModificato

        'Gruppo Applicazione
        Me.btnStartApplication.Enabled = cliOpened AndAlso Not (ApplicationIsStarted)
        Me.btnStopApplication.Enabled = cliOpened AndAlso ApplicationIsStarted
        Me.btnAppLogOptions.Enabled = cliOpened
        Me.lblStatoApplicazione.Text = If(ApplicationIsStarted, My.Resources.Testi.ApplicationStarted, My.Resources.Testi.ApplicationStopped)

    End Sub

    Private Sub btnOpenProjectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenProjectFile.Click
        Dim dlg As New OpenFileDialog()

        ' Only .mosX project files are offered, and the chosen path is stored in the service
        ' settings as an unsent change.
        dlg.Filter = "File MosX (*.mosX)|*.mosX"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True
        dlg.CheckFileExists = True

        If dlg.ShowDialog() = DialogResult.OK Then
            Me.mServiceSetting.ProjectFile = dlg.FileName
            Me.lblProjectFile.Text = dlg.FileName
            Me.mModificato = True
            Me.UpdateUI()
        End If

    End Sub

    Private Sub btnStartApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartApplication.Click
        ' Start and stop go only to the service. The state label changes when UpdateUI next runs.
        Me.mClientChannel.StartApplication()

    End Sub

    Private Sub btnStopApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopApplication.Click
        Me.mClientChannel.StopApplication()
    End Sub

    Private Sub btnAppLogOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppLogOptions.Click
        ' The application log settings are sent to the service only when the dialog closes with
        ' OK.
        If ApplicationLogger.ShowSettingForm(Me.Icon, Nothing, True, True, True, True, True, True) = DialogResult.OK Then
            Me.mClientChannel.SetAppSettings(ApplicationLogger.Impostazioni)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Keeps polling while the service is in any transitional state. For example, StartPending
    ''' returns early and is checked again 100 ms later. Running, Stopped or no service at all stops
    ''' the timer.
    ''' </summary>
    Private Sub mServiceStatusTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mServiceStatusTimer.Elapsed
        Me.isInstalledToForm()
        If (Not mServiceController Is Nothing) AndAlso ((mServiceController.Status <> ServiceControllerStatus.Running) AndAlso (mServiceController.Status <> ServiceControllerStatus.Stopped)) Then
            Return
        End If
        Me.mServiceStatusTimer.Stop()
    End Sub


    Private Sub msAppCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAppCancella.Click
        LogApp.Items.Clear()
    End Sub

    Private Sub msAppAutoscroll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAppAutoscroll.Click
        ApplicationLogger.Autoscroll = Not (ApplicationLogger.Autoscroll)
        Me.msAppAutoscroll.Checked = ApplicationLogger.Autoscroll
    End Sub

    Private Sub msServiceCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msServiceCancella.Click
        LogServizio.Items.Clear()
    End Sub

    Private Sub msServiceAutoscroll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msServiceAutoscroll.Click
        ServiceLogger.Autoscroll = Not (ServiceLogger.Autoscroll)
        Me.msServiceAutoscroll.Checked = ServiceLogger.Autoscroll
    End Sub

    ''' <summary>
    ''' A valid address clears the error icon and is saved to Setting.Server at once. An invalid one
    ''' shows the pattern's message and leaves the last valid address in Setting.
    ''' </summary>
    Private Sub txtServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServer.TextChanged
        Dim tb As Controlli.RegExTextBox = sender
        If tb.IsValid Then
            mEP.SetError(tb, String.Empty)
            Setting.Server = Me.txtServer.Text
        Else
            mEP.SetError(tb, tb.GetErrorMessage)
        End If
        Me.UpdateUI()
    End Sub

    Private Sub btnServiceFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceFilePath.Click
        Dim dlg As New OpenFileDialog()

        ' The filter lets only a file named exactly Dlms.exe be picked. The path goes to the
        ' application settings, not the service settings.
        dlg.Filter = "Servizio OPC (Dlms.exe)|Dlms.exe"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True
        dlg.CheckFileExists = True

        If dlg.ShowDialog() = DialogResult.OK Then
            Setting.ServiceFilePath = dlg.FileName
            Me.lblServiceFilePath.Text = dlg.FileName
        End If
    End Sub


    Private Sub msStrumentiInglese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiInglese.Click
        Me.setLanguage(Lingue.Inglese)
    End Sub

    Private Sub msStrumentiItaliano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiItaliano.Click
        setLanguage(Lingue.Italiano)
    End Sub

    ''' <summary>
    ''' The culture switch runs only when the language actually changes. The About menu text, the
    ''' caption and the checkmarks below are refreshed on every call.
    ''' </summary>
    Private Sub setLanguage(ByVal lang As Lingue)
        Dim imp As Settings = Setting
        Dim ci As Globalization.CultureInfo
        If imp.Language <> lang Then
            imp.Language = lang
            If imp.Language = Lingue.Inglese Then
                ' "en" selects neutral English, and every other value selects Italian (Italy).
                ci = New Globalization.CultureInfo("en")
            Else
                ci = New Globalization.CultureInfo("it-IT")
            End If
            Utils.CultureManager.ApplicationUICulture = ci

            Dim toolItem As ToolStripItem
            Dim toolSubItem As ToolStripItem


            For Each toolItem In mnuStrip.Items
                ' Every top-level menu item is cast to ToolStripMenuItem. Each sub-item's image
                ' key is read and written back, which re-applies its image after the culture
                ' change.
                For Each toolSubItem In DirectCast(toolItem, ToolStripMenuItem).DropDownItems
                    Me.VisionIl16.SetImageKeyTSI(toolSubItem, Me.VisionIl16.GetImageKeyTSI(toolSubItem))
                Next
            Next

            'Translate frmMain explicitly
            Me.UpdateUI()
            Me.isInstalledToForm()
        End If


        'Completo il menu item aiuti
        Dim nome As String = App.Nome & ""
        ' The EndsWith guard keeps repeated calls from appending the name more than once.
        If Not msAiutoAbout.Text.EndsWith(nome) Then msAiutoAbout.Text += nome

        'Modifico il caption del Form, per avere anche la versione
        Me.Text = " " + App.Descrizione + " - " + App.VersioneConRevisione

        Me.msStrumentiInglese.Checked = (imp.Language = Lingue.Inglese)
        Me.msStrumentiItaliano.Checked = (imp.Language = Lingue.Italiano)
        imp = Nothing
    End Sub

    Private Sub btnRegistryAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistryAdd.Click
        If isServiceFilePathOK() = False Then Return

        Try
            ' Existing registrations are deleted before new ones are added, so clicking again
            ' re-registers cleanly instead of stacking entries.
            Dim reg As New RegistryOPC("Landador OPC Server Dlms", "{E776B3CE-AF93-40B8-861E-B01947CF412D}", "Landador.DLMS.1", Landador.Configurazione.App.Path, "DlmsService")
            reg.EliminaRegistrazioni()
            reg.AggiungiRegistrazioni(True)
            ServiceLogger.WriteInfo(My.Resources.Testi.OPC_Register_OK)
        Catch ex As Exception
            ServiceLogger.WriteError(ex.ToString)
        End Try
    End Sub

    Private Sub btnRegistryRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistryRemove.Click
        If isServiceFilePathOK() = False Then Return

        Try
            ' Built with the same arguments as in btnRegistryAdd_Click so it removes exactly what
            ' that method registers.
            Dim reg As New RegistryOPC("Landador OPC Server Dlms", "{E776B3CE-AF93-40B8-861E-B01947CF412D}", "Landador.DLMS.1", Landador.Configurazione.App.Path, "DlmsService")
            reg.EliminaRegistrazioni()
            ServiceLogger.WriteInfo(My.Resources.Testi.OPC_Deregister_OK)
        Catch ex As Exception
            ServiceLogger.WriteError(ex.ToString)
        End Try
    End Sub
End Class
