Namespace DorveTo.Terrain.Structs
''' <summary>
''' One block of a LOD: the byte offset where its 16 x 16 L records start.
''' </summary>
Public Structure TheaterDotOxFileRecord

    Public LRecordStartingOffset As UInteger

End Structure
End Namespace
