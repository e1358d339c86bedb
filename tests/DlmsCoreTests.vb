Imports Landador
Imports Landador.Driver.Cosem
Imports CData = Landador.Driver.Cosem.Data
Imports DT = Landador.Driver.Cosem.Data.DataType

''' <summary>
''' The DLMS/COSEM protocol core: APDUs built and read through the program's own
''' classes, as AssociationClient joins them, checked against the encodings of the DLMS Green
''' Book (DLMS UA 1000-2) / IEC 62056-5-3 and -53.
''' </summary>
Public Class DlmsCoreTests

    ''' <summary>
    ''' Splits on spaces and drops empty pieces, so doubled spaces do no harm, then reads each piece
    ''' as one base-16 byte; a piece above FF or with a non-hex character throws.
    ''' </summary>
    Private Shared Function Hex(ByVal text As String) As List(Of Byte)
        Return New List(Of Byte)(Array.ConvertAll(text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries), Function(s) Convert.ToByte(s, 16)))
    End Function

    ''' <summary>
    ''' Writes each byte as two upper-case hex digits joined by single spaces, the same form Hex
    ''' reads, so expected strings compare directly.
    ''' </summary>
    Private Shared Function ToHex(ByVal bytes As IEnumerable(Of Byte)) As String
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function

    ''' <summary>
    ''' Several tests share this descriptor: the Clock object's time attribute, logical name
    ''' 0.0.1.0.0.255, attribute 2.
    ''' </summary>
    Private Shared Function ClockTime() As AttributeDescriptor
        Dim ln As New OctetString
        ln.ValueString = "0.0.1.0.0.255"
        Return New AttributeDescriptor(ln, Driver.CosemIC.ClassID.Clock, 2)
    End Function

#Region "ACSE"
    <Fact>
    Public Sub AarqLnWithoutSecurityHasTheStandardBytes()
        ' As AssociationClient.Associate builds it for LN without security.
        Dim aarq As New AssociationRequest
        Dim conf As New Conformance(24)
        ' SetDefaultValue picks the conformance bits for LN referencing; the expected bytes below
        ' show which ones.
        conf.SetDefaultValue(ReferencingType.LN)
        aarq.GetInitiateRequest().SetProposedConformance(conf)
        aarq.GetApplicationContextName().Value = BerObjectIdentifier.ObjectIdentifierValue.LN

        ' Context LN_no_ciphering 2.16.756.5.8.1.1; xDLMS InitiateRequest version 6, conformance
        ' {block-transfer-with-get/set, get, set, selective-access, action}, max PDU size 0.
        Assert.Equal("60 1D A1 09 06 07 60 85 74 05 08 01 01 BE 10 04 0E 01 00 00 00 06 5F 1F 04 00 00 18 1D 00 00",
                     ToHex(aarq.ToBytes()))
        ' Read back, the request keeps its type.
        Assert.Equal(Pdu.PduType.AssociationRequest, Pdu.Decode(aarq.ToBytes()).GetPduType())
    End Sub

    <Fact>
    Public Sub AarqSnWithLowLevelPasswordHasTheStandardBytes()
        Dim aarq As New AssociationRequest
        aarq.SetAuthenticationIdentifier(New AuthenticationIdentifier(AuthenticationType.LOW_SECURITY))
        ' The password is given as text, and its bytes go out as 31 through 38, the ASCII codes of
        ' the digits 1 to 8.
        aarq.SetCallingAuthenticationValue(New AuthenticationValue("12345678"))
        aarq.SetSenderAcseRequirements(New SingleBitString)
        ' Only the first bit of the sender ACSE requirements is set, which is the authentication
        ' requirement the expected bytes carry.
        aarq.GetSenderAcseRequirements().SetFirstBit(True)
        Dim conf As New Conformance(24)
        conf.SetDefaultValue(ReferencingType.SN)
        aarq.GetInitiateRequest().SetProposedConformance(conf)
        aarq.GetApplicationContextName().Value = BerObjectIdentifier.ObjectIdentifierValue.SN

        ' SN_no_ciphering 2.16.756.5.8.1.2, ACSE requirements {authentication}, mechanism
        ' COSEM_lowlevel_security 2.16.756.5.8.2.1, calling-authentication-value "12345678",
        ' conformance {read, write, parameterized-access}.
        Assert.Equal("60 36 A1 09 06 07 60 85 74 05 08 01 02 8A 02 07 80 8B 07 60 85 74 05 08 02 01 " &
                     "AC 0A 80 08 31 32 33 34 35 36 37 38 " &
                     "BE 10 04 0E 01 00 00 00 06 5F 1F 04 00 18 00 20 00 00",
                     ToHex(aarq.ToBytes()))
        ' The password read back from the request is shown in hexadecimal.
        Assert.Equal("31-32-33-34-35-36-37-38", aarq.GetCallingAuthenticationValue().ValueString)
    End Sub

    <Fact>
    Public Sub AareAcceptedIsDecodedWithConformanceAndMaxPduSize()
        ' The max receive PDU size is carried in the bytes 01 F4, that is 1 * 256 + 244 = 500, and
        ' the VAA name in 00 07.
        Dim aare = Pdu.Decode(Hex("61 29 A1 09 06 07 60 85 74 05 08 01 01 A2 03 02 01 00 A3 05 A1 03 02 01 00 " &
                                  "BE 10 04 0E 08 00 06 5F 1F 04 00 00 50 1F 01 F4 00 07"))
        Dim resp = Assert.IsType(Of AssociationResponsePdu)(aare)
        Assert.Equal(AssociationResult.AssociationResultValues.Accepted, resp.GetAssociationResult().ResultCode())
        Dim ini As InitiateResponsePdu = resp.GetInitiateResponse()
        Assert.Equal(500, CInt(ini.GetMaxReceivePduSize().Value))
        Assert.Equal(6, CInt(ini.GetDlmsVersion().Value))
        Dim conf As Conformance = ini.GetConformance()
        ' Conformance exposes one Boolean per service: get, set, selective access and action are
        ' set in this response and read is not.
        Assert.True(conf.BitGet AndAlso conf.BitSet AndAlso conf.BitSelectiveAccess AndAlso conf.BitAction)
        Assert.False(conf.BitRead)
        Assert.Equal(7, CInt(ini.GetVaaName().Value))
        Assert.False(String.IsNullOrEmpty(resp.ToString()))
    End Sub

    <Fact>
    Public Sub AareRejectedCarriesTheInitiateError()
        ' Rejected-permanent, ACSE user "no reason given", xDLMS initiateError dlms-version-too-low.
        Dim aare = Pdu.Decode(Hex("61 1F A1 09 06 07 60 85 74 05 08 01 01 A2 03 02 01 01 A3 05 A1 03 02 01 00 " &
                                  "BE 06 04 04 0E 01 06 01"))
        Dim resp = Assert.IsType(Of AssociationResponsePdu)(aare)
        Assert.Equal(AssociationResult.AssociationResultValues.RejectedPermanent, resp.GetAssociationResult().ResultCode())
        ' A rejected association carries no initiate response; the confirmed service error takes
        ' its place, so a caller checks for Nothing before reading either.
        Assert.Null(resp.GetInitiateResponse())
        Dim err As ConfirmedServiceError = resp.GetConfirmedServiceError()
        Assert.NotNull(err)
        Assert.Equal(ConfirmedServiceError.ServiceErrorValues.Initiate, err.GetServiceError())
    End Sub

    <Fact>
    Public Sub ReleaseRequestIsNormal()
        Dim rlrq As New ReleaseRequest
        rlrq.SetReason(New ReleaseRequestValues)
        rlrq.GetReason().SetReasonValue(ReleaseRequestValues.ReleaseRequestReasonValues.Normal)
        ' The normal reason is written as the value 00 after the 80 01 tag and length.
        Assert.Equal("62 03 80 01 00", ToHex(rlrq.ToBytes()))
        ' Decoding a 63 tag gives a ReleaseResponse, the answer to the request built above.
        Assert.IsType(Of ReleaseResponse)(Pdu.Decode(Hex("63 03 80 01 00")))
    End Sub
#End Region

#Region "GET / READ"
    <Fact>
    Public Sub GetRequestNormalForTheClockTime()
        Dim getNormal As New GetRequestNormal
        ' Id 1 with the confirmed flag packs into the single byte 41, that is 0x40 + 1, as the
        ' expected bytes show.
        getNormal.SetInvokeId(New InvokeIdAndPriority(1, True, False))
        getNormal.SetTargetAttribute(ClockTime())
        Dim req As New GetRequestPdu
        req.SetRequestType(GetTypeEnum.Normal)
        req.SetSubRequest(getNormal)
        ' Invoke-id 1, confirmed, normal priority; class 8, 0.0.1.0.0.255, attribute 2, no selection.
        Assert.Equal("C0 01 41 00 08 00 00 01 00 00 FF 02 00", ToHex(req.ToBytes()))
        ' Read back and written again, with an attribute id of 128 or more as well.
        Assert.Equal("C0 01 41 00 08 00 00 01 00 00 FF 82 00", ToHex(Pdu.Decode(Hex("C0 01 41 00 08 00 00 01 00 00 FF 82 00")).ToBytes()))
    End Sub

    <Fact>
    Public Sub GetRequestWithListEncodesEveryDescriptor()
        Dim ln As New OctetString
        ln.ValueString = "1.1.1.8.0.255"
        Dim getWithList As New GetRequestWithList
        getWithList.SetInvokeId(New InvokeIdAndPriority(1, True, False))
        getWithList.SetAttributes(New EntryCollection)
        ' Each access is written as its descriptor followed by 00 for no selective access, after a
        ' count byte of 02 for the two entries.
        getWithList.GetAttributes().GetEntries().Add(New AttributeAccess(ClockTime()))
        getWithList.GetAttributes().GetEntries().Add(New AttributeAccess(New AttributeDescriptor(ln, Driver.CosemIC.ClassID.Register, 2)))
        Dim req As New GetRequestPdu
        req.SetRequestType(GetTypeEnum.WithList)
        req.SetSubRequest(getWithList)
        Assert.Equal("C0 03 41 02 00 08 00 00 01 00 00 FF 02 00 00 03 01 01 01 08 00 FF 02 00", ToHex(req.ToBytes()))
    End Sub

    <Fact>
    Public Sub GetResponseNormalStructureIsDecodedIntoValues()
        ' {long-unsigned 5, octet-string 1.0.1.8.0.255, date-time 2022-12-16 10:30:00}
        Dim resp = Assert.IsType(Of GetResponse)(Pdu.Decode(Hex(
            "C4 01 41 00 02 03 12 00 05 09 06 01 00 01 08 00 FF 19 07 E6 0C 10 05 0A 1E 00 FF 80 00 00")))
        Assert.Equal(GetTypeEnum.Normal, resp.GetSelector())
        ' The payload is cast to the normal form because the selector says Normal; a block or list
        ' payload would fail this cast.
        Dim result As GetDataResultPdu = CType(resp.GetPayload(), GetResponseNormalPdu).Result()
        Assert.Equal(GetDataResultPdu.GetDataResultType.Data, result.ResultKind())
        Dim d As CData = result.DataValue()
        Assert.Equal(DT.SequenceStructure, d.Type)
        Assert.IsType(Of SequenceStructure)(d.Value)
        ' The cast to SequenceArray succeeds on a structure, so a SequenceStructure is a
        ' SequenceArray and shares its Elements list.
        Dim items = CType(d.Value, SequenceArray).Elements
        Assert.Equal(3, items.Count)
        Assert.Equal(CUShort(5), CType(items(0).Value, TypeUnsigned16).Value)
        ' ToStringDec writes the logical name in the A-B:C.D.E*F form, here 1-0:1.8.0*255.
        Assert.Equal("1-0:1.8.0*255", CType(items(1).Value, OctetString).ToStringDec())
        Assert.Equal(DT.TypeDateTime, items(2).Type)
        ' The date-time reads year 0x07E6 = 2022, month 0x0C = 12, day 0x10 = 16, then 0x0A = 10
        ' hours and 0x1E = 30 minutes.
        Assert.Equal(New Date(2022, 12, 16, 10, 30, 0), CType(items(2).Value, TypeDateTime).Value)
        ' Encoding the value again gives the same bytes.
        Assert.Equal("02 03 12 00 05 09 06 01 00 01 08 00 FF 19 07 E6 0C 10 05 0A 1E 00 FF 80 00 00", ToHex(d.Bytes))
    End Sub

    <Fact>
    Public Sub GetResponseDataBlocksJoinIntoOneValue()
        ' An array of two double-long-unsigned split over two blocks, joined as DataArrived does.
        Dim joined As New List(Of Byte)
        Dim first = CType(CType(Pdu.Decode(Hex("C4 02 41 00 00 00 00 01 00 06 01 02 06 00 00 00")), GetResponse).GetPayload(), GetResponseDataBlockPdu)
        ' The first block says more blocks follow and carries block number 1; its raw data alone
        ' is not a complete value.
        Assert.False(first.DataBlock().GetLastBlock().Value)
        Assert.Equal(1UI, first.DataBlock().GetBlockNumber().Value)
        ' Only the raw data of each block is appended, in arrival order, and the block headers
        ' stay out of the joined bytes.
        joined.AddRange(first.DataBlock().GetBlockResult().GetRawData().Value)
        Dim last = CType(CType(Pdu.Decode(Hex("C4 02 41 01 00 00 00 02 00 06 01 06 00 00 00 02")), GetResponse).GetPayload(), GetResponseDataBlockPdu)
        Assert.True(last.DataBlock().GetLastBlock().Value)
        joined.AddRange(last.DataBlock().GetBlockResult().GetRawData().Value)
        ' Decoding starts only after the last block, from all the joined bytes.
        Dim full As New CData(joined)
        ' GetValue on an array returns an Object() of its element values, here the UInteger values
        ' 1 and 2.
        Assert.Equal(New Object() {1UI, 2UI}, CType(full.Value.GetValue(), Object()))
    End Sub

    <Fact>
    Public Sub GetResponseWithListReportsEachAccessResult()
        Dim resp = CType(Pdu.Decode(Hex("C4 03 41 02 00 11 07 01 04")), GetResponse)
        ' The with-list payload holds one result per requested attribute, in request order, and
        ' each result holds either data or an access result.
        Dim entries = CType(resp.GetPayload(), GetResponseWithListPdu).GetPayload().GetEntries()
        Assert.Equal(2, entries.Count)
        Assert.Equal(CByte(7), CType(entries(0).DataValue().Value, TypeUnsigned8).Value)
        ' ResultKind tells which of the two an entry holds, so branch on it before reading
        ' DataValue or AccessResult.
        Assert.Equal(GetDataResultPdu.GetDataResultType.DataAccessResult, entries(1).ResultKind())
        Assert.Equal(DataAccessResult.DataAccessResultValues.ObjectUndefined, entries(1).AccessResult().Value)
    End Sub

    <Fact>
    Public Sub SnReadRequestAndResponse()
        Dim sn As New ObjectName
        ' The short name &HFC08 is written big-endian as FC 08 after the variable-name choice
        ' byte.
        sn.Value = &HFC08US
        Dim rq As New ReadRequest
        rq.GetAccessRequests().Add(New AccessRequest(sn))
        ' variable-name choice 2, base name FC08
        Assert.Equal("05 01 02 FC 08", ToHex(rq.ToBytes()))

        Dim rs = Assert.IsType(Of ReadResponse)(Pdu.Decode(Hex("0C 02 00 0A 03 41 42 43 01 03")))
        Dim items = rs.GetResultItems()
        ' Read results come back in request order: the first holds data, the second an access
        ' result.
        Assert.Equal("ABC", CType(items(0).DataValue().Value, VisibleString).ValueString)
        Assert.Equal(DataAccessResult.DataAccessResultValues.ReadWriteDenied, items(1).AccessResult().Value)
    End Sub

    <Fact>
    Public Sub SetRequestNormalAndItsResponse()
        Dim ln As New OctetString
        ln.ValueString = "1.0.1.8.0.255"
        Dim value As New CData
        ' The value 5 as a 32-bit unsigned number is written as 06 00 00 00 05, the type byte
        ' followed by four big-endian bytes.
        value.Value = New TypeUnsigned32 With {.Value = 5}
        Dim normal As New NormalSetRequest
        normal.SetInvokeIdAndPriority(New InvokeIdAndPriority(1, True, False))
        normal.SetAttributeDescriptor(New AttributeDescriptor(ln, Driver.CosemIC.ClassID.Register, 2))
        normal.SetData(value)
        Dim req As New SetRequestPdu
        req.SetSetType(SetTypeEnum.Normal)
        req.SetSubPdu(normal)
        Assert.Equal("C1 01 41 00 03 01 00 01 08 00 FF 02 00 06 00 00 00 05", ToHex(req.ToBytes()))

        ' A normal set response ends with one result byte: 00 gives Success and 03 gives
        ' ReadWriteDenied.
        Dim ok = Assert.IsType(Of SetResponsePdu)(Pdu.Decode(Hex("C5 01 41 00")))
        Assert.Equal(DataAccessResult.DataAccessResultValues.Success, CType(ok.GetSubPdu(), NormalSetResponse).GetResult().Value)
        Dim denied = CType(Pdu.Decode(Hex("C5 01 41 03")), SetResponsePdu)
        Assert.Equal(DataAccessResult.DataAccessResultValues.ReadWriteDenied, CType(denied.GetSubPdu(), NormalSetResponse).GetResult().Value)
        ' A with-list request of no entries gives its text, with no failure shown in it.
        Assert.DoesNotContain("<", Pdu.Decode(Hex("C1 04 41 00 00")).ToString())
    End Sub

    <Fact>
    Public Sub ExceptionResponseIsDecoded()
        ' After the D8 tag an exception response carries two one-byte codes: the state error
        ' first, then the service error.
        Dim ex = Assert.IsType(Of ExceptionResponsePdu)(Pdu.Decode(Hex("D8 01 02")))
        Assert.Equal(ExceptionResponsePdu.ExceptionStateErrorValues.ServiceNotAllowed, ex.StateError())
        Assert.Equal(ExceptionResponsePdu.ExceptionServiceErrorValues.ServiceNotSupported, ex.ServiceError())
        Assert.False(String.IsNullOrEmpty(ex.ToString()))
    End Sub

    <Theory>
    <InlineData("61 1F A1 09 06 07 60 85 74 05 08 01 01 A2 03 02 01 01 A3 05 A1 03 02 01 00 BE 06 04 04 0E 01 06 01")>
    <InlineData("C4 01 41 00 02 03 12 00 05 09 06 01 00 01 08 00 FF 19 07 E6 0C 10 05 0A 1E 00 FF 80 00 00")>
    <InlineData("C4 02 41 00 00 00 00 01 00 06 01 02 06 00 00 00")>
    <InlineData("C4 03 41 02 00 11 07 01 04")>
    <InlineData("0C 02 00 0A 03 41 42 43 01 03")>
    <InlineData("C5 01 41 03")>
    <InlineData("63 03 80 01 00")>
    Public Sub ReceivedApdusGiveTheirLogText(ByVal apdu As String)
        ' AssociationClient logs every received APDU's text before it handles it.
        Assert.False(String.IsNullOrEmpty(Pdu.Decode(Hex(apdu)).ToString()))
    End Sub

    <Fact>
    Public Sub UnknownApduOrDataTagThrowsPduException()
        ' FE is no known APDU tag and 1C no known data tag, and both must end in PduException
        ' rather than some other exception.
        Assert.Throws(Of PduException)(Function() Pdu.Decode(Hex("FE 00")))
        Assert.Throws(Of PduException)(Function() New CData(Hex("1C 00")))
        ' An octet string longer than the bytes left.
        Assert.Throws(Of PduException)(Function() New OctetString(Hex("05 01 02")))
    End Sub
#End Region

#Region "A-XDR values"
    <Theory>
    <InlineData(127, "7F")>
    <InlineData(128, "81 80")>
    <InlineData(256, "82 01 00")>
    Public Sub AxdrLengthLongFormsRoundTrip(ByVal length As Integer, ByVal wire As String)
        ' Lengths up to 127 take one byte; longer ones start with 0x80 plus the count of length
        ' bytes that follow, big-endian, so 128 is 81 80 and 256 is 82 01 00.
        Assert.Equal(wire, ToHex(TextFormatter.EncodeLength(length)))
        Dim bytes = Hex(wire & " AA")
        ' ReadLength removes the length bytes from the list it is given, which is why only AA
        ' remains.
        Assert.Equal(length, TextFormatter.ReadLength(bytes))
        Assert.Equal("AA", ToHex(bytes))
    End Sub

    <Fact>
    Public Sub LongOctetStringUsesTheLongLengthForm()
        Dim os As New OctetString
        os.Value = Enumerable.Repeat(CByte(&H55), 200).ToArray()
        Dim d As New CData
        d.Value = os
        Dim wire = d.Bytes
        ' 200 is above 127, so the length after the 09 tag takes the long form 81 C8, where 0xC8 =
        ' 200.
        Assert.Equal("09 81 C8 55", ToHex(wire.Take(4)))
        Dim back As New CData(New List(Of Byte)(wire))
        Assert.Equal(200, CType(back.Value, OctetString).Value.Length)
    End Sub

    <Fact>
    Public Sub ArrayAndSignedValuesRoundTrip()
        Dim arr As New SequenceArray
        Dim i16 As New TypeInteger16 With {.Value = -2}
        Dim i8 As New TypeInteger8 With {.Value = -3}
        Dim e1 As New CData : e1.Value = i16
        Dim e2 As New CData : e2.Value = i8
        arr.Elements.Add(e1)
        arr.Elements.Add(e2)
        Dim d As New CData
        d.Value = arr
        ' 01 02 opens an array of two, then -2 as a 16-bit value is FF FE and -3 as an 8-bit value
        ' is FD, in two's complement.
        Assert.Equal("01 02 10 FF FE 0F FD", ToHex(d.Bytes))
        Dim back As New CData(Hex("01 02 10 FF FE 0F FD"))
        ' Decoding keeps each element's width: a Short for the 16-bit value and an SByte for the
        ' 8-bit one.
        Assert.Equal(New Object() {CShort(-2), CSByte(-3)}, CType(back.Value.GetValue(), Object()))
    End Sub

    <Fact>
    Public Sub BitStringLengthCountsBits()
        ' bit-string of 10 bits 1000000001: the length is the number of bits.
        Dim d As New CData(Hex("04 0A 80 40"))
        ' Ten bits need two bytes: 1000 0000 is 80, and 01 padded with six zeros is 0100 0000,
        ' that is 40; the length byte 0A = 10 counts bits, not bytes.
        Dim bits = CType(d.Value.GetValue(), List(Of Boolean))
        Assert.Equal(10, bits.Count)
        Assert.True(bits(0) AndAlso bits(9))
        Assert.Equal("04 0A 80 40", ToHex(d.Bytes))
    End Sub

    <Fact>
    Public Sub DateTimeNotSpecifiedFieldsAndDeviation()
        Dim dt As New TypeDateTime(Hex("07 E6 0C 10 FF 0A 1E 00 FF 80 00 00"))
        ' The day-of-week byte FF means not specified and does not stop the decode; the date comes
        ' from the year 0x07E6, month 0x0C and day 0x10.
        Assert.Equal(New Date(2022, 12, 16, 10, 30, 0), dt.Value)
        Dim t As New TypeDateTime
        t.Value = New Date(2024, 2, 29, 23, 59, 58)
        ' Year 2024 is written as 07 E8, then month 02 and day 0x1D = 29, so a leap day is encoded
        ' as given.
        Assert.Equal("07 E8 02 1D", ToHex(t.Bytes.Take(4)))
        ' Reading the encoded bytes back gives the same Date, seconds included.
        Assert.Equal(t.Value, New TypeDateTime(New List(Of Byte)(t.Bytes)).Value)
    End Sub

    <Fact>
    Public Sub DecodedCaptureObjectHasItsDescription()
        ' The profile export writes the capture objects' descriptions as its second header line.
        Dim co As New CaptureObject(Hex("04 12 00 08 09 06 00 00 01 00 00 FF 0F 02 12 00 00"))
        ' The capture object holds class 8, logical name 0.0.1.0.0.255 and attribute index 2, the
        ' index read as a signed byte.
        Assert.Equal(8US, co.ClassID)
        Assert.Equal("0.0.1.0.0.255", co.LogicalName.ToString())
        Assert.Equal(CSByte(2), co.AttributeIndex)
        ' The test asks only that a description is set, not for any particular text.
        Assert.NotNull(co.Description)
    End Sub

    <Fact>
    Public Sub ProfileBufferSurvivesXmlSerialisation()
        ' The project is saved with XmlSerializer; a read buffer holds structures of values.
        Dim pg As New Driver.CosemIC.ProfileGeneric
        Dim row As New SequenceStructure
        Dim v1 As New CData : v1.Value = New TypeUnsigned32 With {.Value = 5}
        Dim v2 As New CData : v2.Value = New TypeDateTime With {.Value = New Date(2020, 1, 2)}
        row.Elements.Add(v1)
        row.Elements.Add(v2)
        Dim buffer As New SequenceArray
        Dim r As New CData : r.Value = row
        buffer.Elements.Add(r)
        ' The buffer is an array of structures, one structure per profile row.
        pg.Buffer = buffer
        Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(Driver.CosemIC.ProfileGeneric))
        Dim sw As New IO.StringWriter
        ser.Serialize(sw, pg)
        Dim back = CType(ser.Deserialize(New IO.StringReader(sw.ToString())), Driver.CosemIC.ProfileGeneric)
        ' ToString writes arrays in brackets, structures in braces and dates as yyyy-MM-dd
        ' HH:mm:ss, so matching this text shows both values came back through the XML.
        Assert.Equal("[{5, 2020-01-02 00:00:00}]", back.Buffer.ToString())
    End Sub

    <Fact>
    Public Sub LogicalNameTextForms()
        Dim ln As New OctetString
        ln.ValueString = "1.0.99.1.0.255"
        ' Each group of the dotted text becomes one byte, so 99 becomes 0x63.
        Assert.Equal("01 00 63 01 00 FF", ToHex(ln.Value))
        Assert.Equal("1.0.99.1.0.255", ln.ToString())
        ' ToStringDec and ObisNotation differ only in the separator before the last group.
        Assert.Equal("1-0:99.1.0*255", ln.ToStringDec())
        Assert.Equal("1-0:99.1.0.255", ln.ObisNotation())
        ' The SAP assignment object has the standard logical name 0.0.41.0.0.255.
        Assert.Equal("00 00 29 00 00 FF", ToHex(New Driver.CosemIC.SapAssignment().LogicalName.Value))
    End Sub

    <Fact>
    Public Sub LnAndSnRequestListsMatchForEveryClass()
        ' ObjectListElement.ApplyValues reads the results of either list in the same order.
        Dim classes As Driver.CosemIC.BaseIC() = {New Driver.CosemIC.Data, New Driver.CosemIC.Register, New Driver.CosemIC.ExtendedRegister,
            New Driver.CosemIC.DemandRegister, New Driver.CosemIC.ProfileGeneric, New Driver.CosemIC.Clock, New Driver.CosemIC.IecLocalPortSetup}
        For Each ic In classes
            ic.LogicalName.ValueString = "1.0.99.1.0.255"
            Dim sn = ic.GetSubPDUs().Count
            Dim ln = ic.GetAttributeDescriptors().Count
            ' GetSubPDUs gives the SN requests and GetAttributeDescriptors the LN ones; the two
            ' must be the same length because results are matched to attributes by position.
            Assert.True(sn = ln, ic.GetType().Name & ": SN " & sn & ", LN " & ln)
        Next
    End Sub

    <Fact>
    Public Sub ExtendedRegisterAsksForClassFour()
        Dim ext As New Driver.CosemIC.ExtendedRegister
        ext.LogicalName.ValueString = "1.0.1.6.0.255"
        Assert.Equal(Driver.CosemIC.ClassID.ExtRegister, ext.ClassID)
        ' Every descriptor must carry class 4, not only the first one.
        Assert.All(ext.GetAttributeDescriptors(), Sub(a) Assert.Equal(CUShort(4), CUShort(a.ClassId.Value)))
    End Sub
#End Region

#Region "OBIS"
    <Fact>
    Public Sub ObisDescriptionResolvesGroupsAndEntryOffsets()
        Dim codes As New Obis.ObisCodes
        ' {C is replaced by the value of group C and Entry[E1] by group E plus one, so C = 1 and E
        ' = 2 give Energia 1 tariffa 3.
        Dim row As New Obis.ObisRow With {.A = 1, .Descrizione = "Energia {C tariffa Entry[E1]"}
        ' Valori gives the accepted range of each group, and a code outside every row's ranges has
        ' no description.
        row.C.Valori = "1-9"
        row.E.Valori = "0-4"
        codes.Obis.Add(row)
        Assert.Equal("Energia 1 tariffa 3", codes.GetObisDescription(1, 0, 1, 8, 2, 255))
        ' C = 10 lies outside 1-9, so no row matches.
        Assert.Equal("???", codes.GetObisDescription(1, 0, 10, 8, 2, 255))
        ' A "{0" marker names the value of group C; a value with no name gives "???".
        Dim named As New Obis.ObisRow With {.A = 2, .Descrizione = "Valore {0"}
        named.C.Valori = "1-9"
        codes.Obis.Add(named)
        codes.GetDataSet().ObisValue.Rows.Add(2, 0, 1, "C", "uno")
        ' Code 2.0.1.8.2.255 finds the name uno added just above, while C = 2 has no name row.
        Assert.Equal("Valore uno", codes.GetObisDescription(2, 0, 1, 8, 2, 255))
        Assert.Equal("???", codes.GetObisDescription(2, 0, 2, 8, 2, 255))
    End Sub
#End Region

End Class
