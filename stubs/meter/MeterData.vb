' Stand-in for a real meter: the meter's data, read from the data file whose
' format is described at the top of meter.txt.

Imports System.Globalization
Imports System.IO

''' <summary>One IEC 62056-21 register: address(value*unit)(qualifier).</summary>
Friend NotInheritable Class IecRegister
    Public Address As String
    Public Value As String
    Public Unit As String = ""
    Public Qualifier As String = ""
    ''' <summary>False for the programming-mode only addresses ("prog" lines).</summary>
    Public InReadout As Boolean

    ''' <summary>The data line of the readout, e.g. 1.8.0(001234.567*kWh).</summary>
    Public Function ReadoutLine() As String
        Dim s As String = Address & "(" & Value & If(Unit = "", "", "*" & Unit) & ")"
        If Qualifier <> "" Then s &= "(" & Qualifier & ")"
        Return s
    End Function
End Class

''' <summary>One attribute of a COSEM object.</summary>
Friend NotInheritable Class CosemAttribute
    Public Value As CosemValue
    Public Writable As Boolean
End Class

''' <summary>One COSEM object: class, version, logical name, short name (base name) and attributes.</summary>
Friend NotInheritable Class CosemObject
    Public ClassId As Integer
    Public Version As Integer
    Public LogicalName As Byte()
    Public ShortName As Integer
    Public ReadOnly Attributes As New SortedDictionary(Of Integer, CosemAttribute)
    ''' <summary>The attribute whose array takes the following "item" lines.</summary>
    Public LastAttribute As Integer

    Public ReadOnly Property ObisText As String
        Get
            Return CosemValue.ObisText(LogicalName)
        End Get
    End Property

    ''' <summary>Attribute value; attribute 1 is always the logical name. Nothing when the attribute does not exist.</summary>
    Public Function GetAttribute(id As Integer) As CosemValue
        If id = 1 Then Return CosemValue.OctetString(LogicalName, "obis")
        Dim a As CosemAttribute = Nothing
        If Attributes.TryGetValue(id, a) Then Return a.Value
        ' A profile generic counts its own entries when the file does not give them.
        If ClassId = 7 AndAlso id = 7 AndAlso Attributes.ContainsKey(2) Then Return CosemValue.UInt32Value(Attributes(2).Value.Items.Count)
        Return Nothing
    End Function
End Class

''' <summary>The meter's data, loaded from the data file.</summary>
Friend NotInheritable Class MeterData
    ''' <summary>Identification after '/': 3 letters of manufacturer, baud character, identification.</summary>
    Public IecIdentification As String = "XXX5StandIn"
    ''' <summary>Device address of the sign-on (/?address!); empty: the meter answers any sign-on.</summary>
    Public IecAddress As String = ""
    ''' <summary>Password that P1 must carry; empty: any password is taken.</summary>
    Public IecPassword As String = ""
    ''' <summary>Operand of the P0 password prompt.</summary>
    Public IecSeed As String = ""
    ''' <summary>Milliseconds the meter waits for the option select before it sends the readout (mode A/B HHUs); 0 waits for ever.</summary>
    Public IecAckWait As Integer = 2000
    Public ReadOnly IecRegisters As New List(Of IecRegister)
    ''' <summary>Low-level-security password of the DLMS association; empty: any password is taken.</summary>
    Public DlmsPassword As String = ""
    ''' <summary>Largest GET answer (encoded Data, bytes) sent in one piece; longer ones go out as data blocks.</summary>
    Public BlockSize As Integer = 128
    ''' <summary>Largest HDLC information field the meter sends or receives (negotiated down by SNRM).</summary>
    Public MaxInfoLength As Integer = 128
    Public ReadOnly Objects As New List(Of CosemObject)

    Public Shared Function Load(path As String) As MeterData
        Dim d As New MeterData
        Dim current As CosemObject = Nothing
        Dim lineNo As Integer = 0
        For Each rawLine As String In File.ReadAllLines(path)
            lineNo += 1
            Dim line As String = rawLine.Trim
            If line = "" OrElse line.StartsWith("#") Then Continue For
            Dim keyEnd As Integer = line.IndexOfAny(New Char() {" "c, ControlChars.Tab})
            Dim key As String = If(keyEnd < 0, line, line.Substring(0, keyEnd)).ToLowerInvariant
            Dim rest As String = If(keyEnd < 0, "", line.Substring(keyEnd + 1).Trim)
            Try
                Select Case key
                    Case "iec.identification" : d.IecIdentification = rest
                    Case "iec.address" : d.IecAddress = rest
                    Case "iec.password" : d.IecPassword = rest
                    Case "iec.seed" : d.IecSeed = rest
                    Case "iec.ackwait" : d.IecAckWait = Integer.Parse(rest, CultureInfo.InvariantCulture)
                    Case "iec", "prog"
                        d.IecRegisters.Add(ParseRegister(rest, key = "iec"))
                    Case "dlms.password" : d.DlmsPassword = rest
                    Case "dlms.blocksize" : d.BlockSize = Math.Max(16, Integer.Parse(rest, CultureInfo.InvariantCulture))
                    Case "hdlc.maxinfo" : d.MaxInfoLength = Math.Max(32, Integer.Parse(rest, CultureInfo.InvariantCulture))
                    Case "object"
                        Dim p As String() = rest.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                        current = New CosemObject With {
                            .ClassId = Integer.Parse(p(0), CultureInfo.InvariantCulture),
                            .Version = Integer.Parse(p(1), CultureInfo.InvariantCulture),
                            .LogicalName = CosemValue.ParseObis(p(2)),
                            .ShortName = Convert.ToInt32(p(3).Replace("0x", ""), 16)}
                        d.Objects.Add(current)
                    Case "attr"
                        If current Is Nothing Then Throw New FormatException("attr before any object")
                        Dim sp As Integer = rest.IndexOf(" "c)
                        Dim id As Integer = Integer.Parse(rest.Substring(0, sp), CultureInfo.InvariantCulture)
                        Dim valueText As String = rest.Substring(sp + 1).Trim
                        Dim writable As Boolean = False
                        If valueText.StartsWith("rw ") Then
                            writable = True
                            valueText = valueText.Substring(3).Trim
                        End If
                        current.Attributes(id) = New CosemAttribute With {.Value = CosemValue.Parse(valueText), .Writable = writable}
                        current.LastAttribute = id
                    Case "item"
                        If current Is Nothing OrElse current.LastAttribute = 0 Then Throw New FormatException("item before any attr")
                        Dim target As CosemValue = current.Attributes(current.LastAttribute).Value
                        If target.Tag <> CosemValue.TagArray Then Throw New FormatException("item after an attr that is not an array")
                        target.Items.Add(CosemValue.Parse(rest))
                    Case Else
                        Throw New FormatException("unknown key " & key)
                End Select
            Catch ex As Exception
                Throw New FormatException(path & ":" & lineNo.ToString & ": " & ex.Message, ex)
            End Try
        Next
        Return d
    End Function

    ''' <summary>"address value[*unit] [(qualifier)]".</summary>
    Private Shared Function ParseRegister(text As String, inReadout As Boolean) As IecRegister
        Dim p As String() = text.Split(New Char() {" "c, ControlChars.Tab}, 3, StringSplitOptions.RemoveEmptyEntries)
        Dim r As New IecRegister With {.Address = p(0), .InReadout = inReadout}
        Dim v As String = If(p.Length > 1, p(1), "")
        Dim star As Integer = v.IndexOf("*"c)
        If star >= 0 Then
            r.Unit = v.Substring(star + 1)
            v = v.Substring(0, star)
        End If
        r.Value = v
        If p.Length > 2 Then r.Qualifier = p(2).Trim.TrimStart("("c).TrimEnd(")"c)
        Return r
    End Function

    Public Function FindRegister(address As String) As IecRegister
        For Each r As IecRegister In IecRegisters
            If String.Equals(r.Address, address, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    Public Function FindObject(classId As Integer, logicalName As Byte()) As CosemObject
        For Each o As CosemObject In Objects
            If (classId < 0 OrElse o.ClassId = classId) AndAlso SameBytes(o.LogicalName, logicalName) Then Return o
        Next
        Return Nothing
    End Function

    ''' <summary>The object and attribute a short name (variable name) addresses: base name + 8 * (attribute - 1).</summary>
    Public Function FindByShortName(name As Integer, ByRef attribute As Integer) As CosemObject
        ' The object with the highest base name not above the name; the name must fall on an attribute.
        Dim best As CosemObject = Nothing
        For Each o As CosemObject In Objects
            If o.ShortName <= name AndAlso (best Is Nothing OrElse o.ShortName > best.ShortName) Then best = o
        Next
        If best Is Nothing OrElse (name - best.ShortName) Mod 8 <> 0 OrElse name - best.ShortName >= 8 * 32 Then Return Nothing
        attribute = (name - best.ShortName) \ 8 + 1
        Return best
    End Function

    Public Shared Function SameBytes(a As Byte(), b As Byte()) As Boolean
        If a Is Nothing OrElse b Is Nothing OrElse a.Length <> b.Length Then Return False
        For i As Integer = 0 To a.Length - 1
            If a(i) <> b(i) Then Return False
        Next
        Return True
    End Function
End Class
