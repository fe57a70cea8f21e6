Namespace DorveTo.Terrain.Structs
''' <summary>
''' One LOD of the terrain: its O records (one per block, the byte offset of the block's L
''' records) and its L records (one per elevation post). The caller fills it.
''' </summary>
Public Structure TheaterDotLxFileInfo

    Public LoDLevel As UInteger
    Public LRecordSizeBytes As UInteger
    Public O() As TheaterDotOxFileRecord
    Public L() As TheaterDotLxFileRecord

End Structure
End Namespace
