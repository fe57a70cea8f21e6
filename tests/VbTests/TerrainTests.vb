Imports System.Drawing
Imports System.IO
Imports DorveTo.DorveTo.Terrain
Imports DorveTo.DorveTo.Terrain.Structs.FlatteningData
Imports Xunit

''' <summary>
''' Tests of the theater .map reader, of terrain height interpolation over an LOD's posts, and of
''' writing and reading the flattening file.
''' </summary>
Public Class TerrainTests

    ' Header, 256 palette entries (entry 5 set), two LODs (4x3 and 2x1 blocks), flags, base lon/lat.
    Private Shared Function MapBytes() As Byte()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(80.0F) : w.Write(64UI) : w.Write(32UI) : w.Write(0.5F) : w.Write(2UI) : w.Write(1UI) : w.Write(2UI)
            For c As Integer = 0 To 255
                ' Only entry 5 is nonzero, so reading the palette from the wrong position would
                ' show up at that index.
                w.Write(If(c = 5, &H802864C8UI, 0UI))
            Next
            ' The pairs are stored per LOD as width then height. Written as 4,3,2,1, they read
            ' back as widths {4,2} and heights {3,1}.
            w.Write(4UI) : w.Write(3UI) : w.Write(2UI) : w.Write(1UI)
            w.Write(7UI) : w.Write(127.5F) : w.Write(37.25F)
            Return ms.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ReadTheaterDotMapFileReadsHeaderPalettesLodSizesAndOptionalFields()
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllBytes(path, MapBytes())
        Dim map As Structs.TheaterDotMapFileInfo
        ' The file stays open with FileShare.Read, so the reader must succeed while another reader
        ' holds it.
        Using held As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read) ' open elsewhere for reading only
            map = New TheaterDotMapFileReader().ReadTheaterDotMapFile(path)
        End Using
        Assert.Equal(New Object() {80.0F, 64UI, 32UI, 0.5F, 2UI, 1UI, 2UI}, New Object() {map.FeetBetweenL0Posts, map.MEAMapWidth, map.MEAMapHeight, map.FeetToMeaCellConversionFactor, map.NumLODs, map.LastNearTiledLOD, map.LastFarTiledLOD})
        Assert.Equal(Color.FromArgb(128, 200, 100, 40), map.Pallete(5))
        ' The green palette keeps entry 5's alpha of 128 but not its colour from the file.
        Assert.Equal(Color.FromArgb(128, 0, 110, 0), map.GreenPallete(5))
        Assert.Equal({4UI, 2UI}, map.LODMapWidths.Take(2))
        Assert.Equal({3UI, 1UI}, map.LODMapHeights.Take(2))
        Assert.Equal(New Object() {7UI, 127.5F, 37.25F}, New Object() {map.flags, map.baseLong, map.baseLat})
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub ReadTheaterDotMapFileShortFileKeepsDefaultsMissingFileGivesDefaultPalettes()
        Dim path As String = IO.Path.GetTempFileName()
        ' &H42C is 1068 bytes: the 28-byte header, plus the 1024-byte palette, plus the 16 bytes
        ' of LOD sizes. The file therefore ends just before flags and base lon/lat.
        File.WriteAllBytes(path, MapBytes().Take(&H42C).ToArray())
        Dim map = New TheaterDotMapFileReader().ReadTheaterDotMapFile(path)
        Assert.Equal(1UI, map.LODMapHeights(1))
        ' Without the tail, flags stays 0 and the base longitude and latitude keep the reader's
        ' defaults.
        Assert.Equal(New Object() {0UI, 119.114876F, 33.775917F}, New Object() {map.flags, map.baseLong, map.baseLat})
        File.Delete(path)
        ' With no file at all, the reader still returns 256-entry palettes, but LODMapWidths is
        ' left as Nothing.
        map = New TheaterDotMapFileReader().ReadTheaterDotMapFile(path)
        Assert.Equal(256, map.Pallete.Length)
        Assert.Equal(256, map.GreenPallete.Length)
        Assert.Null(map.LODMapWidths)
    End Sub

    ' LOD 2 of a map 3 blocks wide and 2 high, 100 ft between L0 posts (400 ft at LOD 2). The O records list the
    ' blocks in reverse order, so each post is found only through its block's offset.
    ' Post (col, row) has elevation 10 * col + 100 * row.
    <Fact>
    Public Sub CalculateTerrainHeightInterpolatesFourPostsAndClampsAtTheMapEdge()
        Dim db As New TerrainDB
        Dim calc As New TerrainHeightCalculator
        ' An empty TerrainDB gives height 0 instead of throwing.
        Assert.Equal(0.0F, calc.CalculateTerrainHeight(1000, 1000, db))

        db.TheaterDotMap.FeetBetweenL0Posts = 100
        db.TheaterDotMap.LODMapWidths = {0UI, 0UI, 3UI}
        db.TheaterDotMap.LODMapHeights = {0UI, 0UI, 2UI}
        ReDim db.TheaterDotLxFiles(2)
        With db.TheaterDotLxFiles(2)
            .LoDLevel = 2
            .LRecordSizeBytes = 10
            ' There are six 16x16 blocks (3 by 2), so 1536 L records. Block b starts at (5-b)*2560
            ' bytes, which is (5-b)*256 records of 10 bytes. Posts are therefore found only by
            ' dividing the offset by LRecordSizeBytes.
            ReDim .O(5), .L(1535)
            For block As Integer = 0 To 5
                .O(block).LRecordStartingOffset = CUInt((5 - block) * 2560)
            Next
            For col As Integer = 0 To 47
                For row As Integer = 0 To 31
                    ' The block is (row\16)*3 + col\16, stored in reverse order, and posts are
                    ' row-major within the block. For example, col 17 and row 3 fall in block 1,
                    ' which is stored at (5-1)*256 + 3*16 + 1 = 1073.
                    .L((5 - ((row \ 16) * 3 + col \ 16)) * 256 + (row Mod 16) * 16 + col Mod 16).Elevation = CShort(10 * col + 100 * row)
                Next
            Next
        End With

        ' Between posts 15/16 east and 15/16 north, one in each of the four blocks.
        Assert.Equal(1730.0, calc.CalculateTerrainHeight(15.75F * 400, 15.5F * 400, db), 2)
        ' Past the east edge: the posts east of column 47 are clamped back to it.
        Assert.Equal(720.0, calc.CalculateTerrainHeight(2.5F * 400, 50 * 400, db), 2)
    End Sub

    <Fact>
    Public Sub ElevationFlatWrittenIsReadBack()
        Dim path As String = IO.Path.GetTempFileName()
        Dim flats(1) As Flattening
        flats(0) = New Flattening With {.CampID = 12, .Name = "Kunsan", .Elevation = 30, .numLoc = 2, .Locations = {New Point(1, 2), New Point(3, 4)},
            .numSoft1 = 1, .LocSoft1 = {New Point(5, 6)}, .LocSoft2 = {}, .numSoft3 = 1, .LocSoft3 = {New Point(7, 8)}}
        ' A record with every count at zero and empty location arrays, to show that empty lists
        ' survive the round trip.
        flats(1) = New Flattening With {.CampID = 13, .Name = "Osan", .Elevation = -2, .Locations = {}, .LocSoft1 = {}, .LocSoft2 = {}, .LocSoft3 = {}}
        Dim tf As New TerrainFlattening
        Assert.True(tf.WriteElevationFlat(path, flats, 4))

        Dim ver As Short
        Dim back As Flattening()
        Using held As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read) ' open elsewhere for reading only
            back = tf.ReadElevationFlat(path, ver)
        End Using
        Assert.Equal(4S, ver)
        Assert.Equal(2, back.Length)
        For f As Integer = 0 To 1
            ' Name is compared as text made from its Char array. numSoft2 is compared, but
            ' LocSoft2 is not.
            Assert.Equal(New Object() {flats(f).CampID, New String(flats(f).Name), flats(f).Elevation, flats(f).numSoft2}, New Object() {back(f).CampID, New String(back(f).Name), back(f).Elevation, back(f).numSoft2})
            Assert.Equal(flats(f).Locations, back(f).Locations)
            Assert.Equal(flats(f).LocSoft1, back(f).LocSoft1)
            Assert.Equal(flats(f).LocSoft3, back(f).LocSoft3)
        Next
        Assert.True(tf.WriteElevationFlat(path, flats, 3)) ' 40-byte names up to version 3
        ' Even from the fixed-width version 3 field, the name reads back as exactly "Osan", with
        ' no padding.
        Assert.Equal("Osan", New String(tf.ReadElevationFlat(path, ver)(1).Name))
        File.Delete(path)
        ' Once the file is deleted, reading it gives Nothing.
        Assert.Null(tf.ReadElevationFlat(path, ver))
    End Sub

End Class
