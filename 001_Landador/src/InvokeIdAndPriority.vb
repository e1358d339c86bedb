Imports Landador.Driver.Cosem

''' <summary>
''' Invoke-Id-And-Priority, one byte: bits 0-3 the invoke id, bit 6 the service class (1 =
''' confirmed), bit 7 the priority (1 = high). For example New(1, True, False) is 0x41.
''' </summary>
Friend NotInheritable Class InvokeIdAndPriority

    Private mValue As Byte

    ''' <param name="invokeId">0 to 15.</param>
    ''' <param name="confirmed">Service class: True for a confirmed service.</param>
    ''' <param name="highPriority">Priority: True for high.</param>
    Public Sub New(ByVal invokeId As Integer, ByVal confirmed As Boolean, ByVal highPriority As Boolean)
        mValue = CByte(invokeId And &HF)
        If confirmed Then mValue = mValue Or CByte(&H40)
        If highPriority Then mValue = mValue Or CByte(&H80)
    End Sub

    ''' <summary>
    ''' Consumes one byte from the front of the shared list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        If bytes.Count = 0 Then Throw New PduException("Invoke-Id-And-Priority missing")
        mValue = bytes(0)
        bytes.RemoveAt(0)
    End Sub

    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Return New List(Of Byte)(New Byte() {mValue})
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("0x{0:X2} (id {1}, {2}, {3})", mValue, mValue And &HF, _
                             If((mValue And &H40) <> 0, "confirmed", "unconfirmed"), _
                             If((mValue And &H80) <> 0, "high", "normal"))
    End Function
End Class
