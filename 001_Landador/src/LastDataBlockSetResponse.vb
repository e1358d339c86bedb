' Models a set response that carries an invoke-id-and-priority, a single data access result and a
' 32-bit block number, and converts it between a byte list and an object. The byte-list
' constructor reads the three fields in that order from one shared list. Bytes writes them back in
' the same order, so the parse and the write have to be changed together.
Imports Landador.Driver.Cosem

''' <summary>Set response for the last data block.</summary>
Friend NotInheritable Class LastDataBlockSetResponse
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _result As DataAccessResult
    Private _blockNumber As TypeUnsigned32

    Public Sub New()
        MyBase.New(SubPduType.SetResponseForLastDataBlock)
    End Sub

    ''' <summary>
    ''' Builds the response from the front of a received list. Each field parser is handed the same
    ''' list in turn, so the order of these three calls fixes the order the fields are read in.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._result = New DataAccessResult(bytes)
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

    Public Function GetResult() As DataAccessResult
        Return Me._result
    End Function

    Public Sub SetResult(ByVal result As DataAccessResult)
        Me._result = result
    End Sub

    Public Function GetBlockNumber() As TypeUnsigned32
        Return Me._blockNumber
    End Function

    Public Sub SetBlockNumber(ByVal blockNumber As TypeUnsigned32)
        Me._blockNumber = blockNumber
    End Sub

    ''' <summary>
    ''' Concatenates the field encodings in parse order. All three fields must be assigned first,
    ''' because the parameterless constructor leaves them Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._result.Bytes)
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
            ' The heading and the result text go on separate lines.
            .AppendLine("Result: ")
            .AppendLine(TextFormatter.ToText(Me._result.ToString()))
            .AppendLine(TextFormatter.ToText("BlockNumber: ", Me._blockNumber))
        End With

        Return strBuilder.ToString()
    End Function

    ''' <summary>
    ''' Carries no single value and always returns Nothing.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region
End Class
