' Holds one theater map header and an array of per-level elevation file records.
Namespace DorveTo.Terrain
Public Class TerrainDB

    Public TheaterDotMap As Structs.TheaterDotMapFileInfo
    Public TheaterDotLxFiles() As Structs.TheaterDotLxFileInfo = New Structs.TheaterDotLxFileInfo(-1) {}

End Class
End Namespace
