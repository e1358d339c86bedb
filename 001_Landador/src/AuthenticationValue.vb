' Models an octet-string sub-PDU tagged as an authentication value. Its bytes can be set either
' from a raw byte list or from hex text through ValueString, and ToString shows the text form
' followed by the raw bytes.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization
Imports Landador.Driver.Cosem

Friend NotInheritable Class AuthenticationValue
    Inherits OctetString

    Public Sub New()

        MyBase.New()

        ' This is assigned after MyBase.New, so the other two constructors, which chain here, also
        ' carry this tag.
        mSubPduType = SubPduType.AuthenticationValue
    End Sub

    Public Sub New(ByVal text As String)

        Me.New()

        ValueString = text
    End Sub

    Public Sub New(ByVal data As List(Of Byte))

        Me.New()

        Me.Value = New OctetString(data).Value

    End Sub

    <XmlIgnore()> _
    Public Overrides Property ValueString() As String
        Get
            Return TextFormatter.ByteToHexString(TextFormatter.ToText(MyBase.Value))
        End Get
        Set(ByVal newValue As String)

            'Convert the string to byte array
            'Convert every byte to ascii code then assign to value property
            MyBase.Value = TextFormatter.StringToBytes(TextFormatter.HexsStringToStringAsAscii(newValue))
        End Set
    End Property

    Public Overrides Function ToString() As String

        ' BitConverter.ToString writes each byte as two hex digits joined by hyphens, so bytes 65
        ' and 66 appear as "41-42".
        Return ValueString + StringResolver.ResolveString(-1299217649) + BitConverter.ToString(Me.Value) + StringResolver.ResolveString(-1299217664)
    End Function
End Class
