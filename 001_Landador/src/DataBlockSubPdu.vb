' Holds one block of a block transfer sub-PDU: a last-block flag, a block number and the raw block
' bytes. The list constructor reads the three values off the front of a shared list in that order,
' and Bytes writes them back in the same order, so a parsed block re-encodes field for field.
Imports Landador.Driver.Cosem

Friend NotInheritable Class DataBlockSubPdu
    Inherits SubPDU

    Private _blockNumber As TypeUnsigned32
    Private _lastBlock As TypeBoolean
    Private _rawData As OctetString

    Public Sub New()
        MyBase.New(SubPduType.DataBlockSA)
    End Sub

    Public Sub New(ByVal data As List(Of Byte))
        ' Each value constructor takes its bytes from the front of the same list, so the order
        ' here must match the order in Bytes.
        Me.New()
        _lastBlock = New TypeBoolean(data)
        _blockNumber = New TypeUnsigned32(data)
        _rawData = New OctetString(data)
    End Sub

    Public Function GetBlockNumber() As TypeUnsigned32
        Return _blockNumber
    End Function

    Public Sub SetBlockNumber(ByVal value As TypeUnsigned32)
        _blockNumber = value
    End Sub

    Public Function GetLastBlock() As TypeBoolean
        Return _lastBlock
    End Function

    Public Sub SetLastBlock(ByVal value As TypeBoolean)
        _lastBlock = value
    End Sub

    Public Function GetRawData() As OctetString
        Return _rawData
    End Function

    Public Sub SetRawData(ByVal value As OctetString)
        _rawData = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            ' All three fields must be set before encoding; the parameterless constructor leaves
            ' them Nothing, and reading Bytes then throws.
            Dim a As New List(Of Byte)
            With a
                .AddRange(_lastBlock.Bytes)
                .AddRange(_blockNumber.Bytes)
                .AddRange(_rawData.Bytes)
            End With
            Return a
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim a As New Text.StringBuilder
        With a
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213119), _blockNumber))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213261), _lastBlock))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213234), _rawData))
        End With
        Return a.ToString
    End Function

    ''' <summary>
    ''' Returns Nothing whatever the fields hold.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
