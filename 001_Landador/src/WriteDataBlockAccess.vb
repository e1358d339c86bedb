' Models the data block access part of a write: a last-block flag followed by a 16-bit block
' number. The constructor reads them in that order from the shared list, and Bytes writes them in
' the same order.
Imports Landador.Driver.Cosem

''' <summary>Data block access of a write.</summary>
Friend NotInheritable Class WriteDataBlockAccess
    Inherits SubPDU
#Region "Fields"

    Private _blockNumber As TypeUnsigned16
    Private _lastBlock As TypeBoolean
#End Region

#Region "Setup"

    Public Sub New()
        MyBase.New(SubPduType.WriteDataBlockAccess)
    End Sub

    ''' <summary>
    ''' The flag is read before the block number, even though the fields are declared the other way
    ''' round. The wire order is what counts here.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._lastBlock = New TypeBoolean(bytes)
        Me._blockNumber = New TypeUnsigned16(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetBlockNumber() As TypeUnsigned16
        Return Me._blockNumber
    End Function

    Public Sub SetBlockNumber(ByVal blockNumber As TypeUnsigned16)
        Me._blockNumber = blockNumber
    End Sub

    Public Function GetLastBlock() As TypeBoolean
        Return Me._lastBlock
    End Function

    Public Sub SetLastBlock(ByVal lastBlock As TypeBoolean)
        Me._lastBlock = lastBlock
    End Sub

    ''' <summary>
    ''' Same order as the constructor: flag, then block number. Both must be set before this is
    ''' read.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._lastBlock.Bytes)
                .AddRange(Me._blockNumber.Bytes)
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
