' Holds one get-data result, either a data value or a data-access result, chosen by a leading
' choice byte. The list constructor reads that byte and passes the rest of the buffer to the
' matching type. Bytes writes the choice byte back ahead of that object's bytes.
Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetDataResultPdu
    Inherits SubPDU

#Region "Enum"

    Public Enum GetDataResultType As Byte
        Data = 0
        DataAccessResult = 1

    End Enum

#End Region

#Region "Constructors"

    Public Sub New()

        MyBase.New(SubPduType.GetDataResult)

    End Sub

    ''' <summary>
    ''' The choice byte is removed before it is checked, so an unknown value throws after one byte
    ''' has already been consumed. For example, a buffer starting with 01 builds a DataAccessResult
    ''' from the bytes after it.
    ''' </summary>
    Public Sub New(ByVal buffer As List(Of Byte))

        Me.New()

        'Parse data
        Dim value As Byte = buffer(0)
        buffer.RemoveAt(0)

        'Instance, 0=DATA, 1=DATA_ACCESS_RESULT
        If [Enum].IsDefined(GetType(GetDataResultType), value) Then
            field_result_type = value

            Select Case field_result_type
                Case GetDataResultType.Data
                    field_data_result = New Data(buffer)
                Case GetDataResultType.DataAccessResult
                    field_data_access_result = New DataAccessResult(buffer)

            End Select

        Else
            Throw New PduException(DriverStrings.ProtocolDLMS_GetDataResultUnrecognizedType & value.ToString)
        End If

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Parsing fills only the field that matches the result type; the other one stays Nothing.
    ''' </summary>
    Private field_result_type As GetDataResultType
    Private field_data_result As Data
    Private field_data_access_result As DataAccessResult

#End Region

#Region "Methods"

    Public Function ResultKind() As GetDataResultType
        Return Me.field_result_type
    End Function

    Public Sub SetResultKind(ByVal value As GetDataResultType)
        Me.field_result_type = value
    End Sub

    Public Function AccessResult() As DataAccessResult
        Return Me.field_data_access_result
    End Function

    Public Sub SetAccessResult(ByVal value As DataAccessResult)
        Me.field_data_access_result = value
    End Sub

    Public Function DataValue() As Data
        Return Me.field_data_result
    End Function

    Public Sub SetDataValue(ByVal value As Data)
        Me.field_data_result = value
    End Sub

    ''' <summary>
    ''' Reads only the field selected by the result type. After SetResultKind, the matching setter
    ''' must also be called, or that field is Nothing and AddRange throws.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get

            Dim ris As New List(Of Byte)

            'Write type
            With ris
                .Add(field_result_type)
                Select Case field_result_type
                    Case GetDataResultType.Data
                        .AddRange(field_data_result.Bytes)
                    Case GetDataResultType.DataAccessResult
                        .AddRange(field_data_access_result.Bytes)
                End Select

            End With

            Return ris

        End Get

    End Property

    ''' <summary>
    ''' Data results print their own text, while access results get a labelled line.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder

        With sb
            Select Case field_result_type
                Case GetDataResultType.Data
                    .Append(field_data_result.ToString)
                Case GetDataResultType.DataAccessResult
                    .Append(TextFormatter.ToText(DriverStrings.ProtocolDLMS_GetDataResultDataAccessResultToString, field_data_access_result.ToString))
            End Select

        End With

        Return sb.ToString

    End Function

    Public Overrides Function GetValue() As Object

        Return Nothing

    End Function

#End Region

End Class
