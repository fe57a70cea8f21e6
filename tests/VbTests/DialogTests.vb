Imports System.Windows.Forms
Imports WeatherCommander
Imports Xunit
Imports W = VbTests.WeatherCommanderTests

' The main window's dialogs, animation and closing. A modal dialog blocks the test, so OnDialog answers it from a
' timer that ticks in the dialog's own message loop.
Public Class DialogTests

    ''' <summary>
    ''' Must be called before the code that shows the dialog, because ShowDialog blocks the test
    ''' until the dialog closes. The Windows Forms timer ticks on the UI thread, so its ticks are
    ''' handled inside the modal dialog's message loop. Every 100 ms it looks for the first open
    ''' form with Modal set, and if there is none yet it waits for the next tick.
    ''' </summary>
    Private Shared Sub OnDialog(ByVal answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If d Is Nothing Then Return
                               ' Disposing the timer before answering means the answer runs once,
                               ' even if it takes longer than a tick. An OnDialog armed inside the
                               ' answer gets a fresh timer of its own.
                               t.Dispose()
                               answer(d)
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Find(ByVal f As Form, ByVal name As String) As Object
        ' Searches all nested controls and takes the first match, so an unknown name gives an
        ' empty array and an index exception. Returning Object lets callers use late-bound
        ' members, such as the Level of dlcMoveDir.
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' A new 6 x 6 map (CreateNewMapData) with the Org grids OpenFile keeps for the animation, here a known
    ''' weather type grid 10 * (row + 1) + column.
    ''' </summary>
    Private Shared Function SmallMap(ByVal f As fclsMain) As Integer(,)
        ' The counts are set first so that CreateNewMapData runs with a 6 x 6 theatre.
        W.SetMember(f, "TheaterXCells", 6)
        W.SetMember(f, "TheaterYCells", 6)
        W.Run(f, "CreateNewMapData")
        ' Bounds of 6 give indices 0 to 6 in each dimension, and only 0 to 5 are filled. Row 0
        ' reads 10 to 15, and org(5, 2) is 62.
        Dim org(6, 6) As Integer
        For a As Integer = 0 To 5
            For b As Integer = 0 To 5
                org(a, b) = 10 * (a + 1) + b
            Next
        Next
        W.SetMember(f, "WeatherTypeOrg", org)
        W.SetMember(f, "PressureOrg", New Integer(6, 6) {})
        W.SetMember(f, "TemperatureOrg", New Single(6, 6) {})
        W.SetMember(f, "WindSpeedOrg", New Single(6, 6) {})
        W.SetMember(f, "WindHeadingOrg", New Single(6, 6) {})
        ' The third dimension, 0 to 9, gives each cell ten wind levels.
        W.SetMember(f, "WindSpeedOrgNew", New Single(6, 6, 9) {})
        W.SetMember(f, "WindHeadingOrgNew", New Single(6, 6, 9) {})
        Return org
    End Function

    <Fact>
    Public Sub MovementDialogOkSetsTheMovementAndCancelKeepsIt()
        Dim f As New fclsMain
        ' The first dialog is answered with speed 25 and direction 90 and accepted through its
        ' AcceptButton. OK copies both values into the window and its label.
        OnDialog(Sub(d)
                     CType(Find(d, "trbMoveSpd"), TrackBar).Value = 25
                     Find(d, "dlcMoveDir").Level = 90
                     CType(d.AcceptButton, Button).PerformClick()
                 End Sub)
        ' The click handler is called directly and returns only after the timer has closed the
        ' dialog.
        W.Run(f, "btnSetMove_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Dir: 90 Spd: 25", CType(Find(f, "lblMovement"), Label).Text)

        Dim shownSpd, shownDir As Integer
        ' The second dialog records the values it opens with, which must be the ones accepted
        ' before. It then sets the speed to 40 and cancels.
        OnDialog(Sub(d)
                     shownSpd = CType(Find(d, "trbMoveSpd"), TrackBar).Value
                     shownDir = Find(d, "dlcMoveDir").Level
                     CType(Find(d, "trbMoveSpd"), TrackBar).Value = 40
                     CType(d.CancelButton, Button).PerformClick()
                 End Sub)
        W.Run(f, "btnSetMove_Click", Nothing, EventArgs.Empty)
        Assert.Equal({25, 90}, {shownSpd, shownDir})
        ' Cancel leaves MoveDir at 90 and MoveSpd at 25, and the 40 typed in the dialog is
        ' discarded.
        Assert.Equal({90, 25}, {CInt(W.Member(f, "MoveDir")), CInt(W.Member(f, "MoveSpd"))})
        Assert.Equal("Dir: 90 Spd: 25", CType(Find(f, "lblMovement"), Label).Text)
    End Sub

    <Fact>
    Public Sub ShiftMovesTheGridBySetDirectionAndSpeedNotByTheMapWind()
        Dim f As New fclsMain
        W.Run(f, "SetTheaterCells")
        Dim org = SmallMap(f)
        ' A map wind of heading 90 and 20 kt is set only to show that it plays no part. The shift
        ' follows the heading 0 and 60 kt given below.
        W.SetMember(f, "Map_Wind_Heading", 90)
        W.SetMember(f, "Map_Wind_Speed", 20.0F)
        ' 60 kt for 19 minutes heading 0: 19 NM = 115444 ft along X, about 2 cells of 56927 ft.
        Dim shift() As Object = {19UI, 0, 60, 0, 0}
        ' The arguments go in an Object array so that values written back to ByRef parameters land
        ' in its elements. Elements 3 and 4 receive the two offsets in feet.
        W.Run(f, "GetShift", shift)
        Assert.Equal({115444, 0}, {CInt(shift(3)), CInt(shift(4))})
        ' 115444 / 56927 is about 2.03, which CInt rounds to a shift of 2 cells on the second
        ' index and 0 on the first.
        W.Run(f, "ShiftAllCells", CInt(shift(3) / W.Member(f, "CELLSIZE")), 0)
        Dim grid(,) As Integer = W.Member(f, "WeatherType")
        ' Row 1 started as 20 to 25. A shift of two with wrap-around gives grid(1, b) = org(1, (b
        ' + 2) Mod 6), so the first two values end up last.
        Assert.Equal({22, 23, 24, 25, 20, 21}, Enumerable.Range(0, 6).Select(Function(b) grid(1, b)))
        Assert.Equal(org(5, 2), grid(5, 0))
    End Sub

    <Fact>
    Public Sub AnimationDriftsTheWeatherUntilStopped()
        Dim ini As String = IO.Path.GetTempFileName()
        Dim f As fclsMain = W.Started(ini)
        Dim org = SmallMap(f)
        ' The wind of every level drifts, not only of the level shown (0): level 5's speeds and level 7's headings.
        Dim speedOrg(,,) As Single = W.Member(f, "WindSpeedOrgNew")
        Dim headingOrg(,,) As Single = W.Member(f, "WindHeadingOrgNew")
        For a As Integer = 0 To 5
            For b As Integer = 0 To 5
                ' Levels 5 and 7 get the weather type pattern, so their drift can be compared cell
                ' by cell with the type grid.
                speedOrg(a, b, 5) = org(a, b)
                headingOrg(a, b, 7) = org(a, b)
            Next
        Next
        W.SetMember(f, "MoveDir", 0)
        W.SetMember(f, "MoveSpd", 50)
        Dim btn As Button = Find(f, "btnAnimation")
        ' PerformClick raises Click only on an enabled button, so the button is enabled by hand.
        btn.Enabled = True
        ' Stopped at the sixth pass, six minutes: 50 kt is 5064 ft a minute, 30384 ft rounds to one cell of 56927 ft.
        Dim passes As Integer = 0
        ' Each animation pass raises GridInitialiseEvent. On the sixth pass the handler clicks the
        ' same button again, which stops the animation.
        AddHandler CType(Find(f, "Map1"), MapControl.Map).GridInitialiseEvent, Sub(s, e)
                                                                                   passes += 1
                                                                                   If passes = 6 Then btn.PerformClick()
                                                                               End Sub
        btn.PerformClick()
        Dim worker As System.ComponentModel.BackgroundWorker = W.Member(f, "_bgwAnim")
        Dim until As Date = Now.AddSeconds(60)
        ' DoEvents keeps the message loop running so that the worker's completion reaches the
        ' form. The 60-second limit keeps a stalled animation from hanging the test; the
        ' assertions below then fail instead.
        Do While (passes < 6 Or worker.IsBusy) And Now < until
            Application.DoEvents()
        Loop
        Assert.False(worker.IsBusy)
        Assert.Equal("Run Animation", btn.Text)
        ' Heading 0 moves along the second index only: every row is the original shifted by one cell.
        Dim grid(,) As Integer = W.Member(f, "WeatherType")
        Dim speed(,,) As Single = W.Member(f, "WindSpeedNew")
        Dim heading(,,) As Single = W.Member(f, "WindHeadingNew")
        For a As Integer = 0 To 5
            For b As Integer = 0 To 5
                ' With a one-cell shift and wrap-around, cell (a, b) holds org(a, (b + 1) Mod 6).
                ' For example, grid(0, 5) is org(0, 0), which is 10, and the same holds for level
                ' 5's speeds and level 7's headings.
                Assert.Equal({org(a, (b + 1) Mod 6), org(a, (b + 1) Mod 6), org(a, (b + 1) Mod 6)}, {grid(a, b), CInt(speed(a, b, 5)), CInt(heading(a, b, 7))})
            Next
        Next
        f.Close()
        IO.File.Delete(ini)
    End Sub

    <Fact>
    Public Sub WindFlagsAndBasicsOpenAndCloseAndOnlyBasicsOkCopiesBack()
        Dim f As New fclsMain
        Dim chart As Drawing.Image = Nothing
        OnDialog(Sub(d)
                     ' This dialog is checked only for a background image, which is captured
                     ' before the dialog is closed.
                     chart = d.BackgroundImage
                     d.Close()
                 End Sub)
        W.Run(f, "picWindSpeed_Click", Nothing, EventArgs.Empty)
        Assert.NotNull(chart)

        ' Four equal layers make it visible whether the default button's values reach the window.
        W.SetMember(f, "Map_ContrailLayer", New Integer() {30000, 30000, 30000, 30000})
        ' Speed and default layers are changed in the dialog and then cancelled. The window must
        ' keep its speed of 0 and the four 30000 layers.
        OnDialog(Sub(d)
                     CType(Find(d, "trbMoveSpd"), TrackBar).Value = 30
                     CType(Find(d, "btnClayerDefault"), Button).PerformClick()
                     CType(Find(d, "btnCancel"), Button).PerformClick()
                 End Sub)
        W.Run(f, "btnBasicData_Click", Nothing, EventArgs.Empty)
        Assert.Equal(0.0F, CSng(W.Member(f, "Map_Wind_Speed")))
        Assert.Equal({30000, 30000, 30000, 30000}, CType(W.Member(f, "Map_ContrailLayer"), Integer()))

        ' The same changes accepted with OK copy both back: speed 30 and layers of 34000, 28000,
        ' 25000 and 20000.
        OnDialog(Sub(d)
                     CType(Find(d, "trbMoveSpd"), TrackBar).Value = 30
                     CType(Find(d, "btnClayerDefault"), Button).PerformClick()
                     CType(Find(d, "btnOK"), Button).PerformClick()
                 End Sub)
        W.Run(f, "btnBasicData_Click", Nothing, EventArgs.Empty)
        Assert.Equal(30.0F, CSng(W.Member(f, "Map_Wind_Speed")))
        Assert.Equal({34000, 28000, 25000, 20000}, CType(W.Member(f, "Map_ContrailLayer"), Integer()))
    End Sub

    <Fact>
    Public Sub TrayDoubleClickHidesTheWindowAndShowsItAgain()
        Dim ini As String = IO.Path.GetTempFileName()
        Dim f As fclsMain = W.Started(ini)
        W.Run(f, "trayIcon_DoubleClick", Nothing, EventArgs.Empty)
        Assert.False(f.Visible)
        W.Run(f, "trayIcon_DoubleClick", Nothing, EventArgs.Empty)
        Assert.True(f.Visible)
        f.Close()
        IO.File.Delete(ini)
    End Sub

    <Fact>
    Public Sub FalconLocationOnAFolderWithoutKeyAsksForItCentredOnTheMainWindow()
        ' A location of 300, 200 and a size of 800 x 600 put the window's centre at 700, 500.
        Dim f As New fclsMain With {.Location = New Drawing.Point(300, 200), .Size = New Drawing.Size(800, 600)}
        W.SetMember(f, "strFalconDir", IO.Path.GetTempPath())
        Dim centre As Drawing.Point
        ' The file dialog cancelled, the folder held already is looked up.
        OnDialog(Sub(d)
                     OnDialog(Sub(k)
                                  centre = New Drawing.Point(k.Left + k.Width \ 2, k.Top + k.Height \ 2)
                                  k.DialogResult = DialogResult.Cancel
                              End Sub)
                     d.DialogResult = DialogResult.Cancel
                 End Sub)
        W.Run(f, "SelFalconLoc")
        ' Halving the dialog's width and height with integer division can land one pixel off, so
        ' each coordinate is checked within one pixel.
        Assert.InRange(centre.X, 699, 701)
        Assert.InRange(centre.Y, 499, 501)
    End Sub

    <Fact>
    Public Sub ClosingWithAChangeSavesTheMapWhenToldYes()
        Dim ini As String = IO.Path.GetTempFileName()
        Dim map As String = ini & ".fmap"
        Dim f As fclsMain = W.Started(ini)
        SmallMap(f)
        W.SetMember(f, "MapFileName", map)
        W.SetMember(f, "FileExtension", ".fmap")
        ' With blnNeedSave set, closing asks whether to save.
        W.SetMember(f, "blnNeedSave", True)
        ' The settings file is deleted so that its existence afterwards shows closing wrote it.
        IO.File.Delete(ini)
        ' The Yes answer is armed before Close, which blocks while the question is open.
        OnDialog(Sub(d) d.DialogResult = DialogResult.Yes)
        f.Close()
        ' Version 8 on the stand-in's build: 44 header bytes and 120 per cell.
        Assert.Equal(44 + 120 * 36, New IO.FileInfo(map).Length)
        Assert.True(IO.File.Exists(ini))
        IO.File.Delete(map)
        IO.File.Delete(ini)
    End Sub

End Class
