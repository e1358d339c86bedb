' Keeps the process-wide state of the driver service in one module: its log, service settings, OPC
' service instance, WCF service host and two timers. Callers load the project and then use
' SetStarted to connect or disconnect the project connections. SetStarted toggles the tag-write
' flag held by Application2, and IsRunning reads that same flag. Starts and stops are pushed to
' connected clients through their callbacks. Host shutdown goes through StopServiceHost, which
' re-arms a timer until no client channel remains. InitializeCulture, SaveServiceSettings and
' LoadProject read Impostazioni, so the service settings must be assigned before they run.
Imports System.ServiceModel
Imports Landador.Communication

Module ServiceBootstrap

#Region "Client-Server Channel - Shared mode"
    Private mLog As McLog.Log
    Private Impostazioni As ServiceSettings
    Private oOpcService As OpcService
    ''' <summary>
    ''' Declared WithEvents, so the Handles clause on StateChanged follows whatever host is stored
    ''' here, including one set through AssignServiceHost, and is unhooked when the field is set to
    ''' Nothing.
    ''' </summary>
    Private WithEvents mServiceHost As ServiceHost
    ''' <summary>
    ''' Fires after 100 ms; StopServiceHost makes it one-shot and uses it to poll until all client
    ''' channels have gone.
    ''' </summary>
    Private WithEvents mTimer As New System.Timers.Timer(100.0)
    ''' <summary>
    ''' Set by LoadProject to whether the last load succeeded; it starts True before any load.
    ''' </summary>
    Private IsProjectXMLLoaded As Boolean = True
    ''' <summary>
    ''' Its interval is set in Connetti; with the default AutoReset it repeats until Disconnetti
    ''' stops it.
    ''' </summary>
    Private WithEvents mTimerLicenza As New System.Timers.Timer
#End Region

    Friend Sub InitializeCulture()
        ' Requires Impostazioni to be assigned: a resolved default culture code is used unless the
        ' settings ask for English.
        Dim codiceculture As String = StringResolver.ResolveString(-1299193410)
        If Impostazioni.Language = Lingue.Inglese Then codiceculture = StringResolver.ResolveString(-1299193787)
        ' The UI culture is changed first so that both resource classes, the utility library and
        ' the resource loader pick up the new culture.
        AppHost.ApplicationLanguage.ChangeUICulture(codiceculture)
        My.Resources.TestiCommon.Culture = AppHost.ApplicationLanguage.UICulture
        My.Resources.TestiSrvChannel.Culture = AppHost.ApplicationLanguage.UICulture
        Landador.Language.SetUtilityLanguage(AppHost.ApplicationLanguage.UICulture)
        Application2.SetLanguageSetup(New ResourceDataLoader())
    End Sub

    Public Function GetBaseFolderPath() As String
        ' Each path is plain string concatenation of the common data folder, the assembly name and
        ' a resolved suffix, so any path separators must come from those parts.
        Return Application2.CommonDataFolder() & Configurazione.App.Assembly & StringResolver.ResolveString(-1299188464)
    End Function

    Public Function GetServiceSettingsPath() As String
        Return Application2.CommonDataFolder() & Configurazione.App.Assembly & StringResolver.ResolveString(-1299188045)
    End Function

    Public Function GetUtilityPath() As String
        Return Application2.CommonDataFolder() & Configurazione.App.Assembly & StringResolver.ResolveString(-1299188063)
    End Function

    Public Function GetSettingsPath() As String
        Return Application2.CommonDataFolder() & Configurazione.App.Assembly & StringResolver.ResolveString(-1299188451)
    End Function

    Public Function GetLog() As McLog.Log
        Return mLog
    End Function

    Public Function GetServiceSettings() As ServiceSettings
        Return Impostazioni
    End Function

    Public Function GetOpcService() As OpcService
        ' Created on the first call and reused afterwards.
        If oOpcService Is Nothing Then
            oOpcService = New OpcService
        End If
        Return oOpcService
    End Function

    Public Sub SaveServiceSettings()
        ' Creates the settings object on first save, pointing at GetServiceSettingsPath.
        If Impostazioni Is Nothing Then
            Impostazioni = New ServiceSettings(GetServiceSettingsPath())
        End If
        With Impostazioni
            ' The current log settings are copied in so the saved file keeps them; GetLog must
            ' return a log here.
            .SettingsServiceLog = GetLog().Impostazioni
            ' Reapplies the UI culture from the settings being saved, which is why Impostazioni is
            ' assigned first.
            InitializeCulture()
            .Save()
        End With
    End Sub

    Public Sub SaveSettings()
        ' ====================================================================================
        '	Salvataggio delle impostazioni del Driver
        ' ====================================================================================
        If Application2.Settings() Is Nothing Then
            ' Same lazy pattern as SaveServiceSettings, but the driver settings live in
            ' Application2 and take their log settings from Application2's log.
            Application2.SetSettings(New Settings(GetSettingsPath()))
        End If
        With Application2.Settings()
            .SettingsLog = Application2.Log().Impostazioni
            .Save()
        End With
    End Sub

    Public Function IsRunning() As Boolean
        Return Application2.IsTagWriteEnabled()
    End Function

#Region "Connect Disconnect driver"
    Public Sub SetStarted(ByVal started As Boolean)
        ' ====================================================================================
        '   CONNETTO/DISCONNETTO OPC_Server(Server e client applic_server)
        ' ====================================================================================
        If Application2.IsTagWriteEnabled() <> started Then
            Try
                If started Then
                    Connetti()          'Connect OPC Client and Clients
                    ' Clients are notified even when Connetti found no connections and left the
                    ' flag off, so they still learn the unchanged state.
                    NotifyStatusChange()
                Else
                    Disconnetti()       'Disconnect OPC Client and Clients
                End If
            Catch ex As Exception
                ' Disconnetti catches its own exceptions, so this handler receives failures from
                ' Connetti or from the notification; clients are told the current state before the
                ' exception is logged.
                NotifyStatusChange()
                GetLog().WriteException(ex.ToString)
            End Try
        End If
    End Sub

    Private Sub Connetti()
        ' ====================================================================================
        '   CONNETTO Map_MODBUS
        ' ====================================================================================
        If Application2.Project().Connessioni.Count > 0 Then
            ' 1000 × 60 × 30 = 1,800,000 ms, so the licence check runs every 30 minutes while
            ' connected.
            mTimerLicenza.Interval = 1000 * 60 * 30
            mTimerLicenza.Start()
            Application2.Log().WriteInfo(My.Resources.TestiCommon.strOPCServer2 & Configurazione.App.VersioneConRevisione)
            For Each conn As Driver.Connessione In Application2.Project().Connessioni
                ' Connections are connected in list order; an exception from any of them skips
                ' SetTagWriteEnabled(True) and goes to the handler in SetStarted.
                conn.Connetti()
            Next
            Application2.SetTagWriteEnabled(True)
        Else
            ' With an empty connection list nothing is started and the tag-write flag stays False.
            Application2.Log().WriteInfo(My.Resources.TestiCommon.strConnessione1)
        End If
    End Sub

    Private Sub Disconnetti()
        ' ====================================================================================
        '   DISCONNETTO Map_MODBUS
        ' ====================================================================================
        Try
            ' The licence timer is stopped first so no further licence check is scheduled.
            mTimerLicenza.Stop()
            ' An exception from any connection ends the loop; it is logged, and the flag is
            ' neither cleared nor announced to clients.
            For Each conn As Driver.Connessione In Application2.Project().Connessioni
                conn.Disconnetti()
            Next
            Application2.SetTagWriteEnabled(False)
            NotifyStatusChange()
            Application2.Log().WriteInfo(My.Resources.TestiCommon.strOPCServer4)
        Catch ex As Exception
            Application2.Log().WriteException(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Project Load"
    Public Function LoadProject() As Boolean
        ' ====================================================================================
        '   CARICA il PROJECT.XML
        ' ====================================================================================
        Dim LastProjectFile As String = String.Empty
        Dim bError As Boolean = False
        Try
            ' The old project's connections are removed before a fresh empty project replaces it,
            ' so any error path leaves an empty project rather than the previous one.
            Application2.Project().Connessioni.RemoveAll()
            Application2.SetProject(New Driver.Project)
            ' A project file name of zero or one character, or a file that does not exist, counts
            ' as a failed load.
            If Impostazioni.ProjectFile.Length <= 1 OrElse Not IO.File.Exists(Impostazioni.ProjectFile) Then
                bError = True
            Else
                LastProjectFile = Impostazioni.ProjectFile
                Application2.SetProject(Driver.Project.Restore(LastProjectFile))
                ' The OPC server rate is taken from the restored project's options.
                Application2.GetServerOpc().ServerRate = Application2.Project().OpzioniProgetto.OPCServerRate
            End If
            ' Also written on the missing-file path, with an empty file name; an exception skips
            ' it.
            Application2.Log().WriteInfo(My.Resources.TestiCommon.ProjectLoadFormat(LastProjectFile))
        Catch ex As Exception
            Application2.Log().WriteError(ex.ToString)
            bError = True
        End Try
        If bError Then
            Application2.Log().WriteInfo(My.Resources.TestiSrvChannel.LoadRuntimeSettingError)
        End If
        ' The same outcome is both stored and returned.
        IsProjectXMLLoaded = Not bError

        Return Not bError
    End Function
#End Region


    ''' <summary>
    ''' True when the process has no interactive desktop, as when it runs as a Windows service.
    ''' </summary>
    Public Function RunsAsService() As Boolean
        ' ====================================================================================
        '   verifica se sono in esecuzione come servizio
        '   Environment.UserInteractive
        ' ====================================================================================
        Return Not Environment.UserInteractive
    End Function

#Region "ServerChannel"
    Public Function GetServiceHost() As ServiceHost
        Return mServiceHost
    End Function

    Public Sub AssignServiceHost(ByVal host As ServiceHost)
        mServiceHost = host
    End Sub

#Region "Informa i client"
    Public Sub NotifyStatusChange()
        Dim impLog As McLog.ImpostazioniLog = Nothing
        ' impLog stays Nothing when no log exists, and clients then receive Nothing for the log
        ' settings.
        If Application2.Log() IsNot Nothing Then impLog = Application2.Log().Impostazioni

        For Each sc As ServiceChannel In ServiceChannel.ServiceChannels
            ' Unlike SendLogToClient, this does not check the channel state before calling back.
            sc.Callback.ApplicationStatusChange(Application2.IsTagWriteEnabled(), impLog)
        Next
    End Sub

    Private Sub SendLogToClient(ByVal Descrizione As String, ByVal Tipologia As McLog.TipoLog)
        For Each sc As ServiceChannel In ServiceChannel.ServiceChannels
            ' Only channels whose context channel is Opened get the log entry; closing or faulted
            ' ones are skipped.
            If sc.ContextChannel.State = CommunicationState.Opened Then
                sc.Callback.SendLog(Descrizione, Tipologia)
            End If
        Next
    End Sub
#End Region

#Region "Stato dell'host"
    Private Sub StateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mServiceHost.Opening, mServiceHost.Opened, mServiceHost.Faulted, mServiceHost.Closing, mServiceHost.Closed
        ' ====================================================================================
        '   EVENTI che modificano lo STATO DEL SERVER
        ' ====================================================================================
        GetLog().WriteTrace(My.Resources.TestiSrvChannel.ServiceHostStateFormat(DescribeState(mServiceHost.State)))
        ' A faulted host is aborted, which frees its listeners, and dropped: the next
        ' StartServiceHost call builds a new one, because it only creates a host when none is held.
        If (mServiceHost.State = CommunicationState.Faulted) Then
            Try
                mServiceHost.Abort()
                mServiceHost = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

    '================================================================
    '   funzione che traduce lo stato del service host da enumerazione a stringa
    '================================================================
    Friend Function DescribeState(ByVal status As CommunicationState) As String
        ' Maps each WCF CommunicationState to its localized text from the resources.
        Select Case status
            Case CommunicationState.Closed
                Return My.Resources.TestiSrvChannel.CommunicationStateClosed
            Case CommunicationState.Closing
                Return My.Resources.TestiSrvChannel.CommunicationStateClosing
            Case CommunicationState.Created
                Return My.Resources.TestiSrvChannel.CommunicationStateCreated
            Case CommunicationState.Faulted
                Return My.Resources.TestiSrvChannel.CommunicationStateFaulted
            Case CommunicationState.Opened
                Return My.Resources.TestiSrvChannel.CommunicationStateOpened
            Case CommunicationState.Opening
                Return My.Resources.TestiSrvChannel.CommunicationStateOpening
            Case Else
                ' Any value not listed falls back to the enum name in upper case.
                Return status.ToString.ToUpper
        End Select
    End Function

#Region "apre il canale"
    Public Sub StartServiceHost()
        ' ====================================================================================
        '  inizializzazzione della comunicazione CLIENT-SERVER
        ' ====================================================================================
        If mServiceHost Is Nothing Then

            ' Runs only when no host is held, so a second call while a host exists does nothing.
            GetLog().WriteInfo(My.Resources.TestiSrvChannel.InitServerChannel)

            ' Host for the ServiceChannel type; no endpoints are added in code, so they come from
            ' configuration.
            mServiceHost = New ServiceHost(GetType(ServiceChannel))
            Try
                mServiceHost.Open()
                GetLog().WriteInfo(My.Resources.TestiSrvChannel.InitServerChannelOK)
            Catch ex As Exception
                ' Only the message is logged and the host stays assigned, so a later call creates
                ' no new host until StateChanged clears a faulted one.
                GetLog().WriteError(ex.Message)
            End Try
        End If
    End Sub

    Public Function StopServiceHost() As Boolean
        ' ====================================================================================
        '   disconnessione dei canali di comunicazione CLIENT-SERVER e dei CLIENT
        ' ====================================================================================

        mTimer.Stop()
        ' Called first by the shutdown caller and then by mTimer while clients remain; True means
        ' the host is closed or never existed.
        If GetServiceHost() Is Nothing Then
            Return True
        Else
            If ServiceChannel.ServiceChannels.Count > 0 Then
                GetLog().WriteInfo(My.Resources.TestiSrvChannel.DisconnectionRequest)
                For Each sc As ServiceChannel In ServiceChannel.ServiceChannels
                    ' Each connected client is asked to shut down. The host stays open so the
                    ' clients can disconnect themselves, and the one-shot 100 ms timer calls this
                    ' method again.
                    sc.Callback.ShutdownRequest()
                Next
                With mTimer
                    .AutoReset = False
                    .Start()
                End With
                ' False tells the caller that shutdown is still pending.
                Return False
            Else
                ' With no channels left, the host is closed and dropped so StartServiceHost can
                ' build a new one later.
                mServiceHost.Close()
                mServiceHost = Nothing
                GetLog().WriteInfo(My.Resources.TestiSrvChannel.ClosedServerChannel)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread. The result of StopServiceHost is discarded, and the retry
    ''' continues through the timer re-armed inside it.
    ''' </summary>
    Private Sub mTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTimer.Elapsed
        ' ====================================================================================
        '   intervento del timer durante lo spegnimento dell'applicazione server
        ' ====================================================================================
        StopServiceHost()
    End Sub
#End Region

#End Region

#Region "Timer licenza"
    Private Sub mTimerLicenza_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerLicenza.Elapsed
        ' Tags are updated on every 30-minute tick before the licence is checked.
        Application2.UpdateTags()
        If Not Application2.IsLicenceValidForTwo() Then
            ' A failed check disconnects everything through SetStarted, which also stops this
            ' timer via Disconnetti.
            SetStarted(False)
            Application2.Log().WriteInfo(My.Resources.TestiCommon.strDemoMode)
        End If
    End Sub
#End Region

End Module
