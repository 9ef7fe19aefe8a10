''' <summary>
''' Scrambles data in place and returns the same array: each byte is XORed with seed(1), the
''' previous original byte plus 3, and a byte from a linear congruential generator started from
''' seed(0), seed(2) and the length.
''' </summary>
Friend Module ByteScrambler

    Public Function ScrambleBytes(ByVal seed As Byte(), ByVal data As Byte()) As Byte()
        Dim key As Byte = seed(1)
        Dim length As Integer = data.Length
        Dim previous As Byte = CByte(((length + 11) Xor (key + 7)) And &HFF)
        Dim state As UInteger = (seed(0) Or (CUInt(seed(2)) << 8)) + (CUInt(previous) << 3)
        Dim bits As UShort = 0

        For i As Integer = 0 To length - 1
            ' One generator step gives 16 bits, so it runs only on even indexes: the low byte
            ' serves the even index and the high byte the odd index after it.
            If (i And 1) = 0 Then
                state = CUInt((CULng(state) * 214013UL + 2531011UL) And &HFFFFFFFFUL)
                bits = CUShort(state >> 16)
            End If
            Dim low As Byte = CByte(bits And &HFF)
            bits >>= 8
            Dim current As Byte = data(i)
            data(i) = CByte((current Xor key Xor (previous + 3) Xor low) And &HFF)
            previous = current
        Next

        Return data
    End Function

End Module
