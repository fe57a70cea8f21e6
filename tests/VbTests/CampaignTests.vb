Imports DorveTo
Imports Xunit

Public Class CampaignTests
    ''' <summary>
    ''' Writer shared by every test below; each test builds records with it and either reads them
    ''' back through the matching reader or checks bytes at fixed offsets.
    ''' </summary>
    Private ReadOnly cba As New CreateByteArray

    ''' <summary>Packs a string of 0/1 (blanks ignored) into bytes, high bit first.</summary>
    Private Shared Function Bits(ByVal s As String) As Byte()
        s = s.Replace(" ", "")
        ' One byte per started group of 8 bits: 9 bits give 2 bytes, with the 7 unused low bits of
        ' the last byte left zero.
        Dim result((s.Length + 7) \ 8 - 1) As Byte
        For i As Integer = 0 To s.Length - 1
            ' Bit i lands in byte i \ 8 under mask &H80 >> (i Mod 8), so the first character is
            ' the top bit of byte 0, the order the Codec reads in.
            If s(i) = "1"c Then result(i \ 8) = result(i \ 8) Or CByte(&H80 >> (i Mod 8))
        Next
        Return result
    End Function

    Private Shared Function Id(ByVal num As UInteger, ByVal creator As UInteger) As F4Structs.VU_ID
        Return New F4Structs.VU_ID With {.num_ = num, .creator_ = creator}
    End Function

    ''' <summary>
    ''' Decodes with the system default code page and drops trailing NUL characters, so a
    ''' fixed-width, zero-padded name field compares equal to the short string.
    ''' </summary>
    Private Shared Function Text(ByVal bytes() As Byte, ByVal offset As Integer, ByVal count As Integer) As String
        Return System.Text.Encoding.Default.GetString(bytes, offset, count).TrimEnd(ChrW(0))
    End Function

    ''' <summary>
    ''' Used below to build a task force through an object initializer, while the TaskForce reader
    ''' itself is built from bytes and an offset.
    ''' </summary>
    Private Class NewTaskForce
        Inherits TaskForce
    End Class

    <Fact>
    Public Sub ObdFileReadsDeltasThroughCodecAndObjDeltasWritesThemBack()
        ' Two deltas, laid out as 4-byte num, 4-byte creator, 4-byte last_repair (&H2710 = 10000),
        ' 4 more bytes, then a count byte and that many status bytes: 19 bytes for the first (two
        ' statuses 9, 8) and 17 for the second (none), 36 in all.
        Dim raw As Byte() = {1, 0, 0, 0, 2, 0, 0, 0, &H10, &H27, 0, 0, 3, 50, 60, 70, 2, 9, 8,
                             5, 0, 0, 0, 6, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0}
        ' Every byte goes out as an LZSS literal (a 1 bit and 8 data bits); the closing 0 bit with
        ' a 12-bit zero window position ends the stream for the Codec.
        Dim lz = Bits(String.Concat(raw.Select(Function(b) "1" & Convert.ToString(b, 2).PadLeft(8, "0"c))) & "0 000000000000")
        ' The file is a 4-byte zero, a 16-bit delta count of 2 and the 4-byte uncompressed length
        ' (36), followed by the compressed stream.
        Dim file = BitConverter.GetBytes(0).Concat(BitConverter.GetBytes(2S)).Concat(BitConverter.GetBytes(raw.Length)).Concat(lz).ToArray()

        Dim obd As New ObdFile(file, 100)
        Assert.Equal(2, obd.deltas.Length)
        Assert.Equal(2UI, obd.deltas(0).id.creator_)
        Assert.Equal(10000UI, obd.deltas(0).last_repair)
        Assert.Equal(New Byte() {9, 8}, obd.deltas(0).fStatus)
        Assert.Equal(5UI, obd.deltas(1).id.num_)
        ' Writing both deltas back with the same version must reproduce the raw bytes exactly,
        ' including the 4 bytes the asserts above never look at.
        Assert.Equal(raw, cba.ObjDeltas(obd.deltas(0), 100).Concat(cba.ObjDeltas(obd.deltas(1), 100)).ToArray())
    End Sub

    <Fact>
    Public Sub EventAndPersistanceFilesReadBack()
        Dim evt As New EvtFile(cba.EventFile({New F4Structs.CampEvent With {.id = 7, .flags = -1},
                                              New F4Structs.CampEvent With {.id = 300, .flags = 2}}), 100)
        Assert.Equal(2S, evt.numEvents)
        Assert.Equal(-1S, evt.campEvents(0).flags)
        Assert.Equal(300S, evt.campEvents(1).id)
        ' Four bytes whose first 16-bit value is 5 cannot hold five events, and the reader must
        ' throw InvalidDataException.
        Assert.Throws(Of IO.InvalidDataException)(Function() New EvtFile({5, 0, 1, 0}, 100))

        Dim obj As New F4Structs.PersistantObject With {.x = 1.5F, .y = -2, .visType = 6, .flags = 7,
            .unionData = New F4Structs.PackedVUID With {.creator_ = 3, .num_ = 4, .index_ = 5}}
        Dim bytes = cba.Persistance({obj, obj}, 100)
        Dim pst As New PstFile(bytes, 100)
        Assert.Equal(2, pst.persistantObjects.Length)
        Assert.Equal(-2.0F, pst.persistantObjects(1).y)
        Assert.Equal(4UI, pst.persistantObjects(1).unionData.num_)
        Assert.Equal(CByte(5), pst.persistantObjects(1).unionData.index_)
        Assert.Equal(7S, pst.persistantObjects(1).flags)
        Assert.Null(New PstFile(bytes, 68).persistantObjects) ' no persistent objects before version 69
    End Sub

    <Fact>
    Public Sub GroundUnitsAndTaskForceReadBack()
        Dim wp As New WayPoint With {.haves = 3, .GridX = 5, .Flags = &H1234, .TargetID = Id(8, 1), .TargetBuilding = 2,
            .DesignatedTargetID = {Id(1, 1), Id(2, 1), Id(3, 1), Id(4, 1)}, .DesignatedTargetBuilding = {1, 2, 3, 4}, .Depart = 999}
        Dim bat As New Battalion With {.id = Id(11, 1), .x = 10, .z = 1.5F, .owner = 2, .unit_flags = 5, .name_id = 77,
            .numWaypoints = 1, .waypoints = {wp}, .orders = 4, .division = 12, .aobj = Id(13, 1), .supply = 90, .position = 3}
        Dim bytes = cba.Battalion(bat, 110)
        Dim offset As Integer = 0
        ' The reader advances offset over what it reads, so the checks below locate the rest of
        ' the battalion record from where it stopped: 30 bytes remain, with supply at 24.
        Dim gu As New GroundUnit(bytes, offset, 110)
        Assert.Equal(11UI, gu.id.num_)
        Assert.Equal(1.5F, gu.z)
        Assert.Equal(77S, gu.name_id)
        Assert.Equal(999UI, gu.waypoints(0).Depart)
        Assert.Equal(4UI, gu.waypoints(0).DesignatedTargetID(3).num_)
        Assert.Equal(CByte(4), gu.orders)
        Assert.Equal(13UI, gu.aobj.num_)
        Assert.Equal(90, bytes(offset + 24)) ' supply after last_move, last_combat, parent_id, last_obj
        Assert.Equal(offset + 30, bytes.Length)

        Dim bri As New Brigade With {.numWaypoints = 1, .waypoints = {wp}, .division = -3, .elements = 2, .element = {Id(21, 1), Id(22, 1)}}
        bytes = cba.Brigade(bri, 50)
        offset = 0
        gu = New GroundUnit(bytes, offset, 50) ' 2-byte waypoint flags, no designated targets
        Assert.Equal(&H1234, gu.waypoints(0).Flags)
        Assert.Equal(999UI, gu.waypoints(0).Depart)
        Assert.Equal(-3S, gu.division)
        ' The brigade tail starts with the element count 2, followed by 8-byte VU_IDs (num then
        ' creator), so the second element's num sits at 1 + 8 = 9.
        Assert.Equal(2, bytes(offset))
        Assert.Equal(22UI, BitConverter.ToUInt32(bytes, offset + 9))

        Dim tf As New NewTaskForce With {.id = Id(31, 1), .numWaypoints = 2, .waypoints = {wp, wp}, .orders = 6, .supply = 7}
        bytes = cba.TaskForce(tf, 86) ' 4 padding bytes after each waypoint, 9 after supply
        offset = 0
        Dim read As New TaskForce(bytes, offset, 86)
        Assert.Equal(31UI, read.id.num_)
        Assert.Equal(999UI, read.waypoints(1).Depart)
        Assert.Equal(CByte(7), read.supply)
        ' The padding differs between versions 86 and 84, and the reader must skip exactly what
        ' the writer added, ending at the last byte both times.
        Assert.Equal(bytes.Length, offset)
        bytes = cba.TaskForce(tf, 84) ' 8 padding bytes after supply
        offset = 0
        Assert.Equal(CByte(7), New TaskForce(bytes, offset, 84).supply)
        Assert.Equal(bytes.Length, offset)
    End Sub

    <Fact>
    Public Sub CmpWritesHeaderTeamsEventsAndSquadrons()
        ' The text size is set from the string's length, so each event's text takes that many
        ' bytes in the file.
        Dim ev = Function(s As String) New F4Structs.EventNode With {.eventText = s, .eventTextSize = CUShort(s.Length)}
        Dim camp As New F4Structs.CampaignClassDataType With {
            .TE_number_aircraft = New Integer(7) {}, .TE_number_f16s = New Integer(7) {}, .TE_team_pts = New Integer(7) {},
            .TheaterName = "Korea", .Scenario = "", .SaveFile = "", .UIName = "",
            .NumRecentEventEntries = 1, .RecentEventEntries = {ev("abc")},
            .NumPriorityEventEntries = 2, .PriorityEventEntries = {ev("de"), ev("fghij")},
            .CampMapSize = 3, .CampMap = {1, 2, 3},
            .SquadInfo = {New F4Structs.SquadronInfo With {.airbaseName = "Kunsan".ToCharArray, .squadronName = "80th".ToCharArray}},
            .CreationRand = 77}
        Dim teams(7) As F4Structs.TeamBasicInfo
        For i As Integer = 0 To 7
            teams(i).teamName = "T" & i
            teams(i).teamMotto = ""
        Next

        Dim bytes = cba.Cmp({camp}, teams, 102)
        ' Team records start at byte 128 and are 222 bytes each; a team's 20-byte name starts 2
        ' bytes in and its motto 22 bytes in.
        Assert.Equal(2416, bytes.Length)
        Assert.Equal("T1", Text(bytes, 128 + 222 + 2, 20))
        Assert.Equal(&HD, bytes(128 + 22 + 199))             ' end of team 0's motto
        ' Theatre name in a 40-byte field; the events follow, the squadron info starts at 2207
        ' with 80-byte airbase and squadron names, and CreationRand fills the last 4 bytes (2412
        ' to 2415).
        Assert.Equal("Korea", Text(bytes, 1950, 40))
        Assert.Equal("fghij", Text(bytes, 2193, 5))          ' second priority event
        Assert.Equal("Kunsan", Text(bytes, 2207 + 27, 80))
        Assert.Equal("80th", Text(bytes, 2207 + 116, 80))
        Assert.Equal(77UI, BitConverter.ToUInt32(bytes, 2412))
    End Sub

    <Fact>
    Public Sub ObjectivesWriteByVersion()
        Dim obj As New Objective With {.nameId = 321, .numStatuses = 2, .fstatus = {1, 2}, .links = 1,
            .link_data = {New ObjectiveLink With {.costs = New Byte(7) {}, .id = Id(44, 1)}}, .hasRadarData = 1,
            .simPostion = New CampLib.Dvector3 With {.y = 2.5}, .simHeaing = 90, .CampName = "Osan"}
        ' Version 86 gives a 119-byte record with the name id as a 16-bit value at 58 and the
        ' link's VU_ID num at 78.
        Dim bytes = cba.Objectives(obj, 86, 0) ' 12 padding bytes after losses
        Assert.Equal(119, bytes.Length)
        Assert.Equal(2, bytes(54))
        Assert.Equal(321S, BitConverter.ToInt16(bytes, 58))
        Assert.Equal(44UI, BitConverter.ToUInt32(bytes, 78))

        ' Version 106 grows the record to 215 bytes: the sim position's y as a double at 107, the
        ' heading of 90 degrees stored as a single of pi / 2 radians at 131, and the 80-byte name
        ' closing the record at 135.
        bytes = cba.Objectives(obj, 106, 0)
        Assert.Equal(215, bytes.Length)
        Assert.Equal(2.5, BitConverter.ToDouble(bytes, 107))
        Assert.Equal(Math.PI / 2, BitConverter.ToSingle(bytes, 131), 5)
        Assert.Equal("Osan", Text(bytes, 135, 80))
    End Sub

    <Fact>
    Public Sub AirUnitsWriteByVersion()
        ' A unit without waypoints takes 74 bytes.
        Dim sq As New Squadron With {.campSpecificRating = New Byte(15) {}, .stores = {1, 2, 3}, .pilots = New PilotData(0) {},
            .schedule = New UInteger(1) {}, .rating = New Byte(1) {}, .squadron_patch = 200, .squadronName = "Aces", .texSet = 4}
        ' At version 105 the record is 239 bytes, with the 80-byte squadron name at 150 and texSet
        ' in the last 4 bytes; at 99 the name and texSet go and the patch shrinks to the single
        ' last byte.
        Dim bytes = cba.Squadron(sq, 105, True)
        Assert.Equal(239, bytes.Length)
        Assert.Equal("Aces", Text(bytes, 150, 80))
        Assert.Equal(4, BitConverter.ToInt32(bytes, 235))
        bytes = cba.Squadron(sq, 99, True) ' 1-byte patch, no name
        Assert.Equal(133, bytes.Length)
        Assert.Equal(200, bytes(132))

        Dim pk As New Package With {.elements = 1, .element = {Id(1, 1)}, .num_ingress_waypoints = 1, .ingress_waypoints = {New WayPoint},
            .mis_request = New MissionRequest With {.tot = 5000, .priority = 9, .slots = New Byte(3) {}}}
        bytes = cba.Package(pk, 86)
        ' With tot at 221; once U_FINAL is set the writer emits a record of 155 bytes instead,
        ' ending in the 16-bit priority at 153.
        Assert.Equal(261, bytes.Length)
        Assert.Equal(5000UI, BitConverter.ToUInt32(bytes, 221))
        pk.unit_flags = CreateByteArray.U_FINAL
        bytes = cba.Package(pk, 86)
        Assert.Equal(155, bytes.Length)
        Assert.Equal(9S, BitConverter.ToInt16(bytes, 153))

        Dim fl As New Flight With {.fuel_initial = New Integer(3) {}, .laserCode = New Short(3) {}, .loadouts = 1,
            .loadout = {New LoadoutData With {.WeaponID = New Short(15) {}, .WeaponCount = New Byte(15) {}}},
            .slots = New Byte(3) {}, .pilots = New Byte(3) {}, .plane_stats = New Byte(3) {}, .player_slots = New Byte(3) {},
            .callsign_num = 8, .texSet = New Integer(3) {}, .TacanChannel = New Byte(3) {}, .TacanBand = {0, 0, 0, 88}}
        bytes = cba.Flight(fl, 86) ' 6 bytes after mission_target, 244 at the end
        ' At version 86 the flight takes 453 bytes, with 1 at 106 and the callsign number 8 at
        ' 204; at 108 it takes 251 bytes and ends in the last TACAN band byte, 88.
        Assert.Equal(453, bytes.Length)
        Assert.Equal(1, bytes(106))
        Assert.Equal(8, bytes(204))
        bytes = cba.Flight(fl, 108)
        Assert.Equal(251, bytes.Length)
        Assert.Equal(88, bytes(250))
    End Sub

    <Fact>
    Public Sub TeamsWriteWithTaskingManagers()
        Dim team As New Team With {.member = New Byte(7) {}, .stance = New Short(7) {}, .initiative = 55,
            .bonusObjs = {Id(1, 1)}, .bonusTime = {0}, .objtype_priority = New Byte(1) {}, .unittype_priority = New Byte(1) {},
            .mission_priority = New Byte(1) {}, .max_vehicle = New Byte(1) {}, .name = "Blue", .teamMotto = ""}
        Dim air As New AirTaskingManager With {.owner = 3, .airbases = {New TaskingAirbase With {.schedule = New Byte(1) {}}},
            .numMissionRequests = 1, .missionRequests = {New MissionRequest With {.tot = 4242, .slots = New Byte(3) {}}}}
        Dim bytes = cba.Team({team}, 110, {air}, {New GroundTaskingManager}, {New NavalTaskingManager With {.flags = 17}})
        ' 560 bytes for one team with one of each tasking manager: the team name at 125, the air
        ' manager's owner at 432, the mission request's tot at 490 and the naval manager's flags
        ' in the last 2 bytes.
        Assert.Equal(560, bytes.Length)
        Assert.Equal("Blue", Text(bytes, 125, 20))
        Assert.Equal(3, bytes(432))
        Assert.Equal(4242UI, BitConverter.ToUInt32(bytes, 490))
        Assert.Equal(17S, BitConverter.ToInt16(bytes, 558))

        bytes = cba.Team({team}, 11, {air}, {New GroundTaskingManager}, {New NavalTaskingManager}) ' 4 blank experience bytes
        ' The old version 11 layout is far shorter, 191 bytes, with the initiative as a 16-bit
        ' value at 52.
        Assert.Equal(191, bytes.Length)
        Assert.Equal(55S, BitConverter.ToInt16(bytes, 52))
    End Sub

    <Fact>
    Public Sub PoliticalPilotsAndVersionFilesWrite()
        Dim po As New F4Structs.PrimaryObjective With {.id = Id(5, 6), .priority = {3, 4, 0, 0, 0, 0, 0, 0}, .Flags = {1, 2, 0, 0, 0, 0, 0, 0}}
        ' After a leading byte and the 16-bit objective count 1 come the VU_ID (num 5, creator 6)
        ' and, for each of the 2 teams asked for, a 16-bit priority and a flag byte (3, 1 and 4,
        ' 2); priorities and flags beyond those teams are not written.
        Assert.Equal(New Byte() {3, 1, 0, 5, 0, 0, 0, 6, 0, 0, 0, 3, 0, 1, 4, 0, 2}, cba.PoliticalFile({po}, 2))
        Dim pilots = {New F4Structs.Pilots With {.Usage = 258, .Voice = 1, .Photo = 2}}
        Dim calls = {New F4Structs.Callsigns With {.No = 7}, New F4Structs.Callsigns With {.No = 9}}
        ' A 16-bit pilot count, then each pilot's 16-bit usage (258 = &H0102 as bytes 2, 1), voice
        ' and photo bytes, then a 16-bit callsign count and one byte per callsign.
        Assert.Equal(New Byte() {1, 0, 2, 1, 1, 2, 2, 0, 7, 9}, cba.PilotsFile(pilots, calls))
        ' The version file holds the number as ASCII digits: 107 gives "1", "0", "7".
        Assert.Equal(New Byte() {49, 48, 55}, cba.Version(107))
    End Sub
End Class
