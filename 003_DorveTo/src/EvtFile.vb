' Parses an event table from a byte buffer: a 16-bit count followed by that many 4-byte records,
' each holding a 16-bit id and 16-bit flags, stored in campEvents.
Imports System.IO

Public Class EvtFile
    Public campEvents() As CampEvent
    Public numEvents As Short

    Protected Sub New()

    End Sub

    Public Sub New(ByVal bytes() As Byte, ByVal version As Integer)
        Dim pos As Integer = 0

        numEvents = BitConverter.ToInt16(bytes, pos)
        pos += 2
        ' Each record takes 4 bytes, so a count of 10 needs 40 bytes after the header; a negative
        ' or oversized count is rejected before any allocation.
        If numEvents < 0 OrElse numEvents > (bytes.Length - pos) \ 4 Then
            Throw New InvalidDataException("Event count exceeds the remaining data.")
        End If
        ReDim campEvents(numEvents - 1)
        For i As Integer = 0 To numEvents - 1
            Dim campEvt As New CampEvent

            campEvt.id = BitConverter.ToInt16(bytes, pos) : pos += 2
            campEvt.flags = BitConverter.ToInt16(bytes, pos) : pos += 2

            campEvents(i) = campEvt
        Next
    End Sub
End Class
