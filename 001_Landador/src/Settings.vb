Imports System.Xml.Serialization
Imports Landador.Configurazione
Imports Landador.McLog

''' <summary>
''' Impostazioni dell'applicazione (parte 001): lingua, progetti recenti, finestra, log, opzioni del
''' menu Strumenti e larghezze delle colonne delle finestre degli oggetti e dei profili. Vengono
''' salvate in XML (UserSettingsBase) e ripristinate all'avvio.
''' </summary>
Public Class Settings
    Inherits UserSettingsBase

#Region "Variabili Private"
    Private mLanguage As Lingue = Lingue.Italiano
    Private mFileRecenti As New ArrayList
    ''' <summary>
    ''' Nothing finché la finestra principale non salva la sua posizione: frmMain lo controlla.
    ''' </summary>
    Private mSettingsFinestra As ImpostazioniFinestra
    Private mSettingsLog As New ImpostazioniLog
    Private mAvviato As Boolean = False
    Private mCaricaUltimaConf As Boolean = False
    Private mAvviaRidotto As Boolean = False
    Private mSimulation As Boolean = False
    Private mExitWithNoClient As Boolean = False
    Private ReadOnly mObjectListColumnsWidths As New List(Of Integer)
    Private ReadOnly mGenericProfileColumnsWidths As New List(Of Integer)
#End Region

#Region "Costruttori"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Lingua dell'interfaccia
    ''' </summary>
    Public Property Language() As Lingue
        Get
            Return mLanguage
        End Get
        Set(ByVal value As Lingue)
            mLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Percorsi dei progetti aperti di recente, il più recente per primo. Mai Nothing: assegnare
    ''' Nothing svuota la lista.
    ''' </summary>
    <XmlArrayItem(GetType(String))>
    Public Property FileRecenti() As ArrayList
        Get
            Return mFileRecenti
        End Get
        Set(ByVal value As ArrayList)
            If value Is Nothing Then value = New ArrayList
            mFileRecenti = value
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
    ''' Impostazioni del log dell'applicazione
    ''' </summary>
    Public Property SettingsLog() As ImpostazioniLog
        Get
            Return mSettingsLog
        End Get
        Set(ByVal value As ImpostazioniLog)
            mSettingsLog = value
        End Set
    End Property

    ''' <summary>
    ''' Avvio automatico delle connessioni all'apertura
    ''' </summary>
    Public Property Avviato() As Boolean
        Get
            Return mAvviato
        End Get
        Set(ByVal value As Boolean)
            mAvviato = value
        End Set
    End Property

    ''' <summary>
    ''' Carica all'avvio l'ultimo progetto aperto
    ''' </summary>
    Public Property CaricaUltimaConf() As Boolean
        Get
            Return mCaricaUltimaConf
        End Get
        Set(ByVal value As Boolean)
            mCaricaUltimaConf = value
        End Set
    End Property

    ''' <summary>
    ''' Avvia la finestra ridotta
    ''' </summary>
    Public Property AvviaRidotto() As Boolean
        Get
            Return mAvviaRidotto
        End Get
        Set(ByVal value As Boolean)
            mAvviaRidotto = value
        End Set
    End Property

    ''' <summary>
    ''' Funzionamento simulato, senza dispositivi
    ''' </summary>
    Public Property Simulation() As Boolean
        Get
            Return mSimulation
        End Get
        Set(ByVal value As Boolean)
            mSimulation = value
        End Set
    End Property

    ''' <summary>
    ''' Chiude l'applicazione quando si disconnette l'ultimo client OPC
    ''' </summary>
    Public Property ExitWithNoClient() As Boolean
        Get
            Return mExitWithNoClient
        End Get
        Set(ByVal value As Boolean)
            mExitWithNoClient = value
        End Set
    End Property

    ''' <summary>
    ''' Larghezze delle colonne della lista degli oggetti (ObjectListForm); mai Nothing.
    ''' </summary>
    Public ReadOnly Property ObjectListColumnsWidths() As List(Of Integer)
        Get
            Return mObjectListColumnsWidths
        End Get
    End Property

    ''' <summary>
    ''' Larghezze delle colonne del profilo generico (ProfileReadForm); mai Nothing.
    ''' </summary>
    Public ReadOnly Property GenericProfileColumnsWidths() As List(Of Integer)
        Get
            Return mGenericProfileColumnsWidths
        End Get
    End Property
#End Region

#Region "Metodi Pubblici Condivisi"
    ''' <summary>
    ''' Ripristina le impostazioni dal file indicato. Se il file manca o non è leggibile
    ''' restituisce le impostazioni di default, legate allo stesso file, così il salvataggio lo
    ''' ricrea.
    ''' </summary>
    Public Shared Shadows Function Restore(ByVal file As String) As Settings
        If IO.File.Exists(file) Then
            Try
                Return UserSettingsBase.Restore(Of Settings)(file)
            Catch ex As Exception
            End Try
        End If
        Return New Settings(file)
    End Function
#End Region

End Class
