Imports System.ServiceProcess

''' <summary>
''' Avvio del processo e preparazione del servizio: la scelta fra servizio e desktop, il log del
''' servizio, le sue impostazioni e l'inoltro del log dell'applicazione ai client.
''' </summary>
Partial Friend Module ServiceBootstrap

    ''' <summary>
    ''' Esegue il servizio quando il processo è stato avviato dal gestore dei servizi (Windows SCM,
    ''' oppure mono-service, il cui argomento 0 è mono-service.exe); altrimenti avvia la finestra
    ''' come il ramo interattivo di Main. Sotto Mono Environment.UserInteractive è sempre False, per
    ''' cui Main arriva sempre qui.
    ''' </summary>
    Friend Sub RunService()
        Dim args As String() = Environment.GetCommandLineArgs()
        If IsStartedByServiceHost(args) Then
            ServiceBase.Run(GetOpcService())
        Else
            Try
                Dim launcher As DesktopLauncher = New DesktopLauncher
                launcher.Run(args)
            Catch ex As Exception
                If Application2.Log() IsNot Nothing Then
                    Application2.Log().WriteException(ex.ToString)
                End If
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Su .NET per Windows si arriva a RunService solo senza desktop interattivo, cioè dal gestore
    ''' dei servizi; sotto Mono lo indica solo il nome del programma che ha avviato il processo.
    ''' </summary>
    Private Function IsStartedByServiceHost(ByVal args As String()) As Boolean
        If Type.GetType("Mono.Runtime") Is Nothing Then Return True
        Return args.Length > 0 AndAlso args(0).EndsWith("mono-service.exe", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Assegna il log del servizio (quello in cui scrivono l'host WCF e i canali).
    ''' </summary>
    Friend Sub SetServiceLog(ByVal l As McLog.Log)
        mLog = l
    End Sub

    ''' <summary>
    ''' Legge le impostazioni del servizio dal file; se il file manca o non è leggibile usa quelle di
    ''' default, legate allo stesso file, così SaveServiceSettings lo crea. Il log del servizio
    ''' riprende le impostazioni salvate, se ci sono.
    ''' </summary>
    Friend Sub LoadServiceSettings(ByVal file As String)
        Impostazioni = Nothing
        If IO.File.Exists(file) Then
            Try
                Impostazioni = ServiceSettings.Restore(file)
            Catch ex As Exception
                GetLog().WriteError(ex.Message)
            End Try
        End If
        If Impostazioni Is Nothing Then Impostazioni = New ServiceSettings(file)
        If Impostazioni.SettingsServiceLog IsNot Nothing Then
            GetLog().Impostazioni = Impostazioni.SettingsServiceLog
        End If
    End Sub

    ''' <summary>
    ''' Inoltra a ogni client connesso le righe scritte nel log dell'applicazione.
    ''' </summary>
    Friend Sub ForwardLogToClients(ByVal appLog As McLog.Log)
        AddHandler appLog.LogWritten, AddressOf SendLogToClient
    End Sub

    ''' <summary>
    ''' Indica se l'ultimo caricamento del progetto è riuscito.
    ''' </summary>
    Friend Function IsProjectLoaded() As Boolean
        Return IsProjectXMLLoaded
    End Function

End Module
