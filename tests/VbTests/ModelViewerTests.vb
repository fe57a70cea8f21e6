Imports System.IO
Imports DorveTo
Imports Microsoft.Win32
Imports Xunit

' Starts the model viewers against the stand-in install stubs/install (stubs/setup.sh); each stand-in program writes
' the arguments it got to "<exe>.args.txt" beside itself. tests/run.sh sets MONO_IOMAP, which maps the code's "\".
Public Class ModelViewerTests
    Private Shared ReadOnly Install As String = TorsatraLocationTests.Install
    Private Const LodKey As String = "Software\BaldEagle\LODEditor\Paths\" ' as the code opens it: Mono caches a key per path string

    ' Runs start, then returns the arguments the stand-in exe recorded.
    Private Shared Function StartedWith(ByVal exe As String, ByVal start As Action) As String()
        File.Delete(exe & ".args.txt")
        start()
        For i As Integer = 1 To 100
            If File.Exists(exe & ".args.txt") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Threading.Thread.Sleep(300)
        Return File.ReadAllLines(exe & ".args.txt")
    End Function

    Private Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub ModelInTorsatraStartsTheEditorWithTheaterParentAndSkinSet()
        Dim exe As String = Path.Combine(Install, "Bin", "x64", "Editor.exe")
        Dim viewer As New clsModelInTorsatra With {.FalconDir = Install, .Theater = "Korea KTO"}
        Assert.Equal({"-theater", "Korea KTO", "-torsatraEditorParentIndex", "12", "-torsatraEditorSkinSet", "3"}, StartedWith(exe, Sub() viewer.ViewModel(12, 3)))
    End Sub

    <Fact>
    Public Sub OglLodStartsOpenGLLODAboveBuild16826ElseOglLodBesideTheProgramAfterSettingItsRegistryPath()
        Dim exe As String = Path.Combine(Install, "Tools", "OpenGLLOD", "OpenGLLOD.exe")
        Dim viewer As New clsOglLod With {.Build = 17000, .FalconDir = Install, .objectdir = ""}
        Assert.Equal({"/basedir", Install & "\data\terrdata\objects\", "my model.lod"}, StartedWith(exe, Sub() viewer.ViewModel("my model.lod")))

        ' Older builds, up to 16826: oglLod.exe beside the program, the object folder (holding KoreaObj.hdr) also in
        ' the registry. Paths with spaces stay whole.
        Dim dir As String = Path.Combine(TempDir(), "Program Files")
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(Install, "Bin", "x64", "Editor.exe"), Path.Combine(dir, "oglLod.exe"))
        File.WriteAllBytes(Path.Combine(dir, "KoreaObj.hdr"), {})
        Registry.CurrentUser.DeleteSubKeyTree(LodKey, False)
        viewer = New clsOglLod With {.Build = 16000, .ProgramPath = dir, .objectdir = dir & "\"}
        Assert.Equal({"my model.lod", dir & "\"}, StartedWith(Path.Combine(dir, "oglLod.exe"), Sub() viewer.ViewModel("my model.lod")))
        Assert.Equal(dir & "\", Registry.CurrentUser.OpenSubKey(LodKey).GetValue("FalconObjects"))
        Registry.CurrentUser.CreateSubKey(LodKey).SetValue("FalconObjects", "old")
        viewer.Build = 16826
        Assert.Equal({"my model.lod", dir & "\"}, StartedWith(Path.Combine(dir, "oglLod.exe"), Sub() viewer.ViewModel("my model.lod")))
        Assert.Equal(dir & "\", Registry.CurrentUser.OpenSubKey(LodKey).GetValue("FalconObjects"))
        Directory.Delete(Path.GetDirectoryName(dir), True)
    End Sub

    <Fact>
    Public Sub MissingViewerStartsNothing()
        Dim dir As String = TempDir()
        File.WriteAllBytes(Path.Combine(dir, "KoreaObj.hdr"), {})
        Registry.CurrentUser.CreateSubKey(LodKey).SetValue("FalconObjects", "old")
        Dim viewer As New clsModelInTorsatra With {.FalconDir = dir, .Theater = "Korea KTO"}
        viewer.ViewModel(12, 3)
        Dim lod As New clsOglLod With {.Build = 16000, .ProgramPath = dir, .objectdir = dir & "\"}
        lod.ViewModel("5")
        Assert.Equal("old", Registry.CurrentUser.OpenSubKey(LodKey).GetValue("FalconObjects"))
        Directory.Delete(dir, True)
    End Sub

End Class
