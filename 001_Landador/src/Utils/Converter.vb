Namespace Utils
    ''' <summary>
    ''' Conversioni di bit e byte usate dai tipi COSEM, e testo per i log.
    ''' </summary>
    Public NotInheritable Class Converter

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Testo di un valore qualsiasi: Nothing dà una stringa vuota, gli array (e le altre
        ''' collezioni che non sono stringhe) hanno gli elementi uniti da "; ".
        ''' </summary>
        Public Shared Function AllToString(ByVal o As Object) As String
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return String.Empty
            If TypeOf o Is String Then Return CStr(o)
            If TypeOf o Is IEnumerable Then
                Dim parti As New List(Of String)
                For Each e As Object In CType(o, IEnumerable)
                    parti.Add(AllToString(e))
                Next
                Return String.Join("; ", parti)
            End If
            Return o.ToString()
        End Function

        ''' <summary>
        ''' Bit index (0 = meno significativo, 7 = più significativo) di b.
        ''' </summary>
        Public Shared Function GetBit(ByVal b As Byte, ByVal index As Integer) As Boolean
            CheckIndex(index)
            Return ((b >> index) And 1) = 1
        End Function

        ''' <summary>
        ''' Imposta o azzera il bit index (0 = meno significativo) di b.
        ''' </summary>
        Public Shared Sub SetBit(ByRef b As Byte, ByVal index As Integer, ByVal value As Boolean)
            CheckIndex(index)
            Dim mask As Byte = CByte(1 << index)
            If value Then
                b = b Or mask
            Else
                b = b And Not mask
            End If
        End Sub

        ''' <summary>
        ''' Rilegge il byte come intero con segno a 8 bit (&amp;HFF dà -1).
        ''' </summary>
        Public Shared Function ByteToSByte(ByVal b As Byte) As SByte
            If b > 127 Then Return CSByte(CInt(b) - 256)
            Return CSByte(b)
        End Function

        ''' <summary>
        ''' Compone un UShort dai suoi due byte. Il primo argomento è il byte basso: ClassId passa
        ''' (bytes(1), bytes(0)) per leggere un valore big-endian.
        ''' </summary>
        Public Shared Function Bytes_To_UShort(ByVal lo As Byte, ByVal hi As Byte) As UShort
            Return CUShort((CInt(hi) << 8) Or lo)
        End Function

        ''' <summary>
        ''' Byte alto di un valore a 16 bit.
        ''' </summary>
        Public Shared Function HiByte(ByVal value As UShort) As Byte
            Return CByte(value >> 8)
        End Function

        ''' <summary>
        ''' Byte basso di un valore a 16 bit.
        ''' </summary>
        Public Shared Function LoByte(ByVal value As UShort) As Byte
            Return CByte(value And &HFFUS)
        End Function

        Private Shared Sub CheckIndex(ByVal index As Integer)
            If index < 0 OrElse index > 7 Then Throw New ArgumentOutOfRangeException(NameOf(index))
        End Sub

    End Class
End Namespace
