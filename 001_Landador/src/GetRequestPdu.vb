' Models a get request as a request-type byte plus a sub-request object of the matching kind,
' parsed from bytes and written back to bytes.
Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetRequestPdu
    Inherits Pdu

#Region "Properties"

    Protected field_request_type As GetTypeEnum
    Protected field_get_request As SubPDU

#End Region

#Region "Methods"

    Public Sub New()
        _pduType = PduType.GetRequest
    End Sub

    ''' <summary>
    ''' Consumes the request-type byte before checking it, then lets the chosen sub-request
    ''' constructor read the rest; for example, a Next type byte builds a GetRequestNext.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))
        Me.New()

        'Parse get request
        Dim requestType As Byte = data(0)
        data.RemoveAt(0)
        If [Enum].IsDefined(GetType(GetTypeEnum), requestType) Then
            field_request_type = requestType

            Select Case field_request_type
                Case GetTypeEnum.Normal
                    field_get_request = New GetRequestNormal(data)
                Case GetTypeEnum.Next
                    field_get_request = New GetRequestNext(data)
                Case GetTypeEnum.WithList
                    field_get_request = New GetRequestWithList(data)

            End Select
        Else
            Throw New PduException(DriverStrings.ProtocolDLMS_GetRequestUnrecognizedType & _
                                   requestType.ToString)
        End If

    End Sub

    Public Function GetRequestType() As GetTypeEnum
        Return Me.field_request_type
    End Function

    Public Sub SetRequestType(ByVal value As GetTypeEnum)
        Me.field_request_type = value
    End Sub

    Public Function SubRequest() As SubPDU
        Return Me.field_get_request
    End Function

    ''' <summary>
    ''' The type and the sub-request are set independently, so callers must keep them matched.
    ''' ToString casts the sub-request to the class named by the type and throws
    ''' InvalidCastException on a mismatch.
    ''' </summary>
    Public Sub SetSubRequest(ByVal value As SubPDU)
        Me.field_get_request = value
    End Sub

    ''' <summary>
    ''' The layout is the PDU type byte, the request-type byte, then the sub-request bytes; a
    ''' missing sub-request throws.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)

        Dim ris As New List(Of Byte)
        With ris
            .Add(CByte(_pduType))
            .Add(CByte(field_request_type))
            .AddRange(field_get_request.Bytes)

        End With

        Return ris
    End Function

    Public Overrides Function ToString() As String

        Dim sb As New StringBuilder
        With sb

            .AppendLine(DriverStrings.ProtocolDLMS_GetRequestDUToString & field_request_type.ToString)

            Select Case field_request_type
                Case GetTypeEnum.Normal
                    .Append(TextFormatter.ToText(CType(field_get_request, GetRequestNormal).ToString))
                Case GetTypeEnum.Next
                    .Append(TextFormatter.ToText(CType(field_get_request, GetRequestNext).ToString))
                Case GetTypeEnum.WithList
                    .Append(TextFormatter.ToText(CType(field_get_request, GetRequestWithList).ToString))
            End Select

        End With

        Return sb.ToString

    End Function

#End Region

End Class
