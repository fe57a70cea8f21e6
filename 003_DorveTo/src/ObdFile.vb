' Unpacks a compressed blob of objective deltas. Expand reads a 10-byte header (a four-byte Key,
' an Int16 delta count and an Int32 uncompressed length) and passes the remaining bytes to
' Codec.Decompress. Decode then parses the deltas back to back, each constructor advancing a
' shared offset. A zero uncompressed length leaves deltas as Nothing.
Imports Lzss

Public Class ObdFile

    Public deltas() As ObjectiveDeltas
    Protected _version As Integer = 0

    Protected Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal compressed() As Byte, ByVal version As Integer)
        MyClass.New()
        _version = version
        Dim numObjectiveDeltas As Short = 0
        Dim uncompressed() As Byte = Expand(compressed, numObjectiveDeltas)
        If uncompressed Is Nothing Then Return
        Decode(uncompressed, version, numObjectiveDeltas)
    End Sub

    Protected Sub Decode(ByVal bytes() As Byte, ByVal version As Integer, ByVal numObjectiveDeltas As Short)
        ReDim Me.deltas(numObjectiveDeltas - 1)
        Dim offset As Integer = 0
        ' A count of zero gives an empty array.
        For index As Integer = 0 To numObjectiveDeltas - 1
            Me.deltas(index) = New ObjectiveDeltas(bytes, offset, version)
        Next index
    End Sub

    Protected Shared Function Expand(ByVal compressed() As Byte, ByRef numObjectiveDeltas As Short) As Byte()
        Dim offset As Integer = 0
        Dim Key As Integer = BitConverter.ToInt32(compressed, offset)
        offset += 4
        numObjectiveDeltas = BitConverter.ToInt16(compressed, offset)
        offset += 2
        Dim uncompressedLength As Integer = BitConverter.ToInt32(compressed, offset)
        offset += 4
        If uncompressedLength = 0 Then
            Return Nothing
        End If
        ' The upper bound Length-11 gives Length-10 bytes, everything after the header; a 110-byte
        ' input yields 100 bytes to decompress.
        Dim toExpand(compressed.Length - 11) As Byte
        Array.Copy(compressed, 10, toExpand, 0, toExpand.Length)
        Return Codec.Decompress(toExpand, uncompressedLength)
    End Function

End Class
