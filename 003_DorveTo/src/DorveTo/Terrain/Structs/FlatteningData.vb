' Holds the data for one flattened area: an identifier, a name and a DTED-format elevation, plus a
' main point set and three soft point sets, each with its own count field.
Namespace DorveTo.Terrain.Structs
Public Class FlatteningData

    Public Structure Flattening

        Public CampID As Short
        Public Name() As Char
        Public Elevation As Integer 'in DTED format

        Public numLoc As Integer
        Public Locations() As System.Drawing.Point

        Public numSoft1 As Integer
        Public LocSoft1() As System.Drawing.Point

        Public numSoft2 As Integer
        Public LocSoft2() As System.Drawing.Point

        Public numSoft3 As Integer
        Public LocSoft3() As System.Drawing.Point

    End Structure


End Class
End Namespace
