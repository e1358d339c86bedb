' Wraps a 16-bit class id as a two-byte sub-PDU written high byte first. RowValue gives the raw
' number, and Value gives the enum form, or BadClassID when the number is not an enum member.
Namespace Driver.Cosem
Public Class ClassId
    Inherits SubPDU
    Private mClassId As UShort

#Region "Property e Costruttori"
    Public Sub New()
        MyBase.New(SubPduType.ClassId)
    End Sub

    Public Sub New(ByVal classID As CosemIC.ClassID)
        Me.New()
        Me.mClassId = classID
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        ' Reads the first two bytes and removes them, so the caller's list moves past the class
        ' id.
        Me.mClassId = Utils.Converter.Bytes_To_UShort(bytes(1), bytes(0))
        bytes.RemoveRange(0, 2)
    End Sub

    Public Property RowValue() As UShort
        Get
            Return mClassId
        End Get
        Set(ByVal value As UShort)
            mClassId = value
        End Set
    End Property

    Public Property Value() As CosemIC.ClassID
        Get
            ' An unknown number is still kept as is in RowValue and in Bytes. Only Value reports
            ' it as BadClassID.
            If [Enum].IsDefined(GetType(CosemIC.ClassID), mClassId) Then
                Return CType(mClassId, CosemIC.ClassID)
            End If
            Return CosemIC.ClassID.BadClassID
        End Get
        Set(ByVal value As CosemIC.ClassID)
            mClassId = value
        End Set
    End Property

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            With result
                ' High byte first. For example, a class id of 258 is written as 1, 2.
                .Add(Utils.Converter.HiByte(mClassId))
                .Add(Utils.Converter.LoByte(mClassId))
            End With
            Return result
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Shows the enum name, or BadClassID, followed by the raw number, so an unknown id still
        ' shows its value.
        Return Value.ToString & StringResolver.ResolveString(-1299217649) & mClassId.ToString & StringResolver.ResolveString(-1299217664)
    End Function
#End Region

    Public Overrides Function GetValue() As Object
        Return mClassId
    End Function
End Class
End Namespace
