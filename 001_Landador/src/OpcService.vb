Imports System.ServiceProcess
Imports Landador.Configurazione

''' <summary>
''' Il driver eseguito come servizio DlmsService: all'avvio prepara il log, le impostazioni, il
''' server OPC e il canale WCF verso il gestore del servizio (parte 002), carica il progetto e, se
''' richiesto, avvia l'applicazione; all'arresto la ferma, chiude il canale e salva le impostazioni.
''' </summary>
Public Class OpcService
    Inherits ServiceBase

    ''' <summary>
    ''' Nome del servizio, lo stesso che il gestore del servizio cerca.
    ''' </summary>
    Public Const NomeServizio As String = "DlmsService"

    ''' <summary>
    ''' Attesa massima (in passi da 100 ms) perché i client lascino il canale durante l'arresto.
    ''' </summary>
    Private Const AttesaChiusuraCanale As Integer = 50

    Public Sub New()
        ServiceName = NomeServizio
    End Sub

    ''' <summary>
    ''' L'ordine segue quello che ogni passo legge: il log del servizio serve all'host WCF, le
    ''' impostazioni del servizio alla lingua e al progetto, il server OPC e i suoi tag al
    ''' caricamento del progetto e all'avvio dell'applicazione.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        ServiceBootstrap.SetServiceLog(New McLog.Log(ServiceName, True))
        ServiceBootstrap.LoadServiceSettings(ServiceBootstrap.GetServiceSettingsPath())
        ServiceBootstrap.InitializeCulture()

        Application2.SetSettings(Settings.Restore(ServiceBootstrap.GetSettingsPath()))
        Dim appLog As New McLog.Log(App.Assembly, False)
        appLog.Impostazioni = Application2.Settings().SettingsLog
        ServiceBootstrap.ForwardLogToClients(appLog)
        Application2.SetLog(appLog)

        Application2.SetLicenceSettings(LicenceSettings.RestoreOrEmpty(Application2.CommonConfigFilePath()))

        Application2.GetServerOpc().Initialize(500, Application2.Log(), Not Application2.CheckLicence())
        Application2.RegisterTags()

        If ServiceBootstrap.GetServiceSettings().StartChannelOnStart Then
            ServiceBootstrap.StartServiceHost()
        End If

        If ServiceBootstrap.LoadProject() AndAlso ServiceBootstrap.GetServiceSettings().StartAppOnStart Then
            ServiceBootstrap.SetStarted(True)
        End If
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.ServiceStartedFormat(ServiceName))
    End Sub

    ''' <summary>
    ''' StopServiceHost chiede ai client di disconnettersi e si ripete ogni 100 ms finché ne resta
    ''' qualcuno; qui si attende al più AttesaChiusuraCanale passi, poi si salva comunque.
    ''' </summary>
    Protected Overrides Sub OnStop()
        ServiceBootstrap.SetStarted(False)

        Dim attesa As Integer = 0
        Dim chiuso As Boolean = ServiceBootstrap.StopServiceHost()
        While Not chiuso AndAlso attesa < AttesaChiusuraCanale
            Threading.Thread.Sleep(100)
            attesa += 1
            chiuso = ServiceBootstrap.GetServiceHost() Is Nothing
        End While

        ServiceBootstrap.SaveServiceSettings()
        ServiceBootstrap.SaveSettings()
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.ServiceStoppedFormat(ServiceName))
    End Sub

End Class
