Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' Data-Access-Result: one byte, the reason a GET or READ item carries no data.
    ''' </summary>
    Public Class DataAccessResult
        Inherits SubPDU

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

        Private mValue As DataAccessResultValues

        Public Sub New()
            MyBase.New(SubPduType.DataAccessResult)
        End Sub

        ''' <summary>
        ''' Consumes one byte. A code outside the list is kept as its number.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = CType(BigEndian.Take(bytes, 1)(0), DataAccessResultValues)
        End Sub

        Public Property Value() As DataAccessResultValues
            Get
                Return mValue
            End Get
            Set(ByVal value As DataAccessResultValues)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(New Byte() {CByte(mValue)})
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

End Namespace
