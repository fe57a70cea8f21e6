Namespace DorveTo.Terrain.Structs
''' <summary>
''' The theater .map file as TheaterDotMapFileReader reads it: header, palettes, LOD sizes and the
''' optional flags and base longitude/latitude.
''' </summary>
Public Structure TheaterDotMapFileInfo

    Public FeetBetweenL0Posts As Single
    Public MEAMapWidth As UInteger
    Public MEAMapHeight As UInteger
    Public FeetToMeaCellConversionFactor As Single
    Public NumLODs As UInteger
    Public LastNearTiledLOD As UInteger
    Public LastFarTiledLOD As UInteger

    Public Pallete() As System.Drawing.Color
    Public GreenPallete() As System.Drawing.Color

    Public LODMapWidths() As UInteger
    Public LODMapHeights() As UInteger

    Public flags As UInteger
    Public baseLong As Single
    Public baseLat As Single

End Structure
End Namespace
