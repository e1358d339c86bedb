Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("DMKSoftware.CodeGenerators.Tools.StronglyTypedResourceBuilderEx", "2.7.0.0")> _
    Friend Class TestiDlms

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared internalSync As Object

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Shared ReadOnly Property InternalSyncObject() As Object
            Get
                If Object.ReferenceEquals(internalSync, Nothing) Then
                    Global.System.Threading.Interlocked.CompareExchange(internalSync, New Object(), Nothing)
                End If
                Return internalSync
            End Get
        End Property

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Global.System.Threading.Monitor.Enter(InternalSyncObject)
                    Try
                        If Object.ReferenceEquals(resourceMan, Nothing) Then
                            Global.System.Threading.Interlocked.Exchange(resourceMan, New Global.System.Resources.ResourceManager(StringResolver.ResolveString(-1299250691), GetType(TestiDlms).Assembly))
                        End If
                    Finally
                        Global.System.Threading.Monitor.Exit(InternalSyncObject)
                    End Try
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property BadCommand() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250716), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadMessage() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250731), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadObjectList() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250746), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadReadout() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250894), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadSapAssignment() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250909), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BaudrateError() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250934), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CaratteriNonRiconosciuti() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250826), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErroreLetturaListaOggetti() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250859), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Fase() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250507), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LetturaObjectList() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250520), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LRC_Error() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250544), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ModeControlError() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250560), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoObject() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250449), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProtocolControlError() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250466), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReadFromDevice() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250495), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartAt300() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250642), resourceCulture)
            End Get
        End Property

        Friend Shared Function LetturaObjectListFormat(ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object) As String
            Return String.Format(resourceCulture, LetturaObjectList, arg0, arg1, arg2)
        End Function

        Friend Shared Function ReadFromDeviceFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ReadFromDevice, arg0)
        End Function

        Friend NotInheritable Class DlmsResourceGuard
            Public Sub New()
            End Sub
        End Class
    End Class
End Namespace

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("DMKSoftware.CodeGenerators.Tools.StronglyTypedResourceBuilderEx", "2.7.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class TestiSrvChannel

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared internalSync As Object

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Shared ReadOnly Property InternalSyncObject() As Object
            Get
                If Object.ReferenceEquals(internalSync, Nothing) Then
                    Global.System.Threading.Interlocked.CompareExchange(internalSync, New Object(), Nothing)
                End If
                Return internalSync
            End Get
        End Property

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Global.System.Threading.Monitor.Enter(InternalSyncObject)
                    Try
                        If Object.ReferenceEquals(resourceMan, Nothing) Then
                            Global.System.Threading.Interlocked.Exchange(resourceMan, New Global.System.Resources.ResourceManager(StringResolver.ResolveString(-1299250657), GetType(TestiSrvChannel).Assembly))
                        End If
                    Finally
                        Global.System.Threading.Monitor.Exit(InternalSyncObject)
                    End Try
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250564), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ApplicationStarted() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250576), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ApplicationStopped() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250599), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClosedServerChannel() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250622), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateClosed() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250268), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateClosing() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250293), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateCreated() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250197), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateFaulted() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250229), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateOpened() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250389), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateOpening() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250422), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStopping() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250326), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectEnd() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250354), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectInit() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249985), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250007), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnectionRequest() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250022), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249923), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitCompleated() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249944), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitConnectionOK() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249963), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitServerChannel() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250116), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitServerChannelOK() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250140), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadRuntimeSettingError() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250162), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadRuntimeSettingOK() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250068), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceHostState() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299250089), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceInstalled() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249730), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceNotInstalled() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249755), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceStarted() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249777), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceStopped() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249676), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceStopped2() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249695), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SetAppSettings() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249713), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SetSettings() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249868), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStatePaused() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249882), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateRunning() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249901), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStartPending() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249799), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStopped() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249828), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStopPending() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249846), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartApplication() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249492), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StopApplication() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249509), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitingAppClosed() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249535), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitingAppClosed2() As String
            Get
                Return ResourceManager.GetString(StringResolver.ResolveString(-1299249432), resourceCulture)
            End Get
        End Property

        Friend Shared Function ConnectEndFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ConnectEnd, arg0)
        End Function

        Friend Shared Function DisconnectFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, Disconnect, arg0)
        End Function

        Friend Shared Function FileNotFoundFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, FileNotFound, arg0)
        End Function

        Friend Shared Function InitConnectionOKFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, InitConnectionOK, arg0)
        End Function

        Friend Shared Function ServiceHostStateFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ServiceHostState, arg0)
        End Function

        Friend Shared Function ServiceStartedFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ServiceStarted, arg0)
        End Function

        Friend Shared Function ServiceStoppedFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ServiceStopped, arg0)
        End Function

        Friend Shared Function ServiceStopped2Format(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, ServiceStopped2, arg0)
        End Function

        Friend Shared Function SetAppSettingsFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, SetAppSettings, arg0)
        End Function

        Friend Shared Function SetSettingsFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, SetSettings, arg0)
        End Function

        Friend Shared Function StartApplicationFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, StartApplication, arg0)
        End Function

        Friend Shared Function StopApplicationFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, StopApplication, arg0)
        End Function

        Friend Shared Function WaitingAppClosedFormat(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, WaitingAppClosed, arg0)
        End Function

        Friend Shared Function WaitingAppClosed2Format(ByVal arg0 As Object) As String
            Return String.Format(resourceCulture, WaitingAppClosed2, arg0)
        End Function

        Friend NotInheritable Class SrvChannelResourceGuard
            Public Sub New()
            End Sub
        End Class
    End Class
End Namespace
