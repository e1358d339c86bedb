Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' Short name (ObjectName) of an attribute or method: two bytes, big-endian.
    ''' </summary>
    Public Class ObjectName
        Inherits FixedSizeType(Of UShort)

        Public Sub New()
            MyBase.New(SubPduType.ObjectName)
        End Sub

        ''' <summary>
        ''' Consumes two bytes from the front of the shared list.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.ObjectName, bytes, 2)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As UShort
            Return BitConverter.ToUInt16(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function

        ''' <summary>
        ''' Hexadecimal, as short names are usually written, e.g. "0xFA08".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "0x" & mValue.ToString("X4")
        End Function
    End Class

    ''' <summary>
    ''' Cosem-Object-Instance-Id: the six bytes of a logical name, without tag or length.
    ''' </summary>
    Public Class InstanceId
        Inherits SubPDU

        Private Const Size As Integer = 6
        Private mValue As Byte()

        Public Sub New()
            MyBase.New(SubPduType.InstanceId)
            mValue = New Byte(Size - 1) {}
        End Sub

        ''' <summary>
        ''' Takes the value of the logical name; it must have six bytes.
        ''' </summary>
        Public Sub New(ByVal logicalName As OctetString)
            Me.New()
            If logicalName Is Nothing OrElse logicalName.Value.Length <> Size Then
                Throw New PduException("InstanceId: a logical name of 6 bytes is required")
            End If
            mValue = CType(logicalName.Value.Clone, Byte())
        End Sub

        ''' <summary>
        ''' Consumes exactly six bytes (no length) from the front of the shared list.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BigEndian.Consume(bytes, Size, "InstanceId")
        End Sub

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(mValue)
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Dim os As New OctetString
            os.Value = mValue
            Return os.ToString
        End Function
    End Class

End Namespace
