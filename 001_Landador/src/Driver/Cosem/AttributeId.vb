' Wraps a signed-byte attribute id as a sub-PDU that is read and written as exactly one byte.
Namespace Driver.Cosem
Public Class AttributeId
    Inherits SubPDU
    Private mAttributeID As SByte

#Region "Property e Costruttori"
    Public Sub New()
        MyBase.New(SubPduType.AttributeId)
    End Sub

    Public Sub New(ByVal attributeID As SByte)
        Me.New()
        Me.mAttributeID = attributeID
    End Sub

    ''' <summary>
    ''' Takes the first byte and removes it, so the caller's list moves past it. An empty list
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Me.mAttributeID = Utils.Converter.ByteToSByte(bytes(0))
        bytes.RemoveAt(0)
    End Sub

    Public Property Value() As SByte
        Get
            Return mAttributeID
        End Get
        Set(ByVal Value As SByte)
            mAttributeID = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            ' SByte And Integer widens to Integer, so a negative id becomes its two's-complement
            ' byte. For example, -1 And 255 gives 255, which CByte accepts.
            result.Add(CByte(mAttributeID And &HFF))
            Return result
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return mAttributeID.ToString & StringResolver.ResolveString(-1299217649) & mAttributeID.ToString(StringResolver.ResolveString(-1299216620)) & StringResolver.ResolveString(-1299217664)
    End Function
#End Region

    Public Overrides Function GetValue() As Object
        Return mAttributeID
    End Function
End Class
End Namespace
