' Turns a post column and row at one LOD into a position in that LOD's L record array. Each method
' clamps the coordinates in place through ElevationPostCoordinateClamper. It then splits them into
' a block (post / 16, floored) and a post inside that block (post Mod 16). The block's O record,
' or a caller-supplied offset array in one GetlIndex overload, gives the byte offset of the
' block's L records, and that offset is turned into a record index.
' GetElevationPostRecordByColumnAndRow reads the record, the GetlIndex overloads return only the
' index, and GetBlock returns the block offset and the block coordinates.
Namespace DorveTo.Terrain
Public Class ColumnAndRowElevationPostRecordRetriever
    Public Function GetElevationPostRecordByColumnAndRow( _
        ByVal postColumn As Integer, _
        ByVal postRow As Integer, _
        ByVal lod As UInteger, _
        ByVal terrainDB As TerrainDB _
        ) As Structs.TheaterDotLxFileRecord

        Dim clamper As New ElevationPostCoordinateClamper
        Dim mapData As Structs.TheaterDotMapFileInfo
        Dim lxFile As Structs.TheaterDotLxFileInfo

        mapData = terrainDB.TheaterDotMap
        ' lod indexes TheaterDotLxFiles directly, so it must be a valid index into that array.
        lxFile = terrainDB.TheaterDotLxFiles(lod)

        Dim NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = Constants.NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT

        ' postColumn and postRow are passed ByRef, so after this call they lie in 0 to blocks*16-1
        ' for this LOD, and all the arithmetic below works on the clamped values.
        clamper.ClampElevationPostCoordinates( _
            postColumn, _
            postRow, _
            lxFile.LoDLevel, _
            terrainDB)

        ' Math.Floor returns a Double that is narrowed into Integer; for the non-negative clamped
        ' input this equals integer division, e.g. post row 37 gives block row 2.
        Dim row As Integer = Math.Floor(postRow / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)
        Dim col As Integer = Math.Floor(postColumn / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)

        ' Blocks are indexed row by row, with LODMapWidths blocks per row.
        Dim terrainIndex As Integer = (row * mapData.LODMapWidths(lxFile.LoDLevel)) + col
        ' O holds one record per block, e.g. block row 3, block column 2 in a map 4 blocks wide
        ' reads O(14).
        Dim oxFileRecord As Structs.TheaterDotOxFileRecord
        oxFileRecord = lxFile.O(terrainIndex)


        ' Position inside the block, 0 to 15; post column 37 gives 5.
        Dim postColumnInSingleBlock As Integer = postColumn Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT
        Dim postRowInSingleBlock As Integer = postRow Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT


        Dim lrecord As Structs.TheaterDotLxFileRecord
        ' LRecordStartingOffset is in bytes. Dividing by the byte size of a 16x16 block gives the
        ' block's ordinal, times 256 gives its first record, and row*16+column picks the post.
        ' E.g. offset 4096 with 8-byte records gives 4096/2048 = 2, then 512, and post (row 3,
        ' column 5) adds 53 for index 565. The division is floating-point, and CInt rounds the
        ' whole sum.
        Dim lIndex As Integer = CInt(oxFileRecord.LRecordStartingOffset / (lxFile.LRecordSizeBytes * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + (postRowInSingleBlock * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + postColumnInSingleBlock))

        ' An index past the end of L does not throw; the returned record then has Elevation 0.
        If (lIndex < lxFile.L.Length) Then
            lrecord = lxFile.L(lIndex)
            lrecord.Elevation = lxFile.L(lIndex).Elevation
        Else
            lrecord.Elevation = 0
        End If


        Return lrecord
    End Function

    ''' <summary>
    ''' Uses the same index arithmetic as GetElevationPostRecordByColumnAndRow, but it never reads L
    ''' and makes no check against L.Length, so callers must check the result.
    ''' </summary>
    Public Function GetlIndex(ByVal postColumn As Integer, ByVal postRow As Integer, ByVal lod As UInteger, ByVal terrainDB As TerrainDB) As Integer
        Dim clamper As New ElevationPostCoordinateClamper
        Dim mapData As Structs.TheaterDotMapFileInfo
        Dim lxFile As Structs.TheaterDotLxFileInfo

        mapData = terrainDB.TheaterDotMap
        lxFile = terrainDB.TheaterDotLxFiles(lod)

        Dim NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = Constants.NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT

        clamper.ClampElevationPostCoordinates( _
            postColumn, _
            postRow, _
            lxFile.LoDLevel, _
            terrainDB)

        Dim row As Integer = Math.Floor(postRow / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)
        Dim col As Integer = Math.Floor(postColumn / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)

        Dim terrainIndex As Integer = (row * mapData.LODMapWidths(lxFile.LoDLevel)) + col
        Dim oxFileRecord As Structs.TheaterDotOxFileRecord
        oxFileRecord = lxFile.O(terrainIndex)


        Dim postColumnInSingleBlock As Integer = postColumn Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT
        Dim postRowInSingleBlock As Integer = postRow Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT


        Return CInt(oxFileRecord.LRecordStartingOffset / (lxFile.LRecordSizeBytes * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + (postRowInSingleBlock * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + postColumnInSingleBlock))

    End Function

    ''' <summary>
    ''' StartingOffset takes the place of the O records: it is indexed by the same block index and
    ''' must hold byte offsets in the same units as LRecordStartingOffset.
    ''' </summary>
    Public Function GetlIndex(ByVal postColumn As Integer, ByVal postRow As Integer, ByVal lod As UInteger, ByVal terrainDB As TerrainDB, ByVal StartingOffset() As UInteger) As Integer
        Dim clamper As New ElevationPostCoordinateClamper
        Dim mapData As Structs.TheaterDotMapFileInfo
        Dim lxFile As Structs.TheaterDotLxFileInfo

        mapData = terrainDB.TheaterDotMap
        lxFile = terrainDB.TheaterDotLxFiles(lod)

        Dim NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = Constants.NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT

        clamper.ClampElevationPostCoordinates( _
            postColumn, _
            postRow, _
            lxFile.LoDLevel, _
            terrainDB)

        Dim row As Integer = Math.Floor(postRow / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)
        Dim col As Integer = Math.Floor(postColumn / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)

        Dim terrainIndex As Integer = (row * mapData.LODMapWidths(lxFile.LoDLevel)) + col

        Dim postColumnInSingleBlock As Integer = postColumn Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT
        Dim postRowInSingleBlock As Integer = postRow Mod NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT


        Return CInt(StartingOffset(terrainIndex) / (lxFile.LRecordSizeBytes * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + (postRowInSingleBlock * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT + postColumnInSingleBlock))

    End Function

    ''' <summary>
    ''' blockCol and blockRow receive the block coordinates of the clamped post.
    ''' </summary>
    Public Function GetBlock(ByVal postColumn As Integer, ByVal postRow As Integer, ByVal lod As UInteger, ByVal terrainDB As TerrainDB, ByRef blockCol As Integer, ByRef blockRow As Integer) As Integer
        ' returns the Offset to the l record block that contains the given post

        Dim clamper As New ElevationPostCoordinateClamper
        Dim mapData As Structs.TheaterDotMapFileInfo
        Dim lxFile As Structs.TheaterDotLxFileInfo

        mapData = terrainDB.TheaterDotMap
        lxFile = terrainDB.TheaterDotLxFiles(lod)

        Dim NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = Constants.NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT

        clamper.ClampElevationPostCoordinates( _
            postColumn, _
            postRow, _
            lxFile.LoDLevel, _
            terrainDB)

        blockRow = Math.Floor(postRow / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)
        blockCol = Math.Floor(postColumn / NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT)

        Dim terrainIndex As Integer = (blockRow * mapData.LODMapWidths(lxFile.LoDLevel)) + blockCol

        Dim oxFileRecord As Structs.TheaterDotOxFileRecord
        oxFileRecord = lxFile.O(terrainIndex)

        Return CInt(oxFileRecord.LRecordStartingOffset)

    End Function

End Class
End Namespace
