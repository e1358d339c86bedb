Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>A-XDR long (tag 16): two bytes, big-endian, signed.</summary>
    Public Class TypeInteger16
        Inherits SubPDU
        Private mValue As Short

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger16)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToInt16(BigEndian.Take(bytes, 2), 0)
        End Sub

        Public Property Value() As Short
            Get
                Return mValue
            End Get
            Set(ByVal value As Short)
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

    ''' <summary>A-XDR double-long (tag 5): four bytes, big-endian, signed.</summary>
    Public Class TypeInteger32
        Inherits SubPDU
        Private mValue As Integer

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToInt32(BigEndian.Take(bytes, 4), 0)
        End Sub

        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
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

    ''' <summary>A-XDR long64 (tag 20): eight bytes, big-endian, signed.</summary>
    Public Class TypeInteger64
        Inherits SubPDU
        Private mValue As Long

        Public Sub New()
            MyBase.New(SubPduType.TypeInteger64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToInt64(BigEndian.Take(bytes, 8), 0)
        End Sub

        Public Property Value() As Long
            Get
                Return mValue
            End Get
            Set(ByVal value As Long)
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

    ''' <summary>A-XDR enum (tag 22): one byte.</summary>
    Public Class TypeEnum
        Inherits SubPDU
        Private mValue As Byte

        Public Sub New()
            MyBase.New(SubPduType.TypeEnum)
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

    ''' <summary>A-XDR float32 (tag 23): IEEE 754 single, four bytes, big-endian.</summary>
    Public Class TypeFloat32
        Inherits SubPDU
        Private mValue As Single

        Public Sub New()
            MyBase.New(SubPduType.TypeFloat32)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToSingle(BigEndian.Take(bytes, 4), 0)
        End Sub

        Public Property Value() As Single
            Get
                Return mValue
            End Get
            Set(ByVal value As Single)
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

    ''' <summary>A-XDR float64 (tag 24): IEEE 754 double, eight bytes, big-endian.</summary>
    Public Class TypeFloat64
        Inherits SubPDU
        Private mValue As Double

        Public Sub New()
            MyBase.New(SubPduType.TypeFloat64)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = BitConverter.ToDouble(BigEndian.Take(bytes, 8), 0)
        End Sub

        Public Property Value() As Double
            Get
                Return mValue
            End Get
            Set(ByVal value As Double)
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

End Namespace
