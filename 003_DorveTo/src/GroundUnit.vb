''' <summary>
''' Reads a ground unit record from a byte buffer. The Unit base constructor consumes its own fields
''' first. This one then reads a one-byte orders value, a two-byte division and an eight-byte aobj
''' id (num_, then creator_), advancing the caller's offset by 11.
''' </summary>
Public Class GroundUnit
    Inherits Unit

    Public orders As Byte
    Public division As Short
    Public aobj As F4Structs.VU_ID

    Protected Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal bytes As Byte(), ByRef offset As Integer, ByVal version As Integer)
        MyBase.New(bytes, offset, version)

        ' byte orders;
        orders = bytes(offset)
        offset += 1

        ' short division;
        division = BitConverter.ToInt16(bytes, offset)
        offset += 2

        ' VU_ID aobj;
        aobj = New F4Structs.VU_ID()
        aobj.num_ = BitConverter.ToUInt32(bytes, offset)
        offset += 4
        aobj.creator_ = BitConverter.ToUInt32(bytes, offset)
        offset += 4

    End Sub

End Class
