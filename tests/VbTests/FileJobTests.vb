Imports System.Windows.Forms
Imports VbTests.WeatherCommanderTests
Imports WeatherCommander
Imports Xunit

' fclsMain's file jobs on the stand-in install (build 43700123: file version 8, ten wind levels), called as the
' File menu calls them.
Public Class FileJobTests

    ''' <summary>
    ''' These are the grids compared after a save and reopen. WindSpeedNew and WindHeadingNew have a
    ''' third, level index, and the others have two.
    ''' </summary>
    Private Shared ReadOnly Grids() As String = {"WeatherType", "Pressure", "Temperature", "WindSpeedNew", "WindHeadingNew",
        "CumulusBase", "CumulusDensity", "CumulusSize", "HasTowerCumulus", "HasShowerCumulus", "FogEndBelowLayerMapData", "FogLayerZ"}

    Private Shared Function Temp(ByVal extension As String) As String
        ' Only a name is built; the file is not created, so callers create it when they need it.
        Return IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & extension)
    End Function

    Private Shared Function Grid(ByVal f As fclsMain, ByVal name As String) As Array
        Return CType(Member(f, name), Array)
    End Function

    ' A started form with its own settings file, none on disk yet (a new user), and with newMap File > New fMap
    ' answered with that name.
    Private Shared Function Started(Optional ByVal newMap As String = Nothing) As fclsMain
        ' GetTempFileName creates an empty file, and deleting it leaves a free path. The form
        ' therefore starts as if no settings file existed.
        Dim ini As String = IO.Path.GetTempFileName()
        IO.File.Delete(ini)
        Dim f As fclsMain = WeatherCommanderTests.Started(ini)
        If newMap Is Nothing Then Return f
        ' NewMap shows fclsNewMap modally and blocks, so the timer is started first. On the first
        ' tick that finds that form, it stops itself, types the name and clicks OK.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms
                                   If TypeOf d Is fclsNewMap Then
                                       t.Stop()
                                       d.Controls("txtName").Text = newMap
                                       CType(d.Controls("btnOk"), Button).PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Run(f, "NewMap")
        Return f
    End Function

    Private Shared Sub Close(ByVal f As fclsMain)
        ' The settings path is read before closing and the file is deleted afterwards, so nothing
        ' is left in the temporary folder.
        Dim ini As String = Member(f, "SetupFileName")
        f.Close()
        IO.File.Delete(ini)
    End Sub

    <Fact>
    Public Sub NewMapSavedGoesToTheRecentListAndOpensFromThereCellByCellAndLayerByLayer()
        Dim f As fclsMain = Started("FileJobTest")
        Dim file As String = Member(f, "MapFileName")
        ' No mission folder yet, so the map goes to the install's campaign save folder.
        Assert.Equal(TorsatraLocationTests.Install & "\data\campaign\SAVE\FileJobTest.fmap", file)
        ' Cell (10, 20) of a new map has a cumulus base of 8000.
        Assert.Equal(8000.0F, Grid(f, "CumulusBase").GetValue(10, 20))
        ' Some changed cells sit on the edges, since index 58 is the last of the 59 cells on a
        ' side. A save that dropped the edges would therefore be caught.
        Grid(f, "WeatherType").SetValue(4, 3, 5)
        Grid(f, "WindSpeedNew").SetValue(44.0F, 3, 5, 7)
        Grid(f, "HasShowerCumulus").SetValue(1, 0, 58)
        Grid(f, "FogLayerZ").SetValue(1200.0F, 58, 0)
        ' A trailing asterisk in the title marks unsaved changes, and saving must remove it.
        f.Text &= "*"
        Dim before As New Dictionary(Of String, Array)
        For Each g As String In Grids
            ' Clone copies each grid, so the values from before the save survive ClearValues.
            before(g) = Grid(f, g).Clone()
        Next

        ' An empty .fmap placed first in the recent list shows where saving puts the new map.
        Dim other As String = Temp(".fmap")
        IO.File.WriteAllText(other, "")
        Dim recent() As String = Member(f, "arrRecentList")
        recent(0) = other
        Run(f, "mnuSave_Click", Nothing, Nothing)
        Assert.False(f.Text.EndsWith("*"))
        ' The saved map goes to the top and the earlier entry moves down one place. The array is
        ' changed in place, so the reference taken above sees the change.
        Assert.Equal({file, other, ""}, recent.Take(3))
        ' ClearValues runs between saving and opening, so the values checked below must come from
        ' the file.
        Run(f, "ClearValues")
        ' The first recent entry is now the saved map, so this reopens it as the menu would.
        Run(f, "mnuRecent0_Click", Nothing, Nothing)

        Assert.Equal("File Version: 8", Status(f, "lblFileVersion"))
        ' The new map's map-wide values come back: heading 45, speed 20, and stratus heights of
        ' 35000 and 30000.
        Assert.Equal(New Object() {45, 20.0F, 35000, 30000}, New Object() {Member(f, "Map_Wind_Heading"), Member(f, "Map_Wind_Speed"), Member(f, "Map_StratusZ_Fair"), Member(f, "Map_StratusZ_Incl")})
        Assert.Equal({34000, 28000, 25000, 20000}, CType(Member(f, "Map_ContrailLayer"), Integer()))
        ' Every cell of the 59 x 59 theatre is compared, on all ten levels for the wind grids. The
        ' first difference fails with the grid's name and indices.
        For Each g As String In Grids
            Dim a As Array = Grid(f, g)
            For x As Integer = 0 To 58
                For y As Integer = 0 To 58
                    If a.Rank = 2 Then
                        If Not a.GetValue(x, y).Equals(before(g).GetValue(x, y)) Then Assert.Fail(g & "(" & x & ", " & y & ")")
                    Else
                        For l As Integer = 0 To 9
                            If Not a.GetValue(x, y, l).Equals(before(g).GetValue(x, y, l)) Then Assert.Fail(g & "(" & x & ", " & y & ", " & l & ")")
                        Next
                    End If
                Next
            Next
        Next
        ' A file already in the list moves to the top without staying below.
        SetMember(f, "strLastFile", other)
        Run(f, "UpdateRecent")
        Assert.Equal({other, file, ""}, recent.Take(3))
        Close(f)
        IO.File.Delete(file)
        IO.File.Delete(other)
    End Sub

    <Fact>
    Public Sub Version3FmapGetsTheCloudAndFogDefaultsOfItsWeatherTypes()
        ' The file is written by hand: version 3, the X and Y counts, then per-cell blocks in the
        ' order of weather type, pressure, temperature, wind speed and wind heading.
        Dim file As String = Temp(".fmap")
        Using w As New IO.BinaryWriter(IO.File.Create(file))
            w.Write(3) : w.Write(59) : w.Write(59)
            ' The range 0 to 3480 gives 3481 entries, one per cell of 59 x 59. The wind blocks run
            ' to 34809, which is ten entries per cell.
            For k As Integer = 0 To 3480 : w.Write(k Mod 5) : Next
            For k As Integer = 0 To 3480 : w.Write(1000.0F) : Next
            For k As Integer = 0 To 3480 : w.Write(-4.5F) : Next
            For k As Integer = 0 To 34809 : w.Write(CSng(k Mod 10)) : Next
            For k As Integer = 0 To 34809 : w.Write(270.0F) : Next
        End Using
        Dim f As fclsMain = Started()
        Run(f, "OpenFile", file)

        ' The label shows the current file version, followed in brackets by the version read.
        Assert.Equal("File Version: 8 (3)", Status(f, "lblFileVersion"))
        ' Cell (b, a) is entry a * 59 + b; entry k has type k Mod 5, where 0 is none of the four types.
        For Each c As Integer() In {({0, 0, 8000, 5, 5, 0, 30}), ({1, 0, 8000, 1, 5, 0, 80}), ({2, 0, 5000, 5, 3, 0, 30}),
                                    ({3, 0, 2500, 9, 2, 0, 10}), ({4, 0, 1000, 13, 1, 1, 5}), ({0, 1, 1000, 13, 1, 1, 5})}
            Assert.Equal(New Object() {CSng(c(2)), c(3), CSng(c(4)), c(5), 0, CSng(c(6)), 0.0F},
                         New Object() {Grid(f, "CumulusBase").GetValue(c(0), c(1)), Grid(f, "CumulusDensity").GetValue(c(0), c(1)),
                          Grid(f, "CumulusSize").GetValue(c(0), c(1)), Grid(f, "HasTowerCumulus").GetValue(c(0), c(1)),
                          Grid(f, "HasShowerCumulus").GetValue(c(0), c(1)), Grid(f, "FogEndBelowLayerMapData").GetValue(c(0), c(1)),
                          Grid(f, "FogLayerZ").GetValue(c(0), c(1))})
        Next
        ' Pressure, temperature and wind come straight from the file. The 1000.0 written as a
        ' float reads back as the integer 1000, and the heading is 270 on every level.
        Assert.Equal(New Object() {1000, -4.5F, 7.0F, 270.0F}, New Object() {Grid(f, "Pressure").GetValue(9, 9), Grid(f, "Temperature").GetValue(9, 9),
                                                    Grid(f, "WindSpeedNew").GetValue(9, 9, 7), Grid(f, "WindHeadingNew").GetValue(9, 9, 7)})
        Close(f)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub MapTextWrittenAndReadBackHoldsTypePressureTemperatureAndGroundWind()
        Dim file As String = Temp(".map")
        Dim f As fclsMain = Started("FileJobText")
        ' All changed values sit in cell (2, 7). Type 3 is used so that the cloud and fog derived
        ' from it can be checked below.
        Grid(f, "WeatherType").SetValue(3, 2, 7)
        Grid(f, "Pressure").SetValue(987, 2, 7)
        Grid(f, "Temperature").SetValue(-3.5F, 2, 7)
        Grid(f, "WindSpeedNew").SetValue(12.5F, 2, 7, 0)
        Grid(f, "WindHeadingNew").SetValue(275.0F, 2, 7, 0)
        Dim before As New Dictionary(Of String, Array)
        For Each g As String In Grids
            before(g) = Grid(f, g).Clone()
        Next

        Dim other As String = Temp(".fmap")
        IO.File.WriteAllText(other, "")
        Dim recent() As String = Member(f, "arrRecentList")
        ' As in the save test, an entry is put first in the recent list to see whether saving a
        ' .map touches it.
        recent(0) = other
        Run(f, "SaveMFile", file)
        Run(f, "ClearValues")
        Run(f, "OpenFile", file)
        ' The recent list holds .fmap files only and stays as it was.
        Assert.Equal({other, ""}, recent.Take(2))

        ' The text format keeps only these three grids cell by cell.
        For Each g As String In {"WeatherType", "Pressure", "Temperature"}
            For x As Integer = 0 To 58
                For y As Integer = 0 To 58
                    If Not Grid(f, g).GetValue(x, y).Equals(before(g).GetValue(x, y)) Then Assert.Fail(g & "(" & x & ", " & y & ")")
                Next
            Next
        Next
        ' The ground wind is fanned out to the ten levels, and cloud and fog follow the weather type.
        Assert.Equal(New Object() {12.5F, 275.0F, 35.0F, 311.0F, 5.0F, 30.0F}, New Object() {Grid(f, "WindSpeedNew").GetValue(2, 7, 0), Grid(f, "WindHeadingNew").GetValue(2, 7, 0),
                     Grid(f, "WindSpeedNew").GetValue(2, 7, 9), Grid(f, "WindHeadingNew").GetValue(2, 7, 9),
                     Grid(f, "WindSpeedNew").GetValue(0, 0, 0), Grid(f, "WindHeadingNew").GetValue(0, 0, 0)})
        ' Type 3 gives a cumulus base of 2500, density 9 and fog end 10, the same values the
        ' version 3 test expects for type 3.
        Assert.Equal(New Object() {2500.0F, 9, 10.0F}, New Object() {Grid(f, "CumulusBase").GetValue(2, 7), Grid(f, "CumulusDensity").GetValue(2, 7), Grid(f, "FogEndBelowLayerMapData").GetValue(2, 7)})
        Assert.Equal("File Version: 8 (0)", Status(f, "lblFileVersion"))
        Close(f)
        IO.File.Delete(file)
        IO.File.Delete(other)
    End Sub

    <Fact>
    Public Sub MapsOfATheatreOfFiveByEightCellsOpenCellByCellInBothFormats()
        Dim f As fclsMain = Started()
        ' The theatre's counts and the map's, as Shown sets them: X 5 cells, Y 8; grids are indexed (y, x).
        SetMember(f, "TheaterXCells", 5)
        SetMember(f, "TheaterYCells", 8)
        ' The map control's own counts are set as well, so that its cells match the 5 x 8 grids.
        Dim m As MapControl.Map = f.Controls.Find("Map1", True)(0)
        m.Columns = 5
        m.Rows = 8
        Dim cells As MapControl.Cell() = Nothing
        ' The cells the map control builds are captured from GridInitialiseEvent for the check at
        ' the end of each pass.
        AddHandler m.GridInitialiseEvent, Sub(s, a) cells = a.cell
        Run(f, "CreateNewMapData")
        Run(f, "ShowMap")
        ' Values are placed on the last row (7), the last column (4) and the first of each, so
        ' swapping the two counts would move or lose them.
        Grid(f, "WeatherType").SetValue(4, 7, 4)
        Grid(f, "Pressure").SetValue(990, 7, 0)
        Grid(f, "Temperature").SetValue(-2.5F, 0, 4)
        Grid(f, "WindSpeedNew").SetValue(33.0F, 6, 3, 0)
        Grid(f, "FogLayerZ").SetValue(1500.0F, 7, 4)
        Dim before As New Dictionary(Of String, Array)
        For Each g As String In Grids
            before(g) = Grid(f, g).Clone()
        Next
        Dim boxes As Integer = 0
        ' Any modal dialog is answered OK and counted. The count must stay 0, so saving and
        ' reopening the 5 x 8 map raises no dialog in either format.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms
                                   If d.Modal Then
                                       boxes += 1
                                       d.DialogResult = DialogResult.OK
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()

        For Each file As String In {Temp(".fmap"), Temp(".map")}
            If file.EndsWith(".fmap") Then Run(f, "SaveFFile", file) Else Run(f, "SaveMFile", file)
            Run(f, "ClearValues")
            Run(f, "OpenFile", file)
            Assert.Equal(0, boxes)
            ' The text format is checked only on its three grids, and the wind grids only on level
            ' 0.
            For Each g As String In If(file.EndsWith(".fmap"), Grids, {"WeatherType", "Pressure", "Temperature"})
                For y As Integer = 0 To 7
                    For x As Integer = 0 To 4
                        Dim same As Boolean = If(Grid(f, g).Rank = 2, Grid(f, g).GetValue(y, x).Equals(before(g).GetValue(y, x)),
                                                 Grid(f, g).GetValue(y, x, 0).Equals(before(g).GetValue(y, x, 0)))
                        If Not same Then Assert.Fail(file & " " & g & "(" & y & ", " & x & ")")
                    Next
                Next
            Next
            ' The animation's originals and the map's cells hold the map as opened.
            Assert.Equal(4, CType(Member(f, "WeatherTypeOrg"), Integer(,))(7, 4))
            ' The map cell with X 7 and Y 4 shows the weather type of 4 as INCLEMENT.
            Assert.Equal(MapControl.WeatherType.INCLEMENT, cells.Single(Function(c) c.X = 7 And c.Y = 4).weatherType)
            IO.File.Delete(file)
        Next
        ' The timer is stopped before closing so that it answers no further modal dialogs.
        t.Stop()
        Close(f)
    End Sub

    <Fact>
    Public Sub FilesOfAnotherSizeOrCutShortAreRefused()
        Dim file As String = Temp(".fmap")
        Dim f As fclsMain = Started()
        ' A whole version 8 map of 10 x 10 cells: code 2, read only when forced.
        Using w As New IO.BinaryWriter(IO.File.Create(file))
            ' Three header integers (12 bytes) plus 32 + 12000 bytes give 12044, which is 44
            ' header bytes and 120 per cell for 100 cells. The file is complete, but for a 10 x 10
            ' theatre.
            w.Write(8) : w.Write(10) : w.Write(10) : w.Write(New Byte(32 + 120 * 100 - 1) {})
        End Using
        Assert.Equal(2, Run(f, "ReadFMapData", file, False))
        ' While another handle holds the file with read-only sharing, the forced read returns -1.
        Using held As New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read) ' open elsewhere for reading only
            Assert.Equal(-1, Run(f, "ReadFMapData", file, True))
        End Using
        ' XCELLS holds 10, the X count from the file's header.
        Assert.Equal(10, Member(f, "XCELLS"))
        ' The theatre's size, but cut short after the map-wide values.
        Using w As New IO.BinaryWriter(IO.File.Create(file))
            ' The 59 x 59 counts match, but only 100 bytes follow the 32 bytes of map-wide values,
            ' so the read returns 4.
            w.Write(8) : w.Write(59) : w.Write(59) : w.Write(New Byte(32 + 100 - 1) {})
        End Using
        Assert.Equal(4, Run(f, "ReadFMapData", file, False))
        ' Cut short inside the header, or empty.
        Using w As New IO.BinaryWriter(IO.File.Create(file))
            w.Write(8) : w.Write(59) : w.Write(59) : w.Write(45) : w.Write(20.0F)
        End Using
        ' A file that stops after two map-wide values returns 4, and so does an empty file.
        Assert.Equal(4, Run(f, "ReadFMapData", file, False))
        IO.File.WriteAllBytes(file, {})
        Assert.Equal(4, Run(f, "ReadFMapData", file, False))
        IO.File.WriteAllLines(file, {"# NBR X CELLS", "10", "# NBR Y CELLS", "10"})
        ' A text map declaring 10 x 10 cells is refused with the same code, 2, as a binary one.
        Assert.Equal(2, Run(f, "ReadMMapData", file))
        IO.File.Delete(file)
        ' A file that no longer exists returns 5.
        Assert.Equal(5, Run(f, "ReadFMapData", file, False))
        Close(f)
    End Sub

End Class
