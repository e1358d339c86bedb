' Represents an exception response carrying a state error and a service error, each a one-byte
' code checked against its enum.
Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class ExceptionResponsePdu
    Inherits Pdu

    Public Enum ExceptionStateErrorValues

        ServiceNotAllowed = 1
        ServiceUnknown = 2

    End Enum

    Public Enum ExceptionServiceErrorValues

        OperationNotPossible = 1
        ServiceNotSupported = 2
        OtherReason = 3

    End Enum

#Region "fields"

    ''' <summary>
    ''' The parameterless constructor leaves both fields at 0 until the setters are called, and
    ''' ToBytes then writes 00 00.
    ''' </summary>
    Protected field_service_error As ExceptionServiceErrorValues
    Protected field_state_error As ExceptionStateErrorValues

#End Region

#Region "methods"

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Reads the state byte, then the service byte, and removes both only after both pass the
    ''' check, so an unknown code throws with the buffer unchanged. For example, 01 02 gives
    ''' ServiceNotAllowed and ServiceNotSupported.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))
        Me.New()

        'Parse state error
        Dim state As Integer = data(0)
        If [Enum].IsDefined(GetType(ExceptionStateErrorValues), state) Then
            Me.field_state_error = state
        Else
            Throw New PduException(DriverStrings.ProtocolDLMS_ApplicationExceptionUnrecognizedState & _
                                   state.ToString)
        End If

        'Parse service error
        Dim service As Integer = data(1)
        If [Enum].IsDefined(GetType(ExceptionServiceErrorValues), service) Then
            Me.field_service_error = service
        Else
            Throw New PduException(DriverStrings.ProtocolDLMS_ApplicationExceptionUnrecognizedService & _
                                   service.ToString)
        End If
        data.RemoveRange(0, 2)

    End Sub

    Public Function ServiceError() As ExceptionServiceErrorValues
        Return Me.field_service_error
    End Function

    Public Sub SetServiceError(ByVal value As ExceptionServiceErrorValues)
        Me.field_service_error = value
    End Sub

    Public Function StateError() As ExceptionStateErrorValues
        Return Me.field_state_error
    End Function

    Public Sub SetStateError(ByVal value As ExceptionStateErrorValues)
        Me.field_state_error = value
    End Sub

    ''' <summary>
    ''' Emits only the two codes, in the order the constructor reads them; no type byte is written
    ''' here.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)

        'Construct list
        Dim list As New List(Of Byte)
        With list
            .Add(CByte(field_state_error))
            .Add(CByte(field_service_error))

        End With

        Return list

    End Function

    Public Overrides Function ToString() As String

        Dim sb As New StringBuilder
        With sb
            .AppendLine(DriverStrings.ProtocolDLMS_ApplicationExceptionResponseToString)
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_StateErrorToString, field_state_error))
            .Append(TextFormatter.ToText(DriverStrings.ProtocolDLMS_ServiceErrorToString, field_service_error))

        End With

        Return sb.ToString

    End Function

#End Region

End Class
