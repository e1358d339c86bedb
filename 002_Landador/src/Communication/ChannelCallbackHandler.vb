Imports System
Imports Landador.McLog
Imports Landador.Communication

Namespace Communication
''' <summary>
''' With ConcurrencyMode.Multiple, callbacks can run at the same time on different threads.
''' </summary>
<System.ServiceModel.CallbackBehavior(ConcurrencyMode:=System.ServiceModel.ConcurrencyMode.Multiple)> _
Public Class ChannelCallbackHandler
    Implements IServiceChannelCallback

    ''' <summary>
    ''' The request is written to the service log before the client channel is stopped, so it is
    ''' recorded even if stopping fails.
    ''' </summary>
    Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
        ServiceLogger.WriteInfo("Shutdown Request")
        FormMain.stopClientChannel()
    End Sub

    ''' <summary>
    ''' A null impLog keeps the current log settings, but the started flag is still updated.
    ''' </summary>
    Public Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
        'Setta il nuovo set di impostazioni del log
        If Not impLog Is Nothing Then ApplicationLogger.Impostazioni = impLog
        ApplicationIsStarted = isStarted
    End Sub

    ''' <summary>
    ''' Each call replaces FormMain's settings with the object received.
    ''' </summary>
    Public Sub SendSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
        FormMain.ServiceSetting = serviceSetting
    End Sub

    ''' <summary>
    ''' Log text received through the callback goes to ApplicationLogger with its TipoLog unchanged.
    ''' </summary>
    Public Sub SendLog(ByVal str As String, ByVal tipo As TipoLog) Implements IServiceChannelCallback.SendLog
        ApplicationLogger.Write(str, tipo)
    End Sub


End Class
End Namespace
