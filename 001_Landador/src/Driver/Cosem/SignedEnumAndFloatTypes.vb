Namespace Driver.Cosem

    ''' <summary>A-XDR long (tag 16): two bytes, big-endian, signed.</summary>
    Public Class TypeInteger16
        Inherits FixedSizeType(Of Short)

        ''' <summary>
        ''' The parameterless constructor leaves the value at zero; set Value before reading Bytes
        ''' to encode another number.
        ''' </summary>
        Public Sub New()
            MyBase.New(SubPduType.TypeInteger16)
        End Sub

        ''' <summary>
        ''' Consumes two bytes from the front of the shared list, so items must be constructed in
        ''' wire order; with fewer than two left a PduException is thrown and the list is unchanged.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeInteger16, bytes, 2)
        End Sub

        ''' <summary>
        ''' Take has already reversed the octets to host order, so BitConverter reads them directly:
        ''' wire FF FE gives -2.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Short
            Return BitConverter.ToInt16(raw, 0)
        End Function

        ''' <summary>
        ''' GetBytes yields host order; the inherited Bytes property reverses it back, so -2 goes
        ''' out as FF FE.
        ''' </summary>
        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR double-long (tag 5): four bytes, big-endian, signed.</summary>
    Public Class TypeInteger32
        Inherits FixedSizeType(Of Integer)

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeInteger32, bytes, 4)
        End Sub

        ''' <summary>
        ''' Same path as the 16-bit type with four octets: wire 00 00 01 00 gives 256.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Integer
            Return BitConverter.ToInt32(raw, 0)
        End Function

        ''' <summary>
        ''' Four host-order octets, put in wire order by Bytes.
        ''' </summary>
        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR long64 (tag 20): eight bytes, big-endian, signed.</summary>
    Public Class TypeInteger64
        Inherits FixedSizeType(Of Long)

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeInteger64, bytes, 8)
        End Sub

        ''' <summary>
        ''' Eight octets: wire 00 00 00 00 00 00 00 01 gives 1.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Long
            Return BitConverter.ToInt64(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR enum (tag 22): one byte.</summary>
    Public Class TypeEnum
        Inherits FixedSizeType(Of Byte)

        Public Sub New()
            MyBase.New(SubPduType.TypeEnum)
        End Sub

        ''' <summary>
        ''' A single byte needs no reordering, since reversing one element leaves it as it is.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeEnum, bytes, 1)
        End Sub

        ''' <summary>
        ''' Every byte from 0 to 255 is accepted; nothing checks it against a list of allowed
        ''' values.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Byte
            Return raw(0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return New Byte() {mValue}
        End Function
    End Class

    ''' <summary>A-XDR float32 (tag 23): IEEE 754 single, four bytes, big-endian.</summary>
    Public Class TypeFloat32
        Inherits FixedSizeType(Of Single)

        Public Sub New()
            MyBase.New(SubPduType.TypeFloat32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeFloat32, bytes, 4)
        End Sub

        ''' <summary>
        ''' The four octets are reinterpreted as IEEE bits, not converted as an integer: wire 3F 80
        ''' 00 00 gives 1.0.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Single
            Return BitConverter.ToSingle(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

    ''' <summary>A-XDR float64 (tag 24): IEEE 754 double, eight bytes, big-endian.</summary>
    Public Class TypeFloat64
        Inherits FixedSizeType(Of Double)

        Public Sub New()
            MyBase.New(SubPduType.TypeFloat64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.TypeFloat64, bytes, 8)
        End Sub

        ''' <summary>
        ''' Bits are reinterpreted the same way: wire 3F F0 00 00 00 00 00 00 gives 1.0.
        ''' </summary>
        Protected Overrides Function FromHost(ByVal raw As Byte()) As Double
            Return BitConverter.ToDouble(raw, 0)
        End Function

        Protected Overrides Function ToHost() As Byte()
            Return BitConverter.GetBytes(mValue)
        End Function
    End Class

End Namespace
