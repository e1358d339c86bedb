' Models an association request PDU: it decodes one from a byte list and encodes one back to
' bytes. The list constructor first applies the parameterless defaults, then consumes the list
' from the front, one tag at a time, filling only the fields it finds. Each nested value is a
' separate object that reads its own bytes from that same shared list and gives them back through
' Bytes. ToBytes writes the set fields in a fixed order and fills in the total length last. The
' accessors simply store or return those objects, and ToString renders every field, set or not.
Imports Landador.Driver.Cosem

Friend NotInheritable Class AssociationRequest
    Inherits Pdu

    Private _applicationContextName As ObjectIdentifierBytes
    Private _calledApTitle As OctetStringBuffer
    Private _callingApTitle As OctetStringBuffer
    Private _callingAuthenticationValue As AuthenticationValue
    Private _authenticationIdentifier As AuthenticationIdentifier
    Private _protocolVersion As ProtocolVersion

    Private _senderAcseRequirements As SingleBitString
    Private _initiateRequest As InitiateRequestPdu

    Public Sub New()
        MyBase.New()
        ' The type code set here is also the first byte ToBytes writes; with the default initiate
        ' request and the LN context name, a request built this way can be encoded without calling
        ' any setter.
        MyBase._pduType = PduType.AssociationRequest
        _initiateRequest = New InitiateRequestPdu
        _applicationContextName = New ObjectIdentifierBytes()
        _applicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.LN
    End Sub

    Public Sub New(ByVal data As List(Of Byte))
        ' Runs the defaults first, so a field the bytes leave out keeps its default: the LN
        ' context name and a fresh initiate request, or Nothing for the other fields.
        Me.New()

        ' Drops the leading type byte without checking it; the caller's list is consumed in place
        ' and is empty after a full parse, and an empty list throws here.
        data.RemoveAt(0)
        Dim innerTag As Byte
        ' Each pass takes a tag from the front; the next pass is right only if the constructor
        ' chosen for that tag removed exactly its own bytes from the shared list.
        While data.Count > 0
            Dim tag As Byte = data.Item(0)
            data.RemoveAt(0)
            ' An element not listed here is skipped whole: its length byte and its content.
            Select Case tag
                Case &H8A
                    _senderAcseRequirements = New SingleBitString(data)

                Case &H8B
                    _authenticationIdentifier = New AuthenticationIdentifier(data)

                Case &HA1
                    ' For these context-tagged wrappers the outer length byte is discarded unread,
                    ' and the inner universal tag is checked (6 for an object identifier, 4 for an
                    ' octet string); how far the element reaches is left to the inner constructor.
                    data.RemoveAt(0)
                    innerTag = data.Item(0)
                    data.RemoveAt(0)
                    If innerTag <> &H6 Then Throw New PduException(StringResolver.ResolveString(-1299211843) & innerTag.ToString)
                    _applicationContextName = New ObjectIdentifierBytes(data)

                Case &HA2
                    data.RemoveAt(0)
                    innerTag = data.Item(0)
                    data.RemoveAt(0)
                    If innerTag <> &H4 Then Throw New PduException(StringResolver.ResolveString(-1299211843) & innerTag.ToString)
                    _calledApTitle = New OctetStringBuffer(data)

                Case &HA6
                    data.RemoveAt(0)
                    innerTag = data.Item(0)
                    data.RemoveAt(0)
                    If innerTag <> &H4 Then Throw New PduException(StringResolver.ResolveString(-1299211843) & innerTag.ToString)
                    _callingApTitle = New OctetStringBuffer(data)

                Case &HAC
                    data.RemoveAt(0)
                    innerTag = data.Item(0)
                    data.RemoveAt(0)
                    ' The authentication value sits under inner tag 80 instead of a universal tag.
                    If innerTag <> &H80 Then Throw New PduException(StringResolver.ResolveString(-1299211843) & innerTag.ToString)

                    _callingAuthenticationValue = New AuthenticationValue(data)

                Case &HBE
                    data.RemoveAt(0)
                    innerTag = data.Item(0)
                    data.RemoveAt(0)
                    If innerTag <> &H4 Then Throw New PduException(StringResolver.ResolveString(-1299211843) & innerTag.ToString)
                    ' The user information octet string is decoded as an envelope, and only an
                    ' envelope holding an initiate request is accepted; any other content throws.
                    Dim envelope As PduEnvelope = New PduEnvelope(data)

                    If TypeOf (envelope.Pdu()) Is InitiateRequestPdu Then
                        _initiateRequest = CType(envelope.Pdu(), InitiateRequestPdu)
                    Else
                        Throw New PduException(StringResolver.ResolveString(-1299211885))
                    End If
                Case &H80
                    ' Primitive elements such as this one and tags 8A and 8B have no inner tag, so
                    ' their constructors read straight after the tag byte.
                    _protocolVersion = New ProtocolVersion(data)

                Case Else
                    data.RemoveRange(0, data.Item(0) + 1)
            End Select

        End While

    End Sub

    Public Function GetApplicationContextName() As ObjectIdentifierBytes
        Return _applicationContextName
    End Function

    Public Sub SetApplicationContextName(ByVal value As ObjectIdentifierBytes)
        _applicationContextName = value
    End Sub

    Public Function GetCalledApTitle() As OctetStringBuffer
        Return _calledApTitle
    End Function

    Public Sub SetCalledApTitle(ByVal value As OctetStringBuffer)
        _calledApTitle = value
    End Sub

    Public Function GetCallingApTitle() As OctetStringBuffer
        Return _callingApTitle
    End Function

    Public Sub SetCallingApTitle(ByVal value As OctetStringBuffer)
        _callingApTitle = value
    End Sub

    Public Function GetCallingAuthenticationValue() As AuthenticationValue
        Return _callingAuthenticationValue
    End Function

    Public Sub SetCallingAuthenticationValue(ByVal value As AuthenticationValue)
        _callingAuthenticationValue = value
    End Sub

    Public Function GetAuthenticationIdentifier() As AuthenticationIdentifier
        Return _authenticationIdentifier
    End Function

    Public Sub SetAuthenticationIdentifier(ByVal value As AuthenticationIdentifier)
        _authenticationIdentifier = value
    End Sub

    Public Function GetProtocolVersion() As ProtocolVersion
        Return _protocolVersion
    End Function

    Public Sub SetProtocolVersion(ByVal value As ProtocolVersion)
        _protocolVersion = value
    End Sub

    Public Function GetSenderAcseRequirements() As SingleBitString
        Return _senderAcseRequirements
    End Function

    Public Sub SetSenderAcseRequirements(ByVal value As SingleBitString)
        _senderAcseRequirements = value
    End Sub

    Public Function GetUserInformation() As PduEnvelope
        If _initiateRequest Is Nothing Then Return Nothing
        ' A new envelope is built around the current initiate request on every call, so ToBytes
        ' and ToString each get a fresh wrapper.
        Return New PduEnvelope(_initiateRequest)
    End Function

    Public Function GetInitiateRequest() As InitiateRequestPdu
        Return _initiateRequest
    End Function

    Public Sub SetInitiateRequest(ByVal value As InitiateRequestPdu)
        _initiateRequest = value
    End Sub

    Public Overrides Function ToBytes() As List(Of Byte)
        Dim a As New List(Of Byte)
        With a
            .Add(PduType.AssociationRequest)
            ' Placeholder for the total length, which is filled in at the end once every element
            ' has been added.
            .Add(&H0)

            ' Elements are written in this fixed order whatever order they were parsed in, and
            ' unset optional ones are left out.
            If Not _protocolVersion Is Nothing Then
                .Add(&H80)
                .AddRange(_protocolVersion.Bytes)
            End If

            If _applicationContextName Is Nothing Then Throw New PduException(StringResolver.ResolveString(-1299211815))
            .Add(&HA1)
            ' The outer length counts the inner tag byte plus all of Bytes, so Bytes must hold 254
            ' bytes or fewer to fit one byte; an 8-byte value is written as A1 09 06 followed by
            ' those 8 bytes.
            .Add(CType(_applicationContextName.Bytes.Count + 1, Byte))
            .Add(&H6)
            .AddRange(_applicationContextName.Bytes)


            If Not _calledApTitle Is Nothing Then
                .Add(&HA2)
                .Add(CType(_calledApTitle.Bytes.Count + 1, Byte))
                .Add(&H4)
                .AddRange(_calledApTitle.Bytes)
            End If

            If Not _callingApTitle Is Nothing Then
                .Add(&HA6)
                .Add(CType(_callingApTitle.Bytes.Count + 1, Byte))
                .Add(&H4)
                .AddRange(_callingApTitle.Bytes)
            End If

            If Not _senderAcseRequirements Is Nothing Then
                .Add(&H8A)
                .AddRange(_senderAcseRequirements.Bytes)
            End If


            If Not _authenticationIdentifier Is Nothing Then
                .Add(&H8B)
                .AddRange(_authenticationIdentifier.Bytes)
            End If

            If Not _callingAuthenticationValue Is Nothing Then
                .Add(&HAC)
                .Add(CType(_callingAuthenticationValue.Bytes.Count + 1, Byte))
                .Add(&H80)
                .AddRange(_callingAuthenticationValue.Bytes)

            End If

            ' User information is mandatory, so a request whose initiate request was set to
            ' Nothing cannot be encoded; 14 bytes of PduBytes are written as BE 0F 04 followed by
            ' those bytes.
            If Me.GetUserInformation() Is Nothing Then Throw New PduException(StringResolver.ResolveString(-1299212008))
            .Add(&HBE)
            .Add(CType(Me.GetUserInformation().PduBytes().Count + 1, Byte))
            .Add(&H4)
            .AddRange(Me.GetUserInformation().PduBytes())
            ' The length excludes the type byte and the length byte itself: a 31-byte list gets 29
            ' (1D) here, and a body over 255 bytes does not fit the single byte.
            a(1) = CType(a.Count - 2, Byte)
        End With
        Return a
    End Function

    Public Overrides Function ToString() As String
        Dim a As New Text.StringBuilder
        With a
            ' A heading line comes first, then one labelled line per field in encoding order, with
            ' the user information last and no trailing line break.
            .AppendLine(StringResolver.ResolveString(-1299211936))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211957), _protocolVersion))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211599), _applicationContextName))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211626), _calledApTitle))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211646), _callingApTitle))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211537), _senderAcseRequirements))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211572), _authenticationIdentifier))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299211720), _callingAuthenticationValue))
            .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299211751), Me.GetUserInformation()))
        End With
        Return a.ToString
    End Function


End Class
