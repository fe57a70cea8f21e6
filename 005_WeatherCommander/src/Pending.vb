' Temporary: the members issues 10 (NewMap, ReadMMapData), 11 (SaveWx) and 12 (fclsMovement) write.
' They are here only so that fclsMain compiles and starts; each is removed when its issue writes it.
Partial Public Class fclsMain

    Private Sub SaveWx()
        Throw New NotImplementedException("File > Save WX map (issue 11)")
    End Sub

End Class

Public Class fclsMovement
    Inherits System.Windows.Forms.Form

    Public m_MoveDir As Integer
    Public m_MoveSpd As Integer

End Class
