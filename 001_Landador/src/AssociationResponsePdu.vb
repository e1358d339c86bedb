' Parses and builds an association response as a sequence of tagged fields, each held in its own
' object. The list constructor consumes the byte buffer in place and passes each field tag to the
' matching sub-type's constructor. That constructor must remove exactly its own bytes so the loop
' lands on the next tag. The user-information field carries a nested PDU decoded through
' PduEnvelope and stored as either an initiate response or a confirmed service error. ToBytes
' writes the fields in a fixed order and fills in the overall length at the end.
Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class AssociationResponsePdu
    Inherits Pdu

#Region "Properties"
    Private field_application_context_name As ObjectIdentifierBytes
    Private field_result As AssociationResult
    Private field_mechanism_name As AuthenticationIdentifier
    Private field_protocol_version As ProtocolVersion
    Private field_acse_requirements As SingleBitString
    Private field_responding_ap_title As OctetStringBuffer
    Private field_authentication_value As AuthenticationValue
    Private field_result_source_diagnostic As ResultSourceDiagnostic
    Private field_initiate_response As InitiateResponsePdu
    Private field_confirmed_service_error As ConfirmedServiceError

#End Region

#Region "Methods"
    Public Sub New()
        _pduType = PduType.AssociationResponse
    End Sub

    ''' <summary>
    ''' The buffer must hold only this PDU, because the loop runs until the buffer is empty and any
    ''' byte in tag position outside the known set throws. Fields may arrive in any order, and a
    ''' repeated tag overwrites the earlier value.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))
        Me.New()

        'Remove tag
        data.RemoveAt(0)

        'Parse tag
        While data.Count > 0

            Dim innerTag As Byte
            Dim tag As Byte = data(0)
            data.RemoveAt(0)
            Dim envelope As PduEnvelope

            Select Case tag

                ' For A1, A2, A4, AA and BE, the byte after the tag is skipped as the field length
                ' without being checked. The next byte must be the expected inner tag, and the
                ' sub-constructor then reads what follows.
                Case &HA1 'Application Context Name
                    data.RemoveAt(0)
                    innerTag = data(0)
                    data.RemoveAt(0)
                    If innerTag <> &H6 Then Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSize & innerTag.ToString)
                    field_application_context_name = New ObjectIdentifierBytes(data)
                Case &HA2 'Associate Result
                    data.RemoveAt(0)
                    innerTag = data(0)
                    data.RemoveAt(0)
                    If innerTag <> &H2 Then Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSize & innerTag.ToString)
                    field_result = New AssociationResult(data)
                ' A3, 88, 89 and 80 consume nothing after the tag here, so those constructors
                ' start at the byte that follows it.
                Case &HA3 'Result Source Diagnostic
                    field_result_source_diagnostic = New ResultSourceDiagnostic(data)
                Case &HA4 'Responding AP Title
                    data.RemoveAt(0)
                    innerTag = data(0)
                    data.RemoveAt(0)
                    If innerTag <> &H4 Then Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSize & innerTag.ToString)
                    field_responding_ap_title = New OctetStringBuffer(data)
                Case &HAA 'Responding Authentication Value
                    data.RemoveAt(0)
                    innerTag = data(0)
                    data.RemoveAt(0)
                    If innerTag <> &H80 Then Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSize & innerTag.ToString)
                    field_authentication_value = New AuthenticationValue(data)
                Case &HBE 'User Information
                    data.RemoveAt(0)
                    innerTag = data(0)
                    data.RemoveAt(0)
                    If innerTag <> &H4 Then Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSize & innerTag.ToString)
                    ' The envelope consumes its own length prefix and the nested PDU; only an
                    ' initiate response or a confirmed service error is accepted.
                    envelope = New PduEnvelope(data)
                    With envelope
                        If TypeOf .Pdu() Is InitiateResponsePdu Then
                            field_initiate_response = DirectCast(.Pdu(), InitiateResponsePdu)
                        ElseIf TypeOf .Pdu() Is ConfirmedServiceError Then
                            field_confirmed_service_error = DirectCast(.Pdu(), ConfirmedServiceError)
                        Else
                            Throw New PduException(DriverStrings.ProtocolDLMS_ApplicationAssociateResponseUnrecognizedPdu)
                        End If
                    End With
                Case &H88 'Responder ACSE Requirements
                    field_acse_requirements = New SingleBitString(data)
                Case &H89 'Mechanism Name
                    field_mechanism_name = New AuthenticationIdentifier(data)
                Case &H80 'Protocol Version
                    field_protocol_version = New ProtocolVersion(data)
                Case Else
                    Throw New PduException(DriverStrings.ProtocolDLMS_ApplicationAssociateResponseUnrecognizedTag & tag.ToString)
            End Select

            'Tag passed, look for next

        End While
    End Sub

    Public Function GetApplicationContextName() As ObjectIdentifierBytes
        Return Me.field_application_context_name
    End Function

    Public Sub SetApplicationContextName(ByVal value As ObjectIdentifierBytes)
        Me.field_application_context_name = value
    End Sub

    Public Function GetAssociationResult() As AssociationResult
        Return Me.field_result
    End Function

    Public Sub SetAssociationResult(ByVal value As AssociationResult)
        Me.field_result = value
    End Sub

    Public Function GetAuthenticationIdentifier() As AuthenticationIdentifier
        Return Me.field_mechanism_name
    End Function

    Public Sub SetAuthenticationIdentifier(ByVal value As AuthenticationIdentifier)
        Me.field_mechanism_name = value
    End Sub

    Public Function GetProtocolVersion() As ProtocolVersion
        Return Me.field_protocol_version
    End Function

    Public Sub SetProtocolVersion(ByVal value As ProtocolVersion)
        Me.field_protocol_version = value
    End Sub

    Public Function GetResponderAcseRequirements() As SingleBitString
        Return Me.field_acse_requirements
    End Function

    Public Sub SetResponderAcseRequirements(ByVal value As SingleBitString)
        Me.field_acse_requirements = value
    End Sub

    Public Function GetRespondingApTitle() As OctetStringBuffer
        Return Me.field_responding_ap_title
    End Function

    Public Sub SetRespondingApTitle(ByVal value As OctetStringBuffer)
        Me.field_responding_ap_title = value
    End Sub

    Public Function GetRespondingAuthenticationValue() As AuthenticationValue
        Return Me.field_authentication_value
    End Function

    Public Sub SetRespondingAuthenticationValue(ByVal value As AuthenticationValue)
        Me.field_authentication_value = value
    End Sub

    Public Function GetResultSourceDiagnostic() As ResultSourceDiagnostic
        Return Me.field_result_source_diagnostic
    End Function

    Public Sub SetResultSourceDiagnostic(ByVal value As ResultSourceDiagnostic)
        Me.field_result_source_diagnostic = value
    End Sub

    ''' <summary>
    ''' Wraps whichever nested PDU is set in a new envelope on each call, preferring the initiate
    ''' response. With neither set it returns Nothing, which ToBytes rejects.
    ''' </summary>
    Public Function GetUserInformation() As PduEnvelope
        If field_initiate_response IsNot Nothing Then
            Return New PduEnvelope(field_initiate_response)
        End If
        If field_confirmed_service_error IsNot Nothing Then
            Return New PduEnvelope(field_confirmed_service_error)
        End If
        Return Nothing
    End Function

    Public Function GetInitiateResponse() As InitiateResponsePdu
        Return Me.field_initiate_response
    End Function

    ''' <summary>
    ''' A non-null value clears the confirmed service error, and SetConfirmedServiceError does the
    ''' reverse, so the setters never leave both set.
    ''' </summary>
    Public Sub SetInitiateResponse(ByVal value As InitiateResponsePdu)
        Me.field_initiate_response = value
        If field_initiate_response IsNot Nothing Then
            field_confirmed_service_error = Nothing
        End If
    End Sub

    Public Function GetConfirmedServiceError() As ConfirmedServiceError
        Return Me.field_confirmed_service_error
    End Function

    Public Sub SetConfirmedServiceError(ByVal value As ConfirmedServiceError)
        Me.field_confirmed_service_error = value
        If field_confirmed_service_error IsNot Nothing Then
            field_initiate_response = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the PDU type and a placeholder length, then the fields in this order: 80, A1, A2, A3,
    ''' A4, 88, 89, AA and BE. A1, A2, A3 and BE are required and throw a PduException when absent;
    ''' the other fields are written only when set.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)
        Dim ris As New List(Of Byte)

        With ris
            .Add(PduType.AssociationResponse)
            .Add(0)

            If field_protocol_version IsNot Nothing Then
                .Add(&H80)
                .AddRange(field_protocol_version.Bytes)
            End If

            If field_application_context_name Is Nothing Then
                Throw New PduException(DriverStrings.ProtocolDLMS_ApplicationContextNameMissing)
            End If
            .Add(&HA1)
            ' The field length counts the inner tag byte plus the value, so a 7-byte object
            ' identifier becomes A1 08 06 followed by the 7 bytes. CByte throws OverflowException
            ' if a length exceeds 255.
            .Add(CByte(field_application_context_name.Bytes.Count + 1))
            .Add(&H6)
            .AddRange(field_application_context_name.Bytes)

            If field_result Is Nothing Then
                Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultMissing)
            End If
            .Add(&HA2)
            ' For example, result bytes 01 00 (Accepted) are emitted as A2 03 02 01 00.
            .Add(CByte(field_result.ResultBytes().Count + 1))
            .Add(&H2)
            .AddRange(field_result.ResultBytes())

            If field_result_source_diagnostic Is Nothing Then
                Throw New PduException(DriverStrings.ProtocolDLMS_ResultSourceDiagnosticMissing)
            End If
            .Add(&HA3)
            .AddRange(field_result_source_diagnostic.ToBytes())

            If field_responding_ap_title IsNot Nothing Then
                .Add(&HA4)
                .Add(CByte(field_responding_ap_title.Bytes.Count + 1))
                .Add(&H4)
                .AddRange(field_responding_ap_title.Bytes)
            End If

            If field_acse_requirements IsNot Nothing Then
                .Add(&H88)
                .AddRange(field_acse_requirements.Bytes)
            End If

            If field_mechanism_name IsNot Nothing Then
                .Add(&H89)
                .AddRange(field_mechanism_name.Bytes)
            End If

            If field_authentication_value IsNot Nothing Then
                .Add(&HAA)
                .Add(CByte(field_authentication_value.Bytes.Count + 1))
                .Add(&H80)
                .AddRange(field_authentication_value.Bytes)
            End If

            If GetUserInformation() Is Nothing Then
                Throw New PduException(DriverStrings.ProtocolDLMS_UserInformationMissing)
            End If
            .Add(&HBE)
            ' The envelope bytes already include the nested PDU's own length prefix; the outer
            ' length adds 1 for the 04 inner tag.
            .Add(CByte(GetUserInformation().PduBytes().Count + 1))
            .Add(&H4)
            .AddRange(GetUserInformation().PduBytes())

            ' Fills in the overall length as the count of bytes after the type and length bytes,
            ' so a 40-byte list stores 38.
            ris(1) = CByte(ris.Count - 2)
        End With

        Return ris
    End Function

    ''' <summary>
    ''' Null optional fields are passed to TextFormatter as they are. A present diagnostic gets a
    ''' header line followed by its own formatted text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder

        With sb
            .AppendLine(DriverStrings.ProtocolDLMS_ApplicationAssociateResponseToString_Header)
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_ProtocolVersionToString, field_protocol_version))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_APDUResponseToString, field_application_context_name))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_ResultToString, field_result))
            If (field_result_source_diagnostic Is Nothing) Then
                .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_ResultSourceDiagnosticToString, Nothing))
            Else
                sb.AppendLine(DriverStrings.ProtocolDLMS_ResultSourceDiagnosticToString_Header)
                sb.AppendLine(TextFormatter.ToText(field_result_source_diagnostic.ToString()))
            End If
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_RespondingAPTitleToString, field_responding_ap_title))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_AcseRequirementsToString, field_acse_requirements))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_MechanismNameToString, field_mechanism_name))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_AuthenticationValueToString, field_authentication_value))
            .Append(TextFormatter.ToText(DriverStrings.ProtocolDLMS_UserInformationToString, GetUserInformation()))
        End With

        Return sb.ToString

    End Function
#End Region

End Class
