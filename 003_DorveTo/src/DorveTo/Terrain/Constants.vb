' Fixed sizes: textures per set, and posts along one block edge.
Namespace DorveTo.Terrain

Public Class Constants
    Public Const NUM_TEXTURES_PER_SET As Integer = 16

    Public Const NUM_ELEVATION_POSTS_ACROSS_SINGLE_LOD_SEGMENT As Integer = 16
End Class
End Namespace
