Namespace DorveTo.Terrain.Structs
''' <summary>
''' One elevation post of a LOD.
''' </summary>
Public Structure TheaterDotLxFileRecord

    Public Elevation As Short

End Structure
End Namespace
