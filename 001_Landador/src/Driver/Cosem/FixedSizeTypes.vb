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
            If bytes.Count < count Then
                Throw New PduException("A-XDR: " & count.ToString & " bytes expected, " & bytes.Count.ToString & " left")
            End If
            Dim raw As Byte() = bytes.GetRange(0, count).ToArray
            bytes.RemoveRange(0, count)
            If BitConverter.IsLittleEndian Then Array.Reverse(raw)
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

    ''' <summary>A-XDR boolean (tag 3): one byte, 0 is False.</summary>
    Public Class TypeBoolean
        Inherits SubPDU
        Private mValue As Boolean

        Public Sub New()
            MyBase.New(SubPduType.TypeBoolean)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BigEndian.Take(bytes, 1)(0) <> 0
        End Sub

        Public Property Value() As Boolean
            Get
                Return mValue
            End Get
            Set(ByVal value As Boolean)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(New Byte() {CByte(If(mValue, 1, 0))})
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

    ''' <summary>A-XDR unsigned (tag 17): one byte.</summary>
    Public Class TypeUnsigned8
        Inherits SubPDU
        Private mValue As Byte

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned8)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BigEndian.Take(bytes, 1)(0)
        End Sub

        Public Property Value() As Byte
            Get
                Return mValue
            End Get
            Set(ByVal value As Byte)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(New Byte() {mValue})
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

    ''' <summary>A-XDR long-unsigned (tag 18): two bytes, big-endian.</summary>
    Public Class TypeUnsigned16
        Inherits SubPDU
        Private mValue As UShort

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned16)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToUInt16(BigEndian.Take(bytes, 2), 0)
        End Sub

        Public Property Value() As UShort
            Get
                Return mValue
            End Get
            Set(ByVal value As UShort)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return BigEndian.Wire(BitConverter.GetBytes(mValue))
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

    ''' <summary>A-XDR double-long-unsigned (tag 6): four bytes, big-endian.</summary>
    Public Class TypeUnsigned32
        Inherits SubPDU
        Private mValue As UInteger

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToUInt32(BigEndian.Take(bytes, 4), 0)
        End Sub

        Public Property Value() As UInteger
            Get
                Return mValue
            End Get
            Set(ByVal value As UInteger)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return BigEndian.Wire(BitConverter.GetBytes(mValue))
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

    ''' <summary>A-XDR long64-unsigned (tag 21): eight bytes, big-endian.</summary>
    Public Class TypeUnsigned64
        Inherits SubPDU
        Private mValue As ULong

        Public Sub New()
            MyBase.New(SubPduType.TypeUnsigned64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToUInt64(BigEndian.Take(bytes, 8), 0)
        End Sub

        Public Property Value() As ULong
            Get
                Return mValue
            End Get
            Set(ByVal value As ULong)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return BigEndian.Wire(BitConverter.GetBytes(mValue))
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Overrides Function ToString() As String
            Return mValue.ToString
        End Function
    End Class

    ''' <summary>A-XDR integer (tag 15): one signed byte.</summary>
    Public Class TypeInteger8
        Inherits SubPDU
        Private mValue As SByte

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger8)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            Dim b As Byte = BigEndian.Take(bytes, 1)(0)
            mValue = CSByte(If(b > 127, CInt(b) - 256, CInt(b)))
        End Sub

        Public Property Value() As SByte
            Get
                Return mValue
            End Get
            Set(ByVal value As SByte)
                mValue = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(New Byte() {CByte(mValue And &HFF)})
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
