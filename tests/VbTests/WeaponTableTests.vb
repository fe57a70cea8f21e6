Imports System.IO
Imports DorveTo
Imports Xunit

''' <summary>Rockets (.rkt), sim weapons (.swd), squadron stores (.ssd), weapon lists (.wld) and weapon classes (.wcd).</summary>
Public Class WeaponTableTests

    <Fact>
    Public Sub RocketTableSavesAndLoads()
        ' Each table test passes the XML name, the binary name, the table's load and save methods,
        ' the records, and a list of names (here empty).
        Dim t As New RocketDataTable
        ' A nweaponId of -1 checks that a negative id keeps its sign through both formats.
        RoundTrip("falcon4_rkt.xml", "falcon4.rkt", AddressOf t.LoadRKT, AddressOf t.SaveRKT,
                  {New F4Structs.RocketClassDataType With {.weaponId = 101, .nweaponId = 102, .weaponCount = 19},
                   New F4Structs.RocketClassDataType With {.weaponId = 205, .nweaponId = -1, .weaponCount = 7}}, {})
    End Sub

    <Fact>
    Public Sub SimWeaponTableSavesAndLoads()
        ' The mnemonic is given as a char array of the text's own length, not padded.
        Dim a As New F4Structs.SimWeaponDataType With {.flags = 65, .cd = 0.25F, .weight = 190.5F, .area = 0.125F, .xEjection = 1,
            .yEjection = -2.5F, .zEjection = 0.75F, .mnemonic = "AIM-9M".ToCharArray, .weaponClass = 0, .domain = 1, .weaponType = 3, .dataIdx = 12}
        Dim b As New F4Structs.SimWeaponDataType With {.flags = 2, .cd = 1.5F, .weight = 2000, .area = 2, .xEjection = 0,
            .yEjection = 0, .zEjection = 3, .mnemonic = "MK-84".ToCharArray, .weaponClass = 2, .domain = 2, .weaponType = 7, .dataIdx = 40}
        Dim t As New SimWeaponTable
        RoundTrip("falcon4_swd.xml", "falcon4.swd", AddressOf t.LoadSWD, AddressOf t.SaveSWD, {a, b}, {})
    End Sub

    ''' <summary>
    ''' Slots defaults to 600. The last slot is always set to 4, so the top index of each array is
    ''' written and read back.
    ''' </summary>
    Private Shared Function Stores(ByVal slot As Integer, ByVal count As Byte, ByVal flag As Byte, ByVal infinite As Byte, Optional ByVal slots As Integer = 600) As F4Structs.SquadronStoresDataType
        Dim s As New F4Structs.SquadronStoresDataType With {.Stores = New Byte(slots - 1) {}, .flags = New Byte(slots - 1) {},
            .infiniteAG = infinite, .infiniteAA = 0, .infiniteGun = 1}
        ' Only the chosen slot gets a flag, which leaves every other flag at zero.
        s.Stores(slot) = count : s.Stores(slots - 1) = 4 : s.flags(slot) = flag
        Return s
    End Function

    <Fact>
    Public Sub SquadronStoresTableSavesAndLoads()
        Dim t As New SquadronStoresTable
        ' The two records use slot 0 and slot 250 with the highest byte count, 255.
        RoundTrip("falcon4_ssd.xml", "falcon4.ssd", AddressOf t.LoadSSD, AddressOf t.SaveSSD, {Stores(0, 12, 1, 1), Stores(250, 255, 0, 0)}, {"flags"})
        Dim v As New SquadronStoresTable With {.MinorPart = 36, .Build = 21419} ' 1000 slots a record, in XML and binary
        ' Slot 999 is the last index of a 1000-slot record, so this run fails if only 600 slots
        ' are carried.
        RoundTrip("falcon4_ssd.xml", "falcon4.ssd", AddressOf v.LoadSSD, AddressOf v.SaveSSD, {Stores(0, 12, 1, 1, 1000), Stores(999, 3, 0, 0, 1000)}, {"flags"})
    End Sub

    <Fact>
    Public Sub SquadronStoresXmlIgnoresASlotPastTheTable()
        ' NewDir's result is joined straight to the file name. At the end the whole folder is
        ' deleted with it.
        Dim f As String = NewDir() & "falcon4_ssd.xml"
        ' Index 600 is one past the last of the 600 slots, so both the store and the flag at that
        ' index must be dropped while index 5 is kept.
        File.WriteAllText(f, "<SSDRecords><SSD Num=""0""><WpnStores_5>2</WpnStores_5><WpnStores_600>1</WpnStores_600>" &
                             "<WpnFlags_5>3</WpnFlags_5><WpnFlags_600>1</WpnFlags_600></SSD></SSDRecords>")
        Dim t As New SquadronStoresTable
        Dim one = t.ReadXmlSSD_DOM_Single(f)
        ' Both the table loader and the single-record DOM reader get the same file and must give
        ' the same result.
        For Each s In {t.LoadSSD("", f, True)(0), one}
            Assert.Equal(600, s.Stores.Length)
            Assert.Equal(2, s.Stores(5))
            Assert.Equal(3, s.flags(5))
        Next
        Directory.Delete(Path.GetDirectoryName(f), True)
    End Sub

    <Fact>
    Public Sub WeaponListTableSavesAndLoads()
        ' WeaponID and Quantity each hold 64 entries, indexes 0 to 63.
        Dim a As New F4Structs.WeaponListDataType With {.Name = "CAP load".ToCharArray, .WeaponID = New Short(63) {}, .Quantity = New Byte(63) {}}
        Dim b As New F4Structs.WeaponListDataType With {.Name = "Strike".ToCharArray, .WeaponID = New Short(63) {}, .Quantity = New Byte(63) {}}
        ' An id of 300 does not fit in a byte, and a quantity of 255 is the byte maximum. Both are
        ' set at the first and last index.
        a.WeaponID(0) = 12 : a.Quantity(0) = 4 : a.WeaponID(63) = 300 : a.Quantity(63) = 255
        ' Record b sets an id and a quantity at different indexes, with a negative id.
        b.WeaponID(5) = -1 : b.Quantity(7) = 2
        Dim t As New WeaponListData
        RoundTrip("falcon4_wld.xml", "falcon4.wld", AddressOf t.LoadWLD, AddressOf t.SaveWLD, {a, b}, {})
        ' The single-record XML reader is wrapped in a one-element array to fit the loader
        ' signature. Its ByRef flag is left unused.
        CompactRoundTrip("falcon4_wld.xml", Function(d As String, f As String, ByRef x As Boolean) {t.ReadXmlWLD_Single(f)}, AddressOf t.SaveWLD, {b})
    End Sub

    Private Shared Function Weapon(ByVal index As Short, ByVal name As String, ByVal ttl As Byte, ByVal velocity As Short) As F4Structs.WeaponClassDataType
        ' BulletBits packs velocity and TTL. For example, velocity 31 and TTL 5 give 31 << 3 =
        ' 248, and 248 Or 5 = 253, while velocity 1 and TTL 7 give 8 Or 7 = 15.
        Return New F4Structs.WeaponClassDataType With {.Index = index, .Strength = 900, .DamageType = 2, .Range = 12, .Flags = &H101,
            .Name = name.ToCharArray, .HitChance = {0, 10, 20, 30, 40, 50, 60, 70}, .FireRate = 1, .Rariety = 90, .GuidanceFlags = 3,
            .Collective = 1, .BulletTTL = ttl, .BulletVelocity = velocity, .BulletBits = CShort((velocity << 3) Or ttl),
            .BulletRoundsPerSec = 100, .BulletDispersion = 4, .SimDataIdx = 7, .Weight = 190, .DragIndex = 5, .BlastRadius = 30,
            .RadarType = 2, .Rackgroup = 3, .MaxAlt = 50, .MinAlt = 0, .FuelCapacity = 900, .NumChaffs = 900, .EcmStrength = 900, .numFlares = 30}
    End Function

    <Fact>
    Public Sub WeaponTableSavesAndLoads()
        Dim t As New WeaponTable
        ' Velocity starts at bit 3 of the packed bullet byte, above the TTL's three bits.
        Dim save As Saver(Of F4Structs.WeaponClassDataType) = Function(w As F4Structs.WeaponClassDataType(), f As String, ByRef x As Boolean) t.SaveWCD(w, f, x, 36, 21419)
        ' The saver wraps SaveWCD so that every save passes 36 and 21419. The four trailing names
        ' are handed on with the records.
        RoundTrip("falcon4_wcd.xml", "falcon4.wcd", AddressOf t.LoadWCD, save, {Weapon(1, "AIM-9M", 7, 1), Weapon(2, "M61 Vulcan 20mm", 5, 31)}, {},
                  "FuelCapacity", "NumChaffs", "EcmStrength", "numFlares")
        CompactRoundTrip("falcon4_wcd.xml", Function(d As String, f As String, ByRef x As Boolean) {t.ReadXmlWCD_Single(f)}, save, {Weapon(2, "M61 Vulcan 20mm", 5, 31)},
                         "FuelCapacity", "NumChaffs", "EcmStrength", "numFlares")
    End Sub
End Class
