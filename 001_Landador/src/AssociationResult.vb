' Holds an association result code and reads or writes it as two bytes: a fixed 01 followed by the
' code.
Imports Landador.Driver.Cosem

Friend NotInheritable Class AssociationResult

    Public Enum AssociationResultValues
        Accepted = 0
        RejectedPermanent = 1
        RejectedTransient = 2
    End Enum

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Checks the fixed 01 and that the code is 0, 1 or 2 before removing anything, so a rejected
    ''' buffer is left unchanged. On success exactly two bytes are consumed; for example, 01 02
    ''' gives RejectedTransient.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))
        Me.New()

        'parse tag
        Dim value As Integer = data(0)
        If value <> &H1 Then
            Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSourceDiagnosticUnrecognizedTag & value.ToString)
        End If

        'parse result
        Dim result As Integer = data(1)
        If [Enum].IsDefined(GetType(AssociationResultValues), result) Then
            field_result = result
        Else
            Throw New PduException(DriverStrings.ProtocolDLMS_AssociateResultSourceDiagnosticUnrecognizedResult & result.ToString)
        End If

        data.RemoveRange(0, 2)

    End Sub

#End Region

#Region "Properties"

    Private field_result As AssociationResultValues

#End Region

#Region "Methods"

    Public Function ResultCode() As AssociationResultValues
        Return Me.field_result
    End Function

    Public Sub SetResultCode(ByVal value As AssociationResultValues)
        Me.field_result = value
    End Sub

    ''' <summary>
    ''' Mirrors the constructor's layout, so the output parses back to the same code.
    ''' </summary>
    Public Function ResultBytes() As List(Of Byte)

        Dim ris As New List(Of Byte)
        With ris
            .Add(&H1)
            .Add(CByte(field_result))

        End With

        Return ris

    End Function

    Public Overrides Function ToString() As String

        Return field_result.ToString()

    End Function

#End Region

End Class
