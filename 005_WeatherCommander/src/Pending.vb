' Temporary: the members issues 10 (NewMap, ReadMMapData), 11 (SaveWx) and 12 (fclsMovement) write.
' They are here only so that fclsMain compiles and starts; each is removed when its issue writes it.
Partial Public Class fclsMain

    Private Sub NewMap()
        Throw New NotImplementedException("File > New fMap (issue 10)")
    End Sub

    Private Function ReadMMapData(ByVal fileName As String) As Integer
        Throw New NotImplementedException("Reading .map files (issue 10)")
    End Function

End Class
