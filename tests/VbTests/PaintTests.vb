Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports MapControl
Imports WeatherCommander
Imports Xunit

' Painting (left drag) and picking (right click) on the map of fclsMain, through Map1's own mouse handlers.
Public Class PaintTests

    ' Each tab in order: its control, the control's property, the value painted and the one the control holds
    ' before the pick, the tab's grid, the value the paint stores in it and the cell's field showing it.
    Private Shared ReadOnly TabJobs As Object()() = {
        New Object() {"cboWeatherType", "SelectedIndex", 3, 0, "WeatherType", 4, "weatherType"},
        New Object() {"trbPressure", "Value", 1040, 990, "Pressure", 1040, "pressure"},
        New Object() {"trbTemp", "Value", -5, 20, "Temperature", -5, "temperature"},
        New Object() {"dlcWindHeading", "Level", 90, 200, "WindHeadingNew", 270, "windDirection"},
        New Object() {"trbCumulusBase", "Value", 45, 10, "CumulusBase", 4500, "cbase"},
        New Object() {"trbCumDensity", "Value", 4, 1, "CumulusDensity", 13, "cdensity"},
        New Object() {"trbCumulusSize", "Value", 1, 4, "CumulusSize", 1, "csize"},
        New Object() {"lblHasTower", "Text", "YES", "NO", "HasTowerCumulus", 1, "hastower"},
        New Object() {"lblHasShower", "Text", "YES", "NO", "HasShowerCumulus", 1, "hasshower"},
        New Object() {"trbFogEnd", "Value", 125, 300, "FogEndBelowLayerMapData", 12.5, "fogend"},
        New Object() {"trbFogZ", "Value", 12, 0, "FogLayerZ", 1200, "fogz"}}

    Private Shared Function Ctl(ByVal f As fclsMain, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ' The form started on the stand-in install, with a new map in place as OpenFile leaves it after a good read.
    Private Shared Function MapForm() As fclsMain
        Dim f As fclsMain = WeatherCommanderTests.Started(IO.Path.GetTempFileName())
        WeatherCommanderTests.Run(f, "CreateNewMapData")
        CType(Ctl(f, "Map1"), Map).InitalizeImage(CType(WeatherCommanderTests.Member(f, "bitThrMap"), Bitmap))
        WeatherCommanderTests.SetMember(f, "blnMapLoaded", True)
        Return f
    End Function

    Private Shared Sub CloseForm(ByVal f As fclsMain)
        WeatherCommanderTests.SetMember(f, "blnNeedSave", False)
        f.Close()
        IO.File.Delete(WeatherCommanderTests.Member(f, "SetupFileName"))
    End Sub

    ' The mouse over cell (x, y) with the button held: a move (left drag or hover) or, for the right button, a click.
    Private Shared Sub Mouse(ByVal m As Map, ByVal x As Integer, ByVal y As Integer, ByVal button As MouseButtons)
        Dim edge As Single = CType(GetType(Map).GetField("img", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m), Image).Width / m.Rows * m.zoom
        Dim e As New MouseEventArgs(button, 1, CInt((x + 0.5) * edge), CInt((y + 0.5) * edge), 0)
        GetType(Map).GetMethod(If(button = MouseButtons.Right, "OnMouseDown", "OnMouseMove"), BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {e})
    End Sub

    <Fact>
    Public Sub EachTabPaintsItsGridAndCellAndPicksTheValueBack()
        Dim f As fclsMain = MapForm()
        Dim m As Map = CType(Ctl(f, "Map1"), Map)
        Dim tabMain As TabControl = CType(Ctl(f, "tabMain"), TabControl)
        Dim cells As Cell() = Nothing
        AddHandler m.CellSelectedEvent, Sub(s, a) cells = a.cell
        ' From the last tab down, so each one is a change of tab, the first tab included.
        For tab As Integer = 10 To 0 Step -1
            Dim job As Object() = TabJobs(tab)
            Dim c As Control = Ctl(f, job(0))
            tabMain.SelectedIndex = tab
            Assert.Equal(CType(tab, DisplayLayer), m.Layer)
            CallByName(c, job(1), CallType.Let, job(2))
            Mouse(m, tab + 1, 2 * tab + 1, MouseButtons.Left)
            Assert.Equal(CDbl(job(5)), CDbl(CType(WeatherCommanderTests.Member(f, job(4)), Array).GetValue(If(tab = 3, {tab + 1, 2 * tab + 1, 0}, {tab + 1, 2 * tab + 1}))))
            Assert.Equal(CDbl(job(5)), CDbl(CallByName(cells(0), job(6), CallType.Get)))
            CallByName(c, job(1), CallType.Let, job(3))
            Mouse(m, tab + 1, 2 * tab + 1, MouseButtons.Right)
            Assert.Equal(CStr(job(2)), CStr(CallByName(c, job(1), CallType.Get)))
        Next
        Assert.EndsWith("*", f.Text)
        Assert.True(CType(f.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems("mnuSaveWXMap").Enabled)
        Assert.Equal("1200", Ctl(f, "lblFogZ").Text)
        ' The Inclement type painted on its cell brought its preset to every layer.
        Assert.Equal(990, CType(WeatherCommanderTests.Member(f, "Pressure"), Integer(,))(1, 1))
        ' Ground wind (270 at 5 kts) derives the nine levels above it.
        Dim hdg As Single(,,) = CType(WeatherCommanderTests.Member(f, "WindHeadingNew"), Single(,,))
        Dim spd As Single(,,) = CType(WeatherCommanderTests.Member(f, "WindSpeedNew"), Single(,,))
        Assert.Equal({274.0F, 7.5F, 306.0F, 27.5F}, {hdg(4, 7, 1), spd(4, 7, 1), hdg(4, 7, 9), spd(4, 7, 9)})
        ' Poor and inclement cells keep at least BKN (9).
        tabMain.SelectedIndex = 5
        CType(Ctl(f, "trbCumDensity"), TrackBar).Value = 1
        Mouse(m, 0, 0, MouseButtons.None)
        Mouse(m, 1, 1, MouseButtons.Left)
        Assert.Equal(9, CType(WeatherCommanderTests.Member(f, "CumulusDensity"), Integer(,))(1, 1))
        ' Base and Fog alt. painted at the slider's top are kept by the cell.
        For Each tab As Integer In {4, 10}
            tabMain.SelectedIndex = tab
            Dim top As TrackBar = CType(Ctl(f, TabJobs(tab)(0)), TrackBar)
            top.Value = top.Maximum
            Mouse(m, tab, 3, MouseButtons.Left)
            Assert.Equal(9900.0, CDbl(CallByName(cells(0), TabJobs(tab)(6), CallType.Get)))
        Next
        ' A brush of 5 paints the cells around the one under the mouse.
        tabMain.SelectedIndex = 1
        CType(Ctl(f, "trbBrushSize"), TrackBar).Value = 5
        Mouse(m, 30, 30, MouseButtons.Left)
        Assert.True(cells.Length > 9)
        Assert.All(cells, Sub(cl) Assert.Equal(1040, CType(WeatherCommanderTests.Member(f, "Pressure"), Integer(,))(cl.X, cl.Y)))
        CloseForm(f)
    End Sub

    <Fact>
    Public Sub SaveWxWritesThePictureOfTheMapAsPng()
        Dim f As fclsMain = MapForm()
        ' A folder of its own: the file dialog makes thumbnails of the pictures in its folder.
        Dim dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim png As String = IO.Path.Combine(dir, "wx.png")
        WeatherCommanderTests.SetMember(f, "MapFileName", IO.Path.Combine(dir, "wx.fmap"))
        ' The file dialog offers the map's name as .png; its Save button takes it.
        Dim accept As New Timer With {.Interval = 500}
        AddHandler accept.Tick, Sub()
                                    accept.Stop()
                                    Application.OpenForms(Application.OpenForms.Count - 1).AcceptButton.PerformClick()
                                End Sub
        accept.Start()
        WeatherCommanderTests.Run(f, "SaveWx")
        Using saved As New Bitmap(png)
            Assert.Equal(Drawing.Imaging.ImageFormat.Png, saved.RawFormat)
            Assert.Equal(CType(WeatherCommanderTests.Member(f, "bitThrMap"), Bitmap).Size, saved.Size)
        End Using
        IO.Directory.Delete(dir, True)
        CloseForm(f)
    End Sub

End Class
