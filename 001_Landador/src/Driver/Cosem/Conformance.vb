' Holds the conformance block as a bit string in which each named property reads or writes one
' fixed bit position, counting from bit 0 as the first bit on the wire. It is read and written as
' BerBitStr data preceded by two tag bytes. SetDefaultValue clears every bit and then sets a group
' chosen by the referencing type. The named properties index mBits directly, so the list must
' already hold enough bits (24 for bit 23) before they are used.
Namespace Driver.Cosem
Public Class Conformance
    Inherits BerBitStr

    ''' <summary>
    ''' Leaves the bit list empty, so every named property throws ArgumentOutOfRangeException until
    ''' bits are added.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' VB calls the base parameterless constructor first, so mBits exists before size False values
    ''' are added. A size of 24 covers every named position, 0 through 23.
    ''' </summary>
    Public Sub New(ByVal size As Integer)
        Dim values(size - 1) As Boolean
        Bits.AddRange(values)
    End Sub

    ''' <summary>
    ''' Bits are decoded by a temporary BerBitStr that reads the caller's list and replaces any
    ''' existing bits.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        If bytes(0) = &H5F Then
            bytes.RemoveAt(0)
            ' The second tag byte is optional here. If it is not 1F, it stays in the list and is
            ' read as the bit string's length.
            If bytes(0) = &H1F Then
                bytes.RemoveAt(0)
            End If
            MyBase.mBits.Clear()
            MyBase.mBits.AddRange(New BerBitStr(bytes).Bits)
        Else
            ' A first byte other than 5F throws with its value, and nothing is consumed.
            Throw New PduException(StringResolver.ResolveString(-1299214005) & bytes(0).ToString & StringResolver.ResolveString(-1299216299))
        End If
    End Sub

    ''' <summary>
    ''' Keeps the current bit count and only changes values, so the list must already be long
    ''' enough. For ReferencingType.SN the highest bit set is 18; for any other referencing type it
    ''' is 23.
    ''' </summary>
    Public Sub SetDefaultValue(ByVal referencing As ReferencingType)
        For a As Integer = 0 To mBits.Count - 1
            mBits(a) = False
        Next
        ' Any referencing type other than ReferencingType.SN takes the second branch. Example:
        ' with 24 bits, that branch sets bits 11, 12, 19, 20, 21 and 23.
        If referencing = ReferencingType.SN Then
            BitRead = True
            BitWrite = True
            BitParametrizedAccess = True
        Else
            BitBlockTransferWithGet = True
            BitBlockTransferWithSet = True
            BitGet = True
            BitSet = True
            BitAction = True
            BitSelectiveAccess = True
        End If
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            ' Always writes both tag bytes, even for data decoded without the second one. Example:
            ' 24 bits give fill 0 and three data bytes, so the length is 4, and the output is 5F
            ' 1F, then the encoded length, then 0 and the three bytes.
            Dim result As New List(Of Byte)
            With result
                .Add(&H5F)
                .Add(&H1F)
                .AddRange(MyBase.Bytes)
            End With
            Return result
        End Get
    End Property

#Region "Property"
    ''' <summary>
    ''' Every named flag is marked XmlIgnore because it is only a view over one entry of mBits.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitRead() As Boolean
        Get
            ' Positions 0 to 2, 6, 7, 16 and 17 have no named property and can only be reached
            ' through Bits or the indexer.
            Return mBits(3)
        End Get
        Set(ByVal value As Boolean)
            mBits(3) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitWrite() As Boolean
        Get
            Return mBits(4)
        End Get
        Set(ByVal value As Boolean)
            mBits(4) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitUnconfirmedWrite() As Boolean
        Get
            Return mBits(5)
        End Get
        Set(ByVal value As Boolean)
            mBits(5) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitAttribute0SupportedWithSet() As Boolean
        Get
            Return mBits(8)
        End Get
        Set(ByVal value As Boolean)
            mBits(8) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitPriorityMgmtSupported() As Boolean
        Get
            Return mBits(9)
        End Get
        Set(ByVal value As Boolean)
            mBits(9) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitAttribute0SupportedWithGet() As Boolean
        Get
            Return mBits(10)
        End Get
        Set(ByVal value As Boolean)
            mBits(10) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitBlockTransferWithGet() As Boolean
        Get
            Return mBits(11)
        End Get
        Set(ByVal value As Boolean)
            mBits(11) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitBlockTransferWithSet() As Boolean
        Get
            Return mBits(12)
        End Get
        Set(ByVal value As Boolean)
            mBits(12) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitBlockTransferWithAction() As Boolean
        Get
            Return mBits(13)
        End Get
        Set(ByVal value As Boolean)
            mBits(13) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitMultipleReferences() As Boolean
        Get
            Return mBits(14)
        End Get
        Set(ByVal value As Boolean)
            mBits(14) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitInformationReport() As Boolean
        Get
            Return mBits(15)
        End Get
        Set(ByVal value As Boolean)
            mBits(15) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitParametrizedAccess() As Boolean
        Get
            Return mBits(18)
        End Get
        Set(ByVal value As Boolean)
            mBits(18) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitGet() As Boolean
        Get
            Return mBits(19)
        End Get
        Set(ByVal value As Boolean)
            mBits(19) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitSet() As Boolean
        Get
            Return mBits(20)
        End Get
        Set(ByVal value As Boolean)
            mBits(20) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitSelectiveAccess() As Boolean
        Get
            Return mBits(21)
        End Get
        Set(ByVal value As Boolean)
            mBits(21) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitEventNotification() As Boolean
        Get
            Return mBits(22)
        End Get
        Set(ByVal value As Boolean)
            mBits(22) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property BitAction() As Boolean
        Get
            Return mBits(23)
        End Get
        Set(ByVal value As Boolean)
            mBits(23) = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Prints only the named flags, in order of bit position. Unnamed bits are left out even when
    ''' they are set.
    ''' </summary>
    Public Overrides Function ToString() As String
        With New System.Text.StringBuilder
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299216583), BitRead))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213665), BitWrite))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213677), BitUnconfirmedWrite))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213573), BitAttribute0SupportedWithSet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213616), BitPriorityMgmtSupported))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213770), BitAttribute0SupportedWithGet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213805), BitBlockTransferWithGet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213711), BitBlockTransferWithSet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213737), BitBlockTransferWithAction))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213392), BitMultipleReferences))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213414), BitInformationReport))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213437), BitParametrizedAccess))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213339), BitGet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213345), BitSet))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213359), BitSelectiveAccess))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213512), BitEventNotification))
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213535), BitAction))
            Return StringResolver.ResolveString(-1299217297) & TextFormatter.ToText(.ToString)
        End With
    End Function
End Class
End Namespace
