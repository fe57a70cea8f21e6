' Writes the weather map's grids to disk as tab-separated text or as a binary stream of four-byte
' values, exports the map picture as PNG, and reads the text form back. Every grid is indexed (y,
' x) and written with x in the outer loop, so the readers fill the same cells the writers walk.
' Which binary sections are written depends on the shared fields FileVersion, MinorPart and Build.
' Reading chains one parser per text block on the form's arrLines field, each starting at the line
' the previous one returns, and then derives the cloud, fog and layered wind grids from what was
' read.
#Region "Option Statements"

Option Explicit On
Option Infer Off

#End Region

#Region "Imports Statements"

Imports System.IO

#End Region

Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

#Region "Form Menu Handlers"

    ' MENU FILE

    Private Sub SaveMFile(ByVal SaveFile As String)

        'Eventually block at the top
        Me.Cursor = Cursors.WaitCursor

        ' The whole text is built in this string before the file is opened, and these steps sit
        ' outside the Try below, so an exception here propagates without anything being written.
        Dim strNew As String

        strNew = "###########################################" & vbCrLf
        strNew = strNew & "############# WEATHER MAP DATA #############" & vbCrLf
        strNew = strNew & "###########################################" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "#" & vbCrLf

#Region "Add data"

        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "# NBR X CELLS" & vbCrLf
        ' GetXCells takes the first line not starting with "#" whose first word is numeric, so the
        ' X count must be the first such line. GetYCells then searches from the line after it and
        ' finds the Y count here, at index 10.
        strNew = strNew & XCELLS & vbCrLf
        strNew = strNew & "# NBR Y CELLS" & vbCrLf
        strNew = strNew & YCELLS & vbCrLf
        strNew = strNew & "#" & vbCrLf
        ' Each grid block starts with these three comment lines, and the block readers' skip loop
        ' lands on the first data row for this layout, as traced in GetWeatherType. With a single
        ' comment line, that loop would skip the first row.
        strNew = strNew & "# WEATHER TYPE" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        ' Line x holds cells (0,x) to (YCELLS-1,x), with a tab between values and none after the
        ' last. For example, XCELLS 3 and YCELLS 2 give three lines of two values each.
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                strNew = strNew & WeatherType(y, x).ToString
                If y <> YCELLS - 1 Then strNew = strNew & vbTab
            Next
            strNew = strNew & vbCrLf
        Next

        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "# PRESSURE" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' GetPressure reads this back with CInt, so a fractional value comes back rounded,
                ' e.g. 1013.6 as 1014.
                strNew = strNew & Pressure(y, x).ToString
                If y <> YCELLS - 1 Then strNew = strNew & vbTab
            Next
            strNew = strNew & vbCrLf
        Next

        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "# TEMPERATURE" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' ToString here and CSng in GetTemperature both use the current culture's number
                ' format.
                strNew = strNew & Temperature(y, x).ToString
                If y <> YCELLS - 1 Then strNew = strNew & vbTab
            Next
            strNew = strNew & vbCrLf
        Next

        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "# WINDSPEED" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        ' Builds with layered wind paint only the layered grids, so their ground level is written.
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' With MinorPart 34 and Build 17666, level 0 of WindSpeedNew is written; at Build
                ' 17665 or MinorPart 33, the single-level WindSpeed is written instead.
                strNew = strNew & If(MinorPart >= 34 And Build > 17665, WindSpeedNew(y, x, 0), WindSpeed(y, x)).ToString
                If y <> YCELLS - 1 Then strNew = strNew & vbTab
            Next
            strNew = strNew & vbCrLf
        Next

        strNew = strNew & "#" & vbCrLf
        strNew = strNew & "# WINDHEADING" & vbCrLf
        strNew = strNew & "#" & vbCrLf
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' This is the same test as in the speed block, so speed and heading always come
                ' from the same pair of grids.
                strNew = strNew & If(MinorPart >= 34 And Build > 17665, WindHeadingNew(y, x, 0), WindHeading(y, x)).ToString
                If y <> YCELLS - 1 Then strNew = strNew & vbTab
            Next
            strNew = strNew & vbCrLf
        Next
#End Region

#Region "Save data"

        Try

            ' CreateText replaces an existing file of that name.
            Using blk As IO.StreamWriter = System.IO.File.CreateText(SaveFile)

                blk.Write(strNew)
                blk.Flush()
            End Using
            Me.Cursor = Cursors.Arrow

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            ' The error is only shown to the user; the Sub still returns normally, so the caller
            ' gets no sign that the save failed.
            MessageBox.Show("Error saving file!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Arrow

#End Region

    End Sub
    ''' <summary>
    ''' Builds the binary file in this order: FileVersion from version 3; Year, Month and Day under
    ''' the test below; XCELLS and YCELLS; eight whole-map values from version 5; the weather type,
    ''' pressure and temperature grids; the wind speed and heading grids; the four cumulus grids
    ''' from version 5; shower flags from version 7; the fog grid from version 5; and FogLayerZ from
    ''' version 8.
    ''' </summary>
    Private Sub SaveFFile(ByVal SaveFile As String)
        'Eventually block at the top
        Me.Cursor = Cursors.WaitCursor


#Region "Convert data to byte and create array"

        ' Each field below grows the array by four bytes and copies the first four bytes GetBytes
        ' returns, at offset n. The bytes are in the machine's byte order, which is little-endian
        ' on x86 and x64.
        Dim OutArray() As Byte = New Byte() {}
        Dim n As Integer = 0

        '---- FileVersion ----
        If FileVersion >= 3 Then
            ' Below version 3 no version word is written, so such a file begins with XCELLS.
            Dim bytFileVersion() As Byte = BitConverter.GetBytes(Me.FileVersion)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytFileVersion, 0, OutArray, n, 4)
            n = n + 4
        End If
        '---- FileVersion ----

        '---- Year/Month/Day ----
        If FileVersion >= 6 And Me.MinorPart >= 35 And Me.Build > 20383 And Me.Build < 20905 Then

            ' This block is reached only at version 6 or above, with MinorPart from 35 and Build
            ' 20384 to 20904; Build 20905 writes no date even at version 8. The numeric boxes are
            ' copied into Year, Month and Day first, so those fields keep the shown values after
            ' the save.
            Year = CInt(numYear.Value)
            Month = CInt(numMonth.Value)
            Day = CInt(numDay.Value)

            Dim bytYear() As Byte = BitConverter.GetBytes(Me.Year)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytYear, 0, OutArray, n, 4)
            n = n + 4

            Dim bytMonth() As Byte = BitConverter.GetBytes(Me.Month)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytMonth, 0, OutArray, n, 4)
            n = n + 4

            Dim bytDay() As Byte = BitConverter.GetBytes(Me.Day)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytDay, 0, OutArray, n, 4)
            n = n + 4

        End If
        '---- Year/Month/Day ----

        '---- XCELLS ----
        Dim bytXCELLS() As Byte = BitConverter.GetBytes(Me.XCELLS)
        ' XCELLS sits at offset 0 below version 3, at offset 4 from version 3, and at offset 16
        ' when the date block is written.
        Array.Resize(OutArray, OutArray.Length + 4)
        Array.Copy(bytXCELLS, 0, OutArray, n, 4)
        n = n + 4

        '---- YCELLS ----
        Dim bytYCELLS() As Byte = BitConverter.GetBytes(Me.YCELLS)
        Array.Resize(OutArray, OutArray.Length + 4)
        Array.Copy(bytYCELLS, 0, OutArray, n, 4)
        n = n + 4

        If FileVersion >= 5 Then
            ' This block adds 32 bytes: four whole-map values, then Map_ContrailLayer entries 0 to
            ' 3.
            Dim bytMap_Wind_Heading() As Byte = BitConverter.GetBytes(Me.Map_Wind_Heading)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytMap_Wind_Heading, 0, OutArray, n, 4)
            n = n + 4

            Dim bytMap_Wind_Speed() As Byte = BitConverter.GetBytes(Me.Map_Wind_Speed)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytMap_Wind_Speed, 0, OutArray, n, 4)
            n = n + 4

            Dim bytMap_StratusZ_Fair() As Byte = BitConverter.GetBytes(Me.Map_StratusZ_Fair)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytMap_StratusZ_Fair, 0, OutArray, n, 4)
            n = n + 4

            Dim bytMap_StratusZ_Incl() As Byte = BitConverter.GetBytes(Me.Map_StratusZ_Incl)
            Array.Resize(OutArray, OutArray.Length + 4)
            Array.Copy(bytMap_StratusZ_Incl, 0, OutArray, n, 4)
            n = n + 4

            For i As Integer = 0 To 3
                Dim bytMap_ContrailLayer() As Byte = BitConverter.GetBytes(Me.Map_ContrailLayer(i))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytMap_ContrailLayer, 0, OutArray, n, 4)
                n = n + 4
            Next
        End If


        '---- WeatherType ----
        For x As Integer = 0 To XCELLS - 1
            ' Cells go x outer, y inner, as in SaveMFile. For XCELLS 2 and YCELLS 3 the order is
            ' (0,0), (1,0), (2,0), (0,1), (1,1), (2,1), which makes 24 bytes per grid.
            For y As Integer = 0 To YCELLS - 1
                Dim bytWeatherType() As Byte = BitConverter.GetBytes(Me.WeatherType(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytWeatherType, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- WeatherType ----

        '---- Pressure ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' CSng makes each pressure value a four-byte float, whatever the field's own type.
                Dim bytPressure() As Byte = BitConverter.GetBytes(CSng(Me.Pressure(y, x)))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytPressure, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- Pressure ----

        '---- Temperature ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim bytTemperature() As Byte = BitConverter.GetBytes(Me.Temperature(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytTemperature, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- Temperature ----

        '---- WindSpeed ----
        If FileVersion < 3 Then
            ' Below version 3, one level per cell is written, taken from the single-level grid.
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytWindSpeed() As Byte = BitConverter.GetBytes(Me.WindSpeed(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytWindSpeed, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
        Else
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    ' Each cell gets ten levels, with the level innermost. Level L of cell (y,x)
                    ' sits at ((x*YCELLS + y)*10 + L)*4 in this section, so with YCELLS 3, cell
                    ' (1,0) level 2 is at byte 48.
                    For layer As Integer = 0 To 9
                        Dim bytWindSpeed() As Byte = BitConverter.GetBytes(Me.WindSpeedNew(y, x, layer))
                        Array.Resize(OutArray, OutArray.Length + 4)
                        Array.Copy(bytWindSpeed, 0, OutArray, n, 4)
                        n = n + 4
                    Next
                Next
            Next
        End If
        '---- WindSpeed ----

        '---- WindHeading ----
        If FileVersion < 3 Then
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytWindHeading() As Byte = BitConverter.GetBytes(Me.WindHeading(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytWindHeading, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
        Else
            ' This uses the same ten-level layout as the speed section and follows right after it.
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    For layer As Integer = 0 To 9
                        Dim bytWindHeading() As Byte = BitConverter.GetBytes(Me.WindHeadingNew(y, x, layer))
                        Array.Resize(OutArray, OutArray.Length + 4)
                        Array.Copy(bytWindHeading, 0, OutArray, n, 4)
                        n = n + 4
                    Next
                Next
            Next
        End If
        '---- WindHeading ----

        If FileVersion >= 5 Then

            '---- CumulusBase ----
            For x As Integer = 0 To XCELLS - 1
                ' A base held as -3000 is saved as 3000, so the sign does not come back from the
                ' file.
                For y As Integer = 0 To YCELLS - 1
                    'use absolute value, as TORSATRA fetches all data as absolute values
                    Dim bytCumulusBase() As Byte = BitConverter.GetBytes(Math.Abs(Me.CumulusBase(y, x)))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytCumulusBase, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
            '---- CumulusBase ----

            '---- CumulusDensity ----
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytCumulusDensity() As Byte = BitConverter.GetBytes(Me.CumulusDensity(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytCumulusDensity, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
            '---- CumulusDensity ----

            '---- CumulusSize ----
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytCumulusSize() As Byte = BitConverter.GetBytes(Me.CumulusSize(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytCumulusSize, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
            '---- CumulusSize ----

            '---- HasTowerCumulus ----
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytHasTowerCumulus() As Byte = BitConverter.GetBytes(Me.HasTowerCumulus(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytHasTowerCumulus, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
            '---- HasTowerCumulus ----
        End If


        ' Shower flags sit between the tower flags and the fog grid. From version 7 the fog grid
        ' therefore starts XCELLS*YCELLS*4 bytes later than at version 5 or 6.
        If FileVersion >= 7 Then
            '---- HasShowerCumulus ----

            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytHasShowerCumulus() As Byte = BitConverter.GetBytes(Me.HasShowerCumulus(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytHasShowerCumulus, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next

        End If
        '---- FogEndBelowLayerMapData ----

        If FileVersion >= 5 Then

            ' The fog grid is still written from version 5, after the shower block when that block
            ' is present.
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytFogEndBelowLayerMapData() As Byte = BitConverter.GetBytes(Me.FogEndBelowLayerMapData(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytFogEndBelowLayerMapData, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next
        End If
        '---- FogEndBelowLayerMapData ----

        ' new in version 8
        '---- FogLayerZ ----
        If FileVersion >= 8 Then
            ' FogLayerZ comes last, so files below version 8 end right after the fog grid.
            For x As Integer = 0 To XCELLS - 1
                For y As Integer = 0 To YCELLS - 1
                    Dim bytFogLayerZ() As Byte = BitConverter.GetBytes(Me.FogLayerZ(y, x))
                    Array.Resize(OutArray, OutArray.Length + 4)
                    Array.Copy(bytFogLayerZ, 0, OutArray, n, 4)
                    n = n + 4
                Next
            Next

        End If

        '---- FogLayerZ ----

#End Region

#Region "Write to File"

        ' With XCELLS 2 and YCELLS 3 at version 3, the array holds 564 bytes: 12 for the version
        ' word and cell counts, 72 for three one-level grids and 480 for two ten-level wind grids.
        Try
            ' FileMode.Create truncates an existing file, so saving a smaller map leaves no stale
            ' bytes at the end.
            Using Writer As System.IO.FileStream = New System.IO.FileStream(SaveFile, FileMode.Create)

                Writer.Write(OutArray, 0, OutArray.Length)
                Writer.Close()
                Me.Cursor = Cursors.Arrow

            End Using


        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            MessageBox.Show("Error saving file!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Arrow

#End Region

    End Sub

    ''' <summary>
    ''' Writes the same bytes SaveFFile writes below version 3: no version word, the two cell counts
    ''' ahead of all grids, then five one-level grids in the same x-outer order.
    ''' </summary>
    Private Sub SaveFFileOld(ByVal SaveFile As String)
        'Eventually block at the top
        Me.Cursor = Cursors.WaitCursor

        ' Bytes total in Footer
        '---- WeatherType = Integer (4 Bytes each) ----
        '---- Pressure = Single (4 Bytes each) ----
        '---- Temperature = Single (4 Bytes each) ----
        '---- WindSpeed = Single (4 bytes each) ----
        '---- WindHeading = Single (4 bytes each) ----
        '---- XCELLS = Integer (4 Bytes) ----
        '---- YCELLS = Integer (4 Bytes) ---

#Region "Convert data to byte and create array"

        ' As in SaveFFile, the array starts empty, so n always equals OutArray.Length.
        Dim OutArray() As Byte = New Byte() {}
        Dim n As Integer = 0
        '---- XCELLS ----
        Dim bytXCELLS() As Byte = BitConverter.GetBytes(Me.XCELLS)
        Array.Resize(OutArray, OutArray.Length + 4)
        Array.Copy(bytXCELLS, 0, OutArray, n, 4)
        n = n + 4

        '---- YCELLS ----
        Dim bytYCELLS() As Byte = BitConverter.GetBytes(Me.YCELLS)
        Array.Resize(OutArray, OutArray.Length + 4)
        Array.Copy(bytYCELLS, 0, OutArray, n, 4)
        n = n + 4


        '---- WeatherType ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim bytWeatherType() As Byte = BitConverter.GetBytes(Me.WeatherType(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytWeatherType, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- WeatherType ----

        '---- Pressure ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim bytPressure() As Byte = BitConverter.GetBytes(CSng(Me.Pressure(y, x)))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytPressure, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- Pressure ----

        '---- Temperature ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim bytTemperature() As Byte = BitConverter.GetBytes(Me.Temperature(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytTemperature, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- Temperature ----

        '---- WindSpeed ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                ' Only the single-level wind grids are written here, whatever MinorPart and Build
                ' are.
                Dim bytWindSpeed() As Byte = BitConverter.GetBytes(Me.WindSpeed(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytWindSpeed, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- WindSpeed ----

        '---- WindHeading ----
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim bytWindHeading() As Byte = BitConverter.GetBytes(Me.WindHeading(y, x))
                Array.Resize(OutArray, OutArray.Length + 4)
                Array.Copy(bytWindHeading, 0, OutArray, n, 4)
                n = n + 4
            Next
        Next
        '---- WindHeading ----

#End Region

#Region "Write to File"

        ' For XCELLS 2 and YCELLS 3 the file is 8 + 5*24 = 128 bytes.
        Try
            Using Writer As System.IO.FileStream = New System.IO.FileStream(SaveFile, FileMode.Create)

                Writer.Write(OutArray, 0, OutArray.Length)
                Writer.Close()
                Me.Cursor = Cursors.Arrow

            End Using


        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            MessageBox.Show("Error saving file!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Arrow

#End Region

    End Sub

    ''' <summary>
    ''' Saves the picture of the map with the current layer, at the background's own size, as a PNG
    ''' file under the name the user picks. The map's own name with .png is offered first.
    ''' </summary>
    Private Sub SaveWx()
        Dim dlgSaveWx As SaveFileDialog = New System.Windows.Forms.SaveFileDialog

        With dlgSaveWx
            .InitialDirectory = MissionPath
            ' For a map file named a.map, the dialog offers a.png.
            .FileName = Path.ChangeExtension(MapFileName, ".png")
            .DefaultExt = ".png"
            .Filter = "png|*.png"
        End With

        ' If the user cancels, nothing is written.
        If dlgSaveWx.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Using disposes the bitmap from GetImage once it has been saved.
            Using bmpWx As Bitmap = Map1.GetImage()
                bmpWx.Save(dlgSaveWx.FileName, Imaging.ImageFormat.Png)
            End Using
        End If

    End Sub

#End Region

#Region "Form and Control Events"

    ''' <summary>
    ''' Takes the unsaved mark off the form's title and clears blnNeedSave.
    ''' </summary>
    Private Sub RemoveStar()
        Dim s As String = Text
        ' Only one trailing star is removed, e.g. "Map*" becomes "Map". A title without a star
        ' stays as it is, but the flag is cleared either way.
        If Mid(s, s.Length, 1) = "*" Then
            s = Mid(s, 1, s.Length - 1)
            Text = s
        End If
        blnNeedSave = False
        ' Save is disabled together with clearing the flag; Save As stays, as after an open.
        mnuSave.Enabled = False
    End Sub

#End Region

#Region "Read data from .m file"

    ''' <summary>
    ''' Reads a .map as SaveMFile writes it and returns ReadFMapData's codes. The text holds what a
    ''' version 0 .fmap holds, so cloud and fog take the defaults ReadFMapData gives a file before
    ''' version 5 (entry 0 for any other type), and the one wind level is fanned out as it does.
    ''' </summary>
    Private Function ReadMMapData(ByVal fileName As String) As Integer
        ' Returns 5 for a missing or unreadable file, 4 when the cell counts or grids can't be
        ' parsed, 2 when the counts differ from the theater's, and -1 once everything is read.
        If File.Exists(fileName) = False Then Return 5
        ' ClearValues runs after the existence check. A missing file therefore leaves the grids as
        ' they were, while a file that exists but can't be read returns 5 after the clear.
        ClearValues()
        Try
            arrLines = File.ReadAllLines(fileName)
        Catch ex As Exception
            Return 5
        End Try
        ' One Nothing line more at the end, where GetWindHeading stops.
        ReDim Preserve arrLines(arrLines.Length)
        ' Any exception from the block parsers, such as an index past the end of arrLines, becomes
        ' code 4.
        Try
            Dim yLine As Integer = GetYCells(arrLines, GetXCells(arrLines, 0) + 1)
            If yLine < 0 Then Return 4
            lblXcells.Text = "Cells X: " & XCELLS & ExtraSpace
            lblYCells.Text = "Cells Y: " & YCELLS & ExtraSpace
            ' When 2 is returned, XCELLS, YCELLS and both labels already hold the file's values.
            If (XCELLS <> TheaterXCells) Or (YCELLS <> TheaterYCells) Then Return 2
            ' Each parser returns the line just after its data rows, where the next block's
            ' comment lines begin, and that line becomes the next parser's start.
            GetWindHeading(arrLines, GetWindSpeed(arrLines, GetTemperature(arrLines, GetPressure(arrLines, GetWeatherType(arrLines, yLine + 1)))))
        Catch ex As Exception
            Return 4
        End Try
        ' Weather type 3, for example, gives base 2500, density 9, size 2, no tower and fog 10.
        ' Types outside 1 to 4 take entry 0.
        For x As Integer = 0 To XCELLS - 1
            For y As Integer = 0 To YCELLS - 1
                Dim t As Integer = WeatherType(y, x)
                If t < 1 Or t > 4 Then t = 0
                CumulusBase(y, x) = {8000, 8000, 5000, 2500, 1000}(t)
                CumulusDensity(y, x) = {5, 1, 5, 9, 13}(t)
                CumulusSize(y, x) = {5, 5, 3, 2, 1}(t)
                HasTowerCumulus(y, x) = If(t = 4, 1, 0)
                FogEndBelowLayerMapData(y, x) = {30, 80, 30, 10, 5}(t)
                For i As Integer = 0 To 9
                    ' Each level i adds 2.5 to the speed and 4 to the heading, so ground 10 at 270
                    ' becomes 32.5 at 306 for level 9. Headings are not brought back under 360.
                    WindSpeedNew(y, x, i) = WindSpeed(y, x) + 2.5F * i
                    WindHeadingNew(y, x, i) = WindHeading(y, x) + 4.0F * i
                Next
            Next
        Next
        ' The map is marked as version 0 before SetFileVersion runs.
        FileVersion = 0
        SetFileVersion()
        Return -1
    End Function

    ''' <summary>
    ''' Returns the index of the first line from Start that doesn't begin with "#" and whose first
    ''' word is numeric, and sets XCELLS from that word by CInt. If no such line is found, it
    ''' returns -1 and leaves XCELLS alone. The lines come from the arrLines field, not from the
    ''' arrLine parameter.
    ''' </summary>
    Private Function GetXCells(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s
        Dim CellsLine As Integer = -1

        For n As Integer = Start To arrLines.Length - 1
            s = arrLines(n)
            If Mid(s, 1, 1) <> "#" Then
                Dim TmpS As String = FirstWord(s)
                If IsNumeric(TmpS) Then
                    XCELLS = CInt(TmpS)
                    CellsLine = n
                    Exit For
                End If
            End If
        Next
        Return CellsLine
    End Function
    ''' <summary>
    ''' Uses the same search as GetXCells but sets YCELLS. It is called from the line after the X
    ''' count so that it doesn't find that number again.
    ''' </summary>
    Private Function GetYCells(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s
        Dim CellsLine As Integer = -1

        For n As Integer = Start To arrLines.Length - 1
            s = arrLines(n)
            If Mid(s, 1, 1) <> "#" Then
                Dim TmpS As String = FirstWord(s)
                If IsNumeric(TmpS) Then
                    YCELLS = CInt(TmpS)
                    CellsLine = n
                    Exit For
                End If
            End If
        Next
        Return CellsLine
    End Function

    ''' <summary>
    ''' Reads XCELLS rows of YCELLS values into WeatherType(k, n), where k is the word and n the
    ''' row, and returns the line after the rows.
    ''' </summary>
    Private Function GetWeatherType(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s As String
        Dim Tmp As String
        Dim line_found As Integer = -1

        ' The probe is Start + n while Start also grows, so it moves two lines per comment line.
        ' From 11 it probes 11 and 13, then stops at data row 15 with Start at 13; the +1 below
        ' makes 14, the first data row, the start.
        For n As Integer = 0 To arrLines.Length - 1
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then Exit For
            Start = Start + 1
        Next

        Start = Start + 1

        ' n runs to XCELLS, one past the last row. That extra probe normally lands on the next
        ' block's first "#" line and is skipped.
        For n As Integer = 0 To XCELLS
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then
                ' A row with the wrong number of values is only reported; reading goes on with
                ' whatever words the row has.
                If WordCount(s) <> YCELLS Then MessageBox.Show("Line does not contain the correct amount of values.", "WeatherType error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If n > XCELLS Then Exit For

                For k As Integer = 0 To YCELLS
                    Tmp = FirstWord(s)
                    s = CutFirstWord(s)
                    ' A non-numeric word leaves its cell as it was.
                    If IsNumeric(Tmp) Then WeatherType(k, n) = CInt(Tmp)
                Next
            End If
            line_found = n + Start
        Next

        Return line_found
    End Function

    ''' <summary>
    ''' Walks the pressure block the same way GetWeatherType walks its block.
    ''' </summary>
    Private Function GetPressure(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s As String
        Dim Tmp As String
        Dim line_found As Integer = -1

        For n As Integer = 0 To arrLines.Length - 1
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then Exit For
            Start = Start + 1
        Next

        Start = Start + 1

        For n As Integer = 0 To XCELLS
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then
                If WordCount(s) <> YCELLS Then MessageBox.Show("Line does not contain the correct amount of values.", "Pressure error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If n > XCELLS Then Exit For

                For k As Integer = 0 To YCELLS - 1
                    Tmp = FirstWord(s)
                    s = CutFirstWord(s)
                    ' CInt rounds halves to even, so 1012.5 reads as 1012.
                    If IsNumeric(Tmp) Then Pressure(k, n) = CInt(Tmp)
                Next
            End If
            line_found = n + Start
        Next

        Return line_found
    End Function
    ''' <summary>
    ''' Walks the temperature block the same way GetWeatherType walks its block.
    ''' </summary>
    Private Function GetTemperature(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s As String
        Dim Tmp As String
        Dim line_found As Integer = -1

        For n As Integer = 0 To arrLines.Length - 1
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then Exit For
            Start = Start + 1
        Next

        Start = Start + 1

        For n As Integer = 0 To XCELLS
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then
                If WordCount(s) <> YCELLS Then MessageBox.Show("Line does not contain the correct amount of values.", "Temperature error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If n > XCELLS Then Exit For

                For k As Integer = 0 To YCELLS - 1
                    Tmp = FirstWord(s)
                    s = CutFirstWord(s)
                    ' CSng keeps fractions and parses them in the current culture.
                    If IsNumeric(Tmp) Then Temperature(k, n) = CSng(Tmp)
                Next
            End If
            line_found = n + Start
        Next

        Return line_found
    End Function
    ''' <summary>
    ''' Walks the wind block the same way, filling the single-level WindSpeed grid that ReadMMapData
    ''' then fans out to ten levels.
    ''' </summary>
    Private Function GetWindSpeed(ByVal arrLine() As String, ByVal Start As Integer) As Integer
        Dim s As String
        Dim Tmp As String
        Dim line_found As Integer = -1

        For n As Integer = 0 To arrLines.Length - 1
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then Exit For
            Start = Start + 1
        Next

        Start = Start + 1

        For n As Integer = 0 To XCELLS
            s = arrLines(Start + n)
            If Mid(s, 1, 1) <> "#" Then
                If WordCount(s) <> YCELLS Then MessageBox.Show("Line does not contain the correct amount of values.", "Wind Speed error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If n > XCELLS Then Exit For

                For k As Integer = 0 To YCELLS - 1
                    Tmp = FirstWord(s)
                    s = CutFirstWord(s)
                    If IsNumeric(Tmp) Then WindSpeed(k, n) = CSng(Tmp)
                Next
            End If
            line_found = n + Start
        Next

        Return line_found
    End Function

#End Region

End Class
