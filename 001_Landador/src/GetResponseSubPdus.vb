' Two GET response sub-PDUs, each an invoke-id-and-priority followed by a payload: a normal result
' or a data block. Each has a byte-list constructor that builds the invoke id first and the
' payload second from the same list. Bytes writes them back in that same order. The parameterless
' constructors only set the SubPduType and leave both fields Nothing until the properties are
' assigned.
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetResponseNormalPdu
    Inherits SubPDU

    Private mInvokeId As InvokeIdAndPriority
    Private mValue As GetDataResultPdu

    Public Sub New()
        MyBase.New(SubPduType.GetResponseNormal)
    End Sub

    ''' <summary>
    ''' The invoke id is built from src before the result; swapping them would break the match with
    ''' the order Bytes writes.
    ''' </summary>
    Public Sub New(ByVal src As List(Of Byte))
        Me.New()
        Me.mInvokeId = New InvokeIdAndPriority(src)
        Me.mValue = New GetDataResultPdu(src)
    End Sub

    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return Me.mInvokeId
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            Me.mInvokeId = value
        End Set
    End Property

    Public Property Result() As GetDataResultPdu
        Get
            Return Me.mValue
        End Get
        Set(ByVal value As GetDataResultPdu)
            Me.mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Concatenates the invoke-id bytes and then the result bytes. Both fields must be set, or the
    ''' property throws NullReferenceException.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of System.Byte)
        Get
            Dim l As New List(Of Byte)
            With l
                .AddRange(Me.mInvokeId.Bytes)
                .AddRange(Me.mValue.Bytes)
            End With
            Return l
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim stdBuffer As New System.Text.StringBuilder
        With stdBuffer
            .AppendLine(TextFormatter.ToText("InvokeID:", Me.mInvokeId))
            .AppendLine("ValueType:")
            .AppendLine(TextFormatter.ToText(Me.mValue.ToString()))
            Return .ToString()
        End With
    End Function

    ''' <summary>
    ''' Always returns Nothing, whatever Result holds.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' Same layout as the normal response, but the payload after the invoke id is a DataBlockGPdu
''' instead of a data result.
''' </summary>
Friend NotInheritable Class GetResponseDataBlockPdu
    Inherits SubPDU

    Private mInvokeId As InvokeIdAndPriority
    Private mDataBlock As DataBlockGPdu

    Public Sub New()
        MyBase.New(SubPduType.GetResponseWithDataBlock)
    End Sub

    Public Sub New(ByVal src As List(Of Byte))
        Me.New()
        Me.mInvokeId = New InvokeIdAndPriority(src)
        ' Read after the invoke id, the same order Bytes writes them.
        Me.mDataBlock = New DataBlockGPdu(src)
    End Sub

    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return Me.mInvokeId
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            Me.mInvokeId = value
        End Set
    End Property

    Public Property DataBlock() As DataBlockGPdu
        Get
            Return Me.mDataBlock
        End Get
        Set(ByVal value As DataBlockGPdu)
            Me.mDataBlock = value
        End Set
    End Property

    ''' <summary>
    ''' Invoke-id bytes first, then data-block bytes; a Nothing field throws here.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of System.Byte)
        Get
            Dim l As New List(Of Byte)
            With l
                .AddRange(Me.mInvokeId.Bytes)
                .AddRange(Me.mDataBlock.Bytes)
            End With
            Return l
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim stdBuffer As New System.Text.StringBuilder
        With stdBuffer
            .AppendLine(TextFormatter.ToText("InvokeID:", Me.mInvokeId))
            .AppendLine(TextFormatter.ToText("DataBlock:", Me.mDataBlock))
            Return .ToString()
        End With
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
