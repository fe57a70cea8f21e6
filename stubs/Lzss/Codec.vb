' Stand-in for the outside LZSS library that can't be had: decodes the LZSS of the simulator's
' campaign files (the only member its callers use).

Public Class Codec
    Private Const WindowSize As Integer = 4096

    ''' <summary>
    ''' Reads a bit stream from the high bit of each byte down. A 1 bit is followed by an 8-bit
    ''' literal; a 0 bit by a 12-bit window position (0 ends the stream) and a 4-bit length, which
    ''' copies length + 2 bytes from that position of a 4096-byte window that starts zero-filled
    ''' with the write position at 1. Returns uncompressedSize bytes.
    ''' </summary>
    Public Shared Function Decompress(ByVal data As Byte(), ByVal uncompressedSize As Integer) As Byte()
        Dim output(uncompressedSize - 1) As Byte
        Dim window(WindowSize - 1) As Byte
        Dim windowPos As Integer = 1
        Dim outPos As Integer = 0
        Dim bitPos As Integer = 0
        Dim totalBits As Integer = data.Length * 8

        Dim ReadBits = Function(count As Integer) As Integer
                           Dim value As Integer = 0
                           For i As Integer = 1 To count
                               value = (value << 1) Or ((data(bitPos >> 3) >> (7 - (bitPos And 7))) And 1)
                               bitPos += 1
                           Next
                           Return value
                       End Function

        While outPos < uncompressedSize AndAlso bitPos < totalBits
            If ReadBits(1) = 1 Then
                If bitPos + 8 > totalBits Then Exit While
                Dim c As Byte = CByte(ReadBits(8))
                output(outPos) = c : outPos += 1
                window(windowPos) = c
                windowPos = (windowPos + 1) Mod WindowSize
            Else
                If bitPos + 16 > totalBits Then Exit While
                Dim matchPos As Integer = ReadBits(12)
                If matchPos = 0 Then Exit While
                Dim matchLen As Integer = ReadBits(4) + 2
                For i As Integer = 0 To matchLen - 1
                    If outPos >= uncompressedSize Then Exit While
                    Dim c As Byte = window((matchPos + i) Mod WindowSize)
                    output(outPos) = c : outPos += 1
                    window(windowPos) = c
                    windowPos = (windowPos + 1) Mod WindowSize
                Next
            End If
        End While
        Return output
    End Function
End Class
