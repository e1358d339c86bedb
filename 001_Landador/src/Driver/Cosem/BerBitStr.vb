' Decodes and encodes a length-prefixed bit string as a list of booleans, taking each byte's most
' significant bit first. Decoding reads a length, a fill-bit count and then the data bytes, and
' drops the unused low bits of the last byte. Bytes rebuilds that layout: first the fill count,
' then the packed bytes, and finally the encoded length is put in front.
Namespace Driver.Cosem
Public Class BerBitStr
    Inherits SubPDU
    Protected mBits As List(Of Boolean)

#Region "Property e Costruttori"
    Public Sub New()
        MyBase.New(SubPduType.BerBitStr)
        mBits = New List(Of Boolean)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim value As Integer
        ' The decoded length also counts the fill-bit byte, hence the minus one. This matches
        ' Bytes, which encodes result.Count after the fill byte has been added.
        Dim numBytes As Integer = TextFormatter.ReadLength(bytes) - 1
        Dim numFillBits As Integer = bytes(0)
        bytes.RemoveAt(0)
        Dim bitstring As New System.Text.StringBuilder

        ' If the list runs out first, decoding stops quietly and the result simply has fewer bits.
        While numBytes > 0 AndAlso bytes.Count > 0
            value = bytes(0)
            bytes.RemoveAt(0)
            numBytes -= 1
            Dim num As Integer
            ' Only the last data byte loses its fill bits. For example, with length 3 and fill 4
            ' there are 2 data bytes: the first gives 8 bits, the second bits 7 to 4, so 12 bits
            ' in all.
            If numBytes = 0 Then
                num = 8 - numFillBits
            Else
                num = 8
            End If

            For a As Integer = 7 To 8 - num Step -1
                mBits.Add(Utils.Converter.GetBit(value, a))
            Next
        End While
    End Sub
#End Region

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
            ' An index outside 0 to Count-1 raises PduException, not the list's own
            ' ArgumentOutOfRangeException.
            If index < 0 OrElse index >= mBits.Count Then
                Throw New PduException(StringResolver.ResolveString(-1299210915))
            End If
            Return mBits(index)
        End Get
        Set(ByVal Value As Boolean)
            If index < 0 OrElse index >= mBits.Count Then
                Throw New PduException(StringResolver.ResolveString(-1299210915))
            End If
            mBits(index) = Value
        End Set
    End Property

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
                'calcolo i bit riempitivi
                Dim numFillBits As Integer = mBits.Count Mod 8
                If numFillBits = 0 Then
                    .Add(0)
                Else
                    .Add(8 - numFillBits)
                End If

                'inserisce l'attributo
                Dim numBytes As Integer = mBits.Count \ 8
                If numFillBits > 0 Then
                    numBytes += 1
                End If
                Dim byteValue As Byte
                Dim bitIdx As Integer
                For byteCount As Integer = 0 To numBytes - 1
                    byteValue = 0
                    bitIdx = 0
                    ' The loop stops after 8 bits or at the last bit, so unused low bits of the
                    ' final byte stay 0.
                    While (byteCount * 8 + bitIdx) < mBits.Count
                        Utils.Converter.SetBit(byteValue, 7 - bitIdx, mBits(byteCount * 8 + bitIdx))
                        bitIdx += 1
                        If bitIdx > 7 Then
                            Exit While
                        End If
                    End While
                    .Add(byteValue)
                Next

                'inserisce il numero di byte
                .InsertRange(0, TextFormatter.EncodeLength(result.Count))
            End With
            Return result
        End Get
    End Property

    Public Overrides Function GetValue() As Object
        Return mBits
    End Function
End Class
End Namespace
