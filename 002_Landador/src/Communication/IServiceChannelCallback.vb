' Declares WCF operations implemented by a client so the service can push notifications to it
' without awaiting replies.
Imports System.ServiceModel

Namespace Communication
''' <summary>
''' Interfaccia implementata sul client del servizio
''' </summary>
Public Interface IServiceChannelCallback
    ''' <summary>
    ''' IsOneWay means no reply message is sent, so failures on the client side are not reported
    ''' back to the sender.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub ShutdownRequest()
    <OperationContract(IsOneWay:=True)> _
    Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As McLog.ImpostazioniLog)
    <OperationContract(IsOneWay:=True)> _
    Sub SendSettings(ByVal serviceSetting As ServiceSettings)
    <OperationContract(IsOneWay:=True)> _
    Sub SendLog(ByVal str As String, ByVal tipo As McLog.TipoLog)
End Interface
End Namespace
