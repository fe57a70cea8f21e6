''' <summary>
''' A settings file in plain text: "[Section]" lines, each followed by its "Key=Value" lines.
''' </summary>
Public Class IniFile

    ''' <summary>
    ''' Returns the value of Key in Section. A missing file, section or key throws, so the caller's
    ''' Catch keeps its default.
    ''' </summary>
    Public Function INIRead(ByVal FileName As String, ByVal Section As String, ByVal Key As String) As String
        Dim blnInSection As Boolean = False
        For Each Line As String In IO.File.ReadAllLines(FileName)
            If Line.StartsWith("[") Then
                blnInSection = (Line = "[" & Section & "]")
            ElseIf blnInSection AndAlso Line.StartsWith(Key & "=") Then
                Return Line.Substring(Key.Length + 1)
            End If
        Next
        Throw New KeyNotFoundException(Section & "/" & Key)
    End Function

    ''' <summary>
    ''' Sets Key in Section to Value, adding the section, the key or the file where missing. Other
    ''' lines stay as they are.
    ''' </summary>
    Public Sub INIWrite(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Value As Object)
        Dim Lines As New List(Of String)
        If IO.File.Exists(FileName) Then Lines.AddRange(IO.File.ReadAllLines(FileName))
        Dim i As Integer = Lines.IndexOf("[" & Section & "]")
        If i < 0 Then
            Lines.Add("[" & Section & "]")
            i = Lines.Count - 1
        End If
        ' Moves to the key's line, or to the end of the section where a new key goes.
        i += 1
        Do While i < Lines.Count AndAlso Not Lines(i).StartsWith("[") AndAlso Not Lines(i).StartsWith(Key & "=")
            i += 1
        Loop
        If i < Lines.Count AndAlso Lines(i).StartsWith(Key & "=") Then Lines.RemoveAt(i)
        Lines.Insert(i, Key & "=" & Value)
        IO.File.WriteAllLines(FileName, Lines)
    End Sub

End Class
