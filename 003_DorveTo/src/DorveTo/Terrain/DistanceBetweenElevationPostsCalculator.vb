Namespace DorveTo.Terrain
Public Class DistanceBetweenElevationPostsCalculator
    ' calculates the number of feet between elevation posts
    ' at a given lod for a given theater


    Public Function GetNumFeetBetweenElevationPosts( _
        ByVal lod As Integer, _
        ByVal terrainDB As TerrainDB _
    ) As Single

        Dim lxFile As Structs.TheaterDotLxFileInfo

        ' An empty LX file list returns 0 feet.
        If (terrainDB.TheaterDotLxFiles.Length < 1) Then Return 0

        lxFile = terrainDB.TheaterDotLxFiles(lod)


        Dim numFeetBetweenElevationPostsAtLowestLod As Single

        numFeetBetweenElevationPostsAtLowestLod = terrainDB.TheaterDotMap.FeetBetweenL0Posts

        ' Spacing doubles for each level of the file's LoDLevel. Example: 100 ft at L0 becomes 400
        ' ft at level 2.
        For i As Integer = 0 To (lxFile.LoDLevel - 1)
            numFeetBetweenElevationPostsAtLowestLod *= 2
        Next


        Return numFeetBetweenElevationPostsAtLowestLod
    End Function

End Class
End Namespace
