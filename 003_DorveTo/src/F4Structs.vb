''' <summary>
''' The simulator's data records as the table classes read and write them, the model header (HDR)
''' parts, and the enums CampLib converts. Field types follow the widths the readers and writers
''' use; Name-like fields that the binary layout does not hold are XML only.
''' </summary>
Partial Public Class F4Structs

#Region "Data tables"
    ''' <summary>
    ''' Arrays in these structures start as Nothing. Copying a structure copies the array reference,
    ''' so two copies share one Lethality or Detection array until one of them is given a new array.
    ''' </summary>
    Public Structure RadarDataType
        Public Name As String
        Public RWRsound As Integer
        Public RWRsymbol As Short
        Public RDRDataInd As Short
        Public Lethality() As Single ' 0 = high altitude, 1 = low altitude
        Public NominalRange As Single
        Public BeamHalfAngle As Single
        Public ScanHalfAngle As Single
        Public SweepRate As Single
        Public CoastTime As UInteger
        Public LookDownPenalty As Single
        Public JammingPenalty As Single
        Public NotchPenalty As Single
        Public NotchSpeed As Single
        Public ChaffChance As Single
        Public flag As Short
    End Structure

    Public Structure IRDataType
        Public Name As String
        Public NominalRange As Single
        Public FOVHalfAngle As Single
        Public GimbalLimitHalfAngle As Single
        Public GroundFactor As Single
        Public FlareChance As Single
    End Structure

    Public Structure RwrDataType
        Public Name As String
        Public nominalRange As Single
        Public top As Single
        Public bottom As Single
        Public left As Single
        Public right As Single
        Public flag As Short
    End Structure

    Public Structure VisualDataType
        Public Name As String
        Public nominalRange As Single
        Public top As Single
        Public bottom As Single
        Public left As Single
        Public right As Single
    End Structure

    Public Structure DirtyDataClassType
        Public Priority As Integer
    End Structure

    Public Structure FeatureClassDataType
        Public Index As Short
        Public RepairTime As Short
        Public Priority As Byte
        Public Flags As UShort
        Public Name() As Char ' 20
        Public HitPoints As Short
        Public Height As Short
        Public Angle As Single
        Public RadarType As Short
        ''' <summary>
        ''' MoveType runs from NoMove 0 to Rail 7, so a MoveType value indexes this array directly.
        ''' </summary>
        Public Detection() As Byte ' 8, by MoveType
        ''' <summary>
        ''' DamageDataType runs from NoDamage 0 to OtherDam 10, eleven values, so each indexes
        ''' DamageMod directly. Entry 0 is NoDamage, the one value that gets no Dam_ element name.
        ''' </summary>
        Public DamageMod() As Byte ' 11, by DamageDataType
    End Structure

    Public Structure PtDataType
        Public xOffset As Single
        Public yOffset As Single
        Public type As Byte
        Public flags As Byte
    End Structure

    Public Structure PtDataTypeExtended
        Public xOffset As Single
        Public yOffset As Single
        Public zOffset As Single
        Public maxheight As Single
        Public maxwidth As Single
        Public maxlength As Single
        Public type As Byte
        Public flags As Byte
        Public rootIdx As Byte
        Public branchIdx As Byte
        ' XML only
        Public heading As Single
        Public branchNbr As Integer
        Public taxiwayLetter As Integer
        Public runwayNumber As Integer
        Public runwaySide As Integer
        Public parkingPointGroup As Integer
        Public isCrossingPoint As Boolean
    End Structure

    Public Structure ItemCountVec
        Public First As Integer
        Public Count As Integer
    End Structure

    Public Structure RocketClassDataType
        Public weaponId As Short
        Public nweaponId As Short
        Public weaponCount As Short
    End Structure

    Public Structure SimWeaponDataType
        Public flags As Integer
        Public cd As Single
        Public weight As Single
        Public area As Single
        Public xEjection As Single
        Public yEjection As Single
        Public zEjection As Single
        Public mnemonic() As Char ' 8
        Public weaponClass As Integer
        Public domain As Integer
        Public weaponType As Integer
        Public dataIdx As Integer
    End Structure

    Public Structure SquadronStoresDataType
        Public Stores() As Byte ' CampLib.MAXIMUM_WEAPTYPES, or MAXIMUM_WEAPTYPES_NEW in newer XML
        Public flags() As Byte ' XML only
        Public infiniteAG As Byte
        Public infiniteAA As Byte
        Public infiniteGun As Byte
    End Structure

    Public Structure WeaponListDataType
        Public Name() As Char ' 16
        Public WeaponID() As Short ' CampLib.MAX_WEAPONS_IN_LIST
        Public Quantity() As Byte ' CampLib.MAX_WEAPONS_IN_LIST
    End Structure

    Public Structure WeaponClassDataType
        Public Index As Short
        Public Strength As UShort
        Public DamageType As UShort
        Public Range As Short
        Public Flags As UShort
        Public Name() As Char ' 18
        ''' <summary>
        ''' This array is indexed by MoveType 0 to 7, like FeatureClassDataType.Detection.
        ''' </summary>
        Public HitChance() As Byte ' 8, by MoveType
        Public FireRate As Byte
        Public Rariety As Byte
        Public GuidanceFlags As UShort
        Public Collective As Byte
        Public BulletTTL As Byte
        Public BulletVelocity As Short
        Public BulletBits As Short
        Public BulletRoundsPerSec As Byte
        Public BulletDispersion As Byte
        Public SimDataIdx As Short
        Public Weight As UShort
        Public DragIndex As Short
        Public BlastRadius As UShort
        Public RadarType As Short
        Public Rackgroup As Short
        Public MaxAlt As Byte
        Public MinAlt As Byte
        ' These share the bytes of Strength (FuelCapacity, NumChaffs, EcmStrength) and BlastRadius (numFlares).
        Public FuelCapacity As UShort
        Public NumChaffs As UShort
        Public EcmStrength As UShort
        Public numFlares As UShort
    End Structure
#End Region

#Region "Model header (.hdr and parent.dat)"
    Public Structure HdrColor
        Public Red As Single
        Public Green As Single
        Public Blue As Single
        Public Alpha As Single
    End Structure

    ''' <summary>
    ''' fileOffset and fileSize are 8-byte Longs here, while HdrLod holds its offset and size as
    ''' 4-byte UIntegers.
    ''' </summary>
    Public Structure HdrTexture
        Public fileOffset As Long
        Public fileSize As Long
        Public palID As Short
        Public refCount As Short
    End Structure

    Public Structure HdrLod
        Public fileoffset As UInteger
        Public filesize As UInteger
    End Structure

    Public Structure HdrPoint
        Public X As Single
        Public Y As Single
        Public Z As Single
    End Structure

    Public Structure HdrParentLod
        Public Nr As Integer
        Public MaxRange As Single
    End Structure

    Public Structure HdrParent
        Public radius As Single
        Public minX As Single
        Public maxX As Single
        Public minY As Single
        Public maxY As Single
        Public minZ As Single
        Public maxZ As Single
        Public RadarSign As Single
        Public IRSign As Single
        Public nTextureSets As Short
        Public nDynamicCoords As Short
        ''' <summary>
        ''' These counts are single bytes (0 to 255), while nTextureSets and nDynamicCoords are
        ''' Shorts.
        ''' </summary>
        Public nLODs As Byte
        Public nSwitches As Byte
        Public nDOFs As Byte
        Public nSlots As Byte
        Public Unused As Integer
        Public Slot() As HdrPoint
        Public Dymanic() As HdrPoint
        Public Lods() As HdrParentLod
    End Structure

    ''' <summary>
    ''' HDR is a Class, unlike the structures above, so assigning an HDR variable shares one object
    ''' rather than copying its fields.
    ''' </summary>
    Public Class HDR
        Public Version As UInteger
        Public nColors As Integer
        Public NoDarkColors As Integer
        Public Colors() As HdrColor
        Public Textures() As HdrTexture
        Public Lods() As HdrLod
        Public Parents() As HdrParent
    End Class
#End Region

#Region "Enums"
    Public Enum FortressType
        ''' <summary>
        ''' The values are set explicitly, 0 to 6, so reordering the members does not change them.
        ''' </summary>
        FORT_UNKNOWN = 0
        FORT_FEATURE = 1
        FORT_SFX = 2
        FORT_OBJECTIVE = 3
        FORT_UNIT = 4
        FORT_VEHICLE = 5
        FORT_WEAPON = 6
    End Enum

    Public Enum WpnDomain_Type
        ''' <summary>
        ''' Only the first value is explicit. The rest follow by position: WPN_AIR 1, WPN_GROUND 2
        ''' and WPN_AIR_AND_GROUND 3.
        ''' </summary>
        WPN_NO_DOMAIN = 0
        WPN_AIR
        WPN_GROUND
        WPN_AIR_AND_GROUND
    End Enum

    ''' <summary>The names become the Det_ and Hit_ XML element names of the .fcd and .wcd tables.</summary>
    Public Enum MoveType
        ''' <summary>
        ''' There are eight values, 0 to 7, matching the eight-entry Detection and HitChance arrays.
        ''' </summary>
        NoMove = 0
        Foot
        Wheeled
        Tracked
        LowAir
        Air
        Naval
        Rail
    End Enum

    ''' <summary>Names 1 to 10 become the Dam_ XML element names (without "Dam") of the .fcd table.</summary>
    Public Enum DamageDataType
        NoDamage = 0
        ''' <summary>
        ''' These members are numbered by position, 1 to 10.
        ''' </summary>
        PenetrationDam
        HighExplosiveDam
        HeaveDam
        IncendairyDam
        ProximityDam
        KineticDam
        HydrostaticDam
        ChemicalDam
        NuclearDam
        OtherDam
    End Enum

    Public Enum PointTypes
        ''' <summary>
        ''' Values are numbered by position from RWYBEG 0 to RAMPPT 14, so inserting a member shifts
        ''' every later value.
        ''' </summary>
        RWYBEG = 0
        RWYEND
        TWYTUM
        TWYLIP
        GATE
        RAMP
        MAINTENENCE
        DRIVEPOINT
        PARKING
        BALL
        WIRE_POINT
        FIRST_CATAPULT
        SECOND_CATAPULT
        FRIED_BAY
        RAMPPT
    End Enum

    Public Enum PointListTypes
        ''' <summary>
        ''' Values are numbered by position from LANDING_GEAR 0 to ARRIVAL_GATE 4.
        ''' </summary>
        LANDING_GEAR = 0
        DEBRIS
        CATAPULT
        WIRE
        ARRIVAL_GATE
    End Enum

    ''' <summary>
    ''' Named as AmisString spells the newer codes, so AmisInteger finds them: 41 is AMIS_RELOCATE
    ''' and 50 AMIS_OTHER. For the older range (0 to 41) an unmatched AMIS_OTHER falls to 41.
    ''' </summary>
    Public Enum MissionTypeEnum
        ''' <summary>
        ''' Values follow position: AMIS_BARCAP1 is 1, AMIS_CAS 22, AMIS_TANKER 28 and AMIS_TRAINING
        ''' 40.
        ''' </summary>
        AMIS_NONE = 0
        AMIS_BARCAP1
        AMIS_BARCAP2
        AMIS_HAVCAP
        AMIS_TARCAP
        AMIS_RESCORT
        AMIS_AMBUSHCAP
        AMIS_SWEEP
        AMIS_ALERT
        AMIS_INTERCEPT
        AMIS_ESCORT
        AMIS_SEADSTRIKE
        AMIS_SEADESCORT
        AMIS_OCASTRIKE
        AMIS_INTSTRIKE
        AMIS_STRIKE
        AMIS_DEEPSTRIKE
        AMIS_STSTRIKE
        AMIS_STRATBOMB
        AMIS_FAC
        AMIS_ONCALLCAS
        AMIS_PRPLANCAS
        AMIS_CAS
        AMIS_SAD
        AMIS_INT
        AMIS_BAI
        AMIS_AWACS
        AMIS_JSTAR
        AMIS_TANKER
        AMIS_RECON
        AMIS_BDA
        AMIS_ECM
        AMIS_AIRCAV
        AMIS_AIRLIFT
        AMIS_SAR
        AMIS_ASW
        AMIS_ASHIP
        AMIS_PATROL
        AMIS_RECONPATROL
        AMIS_ABORT
        AMIS_TRAINING
        ''' <summary>
        ''' AMIS_RELOCATE is 41 by position, the top of the older 0 to 41 range.
        ''' </summary>
        AMIS_RELOCATE
        ''' <summary>
        ''' The eight dummy members fill 42 to 49 so that AMIS_OTHER lands on 50. Removing or
        ''' inserting one moves AMIS_OTHER.
        ''' </summary>
        AMIS_DUMMY_02
        AMIS_DUMMY_03
        AMIS_DUMMY_04
        AMIS_DUMMY_05
        AMIS_DUMMY_06
        AMIS_DUMMY_07
        AMIS_DUMMY_08
        AMIS_DUMMY_09
        AMIS_OTHER
    End Enum
#End Region

End Class
