' Holds two response bodies that parse from the front of a shared byte list and write back in the
' same order. The first is a set response carrying an invoke-id-and-priority and a list of data
' access results. The second is a single-write response made of a type byte with an optional data
' access result. In the single-write response, the type byte decides whether a result follows,
' both when parsing and when writing.
Imports Landador.Driver.Cosem

''' <summary>Set response with list.</summary>
Friend NotInheritable Class WithListSetResponse
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    ''' <summary>
    ''' Per-attribute results, parsed by DataAccessResultList and written back with its ToBytes
    ''' method.
    ''' </summary>
    Private _resultList As DataAccessResultList

    Public Sub New()
        MyBase.New(SubPduType.SetResponseWithList)
    End Sub

    ''' <summary>
    ''' Reads the invoke id and then the result list from the shared list. Nothing further is read
    ''' after the list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._resultList = New DataAccessResultList(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetResultList() As DataAccessResultList
        Return Me._resultList
    End Function

    Public Sub SetResultList(ByVal value As DataAccessResultList)
        Me._resultList = value
    End Sub

    ''' <summary>
    ''' Writes in parse order. The result list uses ToBytes rather than a Bytes property.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._resultList.ToBytes())
            End With
            Return byteList
        End Get
    End Property

#End Region


#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", Me._invokeIdAndPriority))
            .AppendLine("Result: ")
            ' The list text goes on its own line below the "Result: " heading.
            .AppendLine(TextFormatter.ToText(Me._resultList.ToString()))
        End With
        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class


''' <summary>Response to a single write.</summary>
Friend NotInheritable Class SingleWriteResponse
    Inherits SubPDU
#Region "Setup"

    ''' <summary>
    ''' The explicit byte values are the wire codes. 0 has no further fields, and 1 is followed by a
    ''' data access result.
    ''' </summary>
    Public Enum SingleWriteResponseType As Byte
        Success = 0
        DataAccessError = 1
    End Enum

#End Region

#Region "Fields"

    ''' <summary>
    ''' Set from the first byte on parsing and written back as the first byte by Bytes.
    ''' </summary>
    Private _singleWriteResponseType As SingleWriteResponseType
    ''' <summary>
    ''' Only filled for DataAccessError. It stays Nothing after a Success parse or the parameterless
    ''' constructor.
    ''' </summary>
    Private _result As DataAccessResult

#End Region

#Region "Setup"

    Public Sub New()
        MyBase.New(SubPduType.SingleWriteResponse)
    End Sub

    ''' <summary>
    ''' For example, a list starting with 0 yields Success and reads nothing more once that byte is
    ''' removed. A list starting with 1 yields DataAccessError and reads a result from the following
    ''' bytes. Any other first byte throws PduException.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Dim typeByte As Byte
        typeByte = bytes(0)

        bytes.RemoveAt(0)

        If System.Enum.IsDefined(GetType(SingleWriteResponseType), typeByte) Then
            Me._singleWriteResponseType = DirectCast(typeByte, SingleWriteResponseType)
            Select Case Me._singleWriteResponseType
                Case SingleWriteResponseType.Success
                    Exit Select

                Case SingleWriteResponseType.DataAccessError
                    Me._result = New DataAccessResult(bytes)
                    Exit Select
            End Select
        Else
            Throw New PduException("Unsupported SingleWriteResponse Type: " & typeByte.ToString())
        End If
    End Sub

#End Region

#Region "Properties"

    Public Function GetWriteResponseType() As SingleWriteResponseType
        Return Me._singleWriteResponseType
    End Function

    Public Sub SetWriteResponseType(ByVal value As SingleWriteResponseType)
        Me._singleWriteResponseType = value
    End Sub

    Public Function GetResult() As DataAccessResult
        Return Me._result
    End Function

    Public Sub SetResult(ByVal result As DataAccessResult)
        Me._result = result
    End Sub

    ''' <summary>
    ''' Writes the type byte, then the result only for DataAccessError. A result set on a Success
    ''' response is not written, and a DataAccessError with no result makes this throw on the
    ''' Nothing reference.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .Add(CByte(Me._singleWriteResponseType))

                Select Case Me._singleWriteResponseType
                    Case SingleWriteResponseType.Success
                        Exit Select

                    Case SingleWriteResponseType.DataAccessError
                        .AddRange(Me._result.Bytes)
                        Exit Select
                End Select
            End With

            Return byteList
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class
