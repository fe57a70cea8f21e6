Imports System.IO
Imports DorveTo
Imports Xunit

''' <summary>Dirty data (.ddp), feature classes (.fcd) and point data (.pd, .pdx and the per-objective PDX folders).</summary>
Public Class FeatureAndPointTableTests

    <Fact>
    Public Sub DirtyDataTableSavesAndLoads()
        Dim t As New DirtyDataTable
        ' The arguments are the XML and binary file names, the load and save methods, the records,
        ' and an empty field list. The two records differ only in Priority.
        RoundTrip("falcon4_ddp.xml", "falcon4.ddp", AddressOf t.LoadDDP, AddressOf t.SaveDDP,
                  {New F4Structs.DirtyDataClassType With {.Priority = 3}, New F4Structs.DirtyDataClassType With {.Priority = 70000}}, {})
    End Sub

    <Fact>
    Public Sub FeatureTableSavesAndLoads()
        ' The two classes differ in every field. One flag word uses its top bit, one angle is
        ' negative, and the names have different lengths, so a mixed-up or cut field shows after
        ' the round trip.
        Dim a As New F4Structs.FeatureClassDataType With {.Index = 12, .RepairTime = 30, .Priority = 2, .Flags = &H8001US,
            .Name = "Hangar".ToCharArray, .HitPoints = 500, .Height = 10, .Angle = 1.5F, .RadarType = 4,
            .Detection = {1, 2, 3, 4, 5, 6, 7, 8}, .DamageMod = {0, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100}}
        Dim b As New F4Structs.FeatureClassDataType With {.Index = 13, .RepairTime = 5, .Priority = 1, .Flags = 4,
            .Name = "Control tower".ToCharArray, .HitPoints = 120, .Height = 0, .Angle = -0.25F, .RadarType = 0,
            .Detection = {8, 7, 6, 5, 4, 3, 2, 1}, .DamageMod = {100, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9}}
        Dim t As New FeatureTable
        RoundTrip("falcon4_fcd.xml", "falcon4.fcd", AddressOf t.LoadFCD, AddressOf t.SaveFCD, {a, b}, {})
        ' Changing the copy's DamageMod leaves the original at 0, which shows the copy holds an
        ' array of its own and does not share it.
        Dim copy = t.CopyFeatureClassDataType(a) ' a copy of its own
        copy.DamageMod(0) = 99
        Assert.Equal(CByte(0), a.DamageMod(0))
    End Sub

    <Fact>
    Public Sub PointTableSavesAndLoads()
        Dim t As New PtDataTable
        ' Offsets such as 10.5, -20.25 and -1234.125 are exact in binary floating point, so they
        ' compare equal after the round trip.
        Dim pd = {New F4Structs.PtDataType With {.xOffset = 10.5F, .yOffset = -20.25F, .type = 3, .flags = 1},
                  New F4Structs.PtDataType With {.xOffset = -1234.125F, .yOffset = 0.5F, .type = 8, .flags = 6}}
        RoundTrip("falcon4_pd.xml", "falcon4.pd", AddressOf t.LoadPD, AddressOf t.SavePD, pd, {})
    End Sub

    ''' <summary>
    ''' Field names handed to RoundTrip for the .pdx case only; the other tables pass an empty list.
    ''' </summary>
    Private Shared ReadOnly XmlOnly As String() = {"heading", "branchNbr", "taxiwayLetter", "runwayNumber", "runwaySide", "parkingPointGroup", "isCrossingPoint"}

    ' A record with branchNbr n > 0 has a RootIdx; such records are numbered 1, 2, ... in file order.
    Private Shared Function Pdx(ByVal x As Single, ByVal type As Byte, ByVal heading As Single, ByVal runway As Integer, ByVal crossing As Boolean, ByVal branchNbr As Integer) As F4Structs.PtDataTypeExtended
        ' Every field is derived from the arguments, and rootIdx is 1 for any branchNbr of 1 or
        ' more and 0 for 0. For example, Pdx(-7, 0, 360, 2, False, 2) gives yOffset 3.5,
        ' runwayNumber 4 and rootIdx 1.
        Return New F4Structs.PtDataTypeExtended With {.xOffset = x, .yOffset = -x / 2, .zOffset = 3, .maxheight = 10000, .maxwidth = 50,
            .maxlength = 120.5F, .type = type, .flags = 1, .rootIdx = CByte(Math.Min(branchNbr, 1)), .branchIdx = type, .heading = heading,
            .taxiwayLetter = runway, .runwayNumber = runway * 2, .runwaySide = runway, .parkingPointGroup = runway, .isCrossingPoint = crossing,
            .branchNbr = branchNbr}
    End Function

    <Fact>
    Public Sub ExtendedPointTableSavesAndLoadsFromFileAndObjectiveFolders()
        Dim t As New PtDataTable
        ' Mode 0 falls through to the file when there is no ObjectiveRelatedData folder.
        Dim load As Loader(Of F4Structs.PtDataTypeExtended) = Function(d As String, f As String, ByRef x As Boolean) t.LoadPDX(d, f, x, 0)
        Dim records = {Pdx(100.125F, 4, 90, 0, True, 1), Pdx(-7, 0, 360, 2, False, 2)}
        RoundTrip("falcon4_pdx.xml", "falcon4.pdx", load, AddressOf t.SavePDX, records, XmlOnly)
        ' CompactRoundTrip reads the XML back through ReadXmlPDX, which takes only the file name.
        CompactRoundTrip("falcon4_pdx.xml", Function(d As String, f As String, ByRef x As Boolean) t.ReadXmlPDX(f), AddressOf t.SavePDX, records)

        ' With the folders, mode 0 reads OCD_n\PDX_n.xml of every folder one after another.
        Dim dir As String = NewDir()
        ' Folder 1 gets one record and folder 2 gets two, so the record counts tell the folders
        ' apart.
        Dim one = {Pdx(1, 1, 45, 1, True, 0)}, two = {Pdx(2, 2, 180, 0, False, 1), Pdx(3, 3, 360, 3, True, 2)}
        For Each n In {1, 2}
            Directory.CreateDirectory(dir & "ObjectiveRelatedData/OCD_" & n)
            Assert.True(t.WriteXmlPDX(If(n = 1, one, two), dir & "ObjectiveRelatedData/OCD_" & n & "/PDX_" & n & ".xml"))
        Next
        ' Nothing has been written to the named XML file in this folder, so the three records must
        ' come from the two objective folders.
        Dim all = t.LoadPDX(dir, dir & "falcon4_pdx.xml", True, 0)
        Dim counts = t.ReadXmlPdxItemCount(dir & "ObjectiveRelatedData")
        Assert.Equal(2, counts.Length)
        Assert.Equal(3, all.Length)
        For Each c In counts
            ' Each folder's slice is taken by its First and Count and matched by its count. The
            ' check therefore does not depend on the order in which the folders are read.
            AssertSame(If(c.Count = 1, one, two), all.Skip(c.First).Take(c.Count).ToArray)
        Next
        Directory.Delete(dir, True)
    End Sub
End Class
