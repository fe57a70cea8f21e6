Imports System.Reflection
Imports System.Windows.Forms
Imports WeatherCommander
Imports Xunit

' fclsMain on the stand-in install (stubs/setup.sh), shown under Xvfb by tests/run.sh. Each form gets its own
' settings file, so the program folder's one is left alone.
Public Class WeatherCommanderTests

    Friend Shared Function Member(ByVal f As fclsMain, ByVal name As String) As Object
        ' GetField with NonPublic and Instance finds only instance fields declared on fclsMain. An
        ' unknown name makes GetField return Nothing, so GetValue then throws.
        Return GetType(fclsMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Friend Shared Sub SetMember(ByVal f As fclsMain, ByVal name As String, ByVal value As Object)
        GetType(fclsMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, value)
    End Sub

    ' Calls a private method of the form; ByRef results come back in args.
    Friend Shared Function Run(ByVal f As fclsMain, ByVal method As String, ByVal ParamArray args() As Object) As Object
        Return GetType(fclsMain).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Function

    Friend Shared Function Status(ByVal f As fclsMain, ByVal item As String) As String
        ' Controls(key) searches only the form's top-level controls by name, so the strip must sit
        ' directly on the form.
        Return CType(f.Controls("StatusStrip1"), StatusStrip).Items(item).Text
    End Function

    ' Shows the main window with its own settings file and waits until Shown has set the theatre's cells.
    Friend Shared Function Started(ByVal ini As String) As fclsMain
        ' The settings file name has to be set before Show, because the theatre is loaded while
        ' the form is being shown.
        Dim f As New fclsMain
        SetMember(f, "SetupFileName", ini)
        f.Show()
        Dim until As Date = Now.AddSeconds(30)
        ' Application.DoEvents pumps messages until the cell count appears in the status bar.
        ' After 30 seconds the form is returned anyway, and the asserts then fail.
        Do While Status(f, "lblXcells") <> "Cells X: 59" And Now < until
            Application.DoEvents()
        Loop
        Return f
    End Function

    <Fact>
    Public Sub MainWindowStartsOnTheInstallWithItsTheatre()
        ' GetTempFileName creates the file, so it is deleted at once. The form then starts with no
        ' settings file, and the later File.Exists check shows that Close wrote one.
        Dim ini As String = IO.Path.GetTempFileName()
        IO.File.Delete(ini)
        Dim f As fclsMain = Started(ini)
        Assert.Equal(TorsatraLocationTests.Install, Status(f, "lblFalconLoc"))
        Assert.Equal("Theater selected in Falcon 4.37.0.123.43700123: korea ", Status(f, "lblCurTheater"))
        Assert.Equal("Korea KTO", Member(f, "thrName"))
        Assert.Equal("TheaterSize: 1024", Status(f, "lblTheaterSize"))
        Assert.Equal("Cells Y: 59", Status(f, "lblYCells"))
        Assert.Equal(56927, Member(f, "CELLSIZE"))
        Assert.Equal(59, CType(f.Controls.Find("Map1", True)(0), MapControl.Map).Rows)
        Assert.Equal(2048, CType(Member(f, "bitThrMap"), Drawing.Bitmap).Width)
        f.Close()
        Assert.True(IO.File.Exists(ini))
        IO.File.Delete(ini)
    End Sub

    <Fact>
    Public Sub SettingsSavedAreReadBackAndBadOrMissingOnesFallBack()
        ' Both temp files exist on disk. The second one is placed in the recent list.
        Dim ini As String = IO.Path.GetTempFileName()
        Dim recent As String = IO.Path.GetTempFileName()
        Dim f As New fclsMain
        SetMember(f, "SetupFileName", ini)
        SetMember(f, "strFalconDir", TorsatraLocationTests.Install)
        SetMember(f, "strThrMap", "/maps/own.png")
        CType(Member(f, "arrRecentList"), String())(0) = recent
        f.Location = New Drawing.Point(120, 80)
        f.Size = New Drawing.Size(900, 700)
        CType(f.Controls.Find("trbOpacity", True)(0), TrackBar).Value = 200
        CType(f.Controls.Find("trbBrushSize", True)(0), TrackBar).Value = 7
        ' SaveSetup writes the first form's position, size, track bars, map and recent list. A
        ' second form then reads them back with Setup.
        Run(f, "SaveSetup")

        Dim g As New fclsMain
        SetMember(g, "SetupFileName", ini)
        Run(g, "Setup")
        Assert.Equal(New Drawing.Point(120, 80), g.Location)
        Assert.Equal(New Drawing.Size(900, 700), g.Size)
        Assert.Equal(200, CType(g.Controls.Find("trbOpacity", True)(0), TrackBar).Value)
        Assert.Equal(7, CType(g.Controls.Find("trbBrushSize", True)(0), TrackBar).Value)
        Assert.Equal("/maps/own.png", Member(g, "strThrMap"))
        ' The first recent-menu entry is shown as "1 " followed by the path.
        Assert.Equal("1 " & recent, CType(g.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems("mnuRecent0").Text)

        ' A key that is missing or does not fit its control falls back on its own: X is out of range, Y kept.
        IO.File.WriteAllLines(ini, {"[Main]", "StartLocX=2500", "StartLocY=40", "Opacity=300", "SizeX=300", "SizeY=500"})
        Dim h As New fclsMain
        SetMember(h, "SetupFileName", ini)
        Run(h, "Setup")
        ' X at 2500 is rejected and becomes 0, while Y at 40 is kept. In the same way SizeX at 300
        ' falls back to 640, Opacity at 300 falls back to 125, and the missing brush size gives 1.
        Assert.Equal(New Drawing.Point(0, 40), h.Location)
        Assert.Equal(New Drawing.Size(640, 500), h.Size)
        Assert.Equal(125, CType(h.Controls.Find("trbOpacity", True)(0), TrackBar).Value)
        Assert.Equal(1, CType(h.Controls.Find("trbBrushSize", True)(0), TrackBar).Value)
        Assert.Equal("Korea", Member(h, "strLastTheatre"))
        ' The settings lack a theatre and map, so they fall back to Korea and a map path ending in
        ' KoreaMap.png.
        Assert.EndsWith("\KoreaMap.png", Member(h, "strThrMap"))
        IO.File.Delete(ini)
        IO.File.Delete(recent)
    End Sub

End Class
