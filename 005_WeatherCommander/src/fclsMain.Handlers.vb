' Event handlers for the main form of a weather map editor, which paint weather onto the Map1
' control. The tray icon and its menu show, hide and place the window. The file menus send open
' and save requests to OpenFile, SaveMFile or SaveFFile, picking by extension. The settings
' controls update their value labels and colors, and choose which layer Map1 draws. They share
' form-wide state such as strLastFile, FileExtension, MapFileName, Alpha, strFalconDir,
' FoundKeyName and FalconVer. The Falcon routines find the install folder and its registry key,
' and then refresh the version and theater in that order.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports MapControl
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the window. Double-clicking a visible, normal-sized window hides it to the tray. Any
    ''' other state brings it back at normal size and in front.
    ''' </summary>
    Private Sub trayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trayicon.DoubleClick
        If Me.WindowState = FormWindowState.Normal And Me.Visible Then
            'If the window state is normal and it is shown then hiding it from visibility.
            Me.Hide()
            ' Minimized is set after hiding, so the next double-click takes the Else branch even
            ' though Visible is already False.
            Me.WindowState = FormWindowState.Minimized
        Else
            'If the window is hidden, minimized or maximized then it will restore the window.
            Me.Show()
            ' Show comes before WindowState, so a window that was hidden comes back at normal size
            ' and not in its old minimized or maximized state.
            Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Close goes through the form's normal closing path, so any FormClosing logic elsewhere in the
    ''' class still runs.
    ''' </summary>
    Protected Sub Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayExit.Click
        Me.Close()
    End Sub

    Protected Sub Show_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayDisplayForm.Click
        ' WindowState is set before Show, so the form appears maximized at once rather than
        ' showing at its old size first.
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Me.BringToFront()
    End Sub

    Protected Sub Loc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayLoc.Click
        ' Does the same as Show_Click but also moves the window to the screen origin. This brings
        ' back a form whose position is off screen.
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Me.Location = New Point(0, 0)
        Me.BringToFront()
    End Sub


    Private Function FirstWord(ByVal Line As String) As String 'Gets the first word of a string
        Dim i As Integer

        ' An empty line returns at once. Tabs are then turned into spaces and the line is trimmed,
        ' so leading whitespace never becomes the first word.
        If Line.Length = 0 Then Return ""

        Line = Replace(Line, vbTab, " ") 'Remove tabs
        Line = Trim(Line)

        ' Example: for "abc def", FirstSpace returns 4. Mid(Line, 1, 4) gives "abc ", and the Trim
        ' below reduces it to "abc".
        i = FirstSpace(Line) 'Find the next space after the first word

        ' A line with no inner space is one word, so the whole trimmed line is returned.
        If i = -1 Then 'No more spaces, this is the end
            FirstWord = Line
            Return FirstWord
        End If

        FirstWord = Mid(Line, 1, i)
        FirstWord = Trim(FirstWord)

        Return FirstWord

    End Function

    Private Function CutFirstWord(ByVal Line As String) As String 'Removes the first word of the string
        Dim i As Integer
        Dim temp As String

        ' A one-character line can only hold a single word, so nothing is left after cutting it.
        If Line.Length <= 1 Then Return ""

        Line = Replace(Line, vbTab, " ") 'Remove tabs
        Line = Trim(Line)

        i = FirstSpace(Line)

        If i = -1 Then 'No more spaces, nothing to cut
            Return ""
        End If

        ' Mid starts at the space itself, and Trim then removes it along with any run of spaces.
        ' Example: "a   b" gives i = 2, Mid returns "   b", and Trim returns "b".
        temp = Mid(Line, i, Line.Length)
        temp = Trim(temp)

        Return temp

    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first space, or -1 if there is none. The loop stops one
    ''' short of the last character. The callers trim first, so that character is never a space.
    ''' </summary>
    Private Function FirstSpace(ByVal Line As String) As Integer 'Finds the first space
        Dim count As Integer
        Dim count2 As Integer


        count = 1
        count2 = Line.Length

        ' An empty string has no positions to test, so it reports no space at once.
        If count2 = 0 Then Return -1

        Do Until count = count2
            If Mid(Line, count, 1) = " " Then
                FirstSpace = count
                Return FirstSpace
            End If
            count = count + 1
        Loop

        Return -1 'No more spaces
    End Function

    Private Function WordCount(ByVal Line As String) As Integer 'Returns the number of words remaining in the line
        Dim count As Integer
        count = 0

        ' Strips one word per pass until CutFirstWord returns "". Example: "abc def" becomes "def"
        ' (count 1), then "" (count 2), so the result is 2. An empty line returns 0.
        Do Until Line = ""
            Line = CutFirstWord(Line)
            count = count + 1
        Loop
        Return count
    End Function

    Private Sub mnuNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNew.Click
        ' Clearing and resetting the map is left wholly to NewMap.
        NewMap()
        Exit Sub
    End Sub

    Private Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
        Dim dlgOpen As OpenFileDialog = New System.Windows.Forms.OpenFileDialog

        ' A remembered file that no longer exists is dropped, so the dialog does not start on a
        ' name that is gone.
        If Not File.Exists(strLastFile) Then
            strLastFile = ""
        End If
        With dlgOpen
            .InitialDirectory = MissionPath
            .FileName = strLastFile
            .DefaultExt = FileExtension
            ' Filter indexes are 1-based, so index 1 picks the "fmap" entry of this list.
            .Filter = "fmap|*.fmap|map|*.map"
            If FileExtension = ".fmap" Then
                .FilterIndex = 1
            Else
                .FilterIndex = 1
            End If

        End With

        ' The flag stays set through OpenFile, so handlers that check it can skip their updates
        ' while the loaded values are written into the controls.
        blnLoading = True 'To halt update of controls when some setting is changed

        If dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            OpenFile(dlgOpen.FileName)

        End If

        blnLoading = False

        ' The cursor is reset here even if the dialog was cancelled, in case OpenFile left a wait
        ' cursor showing.
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

    End Sub

    Private Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        ' The writer is picked from the current FileExtension. Only ".fmap" uses SaveFFile; ".map"
        ' and any other value are written with SaveMFile.
        If FileExtension = ".map" Then
            SaveMFile(MapFileName)
        ElseIf FileExtension = ".fmap" Then
            SaveFFile(MapFileName)
        Else
            SaveMFile(MapFileName)
        End If

        ' strLastFile becomes the default file name the next time the Open dialog is shown.
        strLastFile = MapFileName
        RemoveStar()
        UpdateRecent()
    End Sub

    Private Sub mnuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAs.Click
        Dim dlgSaveAs As SaveFileDialog = New System.Windows.Forms.SaveFileDialog

        With dlgSaveAs
            .InitialDirectory = MissionPath
            .FileName = MapFileName
            .DefaultExt = FileExtension
            ' The order here is the reverse of the Open dialog: index 1 is "map" and index 2 is
            ' "fmap". The FilterIndex values below follow this order.
            .Filter = "map|*.map|fmap|*.fmap"
            If FileExtension = ".map" Then
                .FilterIndex = 1
            ElseIf FileExtension = ".fmap" Then
                .FilterIndex = 2
            Else
                .FilterIndex = 1
            End If

        End With

        If dlgSaveAs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim FileName As String = dlgSaveAs.FileName
            Dim ext As String
            ' Path.GetExtension keeps the leading dot and compares with case intact. A name ending
            ' in ".FMAP" or with no extension therefore takes the SaveMFile branch.
            ext = Path.GetExtension(FileName)

            If ext = ".map" Then
                SaveMFile(FileName)
            ElseIf ext = ".fmap" Then
                SaveFFile(FileName)
            Else
                SaveMFile(FileName)
            End If

            ' The remembered name and the recent list are updated only after a confirmed save. A
            ' cancelled dialog leaves them unchanged.
            strLastFile = FileName
            RemoveStar()
            UpdateRecent()
        End If

    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button share this handler, so both run the same location
    ''' search.
    ''' </summary>
    Private Sub mnuFalconLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFalconLoc.Click, btnFalconLoc.Click
        SelFalconLoc()
        Exit Sub
    End Sub

    Private Sub mnuLoadTorsatraBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadTorsatraBackground.Click
        ' Refresh repaints the form before the wait cursor is shown and the background loads. This
        ' clears any leftover parts of the closed menu.
        Me.Refresh()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        LoadBackground()
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        ' The stored custom image path is cleared after loading, so strThrMap no longer names the
        ' image chosen through mnuLoadBackground.
        strThrMap = ""
    End Sub

    Private Sub mnuLoadBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadBackground.Click

        Dim ofdLoadPicture As OpenFileDialog = New System.Windows.Forms.OpenFileDialog()

        ' GetDirectoryName gives the parent folder of ProgramPath, while the suggested file name
        ' points to a KoreaMap.png inside ProgramPath itself.
        ofdLoadPicture.InitialDirectory = IO.Path.GetDirectoryName(ProgramPath)
        ofdLoadPicture.Filter = "(*.png)|*.png"
        ofdLoadPicture.FileName = ProgramPath & "\KoreaMap.png"

        If ofdLoadPicture.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The chosen path is stored in strThrMap before loading, so other code can see which
            ' custom image is on screen.
            strThrMap = ofdLoadPicture.FileName

            Call LoadOwnBackground(strThrMap)

        End If


    End Sub


    Private Sub mnuSaveWXMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveWXMap.Click
        SaveWx()
    End Sub

    Private Sub mnuRecent0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent0.Click
        ' Each recent-file item opens the array slot with the same number as the item, from 0 to
        ' 11.
        OpenFile(arrRecentList(0))
        Exit Sub
    End Sub

    Private Sub mnuRecent1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent1.Click
        OpenFile(arrRecentList(1))
        Exit Sub
    End Sub

    Private Sub mnuRecent2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent2.Click
        OpenFile(arrRecentList(2))
        Exit Sub
    End Sub

    Private Sub mnuRecent3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent3.Click
        OpenFile(arrRecentList(3))
        Exit Sub
    End Sub

    Private Sub mnuRecent4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent4.Click
        OpenFile(arrRecentList(4))
        Exit Sub
    End Sub

    Private Sub mnuRecent5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent5.Click
        OpenFile(arrRecentList(5))
        Exit Sub
    End Sub

    Private Sub mnuRecent6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent6.Click
        OpenFile(arrRecentList(6))
        Exit Sub
    End Sub

    Private Sub mnuRecent7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent7.Click
        OpenFile(arrRecentList(7))
        Exit Sub
    End Sub

    Private Sub mnuRecent8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent8.Click
        OpenFile(arrRecentList(8))
        Exit Sub
    End Sub

    Private Sub mnuRecent9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent9.Click
        OpenFile(arrRecentList(9))
        Exit Sub
    End Sub

    Private Sub mnuRecent10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent10.Click
        OpenFile(arrRecentList(10))
        Exit Sub
    End Sub

    Private Sub mnuRecent11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecent11.Click
        OpenFile(arrRecentList(11))
        Exit Sub
    End Sub

    Private Sub btnBasicData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBasicData.Click
        ' The dialog gets a copy of the current map-wide settings. They are written back only when
        ' it returns OK, so cancelling leaves the map as it was.
        Dim basics As fclsBasics = New fclsBasics
        basics.Map_Wind_Heading = Map_Wind_Heading
        basics.Map_Wind_Speed = Map_Wind_Speed
        basics.Map_StratusZ_Fair = Map_StratusZ_Fair
        basics.Map_StratusZ_Incl = Map_StratusZ_Incl
        ' The contrail layer is passed as a Clone() result and not as the field itself. On OK the
        ' dialog's object replaces the field; on cancel the field is untouched.
        basics.Map_ContrailLayer = Map_ContrailLayer.Clone()

        If basics.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Map_Wind_Heading = basics.Map_Wind_Heading
            Map_Wind_Speed = basics.Map_Wind_Speed
            Map_StratusZ_Fair = basics.Map_StratusZ_Fair
            Map_StratusZ_Incl = basics.Map_StratusZ_Incl
            Map_ContrailLayer = basics.Map_ContrailLayer
        End If

    End Sub

    ''' <summary>
    ''' The quick buttons only set the combo index. Coloring and button highlights then happen in
    ''' cboWeatherType_SelectedIndexChanged.
    ''' </summary>
    Private Sub btnSunny_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSunny.Click
        cboWeatherType.SelectedIndex = 0
    End Sub

    Private Sub btnFair_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFair.Click
        cboWeatherType.SelectedIndex = 1

    End Sub
    Private Sub btnPoor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPoor.Click
        cboWeatherType.SelectedIndex = 2
    End Sub
    Private Sub btnInclement_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnInclement.Click
        cboWeatherType.SelectedIndex = 3
    End Sub

    Private Sub chbShowGrid_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chbShowGrid.CheckedChanged
        ' After the grid flag is set, the background bitmap is passed in again if one is loaded,
        ' so Map1 redraws it with or without the grid.
        If chbShowGrid.Checked = True Then
            Map1.DisplayGrid = True
        Else
            Map1.DisplayGrid = False
        End If
        If Not IsNothing(bitThrMap) Then Map1.InitalizeImage(bitThrMap)
    End Sub

    Private Sub cboWeatherType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboWeatherType.SelectedIndexChanged
        ' Weather type codes start at 1, so the combo index is shifted by one. For example, index
        ' 2 (Poor) asks for type color 3 at full alpha.
        cboWeatherType.BackColor = Colors.GetTypeColor(cboWeatherType.SelectedIndex + 1, 255)
        ' Only the button that matches the selection gets the type color, and the other three get
        ' WhiteSmoke. An index outside 0 to 3 leaves the buttons as they were.
        If cboWeatherType.SelectedIndex = 0 Then
            btnSunny.BackColor = Colors.GetTypeColor(1, 255)
            btnFair.BackColor = System.Drawing.Color.WhiteSmoke
            btnPoor.BackColor = System.Drawing.Color.WhiteSmoke
            btnInclement.BackColor = System.Drawing.Color.WhiteSmoke
        ElseIf cboWeatherType.SelectedIndex = 1 Then
            btnSunny.BackColor = System.Drawing.Color.WhiteSmoke
            btnFair.BackColor = Colors.GetTypeColor(2, 255)
            btnPoor.BackColor = System.Drawing.Color.WhiteSmoke
            btnInclement.BackColor = System.Drawing.Color.WhiteSmoke
        ElseIf cboWeatherType.SelectedIndex = 2 Then
            btnSunny.BackColor = System.Drawing.Color.WhiteSmoke
            btnFair.BackColor = System.Drawing.Color.WhiteSmoke
            btnPoor.BackColor = Colors.GetTypeColor(3, 255)
            btnInclement.BackColor = System.Drawing.Color.WhiteSmoke
        ElseIf cboWeatherType.SelectedIndex = 3 Then
            btnSunny.BackColor = System.Drawing.Color.WhiteSmoke
            btnFair.BackColor = System.Drawing.Color.WhiteSmoke
            btnPoor.BackColor = System.Drawing.Color.WhiteSmoke
            btnInclement.BackColor = Colors.GetTypeColor(4, 255)
        End If

    End Sub

    Private Sub cboWindAlt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboWindAlt.SelectedIndexChanged
        ' The chosen altitude index is stored before the layer is set again, so Map1 draws the
        ' wind layer for the new level.
        SelectedAlt = cboWindAlt.SelectedIndex
        ' Only tabs 0 to 3 are mapped here. On any other tab the layer Map1 already shows is kept.
        Select Case tabMain.SelectedIndex
            Case 0
                Map1.Layer = DisplayLayer.TYPE
            Case 1
                Map1.Layer = DisplayLayer.PRESSURE
            Case 2
                Map1.Layer = DisplayLayer.TEMPERATURE
            Case 3
                Map1.Layer = DisplayLayer.WIND
        End Select
        ' The settings panel scrolls back to the top whenever the layer changes.
        pnlSettings.AutoScrollPosition = New Point(0, 0)
        If Not IsNothing(bitThrMap) Then Map1.InitalizeImage(bitThrMap)


    End Sub


    ''' <summary>
    ''' The type labels work like the quick buttons: each sets the combo index and lets its change
    ''' handler do the coloring.
    ''' </summary>
    Private Sub lblType_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblType_1.Click
        cboWeatherType.SelectedIndex = 0
    End Sub

    Private Sub lblType_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblType_2.Click
        cboWeatherType.SelectedIndex = 1
    End Sub


    Private Sub lblType_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblType_3.Click
        cboWeatherType.SelectedIndex = 2
    End Sub
    Private Sub lblType_4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblType_4.Click
        cboWeatherType.SelectedIndex = 3
    End Sub

    Private Sub lblCumDensityFew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumDensityFew.Click
        ' Clicking a density label moves the slider, and trbCumDensity_ValueChanged then updates
        ' the text.
        trbCumDensity.Value = 1
    End Sub

    Private Sub lblCumDensitySct_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumDensitySct.Click
        trbCumDensity.Value = 2
    End Sub

    Private Sub lblCumDensityBkn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumDensityBkn.Click
        trbCumDensity.Value = 3
    End Sub

    Private Sub lblCumDensityOvc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumDensityOvc.Click
        trbCumDensity.Value = 4
    End Sub

    Private Sub lblCumSizeSmallest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeSmallest.Click
        ' The size scale runs backwards: slider 5 is Smallest and slider 0 is Largest. This
        ' matches trbCumulusSize_ValueChanged.
        trbCumulusSize.Value = 5

    End Sub

    Private Sub lblCumSizeSmaller_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeSmaller.Click
        trbCumulusSize.Value = 4
    End Sub

    Private Sub lblCumSizeSmall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeSmall.Click
        trbCumulusSize.Value = 3
    End Sub
    Private Sub lblCumSizeMedium_Click_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeMedium.Click
        trbCumulusSize.Value = 2
    End Sub

    Private Sub lblCumSizeLarge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeLarge.Click
        trbCumulusSize.Value = 1
    End Sub

    Private Sub lblCumSizeLargest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCumSizeLargest.Click
        trbCumulusSize.Value = 0
    End Sub

    Private Sub lblHasTowerYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblHasTowerYes.Click
        ' These labels keep "YES" or "NO" as their text, and that text is the current tower and
        ' shower setting.
        lblHasTower.Text = "YES"
    End Sub
    Private Sub lblHasTowerNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblHasTowerNo.Click
        lblHasTower.Text = "NO"
    End Sub

    Private Sub lblHasShowerYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblHasShowerYes.Click
        lblHasShower.Text = "YES"
    End Sub
    Private Sub lblHasShowerNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblHasShowerNo.Click
        lblHasShower.Text = "NO"
    End Sub

    Private Sub numYear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles numYear.Click
        ' The shared Year, Month and Day fields take the spinner's current Value when the control
        ' is clicked.
        Year = CInt(numYear.Value)
    End Sub

    Private Sub numMonth_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles numMonth.Click
        Month = CInt(numMonth.Value)
    End Sub

    Private Sub numDay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles numDay.Click
        Day = CInt(numDay.Value)
    End Sub

    Private Sub tabMain_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabMain.SelectedIndexChanged
        ' Maps each settings tab index, 0 to 10, to the Map1 layer that is painted while that tab
        ' is open. Any other index keeps the current layer.
        Select Case tabMain.SelectedIndex
            Case 0
                Map1.Layer = DisplayLayer.TYPE
            Case 1
                Map1.Layer = DisplayLayer.PRESSURE
            Case 2
                Map1.Layer = DisplayLayer.TEMPERATURE
            Case 3
                Map1.Layer = DisplayLayer.WIND
            Case 4
                Map1.Layer = DisplayLayer.CUMBASE
            Case 5
                Map1.Layer = DisplayLayer.CUMDENSITY
            Case 6
                Map1.Layer = DisplayLayer.CUMSIZE
            Case 7
                Map1.Layer = DisplayLayer.HASTOWERC
            Case 8
                Map1.Layer = DisplayLayer.HASSHOWER
            Case 9
                Map1.Layer = DisplayLayer.FOGEND
            Case 10
                Map1.Layer = DisplayLayer.FOGZ
        End Select

        pnlSettings.AutoScrollPosition = New Point(0, 0)
    End Sub


    Private Sub trbOpacity_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbOpacity.ValueChanged
        ' The 0 to 255 slider is shown as a percent. Example: 128 / 255 * 100 = 50.2, which rounds
        ' to "50%".
        lblFillPerc.Text = Math.Round(trbOpacity.Value / 255 * 100, 0) & "%"
        ' Alpha is shared with the other slider handlers, and they reset it to 255. The chosen
        ' opacity therefore colors the labels only until another of those sliders moves. trbFogEnd
        ' then uses whatever value Alpha last held.
        Alpha = trbOpacity.Value
        lblTempCVal.BackColor = Colors.GetTempColor(trbTemp.Value, Alpha)
        lblWindSpd.BackColor = Colors.GetWindColor(trbWindSpeed.Value, Alpha)
        ' Map1 gets the raw 0 to 255 slider value, not the percent.
        Map1.opacity = trbOpacity.Value

    End Sub

    Private Sub trbBrushSize_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbBrushSize.ValueChanged
        ' Slider steps 1 to 25 are mapped to brush sizes from 1 to 10 through the table below. The
        ' steps are not even: early steps grow by 0.25 to 0.75, later ones mostly by 0.25. A value
        ' outside 1 to 25 leaves the brush size as it was.
        lblBrushS.Text = trbBrushSize.Value
        Select Case trbBrushSize.Value
            Case 1
                Map1.brushSize = 1
            Case 2
                Map1.brushSize = 1.25
            Case 3
                Map1.brushSize = 1.5
            Case 4
                Map1.brushSize = 2.25
            Case 5
                Map1.brushSize = 3
            Case 6
                Map1.brushSize = 3.75
            Case 7
                Map1.brushSize = 4.25
            Case 8
                Map1.brushSize = 4.5
            Case 9
                Map1.brushSize = 5.25
            Case 10
                Map1.brushSize = 5.5
            Case 11
                Map1.brushSize = 5.75
            Case 12
                Map1.brushSize = 6
            Case 13
                Map1.brushSize = 6.25
            Case 14
                Map1.brushSize = 6.5
            Case 15
                Map1.brushSize = 6.75
            Case 16
                Map1.brushSize = 7.25
            Case 17
                Map1.brushSize = 7.5
            Case 18
                Map1.brushSize = 8
            Case 19
                Map1.brushSize = 8.25
            Case 20
                Map1.brushSize = 8.75
            Case 21
                Map1.brushSize = 9
            Case 22
                Map1.brushSize = 9.25
            Case 23
                Map1.brushSize = 9.5
            Case 24
                Map1.brushSize = 9.75
            Case 25
                Map1.brushSize = 10
        End Select
    End Sub
    Private Sub trbPressure_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbPressure.ValueChanged
        lblPressHpaVal.Text = trbPressure.Value
        ' The hPa value is converted and shown with two decimals, so a result of 29.9 reads
        ' "29.90".
        lblPressInVal.Text = Format(HpaToInHg(trbPressure.Value), "#0.00")
        ' The labels are colored at full alpha. This replaces any opacity that trbOpacity put into
        ' Alpha.
        Alpha = 255
        lblPressHpaVal.BackColor = Colors.GetPressColor(trbPressure.Value, Alpha)
        lblPressInVal.BackColor = Colors.GetPressColor(trbPressure.Value, Alpha)
        ' The two value labels follow the slider thumb. They move up from the bar's bottom in
        ' proportion to how far the value is above 950 hPa, across a 110 hPa span.
        Dim PressX As Integer = trbPressure.Location.X - 70
        Dim PressY As Integer = trbPressure.Location.Y + trbPressure.Height - 22 'Bottom of pressure bar
        Dim PressY0 As Integer = trbPressure.Location.Y + 5 'Top
        Dim PRange As Integer = 110
        Dim PressScale As Single = (PressY - PressY0) / PRange
        ' Example: if the bar spans 220 pixels, the scale is 2 pixels per hPa. A value of 1005 is
        ' 55 hPa above 950, so the labels sit 110 pixels above the bottom.
        PressY = CInt(PressY - PressScale * (trbPressure.Value - 950))
        lblPressHpaVal.Location = New Point(PressX, PressY)
        PressX = trbPressure.Location.X + 73
        lblPressInVal.Location = New Point(PressX, PressY)
    End Sub

    Private Sub trbTemp_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbTemp.ValueChanged
        lblTempCVal.Text = trbTemp.Value & " C"
        ' Math.Floor cuts the Fahrenheit result down to a whole number before the unit is added.
        lblTempFVal.Text = Math.Floor(CtoF(trbTemp.Value)) & " F"
        Alpha = 255
        lblTempCVal.BackColor = Colors.GetTempColor(trbTemp.Value, Alpha)
        lblTempFVal.BackColor = Colors.GetTempColor(trbTemp.Value, Alpha)
        Dim TempX As Integer = trbTemp.Location.X - 56
        Dim TempY As Integer = trbTemp.Location.Y + trbTemp.Height - 22 'Bottom of temp bar
        Dim TempY0 As Integer = trbTemp.Location.Y + 5 'Top
        ' The range is 60 degrees, from -20 to 40 C. Adding 20 to the value below turns -20 into
        ' offset 0 at the bottom of the bar.
        Dim TRange As Integer = 40 + Math.Abs(-20)
        Dim TempScale As Single = (TempY - TempY0) / TRange
        ' Example: if the bar spans 120 pixels, the scale is 2 pixels per degree. A value of 10 C
        ' is 30 degrees above -20, so the labels sit 60 pixels above the bottom.
        TempY = CInt(TempY - TempScale * (trbTemp.Value + 20))
        lblTempCVal.Location = New Point(TempX, TempY)
        TempX = trbTemp.Location.X + 66
        lblTempFVal.Location = New Point(TempX, TempY)
        ' The same colors are set again after the labels move, at the same Alpha as above.
        lblTempCVal.BackColor = Colors.GetTempColor(trbTemp.Value, Alpha)
        lblTempFVal.BackColor = Colors.GetTempColor(trbTemp.Value, Alpha)
    End Sub

    Private Sub trbWindSpeed_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbWindSpeed.ValueChanged
        lblWindSpd.Text = trbWindSpeed.Value & " kts"
        ' Full alpha is used here as well, which replaces any opacity value stored in Alpha.
        Alpha = 255
        lblWindSpd.BackColor = Colors.GetWindColor(trbWindSpeed.Value, Alpha)
    End Sub
    Private Sub trbCumulusBase_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbCumulusBase.ValueChanged
        ' Each slider step is 100 units of cloud base, so 35 is shown as 3500.
        lblCBaseHeight.Text = trbCumulusBase.Value * 100
    End Sub

    Private Sub trbCumDensity_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbCumDensity.ValueChanged

        ' Values 1 to 4 map to FEW, SCT, BKN and OVC. Any other value also shows FEW.
        If trbCumDensity.Value = 1 Then
            lblCumDensity.Text = "FEW"
        ElseIf trbCumDensity.Value = 2 Then
            lblCumDensity.Text = "SCT"
        ElseIf trbCumDensity.Value = 3 Then
            lblCumDensity.Text = "BKN"
        ElseIf trbCumDensity.Value = 4 Then
            lblCumDensity.Text = "OVC"
        Else
            lblCumDensity.Text = "FEW"
        End If

    End Sub
    Private Sub trbCumulusSize_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbCumulusSize.ValueChanged
        ' The largest size is slider 0 and the smallest is slider 5. A value outside 0 to 5 leaves
        ' the label unchanged.
        If trbCumulusSize.Value = 0 Then
            lblCumSize.Text = "Largest"
        ElseIf trbCumulusSize.Value = 1 Then
            lblCumSize.Text = "Large"
        ElseIf trbCumulusSize.Value = 2 Then
            lblCumSize.Text = "Medium"
        ElseIf trbCumulusSize.Value = 3 Then
            lblCumSize.Text = "Small"
        ElseIf trbCumulusSize.Value = 4 Then
            lblCumSize.Text = "Smaller"
        ElseIf trbCumulusSize.Value = 5 Then
            lblCumSize.Text = "Smallest"
        End If
    End Sub

    Private Sub trbFogEnd_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbFogEnd.ValueChanged
        Dim TempVal As Object
        ' The slider holds tenths. Values under 10 keep one decimal and larger ones are rounded to
        ' whole numbers. Example: 45 shows "4.5", while 123 gives 12.3 and shows "12".
        TempVal = trbFogEnd.Value / 10
        If TempVal < 10 Then
            TempVal = Math.Round(TempVal, 1)
        Else
            TempVal = Math.Round(TempVal, 0)
        End If
        lblFogEndValue.Text = TempVal
        ' The color is looked up from the unrounded value, with whatever Alpha was last stored.
        lblFogEndValue.BackColor = Colors.GetFogEndColor(trbFogEnd.Value / 10, Alpha)
    End Sub

    Private Sub trbFogZ_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trbFogZ.ValueChanged
        ' Fog height is shown in steps of 100, so 12 reads 1200.
        lblFogZ.Text = trbFogZ.Value * 100
    End Sub

    Private Sub dlcWindHeading_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dlcWindHeading.Changed
        ' The dial level is turned half a circle and wrapped into 0 to 360. Example: level 90
        ' gives -90, which becomes 270°, and level 270 gives 90°.
        Dim WindHdg As Single = dlcWindHeading.Level - 180
        If WindHdg < 0 Then WindHdg = WindHdg + 360
        lblWindHdg.Text = WindHdg & "°"

    End Sub

    Private Sub picWindSpeed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picWindSpeed.Click
        ' Opens the wind flag dialog modally. Its result is not used.
        Dim WSF As New fclsWindFlags
        WSF.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks for the Falcon launcher, records its folder and guesses the build from the executable
    ''' it finds. It then makes sure the folder and a registry key match, asking the user for a key
    ''' if they do not. Last, it refreshes the version and theater.
    ''' </summary>
    Private Sub SelFalconLoc()
        Dim StrResult As String
        Dim FalconLocation
        Dim TORSATRALoc As New TORSATRALocation.clsTorsatraLocation
        Dim CDlg As New OpenFileDialog
        CDlg.Title = "Point to Falcon Location"
        CDlg.DefaultExt = ".exe"
        CDlg.Filter = "*.exe|*.exe"
        CDlg.Multiselect = False
        CDlg.ValidateNames = True


        ' The dialog opens in the last known folder only if a Launcher.exe is still there.
        If File.Exists(strFalconDir & "\Launcher.exe") Then
            CDlg.InitialDirectory = strFalconDir
            CDlg.FileName = "Launcher.exe"
        Else
            CDlg.InitialDirectory = "C:\"
            CDlg.FileName = "Launcher.exe"
            CDlg.InitialDirectory = Focused
        End If

        If CDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            FalconLocation = CDlg.FileName
            Cursor = Cursors.WaitCursor
            If System.IO.File.Exists(FalconLocation) Then

                ' LastIndexOf is 0-based while Mid is 1-based, so taking pos characters stops just
                ' before the last separator. Example: "C:\Falcon TORSATRA\Launcher.exe" gives pos 13
                ' and the folder "C:\Falcon TORSATRA", with no trailing backslash.
                Dim pos As Integer = FalconLocation.LastIndexOf(IO.Path.DirectorySeparatorChar)

                ' If no separator is found, pos is -1 and Mid rejects the negative length. The
                ' Catch then leaves the folder empty.
                Try
                    strFalconDir = Mid(FalconLocation, 1, pos)
                Catch
                    strFalconDir = ""
                End Try

                lblFalconLoc.Text = strFalconDir

                ' Launcher.exe is tested first, so a folder holding several of these executables
                ' is treated as TORSATRA. A folder with none of them also falls back to TORSATRA.
                If System.IO.File.Exists(strFalconDir & "\Launcher.exe") Then
                    FalconVer = FalconType.TORSATRA
                ElseIf System.IO.File.Exists(strFalconDir & "\FalconAf.exe") Then
                    FalconVer = FalconType.AF
                ElseIf System.IO.File.Exists(strFalconDir & "\FFViper.exe") Then
                    FalconVer = FalconType.FreeFalcon
                Else
                    FalconVer = FalconType.TORSATRA
                End If

            Else
                ' A file that has gone missing clears the shown location but leaves strFalconDir
                ' unchanged.
                lblFalconLoc.Text = ""
            End If
            GetFalconVer()
            ' The key name is built as "major.minor" from the version parts that GetFalconVer has
            ' just read.
            FoundKeyName = CStr(MajorPart) & "." & CStr(MinorPart)
        End If
        ' The check below runs even when the file dialog was cancelled, using the folder and key
        ' already stored.
        Cursor = Cursors.WaitCursor
        StrResult = TORSATRALoc.FalconDirectory(strFalconDir, FoundKeyName)
        ' The user is asked for a key when the library finds no folder for the current key, or
        ' finds one that differs from the chosen folder.
        If StrResult = "" Or StrResult <> strFalconDir Then

            Dim RegForm As fclsRegistryKey = New fclsRegistryKey
            RegForm.RegKey = FoundKeyName
            ' The parent form's bounds are passed in, so the key dialog can place itself relative
            ' to the main window.
            RegForm.ParentX = Me.Left
            RegForm.ParentY = Me.Top
            RegForm.ParentWidth = Me.Width
            RegForm.ParentHeight = Me.Height
            If RegForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                FoundKeyName = RegForm.RegKey
                StrResult = TORSATRALoc.FalconLoc(FoundKeyName)
            Else
                ' Cancelling the key dialog ends the routine, and the version and theater are not
                ' refreshed.
                Cursor = Cursors.Arrow
                Exit Sub
            End If
        End If
        ' These three calls run only after a key has been settled, and in this order.
        GetFalconVer()
        FalconCurTheater()
        SetTheater()
        Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Finds the registry key for a given Falcon folder and stores it in FoundKeyName. If the
    ''' library finds none, the user is asked for a key. That key is kept only if it leads back to
    ''' the same folder; otherwise FoundKeyName is cleared.
    ''' </summary>
    Private Sub FalconKey(ByVal FalconDir As String)
        Dim TORSATRALoc As New TORSATRALocation.clsTorsatraLocation
        Dim KeyName As String
        KeyName = TORSATRALoc.FalconKey(FalconDir)
        If KeyName = "" Then

            Dim RegForm As fclsRegistryKey = New fclsRegistryKey
            RegForm.RegKey = FoundKeyName
            RegForm.FalconLoc = FalconDir
            RegForm.ParentX = Me.Left
            RegForm.ParentY = Me.Top
            RegForm.ParentWidth = Me.Width
            RegForm.ParentHeight = Me.Height
            If RegForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                KeyName = RegForm.RegKey

                ' The typed key counts only if looking it up gives exactly the folder that was
                ' passed in.
                If TORSATRALoc.FalconDirectory(FalconDir, KeyName) = FalconDir Then
                    FoundKeyName = KeyName
                    Exit Sub
                Else
                    FoundKeyName = "" 'to maintain error trapping
                    Exit Sub
                End If
            Else
                FoundKeyName = "" 'to maintain error trapping
                Exit Sub
            End If
        Else
            ' A key found by the library is taken as it is, without the check used for a typed
            ' key.
            FoundKeyName = KeyName
        End If

    End Sub

End Class
