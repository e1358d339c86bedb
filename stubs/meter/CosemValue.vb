' Stand-in for a real meter: the A-XDR data values of the meter's COSEM objects,
' with the text form the data file uses (type:value, {structure}, [array]).

Imports System.Globalization
Imports System.Text

''' <summary>
''' One COSEM Data value: a tag with its content bytes, or a structure/array of values.
''' </summary>
Friend NotInheritable Class CosemValue
    Public Const TagNull As Byte = 0
    Public Const TagArray As Byte = 1
    Public Const TagStructure As Byte = 2
    Public Const TagBoolean As Byte = 3
    Public Const TagBitString As Byte = 4
    Public Const TagInt32 As Byte = 5
    Public Const TagUInt32 As Byte = 6
    Public Const TagOctetString As Byte = 9
    Public Const TagVisibleString As Byte = 10
    Public Const TagUtf8String As Byte = 12
    Public Const TagBcd As Byte = 13
    Public Const TagInt8 As Byte = 15
    Public Const TagInt16 As Byte = 16
    Public Const TagUInt8 As Byte = 17
    Public Const TagUInt16 As Byte = 18
    Public Const TagInt64 As Byte = 20
    Public Const TagUInt64 As Byte = 21
    Public Const TagEnum As Byte = 22
    Public Const TagFloat32 As Byte = 23
    Public Const TagFloat64 As Byte = 24
    Public Const TagDateTime As Byte = 25
    Public Const TagDate As Byte = 26
    Public Const TagTime As Byte = 27

    Private Shared ReadOnly Names As New Dictionary(Of String, Byte)(StringComparer.OrdinalIgnoreCase) From {
        {"null", TagNull}, {"bool", TagBoolean}, {"bits", TagBitString}, {"int32", TagInt32}, {"uint32", TagUInt32},
        {"octets", TagOctetString}, {"ascii", TagOctetString}, {"obis", TagOctetString}, {"dt", TagOctetString}, {"string", TagVisibleString},
        {"utf8", TagUtf8String}, {"bcd", TagBcd}, {"int8", TagInt8}, {"int16", TagInt16}, {"uint8", TagUInt8},
        {"uint16", TagUInt16}, {"int64", TagInt64}, {"uint64", TagUInt64}, {"enum", TagEnum}, {"float32", TagFloat32},
        {"float64", TagFloat64}, {"datetime", TagDateTime}, {"date", TagDate}, {"time", TagTime}}

    ''' <summary>A-XDR tag.</summary>
    Public Tag As Byte
    ''' <summary>Content bytes of a simple value (no tag, no length); for a bit-string the packed bits.</summary>
    Public Raw As Byte() = New Byte() {}
    ''' <summary>Bit count of a bit-string.</summary>
    Public BitCount As Integer
    ''' <summary>Elements of an array or structure.</summary>
    Public Items As New List(Of CosemValue)
    ''' <summary>How an octet-string is shown: "dt" (COSEM date-time), "obis" (logical name), "ascii" (text) or "octets" (hex).</summary>
    Public Kind As String = ""
    ''' <summary>"dt:now": the meter's clock, filled in when the value is read.</summary>
    Public IsNow As Boolean

    Public ReadOnly Property IsComposite As Boolean
        Get
            Return Tag = TagArray OrElse Tag = TagStructure
        End Get
    End Property

#Region "Costruttori"
    Public Shared Function Simple(tag As Byte, raw As Byte()) As CosemValue
        Return New CosemValue With {.Tag = tag, .Raw = raw}
    End Function

    Public Shared Function Composite(tag As Byte, items As IEnumerable(Of CosemValue)) As CosemValue
        Dim v As New CosemValue With {.Tag = tag}
        v.Items.AddRange(items)
        Return v
    End Function

    Public Shared Function Null() As CosemValue
        Return New CosemValue With {.Tag = TagNull}
    End Function

    Public Shared Function UInt16Value(value As Integer) As CosemValue
        Return Simple(TagUInt16, New Byte() {CByte((value >> 8) And &HFF), CByte(value And &HFF)})
    End Function

    Public Shared Function Int16Value(value As Integer) As CosemValue
        Return Simple(TagInt16, New Byte() {CByte((value >> 8) And &HFF), CByte(value And &HFF)})
    End Function

    Public Shared Function UInt8Value(value As Integer) As CosemValue
        Return Simple(TagUInt8, New Byte() {CByte(value And &HFF)})
    End Function

    Public Shared Function Int8Value(value As Integer) As CosemValue
        Return Simple(TagInt8, New Byte() {CByte(value And &HFF)})
    End Function

    Public Shared Function EnumValue(value As Integer) As CosemValue
        Return Simple(TagEnum, New Byte() {CByte(value And &HFF)})
    End Function

    Public Shared Function UInt32Value(value As Long) As CosemValue
        Return Simple(TagUInt32, BigEndian(value, 4))
    End Function

    Public Shared Function OctetString(bytes As Byte(), Optional kind As String = "octets") As CosemValue
        Return New CosemValue With {.Tag = TagOctetString, .Raw = bytes, .Kind = kind}
    End Function

    Public Shared Function DateTimeValue(value As DateTime) As CosemValue
        Return OctetString(EncodeDateTime(value), "dt")
    End Function

    Public Function Clone() As CosemValue
        Dim c As New CosemValue With {.Tag = Tag, .Raw = CType(Raw.Clone, Byte()), .BitCount = BitCount, .Kind = Kind, .IsNow = IsNow}
        For Each i As CosemValue In Items
            c.Items.Add(i.Clone)
        Next
        Return c
    End Function
#End Region

#Region "Codifica A-XDR"
    Private Shared Function FixedSize(tag As Byte) As Integer
        Select Case tag
            Case TagNull : Return 0
            Case TagBoolean, TagInt8, TagUInt8, TagEnum, TagBcd : Return 1
            Case TagInt16, TagUInt16 : Return 2
            Case TagInt32, TagUInt32, TagFloat32, TagTime : Return 4
            Case TagDate : Return 5
            Case TagInt64, TagUInt64, TagFloat64 : Return 8
            Case TagDateTime : Return 12
            Case Else : Return -1
        End Select
    End Function

    Public Shared Sub WriteLength(output As List(Of Byte), length As Integer)
        If length < &H80 Then
            output.Add(CByte(length))
        ElseIf length < &H100 Then
            output.Add(&H81) : output.Add(CByte(length))
        Else
            output.Add(&H82) : output.Add(CByte(length >> 8)) : output.Add(CByte(length And &HFF))
        End If
    End Sub

    Public Shared Function ReadLength(data As Byte(), ByRef pos As Integer) As Integer
        Dim first As Integer = data(pos)
        pos += 1
        If first < &H80 Then Return first
        Dim count As Integer = first And &H7F
        Dim value As Integer = 0
        For i As Integer = 1 To count
            value = value * 256 + data(pos)
            pos += 1
        Next
        Return value
    End Function

    Public Sub EncodeTo(output As List(Of Byte))
        Dim r As Byte() = Raw
        If IsNow Then r = EncodeDateTime(DateTime.Now)
        output.Add(Tag)
        Select Case Tag
            Case TagArray, TagStructure
                WriteLength(output, Items.Count)
                For Each i As CosemValue In Items
                    i.EncodeTo(output)
                Next
            Case TagOctetString, TagVisibleString, TagUtf8String
                WriteLength(output, r.Length)
                output.AddRange(r)
            Case TagBitString
                WriteLength(output, BitCount)
                output.AddRange(r)
            Case Else
                output.AddRange(r)
        End Select
    End Sub

    Public Function Encode() As Byte()
        Dim l As New List(Of Byte)
        EncodeTo(l)
        Return l.ToArray
    End Function

    ''' <summary>Decodes one Data value at pos and moves pos past it.</summary>
    Public Shared Function Decode(data As Byte(), ByRef pos As Integer) As CosemValue
        Dim v As New CosemValue With {.Tag = data(pos)}
        pos += 1
        Select Case v.Tag
            Case TagArray, TagStructure
                Dim count As Integer = ReadLength(data, pos)
                For i As Integer = 1 To count
                    v.Items.Add(Decode(data, pos))
                Next
            Case TagOctetString, TagVisibleString, TagUtf8String
                Dim length As Integer = ReadLength(data, pos)
                v.Raw = Slice(data, pos, length)
                pos += length
                If v.Tag = TagOctetString Then v.Kind = GuessKind(v.Raw)
            Case TagBitString
                v.BitCount = ReadLength(data, pos)
                Dim length As Integer = (v.BitCount + 7) \ 8
                v.Raw = Slice(data, pos, length)
                pos += length
            Case Else
                Dim size As Integer = FixedSize(v.Tag)
                ' Only the tags that FixedSize lists can be read here. The COSEM Data type also
                ' defines floating-point (tag 7) and compact-array (tag 19), but this stub has no
                ' case for either, so a value with one of those tags throws FormatException
                ' instead of being decoded.
                If size < 0 Then Throw New FormatException("A-XDR tag not supported: " & v.Tag.ToString)
                v.Raw = Slice(data, pos, size)
                pos += size
        End Select
        Return v
    End Function

    Private Shared Function GuessKind(raw As Byte()) As String
        If raw.Length = 12 AndAlso (raw(2) >= 1 AndAlso raw(2) <= 12 OrElse raw(2) = &HFF) AndAlso raw(5) <= 23 Then Return "dt"
        Return "octets"
    End Function

    Public Shared Function Slice(data As Byte(), start As Integer, length As Integer) As Byte()
        If start + length > data.Length Then Throw New FormatException("A-XDR value truncated")
        Dim r(length - 1) As Byte
        Array.Copy(data, start, r, 0, length)
        Return r
    End Function

    Public Shared Function BigEndian(value As Long, size As Integer) As Byte()
        Dim r(size - 1) As Byte
        For i As Integer = size - 1 To 0 Step -1
            r(i) = CByte(value And &HFF)
            value >>= 8
        Next
        Return r
    End Function

    Public Shared Function EncodeDateTime(value As DateTime) As Byte()
        Dim dow As Integer = CInt(value.DayOfWeek)
        If dow = 0 Then dow = 7
        Return New Byte() {CByte(value.Year >> 8), CByte(value.Year And &HFF), CByte(value.Month), CByte(value.Day), CByte(dow),
                           CByte(value.Hour), CByte(value.Minute), CByte(value.Second), CByte(value.Millisecond \ 10), &H80, &H0, &H0}
    End Function

    ''' <summary>COSEM date-time (12 octets) as a DateTime; fields "not specified" count as their lowest value.</summary>
    Public Shared Function DecodeDateTime(raw As Byte()) As DateTime
        Dim year As Integer = raw(0) * 256 + raw(1)
        If year = &HFFFF OrElse year < 1 Then year = 1
        Dim month As Integer = If(raw(2) >= 1 AndAlso raw(2) <= 12, raw(2), 1)
        Dim day As Integer = If(raw(3) >= 1 AndAlso raw(3) <= DateTime.DaysInMonth(year, month), raw(3), 1)
        Dim hour As Integer = If(raw(5) <= 23, raw(5), 0)
        Dim minute As Integer = If(raw(6) <= 59, raw(6), 0)
        Dim second As Integer = If(raw(7) <= 59, raw(7), 0)
        Dim hundredths As Integer = If(raw(8) <= 99, raw(8), 0)
        Return New DateTime(year, month, day, hour, minute, second, hundredths * 10)
    End Function
#End Region

#Region "Confronti"
    ''' <summary>The value as a number, for range comparisons; Nothing when it is not one.</summary>
    Public Function AsNumber() As Double?
        Dim r As Byte() = Raw
        Select Case Tag
            Case TagUInt8, TagEnum, TagUInt16, TagUInt32, TagUInt64
                Dim u As Double = 0
                For Each b As Byte In r
                    u = u * 256 + b
                Next
                Return u
            Case TagInt8, TagInt16, TagInt32, TagInt64
                Dim s As Long = If((r(0) And &H80) <> 0, -1L, 0L)
                For Each b As Byte In r
                    s = (s << 8) Or b
                Next
                Return s
            Case TagFloat32
                Return BitConverter.ToSingle(HostOrder(r), 0)
            Case TagFloat64
                Return BitConverter.ToDouble(HostOrder(r), 0)
            Case TagOctetString, TagDateTime
                If r.Length = 12 Then Return DecodeDateTime(r).Ticks
        End Select
        Return Nothing
    End Function

    Private Shared Function HostOrder(r As Byte()) As Byte()
        Dim c As Byte() = CType(r.Clone, Byte())
        If BitConverter.IsLittleEndian Then Array.Reverse(c)
        Return c
    End Function

    Public Function SameAs(other As CosemValue) As Boolean
        If other Is Nothing Then Return False
        Dim a As Byte() = Encode(), b As Byte() = other.Encode()
        If a.Length <> b.Length Then Return False
        For i As Integer = 0 To a.Length - 1
            If a(i) <> b(i) Then Return False
        Next
        Return True
    End Function
#End Region

#Region "Testo del file dati"
    ''' <summary>
    ''' Parses the data-file text of a value: type:value, {v, v, ...} for a structure, [v, v, ...]
    ''' for an array, null. Strings may be quoted ("a, b").
    ''' </summary>
    Public Shared Function Parse(text As String) As CosemValue
        Dim pos As Integer = 0
        Dim v As CosemValue = ParseAt(text, pos)
        SkipBlanks(text, pos)
        If pos < text.Length Then Throw New FormatException("unexpected text after the value: " & text.Substring(pos))
        Return v
    End Function

    Private Shared Sub SkipBlanks(text As String, ByRef pos As Integer)
        While pos < text.Length AndAlso Char.IsWhiteSpace(text(pos))
            pos += 1
        End While
    End Sub

    Private Shared Function ParseAt(text As String, ByRef pos As Integer) As CosemValue
        SkipBlanks(text, pos)
        If pos >= text.Length Then Throw New FormatException("value missing")
        Dim c As Char = text(pos)
        If c = "{"c OrElse c = "["c Then
            Dim closing As Char = If(c = "{"c, "}"c, "]"c)
            Dim v As New CosemValue With {.Tag = If(c = "{"c, TagStructure, TagArray)}
            pos += 1
            SkipBlanks(text, pos)
            If pos < text.Length AndAlso text(pos) = closing Then
                pos += 1
                Return v
            End If
            Do
                v.Items.Add(ParseAt(text, pos))
                SkipBlanks(text, pos)
                If pos >= text.Length Then Throw New FormatException("'" & closing & "' missing")
                If text(pos) = closing Then
                    pos += 1
                    Return v
                End If
                If text(pos) <> ","c Then Throw New FormatException("',' expected at: " & text.Substring(pos))
                pos += 1
            Loop
        End If
        Dim colon As Integer = text.IndexOf(":"c, pos)
        Dim typeName As String
        Dim valueText As String
        Dim stopAt As Integer = FindEnd(text, pos)
        If colon < 0 OrElse colon > stopAt Then
            typeName = text.Substring(pos, stopAt - pos).Trim
            valueText = ""
            pos = stopAt
        Else
            typeName = text.Substring(pos, colon - pos).Trim
            pos = colon + 1
            SkipBlanks(text, pos)
            If pos < text.Length AndAlso text(pos) = """"c Then
                Dim q As Integer = text.IndexOf(""""c, pos + 1)
                If q < 0 Then Throw New FormatException("closing quote missing")
                valueText = text.Substring(pos + 1, q - pos - 1)
                pos = q + 1
            Else
                stopAt = FindEnd(text, pos)
                valueText = text.Substring(pos, stopAt - pos).Trim
                pos = stopAt
            End If
        End If
        Return FromText(typeName, valueText)
    End Function

    Private Shared Function FindEnd(text As String, pos As Integer) As Integer
        Dim i As Integer = pos
        While i < text.Length AndAlso text(i) <> ","c AndAlso text(i) <> "}"c AndAlso text(i) <> "]"c
            i += 1
        End While
        Return i
    End Function

    ''' <summary>Builds a simple value from its type name and text.</summary>
    Public Shared Function FromText(typeName As String, text As String) As CosemValue
        Dim tag As Byte
        If Not Names.TryGetValue(typeName, tag) Then Throw New FormatException("unknown type: " & typeName)
        Dim v As New CosemValue With {.Tag = tag}
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Select Case typeName.ToLowerInvariant
            Case "null"
            Case "bool"
                v.Raw = New Byte() {If(text = "1" OrElse text.Equals("true", StringComparison.OrdinalIgnoreCase), CByte(1), CByte(0))}
            Case "bits"
                v.BitCount = text.Length
                Dim r((text.Length + 7) \ 8 - 1) As Byte
                For i As Integer = 0 To text.Length - 1
                    If text(i) = "1"c Then r(i \ 8) = r(i \ 8) Or CByte(&H80 >> (i Mod 8))
                Next
                v.Raw = r
            Case "int8", "int16", "int32", "int64"
                v.Raw = BigEndian(Long.Parse(text, NumberStyles.Integer, inv), FixedSize(tag))
            Case "uint8", "uint16", "uint32", "enum", "bcd"
                ' A "bcd" value is written as a plain binary byte by BigEndian, so "bcd:12" gives
                ' 0x0C. The COSEM bcd type would hold the packed decimal digits 0x12 instead.
                v.Raw = BigEndian(Long.Parse(text, NumberStyles.Integer, inv), FixedSize(tag))
            Case "uint64"
                Dim u As ULong = ULong.Parse(text, NumberStyles.Integer, inv)
                v.Raw = BigEndian(CLng(u And &H7FFFFFFFFFFFFFFFUL) Or If(u > Long.MaxValue, Long.MinValue, 0L), 8)
            Case "float32"
                v.Raw = HostOrder(BitConverter.GetBytes(Single.Parse(text, NumberStyles.Float, inv)))
            Case "float64"
                v.Raw = HostOrder(BitConverter.GetBytes(Double.Parse(text, NumberStyles.Float, inv)))
            Case "octets"
                v.Kind = "octets"
                v.Raw = ParseHex(text)
            Case "ascii"
                v.Kind = "ascii"
                v.Raw = Encoding.ASCII.GetBytes(text)
            Case "obis"
                v.Kind = "obis"
                v.Raw = ParseObis(text)
            Case "dt", "datetime"
                v.Kind = "dt"
                If text.Equals("now", StringComparison.OrdinalIgnoreCase) Then
                    v.IsNow = True
                    v.Raw = EncodeDateTime(DateTime.Now)
                Else
                    v.Raw = EncodeDateTime(DateTime.ParseExact(text, New String() {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd"}, inv, DateTimeStyles.None))
                End If
            Case "date"
                Dim d As DateTime = DateTime.ParseExact(text, "yyyy-MM-dd", inv)
                v.Raw = Slice(EncodeDateTime(d), 0, 5)
            Case "time"
                Dim t As DateTime = DateTime.ParseExact(text, New String() {"HH:mm:ss", "HH:mm"}, inv, DateTimeStyles.None)
                v.Raw = Slice(EncodeDateTime(t), 5, 4)
            Case "string"
                v.Raw = Encoding.ASCII.GetBytes(text)
            Case "utf8"
                v.Raw = Encoding.UTF8.GetBytes(text)
        End Select
        Return v
    End Function

    ''' <summary>A new value of the same type as this one, from text (a write through IEC or ValueOf's text form).</summary>
    Public Function WithText(text As String) As CosemValue
        Return FromText(TypeName(), text)
    End Function

    Public Function TypeName() As String
        If Tag = TagOctetString Then Return If(Kind = "", "octets", Kind)
        For Each p As KeyValuePair(Of String, Byte) In Names
            If p.Value = Tag AndAlso p.Key <> "obis" AndAlso p.Key <> "dt" AndAlso p.Key <> "ascii" Then Return p.Key
        Next
        Return "null"
    End Function

    Public Shared Function ParseObis(text As String) As Byte()
        Dim parts As String() = text.Trim.Split("."c, "-"c, ":"c, "*"c)
        If parts.Length <> 6 Then Throw New FormatException("logical name of 6 numbers expected: " & text)
        Dim r(5) As Byte
        For i As Integer = 0 To 5
            r(i) = Byte.Parse(parts(i), CultureInfo.InvariantCulture)
        Next
        Return r
    End Function

    Public Shared Function ObisText(raw As Byte()) As String
        Return String.Join(".", Array.ConvertAll(raw, Function(b) b.ToString(CultureInfo.InvariantCulture)))
    End Function

    Public Shared Function ParseHex(text As String) As Byte()
        Dim digits As String = text.Replace(" ", "").Replace("-", "")
        If digits.Length Mod 2 <> 0 Then Throw New FormatException("even number of hex digits expected: " & text)
        Dim r(digits.Length \ 2 - 1) As Byte
        For i As Integer = 0 To r.Length - 1
            r(i) = Byte.Parse(digits.Substring(i * 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
        Next
        Return r
    End Function

    ''' <summary>The value as text: the number, string, date-time or hex of a simple value; composites in data-file syntax.</summary>
    Public Function ToText() As String
        Dim r As Byte() = If(IsNow, EncodeDateTime(DateTime.Now), Raw)
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Select Case Tag
            Case TagArray, TagStructure
                Dim parts As New List(Of String)
                For Each i As CosemValue In Items
                    parts.Add(i.ToSyntax)
                Next
                Return If(Tag = TagStructure, "{", "[") & String.Join(", ", parts.ToArray) & If(Tag = TagStructure, "}", "]")
            Case TagNull
                Return ""
            Case TagBoolean
                Return If(r(0) <> 0, "true", "false")
            Case TagBitString
                Dim sb As New StringBuilder
                For i As Integer = 0 To BitCount - 1
                    sb.Append(If((r(i \ 8) And (&H80 >> (i Mod 8))) <> 0, "1"c, "0"c))
                Next
                Return sb.ToString
            Case TagUInt64
                Dim u As ULong = 0
                For Each b As Byte In r
                    u = u * 256UL + b
                Next
                Return u.ToString(inv)
            Case TagFloat32
                Return BitConverter.ToSingle(HostOrder(r), 0).ToString("R", inv)
            Case TagFloat64
                Return BitConverter.ToDouble(HostOrder(r), 0).ToString("R", inv)
            Case TagOctetString
                If Kind = "dt" AndAlso r.Length = 12 Then Return DecodeDateTime(r).ToString("yyyy-MM-dd HH:mm:ss", inv)
                If Kind = "obis" AndAlso r.Length = 6 Then Return ObisText(r)
                If Kind = "ascii" Then Return Encoding.ASCII.GetString(r)
                Return BitConverter.ToString(r).Replace("-", "")
            Case TagDateTime
                Return DecodeDateTime(r).ToString("yyyy-MM-dd HH:mm:ss", inv)
            Case TagDate
                Return (r(0) * 256 + r(1)).ToString("0000", inv) & "-" & r(2).ToString("00", inv) & "-" & r(3).ToString("00", inv)
            Case TagTime
                Return r(0).ToString("00", inv) & ":" & r(1).ToString("00", inv) & ":" & r(2).ToString("00", inv)
            Case TagVisibleString
                Return Encoding.ASCII.GetString(r)
            Case TagUtf8String
                Return Encoding.UTF8.GetString(r)
            Case Else
                Return CLng(AsNumber().Value).ToString(inv)
        End Select
    End Function

    ''' <summary>The value in data-file syntax (type:value).</summary>
    Public Function ToSyntax() As String
        If IsComposite Then Return ToText()
        If Tag = TagNull Then Return "null"
        Dim t As String = ToText()
        If t.IndexOfAny(New Char() {","c, "}"c, "]"c}) >= 0 Then t = """" & t & """"
        Return TypeName() & ":" & If(IsNow, "now", t)
    End Function
#End Region
End Class
