Imports Landador.Driver.Cosem

''' <summary>Set response for a data block.</summary>
Friend NotInheritable Class DataBlockSetResponse
    Inherits SubPDU
#Region "Setup"

    ''' <summary>
    ''' Body is invoke id and priority followed by a 32-bit block number. No access result is
    ''' carried.
    ''' </summary>
    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _blockNumber As TypeUnsigned32

    ''' <summary>
    ''' The parameterless constructor only sets the set-response-for-data-block sub-PDU type. Both
    ''' fields stay Nothing until they are assigned, so callers must set them before reading Bytes
    ''' or calling ToString.
    ''' </summary>
    Public Sub New()
        MyBase.New(SubPduType.SetResponseForDataBlock)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        ' Chaining to New() first sets the sub-PDU type before any field is parsed from the list.
        Me.New()

        ' Both fields are built from the same list, in body order. This parse order must stay in
        ' step with the order that Bytes writes them back.
        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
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

    Public Function GetBlockNumber() As TypeUnsigned32
        Return Me._blockNumber
    End Function

    Public Sub SetBlockNumber(ByVal blockNumber As TypeUnsigned32)
        Me._blockNumber = blockNumber
    End Sub

    ''' <summary>
    ''' Same order as parsed.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                ' Both fields must be set here. If either is Nothing, dereferencing its Bytes
                ' throws a NullReferenceException.
                .AddRange(Me._invokeIdAndPriority.Bytes)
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
            ' Each field gets its own labelled line.
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", Me._invokeIdAndPriority))
            .AppendLine(TextFormatter.ToText("BlockNumber: ", Me._blockNumber))
        End With

        Return strBuilder.ToString()
    End Function

    ''' <summary>
    ''' The response carries no data value, so this returns Nothing.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class
