' Loads a weather map file into the form's shared grids, builds a default map for File > New, and
' resets those grids between the two. ReadFMapData reads the whole file into memory and walks it
' with one byte offset: an optional version word, an optional date block, the cell counts, the
' map-wide values, then one 4-byte grid after another. Grids the file's version lacks are filled
' with defaults keyed on each cell's WeatherType. Both loaders start with ClearValues, and each
' ends with FileVersion set from the running build's MinorPart and Build. The cell-count, version
' and date labels and numeric controls are updated as the values are read.
Option Explicit On
Imports System.IO

Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns -1 on success and 5 when the file is missing or cannot be read. It returns 4 when
    ''' the file is too short for the header or for the grids its counts and version call for, and 2
    ''' when its cell counts differ from the theatre's and forceCells is False. The grids are
    ''' cleared before any read, so a failing return after the existence check leaves them zeroed at
    ''' theatre size.
    ''' </summary>
    Private Function ReadFMapData(ByVal FileName As String, ByVal forceCells As Boolean) As Integer
        ' FrmSize is the smallest file length this build accepts for the counts read; TmpFrmSize
        ' is assigned only on the older-build branch.
        Dim FrmSize, TmpFrmSize As Long

        ReadFMapData = -1
        ' The existence check runs before ClearValues, so a missing file leaves the map already in
        ' memory untouched.
        If File.Exists(FileName) = False Then
            ReadFMapData = 5
            Return ReadFMapData
        End If

        ClearValues()

        Dim finfo As New FileInfo(FileName)
        ' The buffer is sized to the file's length at this moment and filled by one Read call;
        ' every later length check measures against this buffer.
        Dim filedata(finfo.Length - 1) As Byte
        Dim ptr As Integer
        Try
            Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                fs.Seek(0, SeekOrigin.Begin)
                fs.Read(filedata, 0, filedata.Length)
                fs.Close()
            End Using
        Catch ex As Exception
            ' Any exception while opening or reading is reported as 5, the same code as a missing
            ' file.
            ReadFMapData = 5
            Exit Function
        End Try

        ' ptr is the single read offset. Every field read advances it by 4, including the two flag
        ' grids read as Int16.
        ptr = 0

        ' Fewer than 12 bytes hold no cells in any version, so the header is not read.
        If filedata.Length < 12 Then
            ReadFMapData = 4
            Exit Function
        End If

        ' A first word above LatestFileVersion is not taken as a version: FileVersion becomes 0
        ' and ptr stays at 0. Those same four bytes are then read as XCELLS, which matches files
        ' written without a version header.
        FileVersion = CInt(BitConverter.ToUInt32(filedata, ptr))
        If FileVersion > LatestFileVersion Then
            FileVersion = 0
        Else
            ptr = ptr + 4
        End If

        ' Only version-6 files opened on builds with MinorPart 35 or more and Build from 20384 to
        ' 20904 carry year, month and day ahead of the cell counts. The 20 bytes checked cover
        ' those three values and the two counts.
        If FileVersion = 6 AndAlso (MinorPart >= 35 And Build > 20383 And Build < 20905) Then
            If filedata.Length < ptr + 20 Then
                ReadFMapData = 4
                Exit Function
            End If
            Year = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            Month = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            Day = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            ' A date part reaches its control only when it lies inside that control's range;
            ' otherwise the control keeps its previous value while Year, Month or Day still holds
            ' the value read.
            If (Year >= numYear.Minimum) And (Year <= numYear.Maximum) Then numYear.Value = Year
            If (Month >= numMonth.Minimum) And (Month <= numMonth.Maximum) Then numMonth.Value = Month
            If (Day >= numDay.Minimum) And (Day <= numDay.Maximum) Then numDay.Value = Day
        End If

        ' When there is no date block, the 12-byte minimum checked above already covers the
        ' version word and both counts.
        XCELLS = BitConverter.ToInt32(filedata, ptr)
        ptr = ptr + 4
        YCELLS = BitConverter.ToInt32(filedata, ptr)
        ptr = ptr + 4

        ' The labels show the file's counts before those counts are validated.
        lblXcells.Text = "Cells X: " & XCELLS & ExtraSpace
        lblYCells.Text = "Cells Y: " & YCELLS & ExtraSpace
        ' A size mismatch returns 2 before any grid is read. With forceCells the map is read at
        ' the file's own counts, so the grids then differ in size from the theatre's.
        If (XCELLS <> TheaterXCells) Or (YCELLS <> TheaterYCells) Then
            If Not forceCells Then
                ReadFMapData = 2
                Exit Function
            End If
        End If

        ' Versions 5 and up add 32 bytes of map-wide values: wind heading, wind speed, two stratus
        ' heights and four contrail layer heights. The speed is the only Single among them.
        If FileVersion >= 5 Then
            If filedata.Length < ptr + 32 Then
                ReadFMapData = 4
                Exit Function
            End If
            Map_Wind_Heading = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            Map_Wind_Speed = BitConverter.ToSingle(filedata, ptr)
            ptr = ptr + 4
            Map_StratusZ_Fair = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            Map_StratusZ_Incl = BitConverter.ToInt32(filedata, ptr)
            ptr = ptr + 4
            For I As Integer = 0 To 3
                Map_ContrailLayer(I) = BitConverter.ToInt32(filedata, ptr)
                ptr = ptr + 4
            Next I
        End If

        ' Every file version holds at least five 4-byte grids of XCELLS * YCELLS cells
        Dim cellLimit As Long = CLng(filedata.Length - ptr) \ 20
        ' Dividing the remaining bytes by 20 bounds the cell counts before any large allocation,
        ' and the product is taken in Long so it cannot overflow. Example: 6,000 bytes left gives
        ' a limit of 300, so 10 by 30 cells passes and 20 by 20 is refused with 4.
        If XCELLS < 0 OrElse YCELLS < 0 OrElse XCELLS > cellLimit OrElse YCELLS > cellLimit OrElse CLng(XCELLS) * CLng(YCELLS) > cellLimit Then
            ReadFMapData = 4
            Exit Function
        End If

        ' On builds with MinorPart 34 or more and Build above 17665, each cell needs three single
        ' grids plus ten wind-speed and ten wind-heading layers, which is 92 bytes. Version 5 adds
        ' 44 bytes and five more grids. Example: 64 by 64 cells needs 376,832 bytes, or 458,796
        ' from version 5.
        If (MinorPart >= 34) And (Build > 17665) Then
            FrmSize = (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + ((CLng(XCELLS) * YCELLS * 4) * 10) + ((CLng(XCELLS) * YCELLS * 4) * 10)
            If FileVersion >= 5 Then
                FrmSize = FrmSize + 7 * 4
                FrmSize = FrmSize + 4 * 4
                FrmSize = FrmSize + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4)
            End If
        Else
            ' Older builds expect five single-value grids, which is 20 bytes per cell.
            FrmSize = (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4) + (CLng(XCELLS) * YCELLS * 4)
            TmpFrmSize = FrmSize
        End If

        ' The whole file length, header included, is compared with FrmSize. On newer builds, a
        ' shortfall sets FileVersion to 0 when the length still reaches TmpFrmSize. The wind loops
        ' then read one value per cell, and every version-gated grid is filled from defaults.
        If filedata.Length < FrmSize Then
            If (MinorPart >= 34) And (Build > 17665) Then
                If filedata.Length >= TmpFrmSize Then
                    FileVersion = 0
                Else
                    ReadFMapData = 4
                    Exit Function
                End If
            Else
                ReadFMapData = 4
                Exit Function
            End If
        End If

        ' ReDim bounds are inclusive, so each grid has YCELLS + 1 rows and XCELLS + 1 columns. The
        ' loops fill only the first YCELLS by XCELLS cells, leaving the last row and column zero.
        ' The file stores each grid X-outer, so consecutive values step through Y for a fixed X.
        ReDim WeatherType(YCELLS, XCELLS)
        Array.Clear(WeatherType, 0, WeatherType.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                WeatherType(Y, X) = BitConverter.ToInt32(filedata, ptr)
                ptr = ptr + 4
            Next Y
        Next X

        ReDim Pressure(YCELLS, XCELLS)
        Array.Clear(Pressure, 0, Pressure.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                Pressure(Y, X) = BitConverter.ToSingle(filedata, ptr)
                ptr = ptr + 4
            Next Y
        Next X

        ReDim Temperature(YCELLS, XCELLS)
        Array.Clear(Temperature, 0, Temperature.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                Temperature(Y, X) = BitConverter.ToSingle(filedata, ptr)
                ptr = ptr + 4
            Next Y
        Next X


        ' Ten layers per cell, indexes 0 to 9; ClearValues and CreateNewMapData size this array
        ' with 11 layers.
        ReDim WindSpeedNew(YCELLS, XCELLS, 9)
        Array.Clear(WindSpeedNew, 0, WindSpeedNew.Length)
        If (MinorPart >= 34) And (Build > 17665) Then
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    ' Files before version 3 hold one wind speed per cell, and the ten layers are
                    ' built from it in steps of 2.5. A stored 5 gives 5, 7.5, 10 and so on up to
                    ' 27.5 at layer 9. Version 3 and later store all ten layers of a cell one
                    ' after another.
                    If (FileVersion < 3) Then
                        Dim tmp As Single = BitConverter.ToSingle(filedata, ptr)

                        ptr = ptr + 4

                        WindSpeedNew(Y, X, 0) = tmp
                        tmp = tmp + 2.5F

                        WindSpeedNew(Y, X, 1) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 2) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 3) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 4) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 5) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 6) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 7) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 8) = tmp
                        tmp = tmp + 2.5F
                        WindSpeedNew(Y, X, 9) = tmp
                    Else
                        For layer As Integer = 0 To 10 - 1
                            WindSpeedNew(Y, X, layer) = BitConverter.ToSingle(filedata, ptr)
                            ptr = ptr + 4
                        Next layer
                    End If
                Next Y
            Next X
        Else
            ' Older builds keep one wind speed per cell in WindSpeed and leave WindSpeedNew zero.
            ReDim WindSpeed(YCELLS, XCELLS)
            Array.Clear(WindSpeed, 0, WindSpeed.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    WindSpeed(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Next Y
            Next X
        End If

        ReDim WindHeadingNew(YCELLS, XCELLS, 9)
        Array.Clear(WindHeadingNew, 0, WindHeadingNew.Length)

        If (MinorPart >= 34 And Build > 17665) Then
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    ' Same rule as for wind speed, but in steps of 4: a stored 300 gives 300, 304
                    ' and so on up to 336 at layer 9.
                    If (FileVersion < 3) Then
                        Dim tmp As Single = BitConverter.ToSingle(filedata, ptr)

                        ptr = ptr + 4

                        WindHeadingNew(Y, X, 0) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 1) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 2) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 3) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 4) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 5) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 6) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 7) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 8) = tmp
                        tmp = tmp + 4.0F
                        WindHeadingNew(Y, X, 9) = tmp
                    Else
                        For layer As Integer = 0 To 10 - 1
                            WindHeadingNew(Y, X, layer) = BitConverter.ToSingle(filedata, ptr)
                            ptr = ptr + 4
                        Next layer
                    End If
                Next Y
            Next X
        Else
            ' Older builds keep one heading per cell in WindHeading and leave WindHeadingNew zero.
            ReDim WindHeading(YCELLS, XCELLS)
            Array.Clear(WindHeading, 0, WindHeading.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    WindHeading(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Next Y
            Next X
        End If


        ' These seven grids are allocated before the loops below because each is filled for every
        ' cell, whether or not the file holds it.
        ReDim CumulusBase(YCELLS, XCELLS)
        Array.Clear(CumulusBase, 0, CumulusBase.Length)
        ReDim CumulusDensity(YCELLS, XCELLS)
        Array.Clear(CumulusDensity, 0, CumulusDensity.Length)
        ReDim CumulusSize(YCELLS, XCELLS)
        Array.Clear(CumulusSize, 0, CumulusSize.Length)
        ReDim HasTowerCumulus(YCELLS, XCELLS)
        Array.Clear(HasTowerCumulus, 0, HasTowerCumulus.Length)
        ReDim HasShowerCumulus(YCELLS, XCELLS)
        Array.Clear(HasShowerCumulus, 0, HasShowerCumulus.Length)


        ReDim FogEndBelowLayerMapData(YCELLS, XCELLS)
        Array.Clear(FogEndBelowLayerMapData, 0, FogEndBelowLayerMapData.Length)
        ReDim FogLayerZ(YCELLS, XCELLS)
        Array.Clear(FogLayerZ, 0, FogLayerZ.Length)

        ' New in file version 5
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                ' Each of the version-gated grids below either reads one 4-byte value per cell or
                ' derives one from WeatherType. The grids must stay in this order because ptr only
                ' moves forward.
                If FileVersion >= 5 Then
                    CumulusBase(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Else
                    ' Derived cloud base: WeatherType 1 gives 8000, 2 gives 5000, 3 gives 2500, 4
                    ' gives 1000, and any other value gives 8000.
                    CumulusBase(Y, X) = 8000
                    If (WeatherType(Y, X) = 1) Then CumulusBase(Y, X) = 8000
                    If (WeatherType(Y, X) = 2) Then CumulusBase(Y, X) = 5000
                    If (WeatherType(Y, X) = 3) Then CumulusBase(Y, X) = 2500
                    If (WeatherType(Y, X) = 4) Then CumulusBase(Y, X) = 1000
                End If
            Next Y
        Next X
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 5 Then
                    CumulusDensity(Y, X) = BitConverter.ToInt32(filedata, ptr)
                    ptr = ptr + 4
                Else
                    ' Derived density: WeatherType 1 gives 1, 2 gives 5, 3 gives 9, 4 gives 13,
                    ' and any other value gives 5.
                    CumulusDensity(Y, X) = 5
                    If (WeatherType(Y, X) = 1) Then CumulusDensity(Y, X) = 1
                    If (WeatherType(Y, X) = 2) Then CumulusDensity(Y, X) = 5
                    If (WeatherType(Y, X) = 3) Then CumulusDensity(Y, X) = 9
                    If (WeatherType(Y, X) = 4) Then CumulusDensity(Y, X) = 13
                End If
            Next Y
        Next X
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 5 Then
                    CumulusSize(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Else
                    ' Derived size: WeatherType 1 gives 5, 2 gives 3, 3 gives 2, 4 gives 1, and
                    ' any other value gives 5.
                    CumulusSize(Y, X) = 5
                    If (WeatherType(Y, X) = 1) Then CumulusSize(Y, X) = 5
                    If (WeatherType(Y, X) = 2) Then CumulusSize(Y, X) = 3.0
                    If (WeatherType(Y, X) = 3) Then CumulusSize(Y, X) = 2.0
                    If (WeatherType(Y, X) = 4) Then CumulusSize(Y, X) = 1.0
                End If
            Next Y
        Next X
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 5 Then
                    ' Only the first two bytes of each four-byte slot are converted, while ptr
                    ' still moves by four.
                    HasTowerCumulus(Y, X) = BitConverter.ToInt16(filedata, ptr)
                    ptr = ptr + 4

                Else
                    ' Derived tower cumulus appears only in cells with WeatherType 4.
                    HasTowerCumulus(Y, X) = 0
                    If (WeatherType(Y, X) = 1) Then HasTowerCumulus(Y, X) = 0
                    If (WeatherType(Y, X) = 2) Then HasTowerCumulus(Y, X) = 0
                    If (WeatherType(Y, X) = 3) Then HasTowerCumulus(Y, X) = 0
                    If (WeatherType(Y, X) = 4) Then HasTowerCumulus(Y, X) = 1
                End If
            Next Y
        Next X


        ' New in file version 7
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 7 Then
                    ' Shower flags are read only from version 7, in the same two-of-four-byte way;
                    ' earlier files get none.
                    HasShowerCumulus(Y, X) = BitConverter.ToInt16(filedata, ptr)
                    ptr = ptr + 4
                Else
                    HasShowerCumulus(Y, X) = 0
                End If
            Next Y
        Next X

        ' New in file version 5
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 5 Then
                    FogEndBelowLayerMapData(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Else
                    ' Derived fog end: WeatherType 1 gives 80, 2 gives 30, 3 gives 10, 4 gives 5,
                    ' and any other value gives 30.
                    FogEndBelowLayerMapData(Y, X) = 30
                    If (WeatherType(Y, X) = 1) Then FogEndBelowLayerMapData(Y, X) = 80
                    If (WeatherType(Y, X) = 2) Then FogEndBelowLayerMapData(Y, X) = 30
                    If (WeatherType(Y, X) = 3) Then FogEndBelowLayerMapData(Y, X) = 10
                    If (WeatherType(Y, X) = 4) Then FogEndBelowLayerMapData(Y, X) = 5
                End If
            Next Y
        Next X

        ' New in file version 8
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                If FileVersion >= 8 Then
                    ' Fog layer heights are read only from version 8; earlier files get zero in
                    ' every cell.
                    FogLayerZ(Y, X) = BitConverter.ToSingle(filedata, ptr)
                    ptr = ptr + 4
                Else
                    FogLayerZ(Y, X) = 0
                End If
            Next Y
        Next X


        ' This must come after every grid is read, because the loops above branch on the version
        ' as read. The label then shows both the new version and the version read.
        SetFileVersion()


        ' Success is returned even when bytes remain unread after the last grid.
        ReadFMapData = -1
    End Function


    ''' <summary>
    ''' Raises the version read to the one the running build writes.
    ''' </summary>
    Private Sub SetFileVersion()
        Dim oldFileVersion As Integer = FileVersion
        ' Each branch needs both its MinorPart and its Build threshold, and the first match wins.
        ' MinorPart 36 with Build 25000 gives LatestFileVersion, and with Build 22000 it gives 7.
        ' When no branch matches, the version read is kept. Example: a version-5 file under Build
        ' 22000 shows "File Version: 7 (5)".
        If MinorPart >= 36 And Build > 24791 Then
            FileVersion = LatestFileVersion
        ElseIf MinorPart >= 36 And Build > 21107 Then
            FileVersion = 7
        ElseIf MinorPart >= 35 And Build > 20383 Then
            FileVersion = 6
        ElseIf MinorPart >= 34 And Build > 17665 Then
            FileVersion = 5
        End If
        If FileVersion = oldFileVersion Then
            lblFileVersion.Text = "File Version: " & FileVersion & ExtraSpace
        Else
            lblFileVersion.Text = "File Version: " + CStr(FileVersion) + " (" & oldFileVersion & ")" & ExtraSpace
        End If
    End Sub

    ''' <summary>
    ''' Every grid the display, editor and writers read is made anew at the theatre's cell counts,
    ''' all zero, with the four contrail layers and the map-wide values cleared.
    ''' </summary>
    Private Sub ClearValues()
        ' Each bound is inclusive, so every grid is one larger than the theatre's counts in both
        ' directions, and the two layered wind arrays get 11 layers.
        ReDim WeatherType(TheaterYCells, TheaterXCells)
        ReDim Pressure(TheaterYCells, TheaterXCells)
        ReDim Temperature(TheaterYCells, TheaterXCells)
        ReDim WindSpeedNew(TheaterYCells, TheaterXCells, 10)
        ReDim WindHeadingNew(TheaterYCells, TheaterXCells, 10)
        ReDim WindSpeed(TheaterYCells, TheaterXCells)
        ReDim WindHeading(TheaterYCells, TheaterXCells)
        ReDim CumulusBase(TheaterYCells, TheaterXCells)
        ReDim CumulusDensity(TheaterYCells, TheaterXCells)
        ReDim CumulusSize(TheaterYCells, TheaterXCells)
        ReDim HasTowerCumulus(TheaterYCells, TheaterXCells)
        ReDim HasShowerCumulus(TheaterYCells, TheaterXCells)
        ReDim FogEndBelowLayerMapData(TheaterYCells, TheaterXCells)
        ReDim FogLayerZ(TheaterYCells, TheaterXCells)
        ReDim Map_ContrailLayer(3)
        Map_Wind_Heading = 0
        Map_Wind_Speed = 0
        Map_StratusZ_Fair = 0
        Map_StratusZ_Incl = 0
    End Sub

    ''' <summary>
    ''' File > New fMap: the name asked for becomes an .fmap in the mission folder, which is the
    ''' install's campaign save folder until a map is opened, and the default map is shown as an
    ''' opened one is.
    ''' </summary>
    Private Sub NewMap()
        Dim frmNewMap As New fclsNewMap
        ' Cancelling the dialog leaves the path, title and grids unchanged.
        If frmNewMap.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' A path left by an earlier open is reused; only an empty MissionPath falls back to the
        ' save folder under strFalconDir.
        If MissionPath = "" Then MissionPath = strFalconDir & "\data\campaign\SAVE\"
        ' fName is used as entered, with ".fmap" appended.
        MapFileName = MissionPath & frmNewMap.fName & ".fmap"
        FileExtension = ".fmap"
        CreateNewMapData()
        ShowMap()
        Text = strProgramName & " - " & MapFileName
    End Sub

    ''' <summary>
    ''' Always returns -1. It builds the default map in memory at theatre size, with the version
    ''' given by the running build.
    ''' </summary>
    Private Function CreateNewMapData() As Integer
        CreateNewMapData = -1
        ClearValues()

        ' The thresholds are the same as in SetFileVersion, but a build below all of them gets
        ' version 3 instead of keeping an earlier value.
        If MinorPart >= 36 And Build > 24791 Then
            FileVersion = LatestFileVersion
        ElseIf MinorPart >= 36 And Build > 21107 Then
            FileVersion = 7
        ElseIf MinorPart >= 35 And Build > 20383 Then
            FileVersion = 6
        ElseIf MinorPart >= 34 And Build > 17665 Then
            FileVersion = 5
        Else
            FileVersion = 3
        End If

        ' Map-wide defaults are set only on newer builds; older builds keep the zeros left by
        ' ClearValues.
        If (MinorPart >= 34) And (Build > 17665) Then
            Map_Wind_Heading = 45
            Map_Wind_Speed = 20.0F
            Map_StratusZ_Fair = 35000
            Map_StratusZ_Incl = 30000
            Map_ContrailLayer(0) = 34000
            Map_ContrailLayer(1) = 28000
            Map_ContrailLayer(2) = 25000
            Map_ContrailLayer(3) = 20000
        End If

        ' The same version-6 build range that reads a date block from a file takes today's date
        ' here.
        If FileVersion = 6 AndAlso (MinorPart >= 35 And Build > 20383 And Build < 20905) Then

            Year = DateTime.Now.Year
            Month = DateTime.Now.Month
            Day = DateTime.Now.Day
            If (Year >= numYear.Minimum) And (Year <= numYear.Maximum) Then numYear.Value = Year
            If (Month >= numMonth.Minimum) And (Month <= numMonth.Maximum) Then numMonth.Value = Month
            If (Day >= numDay.Minimum) And (Day <= numDay.Maximum) Then numDay.Value = Day
        End If

        ' The counts come from the theatre, so a new map never has the mismatch that ReadFMapData
        ' reports with 2.
        XCELLS = TheaterXCells
        YCELLS = TheaterYCells
        lblXcells.Text = "Cells X: " & XCELLS & ExtraSpace
        lblYCells.Text = "Cells Y: " & YCELLS & ExtraSpace

        ReDim WeatherType(YCELLS, XCELLS)
        Array.Clear(WeatherType, 0, WeatherType.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                ' Every cell starts as WeatherType 1, with pressure 1013 and temperature 15.
                WeatherType(Y, X) = 1
            Next Y
        Next X

        ReDim Pressure(YCELLS, XCELLS)
        Array.Clear(Pressure, 0, Pressure.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                Pressure(Y, X) = 1013
            Next Y
        Next X

        ReDim Temperature(YCELLS, XCELLS)
        Array.Clear(Temperature, 0, Temperature.Length)
        For X As Integer = 0 To XCELLS - 1
            For Y As Integer = 0 To YCELLS - 1
                Temperature(Y, X) = 15 ' Assign 15 degree default
            Next Y
        Next X


        If (MinorPart >= 34) And (Build > 17665) Then
            ReDim WindSpeedNew(YCELLS, XCELLS, 10)
            Array.Clear(WindSpeedNew, 0, WindSpeedNew.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    ' tmp is an Integer, so each tmp + 2.5F is converted back with
                    ' round-half-to-even. Layers 0 to 10 therefore get 5, 8, 10, 12, 14, 16, 18,
                    ' 20, 22, 24 and 26.
                    Dim tmp As Integer = 5
                    For CX As Integer = 0 To 10
                        WindSpeedNew(Y, X, CX) = tmp
                        tmp = tmp + 2.5F
                    Next CX
                Next Y
            Next X

            ReDim WindHeadingNew(YCELLS, XCELLS, 10)
            Array.Clear(WindHeadingNew, 0, WindHeadingNew.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    ' Headings step by exactly 4 across the 11 layers, from 30 up to 70.
                    Dim tmp As Integer = 30
                    For CX As Integer = 0 To 10
                        WindHeadingNew(Y, X, CX) = tmp
                        tmp = tmp + 4
                    Next CX
                Next Y
            Next X
        Else
            ' Older builds get a uniform wind speed of 5 and heading of 300 in the single-layer
            ' grids.
            ReDim WindSpeed(YCELLS, XCELLS)
            Array.Clear(WindSpeed, 0, WindSpeed.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    WindSpeed(Y, X) = 5.0F
                Next Y
            Next X

            ReDim WindHeading(YCELLS, XCELLS)
            Array.Clear(WindHeading, 0, WindHeading.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    WindHeading(Y, X) = 300.0F
                Next Y
            Next X
        End If


        ' Cumulus and fog-end defaults are written only on newer builds; on older builds these
        ' grids stay as the zeros left by ClearValues.
        If (MinorPart >= 34) And (Build > 17665) Then
            ReDim CumulusBase(YCELLS, XCELLS)
            Array.Clear(CumulusBase, 0, CumulusBase.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    CumulusBase(Y, X) = 8000
                Next Y
            Next X

            ReDim CumulusDensity(YCELLS, XCELLS)
            Array.Clear(CumulusDensity, 0, CumulusDensity.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    CumulusDensity(Y, X) = 5
                Next Y
            Next X

            ReDim CumulusSize(YCELLS, XCELLS)
            Array.Clear(CumulusSize, 0, CumulusSize.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    CumulusSize(Y, X) = 3.0
                Next Y
            Next X

            ReDim HasTowerCumulus(YCELLS, XCELLS)
            Array.Clear(HasTowerCumulus, 0, HasTowerCumulus.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    HasTowerCumulus(Y, X) = 0
                Next Y
            Next X

            ReDim FogEndBelowLayerMapData(YCELLS, XCELLS)
            Array.Clear(FogEndBelowLayerMapData, 0, FogEndBelowLayerMapData.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    FogEndBelowLayerMapData(Y, X) = 40.0F
                Next Y
            Next X
        End If

        ' Shower flags and fog layer heights are rebuilt only for builds whose version carries
        ' them. The values written are 0, the same as the zeroed arrays from ClearValues.
        If (MinorPart >= 36) And (Build > 21107) Then
            ReDim HasShowerCumulus(YCELLS, XCELLS)
            Array.Clear(HasShowerCumulus, 0, HasShowerCumulus.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    HasShowerCumulus(Y, X) = 0
                Next Y
            Next X
        End If

        If (MinorPart >= 36) And (Build > 24791) Then
            ReDim FogLayerZ(YCELLS, XCELLS)
            Array.Clear(FogLayerZ, 0, FogLayerZ.Length)
            For X As Integer = 0 To XCELLS - 1
                For Y As Integer = 0 To YCELLS - 1
                    FogLayerZ(Y, X) = 0
                Next Y
            Next X
        End If

        ' Unlike after a load, the label shows only the new version, with no earlier version in
        ' parentheses.
        lblFileVersion.Text = "File Version: " + CStr(FileVersion) + ExtraSpace
        CreateNewMapData = -1
    End Function


End Class
