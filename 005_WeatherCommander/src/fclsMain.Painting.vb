' Lets the main form load a wind-heading grid from text lines, colour the legend labels, and paint
' or sample map cells. `HandleUpdate` is the hub: for each cell the map reports, it does one of
' three things. A left click writes the active tab's control value into both the form's grid array
' and the `Cell`, and recolours the cell with `Colors` at the current `Alpha`. A right click
' copies the cell's value back into that tab's control. In either case the cell's value is then
' shown as text. Painting happens only after a map is loaded, no load is running and the cursor is
' the arrow, which the `MouseUp` handlers restore. The first edit marks the document dirty and
' enables the save menus.
Imports System.IO
Imports MapControl

Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

#Region " Wind Heading Parsing "

    ''' <summary>
    ''' Wind Heading Strings Processing
    ''' </summary>
    ''' <param name="arrLine">The source array of strings to parse</param>
    ''' <param name="Start">at the element the parsing has to begin</param>
    ''' <returns>the first position of the element after finished parsing the values, 
    ''' which is actually the start position of the next part to load, if any</returns>
    ''' <remarks>
    ''' Fill Wind Heading Matrix.
    ''' </remarks>

    Private Function GetWindHeading(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        ' Reads from the form-level `arrLines`, not from `arrLine`. Leading lines that start with
        ' "#" are skipped, then one more line is skipped. After that, up to `XCELLS`+1 lines are
        ' read as rows, and `YCELLS` numbers are taken from each row.
        Dim s As String
        Dim ssplit As String
        Dim newIndex As Integer = -1

        ' get out comments
        For i As Integer = 0 To arrLines.Length - 1
            s = arrLines(Start + i)
            If Mid(s, 1, 1) <> "#" Then Exit For
            Start = Start + 1
        Next i
        Start = Start + 1

        ' The bound is inclusive, so up to `XCELLS`+1 lines are read. A "#" line inside the grid
        ' still uses up one value of `i`, which leaves that column of `WindHeading` unchanged.
        For i As Integer = 0 To XCELLS
            s = arrLines(Start + i)
            ' A `Nothing` entry ends parsing early, and the index of that line is returned.
            If IsNothing(s) Then Return i + Start
            ' get out comments

            If Mid(s, 1, 1) <> "#" Then

                ' A row with the wrong number of words only raises a warning box; parsing still
                ' goes on with whatever words the row has.
                If WordCount(s) <> YCELLS Then
                    MessageBox.Show("Line does not contain the correct amount of values.", "Wind Heading error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                If i > XCELLS Then
                    Exit For
                End If


                ' Each word in the row fills the first index of `WindHeading`, and the row number
                ' `i` fills the second. So row `i` of the text becomes column `i` of the matrix.
                For j As Integer = 0 To YCELLS - 1

                    ' Words are taken from the front one at a time. A word that is not numeric
                    ' leaves its existing matrix value in place, so a short or damaged row keeps
                    ' earlier data.
                    ssplit = FirstWord(s)
                    s = CutFirstWord(s)
                    If IsNumeric(ssplit) Then WindHeading(j, i) = ssplit

                Next j
            End If
            ' Updated on every pass, comment lines included, so it holds the index of the last
            ' line looked at.
            newIndex = i + Start

        Next i

        ' With no early stop this is `Start` + `XCELLS`, the index of the last line read, for
        ' example 13 + `XCELLS` in the trace above.
        Return newIndex

    End Function

#End Region

#Region " Fill labels colour "

    ''' <summary>
    ''' Colours the weather-type legend with fully opaque colours for types 1 to 7.
    ''' </summary>
    Private Sub FillTypeLabels()
        WeatherTypeLabel1.BackColor = Colors.GetTypeColor(1, 255)
        WeatherTypeLabel2.BackColor = Colors.GetTypeColor(2, 255)
        WeatherTypeLabel3.BackColor = Colors.GetTypeColor(3, 255)
        WeatherTypeLabel4.BackColor = Colors.GetTypeColor(4, 255)
        WeatherTypeLabel5.BackColor = Colors.GetTypeColor(5, 255)
        WeatherTypeLabel6.BackColor = Colors.GetTypeColor(6, 255)
        WeatherTypeLabel7.BackColor = Colors.GetTypeColor(7, 255)
    End Sub

    ''' <summary>
    ''' Each pressure legend label is coloured with a sample value from its band. After 969 and 971
    ''' the samples go up in 5 hPa steps, from 976 to 1051.
    ''' </summary>
    Private Sub FillPressLabels()
        lblPressM1.BackColor = Colors.GetPressColor(969, 255)
        lblPress0.BackColor = Colors.GetPressColor(971, 255)
        lblPress1.BackColor = Colors.GetPressColor(976, 255)
        lblPress2.BackColor = Colors.GetPressColor(981, 255)
        lblPress3.BackColor = Colors.GetPressColor(986, 255)
        lblPress4.BackColor = Colors.GetPressColor(991, 255)
        lblPress5.BackColor = Colors.GetPressColor(996, 255)
        lblPress6.BackColor = Colors.GetPressColor(1001, 255)
        lblPress7.BackColor = Colors.GetPressColor(1006, 255)
        lblPress8.BackColor = Colors.GetPressColor(1011, 255)
        lblPress9.BackColor = Colors.GetPressColor(1016, 255)
        lblPress10.BackColor = Colors.GetPressColor(1021, 255)
        lblPress11.BackColor = Colors.GetPressColor(1026, 255)
        lblPress12.BackColor = Colors.GetPressColor(1031, 255)
        lblPress13.BackColor = Colors.GetPressColor(1036, 255)
        lblPress14.BackColor = Colors.GetPressColor(1041, 255)
        lblPress15.BackColor = Colors.GetPressColor(1046, 255)
        lblPress16.BackColor = Colors.GetPressColor(1051, 255)
    End Sub

    ''' <summary>
    ''' Colours each temperature legend label with a sample °C value at full opacity, so each swatch
    ''' matches what `HandleUpdate` paints for that value.
    ''' </summary>
    Private Sub FillTempLabels()
        lblTemp3.BackColor = Colors.GetTempColor(-19, 255)
        lblTemp4.BackColor = Colors.GetTempColor(-14, 255)
        lblTemp5.BackColor = Colors.GetTempColor(-9, 255)
        lblTemp6.BackColor = Colors.GetTempColor(-1, 255)
        lblTemp7.BackColor = Colors.GetTempColor(1, 255)
        lblTemp8.BackColor = Colors.GetTempColor(3, 255)
        lblTemp9.BackColor = Colors.GetTempColor(6, 255)
        lblTemp10.BackColor = Colors.GetTempColor(8, 255)
        lblTemp11.BackColor = Colors.GetTempColor(11, 255)
        lblTemp12.BackColor = Colors.GetTempColor(13, 255)
        lblTemp13.BackColor = Colors.GetTempColor(16, 255)
        lblTemp14.BackColor = Colors.GetTempColor(18, 255)
        lblTemp15.BackColor = Colors.GetTempColor(21, 255)
        lblTemp16.BackColor = Colors.GetTempColor(23, 255)
        lblTemp17.BackColor = Colors.GetTempColor(26, 255)
        lblTemp18.BackColor = Colors.GetTempColor(28, 255)
        lblTemp19.BackColor = Colors.GetTempColor(31, 255)
        lblTemp20.BackColor = Colors.GetTempColor(33, 255)
        lblTemp22.BackColor = Colors.GetTempColor(39, 255)
    End Sub

    ''' <summary>
    ''' Each wind legend swatch uses one sample speed: 0, then 3 to 8 in single steps, then 10 to 30
    ''' in steps of 2.
    ''' </summary>
    Private Sub FillWindLabels()
        lblWind1.BackColor = Colors.GetWindColor(0, 255)
        lblWind2.BackColor = Colors.GetWindColor(3, 255)
        lblWind3.BackColor = Colors.GetWindColor(4, 255)
        lblWind4.BackColor = Colors.GetWindColor(5, 255)
        lblWind5.BackColor = Colors.GetWindColor(6, 255)
        lblWind6.BackColor = Colors.GetWindColor(7, 255)
        lblWind7.BackColor = Colors.GetWindColor(8, 255)
        lblWind8.BackColor = Colors.GetWindColor(10, 255)
        lblWind9.BackColor = Colors.GetWindColor(12, 255)
        lblWind10.BackColor = Colors.GetWindColor(14, 255)
        lblWind11.BackColor = Colors.GetWindColor(16, 255)
        lblWind12.BackColor = Colors.GetWindColor(18, 255)
        lblWind13.BackColor = Colors.GetWindColor(20, 255)
        lblWind14.BackColor = Colors.GetWindColor(22, 255)
        lblWind15.BackColor = Colors.GetWindColor(24, 255)
        lblWind16.BackColor = Colors.GetWindColor(26, 255)
        lblWind17.BackColor = Colors.GetWindColor(28, 255)
        lblWind18.BackColor = Colors.GetWindColor(30, 255)
    End Sub

    ''' <summary>
    ''' Each 1000-unit cloud-base band is sampled at its midpoint; for example, the "0to1" label
    ''' uses 500 and the "9to10" label uses 9500.
    ''' </summary>
    Private Sub FillCumBaseLabels()
        lblCbase0to1.BackColor = Colors.GetCBaseColor(500, 255)
        lblCbase1to2.BackColor = Colors.GetCBaseColor(1500, 255)
        lblCbase2to3.BackColor = Colors.GetCBaseColor(2500, 255)
        lblCbase3to4.BackColor = Colors.GetCBaseColor(3500, 255)
        lblCbase4to5.BackColor = Colors.GetCBaseColor(4500, 255)
        lblCbase5to6.BackColor = Colors.GetCBaseColor(5500, 255)
        lblCbase6to7.BackColor = Colors.GetCBaseColor(6500, 255)
        lblCbase7to8.BackColor = Colors.GetCBaseColor(7500, 255)
        lblCbase8to9.BackColor = Colors.GetCBaseColor(8500, 255)
        lblCbase9to10.BackColor = Colors.GetCBaseColor(9500, 255)
    End Sub

    ''' <summary>
    ''' The four density legend labels use the stored codes 1, 5, 9 and 13, the same codes
    ''' `HandleUpdate` gets from density slider positions 1 to 4.
    ''' </summary>
    Private Sub FillCumDensityLabels()
        lblCumDensityFew.BackColor = Colors.GetCDensityColor(1, 255)
        lblCumDensitySct.BackColor = Colors.GetCDensityColor(5, 255)
        lblCumDensityBkn.BackColor = Colors.GetCDensityColor(9, 255)
        lblCumDensityOvc.BackColor = Colors.GetCDensityColor(13, 255)
    End Sub

    ''' <summary>
    ''' Size codes run from 0 for the largest clouds to 5 for the smallest, the same order
    ''' `HandleUpdate` uses when it shows sizes as text.
    ''' </summary>
    Private Sub FillCumSizeLabels()
        lblCumSizeLargest.BackColor = Colors.GetCSizeColor(0, 255)
        lblCumSizeLarge.BackColor = Colors.GetCSizeColor(1, 255)
        lblCumSizeMedium.BackColor = Colors.GetCSizeColor(2, 255)
        lblCumSizeSmall.BackColor = Colors.GetCSizeColor(3, 255)
        lblCumSizeSmaller.BackColor = Colors.GetCSizeColor(4, 255)
        lblCumSizeSmallest.BackColor = Colors.GetCSizeColor(5, 255)
    End Sub

    ''' <summary>
    ''' The tower flag is 1 for yes and 0 for no.
    ''' </summary>
    Private Sub FillHasTowerLabels()
        lblHasTowerYes.BackColor = Colors.GetHasTowerColor(1, 255)
        lblHasTowerNo.BackColor = Colors.GetHasTowerColor(0, 255)
    End Sub

    ''' <summary>
    ''' Shower swatches use the tower colour function, the same one `HandleUpdate` uses for painted
    ''' shower cells, so the legend matches the map.
    ''' </summary>
    Private Sub FillHasShowerLabels()
        lblHasShowerYes.BackColor = Colors.GetHasTowerColor(1, 255)
        lblHasShowerNo.BackColor = Colors.GetHasTowerColor(0, 255)
    End Sub

    ''' <summary>
    ''' Each fog-end band is sampled one unit below its upper edge; for example, the "55to60" label
    ''' uses 59.
    ''' </summary>
    Private Sub FillFogEndLabels()
        lblFogEnd55to60.BackColor = Colors.GetFogEndColor(59, 255)
        lblFogEnd50to55.BackColor = Colors.GetFogEndColor(54, 255)
        lblFogEnd45to50.BackColor = Colors.GetFogEndColor(49, 255)
        lblFogEnd40to45.BackColor = Colors.GetFogEndColor(44, 255)
        lblFogEnd35to40.BackColor = Colors.GetFogEndColor(39, 255)
        lblFogEnd30to35.BackColor = Colors.GetFogEndColor(34, 255)
        lblFogEnd25to30.BackColor = Colors.GetFogEndColor(29, 255)
        lblFogEnd20to25.BackColor = Colors.GetFogEndColor(24, 255)
        lblFogEnd15to20.BackColor = Colors.GetFogEndColor(19, 255)
        lblFogEnd10to15.BackColor = Colors.GetFogEndColor(14, 255)
        lblFogEnd5to10.BackColor = Colors.GetFogEndColor(9, 255)
        lblFogEnd0to5.BackColor = Colors.GetFogEndColor(4, 255)
    End Sub

    ''' <summary>
    ''' Fog-altitude bands are sampled at their midpoints, in the same way as the cloud-base legend.
    ''' </summary>
    Private Sub FillFogZLabels()
        lblFogZ0to1.BackColor = Colors.GetFogAltColor(500, 255)
        lblFogZ1to2.BackColor = Colors.GetFogAltColor(1500, 255)
        lblFogZ2to3.BackColor = Colors.GetFogAltColor(2500, 255)
        lblFogZ3to4.BackColor = Colors.GetFogAltColor(3500, 255)
        lblFogZ4to5.BackColor = Colors.GetFogAltColor(4500, 255)
        lblFogZ5to6.BackColor = Colors.GetFogAltColor(5500, 255)
        lblFogZ6to7.BackColor = Colors.GetFogAltColor(6500, 255)
        lblFogZ7to8.BackColor = Colors.GetFogAltColor(7500, 255)
        lblFogZ8to9.BackColor = Colors.GetFogAltColor(8500, 255)
        lblFogZ9to10.BackColor = Colors.GetFogAltColor(9500, 255)
    End Sub

#End Region

#Region " Common Routines "

    ''' <summary>
    ''' Reset Cursor to Arrow
    ''' </summary>
    ''' <param name="sender">undefined used on MouseUp event</param>
    ''' <param name="e">undefined used on MouseUp event</param>
    ''' <remarks></remarks>

    Private Sub picWeatherType_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' `HandleUpdate` only edits cells while the form cursor is the arrow, so restoring it here
        ' is what turns painting back on after a mouse action.
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub picPressure_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub picTemperature_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub picWind_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Convert Hecto Pascal to Inch on Mercury
    ''' </summary>
    ''' <param name="Hpa">pressure in Hectopascal</param>
    ''' <returns>the translated pressure in Inch on Mercury</returns>
    ''' <remarks></remarks>

    Private Function HpaToInHg(ByVal Hpa As Single) As Single
        ' Divides by the hPa-per-inHg factor and rounds to two decimals; for example, 1013 hPa
        ' gives 29.91.
        Return Math.Round(Hpa / 33.863636F, 2)
    End Function

    ''' <summary>
    ''' Celsius to Fahrenheit Temperature convert
    ''' </summary>
    ''' <param name="C">value in Celsius to translate</param>
    ''' <returns>the converted value in Fahrenheit</returns>
    ''' <remarks></remarks>

    Private Function CtoF(ByVal C As Single) As Single
        ' For example, 18 °C gives 18 × 1.8 + 32 = 64.4 °F.
        Return C * 1.8F + 32
    End Function

#End Region

#Region " Map Management "


    ''' <summary>
    ''' Handles the map's cell-selection event, whose `cell` collection can hold several cells when
    ''' the brush is larger than one. `tabMain.SelectedIndex` picks which quantity, 0 to 10, is
    ''' written, picked up or shown.
    ''' </summary>
    Public Sub HandleUpdate(ByVal sender As Object, ByVal e As Map.CellSelectedArgs)
        If blnMapLoaded Then
            ' Edits are ignored during a load or while the cursor is not the arrow. In that case
            ' no label is updated either.
            If Not blnLoading AndAlso Me.Cursor = Cursors.Arrow Then
                Dim iCbase As Integer
                Dim iCDensity As Integer
                Dim iHasTower As Integer
                Dim iHasShower As Integer
                Dim iFogZ As Integer
                Dim altitudeDirection As Single
                Dim altitudeSpeed As Single

                ' Every cell under the brush gets the same value. The coordinate and value labels
                ' end up showing the last cell in the collection.
                For Each c As Cell In e.cell
                    lblCursorValue.Text = "Cursor Value at X: " & c.X & " Y: " & c.Y

                    ' A left click writes the value into the form-level array, which is presumably
                    ' what gets saved, and also into the `Cell`, which is what is drawn. Both must
                    ' be kept in step.
                    If e.button = MouseButtons.Left Then
                        Select Case tabMain.SelectedIndex
                            Case 0
                                ' Combo indexes 0 to 3 are stored as type codes 1 to 4. Choosing a
                                ' type also fills in a full set of preset values for the cell.
                                WeatherType(c.X, c.Y) = cboWeatherType.SelectedIndex + 1
                                c.weatherType = CType(WeatherType(c.X, c.Y), MapControl.WeatherType)
                                ' Each type gets a fixed colour and its own preset routine, which
                                ' overwrites every other layer of the cell.
                                Select Case cboWeatherType.SelectedIndex
                                    Case 0
                                        c.TypeColour = Color.LightBlue
                                        SetCellDefaultSunny(c)
                                    Case 1
                                        c.TypeColour = Color.Green
                                        SetCellDefaultFair(c)
                                    Case 2
                                        c.TypeColour = Color.Yellow
                                        SetCellDefaultPoor(c)
                                    Case 3
                                        c.TypeColour = Color.Red
                                        SetCellDefaultInclement(c)
                                End Select

                            Case 1
                                ' Pressure is stored as the raw slider value, which is the same
                                ' hPa number the legend uses.
                                Pressure(c.X, c.Y) = trbPressure.Value
                                c.pressure = CSng(trbPressure.Value)
                                c.PressureColour = Colors.GetPressColor(trbPressure.Value, Alpha)

                            Case 2
                                Temperature(c.X, c.Y) = trbTemp.Value
                                c.temperature = CSng(trbTemp.Value)
                                c.TemperatureColour = Colors.GetTempColor(trbTemp.Value, Alpha)

                            Case 3
                                ' When `MinorPart` and `Build` pass these limits, wind goes into
                                ' the altitude-layered arrays at `SelectedAlt`; otherwise it goes
                                ' into the single-layer arrays.
                                If MinorPart >= 34 And Build > 17665 Then

                                    WindHeadingNew(c.X, c.Y, SelectedAlt) = Val(lblWindHdg.Text)
                                    WindSpeedNew(c.X, c.Y, SelectedAlt) = trbWindSpeed.Value
                                    If SelectedAlt = 0 Then
                                        ' Painting layer 0 rebuilds layers 1 to 9: the heading
                                        ' turns 4° per layer and wraps at 360. For example, 358
                                        ' gives 2, 6, … 34 for layers 1 to 9.
                                        altitudeDirection = WindHeadingNew(c.X, c.Y, SelectedAlt) + 4
                                        For i As Integer = 1 To 9
                                            If altitudeDirection >= 360 Then altitudeDirection -= 360
                                            WindHeadingNew(c.X, c.Y, i) = altitudeDirection
                                            altitudeDirection += 4
                                        Next i
                                        ' The speed goes up 2.5 per layer; for example, 10 gives
                                        ' 12.5, 15, … 32.5 for layers 1 to 9. Painting any other
                                        ' layer changes only that layer.
                                        altitudeSpeed = WindSpeedNew(c.X, c.Y, SelectedAlt) + 2.5
                                        For i As Integer = 1 To 9
                                            WindSpeedNew(c.X, c.Y, i) = altitudeSpeed
                                            altitudeSpeed += 2.5
                                        Next i
                                    End If

                                Else
                                    ' `Val` returns 0 for a label with no leading number, so such
                                    ' text stores a heading of 0.
                                    WindHeading(c.X, c.Y) = Val(lblWindHdg.Text)
                                    WindSpeed(c.X, c.Y) = trbWindSpeed.Value
                                End If

                                ' The cell always shows the heading and speed just painted,
                                ' whichever layer they went into.
                                c.windDirection = CSng(Val(lblWindHdg.Text))
                                c.windSpeed = CSng(trbWindSpeed.Value)
                                c.WindSpeedColour = Colors.GetWindColor(trbWindSpeed.Value, Alpha)

                            Case 4
                                ' The slider works in hundreds; for example, 35 stores 3500.
                                iCbase = trbCumulusBase.Value * 100
                                CumulusBase(c.X, c.Y) = iCbase
                                c.cbase = iCbase
                                c.CBaseColour = Colors.GetCBaseColor(iCbase, Alpha)

                            Case 5
                                ' Slider positions 1 to 4 become the density codes 1, 5, 9 and 13.
                                ' Any other value falls back to 1.
                                If trbCumDensity.Value = 1 Then
                                    iCDensity = 1
                                ElseIf trbCumDensity.Value = 2 Then
                                    iCDensity = 5
                                ElseIf trbCumDensity.Value = 3 Then
                                    iCDensity = 9
                                ElseIf trbCumDensity.Value = 4 Then
                                    iCDensity = 13
                                Else
                                    iCDensity = 1
                                End If

                                ' Cells of type 3 or higher (Poor and Inclement) are raised to at
                                ' least code 9. For example, position 2 gives 5 on a Poor cell,
                                ' which becomes 9.
                                If CInt(c.weatherType) >= 3 AndAlso iCDensity < 9 Then
                                    iCDensity = 9
                                End If

                                CumulusDensity(c.X, c.Y) = iCDensity
                                c.cdensity = iCDensity
                                c.CDensityColour = Colors.GetCDensityColor(iCDensity, Alpha)

                            Case 6
                                CumulusSize(c.X, c.Y) = trbCumulusSize.Value
                                c.csize = CSng(trbCumulusSize.Value)
                                c.CSizeColour = Colors.GetCSizeColor(trbCumulusSize.Value, Alpha)

                            Case 7
                                If lblHasTower.Text = "YES" Then
                                    iHasTower = 1
                                Else
                                    iHasTower = 0
                                End If
                                HasTowerCumulus(c.X, c.Y) = iHasTower
                                c.hastower = iHasTower
                                c.HasTowerColour = Colors.GetHasTowerColor(iHasTower, Alpha)

                            Case 8
                                If lblHasShower.Text = "YES" Then
                                    iHasShower = 1
                                Else
                                    iHasShower = 0
                                End If
                                HasShowerCumulus(c.X, c.Y) = iHasShower
                                c.hasshower = iHasShower
                                c.HasShowerColour = Colors.GetHasTowerColor(iHasShower, Alpha)

                            Case 9
                                ' The slider holds tenths, and `/` gives a fractional result; for
                                ' example, 455 stores 45.5.
                                FogEndBelowLayerMapData(c.X, c.Y) = trbFogEnd.Value / 10
                                c.fogend = trbFogEnd.Value / 10
                                c.FogEndColour = Colors.GetFogEndColor(trbFogEnd.Value / 10, Alpha)

                            Case 10
                                ' Works in hundreds like the cloud base; for example, 12 stores
                                ' 1200.
                                iFogZ = trbFogZ.Value * 100
                                FogLayerZ(c.X, c.Y) = iFogZ
                                c.fogz = iFogZ
                                c.FogZColour = Colors.GetFogAltColor(iFogZ, Alpha)

                        End Select

                        ' The flag makes sure the "*" is added to the title only once, at the
                        ' first edit after a save or load.
                        If Not blnNeedSave Then
                            Me.Text = Me.Text & "*"
                            blnNeedSave = True
                            mnuSave.Enabled = True
                            mnuSaveAs.Enabled = True
                            mnuSaveWXMap.Enabled = True
                        End If

                    ElseIf e.button = MouseButtons.Right Then
                        ' A right click works as a picker. It copies the cell's value back into
                        ' the tab's control so that it can be painted elsewhere. Each slider value
                        ' set here must lie within that slider's range.
                        Select Case tabMain.SelectedIndex
                            Case 0
                                ' Reverses the +1 used when writing, so type codes 1 to 4 become
                                ' combo indexes 0 to 3.
                                cboWeatherType.SelectedIndex = CInt(c.weatherType) - 1

                            Case 1
                                trbPressure.Value = c.pressure

                            Case 2
                                trbTemp.Value = c.temperature

                            Case 3
                                ' The dial level is set 180° away from the stored heading and kept
                                ' at 360 or below; for example, 270 stored gives 450, which
                                ' becomes 90.
                                Dim hdg As Integer = CInt(c.windDirection + 180)
                                If hdg > 360 Then hdg -= 360
                                dlcWindHeading.Level = hdg
                                trbWindSpeed.Value = CInt(c.windSpeed)

                            Case 4
                                ' Reverses the ×100 used when painting. The sign is dropped, so
                                ' the slider never gets a negative value.
                                trbCumulusBase.Value = Math.Abs(c.cbase / 100)

                            Case 5
                                ' Maps density codes 1, 5, 9 and 13 back to slider positions 1 to
                                ' 4. Any other code shows as 1.
                                If c.cdensity = 1 Then
                                    trbCumDensity.Value = 1
                                ElseIf c.cdensity = 5 Then
                                    trbCumDensity.Value = 2
                                ElseIf c.cdensity = 9 Then
                                    trbCumDensity.Value = 3
                                ElseIf c.cdensity = 13 Then
                                    trbCumDensity.Value = 4
                                Else
                                    trbCumDensity.Value = 1
                                End If

                            Case 6
                                trbCumulusSize.Value = CInt(c.csize)

                            Case 7
                                If c.hastower = 1 Then
                                    lblHasTower.Text = "YES"
                                Else
                                    lblHasTower.Text = "NO"
                                End If

                            Case 8
                                If c.hasshower = 1 Then
                                    lblHasShower.Text = "YES"
                                Else
                                    lblHasShower.Text = "NO"
                                End If

                            Case 9
                                ' Reverses the ÷10 used when painting; for example, 45.5 becomes
                                ' 455.
                                trbFogEnd.Value = CInt(c.fogend * 10)

                            Case 10
                                trbFogZ.Value = Math.Abs(c.fogz / 100)

                        End Select
                    End If

                    ' A value is shown only for a one-cell brush. With a larger brush, several
                    ' cells can differ, so "N/A" is shown instead.
                    If trbBrushSize.Value = 1 Then
                        Select Case tabMain.SelectedIndex
                            Case 0
                                If c.weatherType = MapControl.WeatherType.NO_LAYER Then
                                    lblValue.Text = ""
                                ElseIf c.weatherType = MapControl.WeatherType.SUNNY Then
                                    lblValue.Text = "Sunny (1)"
                                ElseIf c.weatherType = MapControl.WeatherType.FAIR Then
                                    lblValue.Text = "Fair (2)"
                                ElseIf c.weatherType = MapControl.WeatherType.POOR Then
                                    lblValue.Text = "Poor (3)"
                                ElseIf c.weatherType = MapControl.WeatherType.INCLEMENT Then
                                    lblValue.Text = "Inclement (4)"
                                End If

                            Case 1
                                lblValue.Text = c.pressure & " Hpa / " & Format(HpaToInHg(c.pressure), "#0.00 inHg")

                            Case 2
                                lblValue.Text = c.temperature & " ºC / " & CtoF(c.temperature) & " ºF"

                            Case 3
                                lblValue.Text = c.windDirection & "º / " & c.windSpeed & " kts"

                            Case 4
                                lblValue.Text = Math.Abs(c.cbase)

                            Case 5
                                If c.cdensity = 1 Then
                                    lblValue.Text = "FEW"
                                ElseIf c.cdensity = 5 Then
                                    lblValue.Text = "SCT"
                                ElseIf c.cdensity = 9 Then
                                    lblValue.Text = "BKN"
                                ElseIf c.cdensity = 13 Then
                                    lblValue.Text = "OVC"
                                Else
                                    lblValue.Text = "FEW"
                                End If

                            Case 6
                                If c.csize = 0 Then
                                    lblValue.Text = "LARGEST"
                                ElseIf c.csize = 1 Then
                                    lblValue.Text = "LARGER"
                                ElseIf c.csize = 2 Then
                                    lblValue.Text = "MEDIUM"
                                ElseIf c.csize = 3 Then
                                    lblValue.Text = "SMALL"
                                ElseIf c.csize = 4 Then
                                    lblValue.Text = "SMALLER"
                                ElseIf c.csize = 5 Then
                                    lblValue.Text = "SMALLEST"
                                End If

                            Case 7
                                If c.hastower = 1 Then
                                    lblValue.Text = "YES"
                                Else
                                    lblValue.Text = "NO"
                                End If

                            Case 8
                                If c.hasshower = 1 Then
                                    lblValue.Text = "YES"
                                Else
                                    lblValue.Text = "NO"
                                End If

                            Case 9
                                lblValue.Text = c.fogend & " km"

                            Case 10
                                lblValue.Text = Math.Abs(c.fogz)
                        End Select
                    Else
                        ' Shown for brushes larger than one cell.
                        lblValue.Text = "N/A"
                    End If
                Next

            End If

        Else

            ' With no map loaded, cells are only read out, never written. Coordinates are also
            ' updated only for a one-cell brush.
            For Each c As Cell In e.cell
                If trbBrushSize.Value = 1 Then
                    lblCursorValue.Text = "Cursor Value at X: " & c.X & " Y: " & c.Y

                    Select Case tabMain.SelectedIndex
                        Case 0
                            If c.weatherType = MapControl.WeatherType.NO_LAYER Then
                                lblValue.Text = ""
                            ElseIf c.weatherType = MapControl.WeatherType.SUNNY Then
                                lblValue.Text = "Sunny"
                            ElseIf c.weatherType = MapControl.WeatherType.FAIR Then
                                lblValue.Text = "Fair"
                            ElseIf c.weatherType = MapControl.WeatherType.POOR Then
                                lblValue.Text = "Poor"
                            ElseIf c.weatherType = MapControl.WeatherType.INCLEMENT Then
                                lblValue.Text = "Inclement"
                            End If

                        Case 1
                            lblValue.Text = c.pressure & " Hpa / " & Format(HpaToInHg(c.pressure), "#0.00 inHg")

                        Case 2
                            lblValue.Text = c.temperature & " ºC / " & CtoF(c.temperature) & " ºF"

                        Case 3
                            lblValue.Text = c.windDirection & "º / " & c.windSpeed & " kts"

                        Case 4
                            lblValue.Text = Math.Abs(c.cbase)

                        Case 5
                            If c.cdensity = 1 Then
                                lblValue.Text = "FEW"
                            ElseIf c.cdensity = 5 Then
                                lblValue.Text = "SCT"
                            ElseIf c.cdensity = 9 Then
                                lblValue.Text = "BKN"
                            ElseIf c.cdensity = 13 Then
                                lblValue.Text = "OVC"
                            Else
                                lblValue.Text = "FEW"
                            End If

                        Case 6
                            If c.csize = 0 Then
                                lblValue.Text = "LARGEST"
                            ElseIf c.csize = 1 Then
                                lblValue.Text = "LARGER"
                            ElseIf c.csize = 2 Then
                                lblValue.Text = "MEDIUM"
                            ElseIf c.csize = 3 Then
                                lblValue.Text = "SMALL"
                            ElseIf c.csize = 4 Then
                                lblValue.Text = "SMALLER"
                            ElseIf c.csize = 5 Then
                                lblValue.Text = "SMALLEST"
                            End If

                        Case 7
                            If c.hastower = 1 Then
                                lblValue.Text = "YES"
                            Else
                                lblValue.Text = "NO"
                            End If

                        Case 8
                            If c.hasshower = 1 Then
                                lblValue.Text = "YES"
                            Else
                                lblValue.Text = "NO"
                            End If

                        Case 9
                            lblValue.Text = c.fogend & " km"

                        Case 10
                            lblValue.Text = Math.Abs(c.fogz)
                    End Select
                Else
                    lblValue.Text = "N/A"
                End If

            Next
            ' Any left or right click without a loaded map shows this prompt, once per event after
            ' the labels are updated.
            If e.button = MouseButtons.Left Or e.button = MouseButtons.Right Then
                MessageBox.Show("No map loaded." & vbNewLine & "Select File -> New fMap" & vbNewLine & "Or load a Map", "Caution", MessageBoxButtons.OK)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills every layer of one cell with the sunny preset listed below. Each value goes into the
    ''' form array, the `Cell` field and the matching colour at the current `Alpha`.
    ''' </summary>
    Private Sub SetCellDefaultSunny(ByRef c As Cell)
        Dim iPress As Integer
        Dim iTemp As Integer
        Dim iAlt As Integer = 0
        Dim WindDir As Single
        Dim WindSpd As Single
        Dim iCbase As Integer
        Dim iCDensity As Integer
        Dim iCSize As Integer
        Dim iHasTower As Integer
        Dim iHasShower As Integer
        Dim iFogEndBelow As Integer
        Dim iFogZ As Integer
        Dim altitudeDirection As Single
        Dim altitudeSpeed As Single

        ' Press: 1035 Temp: 18 WindHdg: 270 WindVel: 5 Cb: 8000 Frng: 60 Cden: 5 Csiz: 5 Hast: 0 Hshw: 0 ( SU )
        iPress = 1035
        ' Each of the following blocks writes the array first, then the cell, then the colour. The
        ' colour is always taken from the same value that was just stored.
        Pressure(c.X, c.Y) = iPress
        c.pressure = iPress
        c.PressureColour = Colors.GetPressColor(iPress, Alpha)

        iTemp = 18
        Temperature(c.X, c.Y) = iTemp
        c.temperature = iTemp
        c.TemperatureColour = Colors.GetTempColor(iTemp, Alpha)

        WindDir = 270
        WindSpd = 5
        c.windDirection = WindDir
        c.windSpeed = WindSpd
        c.WindSpeedColour = Colors.GetWindColor(WindSpd, Alpha)

        ' The wind presets follow the same storage rule as painting on the wind tab. Base layer 0
        ' is always written.
        If MinorPart >= 34 And Build > 17665 Then
            WindHeadingNew(c.X, c.Y, iAlt) = WindDir
            WindSpeedNew(c.X, c.Y, iAlt) = WindSpd
            ' Layers 1 to 9 are derived from layer 0, stepping +4° per layer with wrap at 360 and
            ' +2.5 speed per layer, but only while `SelectedAlt` is 0. Otherwise only layer 0 gets
            ' the preset. For example, 270 and 5 give layer 9 a heading of 306 and a speed of
            ' 27.5.
            If SelectedAlt = 0 Then
                altitudeDirection = WindHeadingNew(c.X, c.Y, iAlt) + 4
                For i As Integer = 1 To 9
                    If altitudeDirection >= 360 Then altitudeDirection -= 360
                    WindHeadingNew(c.X, c.Y, i) = altitudeDirection
                    altitudeDirection += 4
                Next i
                altitudeSpeed = WindSpeedNew(c.X, c.Y, iAlt) + 2.5
                For i As Integer = 1 To 9
                    WindSpeedNew(c.X, c.Y, i) = altitudeSpeed
                    altitudeSpeed += 2.5
                Next i
            End If
        Else
            WindHeading(c.X, c.Y) = WindDir
            WindSpeed(c.X, c.Y) = WindSpd
        End If

        ' Stored directly in the same units that the cloud-base slider gives after multiplying by
        ' 100.
        iCbase = 8000
        CumulusBase(c.X, c.Y) = iCbase
        c.cbase = iCbase
        c.CBaseColour = Colors.GetCBaseColor(iCbase, Alpha)

        iCDensity = 5
        CumulusDensity(c.X, c.Y) = iCDensity
        c.cdensity = iCDensity
        c.CDensityColour = Colors.GetCDensityColor(iCDensity, Alpha)

        iCSize = 5
        CumulusSize(c.X, c.Y) = iCSize
        c.csize = iCSize
        c.CSizeColour = Colors.GetCSizeColor(iCSize, Alpha)

        iHasTower = 0
        HasTowerCumulus(c.X, c.Y) = iHasTower
        c.hastower = iHasTower
        c.HasTowerColour = Colors.GetHasTowerColor(iHasTower, Alpha)

        iHasShower = 0
        HasShowerCumulus(c.X, c.Y) = iHasShower
        c.hasshower = iHasShower
        c.HasShowerColour = Colors.GetHasTowerColor(iHasShower, Alpha)

        ' Stored as it stands, with no ÷10 conversion, unlike the value painted on the fog-end
        ' tab.
        iFogEndBelow = 60
        FogEndBelowLayerMapData(c.X, c.Y) = iFogEndBelow
        c.fogend = iFogEndBelow
        c.FogEndColour = Colors.GetFogEndColor(iFogEndBelow, Alpha)

        iFogZ = 0
        FogLayerZ(c.X, c.Y) = iFogZ
        c.fogz = iFogZ
        c.FogZColour = Colors.GetFogAltColor(iFogZ, Alpha)

    End Sub

#End Region

End Class
