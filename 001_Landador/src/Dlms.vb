' Provides parts of a DLMS/COSEM client. A module loads application options from embedded XML, a
' loader reads three other XML datasets, a comparer sorts Variabile lists, and PDU types decode
' and encode APDU bytes. AssociationClient drives the exchange: Associate, Release and the
' GetAttributes overloads build a request PDU, log it and pass its bytes to the TransportLayer.
' DataArrived receives each reply, decodes it with Pdu.Decode and routes it by association state
' and pending request stage. Pdu.Decode and the ACSE reason and block result constructors remove
' the bytes they read, so nested parsers must run in wire order on one list. Associate acts only
' when idle with the transport in NRM, and Release and the requests act only once the association
' is opened.
Imports System.IO
Imports Landador.Driver
Imports Landador.DriverIO
Imports Landador.Driver.Cosem

''' <summary>
''' Its Sub New is the module's type initializer, so the XML is parsed once, the first time the
''' module is used. mInfoDs, mApplicationRow and mOptions are filled there, and nothing in the
''' module changes them afterwards.
''' </summary>
Friend Module AppSettingsModule
    Private mInfoDs As Res.InfoDS
    Private mApplicationRow As Res.InfoDS.ApplicationRow
    Private mOptions As List(Of String)

    Sub New()
        mOptions = New List(Of String)
        mInfoDs = New Res.InfoDS
        Dim opt As Res.InfoDS.OptionsRow
        ' ReadXml reads the whole text into the typed tables, so the reader can be closed straight
        ' after.
        Dim sr As New StringReader(Res.CommonRes.Info)
        mInfoDs.ReadXml(sr)
        sr.Close()
        ' FindByAppID returns Nothing when no Application row has that key. GetOptionsRows would
        ' then throw, and an exception in a module initializer surfaces as a
        ' TypeInitializationException on first use.
        mApplicationRow = mInfoDs.Application.FindByAppID(19)
        For Each opt In mApplicationRow.GetOptionsRows()
            ' A row with no Name still contributes an empty string, so mOptions has exactly one
            ' entry per options row, in the order GetOptionsRows returns them.
            If opt.IsNameNull() Then
                mOptions.Add(String.Empty)
            Else
                mOptions.Add(opt.Name)
            End If
        Next
    End Sub
End Module

Friend Module ReadoutFrameModule
    ''' <summary>
    ''' The payload of a readout frame: the bytes as they are, Nothing when there are fewer than
    ''' the two (platform/version and checksum) that ReadoutFrame reads.
    ''' </summary>
    Public Function ReadoutPayload(ByVal data As Byte()) As Byte()
        ' Both checks run before any byte is read. Nothing and a one-byte array give Nothing,
        ' while an array of two or more bytes is returned as the same array object, not a copy.
        If data Is Nothing OrElse data.Length < 2 Then Return Nothing
        Return data
    End Function
End Module

''' <summary>
''' The constructor fills three typed datasets in a fixed order, each from its own embedded XML
''' string; the Constant2 resource is the one read into LingueDs. One StringReader variable is
''' reused, and each reader is closed before the next is created. A resource that ReadXml cannot
''' load makes the constructor throw.
''' </summary>
Friend NotInheritable Class ResourceDataLoader
    Private CostDs As Landador.ConstDS
    Private LingueDs As Landador.LingueDS
    Private DefinitionDs As Landador.DefinitionDS

    Public Sub New()
        CostDs = New Landador.ConstDS
        Dim sr As New StringReader(My.Resources.Res.Constant)
        CostDs.ReadXml(sr)
        sr.Close()
        DefinitionDs = New Landador.DefinitionDS
        sr = New StringReader(My.Resources.Res.Definition)
        DefinitionDs.ReadXml(sr)
        sr.Close()
        LingueDs = New Landador.LingueDS
        sr = New StringReader(My.Resources.Res.Constant2)
        LingueDs.ReadXml(sr)
        sr.Close()
    End Sub
End Class

''' <summary>
''' Orders Variabile items for List.Sort and similar callers by one field chosen by mSortField, with
''' mAscending deciding the sign of the result.
''' </summary>
Friend NotInheritable Class VariabileComparer
    Implements IComparer(Of Variabile)

    ''' <summary>
    ''' The numbers are not contiguous and Compare only switches on them. A value outside this list
    ''' matches no case, so Compare returns zero and treats every pair as equal.
    ''' </summary>
    Enum VariabileSortField
        Nome = 0
        Formato = 2
        Sottoscritta = 3
        Attivo = 4
        Indirizzo = 5
        IndiceOggetto = 6
        Descrizione = 7
        Stato = 11
        UltimaLettura = 12
    End Enum

    Private mAscending As Boolean = True
    Private mSortField As VariabileSortField = VariabileSortField.Nome
    ''' <summary>
    ''' Shared instance using the field defaults, so it sorts ascending by Name; nothing in this
    ''' class changes mSortField or mAscending.
    ''' </summary>
    Public Shared ReadOnly [Default] As New VariabileComparer

    ''' <summary>
    ''' Each case defers to the CompareTo of the chosen property, so the ordering is whatever that
    ''' property's type defines for CompareTo.
    ''' </summary>
    Public Function Compare(ByVal x As Variabile, ByVal y As Variabile) As Integer Implements IComparer(Of Variabile).Compare
        Dim risultato As Integer
        Select Case mSortField
            Case VariabileSortField.IndiceOggetto
                risultato = x.Key.CompareTo(y.Key)
            Case VariabileSortField.Nome
                risultato = x.Name.CompareTo(y.Name)
            Case VariabileSortField.Descrizione
                risultato = x.Description.CompareTo(y.Description)
            Case VariabileSortField.Formato
                risultato = x.TipoDati.CompareTo(y.TipoDati)
            Case VariabileSortField.Sottoscritta
                risultato = x.Subscribed.CompareTo(y.Subscribed)
            Case VariabileSortField.Attivo
                risultato = x.Attivo.CompareTo(y.Attivo)
            Case VariabileSortField.Indirizzo
                risultato = x.Indirizzo.CompareTo(y.Indirizzo)
            Case VariabileSortField.Stato
                risultato = x.Status.CompareTo(y.Status)
            Case VariabileSortField.UltimaLettura
                risultato = x.LastReadTime.CompareTo(y.LastReadTime)
        End Select
        ' Descending order is the ascending result with its sign flipped: a comparison giving 1
        ' returns -1, and equal items stay at 0.
        If mAscending Then Return risultato Else Return -risultato
    End Function
End Class

Friend NotInheritable Class EmptyHolder
End Class

''' <summary>
''' A BerBitStr that is meant to carry at least one bit, with helpers for reading and writing that
''' first bit. AssociationClient uses it for the sender ACSE requirements of a low-security
''' association request.
''' </summary>
Friend NotInheritable Class SingleBitString
    Inherits BerBitStr

    Public Sub New()
        ' bitList(0) declares an array with upper bound 0, that is one element, so a new instance
        ' holds a single False bit and GetFirstBit works at once.
        Dim bitList(0) As Boolean
        mBits.AddRange(bitList)
    End Sub

    ''' <summary>
    ''' Me.New seeds one bit, which is cleared before copying, so the result holds only the bits the
    ''' temporary BerBitStr parsed from the list. If that parse yields no bits, GetFirstBit and
    ''' SetFirstBit throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mBits.Clear()
        Dim berString As New BerBitStr(bytes)
        mBits.AddRange(berString.Bits)
    End Sub

    ''' <summary>
    ''' Returns the base encoding copied into a new list, so changing the returned list does not
    ''' touch the list the base returned.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim ris As New List(Of Byte)
            With ris
                .AddRange(MyBase.Bytes)
                'con i Named bimString non ci vuole il tag
            End With
            Return ris
        End Get
    End Property

    ''' <summary>
    ''' Reads bit 0 of the stored bits; with the default constructor that bit starts False.
    ''' </summary>
    Public Function GetFirstBit() As Boolean
        Return mBits(0)
    End Function

    Public Sub SetFirstBit(ByVal value As Boolean)
        mBits(0) = value
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function
End Class

''' <summary>
''' Client side of an association over a TransportLayer. Two fields drive it: mState tracks the
''' association itself (idle, opening, opened, closing), and mStage records which kind of reply the
''' last request expects. DataArrived reads both to decide what a decoded PDU means. Results and
''' notifications leave only through the optional handler delegates, each invoked synchronously by
''' the method that raises it.
''' </summary>
Friend NotInheritable Class AssociationClient
    Enum ClientStage
        Idle
        AssociationRequested
        ReleaseRequested
        ReadRequested
        GetRequested
    End Enum

    Private mConnectedHandler As EventHandler = Nothing
    Private mDisconnectedHandler As EventHandler = Nothing
    Private mDataHandler As ProtocolMessageHandler = Nothing
    Private mMessageHandler As MsgEventHandler = Nothing
    Private mLogHandler As LogMsgEventHandler = Nothing
    Private mTransport As TransportLayer
    Private mState As ClientState = ClientState.Idle
    Private mStage As ClientStage = ClientStage.Idle
    ''' <summary>
    ''' Raw data from successive block replies is appended here until the last block arrives, and is
    ''' then parsed as one Data value.
    ''' </summary>
    Private mDataBlockGResult As New List(Of Byte)
    ''' <summary>
    ''' Position in mAttributeDescriptorList of the descriptor the next Normal request targets; it
    ''' advances by one for every completed value.
    ''' </summary>
    Private mNextDescriptorIndex As Integer
    Private mAttributeDescriptorList As List(Of AttributeDescriptor)
    ''' <summary>
    ''' Per-descriptor results of a Normal series, in request order; the series ends when its count
    ''' reaches the descriptor count.
    ''' </summary>
    Private mDaPortareValori As New List(Of GetDataResultPdu)
    ''' <summary>
    ''' When True, a multi-descriptor GetAttributes call is sent as one Normal request per
    ''' descriptor instead of a single WithList request.
    ''' </summary>
    Private mSingleBlock As Boolean

    Public Sub New(ByVal transport As TransportLayer, ByVal cfg As LinkOptions)
        mTransport = transport
        With mTransport
            ' Every APDU the transport delivers goes to DataArrived from here on; the client has
            ' no other receive path.
            .SetDataHandler(New DataEventHandler(AddressOf DataArrived))
        End With
    End Sub

    Public Function GetConnectedHandler() As EventHandler
        Return mConnectedHandler
    End Function

    Public Sub SetConnectedHandler(ByVal value As EventHandler)
        mConnectedHandler = value
    End Sub

    Public Function GetDisconnectedHandler() As EventHandler
        Return mDisconnectedHandler
    End Function

    Public Sub SetDisconnectedHandler(ByVal value As EventHandler)
        mDisconnectedHandler = value
    End Sub

    Public Function GetDataHandler() As ProtocolMessageHandler
        Return mDataHandler
    End Function

    Public Sub SetDataHandler(ByVal value As ProtocolMessageHandler)
        mDataHandler = value
    End Sub

    Public Function GetMessageHandler() As MsgEventHandler
        Return mMessageHandler
    End Function

    Public Sub SetMessageHandler(ByVal value As MsgEventHandler)
        mMessageHandler = value
    End Sub

    Public Function GetLogHandler() As LogMsgEventHandler
        Return mLogHandler
    End Function

    ''' <summary>
    ''' Passing Nothing drops every handler added so far. Any other delegate is combined onto the
    ''' existing ones, so several listeners run in the order they were added.
    ''' </summary>
    Public Sub AddLogHandler(ByVal value As LogMsgEventHandler)
        If value Is Nothing Then
            mLogHandler = Nothing
        Else
            mLogHandler = CType([Delegate].Combine(mLogHandler, value), LogMsgEventHandler)
        End If
    End Sub

    Public Function GetState() As ClientState
        Return mState
    End Function

    Private Sub SetState(ByVal value As ClientState)
        If mState = value Then Return
        mState = value
    End Sub

    Public Function GetTransport() As TransportLayer
        Return mTransport
    End Function

    Public Function GetSingleBlock() As Boolean
        Return mSingleBlock
    End Function

    Public Sub SetSingleBlock(ByVal value As Boolean)
        mSingleBlock = value
    End Sub

    ''' <summary>
    ''' Each raising method checks its handler for Nothing first, so an event with no listener does
    ''' nothing; Invoke runs all handlers before returning.
    ''' </summary>
    Protected Sub OnDataReceived(ByVal values As List(Of GetDataResultPdu))
        If mDataHandler IsNot Nothing Then
            mDataHandler.Invoke(Me, New DataReceivedArgs(values))
        End If
    End Sub

    Protected Sub OnMessage(ByVal message As String)
        If mMessageHandler IsNot Nothing Then
            mMessageHandler.Invoke(Me, New MsgEventArgs(message))
        End If
    End Sub

    Protected Sub OnConnected()
        If mConnectedHandler IsNot Nothing Then
            mConnectedHandler.Invoke(Me, EventArgs.Empty)
        End If
    End Sub

    Protected Sub OnDisconnected()
        If mDisconnectedHandler IsNot Nothing Then
            mDisconnectedHandler.Invoke(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' outGoing is True for PDUs about to be sent and False for decoded replies, matching the calls
    ''' in the request methods and DataArrived.
    ''' </summary>
    Protected Sub OnLog(ByVal message As String, ByVal outGoing As Boolean)
        If mLogHandler IsNot Nothing Then
            mLogHandler.Invoke(Me, New LogMsgEventArgs(message, outGoing))
        End If
    End Sub

    ''' <summary>
    ''' The guard returns silently unless the client is idle and the transport reports NRM, so a
    ''' call in any other case sends nothing and raises no event. The outcome arrives later in
    ''' DataArrived: an accepted response raises the connected handler, and anything else returns
    ''' the client to Idle.
    ''' </summary>
    Public Sub Associate(ByVal referencing As ReferencingType, ByVal conformityBlock As Conformance, ByVal authentication As AuthenticationType, ByVal password As String)
        If mState <> ClientState.Idle OrElse mTransport.GetState() <> Landador.Driver.Hdlc.HDLCProtocolState.NRM Then Return
        ' Both fields are set before the request is sent, so a reply handled during or after
        ' SendApdu is routed to the opening branch of DataArrived.
        mState = ClientState.AssociationOpening
        mStage = ClientStage.AssociationRequested

        Dim aarq As New AssociationRequest
        With aarq
            ' Only LOW_SECURITY adds authentication fields: the mechanism, the password as calling
            ' value, and a sender requirements bit string whose first bit is set. Any other
            ' authentication type sends the request without them.
            If authentication = AuthenticationType.LOW_SECURITY Then
                .SetAuthenticationIdentifier(New AuthenticationIdentifier(AuthenticationType.LOW_SECURITY))
                .SetCallingAuthenticationValue(New AuthenticationValue(password))
                .SetSenderAcseRequirements(New SingleBitString)
                .GetSenderAcseRequirements().SetFirstBit(True)
            End If
            .GetInitiateRequest().SetProposedConformance(conformityBlock)
            ' SN chooses the short-name context; every other referencing value falls to the
            ' logical-name context.
            If referencing = ReferencingType.SN Then
                .GetApplicationContextName().Value = BerObjectIdentifier.ObjectIdentifierValue.SN
            Else
                .GetApplicationContextName().Value = BerObjectIdentifier.ObjectIdentifierValue.LN
            End If
        End With
        OnLog(aarq.ToString, True)
        mTransport.SendApdu(aarq.ToBytes().ToArray)
    End Sub

    ''' <summary>
    ''' With sendRequest True the client waits for a release response. With False it skips the
    ''' exchange, goes straight to Idle and raises the disconnected handler without sending
    ''' anything. Either way the guard requires an opened association and a transport in NRM.
    ''' </summary>
    Public Sub Release(ByVal sendRequest As Boolean)
        If mState <> ClientState.AssociationOpened OrElse mTransport.GetState() <> Landador.Driver.Hdlc.HDLCProtocolState.NRM Then Return
        If sendRequest Then
            ' The release reply takes the client back to Idle in DataArrived.
            mState = ClientState.AssociationClosing
            mStage = ClientStage.ReleaseRequested
            Dim releaseReq As New ReleaseRequest
            With releaseReq
                .SetReason(New ReleaseRequestValues)
                .GetReason().SetReasonValue(ReleaseRequestValues.ReleaseRequestReasonValues.Normal)
            End With
            OnLog(releaseReq.ToString, True)
            mTransport.SendApdu(releaseReq.ToBytes().ToArray)
        Else
            mStage = ClientStage.Idle
            mState = ClientState.Idle
            Call OnDisconnected()
        End If
    End Sub

    ''' <summary>
    ''' Short-name read: the access requests go out in one read request. The ReadRequested stage
    ''' makes DataArrived pass the read response's result items straight to the data handler.
    ''' </summary>
    Public Sub GetAttributes(ByVal accessList As List(Of AccessRequest))
        If mState <> ClientState.AssociationOpened Then Return
        mStage = ClientStage.ReadRequested
        Dim readReq As New ReadRequest
        With readReq
            .GetAccessRequests().AddRange(accessList)
            OnLog(.ToString, True)
            mTransport.SendApdu(.ToBytes().ToArray)
        End With
    End Sub

    ''' <summary>
    ''' Chooses the request form from the list size. One descriptor, or any count with mSingleBlock
    ''' set, starts a Normal series that DataArrived continues one descriptor at a time; otherwise
    ''' all descriptors go in one WithList request. For example, three descriptors give one WithList
    ''' request with three entries when mSingleBlock is False, and three Normal requests in turn
    ''' when it is True. The list is stored even when the guard returns. An empty list with
    ''' mSingleBlock set reaches index 0 and throws ArgumentOutOfRangeException to the caller.
    ''' </summary>
    Public Sub GetAttributes(ByVal da As List(Of AttributeDescriptor))
        mAttributeDescriptorList = da
        If mState <> ClientState.AssociationOpened Then Return
        mStage = ClientStage.GetRequested
        ' Starting with an empty block buffer keeps bytes from an earlier unfinished transfer out
        ' of the next value.
        mDataBlockGResult.Clear()
        Dim getReq As New GetRequestPdu
        With getReq
            If (mAttributeDescriptorList.Count = 1) OrElse mSingleBlock Then
                ' Reset here because DataArrived compares this list's count with the descriptor
                ' count to know when the Normal series is done.
                mDaPortareValori.Clear()

                Dim getNormal As New GetRequestNormal
                With getNormal
                    .SetInvokeId(New InvokeIdAndPriority(1, True, False))
                    .SetTargetAttribute(mAttributeDescriptorList(0))
                End With
                ' Every request built in this class uses the same InvokeIdAndPriority(1, True, False).
                mNextDescriptorIndex = 0
                .SetRequestType(GetTypeEnum.Normal)
                .SetSubRequest(getNormal)
            Else
                Dim getWithList As New GetRequestWithList
                With getWithList
                    .SetInvokeId(New InvokeIdAndPriority(1, True, False))
                    .SetAttributes(New EntryCollection)
                    ' One AttributeAccess entry per descriptor, in the order of the list.
                    For Each item As AttributeDescriptor In mAttributeDescriptorList
                        .GetAttributes().GetEntries().Add(New AttributeAccess(item))
                    Next
                End With
                .SetRequestType(GetTypeEnum.WithList)
                .SetSubRequest(getWithList)
            End If
            OnLog(.ToString, True)
            mTransport.SendApdu(.ToBytes().ToArray)
        End With
    End Sub

    ''' <summary>
    ''' Always throws, so no statement after a call to it runs.
    ''' </summary>
    Private Sub ThrowClientException(ByVal message As String)
        Throw New ClientException(message)
    End Sub

    ''' <summary>
    ''' Called by the transport for each received APDU. The bytes are copied into a new list because
    ''' Pdu.Decode and the PDU constructors remove bytes as they parse; the copy leaves ev.Bytes
    ''' whole for the hex dump in the catch.
    ''' </summary>
    Private Sub DataArrived(ByVal sender As Object, ByVal ev As DataEventArgs)
        Try
            Dim bytes As New List(Of Byte)
            bytes.AddRange(ev.Bytes)
            ' Decode returns Nothing for tags that are in PduType but have no case, such as 194 or
            ' 198. The ToString call on the next line then throws, and the frame is reported
            ' through the catch.
            Dim received As Pdu = Pdu.Decode(bytes)
            OnLog(received.ToString, False)
            Select Case mState
                Case ClientState.AssociationOpening
                    If TypeOf received Is AssociationResponsePdu Then
                        Dim ar As AssociationResponsePdu = CType(received, AssociationResponsePdu)
                        ' An accepted result opens the association and raises the connected
                        ' handler. A rejection resets to Idle and reports the response text
                        ' without raising the disconnected handler.
                        If ar.GetAssociationResult().ResultCode() = AssociationResult.AssociationResultValues.Accepted Then
                            mState = ClientState.AssociationOpened
                            OnConnected()
                        Else
                            mState = ClientState.Idle
                            ThrowClientException(ar.ToString)
                        End If
                    Else
                        ' Any PDU other than an association response while opening also drops back
                        ' to Idle, so a new Associate call is allowed.
                        mState = ClientState.Idle
                        ThrowClientException("AssociazionResponse non è presente")
                    End If
                Case ClientState.AssociationOpened
                    ' An exception response is passed to the message handler and leaves mState and
                    ' mStage unchanged.
                    If TypeOf received Is ExceptionResponsePdu Then
                        Dim exResp As ExceptionResponsePdu = CType(received, ExceptionResponsePdu)
                        OnMessage(exResp.ToString)
                        Return
                    End If
                    Select Case mStage
                        Case ClientStage.ReadRequested
                            If TypeOf received Is ReadResponse Then
                                Dim rq As ReadResponse = CType(received, ReadResponse)
                                ' A read response carries all results at once, so they go out in
                                ' one call with no accumulation.
                                OnDataReceived(rq.GetResultItems())
                            Else
                                ThrowClientException("La primitiva ricevuta non è attesa")
                            End If
                        Case ClientStage.GetRequested
                            If TypeOf received Is GetResponse Then
                                Dim gets As GetResponse = CType(received, GetResponse)
                                ' The selector tells which GetResponse form came back: Normal
                                ' carries one result, WithList all results, and Next one block of
                                ' a longer value.
                                Select Case gets.GetSelector()
                                    Case GetTypeEnum.Normal
                                        ' Traced for three descriptors with mSingleBlock set. The
                                        ' first reply makes the count 1 and the index 1, so
                                        ' descriptor 1 is requested. The second reply requests
                                        ' descriptor 2. The third makes the count 3 and hands over
                                        ' all three results.
                                        mDaPortareValori.Add(CType(gets.GetPayload(), GetResponseNormalPdu).Result())
                                        mNextDescriptorIndex += 1
                                        If mDaPortareValori.Count = mAttributeDescriptorList.Count Then
                                            OnDataReceived(mDaPortareValori)
                                            Return
                                        End If
                                        Dim nextGetRequest As New GetRequestPdu
                                        With nextGetRequest
                                            Dim nextNormalRequest As New GetRequestNormal
                                            With nextNormalRequest
                                                .SetInvokeId(New InvokeIdAndPriority(1, True, False))
                                                .SetTargetAttribute(mAttributeDescriptorList(mNextDescriptorIndex))
                                            End With
                                            .SetRequestType(GetTypeEnum.Normal)
                                            .SetSubRequest(nextNormalRequest)
                                            ' The stage is set again so the reply to this request
                                            ' is handled by the get branch.
                                            mStage = ClientStage.GetRequested
                                            OnLog(.ToString, True)
                                            mTransport.SendApdu(.ToBytes().ToArray)
                                        End With
                                    Case GetTypeEnum.WithList
                                        Dim getWithList As GetResponseWithListPdu = CType(gets.GetPayload(), GetResponseWithListPdu)
                                        ' A WithList reply already holds every entry, so it is
                                        ' handed over as it is, without touching mDaPortareValori.
                                        OnDataReceived(getWithList.GetPayload().GetEntries())
                                    Case GetTypeEnum.Next
                                        Dim blockResponse As GetResponseDataBlockPdu = CType(gets.GetPayload(), GetResponseDataBlockPdu)
                                        ' Raw block data builds up across replies and is cleared
                                        ' when GetAttributes starts and after each value. If a block
                                        ' carries an access result instead of raw data, GetRawData is
                                        ' Nothing and the failure is reported through the catch.
                                        mDataBlockGResult.AddRange(blockResponse.DataBlock().GetBlockResult().GetRawData().Value)
                                        ' The last-block flag decides between finishing the value
                                        ' and asking for more.
                                        If blockResponse.DataBlock().GetLastBlock().Value Then
                                            If mAttributeDescriptorList.Count > 1 AndAlso Not mSingleBlock Then
                                                ' A with-list reply: the joined bytes are its list of
                                                ' results.
                                                OnDataReceived(New AccessEntryList(mDataBlockGResult).GetEntries())
                                                Return
                                            End If
                                            ' The bytes joined from all blocks are one Data, the value
                                            ' of the descriptor asked for; it counts as a Normal reply.
                                            Dim fullData As New Landador.Driver.Cosem.Data(mDataBlockGResult)
                                            mDataBlockGResult.Clear()
                                            Dim result As New GetDataResultPdu
                                            result.SetResultKind(GetDataResultPdu.GetDataResultType.Data)
                                            result.SetDataValue(fullData)
                                            mDaPortareValori.Add(result)
                                            ' Block replies advance the same series as Normal
                                            ' replies. With two descriptors where the first came
                                            ' in blocks, the count is now 1 of 2, so descriptor 1
                                            ' is requested next with a Normal request.
                                            mNextDescriptorIndex += 1
                                            If mDaPortareValori.Count = mAttributeDescriptorList.Count Then
                                                OnDataReceived(mDaPortareValori)
                                                Return
                                            End If
                                            Dim nextAttribute As New GetRequestPdu
                                            Dim nextNormal As New GetRequestNormal
                                            nextNormal.SetInvokeId(New InvokeIdAndPriority(1, True, False))
                                            nextNormal.SetTargetAttribute(mAttributeDescriptorList(mNextDescriptorIndex))
                                            nextAttribute.SetRequestType(GetTypeEnum.Normal)
                                            nextAttribute.SetSubRequest(nextNormal)
                                            OnLog(nextAttribute.ToString, True)
                                            mTransport.SendApdu(nextAttribute.ToBytes().ToArray)
                                        Else
                                            ' Not the last block: a Next request carrying the
                                            ' number of the block just received asks for the
                                            ' following one, and its reply comes back to this
                                            ' branch.
                                            Dim nextBlockRequest As New GetRequestPdu
                                            With nextBlockRequest
                                                .SetRequestType(GetTypeEnum.Next)
                                                Dim nextBlock As New GetRequestNext
                                                nextBlock.SetInvokeId(New InvokeIdAndPriority(1, True, False))
                                                nextBlock.SetBlockNumber(blockResponse.DataBlock().GetBlockNumber())
                                                .SetSubRequest(nextBlock)
                                                OnLog(.ToString, True)
                                                mTransport.SendApdu(.ToBytes().ToArray)
                                            End With
                                        End If
                                End Select
                            Else
                                ThrowClientException("La primitiva ricevuta non è attesa")
                            End If
                        ' Replies that arrive in the Idle or ReleaseRequested stage while the
                        ' association is open are logged and reported as unexpected. In states
                        ' other than opening, opened and closing, replies are only logged.
                        Case Else
                            ThrowClientException("La primitiva ricevuta non è attesa")
                    End Select
                ' While closing, only a release response acts: it resets both fields and raises
                ' the disconnected handler. Any other PDU is just logged, and the client stays in
                ' AssociationClosing.
                Case ClientState.AssociationClosing
                    If TypeOf received Is ReleaseResponse Then
                        mStage = ClientStage.Idle
                        mState = ClientState.Idle
                        OnDisconnected()
                    End If
            End Select
        Catch ex As Exception
            ' Every failure in this handler ends here, including the ClientException from
            ' ThrowClientException, so nothing reaches the transport. The raw frame is appended
            ' as hex; for example, bytes C4 01 appear as ">>C4-01<<".
            OnMessage(ex.Message & ">>" & BitConverter.ToString(ev.Bytes) & "<<")
        End Try
    End Sub
End Class

''' <summary>
''' Two-byte ACSE provider reason: a tag byte of 1 followed by the reason value. The list
''' constructor checks both bytes, then removes them from the front of the shared list so the next
''' parser starts after them. For example, 01 02 yields NoCommonAcseVersion and shortens the list by
''' two.
''' </summary>
Friend NotInheritable Class AcseProviderPdu
    Private mAcseServiceProviderValues As AcseServiceProviderValues

    Public Sub New()
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim tag As Integer = bytes(0)
        ' A wrong tag or an undefined value throws before anything is removed, so the list is left
        ' as it was. A list shorter than two bytes throws ArgumentOutOfRangeException from the
        ' indexer.
        If tag <> 1 Then Throw New PduException("tag or length not recognized:" & tag.ToString)
        Dim acseServiceProviderInteger As Integer = bytes(1)
        ' The value is held as Integer so that Enum.IsDefined compares it with the enum's Integer
        ' underlying type; values 3 and above are rejected.
        If System.Enum.IsDefined(GetType(AcseServiceProviderValues), acseServiceProviderInteger) Then
            mAcseServiceProviderValues = CType(acseServiceProviderInteger, AcseServiceProviderValues)
        Else
            Throw New PduException("tag or length not recognized:" & acseServiceProviderInteger.ToString)
        End If
        bytes.RemoveRange(0, 2)
    End Sub

    Public Enum AcseServiceProviderValues
        Null = 0
        NoReasonGiven = 1
        NoCommonAcseVersion = 2
    End Enum

    Public Function GetProviderReason() As AcseServiceProviderValues
        Return mAcseServiceProviderValues
    End Function

    Public Sub SetProviderReason(ByVal value As AcseServiceProviderValues)
        mAcseServiceProviderValues = value
    End Sub

    ''' <summary>
    ''' Inverse of the list constructor: tag 1, then the reason as one byte; every defined reason
    ''' fits in a byte.
    ''' </summary>
    Public Function Encode() As List(Of Byte)
        Dim ris As New List(Of Byte)
        With ris
            .Add(1)
            .Add(CByte(mAcseServiceProviderValues))
        End With
        Return ris
    End Function

    Public Overrides Function ToString() As String
        Return mAcseServiceProviderValues.ToString
    End Function
End Class

''' <summary>
''' Raised through AssociationClient.ThrowClientException and carries only a message.
''' </summary>
Friend NotInheritable Class ClientException
    Inherits System.Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' Same two-byte layout as AcseProviderPdu, but for user reasons. Tag 1 and the reason value are
''' removed from the list only after both are accepted; for example, 01 0D gives
''' AuthenticationFailure.
''' </summary>
Friend NotInheritable Class AcseUserPdu
    Private mAcseServiceUserValues As AcseServiceUserValues

    Public Sub New()
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim tag As Integer = bytes(0)
        If tag <> 1 Then Throw New PduException("tag or length not recognized" & tag.ToString)
        Dim acseServiceUserInteger As Integer = bytes(1)
        If System.Enum.IsDefined(GetType(AcseServiceUserValues), acseServiceUserInteger) Then
            mAcseServiceUserValues = CType(acseServiceUserInteger, AcseServiceUserValues)
        Else
            Throw New PduException("tag or length not recognized" & acseServiceUserInteger.ToString)
        End If
        bytes.RemoveRange(0, 2)
    End Sub

    ''' <summary>
    ''' Numbering jumps from 2 to 11, so IsDefined in the constructor rejects the values 3 to 10.
    ''' </summary>
    Public Enum AcseServiceUserValues
        Null = 0
        NoReasonGiven = 1
        ApplicationContextNameNotSupported = 2
        AuthenticationMechanismNameNotRecognised = 11
        AuthenticationMechanismNameRequired = 12
        AuthenticationFailure = 13
        AuthenticationRequired = 14
    End Enum

    Public Function GetUserReason() As AcseServiceUserValues
        Return mAcseServiceUserValues
    End Function

    Public Sub SetUserReason(ByVal value As AcseServiceUserValues)
        mAcseServiceUserValues = value
    End Sub

    ''' <summary>
    ''' Writes the same two bytes the constructor reads, so encoding and then decoding gives back
    ''' the same reason.
    ''' </summary>
    Public Function Encode() As List(Of Byte)
        Dim ris As New List(Of Byte)
        With ris
            .Add(1)
            .Add(CByte(mAcseServiceUserValues))
        End With
        Return ris
    End Function

    Public Overrides Function ToString() As String
        Return mAcseServiceUserValues.ToString
    End Function
End Class

''' <summary>
''' Plain holder of four public fields; each starts at zero, and nothing in this class checks their
''' ranges.
''' </summary>
Friend NotInheritable Class LinkOptions
    Public MaxInfoTransmit As UInt16
    Public MaxInfoReceive As Integer
    Public WindowTransmit As UInt16
    Public WindowReceive As UInt16
End Class

''' <summary>
''' An OctetString built by parsing a temporary OctetString from the list and keeping only its
''' Value.
''' </summary>
Friend NotInheritable Class OctetStringBuffer
    Inherits OctetString

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Me.Value = (New OctetString(bytes)).Value
    End Sub
End Class

''' <summary>
''' A data block: last-block flag, block number and block result, read from the list in that order
''' and written by Bytes in the same order, so the two must change together. AssociationClient reads
''' the flag and the result's raw data from it to join multi-block values.
''' </summary>
Friend NotInheritable Class DataBlockGPdu
    Inherits SubPDU

    Private mBlockNumber As TypeUnsigned32
    Private mLastBlock As TypeBoolean
    Private mBlockResult As DataBlockGResultPdu

    Public Sub New()
        MyBase.New(SubPduType.DataBlockG)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mLastBlock = New TypeBoolean(bytes)
        mBlockNumber = New TypeUnsigned32(bytes)
        mBlockResult = New DataBlockGResultPdu(bytes)
    End Sub

    Public Function GetBlockNumber() As TypeUnsigned32
        Return mBlockNumber
    End Function

    Public Sub SetBlockNumber(ByVal value As TypeUnsigned32)
        mBlockNumber = value
    End Sub

    Public Function GetLastBlock() As TypeBoolean
        Return mLastBlock
    End Function

    Public Sub SetLastBlock(ByVal value As TypeBoolean)
        mLastBlock = value
    End Sub

    Public Function GetBlockResult() As DataBlockGResultPdu
        Return mBlockResult
    End Function

    Public Sub SetBlockResult(ByVal value As DataBlockGResultPdu)
        mBlockResult = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim ris As New List(Of Byte)
            With ris
                .AddRange(mLastBlock.Bytes)
                .AddRange(mBlockNumber.Bytes)
                .AddRange(mBlockResult.Bytes)
            End With
            Return ris
        End Get
    End Property

    ''' <summary>
    ''' Labels for block number and last block come from StringResolver; the result line uses the
    ''' result's own text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        With sb
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213119), mBlockNumber))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213261), mLastBlock))
            .AppendLine(TextFormatter.ToText("Result", mBlockResult))
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns Nothing; the parts are reached through the getters instead.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' A BerObjectIdentifier built by parsing a temporary BerObjectIdentifier from the list and copying
''' its value into mValue.
''' </summary>
Friend NotInheritable Class ObjectIdentifierBytes
    Inherits BerObjectIdentifier

    Public Sub New()
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mValue = (New BerObjectIdentifier(bytes)).Value
    End Sub
End Class

''' <summary>
''' Base of the decoded PDUs. Decode reads the first byte as the PDU type and hands the rest to the
''' matching subclass constructor.
''' </summary>
Friend MustInherit Class Pdu
    Protected _pduType As PduType

    Public MustOverride Function ToBytes() As List(Of Byte)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' For example, a list starting with 196 (C4) becomes a GetResponse built from the bytes after
    ''' the tag. An empty list and a first byte outside PduType throw PduException. A defined tag
    ''' with no case here, namely 4, 194, 195 or 198, returns Nothing.
    ''' </summary>
    Public Shared Function Decode(ByVal bytes As List(Of Byte)) As Pdu
        If bytes.Count = 0 Then Throw New PduException(StringResolver.ResolveString(-1299207096))
        ' bytes(0) is a Byte, which matches PduType's Byte underlying type as Enum.IsDefined
        ' requires for a numeric value.
        If Not System.Enum.IsDefined(GetType(PduType), bytes(0)) Then Throw New PduException(StringResolver.ResolveString(-1299206742) & bytes(0).ToString)
        Dim pt As PduType = CType(bytes(0), PduType)
        ' The tag is removed first so that each constructor starts at the first byte of its own
        ' body.
        bytes.RemoveAt(0)
        Dim ris As Pdu = Nothing
        Select Case pt
            Case PduType.InitiateRequest
                ris = New InitiateRequestPdu(bytes)
            Case PduType.InitiateResponse
                ris = New InitiateResponsePdu(bytes)
            Case PduType.AssociationRequest
                ris = New AssociationRequest(bytes)
            Case PduType.AssociationResponse
                ris = New AssociationResponsePdu(bytes)
            Case PduType.ReleaseRequest
                ris = New ReleaseRequest(bytes)
            Case PduType.ReleaseResponse
                ris = New ReleaseResponse(bytes)
            Case PduType.ReadRequest
                ris = New ReadRequest(bytes)
            Case PduType.WriteRequest
                ris = New WriteRequest(bytes)
            Case PduType.ReadResponse
                ris = New ReadResponse(bytes)
            Case PduType.WriteResponse
                ris = New WriteResponse(bytes)
            Case PduType.ConfirmedServiceError
                ris = New ConfirmedServiceError(bytes)
            Case PduType.GetRequest
                ris = New GetRequestPdu(bytes)
            Case PduType.GetResponse
                ris = New GetResponse(bytes)
            Case PduType.SetRequest
                ris = New SetRequestPdu(bytes)
            Case PduType.SetResponse
                ris = New SetResponsePdu(bytes)
            Case PduType.ExceptionResponse
                ris = New ExceptionResponsePdu(bytes)
        End Select

        Return ris
    End Function

    Public Function GetPduType() As PduType
        Return _pduType
    End Function

    Public Sub SetPduType(ByVal value As PduType)
        _pduType = value
    End Sub

    ''' <summary>
    ''' Declared As Byte so that a value is exactly the first byte of the encoding.
    ''' </summary>
    Public Enum PduType As Byte
        InitiateRequest = 1
        OctetString = 4
        ReadRequest = 5
        WriteRequest = 6
        InitiateResponse = 8
        ReadResponse = 12
        WriteResponse = 13
        ConfirmedServiceError = 14
        AssociationRequest = 96
        AssociationResponse = 97
        ReleaseRequest = 98
        ReleaseResponse = 99
        GetRequest = 192
        SetRequest = 193
        EventNotificationRequest = 194
        ActionRequest = 195
        GetResponse = 196
        SetResponse = 197
        ActionResponse = 198
        ExceptionResponse = 216
    End Enum
End Class

''' <summary>
''' Choice for a block's content: tag 0 followed by raw data as an octet string, or tag 1 followed
''' by a data access result. Only the field for the chosen form is set, so GetRawData is Nothing for
''' an access result and GetAccessResult is Nothing for raw data.
''' </summary>
Friend NotInheritable Class DataBlockGResultPdu
    Inherits SubPDU

    Public Enum DataBlockGResultType As Byte
        RawData = 0
        DataAccessResult = 1
    End Enum

    Private mDataBlockGResult As DataBlockGResultType
    Private mOctetString As OctetString
    Private mDataAccessResult As DataAccessResult

    Public Sub New()
        MyBase.New(SubPduType.DataBlockGResult)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        ' The choice byte is removed before it is checked, so an unknown value throws with the
        ' list already one byte shorter.
        Dim firstByte As Byte = bytes(0)
        bytes.RemoveAt(0)
        If System.Enum.IsDefined(GetType(DataBlockGResultType), firstByte) Then
            mDataBlockGResult = CType(firstByte, DataBlockGResultType)
            Select Case mDataBlockGResult
                Case DataBlockGResultType.RawData
                    mOctetString = New OctetString(bytes)
                Case DataBlockGResultType.DataAccessResult
                    mDataAccessResult = New DataAccessResult(bytes)
            End Select
        Else
            Throw New PduException("CosemPduChoice value not recognized:" & firstByte.ToString)
        End If
    End Sub

    Public Function GetResultType() As DataBlockGResultType
        Return mDataBlockGResult
    End Function

    Public Sub SetResultType(ByVal value As DataBlockGResultType)
        mDataBlockGResult = value
    End Sub

    Public Function GetAccessResult() As DataAccessResult
        Return mDataAccessResult
    End Function

    Public Sub SetAccessResult(ByVal value As DataAccessResult)
        mDataAccessResult = value
    End Sub

    Public Function GetRawData() As OctetString
        Return mOctetString
    End Function

    Public Sub SetRawData(ByVal value As OctetString)
        mOctetString = value
    End Sub

    ''' <summary>
    ''' Writes the choice byte and then the chosen part, mirroring the list constructor; the enum is
    ''' As Byte, so it goes into the byte list directly.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim ris As New List(Of Byte)
            With ris
                .Add(mDataBlockGResult)
                Select Case mDataBlockGResult
                    Case DataBlockGResultType.RawData
                        .AddRange(mOctetString.Bytes)
                    Case DataBlockGResultType.DataAccessResult
                        .AddRange(mDataAccessResult.Bytes)
                End Select
            End With
            Return ris
        End Get
    End Property

    ''' <summary>
    ''' Raw data shows as the octet string's own text; an access result gets a resolved label.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        With sb
            Select Case mDataBlockGResult
                Case DataBlockGResultType.RawData
                    .Append(mOctetString.ToString)
                Case DataBlockGResultType.DataAccessResult
                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213209), mDataAccessResult.ToString))
            End Select
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns Nothing; callers read the parts through the getters, as AssociationClient does with
    ''' GetRawData.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
