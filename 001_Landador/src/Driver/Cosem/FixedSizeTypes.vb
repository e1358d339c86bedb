Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' Big-endian helpers shared by the fixed-size A-XDR types.
    ''' </summary>
    Friend NotInheritable Class BigEndian
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Removes count bytes from the front of the shared list and returns them in host order
        ''' (reversed on little-endian machines), ready for BitConverter.
        ''' </summary>
        Public Shared Function Take(ByVal bytes As List(Of Byte), ByVal count As Integer) As Byte()
            Dim raw As Byte() = Consume(bytes, count, "A-XDR")
            If BitConverter.IsLittleEndian Then Array.Reverse(raw)
            Return raw
        End Function

        ''' <summary>
        ''' Removes count bytes from the front of the shared list and returns them in wire order;
        ''' what names the type in the PduException thrown when fewer are left.
        ''' </summary>
        Public Shared Function Consume(ByVal bytes As List(Of Byte), ByVal count As Integer, ByVal what As String) As Byte()
            If bytes.Count < count Then
                Throw New PduException(what & ": " & count.ToString & " bytes expected, " & bytes.Count.ToString & " left")
            End If
            Dim raw As Byte() = bytes.GetRange(0, count).ToArray
            bytes.RemoveRange(0, count)
            Return raw
        End Function

        ''' <summary>
        ''' Turns BitConverter output into wire (big-endian) order.
        ''' </summary>
        Public Shared Function Wire(ByVal raw As Byte()) As List(Of Byte)
            If BitConverter.IsLittleEndian Then Array.Reverse(raw)
            Return New List(Of Byte)(raw)
        End Function
    End Class

    ''' <summary>
    ''' Base of the fixed-size A-XDR types: it holds the value and builds Bytes, GetValue and
    ''' ToString on two overrides, FromHost (octets in host order to value) and ToHost (back).
    ''' </summary>
    Public MustInherit Class FixedSizeType(Of T)
        Inherits SubPDU
        Protected mValue As T

        Protected Sub New(ByVal kind As SubPduType)
            MyBase.New(kind)
        End Sub

        ''' <summary>
        ''' Consumes size bytes from the front of the shared list as the value.
        ''' </summary>
        Protected Sub New(ByVal kind As SubPduType, ByVal bytes As List(Of Byte), ByVal size As Integer)
            Me.New(kind)
            mValue = FromHost(BigEndian.Take(bytes, size))
        End Sub

        Public Property Value() As T
            Get
                Return mValue
            End Get
            Set(ByVal value As T)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return BigEndian.Wire(ToHost())
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function

        ''' <summary>The value from its octets in host order (as BigEndian.Take gives them).</summary>
        Protected MustOverride Function FromHost(ByVal raw As Byte()) As T

        ''' <summary>The value's octets in host order (as BitConverter gives them).</summary>
        Protected MustOverride Function ToHost() As Byte()
    End Class

    ''' <summary>A-XDR boolean (tag 3): one byte, 0 is False.</summary>
    Public Class TypeBoolean
        Inherits FixedSizeType(Of Boolean)

        Public Sub New()
            MyBase.New(SubPduType.TypeBoolean)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeBoolean, bytes, 1)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As Boolean
            Return raw(0) <> 0
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return New Byte() {CByte(If(mValue, 1, 0))}
        End Function
    End Class

    ''' <summary>A-XDR unsigned (tag 17): one byte.</summary>
    Public Class TypeUnsigned8
        Inherits FixedSizeType(Of Byte)

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned8)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeUnsigned8, bytes, 1)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As Byte
            Return raw(0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return New Byte() {mValue}
        End Function
    End Class

    ''' <summary>A-XDR long-unsigned (tag 18): two bytes, big-endian.</summary>
    Public Class TypeUnsigned16
        Inherits FixedSizeType(Of UShort)

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned16)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeUnsigned16, bytes, 2)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As UShort
            Return BitConverter.ToUInt16(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR double-long-unsigned (tag 6): four bytes, big-endian.</summary>
    Public Class TypeUnsigned32
        Inherits FixedSizeType(Of UInteger)

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeUnsigned32, bytes, 4)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As UInteger
            Return BitConverter.ToUInt32(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR long64-unsigned (tag 21): eight bytes, big-endian.</summary>
    Public Class TypeUnsigned64
        Inherits FixedSizeType(Of ULong)

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeUnsigned64, bytes, 8)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As ULong
            Return BitConverter.ToUInt64(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR integer (tag 15): one signed byte.</summary>
    Public Class TypeInteger8
        Inherits FixedSizeType(Of SByte)

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger8)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeInteger8, bytes, 1)
        End Sub

        Protected Overrides Function FromHost(ByVal raw As Byte()) As SByte
            Dim b As Byte = raw(0)
            Return CSByte(If(b > 127, CInt(b) - 256, CInt(b)))
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return New Byte() {CByte(mValue And &HFF)}
        End Function
    End Class

End Namespace
