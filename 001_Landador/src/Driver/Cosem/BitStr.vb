Namespace Driver.Cosem
''' <summary>
''' Bit string without a fill-bit byte: the unused count is worked out from the bit length.
''' </summary>
Public Class BitStr
    Inherits SubPDU
    ''' <summary>
    ''' Holds one entry per bit in wire order, starting with the most significant bit of the first
    ''' byte; the parser, the indexer, Bytes, Bits and GetValue all work on this same list.
    ''' </summary>
    Protected mBits As List(Of Boolean)

#Region "Property e Costruttori"
    Public Sub New()
        MyBase.New(SubPduType.BitStr)
        mBits = New List(Of Boolean)
    End Sub

    ''' <summary>
    ''' Reads from the front of the caller's list: first a bit count from TextFormatter.ReadLength,
    ''' then the data bytes, each removed with RemoveAt(0). A count of zero reads no data bytes and
    ''' leaves the list of bits empty.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim value As Integer
        Dim numBits As Integer = TextFormatter.ReadLength(bytes)
        ' Example: 10 bits give (10 + 7) \ 8 = 2 bytes and (8 - 2) Mod 8 = 6 fill bits; 16 bits
        ' give 2 bytes and 0 fill bits.
        Dim numBytes As Integer = (numBits + 7) \ 8
        Dim fillBits As Integer = (8 - numBits Mod 8) Mod 8
        Dim bitstring As New System.Text.StringBuilder

        ' This loop does not check the list length, so too few bytes throw.
        While numBytes > 0
            value = bytes(0)
            bytes.RemoveAt(0)
            numBytes -= 1
            Dim num As Integer
            ' Only the last byte is trimmed, keeping its high 8 - fillBits bits.
            If numBytes = 0 Then
                num = 8 - fillBits
            Else
                num = 8
            End If

            ' Bits are taken from position 7 downward, so they are stored most significant first;
            ' with 10 bits the last byte has num = 2, and only positions 7 and 6 are read.
            For a As Integer = 7 To 8 - num Step -1
                mBits.Add(Utils.Converter.GetBit(value, a))
            Next
        End While
    End Sub
#End Region

    ''' <summary>
    ''' Writes one '0' or '1' per stored bit, in order; an empty list gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        For a As Integer = 0 To mBits.Count - 1
            If mBits(a) Then
                sb.Append("1"c)
            Else
                sb.Append("0"c)
            End If
        Next
        Return sb.ToString
    End Function

    Public Default Property Bit(ByVal index As Integer) As Boolean
        Get
            ' Valid indexes run from 0 to Count - 1; any other index raises PduException.
            If index < 0 OrElse index >= mBits.Count Then
                Throw New PduException(StringResolver.ResolveString(-1299210621))
            End If
            Return mBits(index)
        End Get
        Set(ByVal Value As Boolean)
            If index < 0 OrElse index >= mBits.Count Then
                Throw New PduException(StringResolver.ResolveString(-1299210621))
            End If
            mBits(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the list itself, so changing its length changes the bit count that Bytes writes.
    ''' </summary>
    Public ReadOnly Property Bits() As List(Of Boolean)
        Get
            Return mBits
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            With result
                'bit riempitivi
                Dim numFillBits As Integer = mBits.Count Mod 8
                Dim numBytes As Integer = mBits.Count \ 8
                If numFillBits > 0 Then
                    numBytes += 1
                End If
                'inserisce l'attributo
                Dim byteValue As Byte
                Dim bitIdx As Integer
                For byteCount As Integer = 0 To numBytes - 1
                    byteValue = 0
                    bitIdx = 0
                    ' byteValue starts at zero, so positions past the last bit stay 0, and the
                    ' unused low bits are padded with zeros.
                    While (byteCount * 8 + bitIdx) < mBits.Count
                        Utils.Converter.SetBit(byteValue, 7 - bitIdx, mBits(byteCount * 8 + bitIdx))
                        bitIdx += 1
                        If bitIdx > 7 Then
                            Exit While
                        End If
                    End While
                    .Add(byteValue)
                Next

                ' The prefix holds the bit count, not the byte count, which matches what the
                ' constructor reads back.
                .InsertRange(0, TextFormatter.EncodeLength(mBits.Count))
            End With
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns the same list as Bits, not a copy.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return mBits
    End Function
End Class
End Namespace
