Namespace Driver.Cosem

    ''' <summary>
    ''' Data-Access-Result: one byte, the reason a GET or READ item carries no data.
    ''' </summary>
    Public Class DataAccessResult
        Inherits FixedSizeType(Of DataAccessResult.DataAccessResultValues)

        Public Enum DataAccessResultValues As Byte
            Success = 0
            HardwareFault = 1
            TemporaryFailure = 2
            ReadWriteDenied = 3
            ObjectUndefined = 4
            ObjectClassInconsistent = 9
            ObjectUnavailable = 11
            TypeUnmatched = 12
            ScopeOfAccessViolated = 13
            DataBlockUnavailable = 14
            LongGetAborted = 15
            NoLongGetInProgress = 16
            LongSetAborted = 17
            NoLongSetInProgress = 18
            DataBlockNumberInvalid = 19
            OtherReason = 250
        End Enum

        Public Sub New()
            MyBase.New(SubPduType.DataAccessResult)
        End Sub

        ''' <summary>
        ''' Consumes one byte. A code outside the list is kept as its number.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.DataAccessResult, bytes, 1)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As DataAccessResultValues
            Return CType(raw(0), DataAccessResultValues)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return New Byte() {CByte(mValue)}
        End Function
    End Class

End Namespace
