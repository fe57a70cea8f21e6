Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Shared steps of the DorveTo table tests: each table goes through its own Load*/Save* as the
''' editor calls them (missing file, XML save over a stale temp file and load, also without whitespace,
''' binary save over a longer file and load through the XML name's fall-back), and records are compared
''' field by field.
''' </summary>
Public Module TableTestKit
    Public Delegate Function Loader(Of T)(ByVal DefaultDir As String, ByVal fName As String, ByRef ReadXml As Boolean) As T()
    Public Delegate Function Saver(Of T)(ByVal Table As T(), ByVal fName As String, ByRef ReadXml As Boolean) As Boolean

    ''' <summary>A new empty folder, lower case (the loaders lowercase the path), ending with a separator.</summary>
    Public Function NewDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "dorveto_" & Guid.NewGuid.ToString("N")).ToLowerInvariant
        Directory.CreateDirectory(d)
        Return d & Path.DirectorySeparatorChar
    End Function

    Public Function Rad(ByVal deg As Double) As Single
        Return CSng(deg * Math.PI / 180)
    End Function

    Public Sub RoundTrip(Of T)(ByVal xmlName As String, ByVal binName As String, ByVal load As Loader(Of T), ByVal save As Saver(Of T),
                              ByVal table As T(), ByVal binaryLacks As String(), ParamArray xmlLacks As String())
        Dim dir As String = NewDir()
        Dim xml As Boolean = True
        Assert.Null(load(dir, dir & xmlName, xml))

        ' A temp file left by an interrupted save is replaced, not copied over the target.
        File.WriteAllText(dir & Path.GetFileNameWithoutExtension(xmlName) & "_Temp.xml", "<?xml version=""1.0"" encoding=""utf-8""?>")
        Assert.True(save(table, dir & xmlName, xml))
        Dim got As T() = load(dir, dir & xmlName, xml)
        Assert.True(xml)
        AssertSame(table, got, xmlLacks)
        CompactRoundTrip(xmlName, load, save, table, xmlLacks) ' no whitespace between the elements

        xml = False
        ' Saved over an older, longer file, the binary file is the same as one saved fresh.
        Assert.True(save(table.Concat(table).ToArray, dir & binName, xml))
        Assert.True(save(table, dir & binName, xml))
        Dim saved As Byte() = File.ReadAllBytes(dir & binName)
        File.Delete(dir & binName)
        Assert.True(save(table, dir & binName, xml))
        Assert.Equal(File.ReadAllBytes(dir & binName), saved)
        File.Delete(dir & xmlName)
        xml = True
        got = load(dir, dir & xmlName, xml)
        Assert.False(xml) ' the binary file was the one found
        AssertSame(table, got, binaryLacks)
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Saves the table as XML, takes out the whitespace between its elements and loads it again.</summary>
    Public Sub CompactRoundTrip(Of T)(ByVal xmlName As String, ByVal load As Loader(Of T), ByVal save As Saver(Of T), ByVal table As T(), ParamArray xmlLacks As String())
        Dim dir As String = NewDir()
        Dim xml As Boolean = True
        Assert.True(save(table, dir & xmlName, xml))
        File.WriteAllText(dir & xmlName, Text.RegularExpressions.Regex.Replace(File.ReadAllText(dir & xmlName), ">\s+<", "><"))
        AssertSame(table, load(dir, dir & xmlName, xml), xmlLacks)
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Compares every public field; Singles to 0.1 %, Char arrays as text without NUL padding.</summary>
    Public Sub AssertSame(Of T)(ByVal expected As T(), ByVal actual As T(), ParamArray skip As String())
        Assert.Equal(expected.Length, actual.Length)
        For i As Integer = 0 To expected.Length - 1
            For Each f As FieldInfo In GetType(T).GetFields()
                If Array.IndexOf(skip, f.Name) < 0 Then AssertValue(f.GetValue(expected(i)), f.GetValue(actual(i)), f.Name & " of record " & i)
            Next
        Next
    End Sub

    Private Sub AssertValue(ByVal e As Object, ByVal a As Object, ByVal what As String)
        If TypeOf e Is Char() Then
            Assert.Equal(New String(CType(e, Char())).TrimEnd(ChrW(0)), New String(CType(a, Char())).TrimEnd(ChrW(0)))
        ElseIf TypeOf e Is Array Then
            Dim ea As Array = e, aa As Array = a
            Assert.True(aa IsNot Nothing AndAlso ea.Length = aa.Length, what & " length")
            For k As Integer = 0 To ea.Length - 1
                AssertValue(ea.GetValue(k), aa.GetValue(k), what & "(" & k & ")")
            Next
        ElseIf TypeOf e Is Single Then
            Assert.True(Math.Abs(CSng(e) - CSng(a)) <= 0.001 * Math.Max(1, Math.Abs(CSng(e))), what & ": " & e & " <> " & a)
        Else
            Assert.True(Equals(e, a), what & ": " & CStr(e) & " <> " & CStr(a))
        End If
    End Sub
End Module
