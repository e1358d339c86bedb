Imports System.ServiceModel

''' <summary>
''' Contratto WCF tra il gestore del servizio (parte 002, client) e il servizio DlmsService (parte 001).
''' Sta nel namespace radice Landador: in Landador.Communication sarebbe ambiguo con
''' System.ServiceModel.IServiceChannel. Le risposte arrivano al client come callback
''' (Communication.IServiceChannelCallback).
''' </summary>
<ServiceContract(SessionMode:=SessionMode.Required, CallbackContract:=GetType(Communication.IServiceChannelCallback))> _
Public Interface IServiceChannel

    ''' <summary>
    ''' Registra il client tra quelli connessi; da qui il servizio gli invia le callback.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub Connect()

    ''' <summary>
    ''' Toglie il client da quelli connessi.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub Disconnect()

    ''' <summary>
    ''' Chiede le impostazioni del servizio, che arrivano con la callback SendSettings.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub GetSettings()

    ''' <summary>
    ''' Chiede lo stato dell'applicazione, che arriva con la callback ApplicationStatusChange.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub RefreshApplication()

    ''' <summary>
    ''' Invia al servizio le impostazioni modificate, che il servizio salva.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub SetSettings(ByVal settings As ServiceSettings)

    ''' <summary>
    ''' Avvia l'applicazione (il progetto) nel servizio.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub StartApplication()

    ''' <summary>
    ''' Ferma l'applicazione nel servizio.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub StopApplication()

    ''' <summary>
    ''' Imposta il log dell'applicazione nel servizio.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub SetAppSettings(ByVal impostazioni As McLog.ImpostazioniLog)

End Interface
