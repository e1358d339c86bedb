' Wraps the native WtOPCSvr library so that program variables appear as OPC tags. Initialize must
' run first: it clamps and sets the rate, sets vendor info, starts the native server with the
' application GUID, and registers managed callbacks. It then creates the client-count tag and
' switches the server to RUNNING. AddTag gives each IVariable a native handle and indexes it by
' both handle and ItemID, and a new tag starts with updates suspended. Native callbacks resume
' updates when a client subscribes, suspend them when the item is removed, and route client writes
' to IVariable.WriteValue. A one-second timer copies the native client count into an internal
' variable.
Imports Landador.Utils
Imports System.Timers
Imports System.Runtime.InteropServices

Imports Landador.My.Resources

Namespace Driver
    ''' <summary>
    ''' Espone le variabili come tag di un server OPC.
    ''' </summary>
Partial Public Class ServerOPC

    ''' <summary>
    ''' These are the lower and upper bounds that the ServerRate setter clamps to, in milliseconds.
    ''' </summary>
    Public Const ServerRateMin As Integer = 10
    Public Const ServerRateMax As Integer = 10000

#Region "segnature"

    Private Declare Function _WTOPCsvrRevision Lib "WtOPCSvr" Alias "_WTOPCsvrRevision@0" () As Short
    Private Declare Function _InitWTOPCsvr Lib "WtOPCSvr" Alias "_InitWTOPCsvr@8" (ByRef GUID As Byte, ByVal ServerRate As Integer) As Integer
    Private Declare Function _UninitWTOPCsvr Lib "WtOPCSvr" Alias "_UninitWTOPCsvr@0" () As Integer
    Private Declare Function _ResetServerRate Lib "WtOPCSvr" Alias "_ResetServerRate@4" (ByVal ServerRate As Integer) As Integer
    Private Declare Function _SetVendorInfo Lib "WtOPCSvr" Alias "_SetVendorInfo@4" (ByVal VendorName As String) As Integer
    Private Declare Function _UpdateRegistry Lib "WtOPCSvr" Alias "_UpdateRegistry@16" (ByRef GUID As Byte, ByVal ProgID As String, ByVal VerID As String, ByVal ProgIDdesc As String) As Integer
    Private Declare Function _AddLocalServiceKeysToRegistry Lib "WtOPCSvr" Alias "_AddLocalServiceKeysToRegistry@4" (ByVal ProgID As String) As Integer
    Private Declare Function _UnregisterServer Lib "WtOPCSvr" Alias "_UnregisterServer@8" (ByRef GUID As Byte, ByVal ProgID As String) As Integer
    Private Declare Function _CreateTag Lib "WtOPCSvr" Alias "_CreateTag@28" (ByVal ItemID As String, <MarshalAs(UnmanagedType.Struct)> ByVal ItemValue As Object, ByVal ItemQuality As Short, ByVal IsWriteable As Integer) As Integer
    Private Declare Function _UpdateTag Lib "WtOPCSvr" Alias "_UpdateTag@24" (ByVal ItemHandle As Integer, <MarshalAs(UnmanagedType.Struct)> ByVal NewValue As Object, ByVal NewQuality As Short) As Integer
    ''' <summary>
    ''' The argument bytes add up to 4 + 16 + 4 + 8 (the Long FILETIME) = 32, which matches the
    ''' alias.
    ''' </summary>
    Private Declare Function _UpdateTagWithTimeStamp Lib "WtOPCSvr" Alias "_UpdateTagWithTimeStamp@32" (ByVal ItemHandle As Integer, <MarshalAs(UnmanagedType.Struct)> ByVal NewValue As Object, ByVal NewQuality As Short, ByVal NewTimeStamp As Long) As Integer
    Private Declare Function _UpdateTagByName Lib "WtOPCSvr" Alias "_UpdateTagByName@24" (ByVal ItemID As String, ByVal NewValue As Object, ByVal NewQuality As Short) As Integer
    Private Declare Function _StartUpdateTags Lib "WtOPCSvr" Alias "_StartUpdateTags@0" () As Integer
    Private Declare Function _UpdateTagToList Lib "WtOPCSvr" Alias "_UpdateTagToList@24" (ByVal ItemHandle As Integer, ByVal NewValue As Object, ByVal NewQuality As Short) As Integer
    Private Declare Function _EndUpdateTags Lib "WtOPCSvr" Alias "_EndUpdateTags@0" () As Integer
    Private Declare Function _SetTagProperties Lib "WtOPCSvr" Alias "_SetTagProperties@28" (ByVal ItemHandle As Integer, ByVal PropertyID As Integer, ByVal Value As String, ByVal DataType As Object) As Integer
    Private Declare Function _ReadTag Lib "WtOPCSvr" Alias "_ReadTag@8" (ByVal ItemHandle As Integer, ByRef NewValue As Object) As Integer
    Private Declare Function _ReadTagWithTimeStamp Lib "WtOPCSvr" Alias "_ReadTagWithTimeStamp&16" (ByVal ItemHandle As Integer, ByRef NewValue As Object, ByRef NewQuality As Short, ByRef NewTimeStamp As TimeStampedValue) As Integer
    Private Declare Function _SuspendTagUpdates Lib "WtOPCSvr" Alias "_SuspendTagUpdates@8" (ByVal ItemHandle As Integer, ByVal SuspendTag As Integer) As Integer
    Private Declare Function _RemoveTag Lib "WtOPCSvr" Alias "_RemoveTag@4" (ByVal ItemHandle As Integer) As Integer
    Private Declare Function _NumbrClientConnections Lib "WtOPCSvr" Alias "_NumbrClientConnections@0" () As Integer
    Private Declare Sub _SetServerState Lib "WtOPCSvr" Alias "_SetServerState@4" (ByVal ServerState As ServerStateEnum)
    Private Declare Function _RefreshAllClients Lib "WtOPCSvr" Alias "_RefreshAllClients@0" () As Integer
    Private Declare Function _ConvertVBDateToFileTime1 Lib "WtOPCSvr" Alias "_ConvertVBDateToFileTime1@8" (ByRef VBDate As Date, ByRef Ft As Double) As Integer
    Private Declare Function _ConvertFileTimeToVBDate1 Lib "WtOPCSvr" Alias "_ConvertFileTimeToVBDate1@8" (ByRef FileTime As Double, ByRef VBDate As Date) As Integer
    Private Declare Function _Deactivate30MinTimer Lib "WtOPCSvr" Alias "_Deactivate30MinTimer@4" (ByVal str As String) As Integer
    Private Declare Sub _RequestDisconnect Lib "WtOPCSvr" Alias "_RequestDisconnect@0" ()
    Private Declare Function _UserAEMessage Lib "WtOPCSvr" Alias "_UserAEMessage@8" (ByRef Message As Byte, ByVal SourceHandle As Integer) As Integer
    Private Declare Function _SetItemLevelAlarm Lib "WtOPCSvr" Alias "_SetItemLevelAlarm@20" (ByVal ItemHandle As Integer, ByVal AlarmID As Integer, ByVal DeadBandValue As Single, ByVal Enable As Integer, ByVal Loop_Renamed As Integer) As Integer
    Private Declare Function _GetItemLevelAlarm Lib "WtOPCSvr" Alias "_GetItemLevelAlarm@20" (ByVal ItemHandle As Integer, ByVal AlarmID As Integer, ByRef DeadBandValue As Single, ByRef Enable As Integer, ByRef Loop_Renamed As Integer) As Integer
    ''' <summary>
    ''' Each delegate reaches native code as a function pointer. This is why the instances passed
    ''' here are the long-lived fields below, not temporary delegates.
    ''' </summary>
    Private Declare Function _EnableWriteNotification Lib "WtOPCSvr" Alias "_EnableWriteNotification@8" (ByVal pAddressOfWriteNotificationCallback As WriteRequestHandler, ByVal HandleItemValue As Integer) As Integer
    Private Declare Function _EnableUnknownItemNotification Lib "WtOPCSvr" Alias "_EnableUnknownItemNotification@4" (ByVal pAddressOfUnknownItemCallback As ItemSubscribeHandler) As Integer
    Private Declare Function _EnableItemRemovalNotification Lib "WtOPCSvr" Alias "_EnableItemRemovalNotification@4" (ByVal pAddressOfItemRemovalCallback As ItemRemovedHandler) As Integer
    Private Declare Function _EnableDisconnectNotification Lib "WtOPCSvr" Alias "_EnableDisconnectNotification@4" (ByVal pAddressOfDisconnectCallback As DisconnectHandler) As Integer
    Private Declare Function _EnableEventMsgs Lib "WtOPCSvr" Alias "_EnableEventMsgs@4" (ByVal pAddressOfEventMsgCallback As EventMessageHandler) As Integer
    Private Declare Function _EnableDeviceRead Lib "WtOPCSvr" Alias "_EnableDeviceRead@4" (ByVal pAddressOfDeviceReadCall As DeviceReadHandler) As Integer

#End Region


    ''' <summary>
    ''' This value is used until Initialize assigns a clamped rate through the ServerRate property.
    ''' </summary>
    Private mServerRate As Integer = 500
    Private mClientConnected As VarInternal
    ''' <summary>
    ''' Both dictionaries hold the same IVariable objects. AddTag and RemoveTag keep them in step,
    ''' and the callbacks use one or the other depending on whether the native side gives a handle
    ''' or an ItemID.
    ''' </summary>
    Private Items As New Dictionary(Of Integer, IVariable)   ' LookUp per Handle
    Private ItemsByNodeID As New Dictionary(Of String, IVariable)   ' LookUp per ItemID

    ''' <summary>
    ''' WithEvents means the Handles clause attaches to whatever Timer is assigned here. Elapsed is
    ''' raised on a thread-pool thread.
    ''' </summary>
    Private WithEvents mTimer As System.Timers.Timer

    Private mLogger As McLog.Log

    Event Disconnect(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Delegati mantenuti in vita per tutta la durata del server
    Private mWriteCallback As WriteRequestHandler = AddressOf WriteNotificationCallBack
    ''' <summary>
    ''' The same instances are handed to the _Enable calls in Initialize. As fields, they live as
    ''' long as this ServerOPC.
    ''' </summary>
    Private mUnknownItemCallback As ItemSubscribeHandler = AddressOf UnKnownItemCallBack
    Private mItemRemovedCallback As ItemRemovedHandler = AddressOf ItemRemovedCallBack
    Private mDisconnectCallback As DisconnectHandler = AddressOf DisconnectCallBack
    Private mEventMsgCallback As EventMessageHandler = AddressOf EventMsgCallBack
    Private mDeviceReadCallback As DeviceReadHandler = AddressOf DeviceReadCallBack

    Private Sub RaiseDisconnect()

        ' Native disconnect notifications reach subscribers this way, with no sender.
        RaiseEvent Disconnect(Nothing, New System.EventArgs)

    End Sub


    ''' <summary>
    ''' Variabile interna con il numero di client connessi
    ''' </summary>
    Public ReadOnly Property VariableClientConnected() As VarInternal
        Get
            Return mClientConnected
        End Get
    End Property

    ''' <summary>
    ''' numero di client connessi
    ''' </summary>
    Public ReadOnly Property ClientConnections() As Integer
        Get
            ' This asks the native library on every read. VariableClientConnected only changes on
            ' timer ticks.
            Return _NumbrClientConnections()
        End Get
    End Property


    ''' <summary>
    ''' Tempo di aggiornamento dei client in millisecondi
    ''' </summary>
    Public Property ServerRate() As Integer
        Get

            Return mServerRate
        End Get

        Set(ByVal Value As Integer)
            ' A requested 5 ms becomes 10 and 20000 ms becomes 10000, and the clamped value is
            ' always forwarded to the native server.
            If Value < ServerRateMin Then
                Value = ServerRateMin
            ElseIf Value > ServerRateMax Then
                Value = ServerRateMax
            End If
            mServerRate = Value
            _ResetServerRate(mServerRate)
        End Set
    End Property

    Public ReadOnly Property Logger() As McLog.Log
        Get
            Return mLogger
        End Get
    End Property

    Private Sub CreateInternalVariables()
        mClientConnected = New VarInternal(StringResolver.ResolveString(-1299203793), String.Empty, False, 0, Nothing, True)
        ' The tag is registered straight away with Good quality, so clients can see it without a
        ' device behind it.
        AddTag(mClientConnected, Quality.Good)
        ' The timer interval is 1000 ms, so the client-count variable lags the real count by at
        ' most about a second.
        mTimer = New System.Timers.Timer(1000)
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' aggiorna la variabile con il numero di client connessi
    ''' </summary>
    Private Sub mTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTimer.Elapsed
        Dim value As Integer = _NumbrClientConnections()
        ' The value is assigned only when it changes, so the variable is not written on every
        ' tick.
        If value <> CInt(mClientConnected.Value) Then
            mClientConnected.Value = value
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The rate and vendor info are set before _InitWTOPCsvr, callbacks are
    ''' registered before tags are created, and RUNNING is set last, once the internal variable
    ''' exists.
    ''' </summary>
    Public Sub Initialize(ByVal serverRate As Integer, ByVal logger As McLog.Log, ByVal demo As Boolean)
        mLogger = logger
        If Not demo Then
            ' This call is made only outside demo mode.
            _Deactivate30MinTimer(StringResolver.ResolveString(-1299203819))
        End If

        Me.ServerRate = serverRate
        _SetVendorInfo(Configurazione.App.Azienda)
        Dim initResult As Integer = _InitWTOPCsvr(Configurazione.App.GUID.ToByteArray()(0), Me.ServerRate)

        _EnableWriteNotification(mWriteCallback, 0)

        _EnableDisconnectNotification(mDisconnectCallback)

        _EnableUnknownItemNotification(mUnknownItemCallback)

        _EnableItemRemovalNotification(mItemRemovedCallback)

        _EnableDeviceRead(mDeviceReadCallback)

        ' This must run after _InitWTOPCsvr, because AddTag calls _CreateTag on the native server.
        CreateInternalVariables()

        _SetServerState(ServerStateEnum.RUNNING)

    End Sub


    ''' <summary>
    ''' Add Item AND set Handle of IVariable to returned value 
    ''' </summary>
    Public Sub AddTag(ByVal item As IVariable, ByVal quality As Quality)

        With item
            ' The tag is created only for an item with an ItemID and no positive Handle yet, so
            ' adding an item that is already registered does nothing.
            If Not String.IsNullOrEmpty(.ItemID) AndAlso .Handle <= 0 Then
                .Handle = _CreateTag(.ItemID, .Value, CShort(quality), CInt(.IsWritable))
                ' A handle of -1 means creation failed, and then nothing is indexed.
                ' Dictionary.Add throws on a duplicate key, so ItemIDs must be unique across
                ' registered items.
                If .Handle <> -1 Then
                    ' New tags start suspended (-1). UnKnownItemCallBack resumes them (0) when a
                    ' client asks for the item.
                    _SuspendTagUpdates(.Handle, -1)
                    Items.Add(.Handle, item)
                    ItemsByNodeID.Add(.ItemID, item)
                End If
            End If
        End With

    End Sub

    Public Sub RemoveTag(ByVal item As IVariable, ByVal quality As Quality)

        With item
            ' The item is dropped from both lookups before the native tag is removed. Resetting
            ' Handle to 0 lets AddTag register the same item again.
            If .Handle > 0 Then
                Items.Remove(.Handle)
                ItemsByNodeID.Remove(.ItemID)
                _RemoveTag(.Handle)
                .Handle = 0
            End If
        End With

    End Sub

    Public Sub UpdateTag(ByVal item As IVariable, ByVal quality As Quality)
        With item
            _UpdateTag(.Handle, .Value, CShort(quality))
        End With
    End Sub
    Public Sub UpdateTagWithTimeStamp(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As Date)
        With item
            ' Date.ToFileTime turns the local time into a UTC FILETIME, counted in 100-ns ticks,
            ' as the native Long timestamp expects.
            _UpdateTagWithTimeStamp(.Handle, .Value, CShort(quality), timestamp.ToFileTime)
        End With
    End Sub

    ' Disconnect this client
    Public Sub RequestDisconnect()
        _RequestDisconnect()
    End Sub

#Region "toServer"

    '  Call Back Process
    ' write the value requested by the client
    Private Sub WriteNotificationCallBack(ByVal HandleItemValue As Integer, ByRef NewValue As Object, ByRef ResultValue As Integer)
        Dim EventMessage As String = StringResolver.ResolveString(-1299203720)
        ' A result of 0 reports success, so a handle that is not found returns with 0 and writes
        ' nothing.
        ResultValue = 0

        ' get handle and write value into item...
        Dim item As IVariable = Nothing
        Items.TryGetValue(HandleItemValue, item)
        If item Is Nothing Then
            Exit Sub
        Else

            EventMessage &= item.ItemID & StringResolver.ResolveString(-1299203744)

            ' The first error code is returned when the application blocks tag writes, and the
            ' second when the item rejects the value. A trace message is logged only for a
            ' successful write.
            If Not Application2.IsTagWriteEnabled() Then
                ResultValue = -2147467260
            ElseIf Not item.WriteValue(NewValue) Then
                ResultValue = -1073479669
            Else
                EventMessage &= Converter.AllToString(NewValue)
                mLogger.WriteTrace(EventMessage)
            End If
        End If

    End Sub

#End Region

#Region "fromServer"

    ''' <summary>
    ''' The native server calls this when a client asks for an item by ItemID. A known item has its
    ''' updates resumed and is marked Subscribed, and an unknown one is logged as an error.
    ''' </summary>
    Private Sub UnKnownItemCallBack(ByVal AccessPath As String, ByVal ItemID As String)
        mLogger.WriteTrace(TestiCommon.OPC_Requested_Item & ItemID)
        Dim item As IVariable = Nothing
        ItemsByNodeID.TryGetValue(ItemID, item)

        If item Is Nothing Then
            mLogger.WriteError(TestiCommon.StrOPCitemFormat(ItemID))

        Else
            _SuspendTagUpdates(item.Handle, 0)
            item.Subscribed = True
        End If

    End Sub

    ''' <summary>
    ''' This mirrors UnKnownItemCallBack: updates are suspended again and Subscribed is cleared. The
    ''' trace is written even when the handle is not known.
    ''' </summary>
    Private Sub ItemRemovedCallBack(ByVal HandleItemValue As Integer, ByVal AccessPath As String, ByVal Itemid As String)
        Dim EventMessage As String = TestiCommon.OPC_Removed_Item
        Dim item As IVariable = Nothing
        Items.TryGetValue(HandleItemValue, item)
        If Not item Is Nothing Then
            _SuspendTagUpdates(item.Handle, -1)
            item.Subscribed = False
            EventMessage = EventMessage & item.ItemID
        End If
        mLogger.WriteTrace(EventMessage)
    End Sub

    ''' <summary>
    ''' clientId is not used, so every disconnect raises the same event.
    ''' </summary>
    Private Sub DisconnectCallBack(ByVal clientId As Integer)
        mLogger.WriteTrace(TestiCommon.OPC_disconnect)
        RaiseDisconnect()
    End Sub

    Private Sub EventMsgCallBack(ByVal Msg As String)
        mLogger.WriteTrace(StringResolver.ResolveString(-1299203749) & Msg)
    End Sub

    ''' <summary>
    ''' The call is only traced. The ByRef value, quality and timestamp go back to the native caller
    ''' unchanged.
    ''' </summary>
    Private Sub DeviceReadCallBack(ByVal HandleItem As Integer, ByRef Value As Object, ByRef Quality As Short, ByRef timestamp As Date)
        mLogger.WriteTrace(StringResolver.ResolveString(-1299203775))
    End Sub

#End Region

#Region "CallbackDelegate"
    ' Write the value into the server
    Private Delegate Sub WriteRequestHandler(ByVal HandleItemValue As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef NewValue As Object, ByRef ResultValue As Integer)

    ' if a client requests an unknown item
    Private Delegate Sub ItemSubscribeHandler(ByVal accessPath As String, ByVal itemID As String)

    ' if a client removes an item
    Private Delegate Sub ItemRemovedHandler(ByVal handleItemValue As Integer, ByVal accessPath As String, ByVal itemID As String)

    ' disconnect this client
    Private Delegate Sub DisconnectHandler(ByVal clientID As Integer)

    Private Delegate Sub EventMessageHandler(ByVal pMsg As String)

    Private Delegate Sub DeviceReadHandler(ByVal HandleItemValue As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef nVTFromDevice As Object, ByRef deviceValueQuality As Short, ByRef timestamp As Date)

    ''' <summary>
    ''' Two 32-bit integers make up an 8-byte value, used as the ByRef timestamp in
    ''' _ReadTagWithTimeStamp.
    ''' </summary>
    Private Structure TimeStampedValue
        Dim FirstPart As Integer
        Dim SecondPart As Integer
    End Structure
#End Region

End Class
End Namespace
