' Finds the simulator install, works out its version and build, reads its theatre list and the
' campaign header of the current theatre, and loads weather map files into the form. FalconLoc
' drives the start-up: it settles strFalconDir and FalconVer, then calls GetFalconVer and
' SetTheater. SetTheater reads theater.lst through ReadTdf and takes the folders of the first
' theatre whose name contains CurTheater, so CurTheater must already be set. ReadTac then unpacks
' the campaign from te_new.tac into theCampaign through ReadCampaign, and ReadThr copies the
' theatre size from it. OpenFile reads a .map or .fmap file and hands a good read to ShowMap,
' which keeps a copy of every weather grid.
Imports System.IO
Imports DorveTo

Partial Public Class fclsMain
  Inherits System.Windows.Forms.Form

#Region " Falcon"

  ' Need to save map changes

#Region " FalconLoc"

  Private Sub FalconLoc()
    Dim FalconFile As Object
    Dim fLoc = New TORSATRALocation.clsTorsatraLocation
    Dim FalconExe As String = fLoc.FalconLoc(FoundKeyName)

    strFalconDir = FalconExe

    ' With no key name found, FalconKey is given the directory that the location lookup returned.
    If FoundKeyName = "" Then
      FalconKey(strFalconDir)
    End If

    If Not IO.File.Exists(strFalconDir & "\Launcher.exe") Then
      SelFalconLoc()
    ElseIf IO.File.Exists(strFalconDir & "\Launcher.exe") Then
      FalconVer = FalconType.TORSATRA
    ElseIf IO.File.Exists(strFalconDir & "\FalconAf.exe") Then
      FalconVer = FalconType.AF
    ElseIf IO.File.Exists(strFalconDir & "\FFViper.exe") Then
      FalconVer = FalconType.FreeFalcon
    Else
      FalconVer = FalconType.TORSATRA
    End If

    ' Launcher.exe is preferred over F4-TORSATRA.exe. If neither exists, FoundKeyName is cleared and
    ' blnFalconFound is False.
    Dim FalconApp As String = strFalconDir & "\Launcher.exe"
    If IO.File.Exists(FalconApp) Then
      FalconFile = FalconApp
      blnFalconFound = True
    Else
      FalconApp = strFalconDir & "\F4-TORSATRA.exe"
      If IO.File.Exists(FalconApp) Then
        FalconFile = FalconApp
        blnFalconFound = True
      Else
        FalconFile = FalconExe
        blnFalconFound = False
        FoundKeyName = ""
      End If
    End If
    ' When an executable was found, this yields the folder the tests above used, e.g.
    ' C:\Sim\Launcher.exe gives C:\Sim. On the not-found branch the path returned by the lookup is
    ' used instead.
    strFalconDir = IO.Path.GetDirectoryName(FalconFile)

    ' Order matters: GetFalconVer needs strFalconDir and FalconVer set above. SetTheater builds
    ' every theatre path from strFalconDir.
    GetFalconVer()

    SetTheater()

  End Sub

  ''' <summary>
  ''' Ver, Build and WriteBuild are form fields set here. ShowMap later compares MinorPart and Build
  ''' to choose between the one-layer and ten-layer wind grids.
  ''' </summary>
  Private Sub GetFalconVer()
    Dim TORSATRALoc = New TORSATRALocation.clsTorsatraLocation
    Dim tmpMajorVer As String
    Dim tmpMinorVer As String
    Ver = "4.???"

    tmpMajorVer = ""
    tmpMinorVer = "4.32"
    WriteBuild = ""
    Dim app As String
    Dim blnVerFound As Boolean

    ' app is used only in the error message below, so it names the executable expected for each
    ' FalconVer.
    If FalconVer = TORSATRALocation.clsTorsatraLocation.FalconType.TORSATRA Then
      app = strFalconDir & "\Bin\x64\Falcon TORSATRA.exe"
    ElseIf FalconVer = FalconType.AF Then
      app = strFalconDir & "\FalconAF.exe"
    ElseIf FalconVer = FalconType.FreeFalcon Then
      app = strFalconDir & "\FFViper.exe"
    Else
      app = strFalconDir & "\Bin\x64\Falcon TORSATRA.exe"
    End If

    Dim BuildString As String
    ' tmpMajorVer and tmpMinorVer are read after this call, so any version parts must come back
    ' through its arguments. Otherwise the defaults set above stay.
    blnVerFound = TORSATRALoc.GetFalconVer(FalconVer, strFalconDir, Ver, tmpMajorVer, tmpMinorVer, Build, WriteBuild, BuildString)
    If Not blnVerFound Then
      MessageBox.Show("Unable to determine the Version of your install." & vbNewLine & _
                      "File: " & app & vbNewLine & _
                      "FalconVer: " & FalconVer & vbNewLine & _
                      strFalconDir)
    End If

    Dim TestVerString As String = ""
    Dim TestMajorVersion As String = ""
    Dim TestMinorVersion As String = ""
    Dim TestBuild As Integer
    ' A test build can only raise Build, and only when this call returns True. For example, Build
    ' 17000 with TestBuild 17665 gives 17665, while a lower test build is ignored.
    If TORSATRALoc.GetFalconTestVer(FalconVer, strFalconDir, TestVerString, TestMajorVersion, TestMinorVersion, TestBuild, WriteBuild) Then
      If TestBuild > Build Then
        Build = TestBuild
      End If
    End If

    If Not blnVerFound Then
      MessageBox.Show("Unable to determine the Version of your install.")
    End If

    ' A part that is not numeric leaves MajorPart or MinorPart at its earlier value. CInt rounds a
    ' decimal, so if tmpMinorVer keeps its default "4.32", MinorPart becomes 4.
    If IsNumeric(tmpMajorVer) Then
      MajorPart = CInt(tmpMajorVer)
    End If

    If IsNumeric(tmpMinorVer) Then
      MinorPart = CInt(tmpMinorVer)
    End If

  End Sub

  ''' <summary>
  ''' Reads the selected theatre for the found key into CurTheater. The label is written even when
  ''' the name is empty, e.g. Ver "4.34" and Build 2 give "Theater selected in Falcon 4.34.2: "
  ''' followed by the name.
  ''' </summary>
  Private Sub FalconCurTheater()
    Dim TORSATRALoc = New TORSATRALocation.clsTorsatraLocation
    CurTheater = TORSATRALoc.FalconCurTheater(FoundKeyName)
    If CurTheater = "" Then
      MessageBox.Show("Unable to determine the theater of your install.", "Caution", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
    lblCurTheater.Text = "Theater selected in Falcon " & Ver & "." & Build & ": " & CurTheater & " "
  End Sub

#End Region


#Region " SetTheater"

  ''' <summary>
  ''' Matching is a case-insensitive substring test, and the first matching entry wins. InStr finds
  ''' an empty string at position 1, so an empty CurTheater selects the first theatre that has a
  ''' name. With no match, the folder fields keep their earlier values, and ReadTac uses whatever
  ''' campaigndir holds.
  ''' </summary>
  Private Sub SetTheater()

    ReadTdf(strFalconDir & "\Data\Terrdata\theaterdefinition\theater.lst")

    Dim intTheater As Integer
    For intTheater = 0 To arrTheaters.Length - 1
      If InStr(LCase(arrTheaters(intTheater).Name), LCase(CurTheater)) > 0 Then
        thrName = arrTheaters(intTheater).Name
        objectdir = arrTheaters(intTheater).objectdir
        campaigndir = arrTheaters(intTheater).campaigndir
        artdir = arrTheaters(intTheater).artdir
        terraindir = arrTheaters(intTheater).terraindir
        Exit For
      End If
    Next

    ' ReadTac must come first, because ReadThr only copies sizes that ReadTac puts into
    ' theCampaign.
    ReadTac()
    ReadThr()

  End Sub


  ''' <summary>
  ''' One theatre of theater.lst: its name and folders, each folder a full path ending in "\".
  ''' </summary>
  Private Structure Theaters
    Public Name As String
    Public campaigndir As String
    Public terraindir As String
    Public artdir As String
    Public objectdir As String
  End Structure

  ''' <summary>
  ''' theater.lst names one .tdf file a line, relative to Data\Terrdata. A .tdf holds keyword and
  ''' value lines: name, then campaigndir, terraindir, artdir and objectdir relative to Data. Without
  ''' theater.lst the list is empty.
  ''' </summary>
  Private Sub ReadTdf(ByVal tdf As String)
    ' Resetting arrTdf makes a missing theater.lst give an empty list. ReDim to -1 then gives
    ' arrTheaters zero elements, and the loop does not run.
    arrTdf = New String() {}
    If File.Exists(tdf) Then arrTdf = File.ReadAllLines(tdf)
    ReDim arrTheaters(arrTdf.Length - 1)
    For i As Integer = 0 To arrTdf.Length - 1
      For Each Line As String In File.ReadAllLines(strFalconDir & "\Data\Terrdata\" & Trim(arrTdf(i)))
        ' Dir is built for every line, but only the four folder keywords use it. For example, a
        ' line "campaigndir campaign" gives strFalconDir\Data\campaign\, with the trailing "\"
        ' that ReadTac and LoadBackground add file names to.
        Dim Dir As String = strFalconDir & "\Data\" & CutFirstWord(Line) & "\"
        ' The keyword is lower-cased, so any case matches, and lines with other keywords are
        ' ignored.
        Select Case LCase(FirstWord(Line))
          Case "name"
            arrTheaters(i).Name = CutFirstWord(Line)
          Case "campaigndir"
            arrTheaters(i).campaigndir = Dir
          Case "terraindir"
            arrTheaters(i).terraindir = Dir
          Case "artdir"
            arrTheaters(i).artdir = Dir
          Case "objectdir"
            arrTheaters(i).objectdir = Dir
        End Select
      Next
    Next
  End Sub

  ''' <summary>
  ''' The theatre's size in km, as the campaign header read by ReadTac gives it.
  ''' </summary>
  Private Sub ReadThr()
    ' If ReadTac read nothing, these are whatever theCampaign already held, possibly 0.
    ' SetTheaterCells then falls back to 1024.
    TheaterSizeX = theCampaign.TheaterSizeX
    TheaterSizeY = theCampaign.TheaterSizeY
  End Sub

  ''' <summary>
  ''' Weather cells of about 57000 ft (9.4 nm) a side, so a 1024 km theatre (3,358,700 ft) gets 59 x
  ''' 59 cells. CELLSIZE is then the edge in feet that spreads them exactly over the theatre. With no
  ''' theatre size read (no install), the 1024 km of the form's 59 x 59 start grid stand in.
  ''' </summary>
  Private Sub SetTheaterCells()
    ' Because of the Or, a zero in either size resets both sizes to 1024.
    If TheaterSizeX = 0 Or TheaterSizeY = 0 Then TheaterSizeX = 1024 : TheaterSizeY = 1024
    TheaterXCells = CInt(TheaterSizeX * CampaignLib.FEET_PER_KM / 57000)
    TheaterYCells = CInt(TheaterSizeY * CampaignLib.FEET_PER_KM / 57000)
    ' Only the X size sets CELLSIZE, and the Y cells take the same edge. With the 3,358,700 ft of
    ' 1024 km, 58.9 rounds to 59 cells, and CELLSIZE = 3,358,700 / 59 ≈ 56,927 ft.
    CELLSIZE = CInt(TheaterSizeX * CampaignLib.FEET_PER_KM / TheaterXCells)
  End Sub

#Region " Read Campaign"

  ''' <summary>
  ''' te_new.tac is read as a container. Its first int32 is the offset of a directory: an int32
  ''' entry count, then for each entry a one-byte name length, the name and two uint32 values. For a
  ''' .cmp entry the first value is where its data starts: an int32 compressed size, an int32
  ''' uncompressed size, then the LZSS bytes, which are decompressed and parsed by ReadCampaign. A
  ''' missing file leaves theCampaign unchanged.
  ''' </summary>
  Private Sub ReadTac()
    Dim tac As String
    tac = campaigndir & "te_new.tac"
    If File.Exists(tac) Then
      Dim fi As New FileInfo(tac)
      ' The whole file is held in fdata, so the offsets from the directory index it directly.
      Dim fdata(fi.Length - 1) As Byte
      Dim campaign() As Byte
      Dim offset As Integer
      Dim numFiles As Integer
      Dim fname As String
      Dim fts1, fts2 As UInteger
      Dim dataOffset As Integer
      Dim compressedSize As Integer
      Dim uncompressedSize As Integer

      Try
        Using fs As New FileStream(tac, FileMode.Open, FileAccess.Read)
          fs.Seek(0, SeekOrigin.Begin)
          fs.Read(fdata, 0, fdata.Length)
          fs.Close()
          fs.Dispose()
        End Using
      Catch ex As Exception
        MessageBox.Show("Unable to open file: " & tac, "Error")
        Exit Sub
      End Try

      ' For example, if the first four bytes hold 1000, the entry count is read at byte 1000 and
      ' the first entry starts at byte 1004.
      offset = BitConverter.ToInt32(fdata, 0)
      numFiles = BitConverter.ToInt32(fdata, offset)
      offset += 4

      campaign = Nothing
      For i As Integer = 0 To numFiles - 1
        Dim fnamesize As Byte
        fnamesize = fdata(offset)
        offset += 1
        fname = System.Text.Encoding.Default.GetString(fdata, offset, fnamesize)
        offset += fnamesize
        fts1 = BitConverter.ToUInt32(fdata, offset)
        offset += 4
        fts2 = BitConverter.ToUInt32(fdata, offset)
        offset += 4

        ' FileInfo is used only for the extension, and the compare is case-insensitive, so "x.cmp"
        ' matches too. Each .cmp entry is parsed in turn, and a later one overwrites an earlier
        ' one.
        Dim fi2 As New FileInfo(fname)
        If fi2.Extension.ToUpperInvariant = ".CMP" Then
          dataOffset = CInt(fts1)
          compressedSize = BitConverter.ToInt32(fdata, dataOffset)
          dataOffset += 4
          uncompressedSize = BitConverter.ToInt32(fdata, dataOffset)
          dataOffset += 4
          Dim szCompressed() As Byte
          ReDim szCompressed(compressedSize)
          Array.Copy(fdata, dataOffset, szCompressed, 0, compressedSize)
          campaign = Lzss.Codec.Decompress(szCompressed, uncompressedSize)
          ' A parse error ends the scan without a message. Fields read before the error stay set
          ' in theCampaign.
          Try
            ReadCampaign(campaign)
          Catch ex As Exception
            Exit For
          End Try
        End If
      Next
    End If
  End Sub


#Region " Theater Campaign structure"

  ''' <summary>
  ''' Fields are read one after another from offset 0, and each read moves offset forward by the
  ''' field's size. Changing the order or a size therefore shifts every later field. BitConverter
  ''' uses the machine's byte order, which is little-endian on x86 and x64. The event lists,
  ''' campaign map and squadron list are sized by counts read just before them.
  ''' </summary>
  Private Sub ReadCampaign(ByVal uncompressedCampFile() As Byte)

    Dim offset As Integer = 0

    ' Get the simulation time
    theCampaign.CurrentTime = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4
    theCampaign.StartTime = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4
    theCampaign.TimeLimit = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    ' Fill in the theater information
    theCampaign.TE_VictoryPoints = BitConverter.ToInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.TE_Type = BitConverter.ToInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.TE_number_teams = BitConverter.ToInt32(uncompressedCampFile, offset)
    offset += 4

    ' Set up the teams
    Array.Resize(theCampaign.TE_number_aircraft, 8)
    For i As Integer = 0 To 7
      theCampaign.TE_number_aircraft(i) = BitConverter.ToInt32(uncompressedCampFile, offset)
      offset += 4
    Next

    Array.Resize(theCampaign.TE_number_f16s, 8)
    For i As Integer = 0 To 7
      theCampaign.TE_number_f16s(i) = BitConverter.ToInt32(uncompressedCampFile, offset)
      offset += 4
    Next

    theCampaign.TE_team = BitConverter.ToInt32(uncompressedCampFile, offset)
    offset += 4

    Array.Resize(theCampaign.TE_team_pts, 8)
    For i As Integer = 0 To 7
      theCampaign.TE_team_pts(i) = BitConverter.ToInt32(uncompressedCampFile, offset)
      offset += 4
    Next

    theCampaign.TE_flags = BitConverter.ToInt32(uncompressedCampFile, offset)
    offset += 4

    ' Add team flags to theater.
    Array.Resize(TeamBasicInfoTable, 8)
    ' Each team record takes 222 bytes: flag 1, colour 1, name 20 and motto 200.
    For teamIter As Integer = 0 To 7
      ' Team flag.
      TeamBasicInfoTable(teamIter).teamFlag = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1

      ' Team RGB color.
      TeamBasicInfoTable(teamIter).teamColor = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1

      ' Team Name.
      TeamBasicInfoTable(teamIter).teamName = Trim(System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, 20))
      offset += 20

      ' Team Motto.
      TeamBasicInfoTable(teamIter).teamMotto = Trim(System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, 200))
      offset += 200
    Next

    theCampaign.LastMajorEvent = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.LastResupply = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.LastRepair = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.LastReinforcement = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.TimeStamp = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.Group = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.GroundRatio = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.AirRatio = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.AirDefenseRatio = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.NavalRatio = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.Brief = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    ' These two Int16 values are the theatre size that ReadThr and SetTheaterCells use.
    theCampaign.TheaterSizeX = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.TheaterSizeY = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2

    theCampaign.CurrentDay = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.ActiveTeam = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.DayZero = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.EndgameResult = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.Situation = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.EnemyAirExp = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.EnemyADExp = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1

    theCampaign.BullseyeName = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1
    theCampaign.BullseyeX = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    theCampaign.BullseyeY = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2

    ' The four name fields are 40 bytes each, 160 bytes in all.
    theCampaign.TheaterName = CampaignLib.FixName(New String(System.Text.Encoding.Default.GetChars(uncompressedCampFile, offset, 40)))
    offset += 40

    theCampaign.Scenario = CampaignLib.FixName(New String(System.Text.Encoding.Default.GetChars(uncompressedCampFile, offset, 40)))
    offset += 40
    theCampaign.SaveFile = CampaignLib.FixName(System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, 40))
    offset += 40
    theCampaign.UIName = CampaignLib.FixName(New String(System.Text.Encoding.Default.GetChars(uncompressedCampFile, offset, 40)))
    offset += 40

    theCampaign.PlayerSquadronID.num_ = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4
    theCampaign.PlayerSquadronID.creator_ = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.NumRecentEventEntries = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2

    ' A count of zero gives an empty array and skips the loop. A negative Int16 count makes
    ' Array.Resize throw, which ReadTac catches to end its scan.
    Array.Resize(theCampaign.RecentEventEntries, theCampaign.NumRecentEventEntries)
    If theCampaign.NumRecentEventEntries > 0 Then
      For i As Integer = 0 To theCampaign.NumRecentEventEntries - 1
        Dim recentevent As New F4Structs.EventNode
        recentevent.x = BitConverter.ToInt16(uncompressedCampFile, offset)
        offset += 2
        recentevent.y = BitConverter.ToInt16(uncompressedCampFile, offset)
        offset += 2
        recentevent.time = BitConverter.ToUInt32(uncompressedCampFile, offset)
        offset += 4
        recentevent.flags = Buffer.GetByte(uncompressedCampFile, offset)
        offset += 1
        recentevent.Team = Buffer.GetByte(uncompressedCampFile, offset)
        offset += 1
        ' Two bytes here are stepped over without being stored. Each event takes 22 fixed bytes
        ' plus eventTextSize bytes of text.
        offset += 2
        recentevent.EventTextSkip = BitConverter.ToInt32(uncompressedCampFile, offset)
        offset += 4
        recentevent.UiEventNode = BitConverter.ToInt32(uncompressedCampFile, offset)
        offset += 4
        recentevent.eventTextSize = BitConverter.ToUInt16(uncompressedCampFile, offset)
        offset += 2
        recentevent.eventText = System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, recentevent.eventTextSize)
        offset += recentevent.eventTextSize
        theCampaign.RecentEventEntries(i) = recentevent
      Next
    End If

    theCampaign.NumPriorityEventEntries = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    Array.Resize(theCampaign.PriorityEventEntries, theCampaign.NumPriorityEventEntries)
    If theCampaign.NumPriorityEventEntries > 0 Then
      For i As Integer = 0 To theCampaign.NumPriorityEventEntries - 1
        Dim priorityevent As New F4Structs.EventNode
        priorityevent.x = BitConverter.ToInt16(uncompressedCampFile, offset)
        offset += 2
        priorityevent.y = BitConverter.ToInt16(uncompressedCampFile, offset)
        offset += 2
        priorityevent.time = BitConverter.ToUInt32(uncompressedCampFile, offset)
        offset += 4
        priorityevent.flags = Buffer.GetByte(uncompressedCampFile, offset)
        offset += 1
        priorityevent.Team = Buffer.GetByte(uncompressedCampFile, offset)
        offset += 1

        ' This steps over the same 10 bytes that recent events store as padding, EventTextSkip and
        ' UiEventNode, so the layout is still 22 bytes plus the text.
        offset += 2
        offset += 4
        offset += 4
        priorityevent.eventTextSize = BitConverter.ToUInt16(uncompressedCampFile, offset)
        offset += 2
        priorityevent.eventText = System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, priorityevent.eventTextSize)
        offset += priorityevent.eventTextSize
        theCampaign.PriorityEventEntries(i) = priorityevent
      Next
    End If

    ' Compressed Campaign Map
    theCampaign.CampMapSize = BitConverter.ToUInt16(uncompressedCampFile, offset)
    offset += 2
    Array.Resize(theCampaign.CampMap, theCampaign.CampMapSize)
    For i As Integer = 0 To theCampaign.CampMapSize - 1
      theCampaign.CampMap(i) = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1
    Next
    theCampaign.LastIndexNum = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2

    theCampaign.NumAvailableSquadrons = BitConverter.ToInt16(uncompressedCampFile, offset)
    offset += 2
    ' Each squadron record takes 68 bytes: the 28 bytes of coordinates, id and four Int16 values,
    ' 3 single bytes, the 40-byte airbase name and 1 padding byte.
    Array.Resize(theCampaign.SquadInfo, theCampaign.NumAvailableSquadrons)
    For i As Integer = 0 To theCampaign.NumAvailableSquadrons - 1
      theCampaign.SquadInfo(i).X = BitConverter.ToSingle(uncompressedCampFile, offset)
      offset += 4
      theCampaign.SquadInfo(i).Y = BitConverter.ToSingle(uncompressedCampFile, offset)
      offset += 4
      theCampaign.SquadInfo(i).id.num_ = BitConverter.ToUInt32(uncompressedCampFile, offset)
      offset += 4
      theCampaign.SquadInfo(i).id.creator_ = BitConverter.ToUInt32(uncompressedCampFile, offset)
      offset += 4
      theCampaign.SquadInfo(i).descriptionIndex = BitConverter.ToInt16(uncompressedCampFile, offset)
      offset += 2
      theCampaign.SquadInfo(i).nameId = BitConverter.ToInt16(uncompressedCampFile, offset)
      offset += 2
      theCampaign.SquadInfo(i).airbaseIcon = BitConverter.ToInt16(uncompressedCampFile, offset)
      offset += 2
      theCampaign.SquadInfo(i).squadronPath = BitConverter.ToInt16(uncompressedCampFile, offset)
      offset += 2
      theCampaign.SquadInfo(i).specialty = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1
      theCampaign.SquadInfo(i).currentStrength = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1
      theCampaign.SquadInfo(i).country = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1
      Array.Resize(theCampaign.SquadInfo(i).airbaseName, 40)
      theCampaign.SquadInfo(i).airbaseName = System.Text.Encoding.Default.GetString(uncompressedCampFile, offset, 40).ToCharArray
      offset += 40
      theCampaign.SquadInfo(i).padding = Buffer.GetByte(uncompressedCampFile, offset)
      offset += 1
    Next

    theCampaign.Tempo = Buffer.GetByte(uncompressedCampFile, offset)
    offset += 1

    '' Read Multiplayer Server IP address when creating the campaign (used for the 'Send ACMI' option client-side)
    theCampaign.CreatorIP = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    theCampaign.CreationTime = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

    ' CreationRand is the last field read, and any bytes after it are ignored.
    theCampaign.CreationRand = BitConverter.ToUInt32(uncompressedCampFile, offset)
    offset += 4

  End Sub


#End Region

#End Region

#End Region

#End Region

#Region " Background"

  ''' <summary>
  ''' Shows the picture as the map background. It is read through a stream, so the file is not
  ''' held open. The bitmap it replaces is disposed only once Map1 holds the new one.
  ''' </summary>
  Private Sub LoadOwnBackground(ByVal path As String)
    Dim OldMap As Bitmap = bitThrMap
    bitThrMap = New Bitmap(New MemoryStream(File.ReadAllBytes(path)))
    Map1.InitalizeImage(bitThrMap)
    If OldMap IsNot Nothing Then OldMap.Dispose()
  End Sub

  ''' <summary>
  ''' The install's background is theater.png in the theatre's terrain folder. Where there is none,
  ''' bitThrMap stays as it was.
  ''' </summary>
  Private Sub LoadBackground()
    If File.Exists(terraindir & "theater.png") Then LoadOwnBackground(terraindir & "theater.png")
  End Sub

#End Region

#Region " OpenFile"

  ''' <summary>
  ''' The save menus are disabled and the flags cleared before reading, so a failed read leaves no
  ''' save enabled. In the loop, return 1 stops with an error. Return 2 means the size does not fit
  ''' the theatre: the user may retry once with force set, and a second 2 stops. Returns 3, 4 and 5
  ''' get their own messages below. Any other value, including the initial 0, leads to ShowMap.
  ''' </summary>
  Private Sub OpenFile(ByVal fName As String)
    Dim retval As Integer

    Me.Cursor = Cursors.WaitCursor

    blnMapLoaded = False
    mnuSave.Enabled = False
    mnuSaveAs.Enabled = False
    mnuSaveWXMap.Enabled = False
    blnNeedSave = False

    MapFileName = fName
    FileExtension = LCase(IO.Path.GetExtension(MapFileName))
    strLastFile = MapFileName
    MissionPath = IO.Path.GetDirectoryName(MapFileName) + "\"

    ' '' making of the map
    blnMapLoaded = False

#Region " Find if theater is included in function ReadMapData"

    Dim force As Boolean = False
    While True
      If FileExtension = ".map" Then
        retval = ReadMMapData(MapFileName)
      ElseIf FileExtension = ".fmap" Then
        ' Only the .fmap reader takes force, so a retry on a .map file repeats the same call.
        retval = ReadFMapData(MapFileName, force)
      End If
      If retval = 1 Then
        MessageBox.Show("MAP client", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Exit While
      ElseIf retval = 2 Then
        If force = True Then
          MessageBox.Show("MAP size incorrect", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
          Exit While
        Else
          Dim strMessage As String = "MAP size is not correct for this theater." & vbCrLf & "Do you want to continue anyway?"
          If MessageBox.Show(strMessage, "Caution", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            force = True
          Else
            MessageBox.Show("MAP size incorrect", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit While
          End If
        End If
      Else
        Exit While
      End If
    End While

    If retval = 3 Then
      MessageBox.Show("File has a wrong version", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    ElseIf retval = 4 Then
      MessageBox.Show("File size not long enough.", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    ElseIf retval = 5 Then
      MessageBox.Show("File does not exists or might be blocked by a different program.", "Map Load error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    ElseIf retval <> 1 And retval <> 2 Then
      ShowMap()
    End If
    ' The title, the recent list and the setup are updated after every attempt, failed or not.
    Text = strProgramName & " - " & MapFileName
#End Region

    Me.Cursor = Cursors.Arrow
    UpdateRecent()
    SaveSetup()
  End Sub

  ''' <summary>
  ''' What follows a good read, and a new map: the grids go to the cells, the save menus and the
  ''' animation are enabled and the original values are kept.
  ''' </summary>
  Private Sub ShowMap()
    If Not IsNothing(bitThrMap) Then
      Map1.InitalizeImage(bitThrMap)
    Else
      MessageBox.Show("No background map loaded. Use load own background to load a map")
    End If

    blnMapLoaded = True
    mnuSave.Enabled = True
    mnuSaveAs.Enabled = True
    mnuSaveWXMap.Enabled = True
    blnNeedSave = False
    btnAnimation.Enabled = True
    btnSetMove.Enabled = True


    ' Original values are kept for editing and animation, indexed (y, x) as the grids are. The
    ' bounds are inclusive upper indices, so each dimension gets one more element than YCELLS or
    ' XCELLS; the third dimension holds 10 wind layers (0 to 9).
    WeatherTypeOrg = New Integer(YCELLS, XCELLS) {}
    PressureOrg = New Integer(YCELLS, XCELLS) {}
    TemperatureOrg = New Single(YCELLS, XCELLS) {}
    WindSpeedOrgNew = New Single(YCELLS, XCELLS, 9) {}
    WindHeadingOrgNew = New Single(YCELLS, XCELLS, 9) {}
    WindSpeedOrg = New Single(YCELLS, XCELLS) {}
    WindHeadingOrg = New Single(YCELLS, XCELLS) {}

    ' Only indices 0 to XCELLS-1 and 0 to YCELLS-1 are copied, so the extra last row and column of
    ' each copy stay zero.
    For x As Integer = 0 To (XCELLS - 1)
      For y As Integer = 0 To (YCELLS - 1)
        WeatherTypeOrg(y, x) = WeatherType(y, x)
        PressureOrg(y, x) = Pressure(y, x)
        TemperatureOrg(y, x) = Temperature(y, x)
        ' Ten-layer winds are kept when MinorPart is at least 34 and Build is strictly above
        ' 17665. For example, MinorPart 34 with Build 17665 still uses the single-layer grids.
        If (MinorPart >= 34 And Build > 17665) Then
          For i As Integer = 0 To 9
            WindHeadingOrgNew(y, x, i) = WindHeadingNew(y, x, i)
            WindSpeedOrgNew(y, x, i) = WindSpeedNew(y, x, i)
          Next
        Else
          WindHeadingOrg(y, x) = WindHeading(y, x)
          WindSpeedOrg(y, x) = WindSpeed(y, x)
        End If
      Next
    Next
  End Sub

#End Region

#Region " FillWindAlt"

  ''' <summary>
  ''' Adds ten altitude entries, the same count as the ten wind layers kept in ShowMap. Index 0,
  ''' "0", is selected at the end.
  ''' </summary>
  Private Sub FillWindAlt()
    cboWindAlt.Items.Clear()
    cboWindAlt.Items.Add("0")
    cboWindAlt.Items.Add("3000")
    cboWindAlt.Items.Add("6000")
    cboWindAlt.Items.Add("9000")
    cboWindAlt.Items.Add("12000")
    cboWindAlt.Items.Add("18000")
    cboWindAlt.Items.Add("24000")
    cboWindAlt.Items.Add("30000")
    cboWindAlt.Items.Add("40000")
    cboWindAlt.Items.Add("50000")
    cboWindAlt.SelectedIndex = 0
  End Sub

#End Region

End Class
