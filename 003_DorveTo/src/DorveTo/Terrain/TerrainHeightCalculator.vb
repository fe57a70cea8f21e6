' Estimates the ground elevation at a north/east position in feet by bilinear interpolation
' between the four level-2 elevation posts of the grid cell containing it. Helper calculators
' supply the post spacing, the column and row of the cell's south-west post, and each post's
' record, all for level 2. The column and row are turned back into feet so the corner coordinates
' and the query point share one unit. When no elevation files are loaded, it returns 0 without
' calling any helper.
Namespace DorveTo.Terrain
Public Class TerrainHeightCalculator

    Function CalculateTerrainHeight(feetNorth As Single, _
                                    feetEast As Single, _
                                    terrainDB As TerrainDB) As Single

        If terrainDB.TheaterDotLxFiles.Length < 1 Then

            Return 0

        End If

        Dim distanceBetweenElevationPostsCalculator As DistanceBetweenElevationPostsCalculator = New DistanceBetweenElevationPostsCalculator()
        ' Level 2 is used here and in every record lookup below, so spacing and post indices refer
        ' to the same grid.
        Dim numberOfFeetBetweenElevationPosts As Single = distanceBetweenElevationPostsCalculator.GetNumFeetBetweenElevationPosts(2, terrainDB)
        Dim nearestElevationPostColumnAndRowCalculator As NearestElevationPostColumnAndRowCalculator = New NearestElevationPostColumnAndRowCalculator()
        Dim columnOfElevationPostAtCornerClosestToSWCorner As Integer
        Dim rowOfElevationPostAtCornerClosestToSWCorner As Integer
        ' The column and row come back through ByRef arguments and name the cell's south-west
        ' post; the other three corners are its +1 neighbours.
        nearestElevationPostColumnAndRowCalculator.GetNearestElevationPostColumnAndRowForNorthEastCoordinates(feetNorth, feetEast, columnOfElevationPostAtCornerClosestToSWCorner, rowOfElevationPostAtCornerClosestToSWCorner, terrainDB)
        Dim columnAndRowElevationPostRecordRetriever As ColumnAndRowElevationPostRecordRetriever = New ColumnAndRowElevationPostRecordRetriever()

        ' Get the four elevation post near the given coordinates.
        Dim elevationPost_SWCorner As Structs.TheaterDotLxFileRecord = columnAndRowElevationPostRecordRetriever.GetElevationPostRecordByColumnAndRow(columnOfElevationPostAtCornerClosestToSWCorner, rowOfElevationPostAtCornerClosestToSWCorner, 2, terrainDB)
        Dim elevationPost_SECorner As Structs.TheaterDotLxFileRecord = columnAndRowElevationPostRecordRetriever.GetElevationPostRecordByColumnAndRow(columnOfElevationPostAtCornerClosestToSWCorner + 1, rowOfElevationPostAtCornerClosestToSWCorner, 2, terrainDB)
        Dim elevationPost_NECorner As Structs.TheaterDotLxFileRecord = columnAndRowElevationPostRecordRetriever.GetElevationPostRecordByColumnAndRow(columnOfElevationPostAtCornerClosestToSWCorner + 1, rowOfElevationPostAtCornerClosestToSWCorner + 1, 2, terrainDB)
        Dim elevationPost_NWCorner As Structs.TheaterDotLxFileRecord = columnAndRowElevationPostRecordRetriever.GetElevationPostRecordByColumnAndRow(columnOfElevationPostAtCornerClosestToSWCorner, rowOfElevationPostAtCornerClosestToSWCorner + 1, 2, terrainDB)

        ' Use bilinear interpolation to calculate the elevation for the given coordinates.
        ' See the entry for "bilinear interpolation" in the Wikipedia web site.

        ' Convert the column and row of of each elevation post to the north and east coordinates of that post.
        Dim nSW As Single = rowOfElevationPostAtCornerClosestToSWCorner * numberOfFeetBetweenElevationPosts
        ' Only two east and two north values are needed, because the grid is axis-aligned: SW and
        ' NW share an east coordinate, and SW and SE share a north coordinate.
        Dim eSW As Single = columnOfElevationPostAtCornerClosestToSWCorner * numberOfFeetBetweenElevationPosts
        Dim eloSW As Single = elevationPost_SWCorner.Elevation
        Dim eSE As Single = (columnOfElevationPostAtCornerClosestToSWCorner + 1) * numberOfFeetBetweenElevationPosts
        Dim eloSE As Single = elevationPost_SECorner.Elevation
        Dim eloNE As Single = elevationPost_NECorner.Elevation
        Dim nNW As Single = (rowOfElevationPostAtCornerClosestToSWCorner + 1) * numberOfFeetBetweenElevationPosts
        Dim eloNW As Single = elevationPost_NWCorner.Elevation
        Dim nMid As Single = feetNorth
        Dim eMid As Single = feetEast
        ' Each corner's elevation is weighted by the area of the opposite sub-rectangle divided by
        ' the cell area. With spacing 100, the SW post at (0,0), the point at north 25 and east
        ' 50, SW = NW = 0 and SE = NE = 100, this gives 100·50·75/10000 + 100·50·25/10000 = 37.5 +
        ' 12.5 = 50. A point exactly on the SW post returns eloSW.
        Return eloSW / ((eSE - eSW) * (nNW - nSW)) * (eSE - eMid) * (nNW - nMid) + eloSE / ((eSE - eSW) * (nNW - nSW)) * (eMid - eSW) * (nNW - nMid) + eloNW / ((eSE - eSW) * (nNW - nSW)) * (eSE - eMid) * (nMid - nSW) + eloNE / ((eSE - eSW) * (nNW - nSW)) * (eMid - eSW) * (nMid - nSW)

    End Function

End Class
End Namespace
