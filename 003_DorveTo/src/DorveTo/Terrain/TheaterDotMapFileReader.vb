' Parses a theater .map header from a buffer holding the whole file. Fixed fields sit at offsets
' 0x0–0x18, a 256-entry packed palette at 0x1C, and width/height pairs for each LOD from 0x41C.
' Optional flags, base longitude and base latitude follow the LOD table. Besides the colour
' palette, it derives a green-only palette of the same size. A missing file returns a structure
' with empty 256-entry palettes, and fields that a short file lacks keep their defaults.
Imports System.Drawing

Namespace DorveTo.Terrain
Public Class TheaterDotMapFileReader

    Public Overridable Function ReadTheaterDotMapFile(ByVal theaterDotMapFilePath As String) As Structs.TheaterDotMapFileInfo

        Dim theaterDotMapFile As New Structs.TheaterDotMapFileInfo
        ReDim theaterDotMapFile.Pallete(255)
        ReDim theaterDotMapFile.GreenPallete(255)

        If Not IO.File.Exists(theaterDotMapFilePath) _
            Then Return theaterDotMapFile

        Dim info As New IO.FileInfo(theaterDotMapFilePath)
        ' An upper bound of info.Length makes the buffer one byte longer than the file, with a
        ' trailing zero byte.
        Dim buffer(info.Length) As Byte

        Using reader As New IO.FileStream(theaterDotMapFilePath, IO.FileMode.Open, IO.FileAccess.Read)
            reader.Seek(0, IO.SeekOrigin.Begin)
            reader.Read(buffer, 0, buffer.Length)
        End Using

        theaterDotMapFile.FeetBetweenL0Posts = BitConverter.ToSingle(buffer, &H0)
        theaterDotMapFile.MEAMapWidth = BitConverter.ToUInt32(buffer, &H4)
        theaterDotMapFile.MEAMapHeight = BitConverter.ToUInt32(buffer, &H8)
        theaterDotMapFile.FeetToMeaCellConversionFactor = BitConverter.ToSingle(buffer, &HC)
        theaterDotMapFile.NumLODs = BitConverter.ToUInt32(buffer, &H10)
        theaterDotMapFile.LastNearTiledLOD = BitConverter.ToUInt32(buffer, &H14)
        theaterDotMapFile.LastFarTiledLOD = BitConverter.ToUInt32(buffer, &H18)

        Dim pallete(255) As UInt32

        For c As Integer = 0 To pallete.Length - 1
            ' 256 entries of 4 bytes fill 0x1C through 0x41B, ending where the LOD table starts.
            pallete(c) = BitConverter.ToUInt32(buffer, &H1C + (c * 4))

        Next

        For c As Integer = 0 To pallete.Length - 1
            ' Each packed entry holds red in the low byte, then green, then blue, with alpha in
            ' the high byte.
            Dim redValue As Byte = CByte(pallete(c) And &HFF)
            Dim greenValue As Byte = CByte((pallete(c) >> 8) And &HFF)
            Dim blueValue As Byte = CByte((pallete(c) >> 16) And &HFF)
            Dim col As Color = Color.FromArgb(CByte((pallete(c) >> 24) And &HFF), redValue, greenValue, blueValue)
            theaterDotMapFile.Pallete(c) = col

            Dim dRedValue As Byte = 0
            ' The green channel is a weighted brightness with weights summing to 1, so it stays
            ' within 0–255. For R=200, G=100, B=0: 50 + 50 + 0 = 100.
            Dim dGreenValue As Byte = CByte(col.R * 0.25F + col.G * 0.5F + col.B * 0.25F)
            Dim dBlueValue As Byte = 0
            Dim dCol As Color = Color.FromArgb(CByte((pallete(c) >> 24) And &HFF), dRedValue, dGreenValue, dBlueValue)
            theaterDotMapFile.GreenPallete(c) = dCol

        Next

        ' An upper bound of NumLODs gives NumLODs + 1 elements; only the first NumLODs are filled.
        ReDim theaterDotMapFile.LODMapHeights(CInt(theaterDotMapFile.NumLODs))
        ReDim theaterDotMapFile.LODMapWidths(CInt(theaterDotMapFile.NumLODs))

        For c As Integer = 0 To CLng(theaterDotMapFile.NumLODs) - 1
            ' Each LOD takes 8 bytes: its width at 0x41C + 8c and its height 4 bytes later.
            theaterDotMapFile.LODMapWidths(c) = BitConverter.ToUInt32(buffer, &H41C + (c * 8))
            theaterDotMapFile.LODMapHeights(c) = BitConverter.ToUInt32(buffer, &H420 + (c * 8))

        Next

        ' These defaults remain whenever the buffer is too short for the matching field below.
        theaterDotMapFile.flags = 0
        theaterDotMapFile.baseLong = 119.114876
        theaterDotMapFile.baseLat = 33.775917

        ' Some theater .map files from the ThirdWire game are "only" 1040 bytes long, so we need
        ' to make sure that the buffer is larger than 1040 bytes (the maximum index in the buffer)
        ' before trying to read a "flags" value, a "base longitude" value and/or a "base latitude"
        ' value from the buffer.
        If (buffer.Length >= &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 4 + 4) Then

            ' Flags sit right after the last LOD pair, at 0x41C + 8·NumLODs. With one LOD, flags
            ' are at 0x424, base longitude at 0x428 and base latitude at 0x42C, each read only if
            ' its four bytes lie inside the buffer.
            theaterDotMapFile.flags = BitConverter.ToUInt32(buffer, &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 4)

        End If

        If (buffer.Length >= &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 8 + 4) Then

            theaterDotMapFile.baseLong = BitConverter.ToSingle(buffer, &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 8)

        End If

        If (buffer.Length >= &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 12 + 4) Then

            theaterDotMapFile.baseLat = BitConverter.ToSingle(buffer, &H420 + ((CLng(theaterDotMapFile.NumLODs) - 1) * 8) + 12)

        End If

        Return theaterDotMapFile

    End Function

End Class
End Namespace
