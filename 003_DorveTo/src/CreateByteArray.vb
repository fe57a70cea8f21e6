Imports System.Text

Public Class CreateByteArray
    Private DTR As Single = Math.PI / 180  'Degrees to Radians
    Public Const U_FINAL As Integer = &H100000
    Private Position As Integer  'For v1.02

#Region "CAMPAIGN FILES"
    ''' <summary>
    ''' Serializes one campaign header into a flat byte record, field by field in a fixed order.
    ''' Only the first element of CampaignTable is read, and TeamBasicInfoTable must hold at least
    ''' eight entries. Every multi-byte value uses BitConverter's machine byte order, which is least
    ''' significant byte first on little-endian hardware such as x86. Version changes only the
    ''' squadron block near the end: the airbase-name width and whether four extra squadron fields
    ''' are written.
    ''' </summary>
    Public Function Cmp(ByVal CampaignTable() As F4Structs.CampaignClassDataType, _
                        ByVal TeamBasicInfoTable() As F4Structs.TeamBasicInfo, ByVal Version As Integer) As Byte()
        Dim CmpArray() As Byte = {}    'Byte array to collect compressed object
        Dim Position As Integer = 0    'Keeps track of the Position within the byte array
        Dim TmpArr(4) As Byte
        ' The first four fixed slots are CurrentTime at offset 0, StartTime at 4, TimeLimit at 8
        ' and TE_VictoryPoints at 12. Only the first four bytes of each GetBytes result are
        ' copied, so each of these fields must convert to at least four bytes.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).CurrentTime)
        ' CmpArray starts empty, so the first field sets its length to 4 outright. After that,
        ' every field grows the array by its own width before copying, which keeps Position equal
        ' to CmpArray.Length after each step.
        Array.Resize(CmpArray, 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).StartTime)
        ' Each later field repeats the same steps: convert, grow by the width, copy at Position,
        ' then advance Position by the same width. Without the grow, Array.Copy would throw
        ' because the destination range would run past the end of the array.
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TimeLimit)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_VictoryPoints)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_Type)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_number_teams)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        ' Exactly eight per-team aircraft counts are written, 32 bytes at offsets 24 to 55, after
        ' TE_Type at 16 and TE_number_teams at 20. TE_number_aircraft must have at least eight
        ' entries or the indexing throws.
        For x As Integer = 0 To 7
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_number_aircraft(x))
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
        Next
        TmpArr = New Byte(4) {}
        ' Uses the same eight-entry, 4-byte layout as the aircraft counts and fills offsets 56 to
        ' 87.
        For x As Integer = 0 To 7
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_number_f16s(x))
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
        Next
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_team)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        ' Eight team point totals fill offsets 92 to 123, after the 4-byte TE_team at 88. TE_flags
        ' then ends the fixed header at offset 127.
        For x As Integer = 0 To 7
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_team_pts(x))
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
        Next
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TE_flags)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        Dim TmpArray(20) As Byte
        Dim TmpArr2(200) As Byte
        ' The team summary block starts at offset 128. For each of eight teams it holds a flag
        ' byte, a color byte, a 20-byte name and a 200-byte motto: 222 bytes per team, 1776 in
        ' all, so the block ends at offset 1904.
        For x As Integer = 0 To 7
            Array.Resize(CmpArray, CmpArray.Length + 1)
            ' Flag and color are single bytes stored straight into the slot just added, without
            ' BitConverter.
            CmpArray(Position) = TeamBasicInfoTable(x).teamFlag
            Position = Position + 1
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = TeamBasicInfoTable(x).teamColor
            Position = Position + 1
            ' The name is encoded with Encoding.Default and Array.Resize then fixes it at 20
            ' bytes. A shorter name such as "Blue" (4 bytes) gets 16 trailing zero bytes, and a
            ' longer one is cut at byte 20 with no terminator. A Nothing name makes GetBytes
            ' throw.
            TmpArray = Encoding.Default.GetBytes(TeamBasicInfoTable(x).teamName)
            Array.Resize(TmpArray, 20)
            Array.Resize(CmpArray, CmpArray.Length + 20)
            Array.Copy(TmpArray, 0, CmpArray, Position, 20)
            Position = Position + 20
            ' The motto is fitted to 200 bytes the same way, then byte 199 is overwritten with
            ' 0x0D. The last slot therefore always holds a carriage return, and when the text
            ' fills all 200 bytes its final byte is replaced.
            TmpArr2 = Encoding.Default.GetBytes(TeamBasicInfoTable(x).teamMotto)
            Array.Resize(TmpArr2, 200)
            TmpArr2(199) = &HD
            Array.Resize(CmpArray, CmpArray.Length + 200)
            Array.Copy(TmpArr2, 0, CmpArray, Position, 200)
            Position = Position + 200
        Next
        TmpArr = New Byte(4) {}
        ' Four 4-byte counters follow the team block: LastMajorEvent, LastResupply, LastRepair and
        ' LastReinforcement, at offsets 1904 to 1919.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).LastMajorEvent)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).LastResupply)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).LastRepair)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).LastReinforcement)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(2) {}
        ' From here the header switches to 2-byte fields. Copying two bytes keeps the low-order
        ' half on a little-endian machine, so each value is expected to fit in 16 bits. For
        ' example, a TheaterSizeX of 1024 (0x0400) is stored as 00 04.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TimeStamp)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).Group)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).GroundRatio)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).AirRatio)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).AirDefenseRatio)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).NavalRatio)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).Brief)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TheaterSizeX)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).TheaterSizeY)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        ' Eight single-byte fields follow, from CurrentDay through BullseyeName. Each is placed
        ' directly into the newly grown slot.
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).CurrentDay
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).ActiveTeam
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).DayZero
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).EndgameResult
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).Situation
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).EnemyAirExp
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).EnemyADExp
        Position = Position + 1
        Array.Resize(CmpArray, CmpArray.Length + 1)
        CmpArray(Position) = CampaignTable(0).BullseyeName
        Position = Position + 1
        TmpArr = New Byte(2) {}
        ' Both bullseye coordinates take two bytes each, like the theater sizes above.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).BullseyeX)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).BullseyeY)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        Dim TmpArr3(40) As Byte
        ' Four 40-byte text fields follow: TheaterName, Scenario, SaveFile and UIName. Each is
        ' encoded, then zero-padded or cut to exactly 40 bytes, the same way the team name is
        ' fitted to 20.
        TmpArr3 = Encoding.Default.GetBytes(CampaignTable(0).TheaterName)
        Array.Resize(TmpArr3, 40)
        Array.Resize(CmpArray, CmpArray.Length + 40)
        Array.Copy(TmpArr3, 0, CmpArray, Position, 40)
        Position = Position + 40
        Dim TmpArr4(40) As Byte
        TmpArr4 = Encoding.Default.GetBytes(CampaignTable(0).Scenario)
        Array.Resize(TmpArr4, 40)
        Array.Resize(CmpArray, CmpArray.Length + 40)
        Array.Copy(TmpArr4, 0, CmpArray, Position, 40)
        Position = Position + 40
        Dim TmpArr5(40) As Byte
        TmpArr5 = Encoding.Default.GetBytes(CampaignTable(0).SaveFile)
        Array.Resize(TmpArr5, 40)
        Array.Resize(CmpArray, CmpArray.Length + 40)
        Array.Copy(TmpArr5, 0, CmpArray, Position, 40)
        Position = Position + 40
        Dim TmpArr6(40) As Byte
        TmpArr6 = Encoding.Default.GetBytes(CampaignTable(0).UIName)
        Array.Resize(TmpArr6, 40)
        Array.Resize(CmpArray, CmpArray.Length + 40)
        Array.Copy(TmpArr6, 0, CmpArray, Position, 40)
        Position = Position + 40
        TmpArr = New Byte(4) {}
        ' The player squadron id is written as num_ then creator_, four bytes each. Every id
        ' writer in this class uses that order except Persistance.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PlayerSquadronID.num_)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PlayerSquadronID.creator_)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(2) {}
        ' NumRecentEventEntries is written as a 2-byte count and also bounds the loop below, so
        ' the stored count and the number of records that follow agree. RecentEventEntries must
        ' hold at least that many entries.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).NumRecentEventEntries)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        ' Each event record is x(2), y(2), time(4), flags(1), Team(1), two zero pad bytes,
        ' EventTextSkip(4), UiEventNode(4) and eventTextSize(2), followed by eventTextSize text
        ' bytes. A 10-byte text therefore makes a 22 + 10 = 32-byte record.
        For x As Integer = 0 To CampaignTable(0).NumRecentEventEntries - 1
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).x)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).y)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).time)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            Array.Resize(CmpArray, CmpArray.Length + 1)
            ' flags and Team are single bytes stored directly, so together they take one 2-byte
            ' span after time.
            CmpArray(Position) = CampaignTable(0).RecentEventEntries(x).flags
            Position = Position + 1
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).RecentEventEntries(x).Team
            Position = Position + 1
            ' Growing by two without copying leaves two zero bytes between Team and EventTextSkip.
            ' Position must still advance past them so that EventTextSkip lands after the gap.
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).EventTextSkip)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).UiEventNode)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            ' eventTextSize is written just before the text and also sets how many text bytes are
            ' copied after it, so the stored size matches the stored text length.
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).RecentEventEntries(x).eventTextSize)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            ' Only eventTextSize bytes of the encoded text are copied, with no terminator added.
            ' The encoded text must be at least that long or Array.Copy throws; any extra bytes
            ' beyond the size are dropped.
            Dim TmpArray22(CampaignTable(0).RecentEventEntries(x).eventTextSize) As Byte
            TmpArray22 = Encoding.Default.GetBytes(CampaignTable(0).RecentEventEntries(x).eventText)
            Array.Resize(CmpArray, CmpArray.Length + CampaignTable(0).RecentEventEntries(x).eventTextSize)
            Array.Copy(TmpArray22, 0, CmpArray, Position, CampaignTable(0).RecentEventEntries(x).eventTextSize)
            Position = Position + CampaignTable(0).RecentEventEntries(x).eventTextSize
        Next
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).NumPriorityEventEntries)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        ' Priority events use the same 22-byte-plus-text record as recent events, behind their own
        ' 2-byte count, which also bounds this loop.
        For x As Integer = 0 To CampaignTable(0).NumPriorityEventEntries - 1
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).x)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).y)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).time)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).PriorityEventEntries(x).flags
            Position = Position + 1
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).PriorityEventEntries(x).Team
            Position = Position + 1
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).EventTextSkip)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).UiEventNode)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).PriorityEventEntries(x).eventTextSize)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            Dim TmpArray22(CampaignTable(0).PriorityEventEntries(x).eventTextSize) As Byte
            TmpArray22 = Encoding.Default.GetBytes(CampaignTable(0).PriorityEventEntries(x).eventText)
            Array.Resize(CmpArray, CmpArray.Length + CampaignTable(0).PriorityEventEntries(x).eventTextSize)
            Array.Copy(TmpArray22, 0, CmpArray, Position, CampaignTable(0).PriorityEventEntries(x).eventTextSize)
            Position = Position + CampaignTable(0).PriorityEventEntries(x).eventTextSize
        Next
        TmpArr = New Byte(2) {}
        ' The campaign map is stored as a 2-byte length followed by that many raw bytes, one per
        ' CampMap entry.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).CampMapSize)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        ' CampMapSize supplies both the length prefix and the loop bound. A size of 0 writes only
        ' the two prefix bytes, and CampMap must hold at least CampMapSize entries.
        For x As Integer = 0 To CampaignTable(0).CampMapSize - 1
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).CampMap(x)
            Position = Position + 1
        Next
        TmpArr = New Byte(2) {}
        ' LastIndexNum and NumAvailableSquadrons are written as 2-byte values. The squadron loop
        ' below runs over SquadInfo.Length rather than this count, so the written count matches
        ' the records only when the two are equal.
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).LastIndexNum)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2
        TmpArr = New Byte(2) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).NumAvailableSquadrons)
        Array.Resize(CmpArray, CmpArray.Length + 2)
        Array.Copy(TmpArr, 0, CmpArray, Position, 2)
        Position = Position + 2

        'Squadron info
        Dim MaxNameLength As Integer
        ' From version 102 the airbase-name width doubles from 40 to 80 bytes and four more
        ' squadron fields are appended. Each squadron record is therefore 68 bytes before 102 and
        ' 196 bytes from 102 on.
        If Version >= 102 Then
            MaxNameLength = 80
        Else
            MaxNameLength = 40
        End If

        Dim TmpArray4(4) As Byte
        Dim TmpArray44(2) As Byte
        Dim TmpArray45(2) As Byte
        Dim TmpArray48(MaxNameLength) As Byte

        Dim TmpArray33(MaxNameLength) As Byte

        ' Per-squadron record: X, Y, id num_ and id creator_ (4 bytes each); descriptionIndex,
        ' nameId, airbaseIcon and squadronPath (2 each); specialty, currentStrength and country
        ' bytes; the fixed-width airbase name; and one padding byte. That is 28 bytes plus the
        ' name width.
        For x As Integer = 0 To CampaignTable(0).SquadInfo.Length - 1
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).X)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).Y)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).id.num_)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).id.creator_)
            Array.Resize(CmpArray, CmpArray.Length + 4)
            Array.Copy(TmpArr, 0, CmpArray, Position, 4)
            Position = Position + 4
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).descriptionIndex)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2

            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).nameId)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).airbaseIcon)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            TmpArr = System.BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).squadronPath)
            Array.Resize(CmpArray, CmpArray.Length + 2)
            Array.Copy(TmpArr, 0, CmpArray, Position, 2)
            Position = Position + 2
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).SquadInfo(x).specialty
            Position = Position + 1

            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).SquadInfo(x).currentStrength
            Position = Position + 1
            Array.Resize(CmpArray, CmpArray.Length + 1)
            CmpArray(Position) = CampaignTable(0).SquadInfo(x).country
            Position = Position + 1
            ' The airbase name is fitted to MaxNameLength, so it is zero-padded or cut to 40 or 80
            ' bytes depending on Version.
            TmpArray33 = Encoding.Default.GetBytes(CampaignTable(0).SquadInfo(x).airbaseName)
            Array.Resize(TmpArray33, MaxNameLength)
            Array.Resize(CmpArray, CmpArray.Length + MaxNameLength)
            Array.Copy(TmpArray33, 0, CmpArray, Position, MaxNameLength)
            Position = Position + MaxNameLength
            Array.Resize(CmpArray, CmpArray.Length + 1)
            ' padding is taken from the structure rather than written as zero, so whatever byte
            ' the caller set is stored.
            CmpArray(Position) = CampaignTable(0).SquadInfo(x).padding
            Position = Position + 1
            ' From version 102 each squadron also gets flags (4), campId (2), texSet (2) and
            ' squadronName fitted to MaxNameLength, which is 80 here. This adds 88 bytes per
            ' record.
            If Version >= 102 Then
                TmpArray4 = BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).flags)
                Array.Resize(CmpArray, CmpArray.Length + 4)
                Array.Copy(TmpArray4, 0, CmpArray, Position, 4)
                Position = Position + 4
                TmpArray45 = BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).campId)
                Array.Resize(CmpArray, CmpArray.Length + 2)
                Array.Copy(TmpArray45, 0, CmpArray, Position, 2)
                Position = Position + 2

                TmpArray44 = BitConverter.GetBytes(CampaignTable(0).SquadInfo(x).texSet)
                Array.Resize(CmpArray, CmpArray.Length + 2)
                Array.Copy(TmpArray44, 0, CmpArray, Position, 2)
                Position = Position + 2

                TmpArray48 = Encoding.Default.GetBytes(CampaignTable(0).SquadInfo(x).squadronName)
                Array.Resize(TmpArray48, MaxNameLength)
                Array.Resize(CmpArray, CmpArray.Length + MaxNameLength)
                Array.Copy(TmpArray48, 0, CmpArray, Position, MaxNameLength)
                Position = Position + MaxNameLength
            End If
        Next
        'End Squadron Info
        Array.Resize(CmpArray, CmpArray.Length + 1)
        ' The tail of the record is the Tempo byte, then CreatorIP, CreationTime and CreationRand
        ' as 4-byte values, ending the campaign record.
        CmpArray(Position) = CampaignTable(0).Tempo
        Position = Position + 1
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).CreatorIP)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).CreationTime)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4
        TmpArr = New Byte(4) {}
        TmpArr = System.BitConverter.GetBytes(CampaignTable(0).CreationRand)
        Array.Resize(CmpArray, CmpArray.Length + 4)
        Array.Copy(TmpArr, 0, CmpArray, Position, 4)
        Position = Position + 4

        Cmp = CmpArray
    End Function
    'campaignbase.entitytype+.padding
    'campaignbase.id.num_
    'campaignbase.id.creator_
    'campbase.x
    'campbase.y
    'campbase.z+4 nulls
    'campbase.baseflags
    'campbase.owner
    'campbase.campid+.padding

    Private Function CampaignBase(ByVal thisCampBase As CampaignBase, ByVal Version As Integer) As Byte()
        ' Builds the 31-byte header that Unit and every unit type build on. The layout is
        ' entityType at 0, id num_ at 2, creator_ at 6, entityType again at 10, x at 12, y at 14,
        ' z at 16, spotTime at 20, spotted at 24, baseFlags at 26, owner at 28 and campId at 29.
        Dim CampArr() As Byte = {}
        ' Position starts at VB's default of 0. The first resize sets the length to 2 because
        ' CampArr begins empty.
        Dim Position As Integer
        Dim Buffer() As Byte
        Buffer = BitConverter.GetBytes(thisCampBase.entityType)
        Array.Resize(CampArr, 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Buffer = BitConverter.GetBytes(thisCampBase.id.num_)
        Array.Resize(CampArr, CampArr.Length + 4)
        Array.Copy(Buffer, 0, CampArr, Position, 4)
        Position = Position + 4
        Buffer = BitConverter.GetBytes(thisCampBase.id.creator_)
        Array.Resize(CampArr, CampArr.Length + 4)
        Array.Copy(Buffer, 0, CampArr, Position, 4)
        Position = Position + 4
        ' The 2-byte slot after the id receives entityType a second time. This keeps x at offset
        ' 12, the same layout Objectives writes inline.
        Buffer = BitConverter.GetBytes(thisCampBase.entityType)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Buffer = BitConverter.GetBytes(thisCampBase.x)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Buffer = BitConverter.GetBytes(thisCampBase.y)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        ' z takes four bytes while x and y take two, matching the objective header written by
        ' Objectives.
        Buffer = BitConverter.GetBytes(thisCampBase.z)
        Array.Resize(CampArr, CampArr.Length + 4)
        Array.Copy(Buffer, 0, CampArr, Position, 4)
        Position = Position + 4

        Buffer = BitConverter.GetBytes(thisCampBase.spotTime)
        Array.Resize(CampArr, CampArr.Length + 4)
        Array.Copy(Buffer, 0, CampArr, Position, 4)
        Position = Position + 4
        Buffer = BitConverter.GetBytes(thisCampBase.spotted)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Buffer = BitConverter.GetBytes(thisCampBase.baseFlags)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Array.Resize(CampArr, CampArr.Length + 1)
        CampArr(Position) = thisCampBase.owner
        Position = Position + 1
        Buffer = BitConverter.GetBytes(thisCampBase.campId)
        Array.Resize(CampArr, CampArr.Length + 2)
        Array.Copy(Buffer, 0, CampArr, Position, 2)
        Position = Position + 2
        Return CampArr
    End Function
#End Region

#Region "CAMPAIGN OBJECTIVES"
    ''objective.entity/padding
    ''objective.id.num_
    ''objective.id_creator_
    ''objective.entity/padding
    ''objective.x
    ''objective.y
    ''objective.z
    ''objective.spotTime
    ''objective.spotted
    ''objective.baseflags
    ''objective.owner
    ''objective.campid_padding
    ''objective.lastRepair
    ''objective.obj_flags
    ''objective.supply
    ''objective.fuel
    ''objective.losses
    ''objective.links
    ''objective.nameid
    ''objective.parent.num_
    ''objective.parent.
    ''objective.first_owner_padding
    ''objective.hasRadarData 'Can be 0, so check if Objective.detect_ratio = Nothing.  Changed in 1.01
    ''objective.detect_ratio(7)
    ''objective.simposition
    ''objective.campName Version 1.06
    Public Function Objectives(ByVal thisObj As Objective, ByVal Version As Integer, ByVal SubVer As Integer) As Byte()
        ' Serializes one objective. It starts with the same 31-byte header CampaignBase produces,
        ' written inline, then the repair and flag fields, the status list, the parent id, links,
        ' optional radar ratios and the fields later versions add. Version and SubVer decide how
        ' much zero padding follows losses, and whether the 28-byte sim position and the 80-byte
        ' name are appended.
        Dim Buffer() As Byte = {}
        Dim Position As Integer = 0
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(2) As Byte
        Dim TmpArray43(2) As Byte
        Dim TmpArray44(2) As Byte
        Dim TmpArray5(4) As Byte
        Dim TmpArray55(4) As Byte
        Dim TmpArray56(2) As Byte
        Dim TmpArray57(4) As Byte
        Dim TmpArray571(4) As Byte
        Dim TmpArray58(4) As Byte
        Dim TmpArray581(4) As Byte
        Dim TmpArray582(4) As Byte
        Dim TmpArray583(8) As Byte
        Dim TmpArray59(8) As Byte
        Dim TmpArray591(8) As Byte
        Dim TmpArray592(4) As Byte

        Dim CampNameTable(80) As Byte

        Dim TmpArr() As Byte
        ' Offsets mirror CampaignBase: entityType at 0, id at 2 and 6, entityType again at 10, x
        ' at 12, y at 14, z at 16, spotTime at 20, spotted at 24, baseFlags at 26, owner at 28 and
        ' campId at 29. The header ends at offset 31.
        TmpArr = BitConverter.GetBytes(thisObj.entityType)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArr, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray4 = BitConverter.GetBytes(thisObj.id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisObj.id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisObj.entityType)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray42, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray43 = BitConverter.GetBytes(thisObj.x)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray43, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray44 = BitConverter.GetBytes(thisObj.y)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray44, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray5 = BitConverter.GetBytes(thisObj.z)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray5, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray55 = BitConverter.GetBytes(thisObj.spotTime)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray55, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray56 = BitConverter.GetBytes(thisObj.spotted)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray56, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray571 = BitConverter.GetBytes(thisObj.baseFlags)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray571, 0, Buffer, Position, 2)
        Position = Position + 2
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.owner
        Position = Position + 1
        TmpArray57 = BitConverter.GetBytes(thisObj.campId)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray57, 0, Buffer, Position, 2)
        Position = Position + 2
        'End of Campaignbase

        'Third "line" of data
        TmpArr = System.BitConverter.GetBytes(thisObj.lastRepair)
        ' lastRepair occupies offsets 31 to 34, and obj_flags follows at 35 to 38.
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArr, 0, Buffer, Position, 4)
        Position = Position + 4

        TmpArr = System.BitConverter.GetBytes(thisObj.obj_flags)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArr, 0, Buffer, Position, 4)
        Position = Position + 4

        ' supply, fuel and losses take offsets 39, 40 and 41, which leaves Position at 42 before
        ' any version padding.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.supply
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.fuel
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.losses
        Position = Position + 1
        ' Before version 100 a zero gap follows losses. Versions 83 to 85 get 8 bytes. Versions 86
        ' to 99 get 12 bytes when SubVer is 0 and 8 otherwise. Versions below 83 get none. For
        ' example, version 86 with SubVer 0 moves Position from 42 to 54.
        If Version < 100 Then
            If Version >= 83 And Version < 86 Then
                Position = Position + 8
            ElseIf Version >= 86 Then
                If SubVer = 0 Then
                    Position = Position + 12
                ElseIf SubVer = 1 Then
                    Position = Position + 8
                Else
                    Position = Position + 8
                End If
            End If
        End If
        ' Here Position is advanced first and the array is then resized to match, which appends
        ' the gap as zero bytes. With no gap, Position already equals the length and the resize
        ' changes nothing.
        Array.Resize(Buffer, Position)

        ' numStatuses is written as a count byte and then bounds the loop, so exactly that many
        ' fstatus bytes follow it. A count of 0 writes only this byte, and fstatus must hold at
        ' least numStatuses entries.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.numStatuses
        Position = Position + 1
        For x As Integer = 0 To thisObj.numStatuses - 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisObj.fstatus(x)
            Position = Position + 1
        Next
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.priority
        Position = Position + 1

        ' nameId (2), parent num_ and creator_ (4 each) and first_owner (1) come before the links
        ' block.
        TmpArray58 = BitConverter.GetBytes(thisObj.nameId)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray58, 0, Buffer, Position, 2)
        Position = Position + 2

        TmpArray581 = BitConverter.GetBytes(thisObj.parent.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray581, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray582 = BitConverter.GetBytes(thisObj.parent.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray582, 0, Buffer, Position, 4)
        Position = Position + 4

        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.first_owner
        Position = Position + 1

        ' The links count byte is written before the Nothing check below, so it records
        ' thisObj.links as it was passed in.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.links
        Position = Position + 1
        ' When link_data is Nothing, links is cleared on the parameter so the If below is false
        ' and no link data is written. Any nonzero links value converts to True.
        If thisObj.link_data Is Nothing Then thisObj.links = 0
        If thisObj.links Then
            ' Each link is 8 cost bytes followed by the linked id's num_ and creator_, 16 bytes
            ' per link. The loop length comes from link_data.Length, and each costs array needs at
            ' least eight entries.
            For x As Integer = 0 To thisObj.link_data.Length - 1
                For y As Integer = 0 To 7
                    Array.Resize(Buffer, Buffer.Length + 1)
                    Buffer(Position) = thisObj.link_data(x).costs(y)
                    Position = Position + 1
                Next
                TmpArray583 = BitConverter.GetBytes(thisObj.link_data(x).id.num_)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray583, 0, Buffer, Position, 4)
                Position = Position + 4
                TmpArray59 = BitConverter.GetBytes(thisObj.link_data(x).id.creator_)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray59, 0, Buffer, Position, 4)
                Position = Position + 4
            Next
        End If

        ' The hasRadarData byte is always written. The eight 4-byte detect ratios, 32 bytes in
        ' all, follow only when that byte is above zero.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObj.hasRadarData
        Position = Position + 1
        If thisObj.hasRadarData > 0 Then
            For x As Integer = 0 To 7
                ' A missing detect_ratio array is replaced by an eight-element array of default
                ' values, so zeros are written instead of a null reference error. The check sits
                ' inside the loop, but it only acts on the first pass.
                If thisObj.detect_ratio Is Nothing Then Array.Resize(thisObj.detect_ratio, 8)
                TmpArray591 = BitConverter.GetBytes(thisObj.detect_ratio(x))
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray591, 0, Buffer, Position, 4)
                Position = Position + 4
            Next
        End If
        'This is new in 1.07
        If Version >= 103 Then
            'Write simpostion as 3 Doubles
            TmpArray592 = BitConverter.GetBytes(thisObj.simPostion.y)
            ' Coordinates are written in the order y, x, z, each as the first 8 bytes of its
            ' GetBytes result. The scaled heading follows as 4 bytes, giving 28 bytes for versions
            ' 103 and up.
            Array.Resize(Buffer, Buffer.Length + 8)
            Array.Copy(TmpArray592, 0, Buffer, Position, 8)
            Position = Position + 8
            TmpArray592 = BitConverter.GetBytes(thisObj.simPostion.x)
            Array.Resize(Buffer, Buffer.Length + 8)
            Array.Copy(TmpArray592, 0, Buffer, Position, 8)
            Position = Position + 8
            TmpArray592 = BitConverter.GetBytes(thisObj.simPostion.z)
            Array.Resize(Buffer, Buffer.Length + 8)
            Array.Copy(TmpArray592, 0, Buffer, Position, 8)
            Position = Position + 8
            ' simHeaing is multiplied by DTR, so the stored heading is in radians. For example,
            ' 180 is written as about 3.14159.
            TmpArray592 = BitConverter.GetBytes(thisObj.simHeaing * DTR)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray592, 0, Buffer, Position, 4)
            Position = Position + 4
        End If

        ' From version 106 the campaign name is encoded and zero-padded or cut to exactly 80
        ' bytes. It ends the objective record.
        If Version >= 106 Then
            CampNameTable = Encoding.Default.GetBytes(thisObj.CampName)
            Array.Resize(CampNameTable, 80)
            Array.Resize(Buffer, Buffer.Length + 80)
            Array.Copy(CampNameTable, 0, Buffer, Position, 80)
            Position = Position + 80
        End If
        Return Buffer
    End Function
#End Region

#Region "CAMPAIGN OBJECTIVE DELTAS"
    ''objdelta.id.num_
    ''objdelta.id.creator_
    ''objdelta.lastRepair
    ''objdelta.owner
    ''objdelta.supply
    ''objdelta.fuel
    ''objdelta.losses
    ''Statuses	
    Public Function ObjDeltas(ByVal thisObjDelta As ObjectiveDeltas, ByVal Version As Integer) As Byte()
        ' Writes one objective delta: id num_ and creator_ at offsets 0 and 4, last_repair at 8,
        ' then owner, supply, fuel and losses bytes at 12 to 15, then numFstatus at 16 followed by
        ' that many status bytes. A delta with 3 statuses is therefore 20 bytes.
        Dim Buffer() As Byte = {}
        Dim Position As Integer = 0

        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte

        TmpArray4 = BitConverter.GetBytes(thisObjDelta.id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisObjDelta.id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4

        TmpArray42 = BitConverter.GetBytes(thisObjDelta.last_repair)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4

        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObjDelta.owner
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObjDelta.supply
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObjDelta.fuel
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObjDelta.losses
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisObjDelta.numFstatus
        Position = Position + 1
        ' The loop bound is numFstatus, the value just written, so the count byte and the bytes
        ' after it agree. fStatus must hold at least that many entries.
        For x As Integer = 0 To thisObjDelta.numFstatus - 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisObjDelta.fStatus(x)
            Position = Position + 1
        Next
        Return Buffer
    End Function
#End Region

#Region "UNIT"
    'CampaignBase Elements
    'unit.last_check
    'unit.roster
    'unit.unit_flags
    'unit.dest_x
    'unit.dest_y
    'unit.target_id.num_
    'unit.target_id.creator_
    'unit.cargoid.num_
    'unit.cargoid.creator_
    'unit.moved+.losses+.tactic
    'unit.current_wp
    'unit.nameid
    'unit.reinforcement
    'unit.numwaypoints+.padding*2
    'unit.waypiont.haves
    'unit.waypiont.GridX
    'unit.waypiont.GridY
    'unit.waypiont.GridZ
    'unit.waypiont.Arrive
    'unit.waypiont.Action
    'unit.waypoint.RouteAction
    'unit.waypoint.Formation
    'unit.waypoint.Flags
    'unit.waypoint.TargetID.num_
    'unit.waypoint.TargetID.creator_
    'unit.waypoint.TargetBuilding
    'unit.waypoint.Depart
    Private Function Unit(ByVal thisUnit As Unit, ByVal Version As Integer) As Byte()
        ' Extends the 31-byte CampaignBase header with the common unit fields and the waypoint
        ' list. AirUnit, GroundUnit and TaskForce start from its output, so the returned length is
        ' the offset where their own fields begin.
        Dim Buffer() As Byte = CampaignBase(thisUnit, Version)
        ' Starting Position at the header length appends after CampaignBase's bytes. Each later
        ' field keeps Position equal to Buffer.Length.
        Dim Position As Integer = Buffer.Length
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Dim TmpArray47(2) As Byte
        Dim TmpArray48(2) As Byte
        Dim TmpArray43(4) As Byte
        Dim TmpArray44(4) As Byte
        Dim TmpArray45(4) As Byte
        Dim TmpArray46(4) As Byte
        Dim TmpArray471(2) As Byte
        Dim TmpArray472(2) As Byte
        Dim TmpArray473(2) As Byte
        Dim TmpArray474(2) As Byte

        ' Fixed part: last_check, roster and unit_flags (4 each); dest_x and dest_y (2 each);
        ' target_id and cargo_id (8 each); the bytes moved, losses and tactic; then current_wp,
        ' name_id, reinforcement and numWaypoints (2 each). It ends at offset 74.
        TmpArray4 = BitConverter.GetBytes(thisUnit.last_check)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisUnit.roster)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisUnit.unit_flags)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray47 = BitConverter.GetBytes(thisUnit.dest_x)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray47, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray48 = BitConverter.GetBytes(thisUnit.dest_y)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray48, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray43 = BitConverter.GetBytes(thisUnit.target_id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray43, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray44 = BitConverter.GetBytes(thisUnit.target_id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray44, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray45 = BitConverter.GetBytes(thisUnit.cargo_id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray45, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray46 = BitConverter.GetBytes(thisUnit.cargo_id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray46, 0, Buffer, Position, 4)
        Position = Position + 4

        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisUnit.moved
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisUnit.losses
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisUnit.tactic
        Position = Position + 1
        TmpArray471 = BitConverter.GetBytes(thisUnit.current_wp)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray471, 0, Buffer, Position, 2)
        Position = Position + 2

        TmpArray472 = BitConverter.GetBytes(thisUnit.name_id)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray472, 0, Buffer, Position, 2)
        Position = Position + 2

        TmpArray473 = BitConverter.GetBytes(thisUnit.reinforcement)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray473, 0, Buffer, Position, 2)
        Position = Position + 2
        ' numWaypoints is written as a 2-byte count and is also the loop bound below, so the
        ' waypoints array needs at least that many entries.
        TmpArray474 = BitConverter.GetBytes(thisUnit.numWaypoints)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray474, 0, Buffer, Position, 2)
        Position = Position + 2

        Dim TmpArray49(4) As Byte
        Dim TmpArray491(4) As Byte
        Dim TmpArray492(4) As Byte
        Dim TmpArray493(4) As Byte
        Dim TmpArray494(4) As Byte

        ' Each waypoint starts with a 14-byte core: haves, GridX, GridY, GridZ, Arrive, Action,
        ' RouteAction and Formation. Fields chosen by version and by bits of haves are then added.
        For x As Integer = 0 To thisUnit.numWaypoints - 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisUnit.waypoints(x).haves
            Position = Position + 1
            TmpArray471 = BitConverter.GetBytes(thisUnit.waypoints(x).GridX)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray471, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray471 = BitConverter.GetBytes(thisUnit.waypoints(x).GridY)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray471, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray471 = BitConverter.GetBytes(thisUnit.waypoints(x).GridZ)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray471, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray49 = BitConverter.GetBytes(thisUnit.waypoints(x).Arrive)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray49, 0, Buffer, Position, 4)
            Position = Position + 4
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisUnit.waypoints(x).Action
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisUnit.waypoints(x).RouteAction
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisUnit.waypoints(x).Formation
            Position = Position + 1

            ' Waypoint flags take 2 bytes before version 73 and 4 bytes from 73 on.
            If Version < 73 Then
                TmpArray491 = BitConverter.GetBytes(thisUnit.waypoints(x).Flags)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray491, 0, Buffer, Position, 2)
                Position = Position + 2
            Else
                TmpArray491 = BitConverter.GetBytes(thisUnit.waypoints(x).Flags)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray491, 0, Buffer, Position, 4)
                Position = Position + 4
            End If

            ' Bit 1 (value 2) of haves adds the target id and target building, 9 bytes. From
            ' version 104 it also adds four designated targets of 9 bytes each, 36 bytes more.
            If (thisUnit.waypoints(x).haves And 2) <> 0 Then
                TmpArray492 = BitConverter.GetBytes(thisUnit.waypoints(x).TargetID.num_)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray492, 0, Buffer, Position, 4)
                Position = Position + 4
                TmpArray493 = BitConverter.GetBytes(thisUnit.waypoints(x).TargetID.creator_)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray493, 0, Buffer, Position, 4)
                Position = Position + 4
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisUnit.waypoints(x).TargetBuilding
                Position = Position + 1

                If Version > 103 Then
                    For y As Integer = 0 To 3
                        TmpArray492 = BitConverter.GetBytes(thisUnit.waypoints(x).DesignatedTargetID(y).num_)
                        Array.Resize(Buffer, Buffer.Length + 4)
                        Array.Copy(TmpArray492, 0, Buffer, Position, 4)
                        Position = Position + 4
                        TmpArray493 = BitConverter.GetBytes(thisUnit.waypoints(x).DesignatedTargetID(y).creator_)
                        Array.Resize(Buffer, Buffer.Length + 4)
                        Array.Copy(TmpArray493, 0, Buffer, Position, 4)
                        Position = Position + 4
                        Array.Resize(Buffer, Buffer.Length + 1)
                        Buffer(Position) = thisUnit.waypoints(x).DesignatedTargetBuilding(y)
                        Position = Position + 1
                    Next
                End If
            End If

            ' Bit 0 (value 1) of haves adds the 4-byte Depart time. For example, haves = 3 at
            ' version 108 gives 14 + 4 + 9 + 36 + 4 = 67 bytes for the waypoint; haves = 0 before
            ' version 73 gives 16.
            If (thisUnit.waypoints(x).haves And 1) <> 0 Then
                TmpArray494 = BitConverter.GetBytes(thisUnit.waypoints(x).Depart)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray494, 0, Buffer, Position, 4)
                Position = Position + 4
            End If

            ' Versions 86 to 99 end each waypoint with four zero bytes, added by growing the array
            ' without copying.
            If Version < 100 Then
                If Version >= 86 Then
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Position = Position + 4
                End If
            End If
        Next

        Return Buffer
    End Function
#End Region

#Region "AIR UNIT"
    ''' <summary>
    ''' Air units add nothing to the unit layout, so this returns Unit's bytes unchanged. Squadron,
    ''' Package and Flight all start from this result.
    ''' </summary>
    Private Function AirUnit(ByVal thisAirUnit As AirUnit, ByVal Version As Integer) As Byte()
        Return Unit(thisAirUnit, Version)
    End Function
#End Region

#Region "SQUADRON"
    'airUnit.fuel
    'airUnit.specialty
    'airUnit.campSpecificRating
    'Airunit.stores
    'airunit.pilots.pilot_id
    'airunit.pilots.pilot_skill_and_rating
    'airunit.pilots.pilot_status
    'airunit.pilots.aa_kills
    'airunit.pilots.ag_kills
    'airunit.pilots.as_kills
    'airunit.pilots.an_kills
    'airunit.pilots.padding.missions_flown
    'airunit.schedule
    'airunit.airbase_id
    'airunit.hot_spot
    'if hotspot=3 then junk
    'airunit.rating
    'airunit.aa_kills
    'airunit.ag_kills
    'airunit.as_kills
    'airunit.an_kills
    'airunit.missions_flown
    'airunit.mission_score
    'airunit.total_losses
    'airunit.pilot_losses
    'airunit.squadron_patch
    Public Function Squadron(ByVal thisSquadron As Squadron, ByVal Version As Integer, ByVal Export As Boolean) As Byte()
        ' Appends squadron data after the air unit record: fuel, specialty, optional ratings,
        ' stores, pilots, schedule, the airbase and hot spot ids, ratings, kill totals, losses,
        ' the patch and a version-gated tail. Export only controls whether the 80-byte name is
        ' included for versions 101 and up, so the same squadron can produce records that differ
        ' by 80 bytes.
        Dim Buffer() As Byte = AirUnit(thisSquadron, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Dim TmpArray43(4) As Byte
        Dim TmpArray44(2) As Byte
        Dim TmpArray471(2) As Byte
        Dim TmpArray472(2) As Byte
        Dim TmpArray473(2) As Byte
        Dim TmpArray474(4) As Byte
        Dim TmpArray52(2) As Byte
        Dim TmpArray53(2) As Byte
        Dim TmpArray54(2) As Byte
        Dim TmpArray59(4) As Byte
        Dim NameTable(80) As Byte

        TmpArray4 = BitConverter.GetBytes(thisSquadron.fuel)
        ' fuel takes 4 bytes, followed by the specialty byte.
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisSquadron.specialty
        Position = Position + 1

        ' Sixteen campaign-specific rating bytes exist only from version 101, so
        ' campSpecificRating must have at least 16 entries at those versions.
        If Version >= 101 Then
            For x As Integer = 0 To 15
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisSquadron.campSpecificRating(x)
                Position = Position + 1
            Next
        End If

        ' stores, pilots, schedule and rating are written for their full array lengths with no
        ' count prefix, so the array sizes alone decide how many bytes each block takes.
        For x As Integer = 0 To thisSquadron.stores.Length - 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.stores(x)
            Position = Position + 1
        Next
        ' Each pilot takes 10 bytes: pilot_id (2), the skill/rating, status and four kill-count
        ' bytes, then missions_flown (2).
        For x As Integer = 0 To thisSquadron.pilots.Length - 1
            TmpArray471 = BitConverter.GetBytes(thisSquadron.pilots(x).pilot_id)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray471, 0, Buffer, Position, 2)
            Position = Position + 2
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).pilot_skill_and_rating
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).pilot_status
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).aa_kills
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).ag_kills
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).as_kills
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.pilots(x).an_kills
            Position = Position + 1
            TmpArray474 = BitConverter.GetBytes(thisSquadron.pilots(x).missions_flown)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray474, 0, Buffer, Position, 2)
            Position = Position + 2
        Next
        ' Each schedule entry is copied as 4 bytes.
        For x As Integer = 0 To thisSquadron.schedule.Length - 1
            TmpArray4 = BitConverter.GetBytes(thisSquadron.schedule(x))
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4, 0, Buffer, Position, 4)
            Position = Position + 4
        Next
        ' airbase_id and hot_spot are each written as num_ then creator_, 16 bytes together.
        TmpArray41 = BitConverter.GetBytes(thisSquadron.airbase_id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisSquadron.airbase_id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray43 = BitConverter.GetBytes(thisSquadron.hot_spot.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray43, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray44 = BitConverter.GetBytes(thisSquadron.hot_spot.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray44, 0, Buffer, Position, 4)
        Position = Position + 4
        ' Versions 6 to 15 carry an extra 8-byte junk id after hot_spot.
        If Version >= 6 AndAlso Version < 16 Then
            TmpArray471 = BitConverter.GetBytes(thisSquadron.junk.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray471, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray472 = BitConverter.GetBytes(thisSquadron.junk.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray472, 0, Buffer, Position, 4)
            Position = Position + 4
        End If
        For x As Integer = 0 To thisSquadron.rating.Length - 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.rating(x)
            Position = Position + 1
        Next

        ' Six 2-byte totals follow: aa, ag, as and an kills, missions flown and mission score.
        ' total_losses and pilot_losses follow as single bytes.
        TmpArray471 = BitConverter.GetBytes(thisSquadron.aa_kills)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray471, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray472 = BitConverter.GetBytes(thisSquadron.ag_kills)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray472, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray473 = BitConverter.GetBytes(thisSquadron.as_kills)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray473, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray52 = BitConverter.GetBytes(thisSquadron.an_kills)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray52, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray53 = BitConverter.GetBytes(thisSquadron.missions_flown)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray53, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray54 = BitConverter.GetBytes(thisSquadron.mission_score)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray54, 0, Buffer, Position, 2)
        Position = Position + 2
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisSquadron.total_losses
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisSquadron.pilot_losses
        Position = Position + 1

        ' squadron_patch takes 2 bytes from version 100 and a single byte before that. In the
        ' single-byte case the value is converted to Byte on assignment, so it must lie between 0
        ' and 255.
        If Version >= 100 Then
            TmpArray474 = BitConverter.GetBytes(thisSquadron.squadron_patch)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray474, 0, Buffer, Position, 2)
            Position = Position + 2
        Else
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.squadron_patch
            Position = Position + 1
        End If

        If Version >= 101 Then
            ' A Nothing name is replaced by an empty string first, because encoding Nothing would
            ' throw. An empty name then becomes 80 zero bytes.
            If Export Then
                If thisSquadron.squadronName Is Nothing Then thisSquadron.squadronName = ""
                NameTable = Encoding.Default.GetBytes(thisSquadron.squadronName)
                Array.Resize(NameTable, 80)
                Array.Resize(Buffer, Buffer.Length + 80)
                Array.Copy(NameTable, 0, Buffer, Position, 80)
                Position = Position + 80
            End If
        End If

        ' Version 102 adds squadronRetaskAt (4) and veh_relocate (1). Version 105 adds a 4-byte
        ' texSet after them.
        If Version >= 102 Then
            TmpArray59 = BitConverter.GetBytes(thisSquadron.squadronRetaskAt)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray59, 0, Buffer, Position, 4)
            Position = Position + 4
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisSquadron.veh_relocate
            Position = Position + 1
        End If

        If Version >= 105 Then 'OF heavy Texture sets
            TmpArray59 = BitConverter.GetBytes(thisSquadron.texSet)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray59, 0, Buffer, Position, 4)
            Position = Position + 4
        End If
        Return Buffer
    End Function
#End Region

#Region "PACKAGE"
    'airunit.elements
    'airunit.element.num_+.creator_
    'airunit.interceptor.num_+.creator_
    'airunit.awacs.num_+.creator_
    'airunit.jstar.num_+.creator_
    'airunit.ecm.num_+.creator_
    'airunit.tanker.num_+.creator_
    'airunit.wait_cycles
    '===CYCLE 0 also sends the follwing==
    'airunit.requests+6 nulls
    'airunit.responses
    'If Version < 35 then airunit.threat+.padding
    'airunit.mis_request.mission+.aircraft+.context+.roe_check
    'airunit.mis_request.requesterid.num_+.creator_
    'airunit.mis_request.targetid.num_+.creator_
    'airunit.mis_request.isid.num_+.creator_
    'airunit.mis_request.tot
    'if v35 then airunit.mis_request.action_type
    'if v41 then airunit.mis_request.priority +.padding
    '
    'if not final 
    'airunit.flights
    'airunit.wait_for
    'airunit.iax
    'airunit.iay
    'airunit.eax
    'airunit.eay
    'airunit.bpx
    'airunit.bpy
    'airunit.tpx
    'airunit.tpy
    'airunit.takeoff
    'airunit.tp_time
    'airunit.package_flags
    'airunit.caps
    'airunit.requests+6 nulls
    'airunit.responses
    'If v35 then airunit.threat+.padding
    '
    '
    'MINOR CORRECTION FOR 1.02 ADDED END OF WAYPOINT STRUCTURE FOR INGRESS / EGRESS
    '	DWORD   extra;                  // ? 
    '	DWORD   extraz;                 // ? 
    '	DWORD   extrazz;                // ? 
    Public Function Package(ByVal thisPackage As Package, ByVal Version As Integer) As Byte()
        ' Appends package data after the air unit record. When Final(thisPackage) holds and
        ' wait_cycles is 0, a short form with the request counters and a compact mission request
        ' is written. Otherwise the full form is written: flights, route points, times, ingress
        ' and egress waypoints, and a complete mission request of 76 bytes, or 64 before version
        ' 35.
        Dim Buffer() As Byte = AirUnit(thisPackage, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Dim TmpArray43(4) As Byte
        Dim TmpArray44(4) As Byte
        Dim TmpArray471(4) As Byte
        Dim TmpArray472(4) As Byte
        Dim TmpArray473(4) As Byte
        Dim TmpArray474(4) As Byte
        Dim TmpArray475(4) As Byte
        Dim TmpArray476(4) As Byte
        Dim TmpArray477(4) As Byte
        Dim TmpArray478(2) As Byte
        Dim TmpArray4720(2) As Byte
        Dim TmpArray4721(2) As Byte
        Dim TmpArray4722(2) As Byte
        Dim TmpArray4723(2) As Byte

        ' elements is written as a count byte that also bounds the loop. It is followed by 8 bytes
        ' per element id, so element needs at least that many entries.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisPackage.elements
        Position = Position + 1
        For x As Integer = 0 To thisPackage.elements - 1
            TmpArray4 = BitConverter.GetBytes(thisPackage.element(x).num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray41 = BitConverter.GetBytes(thisPackage.element(x).creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray41, 0, Buffer, Position, 4)
            Position = Position + 4
        Next
        ' The interceptor, awacs, jstar, ecm and tanker ids follow, 40 bytes in that order, then
        ' the wait_cycles byte.
        TmpArray4 = BitConverter.GetBytes(thisPackage.interceptor.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisPackage.interceptor.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisPackage.awacs.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray43 = BitConverter.GetBytes(thisPackage.awacs.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray43, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray44 = BitConverter.GetBytes(thisPackage.jstar.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray44, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray471 = BitConverter.GetBytes(thisPackage.jstar.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray471, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray472 = BitConverter.GetBytes(thisPackage.ecm.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray472, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray473 = BitConverter.GetBytes(thisPackage.ecm.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray473, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray474 = BitConverter.GetBytes(thisPackage.tanker.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray474, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray475 = BitConverter.GetBytes(thisPackage.tanker.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray475, 0, Buffer, Position, 4)
        Position = Position + 4
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisPackage.wait_cycles
        Position = Position + 1

        ' VB's And evaluates both sides here. The short form is chosen only when bit 20 of
        ' unit_flags is set and wait_cycles is 0. For example, unit_flags &H100000 with
        ' wait_cycles 2 still takes the full branch.
        If Final(thisPackage) And thisPackage.wait_cycles = 0 Then
            ' The short form begins with the 2-byte requests value.
            TmpArray476 = BitConverter.GetBytes(thisPackage.requests)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray476, 0, Buffer, Position, 2)
            Position = Position + 2
            ' Before version 35 a 2-byte threat_stats sits between requests and responses. The
            ' same rule applies in both branches.
            If Version < 35 Then
                TmpArray477 = BitConverter.GetBytes(thisPackage.threat_stats)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray477, 0, Buffer, Position, 2)
                Position = Position + 2
            End If
            TmpArray478 = BitConverter.GetBytes(thisPackage.responses)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray478, 0, Buffer, Position, 2)
            Position = Position + 2
            ' Short mission request: the mission, aircraft, context and roe_check bytes, the
            ' requester and target ids, and tot. action_type is added from version 35 and priority
            ' from version 41.
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.mission
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.aircraft
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.context
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.roe_check
            Position = Position + 1

            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.requesterID.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.requesterID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.targetID.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.targetID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            ' tot takes 4 bytes here, as in the full mission request.
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.tot)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            If Version >= 35 Then
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.action_type
                Position = Position + 1
            End If
            ' priority is written as two bytes, so it adds 2 to the short form for versions 41 and
            ' up.
            If Version >= 41 Then
                '1.40 uses this extra short for priority
                TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.priority)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray4723, 0, Buffer, Position, 2)
                Position = Position + 2
            End If
        Else
            ' Full form: the flights byte, wait_for, then eight 2-byte route coordinates (iax,
            ' iay, eax, eay, bpx, bpy, tpx, tpy). takeoff, tp_time and package_flags follow at 4
            ' bytes each, then caps, requests, optional threat_stats and responses.
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.flights
            Position = Position + 1
            TmpArray4720 = BitConverter.GetBytes(thisPackage.wait_for)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4721 = BitConverter.GetBytes(thisPackage.iax)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4721, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4722 = BitConverter.GetBytes(thisPackage.iay)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4722, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.eax)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4721 = BitConverter.GetBytes(thisPackage.eay)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4721, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4722 = BitConverter.GetBytes(thisPackage.bpx)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4722, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.bpy)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4721 = BitConverter.GetBytes(thisPackage.tpx)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4721, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4722 = BitConverter.GetBytes(thisPackage.tpy)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4722, 0, Buffer, Position, 2)
            Position = Position + 2
            ' takeoff, tp_time and package_flags are the only 4-byte values in this run of route
            ' fields.
            TmpArray4720 = BitConverter.GetBytes(thisPackage.takeoff)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4721 = BitConverter.GetBytes(thisPackage.tp_time)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4721, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4722 = BitConverter.GetBytes(thisPackage.package_flags)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4722, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4720 = BitConverter.GetBytes(thisPackage.caps)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4721 = BitConverter.GetBytes(thisPackage.requests)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4721, 0, Buffer, Position, 2)
            Position = Position + 2
            If Version < 35 Then
                TmpArray4722 = BitConverter.GetBytes(thisPackage.threat_stats)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray4722, 0, Buffer, Position, 2)
                Position = Position + 2
            End If
            ' responses ends the counters, and the waypoint lists follow it.
            TmpArray4720 = BitConverter.GetBytes(thisPackage.responses)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            Array.Resize(Buffer, Buffer.Length + 1)
            ' num_ingress_waypoints is a count byte and the loop bound, so ingress_waypoints needs
            ' at least that many entries.
            Buffer(Position) = thisPackage.num_ingress_waypoints
            Position = Position + 1
            Dim TmpArray47191(2) As Byte
            Dim TmpArray47192(2) As Byte
            Dim TmpArray47193(2) As Byte
            Dim TmpArray47194(4) As Byte
            ' Ingress waypoints use the same core, flags width, haves bits and version padding as
            ' Unit's waypoints. They never include the designated-target block that Unit adds from
            ' version 104.
            For x1 As Integer = 0 To thisPackage.num_ingress_waypoints - 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.ingress_waypoints(x1).haves
                Position = Position + 1
                TmpArray47191 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).GridX)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47191 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).GridY)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47191 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).GridZ)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47194 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).Arrive)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray47194, 0, Buffer, Position, 4)
                Position = Position + 4
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.ingress_waypoints(x1).Action
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.ingress_waypoints(x1).RouteAction
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.ingress_waypoints(x1).Formation
                Position = Position + 1

                ' Flags take 2 bytes before version 73 and 4 bytes after, matching Unit's
                ' waypoints.
                If Version < 73 Then
                    TmpArray47191 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).Flags)
                    Array.Resize(Buffer, Buffer.Length + 2)
                    Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                    Position = Position + 2
                Else
                    TmpArray47191 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).Flags)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47191, 0, Buffer, Position, 4)
                    Position = Position + 4
                End If

                ' Bit 1 of haves adds 9 target bytes and bit 0 adds the 4-byte Depart time, as in
                ' Unit.
                If (thisPackage.ingress_waypoints(x1).haves And 2) <> 0 Then
                    TmpArray47192 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).TargetID.num_)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47192, 0, Buffer, Position, 4)
                    Position = Position + 4
                    TmpArray47193 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).TargetID.creator_)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47193, 0, Buffer, Position, 4)
                    Position = Position + 4
                    Array.Resize(Buffer, Buffer.Length + 1)
                    Buffer(Position) = thisPackage.ingress_waypoints(x1).TargetBuilding
                    Position = Position + 1
                End If

                If (thisPackage.ingress_waypoints(x1).haves And 1) <> 0 Then
                    TmpArray47194 = BitConverter.GetBytes(thisPackage.ingress_waypoints(x1).Depart)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47194, 0, Buffer, Position, 4)
                    Position = Position + 4
                End If

                ' Versions 86 to 99 append four zero bytes to each ingress waypoint.
                If Version < 100 Then
                    If Version >= 86 Then
                        Array.Resize(Buffer, Buffer.Length + 4)
                        Position = Position + 4
                    End If
                End If
            Next
            ' Egress waypoints follow with their own count byte and the same per-waypoint layout.
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.num_egress_waypoints
            Position = Position + 1
            For x2 As Integer = 0 To thisPackage.num_egress_waypoints - 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.egress_waypoints(x2).haves
                Position = Position + 1
                TmpArray47191 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).GridX)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47191 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).GridY)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47191 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).GridZ)
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47191, 0, Buffer, Position, 2)
                Position = Position + 2
                TmpArray47194 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).Arrive)
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray47194, 0, Buffer, Position, 4)
                Position = Position + 4
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.egress_waypoints(x2).Action
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.egress_waypoints(x2).RouteAction
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.egress_waypoints(x2).Formation
                Position = Position + 1

                If Version < 73 Then
                    TmpArray47192 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).Flags)
                    Array.Resize(Buffer, Buffer.Length + 2)
                    Array.Copy(TmpArray47192, 0, Buffer, Position, 2)
                    Position = Position + 2
                Else
                    TmpArray47192 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).Flags)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47192, 0, Buffer, Position, 4)
                    Position = Position + 4
                End If

                If (thisPackage.egress_waypoints(x2).haves And 2) <> 0 Then
                    TmpArray47193 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).TargetID.num_)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47193, 0, Buffer, Position, 4)
                    Position = Position + 4
                    TmpArray47194 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).TargetID.creator_)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47194, 0, Buffer, Position, 4)
                    Position = Position + 4
                    Array.Resize(Buffer, Buffer.Length + 1)
                    Buffer(Position) = thisPackage.egress_waypoints(x2).TargetBuilding
                    Position = Position + 1
                End If

                If (thisPackage.egress_waypoints(x2).haves And 1) <> 0 Then
                    TmpArray47192 = BitConverter.GetBytes(thisPackage.egress_waypoints(x2).Depart)
                    Array.Resize(Buffer, Buffer.Length + 4)
                    Array.Copy(TmpArray47192, 0, Buffer, Position, 4)
                    Position = Position + 4
                End If

                If Version < 100 Then
                    If Version >= 86 Then
                        Array.Resize(Buffer, Buffer.Length + 4)
                        Position = Position + 4
                    End If
                End If
            Next
            'Mission Request
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.requesterID.num_)
            ' Full mission request, 76 bytes from version 35. It holds four ids (requester,
            ' target, secondary, pak), who and vs with two zero bytes, tot, tx, ty, flags, caps,
            ' target_num, speed, match_strength, priority, six single bytes and then the
            ' version-35 extras. AirTaskingManager writes the same layout for each request.
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.requesterID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.targetID.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.targetID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            ' secondaryID and pakID appear only in this full form, not in the short form above.
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.secondaryID.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.secondaryID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.pakID.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.pakID.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4

            ' who and vs are single bytes, and the two zero bytes after them put tot at offset 36
            ' of the request record.
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.who
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.vs
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 2)
            Position = Position + 2

            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.tot)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.tx)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.ty)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4723 = BitConverter.GetBytes(thisPackage.mis_request.flags)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray4723, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.caps)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.target_num)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.speed)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.match_strength)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            TmpArray4720 = BitConverter.GetBytes(thisPackage.mis_request.priority)
            Array.Resize(Buffer, Buffer.Length + 2)
            Array.Copy(TmpArray4720, 0, Buffer, Position, 2)
            Position = Position + 2
            Array.Resize(Buffer, Buffer.Length + 1)
            ' tot_type, action_type, mission, aircraft, context and roe_check are six consecutive
            ' single bytes, bringing the record to 64 bytes.
            Buffer(Position) = thisPackage.mis_request.tot_type
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.action_type
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.mission
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.aircraft
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.context
            Position = Position + 1
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisPackage.mis_request.roe_check
            Position = Position + 1
            ' From version 35 the record adds delayed, start_block, final_block, four slots,
            ' min_to and max_to, then three zero bytes: 12 bytes in all.
            If Version >= 35 Then
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.delayed
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.start_block
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.final_block
                Position = Position + 1
                For x As Integer = 0 To 3
                    Array.Resize(Buffer, Buffer.Length + 1)
                    Buffer(Position) = thisPackage.mis_request.slots(x)
                    Position = Position + 1
                Next
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.min_to
                Position = Position + 1
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisPackage.mis_request.max_to
                Position = Position + 1
                ' The three zero bytes close the record at 76 bytes.
                Array.Resize(Buffer, Buffer.Length + 3)
                Position = Position + 3
            End If
        End If
        Return Buffer
    End Function

    'Final==true
    'airunit.iax
    'airunit.iay
    'airunit.unit_flags&=final
    'airunit.dest_x
    'airunit.dest_y
    'airunit.roster full
    'airunit.
    Protected Overloads ReadOnly Property Final(ByVal thisPackage As Package) As Boolean
        Get
            ' Returns True when bit 20 (U_FINAL, 0x100000) of unit_flags is set. For example,
            ' &H100001 gives True and &H0FFFFF gives False. The flag is read on each call, so
            ' Package sees the flags as they are when it is called.
            Return (thisPackage.unit_flags And U_FINAL) > 0
        End Get
    End Property

#End Region

#Region "FLIGHT"
    'airunit.z
    'airunit.fuel_burnt
    'airunit.fuel_initial
    'airunit.laser code(v6)
    'airunit.last_move
    'airunit.last_combat
    'airunit.time_on_target
    'airunit.mission_over_time
    'airunit.mission_target
    'airunit.loadouts
    'airunit.loadout.weapon_id/weaponCount
    'if version > 65 then airunit.old_mission
    'airunit.mission
    'airunit.last_direction
    'airunit.priority
    'airunit.mission_id
    'if version < 14 airunit.dummy
    'airunit.eval_flags
    'if version > 65 then airunit.mission_context
    'airunit.package.num_+.creator_
    'airunit.squadron.num_+.creator_
    'if version > 65 then airunit.requester.num_.creator_
    'airunit.slots
    'airunit.pilots
    'airunit.plane_stats
    'airunit.player_slots
    'airunit.player_slots
    'airunit.last_player_slot
    'airunit.callsign_id
    'airunit.callsign_num
    'airunit.refuelquantity
    'OF heavy texture sets
    'airunit.texSet(4)	//OF	
    'airunit.TacanChannel(4)
    'airunit.TacanBand(4)
    Public Function Flight(ByVal thisFlight As Flight, ByVal Version As Integer) As Byte()
        ' Appends flight data after the air unit record. It covers position and fuel, optional
        ' per-aircraft fuel and laser codes, timing fields, loadouts, mission bytes, the package,
        ' squadron and requester ids, four-slot arrays, callsign and refuel data, and then
        ' version-gated texture, TACAN and padding tails.
        Dim Buffer() As Byte = AirUnit(thisFlight, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Dim TmpArray47(2) As Byte
        Dim TmpArray44(4) As Byte
        Dim TmpArray45(4) As Byte
        Dim TmpArray46(4) As Byte
        Dim TmpArray48(4) As Byte
        Dim TmpArray481(2) As Byte
        Dim TmpArray49(4) As Byte
        Dim TmpArray51(4) As Byte
        Dim TmpArray52(4) As Byte
        Dim TmpArray53(4) As Byte
        Dim TmpArray54(4) As Byte
        Dim TmpArray55(4) As Byte
        Dim TmpArray56(4) As Byte
        Dim TmpArray57(2) As Byte

        ' z and fuel_burnt are 4 bytes each.
        TmpArray4 = BitConverter.GetBytes(thisFlight.z)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisFlight.fuel_burnt)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        ' Per-aircraft initial fuel (4 × 4 bytes) and laser codes (4 × 2 bytes) appear only for
        ' version 74 exactly or for 100 and up, 24 bytes in total.
        If Version = 74 Or Version >= 100 Then
            For x As Integer = 0 To 3
                TmpArray42 = BitConverter.GetBytes(thisFlight.fuel_initial(x))
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray42, 0, Buffer, Position, 4)
                Position = Position + 4
            Next
            For x As Integer = 0 To 3
                TmpArray47 = BitConverter.GetBytes(thisFlight.laserCode(x))
                Array.Resize(Buffer, Buffer.Length + 2)
                Array.Copy(TmpArray47, 0, Buffer, Position, 2)
                Position = Position + 2
            Next
        End If
        TmpArray44 = BitConverter.GetBytes(thisFlight.last_move)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray44, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray45 = BitConverter.GetBytes(thisFlight.last_combat)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray45, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray46 = BitConverter.GetBytes(thisFlight.time_on_target)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray46, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray48 = BitConverter.GetBytes(thisFlight.mission_over_time)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray48, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray481 = BitConverter.GetBytes(thisFlight.mission_target)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray481, 0, Buffer, Position, 2)
        Position = Position + 2
        ' Versions 83 to 99 insert six zero bytes after mission_target.
        If Version < 100 Then
            If Version >= 83 Then
                Array.Resize(Buffer, Buffer.Length + 6)
                Position = Position + 6
            End If
        End If
        ' loadouts is a count byte and the loop bound. Each loadout is 16 weapon ids followed by
        ' 16 weapon counts: 48 bytes from version 73, where ids take 2 bytes, and 32 bytes before,
        ' where ids are single bytes.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.loadouts
        Position = Position + 1

        For x As Integer = 0 To thisFlight.loadouts - 1
            For y As Integer = 0 To 15
                If Version >= 73 Then
                    Dim TmpArray75(2) As Byte
                    TmpArray75 = BitConverter.GetBytes(thisFlight.loadout(x).WeaponID(y))
                    Array.Resize(Buffer, Buffer.Length + 2)
                    Array.Copy(TmpArray75, 0, Buffer, Position, 2)
                    Position = Position + 2
                Else
                    ' Weapon ids before version 73 are assigned straight into a byte slot, so each
                    ' id must fit between 0 and 255.
                    Array.Resize(Buffer, Buffer.Length + 1)
                    Buffer(Position) = thisFlight.loadout(x).WeaponID(y)
                    Position = Position + 1
                End If
            Next
            ' Weapon counts are always one byte each, sixteen per loadout.
            For y As Integer = 0 To 15
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisFlight.loadout(x).WeaponCount(y)
                Position = Position + 1
            Next
        Next

        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.mission
        Position = Position + 1
        ' old_mission and mission_context are written only above version 65, and dummy only below
        ' 14. The run of single bytes from mission to mission_context is therefore 5, 6 or 7 bytes
        ' long depending on version.
        If Version > 65 Then
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.old_mission
            Position = Position + 1
        End If
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.last_direction
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.priority
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.mission_id
        Position = Position + 1
        If Version < 14 Then
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.dummy
            Position = Position + 1
        End If
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.eval_flags
        Position = Position + 1
        If Version > 65 Then
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.mission_context
            Position = Position + 1
        End If
        ' The package and squadron ids (8 bytes each) always follow. The requester id is added
        ' above version 65.
        TmpArray49 = BitConverter.GetBytes(thisFlight.package.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray49, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray51 = BitConverter.GetBytes(thisFlight.package.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray51, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray52 = BitConverter.GetBytes(thisFlight.squadron.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray52, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray53 = BitConverter.GetBytes(thisFlight.squadron.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray53, 0, Buffer, Position, 4)
        Position = Position + 4
        If Version > 65 Then
            TmpArray54 = BitConverter.GetBytes(thisFlight.requester.num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray54, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray55 = BitConverter.GetBytes(thisFlight.requester.creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray55, 0, Buffer, Position, 4)
            Position = Position + 4
        End If
        ' slots, pilots, plane_stats and player_slots are each fixed at four bytes, so each array
        ' needs at least four entries.
        For x As Integer = 0 To 3
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.slots(x)
            Position = Position + 1
        Next
        For x As Integer = 0 To 3
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.pilots(x)
            Position = Position + 1
        Next
        For x As Integer = 0 To 3
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.plane_stats(x)
            Position = Position + 1
        Next
        For x As Integer = 0 To 3
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisFlight.player_slots(x)
            Position = Position + 1
        Next
        ' last_player_slot, callsign_id and callsign_num are single bytes, followed by the 4-byte
        ' refuelQuantity.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.last_player_slot
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.callsign_id
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisFlight.callsign_num
        Position = Position + 1
        TmpArray56 = BitConverter.GetBytes(thisFlight.refuelQuantity)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray56, 0, Buffer, Position, 4)
        Position = Position + 4

        ' Version 105 adds four texture sets, copying 4 bytes from each GetBytes result.
        If Version >= 105 Then
            For t As Integer = 0 To 3
                TmpArray57 = BitConverter.GetBytes(thisFlight.texSet(t)) 'OF
                Array.Resize(Buffer, Buffer.Length + 4)
                Array.Copy(TmpArray57, 0, Buffer, Position, 4)
                Position = Position + 4
            Next
        End If

        ' Version 108 adds four TACAN channel bytes followed by four band bytes.
        If Version >= 108 Then
            For t As Integer = 0 To 3
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisFlight.TacanChannel(t)
                Position = Position + 1
            Next
            For t As Integer = 0 To 3
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisFlight.TacanBand(t)
                Position = Position + 1
            Next
        End If

        ' Versions 83 to 99 end the flight record with 244 zero bytes.
        If Version < 100 Then
            If Version >= 83 Then
                Array.Resize(Buffer, Buffer.Length + 244)
                Position = Position + 244
            End If
        End If

        Return Buffer
    End Function
#End Region

#Region "GROUND UNIT"
    'groundunit.orders+.padding
    'groundunit.division
    'groundunit.aobj.num_+.creator_
    Private Function GroundUnit(ByVal thisGroundUnit As GroundUnit, ByVal Version As Integer) As Byte()
        ' Adds orders (1), division (2) and the aobj id (8), 11 bytes after the unit record.
        ' Battalion and Brigade build on this result.
        Dim Buffer() As Byte = Unit(thisGroundUnit, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray47(2) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisGroundUnit.orders
        Position = Position + 1

        ' division is 2 bytes, and the aobj id follows as num_ then creator_.
        TmpArray47 = BitConverter.GetBytes(thisGroundUnit.division)
        Array.Resize(Buffer, Buffer.Length + 2)
        Array.Copy(TmpArray47, 0, Buffer, Position, 2)
        Position = Position + 2
        TmpArray41 = BitConverter.GetBytes(thisGroundUnit.aobj.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisGroundUnit.aobj.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4

        Return Buffer
    End Function
#End Region

#Region "BATTALION"
    'battalion.last_move
    'battalion.last_combat
    'battalion.parent/creator
    'battalion.last_obj/creator
    'battalion.supply
    'battalion.fatigue
    'battalion.morale
    'battalion.heading
    'battalion.final_heading
    'DEPRECATED in 1.02 'battalion.dummy
    'battalion.vul_pos
    '! battalion.extraAF <= new to Add with 1.02 and between Position = 75 and the End of the CampBase

    Public Function Battalion(ByVal thisBattalion As Battalion, ByVal Version As Integer) As Byte()
        ' Appends battalion state after the ground unit record: two 4-byte times, the parent and
        ' last-objective ids, five state bytes, a dummy byte before version 15, the position byte
        ' and a conditional extraAF byte.
        Dim Buffer() As Byte = GroundUnit(thisBattalion, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        Dim TmpArray42(4) As Byte
        Dim TmpArray43(4) As Byte
        Dim TmpArray44(4) As Byte
        Dim TmpArray45(4) As Byte

        ' last_move and last_combat take 4 bytes each, followed by parent_id and last_obj at 8
        ' bytes each.
        TmpArray4 = BitConverter.GetBytes(thisBattalion.last_move)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray4, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray41 = BitConverter.GetBytes(thisBattalion.last_combat)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray41, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray42 = BitConverter.GetBytes(thisBattalion.parent_id.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray42, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray43 = BitConverter.GetBytes(thisBattalion.parent_id.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray43, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray44 = BitConverter.GetBytes(thisBattalion.last_obj.num_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray44, 0, Buffer, Position, 4)
        Position = Position + 4
        TmpArray45 = BitConverter.GetBytes(thisBattalion.last_obj.creator_)
        Array.Resize(Buffer, Buffer.Length + 4)
        Array.Copy(TmpArray45, 0, Buffer, Position, 4)
        Position = Position + 4
        ' supply, fatigue, morale, heading and final_heading are single bytes stored in that
        ' order.
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBattalion.supply
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBattalion.fatigue
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBattalion.morale
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBattalion.heading
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBattalion.final_heading
        Position = Position + 1
        ' Versions below 15 insert a dummy byte before the position byte.
        If Version < 15 Then
            Array.Resize(Buffer, Buffer.Length + 1)
            Buffer(Position) = thisBattalion.dummy
            Position = Position + 1
        End If
        Array.Resize(Buffer, Buffer.Length + 1)
        ' thisBattalion.position is a field of the battalion and is unrelated to either Position
        ' counter.
        Buffer(Position) = thisBattalion.position
        Position = Position + 1
        ' extraAF is written only for versions 83 to 99, and only when the class-level Position
        ' field (Me.Position) is above zero. The local Position used for offsets plays no part in
        ' that test.
        If Version < 100 Then
            If Version >= 83 AndAlso Me.Position > 0 Then
                Array.Resize(Buffer, Buffer.Length + 1)
                Buffer(Position) = thisBattalion.extraAF
                Position = Position + 1
            End If
        End If
        Return Buffer
    End Function
#End Region

#Region "BRIGADE"
    'Brigade.elements
    'Brigade.element.num_
    'Brigade.element.creator_
    Public Function Brigade(ByVal thisBrigade As Brigade, ByVal Version As Integer) As Byte()
        ' Appends the element count byte and 8 bytes per element id after the ground unit record.
        ' The count bounds the loop, so element needs at least that many entries.
        Dim Buffer() As Byte = GroundUnit(thisBrigade, Version)
        Dim Position As Integer = Buffer.Length
        Dim TmpArray42(4) As Byte
        Dim TmpArray43(4) As Byte
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisBrigade.elements
        Position = Position + 1
        For x As Integer = 0 To thisBrigade.elements - 1
            TmpArray42 = BitConverter.GetBytes(thisBrigade.element(x).num_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray42, 0, Buffer, Position, 4)
            Position = Position + 4
            TmpArray43 = BitConverter.GetBytes(thisBrigade.element(x).creator_)
            Array.Resize(Buffer, Buffer.Length + 4)
            Array.Copy(TmpArray43, 0, Buffer, Position, 4)
            Position = Position + 4
        Next
        Return Buffer
    End Function
#End Region

#Region "TASKFORCE"
    'taskforce.orders
    'taskforce.padding*4
    'taskforce.supply
    'taskforce.9 padding
    Public Function TaskForce(ByVal thisTaskforce As TaskForce, ByVal Version As Integer) As Byte()
        ' Builds on the plain unit record rather than GroundUnit, adding the orders and supply
        ' bytes and then version padding.
        Dim Buffer() As Byte = Unit(thisTaskforce, Version)
        Dim Position As Integer = Buffer.Length
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisTaskforce.orders
        Position = Position + 1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Position) = thisTaskforce.supply
        Position = Position + 1
        ' Padding is 8 zero bytes for versions 83 and 84, 9 for versions 85 to 99, and none
        ' otherwise.
        If Version < 100 Then
            If Version >= 83 And Version < 85 Then
                Array.Resize(Buffer, Buffer.Length + 8)
                Position = Position + 8
            ElseIf Version >= 85 Then
                Array.Resize(Buffer, Buffer.Length + 9)
                Position = Position + 9
            End If
        End If
        Return Buffer
    End Function
#End Region

    ''' <summary>
    ''' Serializes the whole team table: a 2-byte team count, then for each team its record followed
    ''' by the air, ground and naval tasking-manager blocks for the same index. The three manager
    ''' arrays must therefore have at least as many entries as TeamTable. Many fields appear only
    ''' above certain version numbers, so the record size varies with Version.
    ''' </summary>
    Public Function Team(ByVal TeamTable() As Team, ByVal Version As Integer, ByVal AirTaskMan() As AirTaskingManager, ByVal GroundTaskMan() As GroundTaskingManager, ByVal NavalTaskMan() As NavalTaskingManager) As Byte()
        Dim RetBuffer() As Byte = {}
        Dim Position As Integer = 0
        ' The count is converted to Short first, so GetBytes yields exactly two bytes. More than
        ' 32767 teams would overflow the conversion.
        Dim Buffer() As Byte = System.BitConverter.GetBytes(CType(TeamTable.Length, Short))
        Array.Resize(RetBuffer, RetBuffer.Length + Buffer.Length)
        Array.Copy(Buffer, 0, RetBuffer, Position, Buffer.Length)
        Position = Position + Buffer.Length

        Dim Buffer2(2) As Byte
        Dim Buffer7(4) As Byte

        For x As Integer = 0 To TeamTable.Length - 1
            'NOTE: Team's CampaignBase only consists of creator/num nothing further.
            Buffer = System.BitConverter.GetBytes(TeamTable(x).id.num_)
            ' Unlike CampaignBase, the team record starts with the id (num_ then creator_) and
            ' puts entityType after it at offset 8. who, cteam and the 2-byte flags follow, so the
            ' fixed start is 14 bytes.
            Array.Resize(RetBuffer, RetBuffer.Length + 4)
            Array.Copy(Buffer, 0, RetBuffer, Position, 4)
            Position = Position + 4
            Buffer = System.BitConverter.GetBytes(TeamTable(x).id.creator_)
            Array.Resize(RetBuffer, RetBuffer.Length + 4)
            Array.Copy(Buffer, 0, RetBuffer, Position, 4)
            Position = Position + 4
            Buffer = System.BitConverter.GetBytes(TeamTable(x).entityType)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            ' who and cteam are single bytes stored directly.
            RetBuffer(Position) = TeamTable(x).who
            Position = Position + 1
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            RetBuffer(Position) = TeamTable(x).cteam
            Position = Position + 1
            Buffer = System.BitConverter.GetBytes(TeamTable(x).flags)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            ' Above version 2, member bytes and 2-byte stance values are written for the full
            ' length of each array, with no count prefix.
            If Version > 2 Then
                For y As Integer = 0 To TeamTable(x).member.Length - 1
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).member(y)
                    Position = Position + 1
                Next
                For y As Integer = 0 To TeamTable(x).stance.Length - 1
                    Buffer = System.BitConverter.GetBytes(TeamTable(x).stance(y))
                    Array.Resize(RetBuffer, RetBuffer.Length + 2)
                    Array.Copy(Buffer, 0, RetBuffer, Position, 2)
                    Position = Position + 2
                Next
            End If

            ' firstColonel, firstCommander, firstWingman and lastWingman are 2 bytes each.
            Buffer = System.BitConverter.GetBytes(TeamTable(x).firstColonel)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = System.BitConverter.GetBytes(TeamTable(x).firstCommander)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = System.BitConverter.GetBytes(TeamTable(x).firstWingman)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = System.BitConverter.GetBytes(TeamTable(x).lastWingman)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            ' Above version 11 the four experience bytes hold real values. Otherwise four zero
            ' bytes fill the same slots, so the later fields keep their offsets.
            If Version > 11 Then
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).airExperience
                Position = Position + 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).airDefenseExperience
                Position = Position + 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).groundExperience
                Position = Position + 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).navalExperience
                Position = Position + 1
            Else
                ' Growing without copying writes the four zero placeholder bytes.
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Position = Position + 4
            End If
            Buffer = System.BitConverter.GetBytes(TeamTable(x).initiative)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = System.BitConverter.GetBytes(TeamTable(x).supplyAvail)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = System.BitConverter.GetBytes(TeamTable(x).fuelAvail)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            ' Above version 53 the record adds replacementsAvail (2), playerRating (4) and
            ' lastPlayerMission (4).
            If Version > 53 Then
                Buffer = System.BitConverter.GetBytes(TeamTable(x).replacementsAvail)
                Array.Resize(RetBuffer, RetBuffer.Length + 2)
                Array.Copy(Buffer, 0, RetBuffer, Position, 2)
                Position = Position + 2
                Buffer7 = BitConverter.GetBytes(TeamTable(x).playerRating)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(Buffer7, 0, RetBuffer, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(TeamTable(x).lastPlayerMission)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(Buffer7, 0, RetBuffer, Position, 4)
                Position = Position + 4
            End If

            ' Each stats block is six counters narrowed to Short, airbases as 2 bytes and two
            ' level bytes: 16 bytes. CType raises an overflow error for a counter outside -32768
            ' to 32767 rather than truncating it.
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.airDefenseVehs, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.aircraft, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.groundVehs, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.ships, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.supply, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).currentStats.fuel, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            ' airbases is not narrowed with CType; only the first two bytes of its GetBytes result
            ' are copied.
            Buffer = BitConverter.GetBytes(TeamTable(x).currentStats.airbases)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            RetBuffer(Position) = TeamTable(x).currentStats.supplyLevel
            Position = Position + 1
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            RetBuffer(Position) = TeamTable(x).currentStats.fuelLevel
            Position = Position + 1

            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.airDefenseVehs, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.aircraft, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.groundVehs, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.ships, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.supply, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(CType(TeamTable(x).startStats.fuel, Short))
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Buffer = BitConverter.GetBytes(TeamTable(x).startStats.airbases)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            RetBuffer(Position) = TeamTable(x).startStats.supplyLevel
            Position = Position + 1
            Array.Resize(RetBuffer, RetBuffer.Length + 1)
            RetBuffer(Position) = TeamTable(x).startStats.fuelLevel
            Position = Position + 1

            ' reinforcement is 2 bytes.
            Buffer = System.BitConverter.GetBytes(TeamTable(x).reinforcement)
            Array.Resize(RetBuffer, RetBuffer.Length + 2)
            Array.Copy(Buffer, 0, RetBuffer, Position, 2)
            Position = Position + 2
            ' bonusObjs (8 bytes each) and bonusTime (4 bytes each) are written for their full
            ' array lengths.
            For y As Integer = 0 To TeamTable(x).bonusObjs.Length - 1
                Buffer = System.BitConverter.GetBytes(TeamTable(x).bonusObjs(y).num_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(Buffer, 0, RetBuffer, Position, 4)
                Position = Position + 4
                Buffer = System.BitConverter.GetBytes(TeamTable(x).bonusObjs(y).creator_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(Buffer, 0, RetBuffer, Position, 4)
                Position = Position + 4
            Next
            For y As Integer = 0 To TeamTable(x).bonusTime.Length - 1
                Buffer = System.BitConverter.GetBytes(TeamTable(x).bonusTime(y))
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(Buffer, 0, RetBuffer, Position, 4)
                Position = Position + 4
            Next
            For y As Integer = 0 To TeamTable(x).objtype_priority.Length - 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).objtype_priority(y)
                Position = Position + 1
            Next
            For y As Integer = 0 To TeamTable(x).unittype_priority.Length - 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).unittype_priority(y)
                Position = Position + 1
            Next
            ' mission_priority bytes appear only from version 30, between unittype_priority and
            ' max_vehicle.
            If Version >= 30 Then
                For y As Integer = 0 To TeamTable(x).mission_priority.Length - 1
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).mission_priority(y)
                    Position = Position + 1
                Next
            End If

            ' max_vehicle bytes are always written, one per entry.
            For y As Integer = 0 To TeamTable(x).max_vehicle.Length - 1
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).max_vehicle(y)
                Position = Position + 1
            Next
            ' Above version 4 the record adds teamFlag, teamColor (only above version 32),
            ' equipment and the 20-byte name.
            If Version > 4 Then
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).teamFlag
                Position = Position + 1
                If Version > 32 Then
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).teamColor
                    Position = Position + 1
                End If
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).equipment
                Position = Position + 1
                Buffer = Encoding.Default.GetBytes(TeamTable(x).name)
                ' The name is fitted to 20 bytes the same way Cmp fits team names: zero-padded
                ' when short, cut when long.
                Array.Resize(Buffer, 20)
                Array.Resize(RetBuffer, RetBuffer.Length + 20)
                Array.Copy(Buffer, 0, RetBuffer, Position, 20)
                Position = Position + 20
            End If
            ' Above version 32 the 200-byte motto follows.
            If Version > 32 Then
                Buffer2 = Encoding.Default.GetBytes(TeamTable(x).teamMotto)
                Array.Resize(Buffer2, 200)
                Array.Resize(RetBuffer, RetBuffer.Length + 200)
                ' Setting byte 199 to 0x0D matches Cmp's motto layout. The array was already
                ' resized to 200, so index 199 exists.
                Buffer2(199) = &HD
                Array.Copy(Buffer2, 0, RetBuffer, Position, 200)
                Position = Position + 200
            End If

            Dim TmpArray91(4) As Byte
            Dim TmpArray92(4) As Byte
            Dim TmpArray93(4) As Byte
            Dim TmpArray94(4) As Byte
            ' Above version 33 the air actions follow. Above version 50 they are preceded by a
            ' 19-byte ground action: two times, the objective id, and the type, tempo and points
            ' bytes.
            If Version > 33 Then
                If Version > 50 Then
                    TmpArray91 = BitConverter.GetBytes(TeamTable(x).groundAction.actionTime)
                    Array.Resize(RetBuffer, RetBuffer.Length + 4)
                    Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                    Position = Position + 4
                    TmpArray91 = BitConverter.GetBytes(TeamTable(x).groundAction.actionTimeout)
                    Array.Resize(RetBuffer, RetBuffer.Length + 4)
                    Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                    Position = Position + 4
                    TmpArray92 = BitConverter.GetBytes(TeamTable(x).groundAction.actionObjective.num_)
                    Array.Resize(RetBuffer, RetBuffer.Length + 4)
                    Array.Copy(TmpArray92, 0, RetBuffer, Position, 4)
                    Position = Position + 4
                    TmpArray93 = BitConverter.GetBytes(TeamTable(x).groundAction.actionObjective.creator_)
                    Array.Resize(RetBuffer, RetBuffer.Length + 4)
                    Array.Copy(TmpArray93, 0, RetBuffer, Position, 4)
                    Position = Position + 4
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).groundAction.actionType
                    Position = Position + 1
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).groundAction.actionTempo
                    Position = Position + 1
                    Array.Resize(RetBuffer, RetBuffer.Length + 1)
                    RetBuffer(Position) = TeamTable(x).groundAction.actionPoints
                    Position = Position + 1
                End If

                Dim TmpArray95(4) As Byte

                ' Each air action holds the start and stop times, the current and last objective
                ' ids, a type byte and three zero pad bytes: 28 bytes. The defensive action comes
                ' before the offensive one.
                TmpArray91 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.actionStartTime)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray91 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.actionStopTime)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray92 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.actionObjective.num_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray92, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray93 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.actionObjective.creator_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray93, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray94 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.lastActionObjective.num_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray94, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray95 = BitConverter.GetBytes(TeamTable(x).defensiveAirAction.lastActionObjective.creator_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray95, 0, RetBuffer, Position, 4)
                Position = Position + 4
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).defensiveAirAction.actionType
                Position = Position + 1
                'pad = 3
                Array.Resize(RetBuffer, RetBuffer.Length + 3)
                Position = Position + 3

                TmpArray91 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.actionStartTime)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray91 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.actionStopTime)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray91, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray92 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.actionObjective.num_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray92, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray93 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.actionObjective.creator_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray93, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray94 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.lastActionObjective.num_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray94, 0, RetBuffer, Position, 4)
                Position = Position + 4
                TmpArray95 = BitConverter.GetBytes(TeamTable(x).offensiveAirAction.lastActionObjective.creator_)
                Array.Resize(RetBuffer, RetBuffer.Length + 4)
                Array.Copy(TmpArray95, 0, RetBuffer, Position, 4)
                Position = Position + 4
                Array.Resize(RetBuffer, RetBuffer.Length + 1)
                RetBuffer(Position) = TeamTable(x).offensiveAirAction.actionType
                Position = Position + 1
                'pad = 3
                Array.Resize(RetBuffer, RetBuffer.Length + 3)
                Position = Position + 3
            End If
            ' The manager blocks for this team follow its record immediately, in the order air,
            ' ground, naval. Only the air manager's layout depends on Version.
            Dim AirTaskBuffer() As Byte = AirTaskingManager(AirTaskMan(x), Version)
            Array.Resize(RetBuffer, RetBuffer.Length + AirTaskBuffer.Length)
            Array.Copy(AirTaskBuffer, 0, RetBuffer, Position, AirTaskBuffer.Length)
            Position = Position + AirTaskBuffer.Length
            ' The ground and naval blocks are fixed at 15 bytes each.
            Dim GrndTaskBuffer() As Byte = GroundTaskingManager(GroundTaskMan(x))
            Array.Resize(RetBuffer, RetBuffer.Length + GrndTaskBuffer.Length)
            Array.Copy(GrndTaskBuffer, 0, RetBuffer, Position, GrndTaskBuffer.Length)
            Position = Position + GrndTaskBuffer.Length
            Dim NvlTaskBuffer() As Byte = NavalTaskingManager(NavalTaskMan(x))
            Array.Resize(RetBuffer, RetBuffer.Length + NvlTaskBuffer.Length)
            Array.Copy(NvlTaskBuffer, 0, RetBuffer, Position, NvlTaskBuffer.Length)
            Position = Position + NvlTaskBuffer.Length
        Next
        Return RetBuffer
    End Function

    ''' <summary>
    ''' Writes the 13-byte manager header: id num_ at 0, creator_ at 4, entityType at 8,
    ''' managerFlags at 10 and owner at 12. All three tasking-manager writers start from this
    ''' result.
    ''' </summary>
    Private Function CampaignManager(ByVal ThisCampaignManager As CampaignManager) As Byte()
        Dim ReturnArr() As Byte = {}
        Dim Position As Integer = 0
        Dim Buffer7(4) As Byte
        Dim Buffer8(4) As Byte
        Buffer7 = System.BitConverter.GetBytes(ThisCampaignManager.id.num_)
        Array.Resize(ReturnArr, ReturnArr.Length + 4)
        Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
        Position = Position + 4
        Buffer8 = BitConverter.GetBytes(ThisCampaignManager.id.creator_)
        Array.Resize(ReturnArr, ReturnArr.Length + 4)
        Array.Copy(Buffer8, 0, ReturnArr, Position, 4)
        Position = Position + 4

        Dim Buffer9(2) As Byte
        Dim Buffer10(2) As Byte
        ' entityType and managerFlags are two bytes each; owner follows as a single byte.
        Buffer9 = BitConverter.GetBytes(ThisCampaignManager.entityType)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(Buffer9, 0, ReturnArr, Position, 2)
        Position = Position + 2
        Buffer10 = BitConverter.GetBytes(ThisCampaignManager.managerFlags)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(Buffer10, 0, ReturnArr, Position, 2)
        Position = Position + 2

        Array.Resize(ReturnArr, ReturnArr.Length + 1)
        ReturnArr(Position) = ThisCampaignManager.owner
        Position = Position + 1
        Return ReturnArr
    End Function

    'airtaskmanager.flags
    'airtaskmanager.averagecastrength+.averagecamissions+.samplecycles+.airbases+.numaiebases
    'foreach airbase
    'aBase.id.num_+.creator_
    'foreach index in airbase.schedule
    'schedule(x)
    '.cycle+.nummissionrequests
    'foreach mission request
    'missionrequest.requesterid.num_+creator_
    'missionrequest.targetid.num_+creator_
    'missionrequest.secondaryid.num_+creator_
    'missionrequest.pakid.num_+creator_
    'missionrequest.who+.vs+.padding*2
    'missionrequest.tot
    'missionrequest.tx
    'missionrequest.ty
    'missionrequest.flags
    'missionrequest.caps
    'missionrequest.target_number
    'missionrequest.speed
    'missionrequest.match_strength
    'missionrequest.priority
    'missionrequest.tot_type
    'missionrequest.action
    'missionrequest.mission
    'missionrequest.aricraft
    'missionrequest.context
    'missionrequest.roe_check+.delayed+.start_block+.final_block
    'missionrequest.slots(3)
    'missionrequest.min_to+.max_to+.padding*3
    Private Function AirTaskingManager(ByVal ThisAirTaskManager As AirTaskingManager, ByVal Version As Integer) As Byte()
        ' Appends air tasking data after the manager header: flags, version-gated averages, the
        ' airbase list with each airbase's schedule, the cycle byte, the request count and, from
        ' version 35, one 76-byte record per mission request.
        Dim ReturnArr() As Byte = CampaignManager(ThisAirTaskManager)
        Dim Position As Integer = ReturnArr.Length
        Dim Buffer5() As Byte
        Dim Buffer6() As Byte
        Dim Buffer7() As Byte
        Dim Buffer8() As Byte
        Dim Buffer9() As Byte
        Dim Buffer10() As Byte
        Dim Buffer11() As Byte
        Dim Buffer18() As Byte

        ' flags takes two bytes, bringing the block to 15 bytes before the optional averages.
        Buffer5 = BitConverter.GetBytes(ThisAirTaskManager.flags)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(Buffer5, 0, ReturnArr, Position, 2)
        Position = Position + 2

        ' From version 28 averageCAMissions (2) and sampleCycles (1) are written. From version 63
        ' they are preceded by averageCAStrength (2).
        If Version >= 28 Then
            'Average CAS strength for CA Missions
            If Version >= 63 Then
                Buffer18 = BitConverter.GetBytes(ThisAirTaskManager.averageCAStrength)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer18, 0, ReturnArr, Position, 2)
                Position = Position + 2
            End If
            Buffer9 = BitConverter.GetBytes(ThisAirTaskManager.averageCAMissions)
            Array.Resize(ReturnArr, ReturnArr.Length + 2)
            Array.Copy(Buffer9, 0, ReturnArr, Position, 2)
            Position = Position + 2
            Array.Resize(ReturnArr, ReturnArr.Length + 1)
            ReturnArr(Position) = ThisAirTaskManager.sampleCycles
            Position = Position + 1
        End If

        ' numAirbases is written as one byte, but the loop below runs over airbases.Length. The
        ' byte matches the number of entries only when those two values agree.
        Array.Resize(ReturnArr, ReturnArr.Length + 1)
        ReturnArr(Position) = ThisAirTaskManager.numAirbases
        Position = Position + 1

        For x As Integer = 0 To ThisAirTaskManager.airbases.Length - 1
            Buffer10 = BitConverter.GetBytes(ThisAirTaskManager.airbases(x).id.num_)
            Array.Resize(ReturnArr, ReturnArr.Length + 4)
            Array.Copy(Buffer10, 0, ReturnArr, Position, 4)
            Position = Position + 4
            Buffer10 = BitConverter.GetBytes(ThisAirTaskManager.airbases(x).id.creator_)
            Array.Resize(ReturnArr, ReturnArr.Length + 4)
            Array.Copy(Buffer10, 0, ReturnArr, Position, 4)
            Position = Position + 4
            ' Each airbase is its 8-byte id followed by every schedule byte, with no per-airbase
            ' length.
            For y As Integer = 0 To ThisAirTaskManager.airbases(x).schedule.Length - 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.airbases(x).schedule(y)
                Position = Position + 1
            Next
        Next

        Array.Resize(ReturnArr, ReturnArr.Length + 1)
        ReturnArr(Position) = ThisAirTaskManager.cycle
        Position = Position + 1

        ' The 2-byte request count is always written, but the records follow only from version 35.
        ' Below 35 the count stands alone.
        Buffer11 = BitConverter.GetBytes(ThisAirTaskManager.numMissionRequests)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(Buffer11, 0, ReturnArr, Position, 2)
        Position = Position + 2

        If Version >= 35 Then
            ' The loop runs numMissionRequests times, so missionRequests needs at least that many
            ' entries.
            For y As Integer = 0 To ThisAirTaskManager.numMissionRequests - 1
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).requesterID.num_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).requesterID.creator_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).targetID.num_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).targetID.creator_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).secondaryID.num_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).secondaryID.creator_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).pakID.num_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).pakID.creator_)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4

                ' Note "pad 2" attached to who and vs
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).who
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).vs
                Position = Position + 1
                ' The two zero bytes after who and vs put tot at offset 36 of the record.
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Position = Position + 2

                ' tot is 4 bytes, tx and ty are 2 each, then flags takes 4.
                Buffer8 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).tot)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer8, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).tx)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).ty)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer7 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).flags)
                Array.Resize(ReturnArr, ReturnArr.Length + 4)
                Array.Copy(Buffer7, 0, ReturnArr, Position, 4)
                Position = Position + 4
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).caps)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).target_num)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).speed)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).match_strength)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Buffer6 = BitConverter.GetBytes(ThisAirTaskManager.missionRequests(y).priority)
                Array.Resize(ReturnArr, ReturnArr.Length + 2)
                Array.Copy(Buffer6, 0, ReturnArr, Position, 2)
                Position = Position + 2
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).tot_type
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).action_type
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).mission
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).aircraft
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).context
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).roe_check
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).delayed
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).start_block
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).final_block
                Position = Position + 1

                ' Four slot bytes follow final_block, so slots needs at least four entries.
                For x As Integer = 0 To 3
                    Array.Resize(ReturnArr, ReturnArr.Length + 1)
                    ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).slots(x)
                    Position = Position + 1
                Next
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).min_to
                Position = Position + 1
                Array.Resize(ReturnArr, ReturnArr.Length + 1)
                ReturnArr(Position) = ThisAirTaskManager.missionRequests(y).max_to
                Position = Position + 1
                ' Three trailing zero bytes close the record at 76 bytes.
                Array.Resize(ReturnArr, ReturnArr.Length + 3)
                Position = Position + 3
            Next
        End If
        Return ReturnArr

    End Function

    ''' <summary>
    ''' Produces the 13-byte manager header followed by the first two bytes of flags: 15 bytes.
    ''' </summary>
    Private Function GroundTaskingManager(ByVal ThisGroundTaskManager As GroundTaskingManager) As Byte()
        Dim ReturnArr() As Byte = CampaignManager(ThisGroundTaskManager)
        Dim Position As Integer = ReturnArr.Length
        Dim tempFlags() As Byte
        tempFlags = BitConverter.GetBytes(ThisGroundTaskManager.flags)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(tempFlags, 0, ReturnArr, Position, 2)
        Position = Position + 2
        Return ReturnArr

    End Function

    ''' <summary>
    ''' Has the same layout as the ground manager: the shared header, then two flag bytes.
    ''' </summary>
    Private Function NavalTaskingManager(ByVal ThisNavalTaskingManager As NavalTaskingManager) As Byte()
        Dim ReturnArr() As Byte = CampaignManager(ThisNavalTaskingManager)
        Dim Position As Integer = ReturnArr.Length
        Dim tempFlags() As Byte
        tempFlags = BitConverter.GetBytes(ThisNavalTaskingManager.flags)
        Array.Resize(ReturnArr, ReturnArr.Length + 2)
        Array.Copy(tempFlags, 0, ReturnArr, Position, 2)
        Position = Position + 2
        Return ReturnArr
    End Function

    ''' <summary>
    ''' Writes a team mask byte and a 2-byte objective count. Then, for each primary objective, it
    ''' writes the id and, for every team bit set in the mask, a 2-byte priority plus one flag byte
    ''' when Flags is present.
    ''' </summary>
    Public Function PoliticalFile(ByVal Political() As F4Structs.PrimaryObjective, ByVal Teams As Byte) As Byte()
        Dim PolArr(0) As Byte
        Dim Position As Integer = 0
        Dim Buffer3(2) As Byte
        Dim Buffer4(4) As Byte
        Dim TotalMask As Byte
        ' Builds a mask with the low Teams bits set. Teams = 3 gives 1 Or 2 Or 4 = 7 (binary 111).
        ' Teams = 0 leaves it at 0, and more than 8 would push a bit past the Byte range and
        ' overflow.
        For x As Integer = 0 To Teams - 1
            TotalMask = TotalMask Or (1 << x)
        Next
        ' PolArr was declared with one element, so the mask goes straight into index 0 without a
        ' resize.
        PolArr(0) = TotalMask
        Position = Position + 1
        ' Political.Length is an Integer, and copying its first two bytes to offset 1 stores the
        ' low 16 bits. For example, 300 objectives become 2C 01.
        Buffer3 = BitConverter.GetBytes(Political.Length)
        Array.Resize(PolArr, PolArr.Length + 2)
        Array.Copy(Buffer3, 0, PolArr, 1, 2)

        ' Position jumps to 3, past the mask byte and the count, where the first objective id
        ' begins.
        Position = Position + 2
        For x As Integer = 0 To Political.Length - 1
            Buffer4 = BitConverter.GetBytes(Political(x).id.num_)
            Array.Resize(PolArr, PolArr.Length + 4)
            Array.Copy(Buffer4, 0, PolArr, Position, 4)
            Position = Position + 4
            Buffer4 = BitConverter.GetBytes(Political(x).id.creator_)
            Array.Resize(PolArr, PolArr.Length + 4)
            Array.Copy(Buffer4, 0, PolArr, Position, 4)
            Position = Position + 4

            For y As Integer = 0 To 7
                ' The mask has only the low Teams bits set, so entries are written for teams 0 to
                ' Teams-1. With Teams = 3 and Flags present, each objective takes 8 + 3 × 3 = 17
                ' bytes, or 14 without Flags.
                If (TotalMask And (1 << y)) > 0 Then
                    Buffer3 = BitConverter.GetBytes(Political(x).priority(y))
                    Array.Resize(PolArr, PolArr.Length + 2)
                    Array.Copy(Buffer3, 0, PolArr, Position, 2)
                    Position = Position + 2
                    ' Flags is checked per objective, so objectives with and without flags can be
                    ' mixed and produce different record sizes.
                    If Not IsNothing(Political(x).Flags) Then
                        Array.Resize(PolArr, PolArr.Length + 1)
                        ' Flags and priority must each have an entry for every team index in the
                        ' mask.
                        PolArr(Position) = Political(x).Flags(y)
                        Position = Position + 1
                    End If
                End If
            Next
        Next
        Return PolArr
    End Function

    'events.id
    'events.flags
    Public Function EventFile(ByVal Events() As F4Structs.CampEvent) As Byte()
        ' Writes a 2-byte event count and then 4 bytes per event, id then flags. Five events
        ' therefore make 22 bytes.
        Dim EventArr() As Byte = {}
        Dim Position As Integer = 0
        Dim TmpArray4(2) As Byte
        Dim TmpArray41(2) As Byte
        Dim Buffer(2) As Byte
        ' Only the low two bytes of Events.Length are stored.
        Buffer = BitConverter.GetBytes(Events.Length)
        Array.Resize(EventArr, EventArr.Length + 2)
        Array.Copy(Buffer, 0, EventArr, Position, 2)
        Position = Position + 2
        ' Both id and flags are copied as their first two bytes.
        For x As Integer = 0 To Events.Length - 1
            TmpArray4 = BitConverter.GetBytes(Events(x).id)
            Array.Resize(EventArr, EventArr.Length + 2)
            Array.Copy(TmpArray4, 0, EventArr, Position, 2)
            Position = Position + 2
            TmpArray41 = BitConverter.GetBytes(Events(x).flags)
            Array.Resize(EventArr, EventArr.Length + 2)
            Array.Copy(TmpArray41, 0, EventArr, Position, 2)
            Position = Position + 2
        Next
        Return EventArr
    End Function

    ''' <summary>
    ''' Concatenates the pilot table and the callsign table, each with its own 2-byte count.
    ''' </summary>
    Public Function PilotsFile(ByVal PilotsTable() As F4Structs.Pilots, ByVal CallsignTable() As F4Structs.Callsigns) As Byte()
        Dim Buffer1() As Byte
        Dim Buffer2() As Byte
        Buffer1 = Pilots(PilotsTable)
        Buffer2 = Callsigns(CallsignTable)
        Array.Resize(Buffer1, Buffer1.Length + Buffer2.Length)
        ' After the resize, Buffer1.Length - Buffer2.Length is the pilot block's original length,
        ' so the callsigns land directly after it.
        Array.Copy(Buffer2, 0, Buffer1, Buffer1.Length - Buffer2.Length, Buffer2.Length)
        PilotsFile = Buffer1
    End Function

    'pilots.usage(2)
    'pilots.voice
    'pilots.photo
    Private Function Pilots(ByVal PilotsTable() As F4Structs.Pilots) As Byte()
        ' Writes the low two bytes of the pilot count, then 4 bytes per pilot: Usage (2), Voice
        ' and Photo (1 each). Ten pilots make 42 bytes. Array.Resize on the Nothing array creates
        ' it.
        Dim PilotArr() As Byte = Nothing
        Dim Buffer() As Byte
        Dim Counter As Integer
        Buffer = BitConverter.GetBytes(PilotsTable.Length)
        Array.Resize(PilotArr, 2)
        Array.Copy(Buffer, 0, PilotArr, 0, 2)
        ' Counter starts at VB's default of 0, so this places it directly after the count.
        Counter += 2
        For x As Integer = 0 To PilotsTable.Length - 1
            Buffer = BitConverter.GetBytes(PilotsTable(x).Usage)
            Array.Resize(PilotArr, PilotArr.Length + 2)
            Array.Copy(Buffer, 0, PilotArr, Counter, 2)
            Counter = Counter + 2
            Array.Resize(PilotArr, PilotArr.Length + 1)
            PilotArr(Counter) = PilotsTable(x).Voice
            Counter = Counter + 1
            Array.Resize(PilotArr, PilotArr.Length + 1)
            PilotArr(Counter) = PilotsTable(x).Photo
            Counter = Counter + 1
        Next
        Pilots = PilotArr
    End Function

    'callsigns.no
    Private Function Callsigns(ByVal CallsignTable() As F4Structs.Callsigns) As Byte()

        ' Writes a 2-byte count, then one No byte per callsign. Counter tracks the write offset
        ' the way Position does elsewhere.
        Dim CallsignArr() As Byte = Nothing
        Dim Buffer() As Byte
        Dim Counter As Integer
        Buffer = BitConverter.GetBytes(CallsignTable.Length)
        Array.Resize(CallsignArr, 2)
        Array.Copy(Buffer, 0, CallsignArr, 0, 2)
        Counter += 2
        For x As Integer = 0 To CallsignTable.Length - 1
            Array.Resize(CallsignArr, CallsignArr.Length + 1)
            CallsignArr(Counter) = CallsignTable(x).No
            Counter = Counter + 1
        Next
        Callsigns = CallsignArr
    End Function

    'persistance.x
    'persistance.y
    'persistance.unindata.creator_+.num_+.index_
    'persistance.column+.v2004.10.01

    'persistance.vistype
    'persistance.flags

    Public Function Persistance(ByVal PstTable() As F4Structs.PersistantObject, ByVal Version As Integer) As Byte()
        ' Writes a full 4-byte object count, then 24 bytes per persistent object: x and y (4
        ' each), creator_ then num_, index_, three zero bytes, then visType and flags (2 each).
        Dim PSTArr() As Byte = {}
        Dim Position As Integer = 0
        Dim Buffer3(4) As Byte
        Dim Buffer2(2) As Byte
        ' This count keeps all four bytes, unlike the 2-byte counts used by the other table
        ' writers.
        Buffer3 = BitConverter.GetBytes(PstTable.Length)
        Array.Resize(PSTArr, PSTArr.Length + 4)
        Array.Copy(Buffer3, 0, PSTArr, Position, 4)
        Position = Position + 4

        Dim TmpArray4(4) As Byte
        Dim TmpArray41(4) As Byte
        For x As Integer = 0 To PstTable.Length - 1
            TmpArray4 = BitConverter.GetBytes(PstTable(x).x)
            Array.Resize(PSTArr, PSTArr.Length + 4)
            Array.Copy(TmpArray4, 0, PSTArr, Position, 4)
            Position = Position + 4
            TmpArray4 = BitConverter.GetBytes(PstTable(x).y)
            Array.Resize(PSTArr, PSTArr.Length + 4)
            Array.Copy(TmpArray4, 0, PSTArr, Position, 4)
            Position = Position + 4
            ' The id here is written creator_ first and num_ second, the reverse of every other id
            ' in this class.
            TmpArray4 = BitConverter.GetBytes(PstTable(x).unionData.creator_)
            Array.Resize(PSTArr, PSTArr.Length + 4)
            Array.Copy(TmpArray4, 0, PSTArr, Position, 4)
            Position += 4
            TmpArray41 = BitConverter.GetBytes(PstTable(x).unionData.num_)
            Array.Resize(PSTArr, PSTArr.Length + 4)
            Array.Copy(TmpArray41, 0, PSTArr, Position, 4)
            Position += 4
            Array.Resize(PSTArr, PSTArr.Length + 1)
            PSTArr(Position) = PstTable(x).unionData.index_
            Position += 1
            ' The three zero bytes after index_ put visType at offset 20 of each record.
            Array.Resize(PSTArr, PSTArr.Length + 3)
            Position = Position + 3
            ' visType and flags are copied as their first two bytes.
            Buffer2 = BitConverter.GetBytes(PstTable(x).visType)
            Array.Resize(PSTArr, PSTArr.Length + 2)
            Array.Copy(Buffer2, 0, PSTArr, Position, 2)
            Position = Position + 2
            Buffer2 = BitConverter.GetBytes(PstTable(x).flags)
            Array.Resize(PSTArr, PSTArr.Length + 2)
            Array.Copy(Buffer2, 0, PSTArr, Position, 2)
            Position = Position + 2
        Next
        Persistance = PSTArr
    End Function

    ''' <summary>
    ''' Returns Ver as decimal digit text, fitted to a width chosen by its size: 2 bytes below 100,
    ''' 3 below 1000, 4 otherwise. A one-digit value such as 7 becomes "7" plus a zero byte, 108
    ''' gives "1", "0", "8", and a five-digit value is cut to its first four digits.
    ''' </summary>
    Public Function Version(ByVal Ver As Integer) As Byte()
        Dim VerArr(2) As Byte
        ' The declared 3-element array is replaced by whatever GetBytes returns, so only the
        ' resize below sets the final length.
        VerArr = Encoding.Default.GetBytes(CStr(Ver))
        If Ver < 100 Then
            Array.Resize(VerArr, 2)
        ElseIf Ver < 1000 Then
            Array.Resize(VerArr, 3)
        Else
            Array.Resize(VerArr, 4)
        End If
        Return VerArr
    End Function
End Class
