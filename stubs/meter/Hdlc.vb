' Stand-in for a real meter: the HDLC link layer of IEC 62056-46 (frame
' format type 3, SNRM/UA with parameter negotiation, I-frames with segmentation, RR, DISC/UA/DM).

''' <summary>
''' Server side of the HDLC link of one connection. Complete APDUs (LLC header removed) go to the
''' DLMS server; its answers go back as I-frames, split into segments when they are longer than
''' the negotiated information field.
''' </summary>
Friend NotInheritable Class HdlcLink
    Friend Const Flag As Byte = &H7E
    Private Const CtrlSNRM As Byte = &H93
    Private Const CtrlDISC As Byte = &H53
    Private Const CtrlUA As Byte = &H73
    Private Const CtrlDM As Byte = &H1F

    Private ReadOnly mMeter As Meter
    Private ReadOnly mDlms As DlmsServer
    Private mConnected As Boolean
    Private mVS As Integer
    Private mVR As Integer
    Private mMaxTx As Integer
    Private mMaxRx As Integer
    Private mClientAddress As Byte() = New Byte() {&H21}
    Private mServerAddress As Byte() = New Byte() {&H3}
    Private ReadOnly mIncoming As New List(Of Byte)
    Private ReadOnly mPending As New Queue(Of Byte())
    Private mLastSent As Byte()

    Public Sub New(meter As Meter)
        mMeter = meter
        mDlms = New DlmsServer(meter)
        mMaxTx = meter.Data.MaxInfoLength
        mMaxRx = meter.Data.MaxInfoLength
    End Sub

    ''' <summary>
    ''' Takes one frame from the front of buffer and returns the frames to send back (possibly
    ''' none). Returns False when no complete frame is there yet.
    ''' </summary>
    Public Function TryProcess(buffer As List(Of Byte), answers As List(Of Byte())) As Boolean
        ' Skip flags (two frames may share one) and anything that cannot start a frame; an IEC
        ' sign-on ('/') is left for the caller, which then goes back to IEC 62056-21.
        While buffer.Count > 0 AndAlso (buffer(0) And &H7F) <> &H2F AndAlso (buffer(0) = Flag OrElse (buffer(0) And &HF0) <> &HA0)
            buffer.RemoveAt(0)
        End While
        If buffer.Count > 0 AndAlso (buffer(0) And &H7F) = &H2F Then Return True
        If buffer.Count < 2 Then Return False
        Dim length As Integer = ((CInt(buffer(0)) And &H7) << 8) Or CInt(buffer(1))
        If buffer.Count < length + 1 Then Return False
        Dim frame As Byte() = buffer.GetRange(0, length).ToArray
        If buffer(length) <> Flag Then
            ' Not a frame boundary: drop one byte and look again.
            buffer.RemoveAt(0)
            Return True
        End If
        buffer.RemoveRange(0, length)
        Handle(frame, answers)
        Return True
    End Function

    Private Sub Handle(frame As Byte(), answers As List(Of Byte()))
        If frame.Length < 7 OrElse Crc(frame, 0, frame.Length - 2) <> (CInt(frame(frame.Length - 2)) Or (CInt(frame(frame.Length - 1)) << 8)) Then
            mMeter.Log("HDLC: FCS error, frame ignored")
            Return
        End If
        Dim segmented As Boolean = (frame(0) And &H8) <> 0
        Dim pos As Integer = 2
        Dim dest As Byte() = ReadAddress(frame, pos)
        Dim src As Byte() = ReadAddress(frame, pos)
        Dim control As Byte = frame(pos)
        pos += 1
        Dim info As Byte() = New Byte() {}
        If frame.Length - 2 > pos Then
            ' Header check sequence, then the information field.
            If Crc(frame, 0, pos) <> (CInt(frame(pos)) Or (CInt(frame(pos + 1)) << 8)) Then
                mMeter.Log("HDLC: HCS error, frame ignored")
                Return
            End If
            pos += 2
            info = CosemValue.Slice(frame, pos, frame.Length - 2 - pos)
        End If
        Dim cmd As Byte = CByte(control Or &H10)
        If cmd = CtrlSNRM Then
            mClientAddress = src
            mServerAddress = dest
            mConnected = True
            mVS = 0
            mVR = 0
            mIncoming.Clear()
            mPending.Clear()
            mLastSent = Nothing
            mDlms.Reset()
            Negotiate(info)
            answers.Add(Build(CtrlUA, UaParameters(), False))
            Return
        End If
        If cmd = CtrlDISC Then
            If mConnected Then
                mConnected = False
                mDlms.Reset()
                answers.Add(Build(CtrlUA, Nothing, False))
            Else
                answers.Add(Build(CtrlDM, Nothing, False))
            End If
            Return
        End If
        If Not mConnected Then
            answers.Add(Build(CtrlDM, Nothing, False))
            Return
        End If
        If (control And 1) = 0 Then
            ' I-frame: N(S) must be the one expected.
            Dim ns As Integer = (control >> 1) And 7
            If ns <> mVR Then
                ' A repeated frame (the client missed the answer) gets the last answer again.
                If ns = ((mVR + 7) And 7) AndAlso mLastSent IsNot Nothing Then
                    answers.Add(mLastSent)
                Else
                    answers.Add(Build(RR(), Nothing, False))
                End If
                Return
            End If
            mVR = (mVR + 1) And 7
            mIncoming.AddRange(info)
            If segmented Then
                answers.Add(Build(RR(), Nothing, False))
                Return
            End If
            Dim apdu As Byte() = mIncoming.ToArray
            mIncoming.Clear()
            ' LLC header of a request: E6 E6 00.
            If apdu.Length >= 3 AndAlso apdu(0) = &HE6 AndAlso apdu(1) = &HE6 Then apdu = CosemValue.Slice(apdu, 3, apdu.Length - 3)
            Dim response As Byte() = mDlms.Process(apdu)
            If response Is Nothing Then
                answers.Add(Build(RR(), Nothing, False))
                Return
            End If
            Dim withLlc As New List(Of Byte)(New Byte() {&HE6, &HE7, 0})
            withLlc.AddRange(response)
            mPending.Clear()
            Queue(withLlc.ToArray)
            answers.Add(NextSegment())
        ElseIf (control And 3) = 1 AndAlso ((control >> 2) And 3) = 0 Then
            ' RR: the client asks for the next segment.
            If mPending.Count > 0 Then
                answers.Add(NextSegment())
            Else
                answers.Add(Build(RR(), Nothing, False))
            End If
        End If
    End Sub

    Private Function RR() As Byte
        Return CByte(((mVR << 5) Or &H11) And &HFF)
    End Function

    Private Sub Queue(data As Byte())
        Dim pos As Integer = 0
        While pos < data.Length
            Dim n As Integer = Math.Min(mMaxTx, data.Length - pos)
            mPending.Enqueue(CosemValue.Slice(data, pos, n))
            pos += n
        End While
    End Sub

    Private Function NextSegment() As Byte()
        Dim info As Byte() = mPending.Dequeue()
        Dim control As Byte = CByte(((mVR << 5) Or &H10 Or (mVS << 1)) And &HFF)
        mVS = (mVS + 1) And 7
        mLastSent = Build(control, info, mPending.Count > 0)
        Return mLastSent
    End Function

    Private Shared Function ReadAddress(frame As Byte(), ByRef pos As Integer) As Byte()
        Dim start As Integer = pos
        While (frame(pos) And 1) = 0 AndAlso pos - start < 3
            pos += 1
        End While
        pos += 1
        Return CosemValue.Slice(frame, start, pos - start)
    End Function

    ''' <summary>SNRM information field: 81 80 length, then 05 max-info-TX, 06 max-info-RX, 07 window-TX, 08 window-RX.</summary>
    Private Sub Negotiate(info As Byte())
        mMaxTx = mMeter.Data.MaxInfoLength
        mMaxRx = mMeter.Data.MaxInfoLength
        If info.Length < 3 OrElse info(0) <> &H81 OrElse info(1) <> &H80 Then Return
        Dim pos As Integer = 3
        While pos + 1 < info.Length
            Dim id As Byte = info(pos)
            Dim len As Integer = info(pos + 1)
            Dim value As Integer = 0
            For i As Integer = 0 To len - 1
                If pos + 2 + i < info.Length Then value = value * 256 + info(pos + 2 + i)
            Next
            Select Case id
                ' The client's receive size bounds what the meter sends, and the other way round.
                Case 5 : mMaxRx = Math.Min(mMaxRx, value)
                Case 6 : mMaxTx = Math.Min(mMaxTx, value)
            End Select
            pos += 2 + len
        End While
        If mMaxTx < 32 Then mMaxTx = 32
    End Sub

    Private Function UaParameters() As Byte()
        Dim p As New List(Of Byte)
        AddParameter(p, 5, mMaxTx, If(mMaxTx > 255, 2, 1))
        AddParameter(p, 6, mMaxRx, If(mMaxRx > 255, 2, 1))
        AddParameter(p, 7, 1, 4)
        AddParameter(p, 8, 1, 4)
        Dim r As New List(Of Byte)(New Byte() {&H81, &H80, CByte(p.Count)})
        r.AddRange(p)
        Return r.ToArray
    End Function

    Private Shared Sub AddParameter(p As List(Of Byte), id As Byte, value As Integer, size As Integer)
        p.Add(id)
        p.Add(CByte(size))
        p.AddRange(CosemValue.BigEndian(value, size))
    End Sub

    ''' <summary>7E, format A0|S|length, client address, server address, control, [HCS, info], FCS, 7E.</summary>
    Private Function Build(control As Byte, info As Byte(), segmented As Boolean) As Byte()
        Dim f As New List(Of Byte)
        f.Add(0) : f.Add(0)
        f.AddRange(mClientAddress)
        f.AddRange(mServerAddress)
        f.Add(control)
        Dim hasInfo As Boolean = info IsNot Nothing AndAlso info.Length > 0
        Dim length As Integer = f.Count + 2 + If(hasInfo, info.Length + 2, 0)
        f(0) = CByte(&HA0 Or If(segmented, &H8, 0) Or ((length >> 8) And 7))
        f(1) = CByte(length And &HFF)
        If hasInfo Then
            Dim hcs As Integer = Crc(f.ToArray, 0, f.Count)
            f.Add(CByte(hcs And &HFF)) : f.Add(CByte(hcs >> 8))
            f.AddRange(info)
        End If
        Dim fcs As Integer = Crc(f.ToArray, 0, f.Count)
        f.Add(CByte(fcs And &HFF)) : f.Add(CByte(fcs >> 8))
        f.Insert(0, Flag)
        f.Add(Flag)
        Return f.ToArray
    End Function

    ''' <summary>CRC-16/X.25 (reflected polynomial 0x8408, initial FFFF, result complemented), over count bytes from start.</summary>
    Public Shared Function Crc(data As Byte(), start As Integer, count As Integer) As Integer
        Dim c As Integer = &HFFFF
        For i As Integer = start To start + count - 1
            c = c Xor data(i)
            For b As Integer = 0 To 7
                If (c And 1) <> 0 Then c = (c >> 1) Xor &H8408 Else c >>= 1
            Next
        Next
        Return (Not c) And &HFFFF
    End Function
End Class
