Imports Landador.McLog
Imports Landador.Configurazione

''' <summary>
''' Impostazioni dell'utente del gestore del servizio. Vengono salvate in XML nella cartella dati
''' dell'utente (il file di default di UserSettingsBase) e ripristinate all'avvio.
''' </summary>
Public Class Settings
    Inherits UserSettingsBase

    ''' <summary>
    ''' Indirizzo (host:porta) su cui il servizio DlmsService della parte 001 ascolta su questa
    ''' macchina: net.tcp://localhost:8000/ServiceServer.
    ''' </summary>
    Public Const DEFAULT_SERVER As String = "localhost:8000"

#Region "Variabili Private"
    Private mServer As String = DEFAULT_SERVER
    Private mServiceFilePath As String = String.Empty
    ''' <summary>
    ''' Nothing finché non viene salvato il log: il log tiene allora le sue impostazioni di default.
    ''' </summary>
    Private mSettingsServiceLog As ImpostazioniLog
    Private mSettingsFinestra As ImpostazioniFinestra
    Private mLanguage As Lingue = Lingue.Italiano
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Indirizzo del servizio a cui connettersi (host o IP, con porta facoltativa)
    ''' </summary>
    Public Property Server() As String
        Get
            Return mServer
        End Get
        Set(ByVal value As String)
            mServer = value
        End Set
    End Property

    ''' <summary>
    ''' Percorso dell'eseguibile del servizio (Dlms.exe)
    ''' </summary>
    Public Property ServiceFilePath() As String
        Get
            Return mServiceFilePath
        End Get
        Set(ByVal value As String)
            mServiceFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Impostazioni del log del gestore (lista LogServizio)
    ''' </summary>
    Public Property SettingsServiceLog() As ImpostazioniLog
        Get
            Return mSettingsServiceLog
        End Get
        Set(ByVal value As ImpostazioniLog)
            mSettingsServiceLog = value
        End Set
    End Property

    ''' <summary>
    ''' Posizione, dimensione e stato della finestra principale
    ''' </summary>
    Public Property SettingsFinestra() As ImpostazioniFinestra
        Get
            Return mSettingsFinestra
        End Get
        Set(ByVal value As ImpostazioniFinestra)
            mSettingsFinestra = value
        End Set
    End Property

    ''' <summary>
    ''' Lingua dell'interfaccia del gestore
    ''' </summary>
    Public Property Language() As Lingue
        Get
            Return mLanguage
        End Get
        Set(ByVal value As Lingue)
            mLanguage = value
        End Set
    End Property
#End Region

#Region "Costruttori"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Metodi Pubblici Condivisi"
    ''' <summary>
    ''' Ripristina le impostazioni dal file di default; se il file manca o non è leggibile
    ''' restituisce le impostazioni di default.
    ''' </summary>
    Public Shared Shadows Function Restore() As Settings
        Try
            Return UserSettingsBase.Restore(Of Settings)()
        Catch ex As Exception
            Return New Settings
        End Try
    End Function
#End Region

End Class
