''' <summary>
''' Reverses a keyed byte transform in place and returns the same array; key must have at least
''' three bytes.
''' </summary>
Friend NotInheritable Class StringCipher

    Public Shared Function Decrypt(ByVal key As Byte(), ByVal data As Byte()) As Byte()

        Dim seedByte As Byte = key(1)
        Dim count As Integer = data.Length
        Dim previous As Byte = CByte(((count + 11) Xor (seedByte + 7)) And &HFF)
        Dim state As UInteger = (CUInt(key(0)) Or (CUInt(key(2)) << 8)) + (CUInt(previous) << 3)
        Dim stream As UShort = 0
        For index As Integer = 0 To count - 1

            ' Each generator step is computed in 64 bits and masked back to 32, so it cannot
            ' overflow. Each step supplies two bytes, low byte first.
            If (index And 1) = 0 Then
                state = CUInt((CULng(state) * 214013UL + 2531011UL) And &HFFFFFFFFUL)
                stream = CUShort(state >> 16)
            End If

            Dim streamByte As Byte = CByte(stream And &HFF)
            stream >>= 8
            Dim current As Byte = data(index)
            data(index) = CByte((current Xor seedByte Xor (previous + 3) Xor streamByte) And &HFF)

            ' Chaining uses each input byte, not the decoded output byte.
            previous = current
        Next
        Return data
    End Function
End Class
