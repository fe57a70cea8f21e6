' Clamps a post column and row in place to the post grid of one LOD. Each becomes at least 0 and
' at most blocks*16-1, with the block count taken from LODMapWidths for columns and from
' LODMapHeights for rows. E.g. with 4 blocks across, column 70 becomes 63 and -3 becomes 0. If no
' LOD files are loaded, both become 0.
Namespace DorveTo.Terrain
Public Class ElevationPostCoordinateClamper
    Public Sub ClampElevationPostCoordinates( _
        ByRef postColumn As Integer, _
        ByRef postRow As Integer, _
        ByVal lod As UInteger, _
        ByVal terrainDB As TerrainDB _
        )
        ' given an (postColumn, postRow) pair and a lod value
        ' this function modifies the (postColumn, postRow) pair so
        ' that postColumn and postRow are within the proper range

        If IsNothing(terrainDB.TheaterDotLxFiles) Then
            postColumn = 0
            postRow = 0
            Exit Sub
        End If

        Dim mapData As Structs.TheaterDotMapFileInfo
        Dim lxFile As Structs.TheaterDotLxFileInfo

        mapData = terrainDB.TheaterDotMap
        ' lod picks the file, but the bounds use that file's LoDLevel to index the width and
        ' height tables.
        lxFile = terrainDB.TheaterDotLxFiles(lod)

        Dim NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = Constants.NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT

        If (postColumn < 0) Then postColumn = 0
        If (postRow < 0) Then postRow = 0

        If (postColumn > (mapData.LODMapWidths(lxFile.LoDLevel) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT - 1)) Then postColumn = (mapData.LODMapWidths(lxFile.LoDLevel) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT - 1)
        If (postRow > (mapData.LODMapHeights(lxFile.LoDLevel) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT - 1)) Then postRow = (mapData.LODMapHeights(lxFile.LoDLevel) * NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT - 1)
    End Sub
End Class
End Namespace
