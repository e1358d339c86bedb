' Models a set response that carries an invoke-id-and-priority, a list of data access results and
' a 32-bit block number. It differs from the single-result response only in the middle field. That
' field is parsed by DataAccessResultList and written with its ToBytes method rather than a Bytes
' property. Parse order and write order are the same and must stay matched.
Imports Landador.Driver.Cosem

''' <summary>Set response for the last data block with list.</summary>
Friend NotInheritable Class LastDataBlockWithListSetResponse
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _resultList As DataAccessResultList
    Private _blockNumber As TypeUnsigned32

    Public Sub New()
        MyBase.New(SubPduType.SetResponseForLastDataBlockWithList)
    End Sub

    ''' <summary>
    ''' Reads the invoke id, then the result list, then the block number from the shared list. The
    ''' block number parser starts where the result list ended, so the order cannot be swapped.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._resultList = New DataAccessResultList(bytes)
        Me._blockNumber = New TypeUnsigned32(bytes)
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

    Public Function GetBlockNumber() As TypeUnsigned32
        Return Me._blockNumber
    End Function

    Public Sub SetBlockNumber(ByVal blockNumber As TypeUnsigned32)
        Me._blockNumber = blockNumber
    End Sub

    ''' <summary>
    ''' Writes the fields in parse order. All three must be set, since the parameterless constructor
    ''' leaves them Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._resultList.ToBytes())
                .AddRange(Me._blockNumber.Bytes)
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
            ' The "Result: " heading and the list text are written on separate lines.
            .AppendLine("Result: ")
            .AppendLine(TextFormatter.ToText(Me._resultList.ToString()))
            .AppendLine(TextFormatter.ToText("BlockNumber: ", Me._blockNumber))
        End With

        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class
