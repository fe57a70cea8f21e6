''' <summary>
''' Fields every campaign entity shares; CreateByteArray.CampaignBase writes them first.
''' </summary>
Public Class CampaignBase
    ''' <summary>
    ''' Unit.New reads this field twice, once before id and once after it. The value read after the
    ''' id is the one it keeps.
    ''' </summary>
    Public entityType As Short
    Public id As F4Structs.VU_ID
    Public x As Short
    Public y As Short
    Public z As Single
    Public spotTime As UInteger
    Public spotted As Short
    Public baseFlags As Short
    Public owner As Byte
    Public campId As Short
End Class

''' <summary>
''' A campaign unit: the CampaignBase fields, then the unit fields and its waypoints.
''' </summary>
Public Class Unit
    Inherits CampaignBase
    Public last_check As UInteger
    Public roster As UInteger
    Public unit_flags As Integer
    Public dest_x As Short
    Public dest_y As Short
    Public target_id As F4Structs.VU_ID
    Public cargo_id As F4Structs.VU_ID
    Public moved As Byte
    Public losses As Byte
    Public tactic As Byte
    Public current_wp As Short
    Public name_id As Short
    Public reinforcement As Short
    Public numWaypoints As Short
    Public waypoints() As WayPoint

    ''' <summary>
    ''' AirUnit declares no constructor, so its implicit one calls this parameterless one, and so do
    ''' those of Squadron, Package and Flight through AirUnit. Without it those classes would not
    ''' compile. It leaves every field at its default, with waypoints Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the CampaignBase and Unit fields in the order and widths CreateByteArray writes
    ''' them, leaving offset just past the last waypoint so derived readers can read on.
    ''' </summary>
    Public Sub New(ByVal bytes() As Byte, ByRef offset As Integer, ByVal version As Integer)
        ' The base block spans 31 bytes: type 2, id 8, type again 2, x and y 2 each, z 4, spotTime
        ' 4, spotted 2, baseFlags 2, owner 1 and campId 2. BitConverter reads each value in the
        ' machine's byte order, and each read advances offset by exactly its width, so one wrong
        ' width shifts every later field.
        entityType = BitConverter.ToInt16(bytes, offset) : offset += 2
        ' ReadId advances offset by the 8 bytes it consumes, so no increment follows here.
        id = ReadId(bytes, offset)
        ' This second copy must still be consumed to keep offset aligned, and it replaces the
        ' value read before the id.
        entityType = BitConverter.ToInt16(bytes, offset) : offset += 2 ' written twice
        x = BitConverter.ToInt16(bytes, offset) : offset += 2
        y = BitConverter.ToInt16(bytes, offset) : offset += 2
        z = BitConverter.ToSingle(bytes, offset) : offset += 4
        spotTime = BitConverter.ToUInt32(bytes, offset) : offset += 4
        spotted = BitConverter.ToInt16(bytes, offset) : offset += 2
        baseFlags = BitConverter.ToInt16(bytes, offset) : offset += 2
        owner = bytes(offset) : offset += 1
        campId = BitConverter.ToInt16(bytes, offset) : offset += 2

        ' The unit block adds 43 bytes: three 4-byte values, two 2-byte coordinates, two 8-byte
        ' ids, three single bytes and four shorts ending with the waypoint count. The first
        ' waypoint therefore starts 74 bytes after where offset began.
        last_check = BitConverter.ToUInt32(bytes, offset) : offset += 4
        roster = BitConverter.ToUInt32(bytes, offset) : offset += 4
        unit_flags = BitConverter.ToInt32(bytes, offset) : offset += 4
        dest_x = BitConverter.ToInt16(bytes, offset) : offset += 2
        dest_y = BitConverter.ToInt16(bytes, offset) : offset += 2
        target_id = ReadId(bytes, offset)
        cargo_id = ReadId(bytes, offset)
        moved = bytes(offset) : offset += 1
        losses = bytes(offset) : offset += 1
        tactic = bytes(offset) : offset += 1
        current_wp = BitConverter.ToInt16(bytes, offset) : offset += 2
        name_id = BitConverter.ToInt16(bytes, offset) : offset += 2
        reinforcement = BitConverter.ToInt16(bytes, offset) : offset += 2
        numWaypoints = BitConverter.ToInt16(bytes, offset) : offset += 2

        ' With numWaypoints 0 the upper bound is -1, which gives an empty array, and the loop
        ' below does nothing.
        ReDim waypoints(numWaypoints - 1)
        For i As Integer = 0 To numWaypoints - 1
            ' With on an array element works on the element itself, because array elements are
            ' variables, so these assignments land in waypoints(i) and not in a copy of the
            ' structure.
            With waypoints(i)
                ' haves is read first because its bits decide which optional parts follow: bit 2
                ' adds a target block and bit 1 a depart time.
                .haves = bytes(offset) : offset += 1
                .GridX = BitConverter.ToInt16(bytes, offset) : offset += 2
                .GridY = BitConverter.ToInt16(bytes, offset) : offset += 2
                .GridZ = BitConverter.ToInt16(bytes, offset) : offset += 2
                .Arrive = BitConverter.ToUInt32(bytes, offset) : offset += 4
                .Action = bytes(offset) : offset += 1
                .RouteAction = bytes(offset) : offset += 1
                .Formation = bytes(offset) : offset += 1
                ' Flags takes 2 bytes before version 73 and 4 bytes from 73 on. The 2-byte form is
                ' read unsigned, so it lands in the Integer as 0 to 65535. Example: a waypoint
                ' with haves 0 is 16 bytes at version 72 and 18 bytes at version 80.
                If version < 73 Then
                    .Flags = BitConverter.ToUInt16(bytes, offset) : offset += 2
                Else
                    .Flags = BitConverter.ToInt32(bytes, offset) : offset += 4
                End If
                ' The target block is an 8-byte id plus a building byte, 9 bytes. It must be read
                ' before the depart test because it comes first in the record.
                If (.haves And 2) <> 0 Then
                    .TargetID = ReadId(bytes, offset)
                    .TargetBuilding = bytes(offset) : offset += 1
                    ' From version 104 on, four designated targets follow, each an 8-byte id and a
                    ' building byte, 36 bytes in all. Before that both arrays stay Nothing.
                    ' Example: haves 2 at version 110 gives 14 + 4 + 9 + 36 = 63 bytes.
                    If version > 103 Then
                        .DesignatedTargetID = New F4Structs.VU_ID(3) {}
                        .DesignatedTargetBuilding = New Byte(3) {}
                        For t As Integer = 0 To 3
                            .DesignatedTargetID(t) = ReadId(bytes, offset)
                            .DesignatedTargetBuilding(t) = bytes(offset) : offset += 1
                        Next
                    End If
                End If
                ' When haves bit 1 is clear, Depart is not read and keeps the array element's
                ' default of 0.
                If (.haves And 1) <> 0 Then
                    .Depart = BitConverter.ToUInt32(bytes, offset) : offset += 4
                End If
                ' For versions 86 through 99, four more bytes end each waypoint; they are skipped
                ' and not stored. Example: haves 3 at version 90 gives 14 + 4 + 9 + 4 + 4 = 35
                ' bytes.
                If version >= 86 AndAlso version < 100 Then offset += 4
            End With
        Next
    End Sub

    ''' <summary>
    ''' The function reads num_ then creator_, 4 bytes each, and advances offset by 8. The
    ''' function's own name serves as the returned VU_ID, which starts at its default and is filled
    ''' field by field.
    ''' </summary>
    Private Shared Function ReadId(ByVal bytes() As Byte, ByRef offset As Integer) As F4Structs.VU_ID
        ReadId.num_ = BitConverter.ToUInt32(bytes, offset) : offset += 4
        ReadId.creator_ = BitConverter.ToUInt32(bytes, offset) : offset += 4
    End Function
End Class

''' <summary>A unit waypoint (also a package's ingress and egress points). haves: 2 = target, 1 = depart.</summary>
Public Structure WayPoint
    Public haves As Byte
    Public GridX As Short
    Public GridY As Short
    Public GridZ As Short
    Public Arrive As UInteger
    Public Action As Byte
    Public RouteAction As Byte
    Public Formation As Byte
    ''' <summary>
    ''' Flags is an Integer so it can hold either width Unit.New reads: 2 bytes unsigned before
    ''' version 73, or 4 bytes from then on.
    ''' </summary>
    Public Flags As Integer
    Public TargetID As F4Structs.VU_ID
    Public TargetBuilding As Byte
    ''' <summary>
    ''' This array and DesignatedTargetBuilding are allocated with four entries only when Unit.New
    ''' reads a version above 103 with haves bit 2 set. Otherwise they are Nothing, so check before
    ''' indexing.
    ''' </summary>
    Public DesignatedTargetID() As F4Structs.VU_ID
    Public DesignatedTargetBuilding() As Byte
    Public Depart As UInteger
End Structure

Public Class AirUnit
    Inherits Unit
End Class

Public Class Squadron
    Inherits AirUnit
    Public fuel As Integer
    Public specialty As Byte
    Public campSpecificRating() As Byte
    Public stores() As Byte
    Public pilots() As PilotData
    Public schedule() As UInteger
    Public airbase_id As F4Structs.VU_ID
    Public hot_spot As F4Structs.VU_ID
    Public junk As F4Structs.VU_ID
    Public rating() As Byte
    Public aa_kills As Short
    Public ag_kills As Short
    Public as_kills As Short
    Public an_kills As Short
    Public missions_flown As Short
    Public mission_score As Short
    Public total_losses As Byte
    Public pilot_losses As Byte
    Public squadron_patch As Short
    Public squadronName As String
    Public squadronRetaskAt As UInteger
    Public veh_relocate As Byte
    Public texSet As Integer
End Class

Public Structure PilotData
    Public pilot_id As Short
    Public pilot_skill_and_rating As Byte
    Public pilot_status As Byte
    Public aa_kills As Byte
    Public ag_kills As Byte
    Public as_kills As Byte
    Public an_kills As Byte
    Public missions_flown As Short
End Structure

Public Class Package
    Inherits AirUnit
    Public elements As Byte
    Public element() As F4Structs.VU_ID
    Public interceptor As F4Structs.VU_ID
    Public awacs As F4Structs.VU_ID
    Public jstar As F4Structs.VU_ID
    Public ecm As F4Structs.VU_ID
    Public tanker As F4Structs.VU_ID
    Public wait_cycles As Byte
    Public requests As Short
    Public threat_stats As Short
    Public responses As Short
    ''' <summary>
    ''' MissionRequest is a structure, so assigning mis_request copies its fields. Its slots array
    ''' is still the same array object in both copies.
    ''' </summary>
    Public mis_request As MissionRequest
    Public flights As Byte
    Public wait_for As Short
    Public iax As Short
    Public iay As Short
    Public eax As Short
    Public eay As Short
    Public bpx As Short
    Public bpy As Short
    Public tpx As Short
    Public tpy As Short
    Public takeoff As UInteger
    Public tp_time As UInteger
    Public package_flags As Integer
    Public caps As Short
    ''' <summary>
    ''' The ingress and egress counts are single bytes, so each holds 0 to 255.
    ''' </summary>
    Public num_ingress_waypoints As Byte
    Public ingress_waypoints() As WayPoint
    Public num_egress_waypoints As Byte
    Public egress_waypoints() As WayPoint
End Class

''' <summary>A mission request (a package's, and the air tasking manager's list).</summary>
Public Structure MissionRequest
    Public requesterID As F4Structs.VU_ID
    Public targetID As F4Structs.VU_ID
    Public secondaryID As F4Structs.VU_ID
    Public pakID As F4Structs.VU_ID
    Public who As Byte
    Public vs As Byte
    Public tot As UInteger
    Public tx As Short
    Public ty As Short
    Public flags As Integer
    Public caps As Short
    Public target_num As Short
    Public speed As Short
    Public match_strength As Short
    Public priority As Short
    Public tot_type As Byte
    Public action_type As Byte
    Public mission As Byte
    Public aircraft As Byte
    Public context As Byte
    Public roe_check As Byte
    Public delayed As Byte
    Public start_block As Byte
    Public final_block As Byte
    Public slots() As Byte
    Public min_to As Byte
    Public max_to As Byte
End Structure

Public Class Flight
    Inherits AirUnit
    Public fuel_burnt As Integer
    Public fuel_initial() As Integer
    Public laserCode() As Short
    Public last_move As UInteger
    Public last_combat As UInteger
    Public time_on_target As UInteger
    Public mission_over_time As UInteger
    Public mission_target As Short
    Public loadouts As Byte
    Public loadout() As LoadoutData
    Public mission As Byte
    Public old_mission As Byte
    Public last_direction As Byte
    Public priority As Byte
    Public mission_id As Byte
    Public dummy As Byte
    Public eval_flags As Byte
    Public mission_context As Byte
    Public package As F4Structs.VU_ID
    Public squadron As F4Structs.VU_ID
    Public requester As F4Structs.VU_ID
    Public slots() As Byte
    Public pilots() As Byte
    Public plane_stats() As Byte
    Public player_slots() As Byte
    Public last_player_slot As Byte
    Public callsign_id As Byte
    Public callsign_num As Byte
    Public refuelQuantity As Integer
    Public texSet() As Integer
    Public TacanChannel() As Byte
    Public TacanBand() As Byte
End Class

''' <summary>One aircraft's load: 16 weapon ids and counts.</summary>
Public Structure LoadoutData
    ''' <summary>
    ''' Both arrays start as Nothing in a new LoadoutData and must be allocated before indexing.
    ''' </summary>
    Public WeaponID() As Short
    Public WeaponCount() As Byte
End Structure

Public Class Battalion
    Inherits GroundUnit
    Public last_move As UInteger
    Public last_combat As UInteger
    Public parent_id As F4Structs.VU_ID
    Public last_obj As F4Structs.VU_ID
    Public supply As Byte
    Public fatigue As Byte
    Public morale As Byte
    Public heading As Byte
    Public final_heading As Byte
    Public dummy As Byte
    Public position As Byte
    Public extraAF As Byte
End Class

Public Class Brigade
    Inherits GroundUnit
    Public elements As Byte
    Public element() As F4Structs.VU_ID
End Class
