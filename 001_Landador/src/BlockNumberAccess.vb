' Models a sub-PDU that holds one unsigned 16-bit block number. The number is read from the front
' of a byte list and written back as only that number's bytes, and GetValue returns the same
' object.
Option Explicit On
Option Strict On

Imports Landador.Driver.Cosem

Friend NotInheritable Class BlockNumberAccess
    Inherits SubPDU

    Private mBlockNumber As TypeUnsigned16

    Public Sub New()
        MyBase.New(SubPduType.BlockNumberAccess)
    End Sub

    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        ' mBlockNumber stays Nothing until this constructor or SetBlockNumber runs, and Bytes
        ' reads it without a check.
        mBlockNumber = New TypeUnsigned16(b)
    End Sub

    Public Function GetBlockNumber() As TypeUnsigned16

        Return mBlockNumber
    End Function

    Public Sub SetBlockNumber(ByVal value As TypeUnsigned16)

        mBlockNumber = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)

        Get

            Dim result As New List(Of Byte)
            With result

                .AddRange(mBlockNumber.Bytes)
            End With

            Return result
        End Get
    End Property

    Public Overrides Function GetValue() As Object

        Return mBlockNumber
    End Function
End Class
