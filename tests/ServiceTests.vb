Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports Landador
Imports Landador.Communication
Imports Landador.McLog

''' <summary>
''' The service's WCF channel driven through real net.tcp clients on localhost, the way part 002
''' drives it: the service side is prepared as OpcService.OnStart prepares it (service log, service
''' settings, application settings and log, OPC server and tags, project loaded from the file the
''' settings name), with the host on a free port.
''' </summary>
Public Class ServiceTests

    Private Shared ReadOnly Attesa As TimeSpan = TimeSpan.FromSeconds(15)

    ''' <summary>
    ''' The client's callback: records what the service sends. On ShutdownRequest it answers with
    ''' Disconnect, as part 002 does.
    ''' </summary>
    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class Richiami
        Implements IServiceChannelCallback

        Public ReadOnly Impostazioni As New BlockingCollection(Of ServiceSettings)
        Public ReadOnly Stati As New BlockingCollection(Of Boolean)
        Public ReadOnly Righe As New BlockingCollection(Of String)
        Public Canale As IServiceChannel

        Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
            Canale.Disconnect()
        End Sub

        Public Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
            Stati.Add(isStarted)
        End Sub

        Public Sub SendSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
            Impostazioni.Add(serviceSetting)
        End Sub

        Public Sub SendLog(ByVal str As String, ByVal tipo As TipoLog) Implements IServiceChannelCallback.SendLog
            Righe.Add(str)
        End Sub
    End Class

    <Fact>
    Public Sub ClientReadsAndSavesSettingsStartsAndStopsTheApplicationAndDisconnectsOnShutdown()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "ServiceTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartella)
        Dim fileServizio As String = Path.Combine(cartella, "service.xml")
        Dim fileProgetto As String = Path.Combine(cartella, "project.xml")

        ' A project with one connection and no devices: polling starts and does no I/O.
        Dim progetto As New Driver.Project(fileProgetto)
        progetto.Connessioni.Add(New Driver.Connessione With {.Name = "C1"})
        progetto.Save(fileProgetto)

        PreparaServizio(cartella, fileServizio)
        ServiceBootstrap.GetServiceSettings().ProjectFile = fileProgetto
        Assert.True(ServiceBootstrap.LoadProject())
        Dim indirizzo As String = Nothing
        Dim host As ServiceHost = ApriHost(indirizzo)

        Dim richiami As New Richiami
        Dim fabbrica As New DuplexChannelFactory(Of IServiceChannel)(New InstanceContext(richiami), Binding(), New EndpointAddress(indirizzo))
        Dim client As IServiceChannel = fabbrica.CreateChannel()
        richiami.Canale = client
        Try
            client.Connect()
            client.GetSettings()
            Dim ricevute As ServiceSettings = Nothing
            Assert.True(richiami.Impostazioni.TryTake(ricevute, Attesa))
            Assert.Equal(fileProgetto, ricevute.ProjectFile)

            ricevute.ExitWithNoClient = True
            ricevute.StartAppOnStart = False
            ricevute.SettingsServiceLog = New ImpostazioniLog With {.MaxRighe = 7}
            client.SetSettings(ricevute)
            Dim salvate As ServiceSettings = Nothing
            Dim limite As DateTime = DateTime.Now + Attesa
            Do While DateTime.Now < limite
                If File.Exists(fileServizio) Then
                    Try
                        salvate = ServiceSettings.Restore(fileServizio)
                        If salvate.ExitWithNoClient Then Exit Do
                    Catch ex As Exception
                        ' Still being written.
                    End Try
                End If
                Threading.Thread.Sleep(50)
            Loop
            Assert.True(salvate IsNot Nothing AndAlso salvate.ExitWithNoClient)
            Assert.False(salvate.StartAppOnStart)
            Assert.Equal(fileProgetto, salvate.ProjectFile)
            Assert.Equal(7, salvate.SettingsServiceLog.MaxRighe)

            Dim stato As Boolean
            client.StartApplication()
            Assert.True(richiami.Stati.TryTake(stato, Attesa))
            Assert.True(stato)
            Assert.True(ServiceBootstrap.IsRunning())
            ' The application log's lines reach the client.
            Dim riga As String = Nothing
            Assert.True(richiami.Righe.TryTake(riga, Attesa))

            client.StopApplication()
            Assert.True(richiami.Stati.TryTake(stato, Attesa))
            Assert.False(stato)
            Assert.False(ServiceBootstrap.IsRunning())

            ' Stopping the host asks the client to leave; it answers with Disconnect, then the host
            ' closes.
            AttendiChiusuraHost()
            Assert.Null(ServiceBootstrap.GetServiceHost())
            Assert.Empty(ServiceChannel.ServiceChannels)
        Finally
            CType(client, ICommunicationObject).Abort()
            fabbrica.Abort()
            host.Abort()
            ServiceBootstrap.AssignServiceHost(Nothing)
            Application2.SetProject(New Driver.Project)
            Directory.Delete(cartella, True)
        End Try
    End Sub

    <Fact>
    Public Sub ClientGoneWithoutDisconnectLeavesTheListAtTheFirstFailedCallback()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "ServiceTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartella)
        PreparaServizio(cartella, Path.Combine(cartella, "service.xml"))
        Dim indirizzo As String = Nothing
        Dim host As ServiceHost = ApriHost(indirizzo)

        Dim perso As New Richiami, vivo As New Richiami
        Dim fPerso As New DuplexChannelFactory(Of IServiceChannel)(New InstanceContext(perso), Binding(), New EndpointAddress(indirizzo))
        Dim fVivo As New DuplexChannelFactory(Of IServiceChannel)(New InstanceContext(vivo), Binding(), New EndpointAddress(indirizzo))
        Dim cPerso As IServiceChannel = fPerso.CreateChannel()
        Dim cVivo As IServiceChannel = fVivo.CreateChannel()
        vivo.Canale = cVivo
        Try
            cPerso.Connect()
            cVivo.Connect()
            Dim limite As DateTime = DateTime.Now + Attesa
            Do While ServiceChannel.ServiceChannels.Count < 2 AndAlso DateTime.Now < limite
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal(2, ServiceChannel.ServiceChannels.Count)

            ' The first client goes away without Disconnect (a manager that was killed).
            CType(cPerso, ICommunicationObject).Abort()
            fPerso.Abort()
            Threading.Thread.Sleep(500)

            ' Every client is told the state; the one that is gone does not stop the others.
            cVivo.SetAppSettings(New ImpostazioniLog With {.MaxRighe = 9})
            Dim stato As Boolean
            Assert.True(vivo.Stati.TryTake(stato, Attesa))
            Assert.Equal(9, Application2.Log().Impostazioni.MaxRighe)
            Assert.Single(ServiceChannel.ServiceChannels)

            ' The host still closes once the remaining client answers the shutdown request.
            AttendiChiusuraHost()
            Assert.Null(ServiceBootstrap.GetServiceHost())
        Finally
            CType(cVivo, ICommunicationObject).Abort()
            fVivo.Abort()
            host.Abort()
            ServiceBootstrap.AssignServiceHost(Nothing)
            Directory.Delete(cartella, True)
        End Try
    End Sub

    ''' <summary>
    ''' Install runs ProjectInstaller inside another program (part 002, through ManagedInstallerClass):
    ''' the service still carries Dlms.exe's product name and description.
    ''' </summary>
    <Fact>
    Public Sub ProjectInstallerNamesTheServiceAfterDlmsExe()
        Dim dlms As Reflection.Assembly = GetType(ProjectInstaller).Assembly
        Dim servizio As ServiceProcess.ServiceInstaller = New ProjectInstaller().Installers.OfType(Of ServiceProcess.ServiceInstaller)().Single()
        Assert.Equal(Reflection.CustomAttributeExtensions.GetCustomAttribute(Of Reflection.AssemblyProductAttribute)(dlms).Product, servizio.DisplayName)
        Assert.Equal(Reflection.CustomAttributeExtensions.GetCustomAttribute(Of Reflection.AssemblyDescriptionAttribute)(dlms).Description, servizio.Description)
    End Sub

    ''' <summary>
    ''' The service side, in OnStart's order: service log, service settings (from the given file),
    ''' application settings and log (its lines forwarded to the clients), licence settings, OPC
    ''' server and tags.
    ''' </summary>
    Private Shared Sub PreparaServizio(ByVal cartella As String, ByVal fileServizio As String)
        ServiceBootstrap.SetServiceLog(New Log("DlmsServiceTest", False))
        ServiceBootstrap.LoadServiceSettings(fileServizio)
        Application2.SetSettings(New Settings(Path.Combine(cartella, "settings.xml")) With {.Simulation = True})
        Dim appLog As New Log("DlmsTest", False)
        ServiceBootstrap.ForwardLogToClients(appLog)
        Application2.SetLog(appLog)
        Application2.SetLicenceSettings(New LicenceSettings)
        If Application2.TagConnected() Is Nothing Then
            Application2.GetServerOpc().Initialize(500, Application2.Log(), Not Application2.CheckLicence())
            Application2.RegisterTags()
        End If
    End Sub

    ''' <summary>
    ''' Opens the service host on a free loopback port and hands it to ServiceBootstrap, as
    ''' StartServiceHost does with the endpoint of Dlms.exe.config.
    ''' </summary>
    Private Shared Function ApriHost(ByRef indirizzo As String) As ServiceHost
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim porta As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        indirizzo = "net.tcp://localhost:" & porta & "/ServiceServer"
        Dim host As New ServiceHost(GetType(ServiceChannel))
        host.AddServiceEndpoint(GetType(IServiceChannel), Binding(), indirizzo)
        ServiceBootstrap.AssignServiceHost(host)
        host.Open()
        Return host
    End Function

    ''' <summary>
    ''' StopServiceHost, then the wait OpcService.OnStop makes while the clients leave.
    ''' </summary>
    Private Shared Sub AttendiChiusuraHost()
        If ServiceBootstrap.StopServiceHost() Then Return
        Dim limite As DateTime = DateTime.Now + Attesa
        Do While ServiceBootstrap.GetServiceHost() IsNot Nothing AndAlso DateTime.Now < limite
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' The binding of part 002's client and of the service's endpoint in Dlms.exe.config.
    ''' </summary>
    Private Shared Function Binding() As NetTcpBinding
        Dim b As New NetTcpBinding(SecurityMode.Transport)
        b.MaxReceivedMessageSize = 52428800
        b.MaxBufferSize = 52428800
        b.ReaderQuotas.MaxBytesPerRead = 52428800
        Return b
    End Function

End Class
