' Sets up the main weather-editing form from construction to closing. The constructor prepares
' shared state before the controls are built. Load sets up the map grid and the tray icon. Shown
' runs Setup, which reads the INI settings, then shows or hides controls by MinorPart and Build,
' loads a background and resizes the grid to the theater. FormClosing offers to save unsaved work
' and calls SaveSetup, which writes back the keys Setup reads. A twelve-slot recent list,
' arrRecentList, is read under keys Recent0 to Recent11, cleared of missing files and shown by
' SetRecentFile; UpdateRecent moves the last file to the top.
Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The context menu exists from construction, but MakeTrayIcon adds its items and attaches it
    ''' to trayicon during Load. Because the item fields are WithEvents, Handles clauses bind to
    ''' them once they are assigned.
    ''' </summary>
    Private WithEvents m_TrayMenu As System.Windows.Forms.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
    Private WithEvents mnuTrayDisplayForm As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTrayLoc As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTraySep1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuTrayExit As System.Windows.Forms.ToolStripMenuItem

    Private CampaignLib As DorveTo.CampLib = New DorveTo.CampLib

    Public Sub New()
        ' The slider and list handlers that InitializeComponent raises use Colors, and the Map
        ' raises GridInitialiseEvent from Load on, so both are ready first.
        Colors = New clsColors
        ' The directory comes from the assembly's own location rather than the working directory,
        ' so the settings file is always found beside the executable.
        ProgramPath = IO.Path.GetDirectoryName(GetType(fclsMain).Assembly.Location)
        SetupFileName = ProgramPath & "\WeatherCommander.ini"
        ' ReDim with upper bound 11 gives twelve slots, 0 to 11. These match the Recent0 to
        ' Recent11 INI keys and the mnuRecent0 to mnuRecent11 menu items that Setup, SaveSetup and
        ' SetRecentFile index directly.
        ReDim arrRecentList(11)
        LatestFileVersion = 8
        ClearValues()
        InitializeComponent()
    End Sub

    Private Sub fclsMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Fixing the thread culture and the "." decimal separator makes CInt and other conversions
        ' of INI text and labels behave the same on any user locale.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."

        ' The handlers are attached before mode, zoom and size are set, so events raised by those
        ' setters already reach HandleUpdate and GridInitialise.
        AddHandler Map1.CellSelectedEvent, AddressOf HandleUpdate
        AddHandler Map1.GridInitialiseEvent, AddressOf GridInitialise
        Map1.mode = MapControl.selectMode.Border
        ' Zoom scales the 2048-unit map to the control width. For example, a width of 1024 gives
        ' 1024 / 2048 = 0.5.
        Map1.zoom = CSng((Map1.Width / 2048))
        ' 59 by 59 is only the starting grid. Shown replaces it with TheaterXCells and
        ' TheaterYCells after SetTheaterCells runs.
        Map1.Columns = 59
        Map1.Rows = 59

        lblXcells.Text = "Cells X: " & 59 & ExtraSpace
        lblYCells.Text = "Cells Y: " & 59 & ExtraSpace
        lblFileVersion.Text = "File Version: "

        FillWindAlt()

        blnDev = False

        ' FormClosing checks this flag to decide whether to offer a save, so a newly opened form
        ' starts as not modified.
        blnNeedSave = False

        ' Both buttons start disabled, and nothing in this file enables them again.
        btnAnimation.Enabled = False
        btnSetMove.Enabled = False
        lblAnimMin.Text = ""
        lblMovement.Text = ""

        MakeTrayIcon()
    End Sub
    Private Sub fclsMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown runs once the form is first displayed. The wait cursor covers the slow Setup and
        ' background load and is set back to the arrow at the end.
        Me.Cursor = Cursors.WaitCursor
        Setup()
        '========= 2.35 changes ========================================
        lblDate.Visible = False
        ' The date controls stay hidden on every path through this method. Only their values are
        ' filled when the version test below passes.
        numYear.Visible = False
        numMonth.Visible = False
        numDay.Visible = False
        ' Both parts must pass. For example, MinorPart 36 with Build 20000 fails. Each date part
        ' is copied only if it lies inside its control's Minimum to Maximum range, because
        ' NumericUpDown.Value throws for an out-of-range value.
        If MinorPart >= 35 And Build > 20383 Then
            Year = Now.Year
            Month = Now.Month
            Day = Now.Day
            If Year >= numYear.Minimum And Year <= numYear.Maximum Then
                numYear.Value = Year
            End If
            If Month >= numMonth.Minimum And Month <= numMonth.Maximum Then
                numMonth.Value = Month
            End If
            If Day >= numDay.Minimum And Day <= numDay.Maximum Then
                numDay.Value = Day
            End If
        End If
        '========= 2.34 changes ========================================
        If MinorPart < 34 Or Build < 17665 Then
            ' Either condition hides the wind altitude selector. For example, MinorPart 36 with
            ' Build 17000 still hides it. The wind speed scale is then capped at 30, and its
            ' labels change to 10, 20 and 30.
            cboWindAlt.Visible = False
            trbWindSpeed.Maximum = 30
            lblWindAlt.Visible = False
            WindSpeedGoodLabel50.Text = 10
            lblWindSpdGood_100.Text = 20
            WindSpeedGoodLabel150.Text = 30
        End If
        '========= 2.36 changes ========================================
        If MinorPart < 36 Then
            ' The nested test means the shower tab stays visible only when MinorPart is at least
            ' 36 and Build is at least 21107.
            tabHasShower.Visible = False
        Else
            If Build < 21107 Then
                tabHasShower.Visible = False
            End If
        End If
        If MinorPart < 36 Or Build < 24791 Then
            ' The fog tab needs MinorPart of at least 36 and Build of at least 24791. Either
            ' shortfall hides it.
            tabFogZ.Visible = False
        End If
        Me.Refresh()
        ' strThrMap comes from the Background key that Setup reads. If that file is gone,
        ' LoadBackground is used instead.
        If System.IO.File.Exists(strThrMap) Then
            LoadOwnBackground(strThrMap)
        Else
            LoadBackground()
        End If
        lblTheaterSize.Text = "TheaterSize: " & TheaterSizeX & ExtraSpace

        SetTheaterCells()
        ' The grid takes the theater's cell counts only after SetTheaterCells has run, and the
        ' labels are updated to match.
        Map1.Columns = TheaterXCells
        Map1.Rows = TheaterYCells
        lblXcells.Text = "Cells X: " & TheaterXCells & ExtraSpace
        lblYCells.Text = "Cells Y: " & TheaterYCells & ExtraSpace

        ' These start values are set after Setup has run; the opacity only without a setup file, so
        ' the one read from it stays.
        If Not System.IO.File.Exists(SetupFileName) Then trbOpacity.Value = 127
        cboWeatherType.SelectedIndex = 1
        trbPressure.Value = 1013
        trbTemp.Value = 15
        trbWindSpeed.Value = 5
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub fclsMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '=== Check if File has been saved ========================================================
        If blnNeedSave = True Then
            ' Answering No closes without saving, and because the dialog has no Cancel, closing is
            ' never stopped. A .fmap file goes to SaveFFile; .map and any other extension,
            ' including an empty one, go to SaveMFile.
            If MessageBox.Show("File has not been saved! Do you want to save the file?", "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If FileExtension = ".map" Then
                    SaveMFile(MapFileName)
                ElseIf FileExtension = ".fmap" Then
                    SaveFFile(MapFileName)
                Else
                    SaveMFile(MapFileName)
                End If
            End If
        End If
        ' Settings are written on every close, whether or not the file was saved.
        SaveSetup()
        ' Disposing the icon removes it from the notification area; otherwise it can linger there
        ' after the process exits.
        trayicon.Dispose()
    End Sub
    Private Sub Setup()
        ' Position 0,0 is kept only when there is no settings file; otherwise the stored location
        ' replaces it.
        Me.Location = New Point(0, 0)
        Dim strVersion As String = "Version " & Application.ProductVersion
        strProgramName = "Weather Commander. " & strVersion & " created by Alex Sample and Robin Example"
        Me.Text = strProgramName
        FillTypeLabels()
        FillPressLabels()
        FillTempLabels()
        FillWindLabels()
        FillCumBaseLabels()
        FillCumDensityLabels()
        FillCumSizeLabels()
        FillHasTowerLabels()
        FillHasShowerLabels()
        FillFogEndLabels()
        FillFogZLabels()
        Me.Name = ""
        mnuSave.Enabled = False
        mnuSaveAs.Enabled = False
        mnuSaveWXMap.Enabled = False
        Dim fName As String = ""
        Dim mysetup As IniFile
        Dim StartLoc As Point
        ' Without a settings file the whole block is skipped, and the fields keep the values they
        ' had before. Each key is read in its own Try, so one bad or missing entry resets only
        ' that value.
        If IO.File.Exists(SetupFileName) Then
            mysetup = New IniFile
            Dim strLauncher As String
            Dim intSizeX, intSizeY As Integer
            Try
                strFalconDir = mysetup.INIRead(SetupFileName, "Main", "FalconDir")
            Catch ex As Exception
                strFalconDir = ""
            End Try
            strLauncher = strFalconDir & "\Launcher.exe"
            Try
                ' If this read throws and the launcher exists, the save folder under strFalconDir
                ' is used. If it throws and the launcher is absent, MissionPath keeps its earlier
                ' value.
                MissionPath = mysetup.INIRead(SetupFileName, "Main", "MissionDir")
            Catch ex As Exception
                If IO.File.Exists(strLauncher) Then
                    MissionPath = strFalconDir & "\data\campaign\SAVE\"
                End If
            End Try
            Try
                fName = mysetup.INIRead(SetupFileName, "Main", "LastFile")
                ' LastFile holds only a file name, because SaveSetup stores it with GetFileName.
                ' It is joined back to MissionPath here.
                strLastFile = MissionPath & fName
            Catch ex As Exception
                strLastFile = MissionPath
            End Try
            If Not IO.File.Exists(strLastFile) Then
                ' If the file is missing, strLastFile becomes the directory itself. GetExtension
                ' then returns an empty string, which later sends a save on close to SaveMFile.
                strLastFile = MissionPath
            End If
            Try
                FileExtension = IO.Path.GetExtension(strLastFile)
            Catch ex As Exception
                FileExtension = ".fmap"
            End Try
            Try
                strLastTheatre = mysetup.INIRead(SetupFileName, "Main", "LastTheatre")
            Catch ex As Exception
                strLastTheatre = "Korea"
            End Try
            ' An empty stored theatre is treated the same as a failed read.
            If strLastTheatre = "" Then
                strLastTheatre = "Korea"
            End If
            Try
                ' A non-numeric value makes CInt throw, so both coordinates reset to 0 together.
                StartLoc.X = CInt(mysetup.INIRead(SetupFileName, "Main", "StartLocX"))
                StartLoc.Y = CInt(mysetup.INIRead(SetupFileName, "Main", "StartLocY"))
            Catch ex As Exception
                StartLoc.X = 0
                StartLoc.Y = 0
            End Try
            ' Each axis is clamped on its own. For example, a stored position of 2500, 300 becomes
            ' 0, 300.
            If StartLoc.X < -1900 Or StartLoc.X > 1900 Then
                StartLoc.X = 0
            End If
            If StartLoc.Y < -1900 Or StartLoc.Y > 1900 Then
                StartLoc.Y = 0
            End If
            Me.Location = New Point(StartLoc.X, StartLoc.Y)
            Try
                intSizeX = CInt(mysetup.INIRead(SetupFileName, "Main", "SizeX"))
                intSizeY = CInt(mysetup.INIRead(SetupFileName, "Main", "SizeY"))
            Catch ex As Exception
                intSizeX = 1280
                intSizeY = 1024
            End Try
            ' Only minimums are enforced, with no upper limit. For example, 500 by 900 becomes 640
            ' by 900.
            If intSizeX < 640 Then
                intSizeX = 640
            End If
            If intSizeY < 480 Then
                intSizeY = 480
            End If
            Me.Width = intSizeX
            Me.Height = intSizeY
            Try
                strThrMap = mysetup.INIRead(SetupFileName, "Main", "Background")
            Catch ex As Exception
                strThrMap = ProgramPath & "\KoreaMap.png"
            End Try
            Try
                ' A value outside the trackbar's range makes the Value setter throw, so it also
                ' falls back to 125.
                trbOpacity.Value = CInt(mysetup.INIRead(SetupFileName, "Main", "Opacity"))
            Catch ex As Exception
                trbOpacity.Value = 125
            End Try
            Try
                trbBrushSize.Value = CInt(mysetup.INIRead(SetupFileName, "Main", "BrushSize"))
            Catch ex As Exception
                trbBrushSize.Value = 1
            End Try
            Try
                ' Slots left empty here are cleared later by SetRecentFile's existence check.
                arrRecentList(0) = mysetup.INIRead(SetupFileName, "Main", "Recent0")
            Catch ex As Exception
                arrRecentList(0) = ""
            End Try
            Try
                arrRecentList(1) = mysetup.INIRead(SetupFileName, "Main", "Recent1")
            Catch ex As Exception
                arrRecentList(1) = ""
            End Try
            Try
                arrRecentList(2) = mysetup.INIRead(SetupFileName, "Main", "Recent2")
            Catch ex As Exception
                arrRecentList(2) = ""
            End Try
            Try
                arrRecentList(3) = mysetup.INIRead(SetupFileName, "Main", "Recent3")
            Catch ex As Exception
                arrRecentList(3) = ""
            End Try
            Try
                arrRecentList(4) = mysetup.INIRead(SetupFileName, "Main", "Recent4")
            Catch ex As Exception
                arrRecentList(4) = ""
            End Try
            Try
                arrRecentList(5) = mysetup.INIRead(SetupFileName, "Main", "Recent5")
            Catch ex As Exception
                arrRecentList(5) = ""
            End Try
            Try
                arrRecentList(6) = mysetup.INIRead(SetupFileName, "Main", "Recent6")
            Catch ex As Exception
                arrRecentList(6) = ""
            End Try
            Try
                arrRecentList(7) = mysetup.INIRead(SetupFileName, "Main", "Recent7")
            Catch ex As Exception
                arrRecentList(7) = ""
            End Try
            Try
                arrRecentList(8) = mysetup.INIRead(SetupFileName, "Main", "Recent8")
            Catch ex As Exception
                arrRecentList(8) = ""
            End Try
            Try
                arrRecentList(9) = mysetup.INIRead(SetupFileName, "Main", "Recent9")
            Catch ex As Exception
                arrRecentList(9) = ""
            End Try
            Try
                arrRecentList(10) = mysetup.INIRead(SetupFileName, "Main", "Recent10")
            Catch ex As Exception
                arrRecentList(10) = ""
            End Try
            Try
                arrRecentList(11) = mysetup.INIRead(SetupFileName, "Main", "Recent11")
            Catch ex As Exception
                arrRecentList(11) = ""
            End Try
        End If
        ' This test runs whether or not the settings file existed. When the launcher is not found,
        ' strFalconDir is cleared before FalconLoc is called, and the label shows whatever
        ' strFalconDir holds after that call.
        If IO.File.Exists(strFalconDir & "\Launcher.exe") Then
            blnFalconFound = True
            lblFalconLoc.Text = strFalconDir
        Else
            strFalconDir = ""
            FalconLoc()
            lblFalconLoc.Text = strFalconDir
        End If
        If FoundKeyName = "" Then
            ' FalconKey is called only while FoundKeyName is still empty.
            FalconKey(strFalconDir)
        End If
        GetFalconVer()
        FalconCurTheater()
        SetTheater()
        SetRecentFile()
    End Sub
    Private Sub SaveSetup()
        Dim mysetup As IniFile = New IniFile
        ' Only the file name is stored. On the next start, Setup joins it to the MissionDir value
        ' written just below.
        Dim fName As String = IO.Path.GetFileName(strLastFile)
        mysetup.INIWrite(SetupFileName, "Main", "FalconDir", strFalconDir)
        mysetup.INIWrite(SetupFileName, "Main", "MissionDir", MissionPath)
        mysetup.INIWrite(SetupFileName, "Main", "LastFile", fName)
        mysetup.INIWrite(SetupFileName, "Main", "LastTheatre", strLastTheatre)
        ' Window position and size are stored unclamped. Setup applies the limits when it reads
        ' them back.
        mysetup.INIWrite(SetupFileName, "Main", "StartLocX", Me.Location.X)
        mysetup.INIWrite(SetupFileName, "Main", "StartLocY", Me.Location.Y)
        mysetup.INIWrite(SetupFileName, "Main", "SizeX", Me.Width)
        mysetup.INIWrite(SetupFileName, "Main", "SizeY", Me.Height)
        mysetup.INIWrite(SetupFileName, "Main", "Background", strThrMap)
        mysetup.INIWrite(SetupFileName, "Main", "Opacity", trbOpacity.Value)
        mysetup.INIWrite(SetupFileName, "Main", "BrushSize", trbBrushSize.Value)

        ' Slots blanked by SetRecentFile are written as empty, so entries for missing files do not
        ' return on the next start.
        mysetup.INIWrite(SetupFileName, "Main", "Recent0", arrRecentList(0))
        mysetup.INIWrite(SetupFileName, "Main", "Recent1", arrRecentList(1))
        mysetup.INIWrite(SetupFileName, "Main", "Recent2", arrRecentList(2))
        mysetup.INIWrite(SetupFileName, "Main", "Recent3", arrRecentList(3))
        mysetup.INIWrite(SetupFileName, "Main", "Recent4", arrRecentList(4))
        mysetup.INIWrite(SetupFileName, "Main", "Recent5", arrRecentList(5))
        mysetup.INIWrite(SetupFileName, "Main", "Recent6", arrRecentList(6))
        mysetup.INIWrite(SetupFileName, "Main", "Recent7", arrRecentList(7))
        mysetup.INIWrite(SetupFileName, "Main", "Recent8", arrRecentList(8))
        mysetup.INIWrite(SetupFileName, "Main", "Recent9", arrRecentList(9))
        mysetup.INIWrite(SetupFileName, "Main", "Recent10", arrRecentList(10))
        mysetup.INIWrite(SetupFileName, "Main", "Recent11", arrRecentList(11))


    End Sub
    Private Sub SetRecentFile()
        ' Every item is disabled first, and only slots that hold an existing file are enabled
        ' again below.
        mnuRecent0.Enabled = False
        mnuRecent1.Enabled = False
        mnuRecent2.Enabled = False
        mnuRecent3.Enabled = False
        mnuRecent4.Enabled = False
        mnuRecent5.Enabled = False
        mnuRecent6.Enabled = False
        mnuRecent7.Enabled = False
        mnuRecent8.Enabled = False
        mnuRecent9.Enabled = False
        mnuRecent10.Enabled = False
        mnuRecent11.Enabled = False
        ' Missing files are blanked in place, not moved up, so gaps remain. For example, if slot
        ' 2's file is gone, a disabled item reading "3 " sits between two enabled ones.
        For i As Integer = 0 To arrRecentList.Length - 1
            If IO.File.Exists(arrRecentList(i)) = False Then
                arrRecentList(i) = ""
            End If
        Next
        ' Menu text is numbered from 1, so slot 0 appears as "1 " followed by the path.
        If arrRecentList(0) <> "" Then
            mnuRecent0.Text = "1 " & arrRecentList(0)
            mnuRecent0.Enabled = True
        Else
            mnuRecent0.Text = "1 "
        End If
        If arrRecentList(1) <> "" Then
            mnuRecent1.Text = "2 " & arrRecentList(1)
            mnuRecent1.Enabled = True
        Else
            mnuRecent1.Text = "2 "
        End If
        If arrRecentList(2) <> "" Then
            mnuRecent2.Text = "3 " & arrRecentList(2)
            mnuRecent2.Enabled = True
        Else
            mnuRecent2.Text = "3 "
        End If
        If arrRecentList(3) <> "" Then
            mnuRecent3.Text = "4 " & arrRecentList(3)
            mnuRecent3.Enabled = True
        Else
            mnuRecent3.Text = "4 "
        End If
        If arrRecentList(4) <> "" Then
            mnuRecent4.Text = "5 " & arrRecentList(4)
            mnuRecent4.Enabled = True
        Else
            mnuRecent4.Text = "5 "
        End If
        If arrRecentList(5) <> "" Then
            mnuRecent5.Text = "6 " & arrRecentList(5)
            mnuRecent5.Enabled = True
        Else
            mnuRecent5.Text = "6 "
        End If
        If arrRecentList(6) <> "" Then
            mnuRecent6.Text = "7 " & arrRecentList(6)
            mnuRecent6.Enabled = True
        Else
            mnuRecent6.Text = "7 "
        End If
        If arrRecentList(7) <> "" Then
            mnuRecent7.Text = "8 " & arrRecentList(7)
            mnuRecent7.Enabled = True
        Else
            mnuRecent7.Text = "8 "
        End If
        If arrRecentList(8) <> "" Then
            mnuRecent8.Text = "9 " & arrRecentList(8)
            mnuRecent8.Enabled = True
        Else
            mnuRecent8.Text = "9 "
        End If
        If arrRecentList(9) <> "" Then
            mnuRecent9.Text = "10 " & arrRecentList(9)
            mnuRecent9.Enabled = True
        Else
            mnuRecent9.Text = "10 "
        End If
        If arrRecentList(10) <> "" Then
            mnuRecent10.Text = "11 " & arrRecentList(10)
            mnuRecent10.Enabled = True
        Else
            mnuRecent10.Text = "11 "
        End If
        If arrRecentList(11) <> "" Then
            mnuRecent11.Text = "12 " & arrRecentList(11)
            mnuRecent11.Enabled = True
        Else
            mnuRecent11.Text = "12 "
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the recent list with the last file on top. Nothing changes if it is already in slot
    ''' 0 or is no .fmap; SetRecentFile still runs to refresh the menu.
    ''' </summary>
    Private Sub UpdateRecent()
        ' Both work arrays have thirteen slots, 0 to 12, one more than arrRecentList, and start
        ' empty.
        Dim arrTmpRecent(12) As String
        Dim arrExt(12) As String
        Array.Clear(arrExt, 0, arrExt.Length)
        Array.Clear(arrTmpRecent, 0, arrTmpRecent.Length)

        If strLastFile <> arrRecentList(0) And LCase(IO.Path.GetExtension(strLastFile)) = ".fmap" Then
            ' Only recent entries that end in ".fmap" (any case), still exist and are not the last
            ' file are kept. The old slot 0 is included, so it moves down rather than being lost.
            For i As Integer = 0 To arrRecentList.Length - 1
                ' An empty slot has an empty extension, so it is dropped together with entries
                ' that are not .fmap files.
                If LCase(IO.Path.GetExtension(arrRecentList(i))) = ".fmap" Then
                    If IO.File.Exists(arrRecentList(i)) = True And arrRecentList(i) <> strLastFile Then
                        arrExt(i) = arrRecentList(i)
                    Else
                        arrExt(i) = ""
                    End If
                Else
                    arrExt(i) = ""
                End If
            Next
            If LCase(IO.Path.GetExtension(strLastFile)) = ".fmap" Then
                arrRecentList(0) = strLastFile
            End If
            ' The surviving entries are packed to the front of arrTmpRecent in their old order.
            Dim intCnt As Integer = 0
            For i As Integer = 0 To arrExt.Length - 1
                If arrExt(i) <> "" Then
                    arrTmpRecent(intCnt) = arrExt(i)
                    intCnt += 1
                End If
            Next
            ' Only the first eleven survivors fit into slots 1 to 11, so with twelve survivors the
            ' oldest is dropped. For example, [A, B, C, empty, ...] with last file C becomes [C,
            ' A, B, empty, ...].
            For i As Integer = 1 To arrRecentList.Length - 1
                arrRecentList(i) = arrTmpRecent(i - 1)
            Next
        End If
        SetRecentFile()
    End Sub
    Private Sub MakeTrayIcon()
        ' Each item is assigned to a WithEvents field, so its click handler is bound through a
        ' Handles clause rather than AddHandler.
        mnuTrayDisplayForm = New ToolStripMenuItem("Show")
        mnuTrayLoc = New ToolStripMenuItem("Reset")
        mnuTraySep1 = New ToolStripSeparator
        mnuTrayExit = New ToolStripMenuItem("Exit")

        m_TrayMenu.Items.AddRange(New ToolStripItem() {mnuTrayDisplayForm, mnuTrayLoc, mnuTraySep1, mnuTrayExit})
        trayicon.ContextMenuStrip = m_TrayMenu
        ' The icon stays visible from Load until FormClosing disposes it.
        trayicon.Visible = True

    End Sub

End Class
