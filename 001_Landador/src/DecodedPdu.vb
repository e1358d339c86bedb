Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Una trama HDLC (IEC 62056-46, formato tipo 3) scomposta nei suoi campi, con la verifica di
''' HCS e FCS. Usata dal livello di collegamento per le risposte e da DecoderForm per mostrarle.
''' </summary>
Friend NotInheritable Class DecodedPdu

    Public Enum FrameKind
        Information
        ReceiveReady
        ReceiveNotReady
        SetNormalResponseMode
        UnnumberedAcknowledge
        Disconnect
        DisconnectedMode
        FrameReject
        UnnumberedInformation
        Unknown
    End Enum

    Private ReadOnly mFormat As Integer
    Private ReadOnly mDestination As Byte()
    Private ReadOnly mSource As Byte()
    Private ReadOnly mControl As Byte
    Private ReadOnly mHcs As Integer = -1
    Private ReadOnly mHcsValid As Boolean = True
    Private ReadOnly mFcs As Integer
    Private ReadOnly mFcsValid As Boolean
    Private ReadOnly mInformation As List(Of Byte)

    ''' <summary>
    ''' Decodifica la trama, con o senza i flag 7E. Una trama troppo corta o che non e' di tipo 3
    ''' solleva PduException; HCS e FCS errati sono solo segnalati (IsValid).
    ''' </summary>
    Public Sub New(ByVal frame As Byte())
        Dim s As Integer = TransportLayer.FrameStart(frame)
        If s < 0 OrElse frame.Length < s + 2 Then Throw New PduException("Trama HDLC assente o troppo corta")
        mFormat = (CInt(frame(s)) << 8) Or frame(s + 1)
        If (mFormat >> 12) <> &HA Then Throw New PduException("Formato della trama HDLC non riconosciuto: " & mFormat.ToString("X4"))
        Dim length As Integer = mFormat And &H7FF
        If frame.Length < s + length Then Throw New PduException("Trama HDLC incompleta: " & (frame.Length - s).ToString & " byte di " & length.ToString)

        Dim body As New List(Of Byte)(frame)
        body = body.GetRange(s, length)
        Dim pos As Integer = 2
        mDestination = ReadAddress(body, pos)
        mSource = ReadAddress(body, pos)
        If pos + 3 > length Then Throw New PduException("Trama HDLC troppo corta")
        mControl = body(pos)
        pos += 1
        If length - pos > 2 Then
            ' C'e' il campo informazione, preceduto dall'HCS.
            mHcs = body(pos) Or (CInt(body(pos + 1)) << 8)
            mHcsValid = (mHcs = TransportLayer.Crc16(body, 0, pos))
            pos += 2
            If length - pos < 2 Then Throw New PduException("Trama HDLC troppo corta")
            mInformation = body.GetRange(pos, length - 2 - pos)
        End If
        mFcs = body(length - 2) Or (CInt(body(length - 1)) << 8)
        mFcsValid = (mFcs = TransportLayer.Crc16(body, 0, length - 2))
    End Sub

    ''' <summary>Byte di un indirizzo fino a quello con il bit 0 a 1 (al massimo 4).</summary>
    Private Shared Function ReadAddress(ByVal body As List(Of Byte), ByRef pos As Integer) As Byte()
        Dim start As Integer = pos
        Do
            If pos >= body.Count OrElse pos - start >= 4 Then Throw New PduException("Indirizzo HDLC non valido")
            pos += 1
        Loop Until (body(pos - 1) And 1) = 1
        Return body.GetRange(start, pos - start).ToArray
    End Function

    ''' <summary>Il campo informazione (Nothing se la trama non lo ha).</summary>
    Public ReadOnly Property InformationField() As List(Of Byte)
        Get
            Return mInformation
        End Get
    End Property

    ''' <summary>Bit S del formato: la trama e' un segmento e altri seguono.</summary>
    Public ReadOnly Property Segmented() As Boolean
        Get
            Return (mFormat And &H800) <> 0
        End Get
    End Property

    Public ReadOnly Property DestinationAddress() As Byte()
        Get
            Return mDestination
        End Get
    End Property

    Public ReadOnly Property Control() As Byte
        Get
            Return mControl
        End Get
    End Property

    ''' <summary>HCS (se presente) e FCS corretti.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return mHcsValid AndAlso mFcsValid
        End Get
    End Property

    Public ReadOnly Property Kind() As FrameKind
        Get
            If (mControl And 1) = 0 Then Return FrameKind.Information
            If (mControl And 3) = 1 Then
                Select Case (mControl >> 2) And 3
                    Case 0 : Return FrameKind.ReceiveReady
                    Case 1 : Return FrameKind.ReceiveNotReady
                    Case Else : Return FrameKind.Unknown
                End Select
            End If
            ' Trame U: il bit P/F (4) non conta.
            Select Case mControl And &HEF
                Case &H83 : Return FrameKind.SetNormalResponseMode
                Case &H63 : Return FrameKind.UnnumberedAcknowledge
                Case &H43 : Return FrameKind.Disconnect
                Case &HF : Return FrameKind.DisconnectedMode
                Case &H87 : Return FrameKind.FrameReject
                Case &H3 : Return FrameKind.UnnumberedInformation
                Case Else : Return FrameKind.Unknown
            End Select
        End Get
    End Property

    ''' <summary>N(S) di una trama I.</summary>
    Public ReadOnly Property SendSequence() As Integer
        Get
            Return (mControl >> 1) And 7
        End Get
    End Property

    ''' <summary>N(R) di una trama I o S.</summary>
    Public ReadOnly Property ReceiveSequence() As Integer
        Get
            Return (mControl >> 5) And 7
        End Get
    End Property

    ''' <summary>Valore di un indirizzo: 1 byte superiore; 2 byte superiore/inferiore; 4 byte 14+14 bit.</summary>
    Private Shared Function AddressText(ByVal address As Byte()) As String
        Dim text As String = BitConverter.ToString(address).Replace("-", " ")
        Select Case address.Length
            Case 1
                Return text & " (" & (address(0) >> 1).ToString & ")"
            Case 2
                Return text & " (" & (address(0) >> 1).ToString & "/" & (address(1) >> 1).ToString & ")"
            Case 4
                Dim upper As Integer = ((address(0) >> 1) << 7) Or (address(1) >> 1)
                Dim lower As Integer = ((address(2) >> 1) << 7) Or (address(3) >> 1)
                Return text & " (" & upper.ToString & "/" & lower.ToString & ")"
            Case Else
                Return text
        End Select
    End Function

    Private Shared Function CrcText(ByVal crc As Integer, ByVal valid As Boolean) As String
        Return (crc And &HFF).ToString("X2") & " " & (crc >> 8).ToString("X2") & If(valid, " (corretto)", " (ERRATO)")
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendLine("Formato: " & mFormat.ToString("X4") & " lunghezza " & (mFormat And &H7FF).ToString & If(Segmented, " segmentata", ""))
        sb.AppendLine("Destinazione: " & AddressText(mDestination))
        sb.AppendLine("Sorgente: " & AddressText(mSource))
        Dim control As String = "Controllo: " & mControl.ToString("X2") & " " & Kind.ToString
        Select Case Kind
            Case FrameKind.Information
                control &= " N(S)=" & SendSequence.ToString & " N(R)=" & ReceiveSequence.ToString
            Case FrameKind.ReceiveReady, FrameKind.ReceiveNotReady
                control &= " N(R)=" & ReceiveSequence.ToString
        End Select
        sb.AppendLine(control & If((mControl And &H10) <> 0, " P/F", ""))
        If mInformation IsNot Nothing Then
            sb.AppendLine("HCS: " & CrcText(mHcs, mHcsValid))
            sb.AppendLine("Informazione: " & BitConverter.ToString(mInformation.ToArray).Replace("-", " "))
        End If
        sb.Append("FCS: " & CrcText(mFcs, mFcsValid))
        Return sb.ToString
    End Function
End Class
