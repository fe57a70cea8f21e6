' Fills map cells with preset weather, copies the per-cell model arrays into the map's Cell
' objects, and animates the weather drifting across the grid. The animation runs on bgwAnim. The
' button toggles blnRun and starts the worker. On each pass, RunAnimation gets a drift offset from
' GetShift, wraps it into cell units, and has ShiftAllCells rebuild the working arrays from the
' *Org arrays. It then uses Invoke to update the label and map on the UI thread. The worker writes
' the model arrays and reads blnRun, MoveDir and MoveSpd, which the UI thread sets. Throughout,
' the MinorPart and build check chooses between ten-level wind arrays (WindHeadingNew,
' WindSpeedNew) and single-level ones (WindHeading, WindSpeed).
Imports System.Math
Imports MapControl
Imports DorveTo

Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ''' <summary>
    ''' Fair preset. The value goes into both the model array and the Cell, with its colour at
    ''' Alpha. WeatherType and TypeColour are left unchanged, and the poor and inclement presets do
    ''' the same.
    ''' </summary>
    Private Sub SetCellDefaultFair(ByRef c As Cell)
        Dim iPress As Integer = 1010
        Pressure(c.X, c.Y) = iPress
        c.pressure = iPress
        c.PressureColour = Colors.GetPressColor(iPress, Alpha)

        Dim iTemp As Integer = 18
        Temperature(c.X, c.Y) = iTemp
        c.temperature = iTemp
        c.TemperatureColour = Colors.GetTempColor(iTemp, Alpha)

        ' Level 0 is the base wind level. The Cell itself carries only this level's direction and
        ' speed.
        Dim index As Integer = 0
        Dim WindDir As Single = 270.0
        Dim WindSpd As Single = 8.0
        c.windDirection = WindDir
        c.windSpeed = WindSpd
        c.WindSpeedColour = Colors.GetWindColor(WindSpd, Alpha)

        ' When this check passes, wind is kept in the three-dimensional arrays with ten levels per
        ' cell, indexes 0 to 9. Otherwise only the single-level arrays in the Else branch are
        ' written.
        If MinorPart >= 34 And build > 17665 Then
            WindHeadingNew(c.X, c.Y, index) = WindDir
            WindSpeedNew(c.X, c.Y, index) = WindSpd
            ' Levels 1 to 9 are filled only when the base altitude is selected. For any other
            ' SelectedAlt only level 0 is overwritten, and the higher levels keep whatever they
            ' held.
            If SelectedAlt = 0 Then
                ' Each level above the base turns 4 degrees further and gains 2.5 in speed. From
                ' 270 and 8, levels 1 to 9 get headings 274, 278 … 306 and speeds 10.5, 13 … 30.5.
                WindDir = WindHeadingNew(c.X, c.Y, index) + 4.0
                For i As Integer = 1 To 9
                    ' Level 9 sits 36 degrees past the base, so this wrap only fires for a base
                    ' heading of 324 or more. From 270 it never does.
                    If WindDir >= 360.0 Then
                        WindDir -= 360.0
                    End If
                    WindHeadingNew(c.X, c.Y, i) = WindDir
                    WindDir += 4.0
                Next
                WindSpd = WindSpeedNew(c.X, c.Y, index) + 2.5
                For i As Integer = 1 To 9
                    WindSpeedNew(c.X, c.Y, i) = WindSpd
                    WindSpd += 2.5
                Next
            End If
        Else
            WindHeading(c.X, c.Y) = WindDir
            WindSpeed(c.X, c.Y) = WindSpd
        End If

        Dim iBase As Integer = 5000
        CumulusBase(c.X, c.Y) = iBase
        c.cbase = iBase
        c.CBaseColour = Colors.GetCBaseColor(iBase, Alpha)

        Dim iCloudDensity As Integer = 6
        CumulusDensity(c.X, c.Y) = iCloudDensity
        c.cdensity = iCloudDensity
        c.CDensityColour = Colors.GetCDensityColor(iCloudDensity, Alpha)

        Dim iSize As Integer = 3
        CumulusSize(c.X, c.Y) = iSize
        c.csize = iSize
        c.CSizeColour = Colors.GetCSizeColor(iSize, Alpha)

        ' Tower and shower flags are stored as the integers 0 or 1. The fair preset clears both.
        Dim ihasTower As Integer = 0
        HasTowerCumulus(c.X, c.Y) = ihasTower
        c.hastower = ihasTower
        c.HasTowerColour = Colors.GetHasTowerColor(ihasTower, Alpha)
        Dim ihasShower As Integer = 0
        HasShowerCumulus(c.X, c.Y) = ihasShower
        c.hasshower = ihasShower
        c.HasShowerColour = Colors.GetHasTowerColor(ihasShower, Alpha)

        Dim iFogEnd As Integer = 20
        FogEndBelowLayerMapData(c.X, c.Y) = iFogEnd
        c.fogend = iFogEnd
        c.FogEndColour = Colors.GetFogEndColor(iFogEnd, Alpha)

        Dim iFogZ = 0
        FogLayerZ(c.X, c.Y) = iFogZ
        c.fogz = iFogZ
        c.FogZColour = Colors.GetFogAltColor(iFogZ, Alpha)
    End Sub

    ''' <summary>
    ''' Follows the same steps as the fair preset with rougher values: pressure 995, temperature 15,
    ''' wind 14 from 270, cumulus base 4000, density 9, towers on and fog end 10.
    ''' </summary>
    Private Sub SetCellDefaultPoor(ByRef c As Cell)
        Dim iPress As Integer = 995
        Pressure(c.X, c.Y) = iPress
        c.pressure = iPress
        c.PressureColour = Colors.GetPressColor(iPress, Alpha)

        Dim iTemp As Integer = 15
        Temperature(c.X, c.Y) = iTemp
        c.temperature = iTemp
        c.TemperatureColour = Colors.GetTempColor(iTemp, Alpha)

        Dim index As Integer = 0
        Dim WindDir As Single = 270.0
        Dim WindSpd As Single = 14.0
        c.windDirection = WindDir
        c.windSpeed = WindSpd
        c.WindSpeedColour = Colors.GetWindColor(WindSpd, Alpha)

        If MinorPart >= 34 And build > 17665 Then
            WindHeadingNew(c.X, c.Y, index) = WindDir
            WindSpeedNew(c.X, c.Y, index) = WindSpd
            If SelectedAlt = 0 Then
                WindDir = WindHeadingNew(c.X, c.Y, index) + 4.0
                For i As Integer = 1 To 9
                    If WindDir >= 360.0 Then
                        WindDir -= 360.0
                    End If
                    WindHeadingNew(c.X, c.Y, i) = WindDir
                    WindDir += 4.0
                Next
                ' From a base speed of 14, levels 1 to 9 get 16.5, 19 … 36.5, with headings 274 to
                ' 306.
                WindSpd = WindSpeedNew(c.X, c.Y, index) + 2.5
                For i As Integer = 1 To 9
                    WindSpeedNew(c.X, c.Y, i) = WindSpd
                    WindSpd += 2.5
                Next
            End If
        Else
            WindHeading(c.X, c.Y) = WindDir
            WindSpeed(c.X, c.Y) = WindSpd
        End If

        Dim iBase As Integer = 4000
        CumulusBase(c.X, c.Y) = iBase
        c.cbase = iBase
        c.CBaseColour = Colors.GetCBaseColor(iBase, Alpha)

        Dim iCloudDensity As Integer = 9
        CumulusDensity(c.X, c.Y) = iCloudDensity
        c.cdensity = iCloudDensity
        c.CDensityColour = Colors.GetCDensityColor(iCloudDensity, Alpha)

        Dim iSize As Integer = 3
        CumulusSize(c.X, c.Y) = iSize
        c.csize = iSize
        c.CSizeColour = Colors.GetCSizeColor(iSize, Alpha)

        Dim ihasTower As Integer = 1
        HasTowerCumulus(c.X, c.Y) = ihasTower
        c.hastower = ihasTower
        c.HasTowerColour = Colors.GetHasTowerColor(ihasTower, Alpha)

        Dim ihasShower As Integer = 0
        HasShowerCumulus(c.X, c.Y) = ihasShower
        c.hasshower = ihasShower
        c.HasShowerColour = Colors.GetHasTowerColor(ihasShower, Alpha)

        Dim iFogEnd As Integer = 10
        FogEndBelowLayerMapData(c.X, c.Y) = iFogEnd
        c.fogend = iFogEnd
        c.FogEndColour = Colors.GetFogEndColor(iFogEnd, Alpha)

        Dim iFogZ = 0
        FogLayerZ(c.X, c.Y) = iFogZ
        c.fogz = iFogZ
        c.FogZColour = Colors.GetFogAltColor(iFogZ, Alpha)
    End Sub

    ''' <summary>
    ''' The roughest preset: pressure 990, temperature 10, wind 18, cumulus base 3000 with density
    ''' 13, both the tower and shower flags set to 1, and fog end 5.
    ''' </summary>
    Private Sub SetCellDefaultInclement(ByRef c As Cell)
        Dim iPress As Integer = 990
        Pressure(c.X, c.Y) = iPress
        c.pressure = iPress
        c.PressureColour = Colors.GetPressColor(iPress, Alpha)

        Dim iTemp As Integer = 10
        Temperature(c.X, c.Y) = iTemp
        c.temperature = iTemp
        c.TemperatureColour = Colors.GetTempColor(iTemp, Alpha)

        Dim index As Integer = 0
        Dim WindDir As Single = 270.0
        Dim WindSpd As Single = 18.0
        c.windDirection = WindDir
        c.windSpeed = WindSpd
        c.WindSpeedColour = Colors.GetWindColor(WindSpd, Alpha)

        If MinorPart >= 34 And build > 17665 Then
            WindHeadingNew(c.X, c.Y, index) = WindDir
            WindSpeedNew(c.X, c.Y, index) = WindSpd
            If SelectedAlt = 0 Then
                WindDir = WindHeadingNew(c.X, c.Y, index) + 4.0
                For i As Integer = 1 To 9
                    If WindDir >= 360.0 Then
                        WindDir -= 360.0
                    End If
                    WindHeadingNew(c.X, c.Y, i) = WindDir
                    WindDir += 4.0
                Next
                ' From 18, the upper levels run 20.5, 23 … 40.5.
                WindSpd = WindSpeedNew(c.X, c.Y, index) + 2.5
                For i As Integer = 1 To 9
                    WindSpeedNew(c.X, c.Y, i) = WindSpd
                    WindSpd += 2.5
                Next
            End If
        Else
            WindHeading(c.X, c.Y) = WindDir
            WindSpeed(c.X, c.Y) = WindSpd
        End If

        Dim iBase As Integer = 3000
        CumulusBase(c.X, c.Y) = iBase
        c.cbase = iBase
        c.CBaseColour = Colors.GetCBaseColor(iBase, Alpha)

        Dim iCloudDensity As Integer = 13
        CumulusDensity(c.X, c.Y) = iCloudDensity
        c.cdensity = iCloudDensity
        c.CDensityColour = Colors.GetCDensityColor(iCloudDensity, Alpha)

        Dim iSize As Integer = 3
        CumulusSize(c.X, c.Y) = iSize
        c.csize = iSize
        c.CSizeColour = Colors.GetCSizeColor(iSize, Alpha)

        Dim ihasTower As Integer = 1
        HasTowerCumulus(c.X, c.Y) = ihasTower
        c.hastower = ihasTower
        c.HasTowerColour = Colors.GetHasTowerColor(ihasTower, Alpha)

        Dim ihasShower As Integer = 1
        HasShowerCumulus(c.X, c.Y) = ihasShower
        c.hasshower = ihasShower
        c.HasShowerColour = Colors.GetHasTowerColor(ihasShower, Alpha)

        Dim iFogEnd As Integer = 5
        FogEndBelowLayerMapData(c.X, c.Y) = iFogEnd
        c.fogend = iFogEnd
        c.FogEndColour = Colors.GetFogEndColor(iFogEnd, Alpha)

        Dim iFogZ = 0
        FogLayerZ(c.X, c.Y) = iFogZ
        c.fogz = iFogZ
        c.FogZColour = Colors.GetFogAltColor(iFogZ, Alpha)
    End Sub

    ''' <summary>
    ''' Copies the model arrays into each Cell the map supplies and recomputes every colour with
    ''' alpha 50, whatever Alpha is.
    ''' </summary>
    Public Sub GridInitialise(ByVal sender As Object, ByVal e As MapControl.Map.GridInitialiseArgs)
        ' iFogEnd is a Single so that the rounding below can keep one decimal.
        Dim iFogEnd As Single
        For Each c As Cell In e.cell
            ' The first cell whose coordinates fall outside these bounds ends the whole loop, so
            ' the cells after it in e.cell are left as they were.
            If (c.X < 0 Or c.X > YCELLS) OrElse (c.Y < 0 Or c.Y > XCELLS) Then
                Exit For
            End If
            c.weatherType = WeatherType(c.X, c.Y)
            c.pressure = Pressure(c.X, c.Y)
            c.temperature = Temperature(c.X, c.Y)

            c.cbase = CumulusBase(c.X, c.Y)
            c.cdensity = CumulusDensity(c.X, c.Y)
            c.csize = CumulusSize(c.X, c.Y)
            c.hastower = HasTowerCumulus(c.X, c.Y)
            c.hasshower = HasShowerCumulus(c.X, c.Y)
            iFogEnd = FogEndBelowLayerMapData(c.X, c.Y)
            ' Fog end below 10 keeps one decimal and larger values are rounded to whole numbers.
            If iFogEnd < 10 Then
                iFogEnd = Round(iFogEnd, 1)
            Else
                ' Math.Round rounds halves to the nearest even value by default, so 12.5 becomes
                ' 12 and 13.5 becomes 14.
                iFogEnd = Round(iFogEnd, 0)
            End If
            ' Only the Cell receives the rounded value. The array keeps its full value, and
            ' FogEndColour below is taken from that unrounded array value through CInt.
            c.fogend = iFogEnd

            c.fogz = FogLayerZ(c.X, c.Y)
            If MinorPart >= 34 And build > 17665 Then
                ' The cell shows only the wind of the level chosen by SelectedAlt, and its colour
                ' is looked up from that same level.
                c.windDirection = WindHeadingNew(c.X, c.Y, SelectedAlt)
                c.windSpeed = WindSpeedNew(c.X, c.Y, SelectedAlt)
                ' CInt also rounds halves to even, so a speed of 10.5 takes the colour for 10,
                ' while 13 stays 13.
                c.WindSpeedColour = Colors.GetWindColor(CInt(WindSpeedNew(c.X, c.Y, SelectedAlt)), 50)
            Else
                c.windDirection = WindHeading(c.X, c.Y)
                c.windSpeed = WindSpeed(c.X, c.Y)
                c.WindSpeedColour = Colors.GetWindColor(CInt(WindSpeed(c.X, c.Y)), 50)
            End If

            ' Colours are rebuilt from the arrays, not from the Cell fields. This keeps them tied
            ' to the model values even where a Cell field was rounded above.
            c.TypeColour = Colors.GetTypeColor(WeatherType(c.X, c.Y), 50)
            c.PressureColour = Colors.GetPressColor(Pressure(c.X, c.Y), 50)
            c.TemperatureColour = Colors.GetTempColor(CInt(Temperature(c.X, c.Y)), 50)
            c.CBaseColour = Colors.GetCBaseColor(CInt(CumulusBase(c.X, c.Y)), 50)
            c.CDensityColour = Colors.GetCDensityColor(CumulusDensity(c.X, c.Y), 50)
            c.CSizeColour = Colors.GetCSizeColor(CInt(CumulusSize(c.X, c.Y)), 50)
            c.HasTowerColour = Colors.GetHasTowerColor(HasTowerCumulus(c.X, c.Y), 50)
            c.HasShowerColour = Colors.GetHasTowerColor(HasShowerCumulus(c.X, c.Y), 50)
            c.FogEndColour = Colors.GetFogEndColor(CInt(FogEndBelowLayerMapData(c.X, c.Y)), 50)
            c.FogZColour = Colors.GetFogAltColor(CInt(FogLayerZ(c.X, c.Y)), 50)

        Next
    End Sub

    Private Sub Map1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Map1.MouseHover
        ' Focusing the map on hover lets it take keyboard and mouse-wheel input without a click
        ' first.
        If Map1.Focused = False Then Map1.Focus()
    End Sub

    Private Sub btnAnimation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnimation.Click
        ' RunAnimation checks blnRun at the top of every pass, so clearing it ends the loop at the
        ' next pass.
        If blnRun Then
            btnAnimation.Text = "Run Animation"
            blnRun = False
            If bgwAnim.IsBusy AndAlso bgwAnim.WorkerSupportsCancellation Then
                ' CancelAsync only sets CancellationPending, which RunAnimation does not read.
                ' Stopping therefore takes effect through blnRun.
                bgwAnim.CancelAsync()
            End If
        Else
            btnAnimation.Text = "Stop Animation"
            blnRun = True
            bgwAnim.WorkerSupportsCancellation = True
            bgwAnim.WorkerReportsProgress = True
            ' RunWorkerAsync raises DoWork on a thread-pool thread, so RunAnimation runs off the
            ' UI thread.
            bgwAnim.RunWorkerAsync()
        End If

    End Sub

    Private Sub btnSetMove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetMove.Click
        Dim f As New fclsMovement
        f.m_MoveDir = MoveDir
        f.m_MoveSpd = MoveSpd
        ' The dialog starts from the current values and writes them back only on OK. Cancel leaves
        ' MoveDir and MoveSpd untouched.
        If f.ShowDialog = DialogResult.OK Then
            ' RunAnimation reads MoveDir and MoveSpd on every pass, so a change made while the
            ' animation runs applies from the next pass.
            MoveDir = f.m_MoveDir
            MoveSpd = f.m_MoveSpd
            lblMovement.Text = "Dir: " & MoveDir & " Spd: " & MoveSpd
        End If
    End Sub

    Private Sub bgwAnim_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwAnim.DoWork
        ' This call returns when the loop has run all its passes or blnRun has been cleared.
        RunAnimation()
        ' The work has already finished here. CancelAsync only sets CancellationPending, and the
        ' worker completes when this handler returns.
        bgwAnim.CancelAsync()
    End Sub


    ''' <summary>
    ''' A parameterless delegate that wraps lambdas for Me.Invoke, which runs them on the UI thread
    ''' that owns the controls.
    ''' </summary>
    Private Delegate Sub VoidCallback()

    ''' <summary>
    ''' Each pass advances campaign time by CampaignMinutes, shifts the original grid by the drift
    ''' over the minutes elapsed and redraws the map. The loop runs max + 1 times unless blnRun is
    ''' cleared.
    ''' </summary>
    Private Sub RunAnimation()
        ' TimeNow starts at 0, so after pass n it holds n * CampaignMinutes.
        Dim TimeNow As UInteger
        ' The / operator divides as Double, and CType rounds the quotient to the nearest UInteger.
        Dim max As UInteger = CType(CampaignLib.INFINITE_TIME / CampaignLib.CampaignMinutes, UInteger)
        For i As UInteger = 0 To max
            If blnRun = False Then Exit For
            TimeNow += 1 * CampaignLib.CampaignMinutes
            ' Invoke is synchronous. Each call blocks the worker until the UI thread has run the
            ' lambda, and that includes this empty one.
            Me.Invoke(New VoidCallback(Sub()
                                       End Sub))
            Me.Invoke(New VoidCallback(Sub()
                                           lblMovement.Text = "Dir: " & MoveDir & " Spd: " & MoveSpd
                                       End Sub))

            Dim x, y As Integer
            ' Integer division of TimeNow by CampaignMinutes gives the pass number n. GetShift
            ' multiplies its per-minute distance by it, so on pass 3 it receives 3.
            GetShift(TimeNow \ CampaignLib.CampaignMinutes, MoveDir, MoveSpd, x, y)
            Dim cellx, celly As Single
            ' Dividing the offset by CELLSIZE turns it into cells. For example, x = -2.5 *
            ' CELLSIZE gives cellx = -2.5.
            cellx = x / CELLSIZE
            celly = y / CELLSIZE
            ' Each iteration corrects one axis by one grid width and repeats until both axes are
            ' in range. For example, cellx = -3 becomes XCELLS - 3. A value exactly equal to
            ' XCELLS or YCELLS passes unchanged.
            Do
                If cellx > XCELLS Then
                    cellx -= XCELLS
                ElseIf cellx < 0 Then
                    cellx += XCELLS
                ElseIf celly > YCELLS Then
                    celly -= YCELLS
                ElseIf celly < 0 Then
                    celly += YCELLS
                Else
                    Exit Do
                End If
            Loop

            ' ShiftAllCells takes Integers, so the Single values are converted with rounding of
            ' halves to even: 2.5 becomes 2 and 3.5 becomes 4.
            ShiftAllCells(cellx, celly)

            If IsNothing(bitThrMap) = False Then
                ' Invoke can throw once the form's handle is gone, for example while the form
                ' closes. Such exceptions are discarded and the loop keeps going.
                Try
                    Me.Invoke(New VoidCallback(Sub()
                                                   Map1.InitalizeImage(bitThrMap)
                                               End Sub))
                Catch ex As Exception
                    'this is generally ok.
                End Try
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the drift offset through the ByRef X and Y parameters.
    ''' </summary>
    Private Sub GetShift(ByVal min As UInteger, ByVal MoveDir As Integer, ByVal MoveSpd As Integer,
                              ByRef X As Integer, ByRef Y As Integer)
        ' Speed / 60 gives a per-minute distance, and NM_TO_FT turns it into feet. CInt
        ' rounds that per-minute figure before it is multiplied by min, so the rounding error
        ' grows with min.
        Dim Dist As Integer = CType(CInt(MoveSpd / 60 * CampaignLib.NM_TO_FT) * min, Integer)
        ' The Integer distance times the UInteger min widens to Long. CType back to Integer throws
        ' OverflowException if the product exceeds the Integer range.
        X = CInt(Cos(MoveDir * CampaignLib.DTR) * Dist)
        ' With X from the cosine and Y from the negated sine, MoveDir 0 gives X = Dist and Y = 0,
        ' while MoveDir 90 gives X = 0 and Y = -Dist.
        Y = CInt(Sin(MoveDir * CampaignLib.DTR) * Dist * -1)
    End Sub

    ''' <summary>
    ''' Rebuilds each working array from its *Org counterpart, so every call places the grid
    ''' relative to the original rather than stacking on the previous shift. Target [y, x] takes the
    ''' source value at [y + ShiftY, x + ShiftX], wrapped around.
    ''' </summary>
    Private Sub ShiftAllCells(ByVal ShiftX As Integer, ByVal ShiftY As Integer)
        Dim TrueX, TrueY As Integer

        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                TrueY = y + ShiftY
                TrueX = x + ShiftX
                ' A single add or subtract of the grid width wraps correctly for shifts from
                ' -XCELLS to XCELLS, the range RunAnimation passes. For example, x = XCELLS - 1
                ' with ShiftX = 2 reads column 1, and a shift of exactly XCELLS reads the same
                ' column as no shift.
                If TrueX < 0 Then
                    TrueX = XCELLS + TrueX
                ElseIf TrueX > XCELLS - 1 Then
                    TrueX = TrueX - XCELLS
                End If
                If TrueY < 0 Then
                    TrueY = YCELLS + TrueY
                ElseIf TrueY > YCELLS - 1 Then
                    TrueY = TrueY - YCELLS
                End If
                ' These arrays are indexed row first, as [y, x], with y running over YCELLS and x
                ' over XCELLS.
                WeatherType(y, x) = WeatherTypeOrg(TrueY, TrueX)
            Next
        Next

        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                TrueY = y + ShiftY
                TrueX = x + ShiftX
                If TrueX < 0 Then
                    TrueX = XCELLS + TrueX
                ElseIf TrueX > XCELLS - 1 Then
                    TrueX = TrueX - XCELLS
                End If
                If TrueY < 0 Then
                    TrueY = YCELLS + TrueY
                ElseIf TrueY > YCELLS - 1 Then
                    TrueY = TrueY - YCELLS
                End If
                Pressure(y, x) = PressureOrg(TrueY, TrueX)
            Next
        Next

        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                TrueY = y + ShiftY
                TrueX = x + ShiftX
                If TrueX < 0 Then
                    TrueX = XCELLS + TrueX
                ElseIf TrueX > XCELLS - 1 Then
                    TrueX = TrueX - XCELLS
                End If
                If TrueY < 0 Then
                    TrueY = YCELLS + TrueY
                ElseIf TrueY > YCELLS - 1 Then
                    TrueY = TrueY - YCELLS
                End If
                Temperature(y, x) = TemperatureOrg(TrueY, TrueX)
            Next
        Next

        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                TrueY = y + ShiftY
                TrueX = x + ShiftX
                If TrueX < 0 Then
                    TrueX = XCELLS + TrueX
                ElseIf TrueX > XCELLS - 1 Then
                    TrueX = TrueX - XCELLS
                End If
                If TrueY < 0 Then
                    TrueY = YCELLS + TrueY
                ElseIf TrueY > YCELLS - 1 Then
                    TrueY = TrueY - YCELLS
                End If
                ' In ten-level mode all levels 0 to 9 are copied, so every altitude drifts
                ' together.
                If MinorPart >= 34 And build > 17665 Then
                    For idx As Integer = 0 To 9
                        WindSpeedNew(y, x, idx) = WindSpeedOrgNew(TrueY, TrueX, idx)
                    Next
                Else
                    WindSpeed(y, x) = WindSpeedOrg(TrueY, TrueX)
                End If
            Next
        Next

        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                TrueY = y + ShiftY
                TrueX = x + ShiftX
                If TrueX < 0 Then
                    TrueX = XCELLS + TrueX
                ElseIf TrueX > XCELLS - 1 Then
                    TrueX = TrueX - XCELLS
                End If
                If TrueY < 0 Then
                    TrueY = YCELLS + TrueY
                ElseIf TrueY > YCELLS - 1 Then
                    TrueY = TrueY - YCELLS
                End If
                If MinorPart >= 34 And build > 17665 Then
                    For idx As Integer = 0 To 9
                        WindHeadingNew(y, x, idx) = WindHeadingOrgNew(TrueY, TrueX, idx)
                    Next
                Else
                    WindHeading(y, x) = WindHeadingOrg(TrueY, TrueX)
                End If
            Next
        Next
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
