''' <summary>
''' Classe che contiene utilità generiche utilizzate all'interno dell'assembly
''' </summary>
''' <remarks></remarks>
Friend Module ByteUtils

    ''' <summary>
    ''' Shared by every caller of NextSequence for the life of the module; starts at 0.
    ''' </summary>
    Private mFrameId As Integer

    ''' <summary>
    ''' Packs 0 to 9999 as two BCD bytes, lowest digit pair first, with each byte holding the higher
    ''' digit in its upper four bits. Example: 1234 gives &amp;H34 then &amp;H12.
    ''' </summary>
    Public Function ToBcd2(value As Integer) As Byte()
        Dim BCD(1) As Byte
        Dim temp As Integer
        Dim i As Integer

        If (value < 0) Or (value > 9999) Then
            Throw New Exception(My.Resources.TestiCommon.ErrorBCD)
        End If

        ' Each pass consumes two decimal digits: the ones digit goes in the low four bits and the
        ' tens digit in the high four bits.
        For i = 0 To 1
            temp = value Mod 10
            value = value \ 10
            ' BCD array de-composition
            BCD(i) = CByte((value Mod 10) * 16 + temp)
            value = value \ 10
        Next i

        ToBcd2 = BCD
    End Function

    ''' <summary>
    ''' Inverse of ToBcd2 for one pair: &amp;H34, &amp;H12 gives 1000*1 + 100*2 + 10*3 + 4 = 1234.
    ''' Any four-bit group of 10 or more is not a BCD digit and throws.
    ''' </summary>
    Public Function FromBcdPair(LSB As Byte, MSB As Byte) As Integer
        Dim factor As Integer
        Dim temp As Integer
        ' MSB (Most Significant Byte) decomposition and BCD check
        factor = MSB \ 16
        If factor < 10 Then
            temp = 1000 * factor
        Else
            Throw New Exception(My.Resources.TestiCommon.valoriBCD)
        End If
        factor = MSB Mod 16
        If factor < 10 Then
            temp += 100 * factor
        Else
            Throw New Exception(My.Resources.TestiCommon.valoriBCD)
        End If
        ' LSB (Less Significant Byte) decomposition and BCD check
        factor = LSB \ 16
        If factor < 10 Then
            temp += 10 * factor
        Else
            Throw New Exception(My.Resources.TestiCommon.valoriBCD)
        End If
        factor = LSB Mod 16
        If factor < 10 Then
            temp += factor
        Else
            Throw New Exception(My.Resources.TestiCommon.valoriBCD)
        End If
        FromBcdPair = temp
    End Function

    ''' <summary>
    ''' Reads the layout ToBcd4 writes: bytes 2 and 3 hold the upper four digits, bytes 0 and 1 the
    ''' lower four. Example: &amp;H78, &amp;H56, &amp;H34, &amp;H12 gives 1234*10000 + 5678 =
    ''' 12345678. Bytes past index 3 are ignored.
    ''' </summary>
    Public Function FromBcd(value() As Byte) As Integer
        If value.Length < 4 Then
            Throw New Exception(My.Resources.TestiCommon.valoriBCD)
        End If
        FromBcd = FromBcdPair(value(2), value(3)) * 10000 + FromBcdPair(value(0), value(1))
    End Function

    ''' <summary>
    ''' Same scheme as ToBcd2 over four bytes, so 0 to 99999999 fits; FromBcd reverses it.
    ''' </summary>
    Public Function ToBcd4(value As Integer) As Byte()
        Dim BCD(3) As Byte
        Dim temp As Integer
        Dim i As Integer

        If (value < 0) Or (value > 99999999) Then
            Throw New Exception(My.Resources.TestiCommon.ErrorBCD)
        End If

        For i = 0 To 3
            temp = value Mod 10
            value = value \ 10
            ' BCD array de-composition
            BCD(i) = CByte((value Mod 10) * 16 + temp)
            value = value \ 10
        Next i

        ToBcd4 = BCD
    End Function

    ''' <summary>
    ''' Swaps the two elements of each pair in place; with an odd length the last element stays
    ''' where it is.
    ''' </summary>
    Public Sub ReverseWords16(ByVal value As Array)
        Dim i As Integer
        If value.Length > 1 Then
            For i = 0 To (value.Length \ 2) - 1
                Array.Reverse(value, i * 2, 2)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Reverses each group of four and then swaps each pair, which exchanges the two 16-bit halves
    ''' while keeping byte order inside them: A B C D becomes C D A B.
    ''' </summary>
    Public Sub ReverseWords32(ByVal value As Array)
        Dim i As Integer
        If value.Length > 3 Then
            For i = 0 To (value.Length \ 4) - 1
                Array.Reverse(value, i * 4, 4)
            Next i
            For i = 0 To (value.Length \ 2) - 1
                Array.Reverse(value, i * 2, 2)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Reverses each group of eight and then each group of four, which exchanges the two 32-bit
    ''' halves while keeping byte order inside them: A B C D E F G H becomes E F G H A B C D.
    ''' </summary>
    Public Sub ReverseWords64(ByVal value As Array)
        Dim i As Integer
        If value.Length > 7 Then
            For i = 0 To (value.Length \ 8) - 1
                Array.Reverse(value, i * 8, 8)
            Next i
            For i = 0 To (value.Length \ 4) - 1
                Array.Reverse(value, i * 4, 4)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Table-driven checksum over the first bytesNo bytes, which must not exceed the buffer length.
    ''' The two-byte register starts at &amp;HFF &amp;HFF and is returned as it stands, so zero
    ''' bytes give FF FF.
    ''' </summary>
    Public Function ComputeCrc16(ByVal msgBuff() As Byte,
                                 ByVal bytesNo As Integer) As Byte()

        Dim index As Integer

        Dim uIndex As Integer
        Dim auchCRCHi As Byte() = {0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   0, 193, 129, 64, 1, 192, 128, 65,
                                   1, 192, 128, 65, 0, 193, 129, 64}

        Dim auchCRCLo As Byte() = {0, 192, 193, 1, 195, 3, 2, 194,
                                   198, 6, 7, 199, 5, 197, 196, 4,
                                   204, 12, 13, 205, 15, 207, 206, 14,
                                   10, 202, 203, 11, 201, 9, 8, 200,
                                   216, 24, 25, 217, 27, 219, 218, 26,
                                   30, 222, 223, 31, 221, 29, 28, 220,
                                   20, 212, 213, 21, 215, 23, 22, 214,
                                   210, 18, 19, 211, 17, 209, 208, 16,
                                   240, 48, 49, 241, 51, 243, 242, 50,
                                   54, 246, 247, 55, 245, 53, 52, 244,
                                   60, 252, 253, 61, 255, 63, 62, 254,
                                   250, 58, 59, 251, 57, 249, 248, 56,
                                   40, 232, 233, 41, 235, 43, 42, 234,
                                   238, 46, 47, 239, 45, 237, 236, 44,
                                   228, 36, 37, 229, 39, 231, 230, 38,
                                   34, 226, 227, 35, 225, 33, 32, 224,
                                   160, 96, 97, 161, 99, 163, 162, 98,
                                   102, 166, 167, 103, 165, 101, 100, 164,
                                   108, 172, 173, 109, 175, 111, 110, 174,
                                   170, 106, 107, 171, 105, 169, 168, 104,
                                   120, 184, 185, 121, 187, 123, 122, 186,
                                   190, 126, 127, 191, 125, 189, 188, 124,
                                   180, 116, 117, 181, 119, 183, 182, 118,
                                   114, 178, 179, 115, 177, 113, 112, 176,
                                   80, 144, 145, 81, 147, 83, 82, 146,
                                   150, 86, 87, 151, 85, 149, 148, 84,
                                   156, 92, 93, 157, 95, 159, 158, 94,
                                   90, 154, 155, 91, 153, 89, 88, 152,
                                   136, 72, 73, 137, 75, 139, 138, 74,
                                   78, 142, 143, 79, 141, 77, 76, 140,
                                   68, 132, 133, 69, 135, 71, 70, 134,
                                   130, 66, 67, 131, 65, 129, 128, 64}

        Dim chcksm(1) As Byte
        chcksm(0) = &HFF
        chcksm(1) = &HFF

        ' Numero di byte da calcolare
        For index = 0 To bytesNo - 1
            ' The message byte XOR the first register byte picks the same index in both tables;
            ' the new first byte is the old second byte XOR the high-table entry, and the new
            ' second byte is the low-table entry.
            uIndex = CInt(chcksm(0) Xor msgBuff(index))     ' Calculate the CRC
            chcksm(0) = CByte(chcksm(1) Xor auchCRCHi(uIndex))
            chcksm(1) = auchCRCLo(uIndex)
        Next index

        Return chcksm
    End Function

    ''' <summary>
    ''' Text is converted with ASCII, so each character outside it becomes a question-mark byte
    ''' before the XOR.
    ''' </summary>
    Public Function ComputeTextChecksumRange(value As String, len As Integer) As Byte
        Return ComputeChecksumRange(System.Text.Encoding.ASCII.GetBytes(value), len)
    End Function

    Public Function ComputeTextChecksum(value As String) As Byte
        Return ComputeChecksum(System.Text.Encoding.ASCII.GetBytes(value))
    End Function

    Public Function ComputeChecksum(msgBuff() As Byte) As Byte
        Return ComputeChecksumRange(msgBuff, msgBuff.Length)
    End Function

    ''' <summary>
    ''' XOR of the first len bytes: {1, 2, 3} gives 1 Xor 2 = 3, then 3 Xor 3 = 0. A len of zero or
    ''' less leaves the result 0; a len above the buffer is cut to its length.
    ''' </summary>
    Public Function ComputeChecksumRange(msgBuff() As Byte, len As Integer) As Byte
        Dim index As Integer
        Dim out As Byte

        ' User protection
        If (len > msgBuff.Length) Then
            len = msgBuff.Length
        End If

        For index = 0 To len - 1
            out = out Xor msgBuff(index)
        Next

        Return out
    End Function

    ''' <summary>
    ''' Rounds value up to the next multiple of base: base 8 and value 13 give Ceiling(1.625) = 2,
    ''' so 16. Exact multiples come back unchanged; base must not be zero.
    ''' </summary>
    Public Function RoundUpToMultiple(base As Integer, value As Integer) As Integer
        Dim multiplier As Double
        multiplier = Math.Ceiling(value / base)
        Return CInt(multiplier * base)
    End Function

    ''' <summary>
    ''' Returns "1" on the first call and one more on each later call, as decimal text.
    ''' </summary>
    Public Function NextSequence() As String
        mFrameId += 1
        Return CStr(mFrameId)
    End Function

    ''' <summary>
    ''' Reads two hex digits per byte, so "0A1F" gives 10 and 31. A trailing odd character is
    ''' ignored, an empty string gives an empty array, and a non-hex pair throws a FormatException.
    ''' </summary>
    Public Function HexToBytes(text As String) As Byte()
        Dim result(text.Length \ 2 - 1) As Byte
        Dim i As Integer

        For i = 0 To result.Length - 1
            result(i) = Byte.Parse(text(2 * i) & text(2 * i + 1), System.Globalization.NumberStyles.HexNumber)
        Next i

        Return result
    End Function

    Public Function BytesToHex(data() As Byte) As String
        Dim i As Integer
        Dim result As String = String.Empty

        For i = 0 To data.Length - 1
            ' Each byte is formatted with the resolved format string and appended in array order;
            ' an empty array gives an empty string.
            result &= data(i).ToString(StringResolver.ResolveString(-1299216620))
        Next i

        Return result
    End Function

End Module
