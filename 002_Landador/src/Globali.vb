Imports System.Globalization
Imports System.Threading

''' <summary>
''' Oggetti globali del gestore del servizio: la finestra principale, le impostazioni dell'utente e
''' i due log. Li crea Avvia, chiamato all'avvio da My.MyApplication.OnCreateMainForm.
''' </summary>
Friend Module Globali

#Region "Variabili Private"
    Private mFormMain As frmMain
    Private mSetting As Settings
    Private mServiceLogger As McLog.Log
    Private mApplicationLogger As McLog.Log
    Private mApplicationIsStarted As Boolean
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' La finestra principale
    ''' </summary>
    Friend ReadOnly Property FormMain() As frmMain
        Get
            Return mFormMain
        End Get
    End Property

    ''' <summary>
    ''' Impostazioni dell'utente, ripristinate all'avvio dalla sua cartella dati
    ''' </summary>
    Friend ReadOnly Property Setting() As Settings
        Get
            Return mSetting
        End Get
    End Property

    ''' <summary>
    ''' Log del gestore e del servizio, mostrato nella lista LogServizio
    ''' </summary>
    Friend ReadOnly Property ServiceLogger() As McLog.Log
        Get
            Return mServiceLogger
        End Get
    End Property

    ''' <summary>
    ''' Log dell'applicazione che gira nel servizio (righe inviate dal servizio), mostrato nella
    ''' lista LogApp
    ''' </summary>
    Friend ReadOnly Property ApplicationLogger() As McLog.Log
        Get
            Return mApplicationLogger
        End Get
    End Property

    ''' <summary>
    ''' Stato dell'applicazione nel servizio, come lo notifica il servizio; cambiandolo si
    ''' aggiornano i pulsanti della finestra (anche dal thread delle callback).
    ''' </summary>
    Friend Property ApplicationIsStarted() As Boolean
        Get
            Return mApplicationIsStarted
        End Get
        Set(ByVal value As Boolean)
            mApplicationIsStarted = value
            If (Not mFormMain Is Nothing) AndAlso mFormMain.IsHandleCreated Then mFormMain.UpdateUI()
        End Set
    End Property
#End Region

#Region "Avvio"
    ''' <summary>
    ''' Ripristina le impostazioni, imposta la lingua salvata, crea i log e la finestra principale
    ''' e collega i log alle sue liste. Le eccezioni non gestite del thread dell'interfaccia
    ''' vengono scritte nel log e mostrate, e il programma prosegue.
    ''' </summary>
    ''' <returns>La finestra principale</returns>
    Friend Function Avvia() As frmMain
        mSetting = Settings.Restore()

        If mSetting.Language = Lingue.Inglese Then
            Utils.CultureManager.ApplicationUICulture = New CultureInfo("en")
        Else
            Utils.CultureManager.ApplicationUICulture = New CultureInfo("it-IT")
        End If

        mServiceLogger = New McLog.Log("Log del servizio", False)
        If Not mSetting.SettingsServiceLog Is Nothing Then mServiceLogger.Impostazioni = mSetting.SettingsServiceLog
        mApplicationLogger = New McLog.Log("Log dell'applicazione", False)

        mFormMain = New frmMain
        mServiceLogger.ListView = mFormMain.LogServizio
        mApplicationLogger.ListView = mFormMain.LogApp

        RemoveHandler Application.ThreadException, AddressOf Application_ThreadException
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        Return mFormMain
    End Function

    ''' <summary>
    ''' Eccezione non gestita in un evento della finestra: la scrive nel log, la mostra e lascia
    ''' proseguire il programma.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        If Not mServiceLogger Is Nothing Then mServiceLogger.WriteException(e.Exception.ToString())
        MessageBox.Show(mFormMain, e.Exception.Message, Configurazione.App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
#End Region

End Module
