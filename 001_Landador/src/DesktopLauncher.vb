Imports System.Threading
Imports Landador.Finestre
Imports Landador.McLog
Imports Landador.Configurazione

''' <summary>
''' Avvio da desktop del driver: prepara lo stato di Application2 nell'ordine in cui il Load di
''' frmMain lo legge (impostazioni, log, licenza, lingua), crea la finestra principale e la esegue.
''' </summary>
Friend Class DesktopLauncher

    ''' <summary>
    ''' Esegue il driver con la finestra principale e ritorna quando la finestra si chiude.
    ''' </summary>
    ''' <param name="args">Argomenti della riga di comando; l'elemento 0 è il percorso del programma.</param>
    Public Sub Run(ByVal args As String())
        ' Gli stili vanno abilitati prima che esista una qualsiasi finestra.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Come in .NET Framework, un'eccezione in un gestore di evento viene mostrata e il programma
        ' prosegue (sotto Mono, senza un gestore, sarebbe fatale).
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, AddressOf OnThreadException

        ' Impostazioni: Restore restituisce quelle di default, legate allo stesso file, se il file
        ' manca; frmMain le salva allo stesso percorso alla chiusura.
        Application2.SetSettings(Settings.Restore(Application2.SettingsFilePath()))

        Dim appLog As New Log(App.Assembly, False)
        appLog.Impostazioni = Application2.Settings().SettingsLog
        Application2.SetLog(appLog)

        Application2.SetLicenceSettings(LicenceSettings.RestoreOrEmpty(Application2.CommonConfigFilePath()))

        ' La lingua precede la creazione della finestra: InitializeComponent applica le risorse
        ' localizzate e il Load legge LanguageSetup.
        Application2.ApplyLanguage()

        Dim f As New frmMain
        Application2.SetMainForm(f)
        appLog.ListView = f.LogOutput

        Application.Run(f)
    End Sub

    ''' <summary>
    ''' Eccezione non gestita sul thread dell'interfaccia: viene scritta nel log e mostrata con la
    ''' finestra standard; Esci chiude il programma, Continua lo lascia proseguire.
    ''' </summary>
    Private Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        If Application2.Log() IsNot Nothing Then
            Application2.Log().WriteException(e.Exception.ToString)
        End If
        Using dlg As New ThreadExceptionDialog(e.Exception)
            If dlg.ShowDialog() = DialogResult.Abort Then
                Application.Exit()
            End If
        End Using
    End Sub

End Class
