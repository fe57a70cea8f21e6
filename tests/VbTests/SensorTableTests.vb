Imports DorveTo
Imports Xunit

''' <summary>Radar, IRST, RWR and visual sensor tables (.rcd, .icd, .rwd, .vsd). Name is XML only.</summary>
Public Class SensorTableTests
    ''' <summary>
    ''' Ranges below are given as multiples of this constant; all angles go through Rad, so the
    ''' tables store radians.
    ''' </summary>
    Private Const NM As Single = 6076.211F

    <Fact>
    Public Sub RadarTableSavesAndLoads()
        ' Lethality is a two-element array, which AssertSame compares element by element within
        ' the 0.1 % tolerance for Singles.
        Dim a As New F4Structs.RadarDataType With {.Name = "Radar A", .RWRsound = 3, .RWRsymbol = 7, .RDRDataInd = 2,
            .Lethality = {0.5F, 0.25F}, .NominalRange = 20 * NM, .BeamHalfAngle = Rad(3), .ScanHalfAngle = Rad(60), .SweepRate = 60,
            .CoastTime = 2500, .LookDownPenalty = 0.125F, .JammingPenalty = 0.5F, .NotchPenalty = 0.25F, .NotchSpeed = 60 / 0.592474F,
            .ChaffChance = 0.25F, .flag = 5}
        Dim b As New F4Structs.RadarDataType With {.Name = "Radar B", .RWRsound = 1, .RWRsymbol = 2, .RDRDataInd = 4,
            .Lethality = {1, 0.75F}, .NominalRange = 45 * NM, .BeamHalfAngle = Rad(1.5), .ScanHalfAngle = Rad(30), .SweepRate = 90,
            .CoastTime = 1000, .LookDownPenalty = 0.2F, .JammingPenalty = 1, .NotchPenalty = 0.1F, .NotchSpeed = 100 / 0.592474F,
            .ChaffChance = 0.1F, .flag = 0}
        Dim t As New RadarTable
        ' The last argument lists the fields skipped after the binary round trip. Name is not
        ' stored in the binary file, while the XML round trip compares every field.
        RoundTrip("falcon4_rcd.xml", "falcon4.rcd", AddressOf t.LoadRCD, AddressOf t.SaveRCD, {a, b}, {"Name"})
    End Sub

    <Fact>
    Public Sub IrstTableSavesAndLoads()
        Dim a As New F4Structs.IRDataType With {.Name = "IRST A", .NominalRange = 10 * NM, .FOVHalfAngle = Rad(15),
            .GimbalLimitHalfAngle = Rad(60), .GroundFactor = 0.5F, .FlareChance = 0.3F}
        Dim b As New F4Structs.IRDataType With {.Name = "IRST B", .NominalRange = 4.5F * NM, .FOVHalfAngle = Rad(2.5),
            .GimbalLimitHalfAngle = Rad(45), .GroundFactor = 0.125F, .FlareChance = 0.75F}
        Dim t As New IRSTTable
        RoundTrip("falcon4_icd.xml", "falcon4.icd", AddressOf t.LoadICD, AddressOf t.SaveICD, {a, b}, {"Name"})
    End Sub

    <Fact>
    Public Sub RwrTableSavesAndLoads()
        ' The RWR nominalRange is a plain number, not a multiple of NM. The bottom and left limits
        ' are negative angles.
        Dim a As New F4Structs.RwrDataType With {.Name = "RWR A", .nominalRange = 30.5F, .top = Rad(30), .bottom = Rad(-30),
            .left = Rad(-45), .right = Rad(45), .flag = 1}
        ' A left and right of -180 and 180 degrees cover the full circle, the widest range the
        ' fields hold.
        Dim b As New F4Structs.RwrDataType With {.Name = "RWR B", .nominalRange = 100, .top = Rad(90), .bottom = Rad(-10),
            .left = Rad(-180), .right = Rad(180), .flag = 3}
        Dim t As New RwrTable
        RoundTrip("falcon4_rwd.xml", "falcon4.rwd", AddressOf t.LoadRWD, AddressOf t.SaveRWD, {a, b}, {"Name"})
    End Sub

    <Fact>
    Public Sub VisualTableSavesAndLoads()
        Dim a As New F4Structs.VisualDataType With {.Name = "Eye", .nominalRange = 5 * NM, .top = Rad(60), .bottom = Rad(-60),
            .left = Rad(-90), .right = Rad(90)}
        Dim b As New F4Structs.VisualDataType With {.Name = "Scope", .nominalRange = 12.5F * NM, .top = Rad(10), .bottom = Rad(-5),
            .left = Rad(-20), .right = Rad(20)}
        Dim t As New VisualDataTable
        RoundTrip("falcon4_vsd.xml", "falcon4.vsd", AddressOf t.LoadVSD, AddressOf t.SaveVSD, {a, b}, {"Name"})
        Dim unnamed = b : unnamed.Name = "" ' an empty element straight before the next one
        ' ReadXmlVSD_Single returns one record, so the lambda wraps it in a one-element array to
        ' fit the Loader shape and ignores the folder and ReadXml arguments. CompactRoundTrip
        ' strips whitespace, so the empty Name element ends up directly against the next element.
        CompactRoundTrip("falcon4_vsd.xml", Function(d As String, f As String, ByRef x As Boolean) {t.ReadXmlVSD_Single(f)}, AddressOf t.SaveVSD, {unnamed})
    End Sub
End Class
