Imports System.ServiceModel
Imports Landador.Communication

''' <summary>
''' Lato servizio del canale WCF verso il gestore del servizio (parte 002): un'istanza per sessione,
''' cioè per client. Le risposte arrivano al client con le callback di IServiceChannelCallback.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession, ConcurrencyMode:=ConcurrencyMode.Multiple)> _
Public Class ServiceChannel
    Implements IServiceChannel

#Region "Variabili Private"
    ''' <summary>
    ''' Client connessi. I thread di WCF la modificano, per cui si accede solo sotto lock.
    ''' </summary>
    Private Shared ReadOnly mServiceChannels As New List(Of ServiceChannel)
    Private mCallback As IServiceChannelCallback
    Private mCallbackSicura As IServiceChannelCallback
    Private mContextChannel As IContextChannel
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Copia dell'elenco dei client connessi: si può scorrere mentre altri client si connettono
    ''' o si disconnettono.
    ''' </summary>
    Public Shared ReadOnly Property ServiceChannels() As List(Of ServiceChannel)
        Get
            SyncLock mServiceChannels
                Return New List(Of ServiceChannel)(mServiceChannels)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Callback del client, catturata da Connect. Una chiamata che fallisce toglie il client
    ''' dall'elenco (vedi CallbackSicura).
    ''' </summary>
    Public ReadOnly Property Callback() As IServiceChannelCallback
        Get
            Return mCallbackSicura
        End Get
    End Property

    ''' <summary>
    ''' Canale della sessione, catturato da Connect.
    ''' </summary>
    Public ReadOnly Property ContextChannel() As IContextChannel
        Get
            Return mContextChannel
        End Get
    End Property
#End Region

#Region "IServiceChannel"
    Public Sub Connect() Implements IServiceChannel.Connect
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.ConnectInit)
        mCallback = OperationContext.Current.GetCallbackChannel(Of IServiceChannelCallback)()
        mCallbackSicura = New CallbackSicura(Me)
        mContextChannel = OperationContext.Current.Channel
        AddHandler mContextChannel.Closed, AddressOf ChannelClosed
        AddHandler mContextChannel.Faulted, AddressOf ChannelClosed
        SyncLock mServiceChannels
            If Not mServiceChannels.Contains(Me) Then mServiceChannels.Add(Me)
        End SyncLock
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.ConnectEndFormat(mContextChannel.SessionId))
    End Sub

    ''' <summary>
    ''' Il client esce dall'elenco: l'arresto del servizio attende che l'elenco sia vuoto.
    ''' </summary>
    Public Sub Disconnect() Implements IServiceChannel.Disconnect
        Remove()
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.DisconnectFormat(OperationContext.Current.SessionId))
    End Sub

    Public Sub GetSettings() Implements IServiceChannel.GetSettings
        Callback.SendSettings(ServiceBootstrap.GetServiceSettings())
    End Sub

    Public Sub RefreshApplication() Implements IServiceChannel.RefreshApplication
        Dim impLog As McLog.ImpostazioniLog = Nothing
        If Application2.Log() IsNot Nothing Then impLog = Application2.Log().Impostazioni
        Callback.ApplicationStatusChange(Application2.IsTagWriteEnabled(), impLog)
    End Sub

    ''' <summary>
    ''' Le impostazioni ricevute sostituiscono quelle del servizio, che restano legate al loro file
    ''' sul server. Il log del servizio le riceve per primo, perché SaveServiceSettings ne salva le
    ''' impostazioni.
    ''' </summary>
    Public Sub SetSettings(ByVal settings As ServiceSettings) Implements IServiceChannel.SetSettings
        ServiceBootstrap.GetLog().Impostazioni = settings.SettingsServiceLog
        With ServiceBootstrap.GetServiceSettings()
            .Language = settings.Language
            .ProjectFile = settings.ProjectFile
            .ExitWithNoClient = settings.ExitWithNoClient
            .StartChannelOnStart = settings.StartChannelOnStart
            .StartAppOnStart = settings.StartAppOnStart
        End With
        ServiceBootstrap.SaveServiceSettings()
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.SetSettingsFormat(OperationContext.Current.SessionId))
    End Sub

    ''' <summary>
    ''' Se l'ultimo caricamento del progetto non è riuscito lo ritenta, poi avvia l'applicazione;
    ''' SetStarted avvisa i client del nuovo stato.
    ''' </summary>
    Public Sub StartApplication() Implements IServiceChannel.StartApplication
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.StartApplicationFormat(OperationContext.Current.SessionId))
        If Not ServiceBootstrap.IsProjectLoaded() Then ServiceBootstrap.LoadProject()
        ServiceBootstrap.SetStarted(True)
    End Sub

    Public Sub StopApplication() Implements IServiceChannel.StopApplication
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.StopApplicationFormat(OperationContext.Current.SessionId))
        ServiceBootstrap.SetStarted(False)
    End Sub

    ''' <summary>
    ''' Nuove impostazioni del log dell'applicazione: vengono salvate con le impostazioni del
    ''' driver e rimandate ai client con lo stato.
    ''' </summary>
    Public Sub SetAppSettings(ByVal impostazioni As McLog.ImpostazioniLog) Implements IServiceChannel.SetAppSettings
        Application2.Log().Impostazioni = impostazioni
        ServiceBootstrap.SaveSettings()
        ServiceBootstrap.NotifyStatusChange()
        ServiceBootstrap.GetLog().WriteInfo(My.Resources.TestiSrvChannel.SetAppSettingsFormat(OperationContext.Current.SessionId))
    End Sub
#End Region

#Region "Metodi Privati"
    Private Sub Remove()
        SyncLock mServiceChannels
            mServiceChannels.Remove(Me)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Un canale chiuso o guasto esce dall'elenco anche senza Disconnect.
    ''' </summary>
    Private Sub ChannelClosed(ByVal sender As Object, ByVal e As EventArgs)
        Remove()
    End Sub

    ''' <summary>
    ''' Il client non è più raggiungibile: esce dall'elenco e il suo canale viene chiuso.
    ''' </summary>
    Private Sub Abbandona(ByVal ex As Exception)
        Remove()
        ServiceBootstrap.GetLog().WriteError(ex.Message)
        mContextChannel.Abort()
    End Sub
#End Region

#Region "Callback verso il client"
    ''' <summary>
    ''' Inoltra le callback al client. Un client terminato senza Disconnect resta nell'elenco,
    ''' perché sotto Mono il suo canale non segnala né Closed né Faulted; la prima callback che
    ''' fallisce lo toglie, così gli altri client, l'avvio dell'applicazione e l'arresto del
    ''' servizio non ne risentono.
    ''' </summary>
    Private NotInheritable Class CallbackSicura
        Implements IServiceChannelCallback

        Private ReadOnly mCanale As ServiceChannel

        Public Sub New(ByVal canale As ServiceChannel)
            mCanale = canale
        End Sub

        Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
            Try
                mCanale.mCallback.ShutdownRequest()
            Catch ex As Exception
                mCanale.Abbandona(ex)
            End Try
        End Sub

        Public Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As McLog.ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
            Try
                mCanale.mCallback.ApplicationStatusChange(isStarted, impLog)
            Catch ex As Exception
                mCanale.Abbandona(ex)
            End Try
        End Sub

        Public Sub SendSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
            Try
                mCanale.mCallback.SendSettings(serviceSetting)
            Catch ex As Exception
                mCanale.Abbandona(ex)
            End Try
        End Sub

        Public Sub SendLog(ByVal str As String, ByVal tipo As McLog.TipoLog) Implements IServiceChannelCallback.SendLog
            Try
                mCanale.mCallback.SendLog(str, tipo)
            Catch ex As Exception
                mCanale.Abbandona(ex)
            End Try
        End Sub
    End Class
#End Region

End Class
