' Parses persistent objects from a byte buffer; only for version 69 and above does it read a
' 32-bit count followed by 24-byte records of position, packed id, visual type and flags.
Imports System.IO

Public Class PstFile
    Public numPersistantObjects As Integer
    Public persistantObjects() As PersistantObject

    Protected Sub New()

    End Sub

    Public Sub New(ByVal bytes() As Byte, ByVal version As Integer)
        Dim pos As Integer = 0


        numPersistantObjects = 0
        ' Below version 69, numPersistantObjects stays 0 and persistantObjects is never assigned.
        If version >= 69 Then
            numPersistantObjects = BitConverter.ToInt32(bytes, pos)
            pos += 4
            ' A count of 5 needs 120 bytes after the count field; larger or negative counts are
            ' rejected before the array is sized.
            If numPersistantObjects < 0 OrElse numPersistantObjects > (bytes.Length - pos) \ 24 Then
                Throw New InvalidDataException("Persistent object count exceeds the remaining data.")
            End If

            ReDim persistantObjects(numPersistantObjects - 1)
            For i As Integer = 0 To numPersistantObjects - 1
                Dim obj As New PersistantObject()
                obj.x = BitConverter.ToSingle(bytes, pos)
                pos += 4
                obj.y = BitConverter.ToSingle(bytes, pos)
                pos += 4
                obj.unionData = New PackedVUID()
                obj.unionData.creator_ = BitConverter.ToUInt32(bytes, pos)
                pos += 4
                obj.unionData.num_ = BitConverter.ToUInt32(bytes, pos)
                pos += 4
                obj.unionData.index_ = bytes(pos) : pos += 1
                ' Three bytes after index_ are skipped so that visType starts 4 bytes after num_
                ' ends, keeping each record at 24 bytes.
                pos += 3
                obj.visType = BitConverter.ToInt16(bytes, pos)
                pos += 2
                obj.flags = BitConverter.ToInt16(bytes, pos)
                pos += 2

                persistantObjects(i) = obj
            Next
        End If
    End Sub
End Class
