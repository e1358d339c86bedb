' Stand-in for a real meter: IEC 62056-21 protocol mode C (sign-on,
' identification, option select, data readout, programming mode P0/P1/R1/W1/B0 with BCC).

Imports System.Text

''' <summary>
''' IEC 62056-21 side of one connection. Incoming bytes are masked to 7 bits, so a client that
''' sends 7E1 parity is understood too; the meter itself sends plain 7-bit characters.
''' </summary>
Friend NotInheritable Class IecProtocol
    Public Const SOH As Byte = 1
    Public Const STX As Byte = 2
    Public Const ETX As Byte = 3
    Public Const ACK As Byte = 6
    Public Const NAK As Byte = &H15

    Private Enum State
        Idle
        Identified
        Programming
    End Enum

    Private ReadOnly mMeter As Meter
    Private mState As State = State.Idle
    Private mLoggedIn As Boolean
    Private mAckDeadline As DateTime = DateTime.MaxValue

    ''' <summary>Set when the option select asked for binary mode (ACK 2 Z 2): the link goes on in HDLC.</summary>
    Public SwitchToHdlc As Boolean

    Public Sub New(meter As Meter)
        mMeter = meter
    End Sub

    ''' <summary>
    ''' Takes one complete message from the front of buffer, if there is one, and returns the
    ''' answer (Nothing when the meter stays silent). Returns False when the buffer holds no
    ''' complete message yet.
    ''' </summary>
    Public Function TryProcess(buffer As List(Of Byte), ByRef answer As Byte()) As Boolean
        answer = Nothing
        ' Discard what cannot start a message (line noise, a stray CR/LF); an HDLC flag is left
        ' for the caller, which then goes on in HDLC.
        While buffer.Count > 0 AndAlso buffer(0) <> HdlcLink.Flag AndAlso Not IsStart(buffer(0) And &H7F)
            buffer.RemoveAt(0)
        End While
        If buffer.Count = 0 Then Return False
        If buffer(0) = HdlcLink.Flag Then Return True
        Dim first As Integer = buffer(0) And &H7F
        Dim length As Integer
        If first = Asc("/"c) OrElse first = ACK Then
            ' Sign-on and option select end with CR LF.
            Dim lf As Integer = IndexOf(buffer, &HA)
            If lf < 0 Then Return False
            length = lf + 1
        Else
            ' SOH/STX blocks end with ETX and the BCC.
            Dim etxAt As Integer = IndexOf(buffer, ETX)
            If etxAt < 0 OrElse buffer.Count < etxAt + 2 Then Return False
            length = etxAt + 2
        End If
        Dim msg(length - 1) As Byte
        For i As Integer = 0 To length - 1
            msg(i) = CByte(buffer(i) And &H7F)
        Next
        buffer.RemoveRange(0, length)
        answer = Handle(msg)
        Return True
    End Function

    Private Shared Function IsStart(b As Integer) As Boolean
        Return b = Asc("/"c) OrElse b = ACK OrElse b = SOH OrElse b = STX
    End Function

    Private Shared Function IndexOf(buffer As List(Of Byte), value As Byte) As Integer
        For i As Integer = 0 To buffer.Count - 1
            If (buffer(i) And &H7F) = value Then Return i
        Next
        Return -1
    End Function

    ''' <summary>When the option select does not come in time, a mode C meter sends the data readout (as for mode A/B HHUs).</summary>
    Public Function OnTick() As Byte()
        If mState = State.Identified AndAlso DateTime.Now >= mAckDeadline Then
            mState = State.Idle
            mAckDeadline = DateTime.MaxValue
            Return Readout()
        End If
        Return Nothing
    End Function

    Private Function Handle(msg As Byte()) As Byte()
        Dim text As String = Encoding.ASCII.GetString(msg)
        If msg(0) = Asc("/"c) Then Return SignOn(text)
        If msg(0) = ACK Then Return OptionSelect(text)
        ' SOH/STX block: check the BCC first.
        If Bcc(msg, 1, msg.Length - 2) <> msg(msg.Length - 1) Then
            mMeter.Log("IEC: BCC error, NAK")
            Return New Byte() {NAK}
        End If
        If mState <> State.Programming OrElse msg(0) <> SOH OrElse msg.Length < 5 Then Return Nothing
        Dim command As String = text.Substring(1, 2)
        Dim stxAt As Integer = Array.IndexOf(msg, STX)
        Dim data As String = If(stxAt > 0, text.Substring(stxAt + 1, msg.Length - 2 - stxAt - 1), "")
        Select Case command
            Case "B0"
                mMeter.Log("IEC: B0, end of session")
                mState = State.Idle
                mLoggedIn = False
                Return Nothing
            Case "P1"
                Dim password As String = Between(data)
                If mMeter.Data.IecPassword = "" OrElse password = mMeter.Data.IecPassword Then
                    mLoggedIn = True
                    Return New Byte() {ACK}
                End If
                mMeter.Log("IEC: wrong password " & password)
                Return ErrorMessage()
            Case "R1"
                If Not mLoggedIn Then Return ErrorMessage()
                Dim address As String = AddressPart(data)
                Dim value As String = mMeter.ReadIec(address)
                If value Is Nothing Then Return ErrorMessage()
                Return Block(STX, "(" & value & ")")
            Case "W1"
                If Not mLoggedIn Then Return ErrorMessage()
                Dim address As String = AddressPart(data)
                If Not mMeter.WriteIec(address, Between(data)) Then Return ErrorMessage()
                Return New Byte() {ACK}
            Case Else
                Return ErrorMessage()
        End Select
    End Function

    Private Function SignOn(text As String) As Byte()
        ' /?address!CR LF
        If Not text.StartsWith("/?") Then Return Nothing
        Dim bang As Integer = text.IndexOf("!"c)
        If bang < 0 Then Return Nothing
        Dim address As String = text.Substring(2, bang - 2)
        If address <> "" AndAlso mMeter.Data.IecAddress <> "" AndAlso
           Not address.TrimStart("0"c).Equals(mMeter.Data.IecAddress.TrimStart("0"c), StringComparison.OrdinalIgnoreCase) Then
            mMeter.Log("IEC: sign-on for address " & address & ", not this meter")
            Return Nothing
        End If
        mState = State.Identified
        mLoggedIn = False
        mAckDeadline = If(mMeter.Data.IecAckWait > 0, DateTime.Now.AddMilliseconds(mMeter.Data.IecAckWait), DateTime.MaxValue)
        Return Encoding.ASCII.GetBytes("/" & mMeter.Data.IecIdentification & vbCrLf)
    End Function

    Private Function OptionSelect(text As String) As Byte()
        ' ACK V Z Y CR LF: Y = 0 readout, 1 programming mode, 2 binary (HDLC).
        If mState <> State.Identified OrElse text.Length < 4 Then Return Nothing
        mAckDeadline = DateTime.MaxValue
        Select Case text(3)
            Case "1"c
                mState = State.Programming
                Return Block(SOH, "P0", "(" & mMeter.Data.IecSeed & ")")
            Case "2"c
                mState = State.Idle
                SwitchToHdlc = True
                Return Encoding.ASCII.GetBytes(text.Substring(0, 4) & vbCrLf)
            Case Else
                mState = State.Idle
                Return Readout()
        End Select
    End Function

    Private Function Readout() As Byte()
        Dim sb As New StringBuilder
        For Each line As String In mMeter.ReadoutLines()
            sb.Append(line).Append(vbCrLf)
        Next
        sb.Append("!").Append(vbCrLf)
        Return Block(STX, sb.ToString)
    End Function

    ''' <summary>The text inside the first brackets.</summary>
    Private Shared Function Between(data As String) As String
        Dim o As Integer = data.IndexOf("("c)
        Dim c As Integer = data.LastIndexOf(")"c)
        If o < 0 OrElse c < o Then Return ""
        Return data.Substring(o + 1, c - o - 1)
    End Function

    Private Shared Function AddressPart(data As String) As String
        Dim o As Integer = data.IndexOf("("c)
        Return If(o < 0, data, data.Substring(0, o)).Trim
    End Function

    Private Shared Function ErrorMessage() As Byte()
        Return Block(STX, "(ERROR)")
    End Function

    ''' <summary>SOH command STX data ETX BCC, or STX data ETX BCC.</summary>
    Private Shared Function Block(start As Byte, first As String, Optional data As String = Nothing) As Byte()
        Dim l As New List(Of Byte)
        l.Add(start)
        l.AddRange(Encoding.ASCII.GetBytes(first))
        If data IsNot Nothing Then
            l.Add(STX)
            l.AddRange(Encoding.ASCII.GetBytes(data))
        End If
        l.Add(ETX)
        Dim a As Byte() = l.ToArray
        l.Add(Bcc(a, 1, a.Length - 1))
        Return l.ToArray
    End Function

    ''' <summary>XOR of the bytes from index first to last (after SOH/STX up to and including ETX).</summary>
    Public Shared Function Bcc(data As Byte(), first As Integer, last As Integer) As Byte
        Dim x As Byte = 0
        For i As Integer = first To last
            x = x Xor data(i)
        Next
        Return x
    End Function
End Class
