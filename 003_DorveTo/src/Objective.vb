''' <summary>
''' A campaign objective: the CampaignBase fields, then those CreateByteArray.Objectives writes.
''' </summary>
Public Class Objective
    Inherits CampaignBase
    Public lastRepair As UInteger
    Public obj_flags As Integer
    Public supply As Byte
    Public fuel As Byte
    Public losses As Byte
    Public numStatuses As Byte
    Public fstatus() As Byte
    Public priority As Byte
    Public nameId As Short
    Public parent As F4Structs.VU_ID
    Public first_owner As Byte
    Public links As Byte
    Public link_data() As ObjectiveLink
    Public hasRadarData As Byte
    Public detect_ratio() As Single
    Public simPostion As CampLib.Dvector3
    Public simHeaing As Single ' degrees; written in radians
    Public CampName As String
End Class

Public Structure ObjectiveLink
    Public costs() As Byte ' 8
    Public id As F4Structs.VU_ID
End Structure

''' <summary>
''' The changes of one objective, as an .obd file holds them.
''' </summary>
Public Class ObjectiveDeltas
    Public id As F4Structs.VU_ID
    Public last_repair As UInteger
    Public owner As Byte
    Public supply As Byte
    Public fuel As Byte
    Public losses As Byte
    Public numFstatus As Byte
    Public fStatus() As Byte

    ''' <summary>
    ''' Reads one record as CreateByteArray.ObjDeltas writes it and leaves offset just past it.
    ''' </summary>
    Public Sub New(ByVal bytes() As Byte, ByRef offset As Integer, ByVal version As Integer)
        id.num_ = BitConverter.ToUInt32(bytes, offset) : offset += 4
        id.creator_ = BitConverter.ToUInt32(bytes, offset) : offset += 4
        last_repair = BitConverter.ToUInt32(bytes, offset) : offset += 4
        owner = bytes(offset) : offset += 1
        supply = bytes(offset) : offset += 1
        fuel = bytes(offset) : offset += 1
        losses = bytes(offset) : offset += 1
        numFstatus = bytes(offset) : offset += 1
        ReDim fStatus(numFstatus - 1)
        Array.Copy(bytes, offset, fStatus, 0, numFstatus)
        offset += numFstatus
    End Sub
End Class
