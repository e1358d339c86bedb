Imports System.Globalization
Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Text helpers of the protocol code, and the A-XDR length field. ToText is one name for several
''' jobs: label lines and indented blocks for the PDU texts that are logged, and the display text
''' of values.
''' </summary>
Friend NotInheritable Class TextFormatter

    Private Const Indent As String = "    "

    Private Sub New()
    End Sub

#Region "Testi dei PDU"
    ''' <summary>
    ''' One line "label: value". A value of several lines continues on indented lines; Nothing
    ''' gives "-". Never throws: the texts are logged on the send and receive path.
    ''' </summary>
    Public Shared Function ToText(ByVal label As String, ByVal value As Object) As String
        Dim text As String = SafeText(value)
        Dim head As String = If(label, String.Empty)
        If head.Length > 0 AndAlso Not head.EndsWith(":") Then head &= ":"
        Dim lines As String() = SplitLines(text)
        If lines.Length <= 1 Then Return head & " " & text
        Return head & Environment.NewLine & ToText(text)
    End Function

    ''' <summary>
    ''' Indents every line of a block; a final line break is dropped.
    ''' </summary>
    Public Shared Function ToText(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Dim lines As String() = SplitLines(text)
        For i As Integer = 0 To lines.Length - 1
            lines(i) = Indent & lines(i)
        Next
        Return String.Join(Environment.NewLine, lines)
    End Function
#End Region

#Region "Lunghezze A-XDR"
    ''' <summary>
    ''' Reads and removes an A-XDR/BER length (or element count) from the front of the list: a
    ''' first byte below 0x80 is the value; 0x81 to 0x84 give the number of big-endian bytes that
    ''' follow (0x81 0x80 = 128, 0x82 0x01 0x00 = 256).
    ''' </summary>
    Public Shared Function ReadLength(ByVal bytes As List(Of Byte)) As Integer
        If bytes Is Nothing OrElse bytes.Count = 0 Then Throw New PduException("A-XDR: length missing")
        Dim first As Byte = bytes(0)
        If first < &H80 Then
            bytes.RemoveAt(0)
            Return first
        End If
        Dim count As Integer = first And &H7F
        If count = 0 OrElse count > 4 Then Throw New PduException("A-XDR: length form not supported 0x" & first.ToString("X2"))
        If bytes.Count < count + 1 Then Throw New PduException("A-XDR: length truncated")
        Dim value As Long = 0
        For i As Integer = 1 To count
            value = value * 256 + bytes(i)
        Next
        If value > Integer.MaxValue Then Throw New PduException("A-XDR: length too large")
        bytes.RemoveRange(0, count + 1)
        Return CInt(value)
    End Function

    ''' <summary>
    ''' Writes an A-XDR/BER length: one byte below 128, otherwise 0x81 to 0x84 followed by the
    ''' value in as few big-endian bytes as it needs.
    ''' </summary>
    Public Shared Function EncodeLength(ByVal count As Integer) As List(Of Byte)
        If count < 0 Then Throw New ArgumentOutOfRangeException("count")
        Dim result As New List(Of Byte)
        If count < &H80 Then
            result.Add(CByte(count))
            Return result
        End If
        Dim value As Integer = count
        While value > 0
            result.Insert(0, CByte(value And &HFF))
            value >>= 8
        End While
        result.Insert(0, CByte(&H80 Or result.Count))
        Return result
    End Function
#End Region

#Region "Testi dei valori"
    ''' <summary>
    ''' Display text of a value: arrays and lists as "(a, b, c)", Nothing as an empty string.
    ''' </summary>
    Public Shared Function ToText(ByVal value As Object) As String
        If value Is Nothing Then Return String.Empty
        If TypeOf value Is String Then Return CStr(value)
        If TypeOf value Is IEnumerable Then
            Dim items As New List(Of String)
            For Each item As Object In CType(value, IEnumerable)
                items.Add(ToText(item))
            Next
            Return "(" & String.Join(", ", items.ToArray) & ")"
        End If
        Return SafeText(value)
    End Function

    ''' <summary>
    ''' The bytes as a string of the characters with those codes (0 to 255), the inverse of
    ''' StringToBytes.
    ''' </summary>
    Public Shared Function ToText(ByVal value As Byte()) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New StringBuilder(value.Length)
        For Each b As Byte In value
            sb.Append(ChrW(b))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Each character's code as two hexadecimal digits, pairs joined by '-' as BitConverter writes
    ''' them: "12" gives "31-32".
    ''' </summary>
    Public Shared Function ByteToHexString(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty
        Dim pairs(text.Length - 1) As String
        For i As Integer = 0 To text.Length - 1
            pairs(i) = (AscW(text(i)) And &HFF).ToString("X2", CultureInfo.InvariantCulture)
        Next
        Return String.Join("-", pairs)
    End Function

    ''' <summary>
    ''' The inverse of ByteToHexString: "31-32" gives "12". Only text of that form (two or more
    ''' hexadecimal pairs joined by '-') is decoded; any other text comes back unchanged, so a
    ''' password typed as plain text, "12345678" included, is sent as its own characters (the
    ''' DLMS low-level-security password is the octets of the text).
    ''' </summary>
    Public Shared Function HexsStringToStringAsAscii(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty
        If Not System.Text.RegularExpressions.Regex.IsMatch(text, "^[0-9A-Fa-f]{2}(-[0-9A-Fa-f]{2})+$") Then Return text
        Dim sb As New StringBuilder
        For Each pair As String In text.Split("-"c)
            sb.Append(ChrW(Byte.Parse(pair, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture)))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Each character as one byte (its code, 0 to 255).
    ''' </summary>
    Public Shared Function StringToBytes(ByVal text As String) As Byte()
        If text Is Nothing Then Return New Byte() {}
        Dim result(text.Length - 1) As Byte
        For i As Integer = 0 To text.Length - 1
            result(i) = CByte(AscW(text(i)) And &HFF)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Display text of an octet-string value: its ASCII text when every byte is printable,
    ''' otherwise hexadecimal pairs such as "01-0A-FF".
    ''' </summary>
    Public Shared Function Bytes_to_String(ByVal value As Byte()) As String
        If value Is Nothing OrElse value.Length = 0 Then Return String.Empty
        For Each b As Byte In value
            If b < &H20 OrElse b > &H7E Then Return BitConverter.ToString(value)
        Next
        Return Encoding.ASCII.GetString(value)
    End Function
#End Region

    Private Shared Function SafeText(ByVal value As Object) As String
        If value Is Nothing Then Return "-"
        Try
            Return If(value.ToString, String.Empty)
        Catch ex As Exception
            Return "<" & value.GetType.Name & ": " & ex.Message & ">"
        End Try
    End Function

    Private Shared Function SplitLines(ByVal text As String) As String()
        Dim t As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        If t.EndsWith(vbLf) Then t = t.Substring(0, t.Length - 1)
        Return t.Split(ChrW(10))
    End Function

End Class
