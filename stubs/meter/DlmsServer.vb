' Stand-in for a real meter: the DLMS/COSEM application layer (AARQ/AARE for
' LN and SN referencing, GET normal/with-list/next with block transfer, SET normal, SN READ and
' WRITE, RLRQ/RLRE) over the meter's objects and the association object lists.

Imports System.Text

''' <summary>DLMS/COSEM server of one connection: decodes each APDU and computes its answer from the meter data.</summary>
Friend NotInheritable Class DlmsServer
    Private Const DarSuccess As Byte = 0
    Private Const DarReadWriteDenied As Byte = 3
    Private Const DarObjectUndefined As Byte = 4
    Private Const DarClassInconsistent As Byte = 9
    Private Const DarObjectUnavailable As Byte = 11
    Private Const DarTypeUnmatched As Byte = 12
    Private Const DarNoLongGet As Byte = 16
    Private Const DarBlockNumberInvalid As Byte = 19
    Private Const DarOtherReason As Byte = 250

    Private Const AssociationSnBase As Integer = &HFA00
    Private Shared ReadOnly AssociationLn As Byte() = {0, 0, 40, 0, 0, 255}

    ' Services this meter supports (conformance bits 0-23, bit 0 = most significant bit of the first byte).
    ' LN: block-transfer-with-get (11), multiple-references (14), get (19), set (20), selective-access (21).
    Private Shared ReadOnly SupportedLn As Byte() = {&H0, &H12, &H1C}
    ' SN: read (3), write (4), multiple-references (14), parameterized-access (18).
    Private Shared ReadOnly SupportedSn As Byte() = {&H18, &H2, &H20}

    Private ReadOnly mMeter As Meter
    Private mAssociated As Boolean
    Private mShortNames As Boolean
    Private mClientMaxPdu As Integer
    ' Long GET in progress: the encoded answer and the last block sent.
    Private mLongGet As Byte()
    Private mLongGetBlock As Integer
    Private mLongGetSize As Integer

    Public Sub New(meter As Meter)
        mMeter = meter
    End Sub

    Public Sub Reset()
        mAssociated = False
        mLongGet = Nothing
    End Sub

    ''' <summary>Answer to one APDU, or Nothing when the meter does not answer.</summary>
    Public Function Process(apdu As Byte()) As Byte()
        If apdu.Length = 0 Then Return Nothing
        Try
            SyncLock mMeter.Sync
                Select Case apdu(0)
                    Case &H60 : Return Associate(apdu)
                    Case &H62
                        mMeter.Log("DLMS: RLRQ, association released")
                        mAssociated = False
                        mLongGet = Nothing
                        Return New Byte() {&H63, 3, &H80, 1, 0}
                End Select
                If Not mAssociated Then
                    mMeter.Log("DLMS: request 0x" & apdu(0).ToString("X2") & " without an association")
                    Return ExceptionResponse(1, 1)
                End If
                Select Case apdu(0)
                    Case &HC0 : Return GetRequest(apdu)
                    Case &HC1 : Return SetRequest(apdu)
                    Case &H5 : Return ReadRequest(apdu)
                    Case &H6 : Return WriteRequest(apdu)
                    Case Else
                        mMeter.Log("DLMS: service 0x" & apdu(0).ToString("X2") & " not supported")
                        Return ExceptionResponse(2, 2)
                End Select
            End SyncLock
        Catch ex As Exception
            mMeter.Log("DLMS: bad APDU " & BitConverter.ToString(apdu) & ": " & ex.Message)
            Return ExceptionResponse(1, 3)
        End Try
    End Function

    Private Shared Function ExceptionResponse(stateError As Byte, serviceError As Byte) As Byte()
        Return New Byte() {&HD8, stateError, serviceError}
    End Function

#Region "Associazione"
    Private Function Associate(apdu As Byte()) As Byte()
        Dim pos As Integer = 1
        Dim total As Integer = CosemValue.ReadLength(apdu, pos)
        Dim [end] As Integer = Math.Min(apdu.Length, pos + total)
        Dim context As Integer = 0
        Dim mechanism As Integer = 0
        Dim password As Byte() = Nothing
        Dim initiate As Byte() = Nothing
        While pos < [end]
            Dim tag As Byte = apdu(pos)
            pos += 1
            Dim length As Integer = CosemValue.ReadLength(apdu, pos)
            Dim value As Byte() = CosemValue.Slice(apdu, pos, length)
            pos += length
            Select Case tag
                Case &HA1 ' application-context-name: 06 07 60 85 74 05 08 01 x
                    context = value(value.Length - 1)
                Case &H8B ' mechanism-name: 60 85 74 05 08 02 x
                    mechanism = value(value.Length - 1)
                Case &HAC ' calling-authentication-value: 80 length password
                    Dim p As Integer = 1
                    Dim l As Integer = CosemValue.ReadLength(value, p)
                    password = CosemValue.Slice(value, p, l)
                Case &HBE ' user-information: 04 length InitiateRequest
                    Dim p As Integer = 1
                    Dim l As Integer = CosemValue.ReadLength(value, p)
                    initiate = CosemValue.Slice(value, p, l)
            End Select
        End While

        Dim proposed As Byte() = {0, 0, 0}
        mClientMaxPdu = 0
        If initiate IsNot Nothing AndAlso initiate.Length > 0 AndAlso initiate(0) = 1 Then
            Dim p As Integer = 1
            If initiate(p) <> 0 Then ' dedicated-key
                p += 1
                Dim keyLength As Integer = CosemValue.ReadLength(initiate, p)
                p += keyLength
            Else
                p += 1
            End If
            If initiate(p) <> 0 Then p += 2 Else p += 1 ' response-allowed
            If initiate(p) <> 0 Then p += 2 Else p += 1 ' proposed-quality-of-service
            p += 1 ' proposed-dlms-version-number
            If initiate(p) = &H5F Then p += 1
            If initiate(p) = &H1F Then p += 1
            Dim bitsLength As Integer = initiate(p)
            ' length, unused bits, then the three conformance bytes.
            For i As Integer = 0 To Math.Min(3, bitsLength - 1) - 1
                proposed(i) = initiate(p + 2 + i)
            Next
            p += 1 + bitsLength
            If p + 1 < initiate.Length Then mClientMaxPdu = initiate(p) * 256 + initiate(p + 1)
        End If

        Dim result As Byte = 0
        Dim diagnostic As Byte = 0
        ' Only application contexts 1 (LN) and 2 (SN) without ciphering are accepted. DLMS also
        ' defines ciphered contexts 3 and 4, and this stub rejects those with diagnostic 2.
        If context <> 1 AndAlso context <> 2 Then
            result = 1 : diagnostic = 2 ' application-context-name-not-supported
        ElseIf mechanism = 1 Then
            Dim expected As String = mMeter.Data.DlmsPassword
            Dim given As String = If(password Is Nothing, "", Encoding.ASCII.GetString(password))
            ' When the meter data holds an empty password, low-level authentication accepts any
            ' password, or none at all.
            If expected <> "" AndAlso given <> expected Then
                result = 1 : diagnostic = 13 ' authentication-failure
                mMeter.Log("DLMS: AARQ with wrong password " & given)
            End If
        ElseIf mechanism > 1 Then
            ' In this stub, mechanism ids above 1 (the high-level security mechanisms of DLMS) are
            ' never carried out. They always end in rejection with diagnostic 11.
            result = 1 : diagnostic = 11 ' authentication-mechanism-name-not-recognised
        End If
        mShortNames = (context = 2)
        mAssociated = (result = 0)
        mLongGet = Nothing

        Dim supported As Byte() = If(mShortNames, SupportedSn, SupportedLn)
        Dim negotiated(2) As Byte
        For i As Integer = 0 To 2
            negotiated(i) = proposed(i) And supported(i)
        Next
        mMeter.Log("DLMS: AARQ " & If(mShortNames, "SN", "LN") & ", authentication " & mechanism.ToString & ", " &
                   If(result = 0, "accepted", "rejected (" & diagnostic.ToString & ")"))

        Dim body As New List(Of Byte)
        body.AddRange(New Byte() {&HA1, 9, 6, 7, &H60, &H85, &H74, 5, 8, 1, CByte(context)})
        body.AddRange(New Byte() {&HA2, 3, 2, 1, result})
        body.AddRange(New Byte() {&HA3, 5, &HA1, 3, 2, 1, diagnostic})
        If mechanism = 1 Then
            body.AddRange(New Byte() {&H88, 2, 7, &H80})
            body.AddRange(New Byte() {&H89, 7, &H60, &H85, &H74, 5, 8, 2, 1})
        End If
        If result = 0 Then
            ' InitiateResponse: no quality of service, version 6, conformance, max PDU size, VAA name.
            Dim ir As New List(Of Byte)(New Byte() {8, 0, 6, &H5F, &H1F, 4, 0})
            ir.AddRange(negotiated)
            ir.AddRange(New Byte() {4, 0})
            ir.AddRange(If(mShortNames, New Byte() {&HFA, 0}, New Byte() {0, 7}))
            body.Add(&HBE)
            body.Add(CByte(ir.Count + 2))
            body.Add(4)
            body.Add(CByte(ir.Count))
            body.AddRange(ir)
        End If
        Dim aare As New List(Of Byte)
        aare.Add(&H61)
        CosemValue.WriteLength(aare, body.Count)
        aare.AddRange(body)
        Return aare.ToArray
    End Function
#End Region

#Region "GET (LN)"
    Private Function GetRequest(apdu As Byte()) As Byte()
        Dim kind As Byte = apdu(1)
        Dim invoke As Byte = apdu(2)
        Dim pos As Integer = 3
        Select Case kind
            Case 1 ' normal
                Dim value As CosemValue = Nothing
                Dim dar As Byte = ReadDescriptor(apdu, pos, value)
                If dar <> DarSuccess Then Return New Byte() {&HC4, 1, invoke, 1, dar}
                Dim encoded As Byte() = value.Encode()
                Dim limit As Integer = BlockLimit()
                If encoded.Length <= limit Then
                    Dim r As New List(Of Byte)(New Byte() {&HC4, 1, invoke, 0})
                    r.AddRange(encoded)
                    Return r.ToArray
                End If
                ' Too long for one answer: block transfer, first block.
                mLongGet = encoded
                mLongGetSize = limit
                mLongGetBlock = 0
                mMeter.Log("DLMS: GET answer of " & encoded.Length.ToString & " bytes sent in blocks of " & limit.ToString)
                Return NextBlock(invoke)
            Case 2 ' next
                Dim block As Long = CLng(apdu(pos)) << 24 Or CLng(apdu(pos + 1)) << 16 Or CLng(apdu(pos + 2)) << 8 Or apdu(pos + 3)
                If mLongGet Is Nothing Then Return BlockError(invoke, block, DarNoLongGet)
                If block <> mLongGetBlock Then
                    mLongGet = Nothing
                    Return BlockError(invoke, block, DarBlockNumberInvalid)
                End If
                Return NextBlock(invoke)
            Case 3 ' with-list
                Dim count As Integer = CosemValue.ReadLength(apdu, pos)
                Dim r As New List(Of Byte)(New Byte() {&HC4, 3, invoke})
                CosemValue.WriteLength(r, count)
                ' Each with-list answer is built whole and sent as one APDU, whatever its length.
                ' Only a normal GET falls back to block transfer.
                For i As Integer = 1 To count
                    Dim value As CosemValue = Nothing
                    Dim dar As Byte = ReadDescriptor(apdu, pos, value)
                    If dar = DarSuccess Then
                        r.Add(0)
                        value.EncodeTo(r)
                    Else
                        r.Add(1)
                        r.Add(dar)
                    End If
                Next
                Return r.ToArray
        End Select
        Return ExceptionResponse(2, 2)
    End Function

    Private Function BlockLimit() As Integer
        Dim limit As Integer = mMeter.Data.BlockSize
        ' The client's max receive PDU size (0: not given) bounds a whole GET response.
        If mClientMaxPdu > 0 Then limit = Math.Max(16, Math.Min(limit, mClientMaxPdu - 16))
        Return limit
    End Function

    Private Function NextBlock(invoke As Byte) As Byte()
        Dim offset As Integer = mLongGetBlock * mLongGetSize
        Dim n As Integer = Math.Min(mLongGetSize, mLongGet.Length - offset)
        mLongGetBlock += 1
        Dim last As Boolean = offset + n >= mLongGet.Length
        Dim r As New List(Of Byte)(New Byte() {&HC4, 2, invoke, If(last, CByte(1), CByte(0))})
        r.AddRange(CosemValue.BigEndian(mLongGetBlock, 4))
        r.Add(0) ' raw-data
        CosemValue.WriteLength(r, n)
        r.AddRange(CosemValue.Slice(mLongGet, offset, n))
        If last Then mLongGet = Nothing
        Return r.ToArray
    End Function

    Private Shared Function BlockError(invoke As Byte, block As Long, dar As Byte) As Byte()
        Dim r As New List(Of Byte)(New Byte() {&HC4, 2, invoke, 1})
        r.AddRange(CosemValue.BigEndian(block, 4))
        r.Add(1)
        r.Add(dar)
        Return r.ToArray
    End Function

    ''' <summary>Cosem-Attribute-Descriptor (class, instance, attribute) with its optional selective access; the value read.</summary>
    Private Function ReadDescriptor(apdu As Byte(), ByRef pos As Integer, ByRef value As CosemValue) As Byte
        Dim classId As Integer = apdu(pos) * 256 + apdu(pos + 1)
        Dim ln As Byte() = CosemValue.Slice(apdu, pos + 2, 6)
        Dim attribute As Integer = apdu(pos + 8)
        pos += 9
        Dim selector As Integer = 0
        Dim parameter As CosemValue = Nothing
        If apdu(pos) <> 0 Then
            selector = apdu(pos + 1)
            pos += 2
            parameter = CosemValue.Decode(apdu, pos)
        Else
            pos += 1
        End If
        Dim dar As Byte
        If classId = 15 AndAlso MeterData.SameBytes(ln, AssociationLn) Then
            dar = ReadAssociation(attribute, value)
        Else
            Dim obj As CosemObject = mMeter.Data.FindObject(-1, ln)
            If obj Is Nothing Then
                dar = DarObjectUndefined
            ElseIf obj.ClassId <> classId Then
                dar = DarClassInconsistent
            Else
                dar = ReadAttribute(obj, attribute, selector, parameter, value)
            End If
        End If
        mMeter.Log("DLMS: GET " & classId.ToString & "/" & CosemValue.ObisText(ln) & "/" & attribute.ToString &
                   If(selector <> 0, " selector " & selector.ToString, "") & " -> " & If(dar = DarSuccess, value.ToSyntax, "error " & dar.ToString))
        Return dar
    End Function
#End Region

#Region "SET (LN)"
    Private Function SetRequest(apdu As Byte()) As Byte()
        ' Only SET-Request-Normal is served here. The other SET request kinds that DLMS defines,
        ' such as with-list and with-datablock, get an exception response.
        If apdu(1) <> 1 Then Return ExceptionResponse(2, 2)
        Dim invoke As Byte = apdu(2)
        Dim pos As Integer = 3
        Dim classId As Integer = apdu(pos) * 256 + apdu(pos + 1)
        Dim ln As Byte() = CosemValue.Slice(apdu, pos + 2, 6)
        Dim attribute As Integer = apdu(pos + 8)
        pos += 9
        If apdu(pos) <> 0 Then
            pos += 2
            CosemValue.Decode(apdu, pos)
        Else
            pos += 1
        End If
        Dim value As CosemValue = CosemValue.Decode(apdu, pos)
        Dim obj As CosemObject = mMeter.Data.FindObject(-1, ln)
        Dim dar As Byte
        If obj Is Nothing Then
            dar = DarObjectUndefined
        ElseIf obj.ClassId <> classId Then
            dar = DarClassInconsistent
        Else
            dar = WriteAttribute(obj, attribute, value)
        End If
        Return New Byte() {&HC5, 1, invoke, dar}
    End Function
#End Region

#Region "READ / WRITE (SN)"
    Private Function ReadRequest(apdu As Byte()) As Byte()
        Dim pos As Integer = 1
        Dim count As Integer = CosemValue.ReadLength(apdu, pos)
        Dim r As New List(Of Byte)(New Byte() {&HC})
        CosemValue.WriteLength(r, count)
        For i As Integer = 1 To count
            Dim kind As Byte = apdu(pos)
            Dim name As Integer = apdu(pos + 1) * 256 + apdu(pos + 2)
            pos += 3
            Dim selector As Integer = 0
            Dim parameter As CosemValue = Nothing
            If kind = 4 Then ' parameterized-access: name, selector, parameter
                selector = apdu(pos)
                pos += 1
                parameter = CosemValue.Decode(apdu, pos)
            ElseIf kind <> 2 Then
                r.Add(1) : r.Add(DarOtherReason)
                mMeter.Log("DLMS: READ access kind " & kind.ToString & " not supported")
                Return r.ToArray
            End If
            Dim value As CosemValue = Nothing
            Dim attribute As Integer = 0
            Dim dar As Byte
            If name >= AssociationSnBase AndAlso name < AssociationSnBase + 8 * 10 AndAlso (name - AssociationSnBase) Mod 8 = 0 Then
                attribute = (name - AssociationSnBase) \ 8 + 1
                dar = ReadAssociation(attribute, value)
            Else
                Dim obj As CosemObject = mMeter.Data.FindByShortName(name, attribute)
                dar = If(obj Is Nothing, DarObjectUndefined, ReadAttribute(obj, attribute, selector, parameter, value))
            End If
            mMeter.Log("DLMS: READ 0x" & name.ToString("X4") & If(selector <> 0, " selector " & selector.ToString, "") &
                       " -> " & If(dar = DarSuccess, value.ToSyntax, "error " & dar.ToString))
            If dar = DarSuccess Then
                r.Add(0)
                value.EncodeTo(r)
            Else
                r.Add(1)
                r.Add(dar)
            End If
        Next
        Return r.ToArray
    End Function

    Private Function WriteRequest(apdu As Byte()) As Byte()
        Dim pos As Integer = 1
        Dim count As Integer = CosemValue.ReadLength(apdu, pos)
        Dim names As New List(Of Integer)
        For i As Integer = 1 To count
            ' Only variable-name access is served in SN WRITE. Parameterized access, which DLMS
            ' also defines for WRITE, gets an exception response.
            If apdu(pos) <> 2 Then Return ExceptionResponse(2, 2)
            names.Add(apdu(pos + 1) * 256 + apdu(pos + 2))
            pos += 3
        Next
        Dim valueCount As Integer = CosemValue.ReadLength(apdu, pos)
        Dim r As New List(Of Byte)(New Byte() {&HD})
        CosemValue.WriteLength(r, names.Count)
        For i As Integer = 0 To names.Count - 1
            Dim dar As Byte = DarOtherReason
            If i < valueCount Then
                Dim value As CosemValue = CosemValue.Decode(apdu, pos)
                Dim attribute As Integer = 0
                Dim obj As CosemObject = mMeter.Data.FindByShortName(names(i), attribute)
                dar = If(obj Is Nothing, DarObjectUndefined, WriteAttribute(obj, attribute, value))
            End If
            If dar = DarSuccess Then
                r.Add(0)
            Else
                r.Add(1)
                r.Add(dar)
            End If
        Next
        Return r.ToArray
    End Function
#End Region

#Region "Attributi"
    Private Function ReadAttribute(obj As CosemObject, attribute As Integer, selector As Integer, parameter As CosemValue, ByRef value As CosemValue) As Byte
        value = obj.GetAttribute(attribute)
        If value Is Nothing Then Return DarObjectUnavailable
        If selector <> 0 Then
            ' Selective access works only on the buffer of a profile (class 7, attribute 2). A
            ' selector on any other attribute gives DarOtherReason.
            If obj.ClassId <> 7 OrElse attribute <> 2 Then Return DarOtherReason
            value = SelectRows(obj, value, selector, parameter)
            If value Is Nothing Then Return DarOtherReason
        End If
        Return DarSuccess
    End Function

    Private Function WriteAttribute(obj As CosemObject, attribute As Integer, value As CosemValue) As Byte
        Dim a As CosemAttribute = Nothing
        If Not obj.Attributes.TryGetValue(attribute, a) Then Return DarObjectUnavailable
        If Not a.Writable Then
            mMeter.Log("DLMS: write to read-only " & obj.ObisText & "/" & attribute.ToString & " denied")
            Return DarReadWriteDenied
        End If
        If value.Tag <> a.Value.Tag Then
            mMeter.Log("DLMS: write to " & obj.ObisText & "/" & attribute.ToString & " with type " & value.Tag.ToString & ", expected " & a.Value.Tag.ToString)
            Return DarTypeUnmatched
        End If
        If value.Tag = CosemValue.TagOctetString AndAlso a.Value.Kind <> "" Then value.Kind = a.Value.Kind
        a.Value = value
        mMeter.Log("DLMS: " & obj.ObisText & "/" & attribute.ToString & " written: " & value.ToSyntax)
        Return DarSuccess
    End Function

    ''' <summary>Attributes of the current association: 1 logical name, 2 object list (LN class 15 or SN class 12 form).</summary>
    Private Function ReadAssociation(attribute As Integer, ByRef value As CosemValue) As Byte
        Select Case attribute
            Case 1
                value = CosemValue.OctetString(AssociationLn, "obis")
            Case 2
                value = If(mShortNames, ObjectListSn(), ObjectListLn())
            ' Only the logical name and object list are served. DLMS defines further attributes
            ' for the association classes, and here they all give DarObjectUnavailable.
            Case Else
                Return DarObjectUnavailable
        End Select
        Return DarSuccess
    End Function

    ''' <summary>object_list of Association SN: {base_name, class_id, version, logical_name} per object.</summary>
    Private Function ObjectListSn() As CosemValue
        Dim list As CosemValue = CosemValue.Composite(CosemValue.TagArray, New CosemValue() {})
        list.Items.Add(CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {
            CosemValue.Int16Value(AssociationSnBase), CosemValue.UInt16Value(12), CosemValue.UInt8Value(2), CosemValue.OctetString(AssociationLn, "obis")}))
        For Each o As CosemObject In mMeter.Data.Objects
            list.Items.Add(CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {
                CosemValue.Int16Value(o.ShortName), CosemValue.UInt16Value(o.ClassId), CosemValue.UInt8Value(o.Version), CosemValue.OctetString(o.LogicalName, "obis")}))
        Next
        Return list
    End Function

    ''' <summary>object_list of Association LN: {class_id, version, logical_name, access_rights} per object.</summary>
    Private Function ObjectListLn() As CosemValue
        Dim list As CosemValue = CosemValue.Composite(CosemValue.TagArray, New CosemValue() {})
        Dim self As New List(Of KeyValuePair(Of Integer, Integer)) From {New KeyValuePair(Of Integer, Integer)(1, 1), New KeyValuePair(Of Integer, Integer)(2, 1)}
        list.Items.Add(ListElement(15, 1, AssociationLn, self, False))
        For Each o As CosemObject In mMeter.Data.Objects
            Dim access As New List(Of KeyValuePair(Of Integer, Integer)) From {New KeyValuePair(Of Integer, Integer)(1, 1)}
            For Each a As KeyValuePair(Of Integer, CosemAttribute) In o.Attributes
                access.Add(New KeyValuePair(Of Integer, Integer)(a.Key, If(a.Value.Writable, 3, 1)))
            Next
            If o.ClassId = 7 AndAlso Not o.Attributes.ContainsKey(7) AndAlso o.Attributes.ContainsKey(2) Then
                access.Add(New KeyValuePair(Of Integer, Integer)(7, 1))
            End If
            access.Sort(Function(x, y) x.Key.CompareTo(y.Key))
            list.Items.Add(ListElement(o.ClassId, o.Version, o.LogicalName, access, o.ClassId = 7))
        Next
        Return list
    End Function

    Private Shared Function ListElement(classId As Integer, version As Integer, ln As Byte(), access As List(Of KeyValuePair(Of Integer, Integer)), isProfile As Boolean) As CosemValue
        Dim attributes As CosemValue = CosemValue.Composite(CosemValue.TagArray, New CosemValue() {})
        For Each a As KeyValuePair(Of Integer, Integer) In access
            ' The profile buffer can be read by range (1) and by entry (2).
            Dim selectors As CosemValue = If(isProfile AndAlso a.Key = 2,
                CosemValue.Composite(CosemValue.TagArray, New CosemValue() {CosemValue.Int8Value(1), CosemValue.Int8Value(2)}),
                CosemValue.Null())
            attributes.Items.Add(CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {
                CosemValue.Int8Value(a.Key), CosemValue.EnumValue(a.Value), selectors}))
        Next
        ' The method access list is always empty, so the object list announces no method rights
        ' for any object, including the association itself.
        Dim rights As CosemValue = CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {
            attributes, CosemValue.Composite(CosemValue.TagArray, New CosemValue() {})})
        Return CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {
            CosemValue.UInt16Value(classId), CosemValue.UInt8Value(version), CosemValue.OctetString(ln, "obis"), rights})
    End Function
#End Region

#Region "Accesso selettivo al buffer"
    ''' <summary>
    ''' The buffer rows chosen by range (1: restricting capture object, from, to, selected columns)
    ''' or by entry (2: from entry, to entry, from column, to column; 0 = the last).
    ''' </summary>
    Private Function SelectRows(profile As CosemObject, buffer As CosemValue, selector As Integer, parameter As CosemValue) As CosemValue
        If parameter Is Nothing OrElse parameter.Tag <> CosemValue.TagStructure Then Return Nothing
        Dim captures As CosemValue = profile.GetAttribute(3)
        Dim rows As New List(Of CosemValue)(buffer.Items)
        Dim columns As New List(Of Integer)
        Dim width As Integer = If(rows.Count > 0, rows(0).Items.Count, If(captures Is Nothing, 0, captures.Items.Count))
        If selector = 1 AndAlso parameter.Items.Count >= 3 Then
            Dim column As Integer = FindColumn(captures, parameter.Items(0))
            If column < 0 Then Return Nothing
            Dim fromValue As Double? = parameter.Items(1).AsNumber()
            Dim toValue As Double? = parameter.Items(2).AsNumber()
            rows = rows.FindAll(Function(r)
                                    Dim v As Double? = r.Items(column).AsNumber()
                                    Return v.HasValue AndAlso (Not fromValue.HasValue OrElse v.Value >= fromValue.Value) AndAlso
                                           (Not toValue.HasValue OrElse v.Value <= toValue.Value)
                                End Function)
            If parameter.Items.Count > 3 Then
                For Each c As CosemValue In parameter.Items(3).Items
                    Dim i As Integer = FindColumn(captures, c)
                    If i >= 0 Then columns.Add(i)
                Next
            End If
        ElseIf selector = 2 AndAlso parameter.Items.Count >= 4 Then
            Dim fromEntry As Integer = CInt(parameter.Items(0).AsNumber().GetValueOrDefault(1))
            Dim toEntry As Integer = CInt(parameter.Items(1).AsNumber().GetValueOrDefault(0))
            If toEntry = 0 OrElse toEntry > rows.Count Then toEntry = rows.Count
            fromEntry = Math.Max(1, fromEntry)
            rows = If(fromEntry > toEntry, New List(Of CosemValue), rows.GetRange(fromEntry - 1, toEntry - fromEntry + 1))
            Dim fromColumn As Integer = Math.Max(1, CInt(parameter.Items(2).AsNumber().GetValueOrDefault(1)))
            Dim toColumn As Integer = CInt(parameter.Items(3).AsNumber().GetValueOrDefault(0))
            If toColumn = 0 OrElse toColumn > width Then toColumn = width
            If fromColumn > 1 OrElse toColumn < width Then
                For i As Integer = fromColumn - 1 To toColumn - 1
                    columns.Add(i)
                Next
            End If
        Else
            Return Nothing
        End If
        Dim result As CosemValue = CosemValue.Composite(CosemValue.TagArray, New CosemValue() {})
        For Each r As CosemValue In rows
            If columns.Count = 0 Then
                result.Items.Add(r)
            Else
                Dim picked As CosemValue = CosemValue.Composite(CosemValue.TagStructure, New CosemValue() {})
                For Each i As Integer In columns
                    If i < r.Items.Count Then picked.Items.Add(r.Items(i))
                Next
                result.Items.Add(picked)
            End If
        Next
        Return result
    End Function

    ''' <summary>Index of the capture object {class, logical name, attribute, data index} among the profile's capture objects.</summary>
    Private Shared Function FindColumn(captures As CosemValue, definition As CosemValue) As Integer
        If captures Is Nothing OrElse definition Is Nothing OrElse definition.Items.Count < 3 Then Return -1
        For i As Integer = 0 To captures.Items.Count - 1
            Dim c As CosemValue = captures.Items(i)
            If c.Items.Count >= 3 AndAlso c.Items(0).SameAs(definition.Items(0)) AndAlso
               MeterData.SameBytes(c.Items(1).Raw, definition.Items(1).Raw) AndAlso c.Items(2).SameAs(definition.Items(2)) Then Return i
        Next
        Return -1
    End Function
#End Region
End Class
