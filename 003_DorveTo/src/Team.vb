''' <summary>
''' A campaign team as CreateByteArray.Team writes it; each team is followed by its air, ground
''' and naval tasking managers.
''' </summary>
Public Class Team
    Public id As F4Structs.VU_ID
    Public entityType As Short
    Public who As Byte
    Public cteam As Byte
    Public flags As Short
    Public member() As Byte
    Public stance() As Short
    Public firstColonel As Short
    Public firstCommander As Short
    Public firstWingman As Short
    Public lastWingman As Short
    Public airExperience As Byte
    Public airDefenseExperience As Byte
    Public groundExperience As Byte
    Public navalExperience As Byte
    Public initiative As Short
    Public supplyAvail As Short
    Public fuelAvail As Short
    Public replacementsAvail As Short
    Public playerRating As Single
    Public lastPlayerMission As UInteger
    ''' <summary>
    ''' TeamStatus is a structure, so currentStats and startStats are separate copies, and changing
    ''' one leaves the other as it was.
    ''' </summary>
    Public currentStats As TeamStatus
    Public startStats As TeamStatus
    Public reinforcement As Short
    Public bonusObjs() As F4Structs.VU_ID
    Public bonusTime() As UInteger
    Public objtype_priority() As Byte
    Public unittype_priority() As Byte
    Public mission_priority() As Byte
    Public max_vehicle() As Byte
    Public teamFlag As Byte
    Public teamColor As Byte
    Public equipment As Byte
    Public name As String       ' 20 bytes
    Public teamMotto As String  ' 200 bytes
    Public groundAction As TeamGroundAction
    Public defensiveAirAction As TeamAirAction
    Public offensiveAirAction As TeamAirAction
End Class

''' <summary>Counts are written as 2-byte values.</summary>
Public Structure TeamStatus
    ''' <summary>
    ''' These counts are Integers here, but with 2-byte storage only values that fit in 16 bits come
    ''' back unchanged.
    ''' </summary>
    Public airDefenseVehs As Integer
    Public aircraft As Integer
    Public groundVehs As Integer
    Public ships As Integer
    Public supply As Integer
    Public fuel As Integer
    Public airbases As Short
    Public supplyLevel As Byte
    Public fuelLevel As Byte
End Structure

Public Structure TeamGroundAction
    Public actionTime As UInteger
    Public actionTimeout As UInteger
    Public actionObjective As F4Structs.VU_ID
    Public actionType As Byte
    Public actionTempo As Byte
    Public actionPoints As Byte
End Structure

Public Structure TeamAirAction
    Public actionStartTime As UInteger
    Public actionStopTime As UInteger
    Public actionObjective As F4Structs.VU_ID
    Public lastActionObjective As F4Structs.VU_ID
    Public actionType As Byte
End Structure

''' <summary>
''' This is the base of the three tasking managers, each of which adds its own flags field.
''' </summary>
Public Class CampaignManager
    Public id As F4Structs.VU_ID
    Public entityType As Short
    ''' <summary>
    ''' managerFlags is separate storage from the flags field each derived manager declares, so
    ''' setting one leaves the other unchanged.
    ''' </summary>
    Public managerFlags As Short
    Public owner As Byte
End Class

Public Class AirTaskingManager
    Inherits CampaignManager
    Public flags As Short
    Public averageCAStrength As Short
    Public averageCAMissions As Short
    Public sampleCycles As Byte
    Public numAirbases As Byte
    Public airbases() As TaskingAirbase
    Public cycle As Byte
    ''' <summary>
    ''' This count is a signed Short, so it holds at most 32767.
    ''' </summary>
    Public numMissionRequests As Short
    Public missionRequests() As MissionRequest
End Class

Public Structure TaskingAirbase
    Public id As F4Structs.VU_ID
    ''' <summary>
    ''' schedule starts as Nothing in a new TaskingAirbase and must be allocated before indexing.
    ''' </summary>
    Public schedule() As Byte
End Structure

Public Class GroundTaskingManager
    Inherits CampaignManager
    ''' <summary>
    ''' flags is the only field GroundTaskingManager adds to CampaignManager.
    ''' </summary>
    Public flags As Short
End Class

Public Class NavalTaskingManager
    Inherits CampaignManager
    ''' <summary>
    ''' flags is the only field NavalTaskingManager adds to CampaignManager.
    ''' </summary>
    Public flags As Short
End Class
