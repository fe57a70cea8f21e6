' Turns a point given in feet north and east into a post column and row at a fixed LOD 2. The post
' spacing from DistanceBetweenElevationPostsCalculator is rounded by CInt, each distance is
' divided by it and floored, and the result is clamped. E.g. 250 feet east at 100-foot spacing
' gives column 2.
Namespace DorveTo.Terrain
Public Class NearestElevationPostColumnAndRowCalculator
    Public Sub GetNearestElevationPostColumnAndRowForNorthEastCoordinates( _
        ByVal feetNorth As Single, _
        ByVal feetEast As Single, _
        ByRef col As Integer, _
        ByRef row As Integer, _
        ByVal terrainDB As TerrainDB _
        )
        Dim lod As Integer = 2

        Dim distanceCalculator As New DistanceBetweenElevationPostsCalculator
        Dim elevationPostClamper As New ElevationPostCoordinateClamper

        Dim feetBetweenElevationPosts As Integer = CInt(distanceCalculator.GetNumFeetBetweenElevationPosts(lod, terrainDB))

        col = Math.Floor(feetEast / feetBetweenElevationPosts)
        row = Math.Floor(feetNorth / feetBetweenElevationPosts)


        elevationPostClamper.ClampElevationPostCoordinates(col, row, CUInt(lod), terrainDB)
    End Sub

End Class
End Namespace
