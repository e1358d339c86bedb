Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Landador.DriverIO
Imports Landador.Driver.Hdlc

''' <summary>
''' The physical channel (TcpChannel on loopback) and the HDLC link (TransportLayer, DecodedPdu).
''' Reference frames are published IEC 62056-46 / Green Book examples; the CRC-16/X.25 of each
''' was checked independently.
''' </summary>
Public Class LinkTests

    ' SNRM without parameters, server 1 (1-byte address), client 16: the Green Book example.
    Private Const SnrmFrame As String = "7EA0070321930F017E"
    ' I-frame N(S)=0 N(R)=0 P=1 carrying an LN AARQ (no authentication).
    Private Const AarqApdu As String = "601DA109060760857405080101BE10040E01000000065F1F0400001E1DFFFF"
    ''' <summary>
    ''' The expected wire bytes are built from the header, the LLC bytes E6 E6 00 and the APDU, so
    ''' one comparison checks header, HCS, payload and FCS together.
    ''' </summary>
    Private Const AarqFrame As String = "7EA02B032110FBAFE6E6" & "00" & AarqApdu & "C5E47E"
    ' The meter's AARE in an I-frame N(S)=0 N(R)=1 F=1.
    Private Const AareApdu As String = "6129A109060760857405080101A203020100A305A103020100BE10040E0800065F1F040000001004000007"
    Private Const AareFrame As String = "7EA0372103306C7CE6E700" & AareApdu & "86A17E"
    Private Const UaFrame As String = "7EA00721037301407E"
    Private Const DiscFrame As String = "7EA00703215303C77E"

    ''' <summary>
    ''' Parses two hex digits per byte, so "7EA0" gives {&amp;H7E, &amp;HA0}; an odd final digit is
    ''' ignored and an empty string yields an empty array.
    ''' </summary>
    Private Shared Function Hex(ByVal s As String) As Byte()
        Dim b(s.Length \ 2 - 1) As Byte
        For i As Integer = 0 To b.Length - 1
            b(i) = Convert.ToByte(s.Substring(2 * i, 2), 16)
        Next
        Return b
    End Function

#Region "Helpers"
    ''' <summary>A meter on 127.0.0.1 that the test drives byte by byte.</summary>
    Private NotInheritable Class Peer
        Implements IDisposable
        ''' <summary>
        ''' Port 0 lets the system pick a free loopback port, which Port reads back once the
        ''' listener has started.
        ''' </summary>
        Private ReadOnly mListener As New TcpListener(IPAddress.Loopback, 0)
        Private mClient As TcpClient
        Private mStream As NetworkStream

        ''' <summary>
        ''' Starting here lets a channel connect before Accept runs; the connection waits in the
        ''' listener's queue until it is accepted.
        ''' </summary>
        Public Sub New()
            mListener.Start()
        End Sub

        Public ReadOnly Property Port() As Integer
            Get
                Return CType(mListener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Public Sub Accept()
            ' Blocks until the channel under test has connected.
            mClient = mListener.AcceptTcpClient()
            mStream = mClient.GetStream()
            ' A missing reply then fails the test with an IOException after 5 s instead of hanging
            ' it.
            mStream.ReadTimeout = 5000
        End Sub

        Public Function Read(ByVal count As Integer) As Byte()
            Dim b(count - 1) As Byte
            Dim n As Integer = 0
            ' NetworkStream.Read may return fewer bytes than asked, so reading repeats until count
            ' bytes have arrived; if the remote side closes (Read returns 0), the rest of the
            ' array stays zero and the comparison fails.
            Do While n < count
                Dim r As Integer = mStream.Read(b, n, count - n)
                If r = 0 Then Exit Do
                n += r
            Loop
            Return b
        End Function

        Public Sub Write(ByVal b As Byte())
            mStream.Write(b, 0, b.Length)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' mClient is Nothing when Accept never ran.
            If mClient IsNot Nothing Then mClient.Close()
            mListener.Stop()
        End Sub
    End Class

    ''' <summary>A connected channel that records what is sent and replays meter frames.</summary>
    Private NotInheritable Class RecordingChannel
        Inherits ChannelPh
        Public ReadOnly Sent As New List(Of Byte())

        Public Sub New()
            ' Starts out connected, so a TransportLayer can send through it without a real
            ' connection step.
            mState = ConnectionStates.Connected
        End Sub

        Public Overrides Function Send(ByVal Data As Byte()) As Boolean
            ' Every outgoing frame is kept in order; Sent(0) is the first one, the SNRM in
            ' OpenLink.
            Sent.Add(Data)
            Return True
        End Function

        Public Overrides Sub SendAndReceive(ByVal Data As Byte())
            ' Nothing comes back on its own: replies arrive only when the test calls Reply, so
            ' each exchange runs on the test thread.
            Send(Data)
        End Sub

        Public Overrides Sub Receive()
        End Sub

        Public Overrides Sub Connect()
            mState = ConnectionStates.Connected
        End Sub

        Public Overrides Sub Disconnect()
            mState = ConnectionStates.Disconnected
        End Sub

        Public Overrides Sub SetTimeout(ByVal Timeout As Integer)
        End Sub

        Public Sub Reply(ByVal frame As Byte())
            ' Hands the bytes to the inherited OnData as received data; the tests assert right
            ' after Reply returns, so they rely on the link reacting within this call.
            OnData(frame)
        End Sub

        Public Function LastSent() As DecodedPdu
            ' Decodes the newest recorded frame; with nothing sent yet the index is -1 and the
            ' list throws.
            Return New DecodedPdu(Sent(Sent.Count - 1))
        End Function
    End Class

    ''' <summary>A frame from server 1 to client 16, segmented or not.</summary>
    Private Shared Function ServerFrame(ByVal control As Byte, ByVal info As Byte(), ByVal segmented As Boolean) As Byte()
        ' The first two bytes are placeholders for format and length; &H21 is client 16 as (16 <<
        ' 1) Or 1 and &H03 is server 1 as (1 << 1) Or 1, the low bit ending a one-byte address.
        Dim body As New List(Of Byte) From {0, 0, &H21, &H3, control}
        ' Counts everything between the flags: 5 header bytes and 2 FCS bytes, plus the info and
        ' its 2-byte HCS when present; a 9-byte info gives 5 + 2 + 9 + 2 = 18.
        Dim length As Integer = body.Count + 2 + If(info Is Nothing, 0, info.Length + 2)
        ' &HA0 is the format byte, 8 sets the segmentation bit and length >> 8 adds the high
        ' length bits, which are zero for the short frames built here.
        body(0) = CByte(&HA0 Or If(segmented, 8, 0) Or (length >> 8))
        body(1) = CByte(length And &HFF)
        If info IsNot Nothing Then
            ' An HCS over the header is written only ahead of an information field; without one
            ' the FCS follows the control byte directly. Both checksums go low byte first.
            Dim hcs As UShort = TransportLayer.Crc16(body, 0, body.Count)
            body.Add(CByte(hcs And &HFF)) : body.Add(CByte(hcs >> 8))
            body.AddRange(info)
        End If
        ' The FCS covers header, HCS and information but not the flags, which are added only
        ' afterwards.
        Dim fcs As UShort = TransportLayer.Crc16(body, 0, body.Count)
        body.Add(CByte(fcs And &HFF)) : body.Add(CByte(fcs >> 8))
        body.Insert(0, &H7E) : body.Add(&H7E)
        Return body.ToArray
    End Function

    ''' <summary>A link in NRM over a recording channel; the UA carries the given information.</summary>
    Private Shared Function OpenLink(ByVal ch As RecordingChannel, ByVal uaInfo As Byte()) As TransportLayer
        ' Same argument order as in FramesEncodeAsThePublishedExamples: logical server 1, physical
        ' 0, one-byte address, client 16.
        Dim tl As New TransportLayer(ch, 1, 0, 1, 16, New LinkOptions)
        ' Connect records the SNRM in ch.Sent; the UA below answers it with control &H73 and the
        ' optional parameters.
        tl.Connect()
        ch.Reply(ServerFrame(&H73, uaInfo, False))
        ' Because RecordingChannel delivers replies synchronously, the link is already in NRM
        ' here.
        Assert.Equal(HDLCProtocolState.NRM, tl.GetState())
        Return tl
    End Function
#End Region

    <Fact>
    Public Sub HdlcLinkOverTcpOpensCarriesAarqAndAareAndCloses()
        Using peer As New Peer()
            ' A real TcpChannel against the loopback Peer; every step waits on an event with a 5 s
            ' limit instead of asserting at once.
            Dim ch As New TcpChannel(New TCPParameters("127.0.0.1", peer.Port))
            ch.SetTimeout(3000)
            Dim channelUp As New ManualResetEvent(False)
            AddHandler ch.Connected, Sub(s, e) channelUp.Set()
            ' Connect comes before Accept; the started listener holds the connection until Accept
            ' takes it.
            ch.Connect()
            peer.Accept()
            Assert.True(channelUp.WaitOne(5000))

            Dim tl As New TransportLayer(ch, 1, 0, 1, 16, New LinkOptions)
            Dim linkUp As New ManualResetEvent(False)
            Dim linkDown As New ManualResetEvent(False)
            Dim received As New ManualResetEvent(False)
            Dim apdu As Byte() = Nothing
            AddHandler tl.Connected, Sub(s, e) linkUp.Set()
            AddHandler tl.Disconnected, Sub(s, e) linkDown.Set()
            ' The handler keeps whatever bytes the link delivers and signals the test thread.
            tl.SetDataHandler(New DataEventHandler(Sub(s, e)
                                                       apdu = e.Bytes
                                                       received.Set()
                                                   End Sub))

            tl.Connect()
            ' SNRM and DISC are 9 bytes on the wire: two flags around seven frame bytes.
            Assert.Equal(SnrmFrame, BitConverter.ToString(peer.Read(9)).Replace("-", ""))
            peer.Write(Hex(UaFrame))
            Assert.True(linkUp.WaitOne(5000))
            Assert.Equal(HDLCProtocolState.NRM, tl.GetState())

            tl.SendApdu(Hex(AarqApdu))
            ' The read length comes from the expected frame, so the whole I-frame is read before
            ' comparing.
            Assert.Equal(AarqFrame, BitConverter.ToString(peer.Read(Hex(AarqFrame).Length)).Replace("-", ""))
            peer.Write(Hex(AareFrame))
            Assert.True(received.WaitOne(5000))
            ' The data handler gets only the APDU, with flags, header, LLC bytes and checksums
            ' removed.
            Assert.Equal(Hex(AareApdu), apdu)

            tl.Disconnect()
            Assert.Equal(DiscFrame, BitConverter.ToString(peer.Read(9)).Replace("-", ""))
            peer.Write(Hex(UaFrame))
            Assert.True(linkDown.WaitOne(5000))
            ' The UA to the DISC returns the link to NDM; the TCP channel is closed separately
            ' afterwards.
            Assert.Equal(HDLCProtocolState.NDM, tl.GetState())
            ch.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub FramesEncodeAsThePublishedExamples()
        ' Four-byte server address (logical 1, physical 17) and client 120.
        Dim tl As New TransportLayer(New RecordingChannel, 1, 17, 4, 120, Nothing)
        ' With no information field the SNRM carries no HCS; logical 1 becomes 00 02 and physical
        ' 17 becomes 00 23, that is (17 << 1) Or 1, in the four-byte address.
        Assert.Equal(Hex("7EA00A00020023F193232E7E"), tl.BuildFrame(TransportLayer.ControlSnrm, Nothing, False))

        ' SNRM proposing 128/128 bytes and window 1/1.
        Dim ch As New RecordingChannel
        Dim options As New LinkOptions With {.MaxInfoTransmit = 128, .MaxInfoReceive = 128, .WindowTransmit = 1, .WindowReceive = 1}
        ' Call is needed to invoke a method directly on a New expression; Connect puts the
        ' proposed options in the SNRM information field.
        Call New TransportLayer(ch, 1, 0, 1, 16, options).Connect()
        Assert.Equal(Hex("7EA01E032193CD3B818012050180060180070400000001080400000001533B7E"), ch.Sent(0))

        ' An AARQ with a 7E byte inside its HCS: the length field, not the flag, ends the frame.
        Dim aarq As Byte() = Hex("7EA02E0002002321107ECBE6E600601DA109060760857405080101BE10040E01000000065F1F040000121AFFFFF4FF7E")
        Dim head(9) As Byte
        ' The first ten bytes stop at the 7E inside the HCS, where a reader going by flags would
        ' end the frame.
        Array.Copy(aarq, head, head.Length)
        ' CheckFrame gives -3 for the cut-off head and -2 for the complete frame, so the same
        ' leading bytes yield different results.
        Assert.Equal(-3, TransportLayer.CheckFrame(head))
        Assert.Equal(-2, TransportLayer.CheckFrame(aarq))
        Dim decoded As New DecodedPdu(aarq)
        Assert.True(decoded.IsValid)
        Assert.Equal(DecodedPdu.FrameKind.Information, decoded.Kind)
        Assert.Equal(4, decoded.DestinationAddress.Length)
        ' Index 3 skips the LLC bytes E6 E6 00 and lands on the first APDU byte.
        Assert.Equal(&H60, decoded.InformationField(3))
        ' The same frame pasted without flags (DecoderForm) decodes alike.
        Dim bare(aarq.Length - 3) As Byte
        Array.Copy(aarq, 1, bare, 0, bare.Length)
        Assert.Equal(decoded.ToString, New DecodedPdu(bare).ToString)
    End Sub

    <Fact>
    Public Sub UaParametersAreReadFromThePublishedFrame()
        Dim ua As New DecodedPdu(Hex("7EA0230300022C29732813818014050200F2060200F2070400000001080400000001" & "0CF77E"))
        Assert.True(ua.IsValid)
        Assert.Equal(DecodedPdu.FrameKind.UnnumberedAcknowledge, ua.Kind)
        Dim values As New List(Of Long)
        ' Starting at 3 skips the three header bytes ahead of the parameters.
        Dim i As Integer = 3
        Do While i < ua.InformationField.Count
            ' The loop ends only because ReadParameter moves i past each parameter it reads.
            values.Add(TransportLayer.ReadParameter(ua.InformationField, i))
        Loop
        Assert.Equal(New Long() {242, 242, 1, 1}, values.ToArray)
    End Sub

    <Fact>
    Public Sub FrameWithBadFcsIsNotDelivered()
        Dim ch As New RecordingChannel
        Dim tl As TransportLayer = OpenLink(ch, Nothing)
        Dim delivered As Integer = 0
        Dim errors As Integer = 0
        tl.SetDataHandler(New DataEventHandler(Sub(s, e) delivered += 1))
        AddHandler tl.LinkError, Sub(s, m) errors += 1
        ' An I-frame is now outstanding, so the link is waiting for the AARE.
        tl.SendApdu(Hex(AarqApdu))

        Dim bad As Byte() = Hex(AareFrame)
        ' Length - 3 is the first FCS byte (before the second FCS byte and the closing flag), so
        ' only the FCS is wrong.
        bad(bad.Length - 3) = CByte(bad(bad.Length - 3) Xor &H1)
        ch.Reply(bad)
        Dim corrupted As Byte() = Hex(AareFrame)
        ' Byte 20 lies in the APDU, after 11 bytes of flag, header, HCS and LLC, so the checksum
        ' no longer matches the content.
        corrupted(20) = CByte(corrupted(20) Xor &H40)
        ch.Reply(corrupted)
        Assert.Equal(0, delivered)
        ' Each rejected frame raised LinkError once and none reached the data handler.
        Assert.Equal(2, errors)

        ' The good frame still arrives in sequence afterwards.
        ch.Reply(Hex(AareFrame))
        Assert.Equal(1, delivered)
    End Sub

    <Fact>
    Public Sub SegmentedReplyIsAcknowledgedAndJoined()
        Dim ch As New RecordingChannel
        Dim tl As TransportLayer = OpenLink(ch, Nothing)
        Dim apdu As Byte() = Nothing
        tl.SetDataHandler(New DataEventHandler(Sub(s, e) apdu = e.Bytes))
        tl.SendApdu(Hex("C001C100080000010000FF0200"))

        ' First part of the reply, with the segmentation bit set; it still carries the LLC header.
        ch.Reply(ServerFrame(&H30, Hex("E6E700C401C1000906"), True))
        ' Nothing is delivered while segments are missing.
        Assert.Null(apdu)
        Dim rr As DecodedPdu = ch.LastSent()
        Assert.Equal(DecodedPdu.FrameKind.ReceiveReady, rr.Kind)
        ' The RR acknowledges the segment with N(R)=1, asking for the next one.
        Assert.Equal(1, rr.ReceiveSequence)

        ch.Reply(ServerFrame(&H32, Hex("313233343536"), False))
        ' The result is the first segment's info without E6 E7 00, followed by the second
        ' segment's info unchanged.
        Assert.Equal(Hex("C401C1000906313233343536"), apdu)
    End Sub

    <Fact>
    Public Sub AnsweredReleaseEndsTheAssociation()
        Dim ch As New RecordingChannel
        Dim cl As New AssociationClient(OpenLink(ch, Nothing), New LinkOptions)
        Dim released As Boolean = False
        cl.SetDisconnectedHandler(Sub(s, e) released = True)
        Dim conf As New Driver.Cosem.Conformance(24)
        conf.SetDefaultValue(Driver.Cosem.ReferencingType.LN)
        cl.Associate(Driver.Cosem.ReferencingType.LN, conf, Driver.Cosem.AuthenticationType.NO_SECURITY, "")
        ' The AARE comes back as an I-frame with the LLC header in front; after it the association
        ' is open.
        ch.Reply(ServerFrame(&H30, Hex("E6E700" & AareApdu), False))
        Assert.Equal(ClientState.AssociationOpened, cl.GetState())

        ' RLRQ, then the meter's RLRE (N(S)=1 N(R)=2): the client is Idle again.
        cl.Release(True)
        ch.Reply(ServerFrame(&H52, Hex("E6E7006303800100"), False))
        Assert.Equal(ClientState.Idle, cl.GetState())
        ' The disconnected handler set on the client fired on release.
        Assert.True(released)
    End Sub

    <Fact>
    Public Sub LongApduIsSentInSegmentsOfTheNegotiatedSize()
        Dim ch As New RecordingChannel
        ' The meter receives at most 16 bytes of information per frame (parameter 06).
        Dim tl As TransportLayer = OpenLink(ch, Hex("81800C050110060110070101080101"))
        ' 30 APDU bytes plus 3 LLC bytes make 33, which at 16 per frame needs 16 + 16 + 1: three
        ' frames.
        Dim apdu(29) As Byte
        For i As Integer = 0 To apdu.Length - 1
            apdu(i) = CByte(i)
        Next
        Dim sentBefore As Integer = ch.Sent.Count
        tl.SendApdu(apdu)
        Dim joined As New List(Of Byte)
        ' Each non-zero entry is the control byte of an info-less server frame sent back after a
        ' segmented frame; the final 0 marks the last, unsegmented frame, which gets no reply
        ' here.
        For Each rr As Byte In New Byte() {&H31, &H51, 0}
            ' The next segment appears only after the reply, so LastSent is a new frame on each
            ' pass.
            Dim f As DecodedPdu = ch.LastSent()
            Assert.True(f.IsValid)
            ' Frames are numbered 0, 1, 2 from the first one sent for this APDU.
            Assert.Equal(ch.Sent.Count - sentBefore - 1, f.SendSequence)
            Assert.Equal(rr <> 0, f.Segmented)
            Assert.True(f.InformationField.Count <= 16)
            joined.AddRange(f.InformationField)
            If rr <> 0 Then ch.Reply(ServerFrame(rr, Nothing, False))
        Next
        ' Exactly three frames: the replies caused no extra sends.
        Assert.Equal(sentBefore + 3, ch.Sent.Count)
        ' The segments join to the LLC header E6 E6 00 followed by the whole APDU.
        Dim expected As New List(Of Byte) From {&HE6, &HE6, 0}
        expected.AddRange(apdu)
        Assert.Equal(expected.ToArray, joined.ToArray)
    End Sub

    <Fact>
    Public Sub TcpChannelReadsAReplyAndReportsATimeout()
        Using peer As New Peer()
            Dim ch As New TcpChannel(New TCPParameters("127.0.0.1", peer.Port))
            ' 400 ms keeps the timeout case short.
            ch.SetTimeout(400)
            Dim up As New ManualResetEvent(False)
            Dim got As New ManualResetEvent(False)
            Dim timedOut As New ManualResetEvent(False)
            Dim reply As Byte() = Nothing
            AddHandler ch.Connected, Sub(s, e) up.Set()
            AddHandler ch.DataReceived, Sub(s, b)
                                            reply = b
                                            got.Set()
                                        End Sub
            AddHandler ch.Timeout, Sub(s, e) timedOut.Set()
            ch.Connect()
            peer.Accept()
            Assert.True(up.WaitOne(5000))

            ch.SendAndReceive(Hex("2F3F210D0A"))
            Assert.Equal(Hex("2F3F210D0A"), peer.Read(5))
            peer.Write(Hex("2F4142433544454D4F0D0A"))
            Assert.True(got.WaitOne(5000))
            Assert.Equal(Hex("2F4142433544454D4F0D0A"), reply)
            ' WaitOne(0) only checks the event, so no timeout may have been raised for an answered
            ' request.
            Assert.False(timedOut.WaitOne(0))

            ' Nothing answers the next request.
            ch.SendAndReceive(Hex("06303530"))
            ' The unanswered request raises Timeout but leaves the channel connected.
            Assert.True(timedOut.WaitOne(5000))
            Assert.Equal(ConnectionStates.Connected, ch.State)

            ' A late reply left unread does not make the socket look closed.
            peer.Write(Hex("15"))
            ' Gives the late byte time to arrive before the socket check.
            Thread.Sleep(200)
            Assert.True(ch.IsSocketAlive())
            ' Sending still works on the same socket.
            Assert.True(ch.Send(Hex("06303530")))
            ch.Disconnect()
        End Using
    End Sub
End Class
