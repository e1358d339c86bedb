Imports System.Globalization
Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' A-XDR octet-string (tag 9). Bytes is the length (TextFormatter.EncodeLength) followed by the
    ''' content. As a logical name it holds the six OBIS bytes A to F.
    ''' </summary>
    Public Class OctetString
        Inherits SubPDU

        Private mValue As Byte()

#Region "Property e Costruttori"
        Public Sub New()
            MyBase.New(SubPduType.OctetString)
            mValue = New Byte() {}
        End Sub

        ''' <summary>
        ''' Reads the length and then that many bytes from the front of the shared list.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            Dim count As Integer = TextFormatter.ReadLength(bytes)
            If count > bytes.Count Then
                Throw New PduException("OctetString: " & count.ToString & " > " & bytes.Count.ToString)
            End If
            mValue = bytes.GetRange(0, count).ToArray
            bytes.RemoveRange(0, count)
        End Sub

        Public Property Value() As Byte()
            Get
                Return mValue
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then value = New Byte() {}
                mValue = value
            End Set
        End Property

        ''' <summary>
        ''' Text form of the value, the same as ToString. The setter takes dotted numbers
        ''' ("1.0.1.8.0.255", also the OBIS form "1-0:1.8.0*255"), each 0 to 255, as bytes; any other
        ''' text is taken as its ASCII bytes.
        ''' </summary>
        <XmlIgnore()> _
        Public Overridable Property ValueString() As String
            Get
                Return ToString()
            End Get
            Set(ByVal value As String)
                Dim parsed As Byte() = ParseDotted(value)
                If parsed IsNot Nothing Then
                    mValue = parsed
                ElseIf value Is Nothing Then
                    mValue = New Byte() {}
                Else
                    mValue = Text.Encoding.ASCII.GetBytes(value)
                End If
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim result As New List(Of Byte)
                With result
                    .AddRange(TextFormatter.EncodeLength(mValue.Length))
                    .AddRange(mValue)
                End With
                Return result
            End Get
        End Property
#End Region

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        ''' <summary>
        ''' Six bytes give the logical name "a.b.c.d.e.f"; other printable ASCII values give their
        ''' text; anything else gives the bytes as dotted decimals.
        ''' </summary>
        Public Overrides Function ToString() As String
            If mValue.Length <> 6 AndAlso mValue.Length > 0 AndAlso IsPrintable(mValue) Then
                Return Text.Encoding.ASCII.GetString(mValue)
            End If
            Return String.Join(".", Array.ConvertAll(mValue, Function(b As Byte) b.ToString(CultureInfo.InvariantCulture)))
        End Function

        ''' <summary>
        ''' OBIS text "A-B:C.D.E*F" of a logical name. Values shorter than six bytes give ToString.
        ''' </summary>
        Public Function ToStringDec() As String
            If mValue.Length < 6 Then Return ToString()
            Return String.Format(CultureInfo.InvariantCulture, "{0}-{1}:{2}.{3}.{4}*{5}", mValue(0), mValue(1), mValue(2), mValue(3), mValue(4), mValue(5))
        End Function

        ''' <summary>
        ''' OBIS notation "A-B:C.D.E.F" (IEC 62056-61) of a logical name, used as the address of a
        ''' COSEM variable. Values shorter than six bytes give ToString.
        ''' </summary>
        Public Function ObisNotation() As String
            If mValue.Length < 6 Then Return ToString()
            Return String.Format(CultureInfo.InvariantCulture, "{0}-{1}:{2}.{3}.{4}.{5}", mValue(0), mValue(1), mValue(2), mValue(3), mValue(4), mValue(5))
        End Function

        Private Shared Function IsPrintable(ByVal value As Byte()) As Boolean
            For Each b As Byte In value
                If b < &H20 OrElse b > &H7E Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Numbers 0 to 255 separated by '.', '-', ':' or '*'; Nothing when the text is not of that
        ''' form.
        ''' </summary>
        Private Shared Function ParseDotted(ByVal text As String) As Byte()
            If String.IsNullOrEmpty(text) Then Return Nothing
            Dim parts As String() = text.Trim.Split("."c, "-"c, ":"c, "*"c)
            Dim result(parts.Length - 1) As Byte
            For i As Integer = 0 To parts.Length - 1
                If Not Byte.TryParse(parts(i).Trim, NumberStyles.None, CultureInfo.InvariantCulture, result(i)) Then Return Nothing
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' A-XDR visible-string (tag 10): the same wire form as an octet string, read as ASCII text.
    ''' </summary>
    Public Class VisibleString
        Inherits OctetString

        Public Sub New()
            MyBase.New()
            mSubPduType = SubPduType.VisibleString
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(bytes)
            mSubPduType = SubPduType.VisibleString
        End Sub

        <XmlIgnore()> _
        Public Overrides Property ValueString() As String
            Get
                Return Text.Encoding.ASCII.GetString(Value)
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                Me.Value = Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        Public Overrides Function GetValue() As Object
            Return ValueString
        End Function

        Public Overrides Function ToString() As String
            Return ValueString
        End Function
    End Class

End Namespace
