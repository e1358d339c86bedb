Imports Landador.McLog
Imports Landador.Configurazione

''' <summary>
''' Classe che gestisce le impostazioni del servizio
''' </summary>
Public Class ServiceSettings
    Inherits Landador.Configurazione.UserSettingsBase


#Region "Variabili Private"
    ''' <summary>
    ''' Defaults for a new instance: channels and the application start automatically, the service
    ''' keeps running with no client left, the language is Italian and no project file is set.
    ''' </summary>
    Private mStartChannelOnStart As Boolean = True
    Private mStartAppOnStart As Boolean = True
    ''' <summary>
    ''' No default, so SettingsServiceLog stays Nothing until it is set or restored.
    ''' </summary>
    Private mSettingsServiceLog As ImpostazioniLog
    Private mProjectFile As String = String.Empty
    Private mExitWithNoClient As Boolean = False
    Private mLanguage As Lingue = Lingue.Italiano
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Se impostata al momento degli start canale vengono avviati automaticamente
    ''' </summary>
    Public Property StartChannelOnStart() As Boolean
        Set(ByVal value As Boolean)
            mStartChannelOnStart = value
        End Set
        Get
            Return mStartChannelOnStart
        End Get
    End Property

    ''' <summary>
    ''' Se impostata al momento della partenza del servizio viene lanciata automaticamente l'applicazione
    ''' </summary>
    Public Property StartAppOnStart() As Boolean
        Set(ByVal value As Boolean)
            mStartAppOnStart = value
        End Set
        Get
            Return mStartAppOnStart
        End Get
    End Property

    ''' <summary>
    ''' Se impostata, al termine di tutte le connessioni attive termina il servizio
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
    ''' Impostazioni del log del servizio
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
    ''' Progetto da aprire con la partenza del servizio
    ''' </summary>
    Public Property ProjectFile() As String
        Get
            Return mProjectFile
        End Get
        Set(ByVal value As String)
            mProjectFile = value
        End Set
    End Property

    ''' <summary>
    ''' Lingua del servizio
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

    ''' <summary>
    ''' The file name goes to the base class unchanged; this class keeps no copy of it.
    ''' </summary>
    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub

#End Region

#Region "Metodi Pubblici Condivisi"

    ''' <summary>
    ''' Ripristina le impostazioni da file xml
    ''' </summary>
    Public Shared Shadows Function Restore(ByVal file As String) As ServiceSettings
        ' Shadows hides the base Restore so callers get a ServiceSettings without a cast; the type
        ' argument makes the base build this concrete type.
        Return UserSettingsBase.Restore(Of ServiceSettings)(file)
    End Function

    ''' <summary>
    ''' Ripristina le impostazioni da file xml
    ''' </summary>
    Public Shared Shadows Function Restore() As ServiceSettings
        ' Same as the overload above, but the base class chooses the file.
        Return UserSettingsBase.Restore(Of ServiceSettings)()
    End Function

#End Region

End Class
