''' <summary>
''' Holds campaign constants and a set of helpers that turn the numeric codes in campaign data into
''' display text and back. Most helpers come in pairs: a ...ToString or ...String function maps a
''' code to a name through Select Case, and an ...Integer function maps the name back. The pairs are
''' not full inverses, because unknown codes fall back to digits, empty text or -1, and several
''' names share one code. A second group converts campaign time, a UInt32 count of milliseconds,
''' into day and clock text and parses such text back, scaled by the Campaign* unit fields. The
''' remaining helpers read flag bits, give ordinal suffixes and compute grid distance and compass
''' bearing. All members are instance members whose only state is the public fields, so every call
''' needs an instance, and changing a field such as CampaignHours on that instance changes the
''' results of the time helpers that read it.
''' </summary>
Public Class CampLib
    ''' <summary>
    ''' Campaign time counts milliseconds, so these four fields are the length in milliseconds of a
    ''' second, a minute, an hour and a day. Each is the one before times 60, except the day, which
    ''' is 24 hours: 24 × 3,600,000 = 86,400,000. The time formatters below divide by CampaignHours
    ''' but use 60000 and 1000 as literals. The parsers multiply by all four fields.
    ''' </summary>
    Public CampaignSeconds As Integer = 1000
    Public CampaignMinutes As Integer = 60000
    Public CampaignHours As Integer = 3600000
    Public CampaignDay As Integer = 86400000
    Public TOD_SUNUP As Integer = 300
    Public TOD_SUNDOWN As Integer = 1260
    Public TOD_NIGHT As Integer = 1
    Public TOD_DAWNDUSK As Integer = 2
    Public TOD_DAY As Integer = 3
    ''' <summary>
    ''' &amp;HFFFFFFFFL is a Long literal, so the value is 4,294,967,295, the largest value a UInt32
    ''' time can hold; without the L suffix the same hex digits would be the Integer -1.
    ''' </summary>
    Public INFINITE_TIME As Long = &HFFFFFFFFL
    Public VEHICLES_PER_UNIT As Integer = 16
    Public FEATURES_PER_OBJ As Integer = 32
    Public MAXIMUM_ROLES As Integer = 16
    Public MAXIMUM_OBJTYPES As Integer = 32
    ''' <summary>
    ''' &amp;H258 is 600 in decimal; the next field holds a separate limit of 1000.
    ''' </summary>
    Public MAXIMUM_WEAPTYPES As Integer = &H258
    Public MAXIMUM_WEAPTYPES_NEW As Integer = 1000
    Public MAX_UNIT_CHILDREN As Integer = 5
    Public MAX_FEAT_DEPEND As Integer = 10
    Public MAX_FEAT_DEPEND_LEGACY As Integer = 5

    Public MAX_NUMBER_OF_OBJECTIVES As Integer = 8000  'for F4
    Public MAX_NUMBER_OF_UNITS As Integer = 4000       'for F4
    Public MAX_NUMBER_OF_VOLITILE_UNITS As Integer = 16000 'for F4
    ''' <summary>
    ''' Field initializers run in declaration order, so this sum sees the three counts above already
    ''' set: 8000 + 4000 + 16000 = 28000. It is computed once, when the instance is built, so
    ''' assigning one of those counts later leaves this total unchanged.
    ''' </summary>
    Public MAX_CAMP_ENTITIES As Integer = MAX_NUMBER_OF_OBJECTIVES + MAX_NUMBER_OF_UNITS + MAX_NUMBER_OF_VOLITILE_UNITS
    Public MONOMODE_OFF As Integer = 0
    Public MONOMODE_TEXT As Integer = 1
    Public MONOMODE_MAP As Integer = 2
    Public HARDPOINT_MAX As Integer = 16
    Public MAX_WEAPONS_IN_LIST As Integer = 64
    ''' <summary>
    ''' Degrees per radian (180 / π ≈ 57.29578); DTR on the next line is its reciprocal, so
    ''' multiplying a value by RTD and then DTR returns it up to Single rounding.
    ''' </summary>
    Public RTD As Single = 57.29578F
    Public DTR As Single = 0.01745329F
    Public VIS_RANGE As Single = 50000.0F
    ''' <summary>
    ''' &amp;H7FFF is the Integer 32767, widened here to Single.
    ''' </summary>
    Public BIGGEST_RANDOM_NUMBER As Single = &H7FFF
    ''' <summary>
    ''' The ! suffix types the literal as Single, so the constant keeps only about seven significant
    ''' digits.
    ''' </summary>
    Public BOLTZ As Single = 0.0000000000000000000000138!

    Public PI As Single = 3.1415927F
    Public HALF_PI As Single = 1.5707964F
    Public FOUR_PI_CUBED As Single = 1984.402F
    Public FT_TO_METERS As Single = 0.30488F
    Public FEET_PER_KM As Single = 3279.98F
    Public FEET_PER_METER As Single = 3.27998F
    Public METERS_TO_FT As Single = 3.28084F
    Public FT_TO_NM As Single = 0.0001646F
    Public FT_TO_KM As Single = 0.0003048F
    Public NM_TO_FT As Single = 6076.211F
    ''' <summary>
    ''' Copies FEET_PER_KM's value when the instance is built; it is a separate field, so assigning
    ''' FEET_PER_KM afterwards leaves KM_TO_FT at 3279.98.
    ''' </summary>
    Public KM_TO_FT As Single = FEET_PER_KM
    ''' <summary>
    ''' NM_TO_KM × KM_TO_NM = 1.8522474 × 0.5398847 ≈ 1.0000, so each is the reciprocal of the other
    ''' to Single precision.
    ''' </summary>
    Public NM_TO_KM As Single = 1.8522474F
    Public KM_TO_NM As Single = 0.5398847F
    Public FIVE_G_TURN_RATE As Single = 15.9F

    Public LIGHTSPEED As Single = 983319232.0F

    Public TASL As Single = 518.7F
    Public PASL As Single = 2116.22F
    Public RHOASL As Single = 0.0023769F
    Public AASL As Single = 1116.44F
    Public AASLK As Single = 661.48F

    Public GRAVITY As Single = 32.177F
    ''' <summary>
    ''' FTPSEC_TO_KNOTS × KNOTS_TO_FTPSEC = 0.592474 × 1.687836 ≈ 1.0000, a matched pair of
    ''' reciprocals.
    ''' </summary>
    Public FTPSEC_TO_KNOTS As Single = 0.592474F
    Public KNOTS_TO_FTPSEC As Single = 1.687836F

    'UNIT CONVERSION CONSTANTS
    Public MILS_TO_DEGREES As Single = 0.057296F
    Public DTMR As Single = 17.45F
    Public MRTD As Single = 0.057296F
    Public RTMR As Single = 1000.0F
    Public MRTR As Single = 0.001F
    Public KPH_TO_FPS As Single = 0.9111053F
    Public EARTH_RADIUS_NM As Single = 3443.9224F                                            'nautical miles
    Public EARTH_RADIUS_FT As Single = 20925700.0F   'feet
    Public NM_PER_MINUTE As Single = 1.00018F
    Public MINUTE_PER_NM As Single = 0.9982F
    Public FT_PER_MINUTE As Single = 6087.0312F
    Public MINUTE_PER_FT As Single = 0.000164283F
    ''' <summary>
    ''' Evaluated at construction from FT_PER_MINUTE: 6087.0312 × 60 ≈ 365,221.9 feet per degree.
    ''' </summary>
    Public FT_PER_DEGREE As Single = FT_PER_MINUTE * 60.0F
    Public DEG_TO_MIN As Single = 60.0F
    Public MIN_TO_DEG As Single = 0.01666666F
    ''' <summary>
    ''' MIN_TO_SEC and SEC_TO_MIN reuse the degree-to-minute factors because both steps are a factor
    ''' of 60: a minute has 60 seconds just as a degree has 60 minutes.
    ''' </summary>
    Public MIN_TO_SEC As Single = DEG_TO_MIN
    Public SEC_TO_MIN As Single = MIN_TO_DEG
    ''' <summary>
    ''' 3600 = 60 × 60, and SEC_TO_DEG on the next line is 1 / 3600.
    ''' </summary>
    Public DEG_TO_SEC As Single = 3600.0F
    Public SEC_TO_DEG As Single = 0.00027777778F
    Public SEC_TO_MSEC As Single = 1000.0F
    Public MSEC_TO_SEC As Single = 0.001F

    ' converts Enum in Value to String Klasse
    Public Function DomainToString(ByVal Domain As Byte) As String
        Dim valuetext As String = ""
        ' Codes 1 through 7 each have a name; 0 and every code above 7 read "Unknown", which
        ' DomainToInteger does not accept, so those codes do not round-trip.
        Select Case Domain 'Enum DOMAIN::
            Case 1 '= ::ABSTRACT,
                valuetext = "Abstract"
            Case 2 ': ::AIR,
                valuetext = "Air"
            Case 3 ': ::LAND,
                valuetext = "Land"
            Case 4 ': ::SEA,
                valuetext = "Sea"
            Case 5 ': ::SPACE,
                valuetext = "Space"
            Case 6 ': ::UNDERGROUND,
                valuetext = "UnderGround"
            Case 7 '= ::UNDERSEA
                valuetext = "UnderSea"
            Case Else
                valuetext = "Unknown"
        End Select
        Return valuetext
    End Function
    ''' <summary>
    ''' Inverse of DomainToString for its seven names, e.g. "Land" gives 3. Select Case on a String
    ''' follows the Option Compare setting, which under the default Binary mode is case-sensitive,
    ''' so "land" falls through to -1 like any unknown or empty text.
    ''' </summary>
    Public Function DomainToInteger(ByVal Domain As String) As Integer
        Dim value As Integer

        Select Case Domain 'Enum DOMAIN::
            Case "Abstract" '= ::ABSTRACT,
                value = 1
            Case "Air" ': ::AIR,
                value = 2
            Case "Land" ': ::LAND,
                value = 3
            Case "Sea" ': ::SEA,
                value = 4
            Case "Space" ': ::SPACE,
                value = 5
            Case "UnderGround" ': ::UNDERGROUND,
                value = 6
            Case "UnderSea" '= ::UNDERSEA
                value = 7
            Case Else
                value = -1
        End Select

        Return value
    End Function
    ' converts Enum in Value to String Klasse
    Public Function ClassToString(ByVal EClass As Byte) As String
        Dim valuetext As String = ""
        ' Codes 0 to 13 each have a name and anything larger reads "Unknown", which ClassToInteger
        ' turns into -1.
        Select Case EClass 'Enum CLASSID::
            Case 0 '= ::CLASS_ABSTRACT,
                valuetext = "Abstract"
            Case 1 ': ::CLASS_ANIMAL,
                valuetext = "Animal"
            Case 2 ': ::CLASS_FEATURE,
                valuetext = "Feature"
            Case 3 ': ::CLASS_MANAGER,
                valuetext = "Manager"
            Case 4 ': ::CLASS_OBJECTIVE,
                valuetext = "Objective"
            Case 5 ': ::CLASS_SFX,
                valuetext = "SFX"
            Case 6 ': ::CLASS_UNIT,
                valuetext = "Unit"
            Case 7 ': ::CLASS_VEHICLE,
                valuetext = "Vehicle"
            Case 8 ': ::CLASS_WEAPON,
                valuetext = "Weapon"
            Case 9 ': ::CLASS_WEATHER,
                valuetext = "Weather"
            Case 10 ': FALCON
                valuetext = "Session"
            Case 11
                valuetext = "Game"
            Case 12
                valuetext = "Group"
            Case 13
                valuetext = "Dialog"
            Case Else
                valuetext = "Unknown"
        End Select
        Return valuetext
    End Function
    ''' <summary>
    ''' Exact inverse of ClassToString for its fourteen names, e.g. "Vehicle" gives 7 and 7 gives
    ''' "Vehicle". A valid result can be 0 (Abstract), so an unknown name is recognised by -1, not
    ''' by zero.
    ''' </summary>
    Public Function ClassToInteger(ByVal EClass As String) As Integer
        Dim value As Integer

        Select Case EClass 'Enum CLASSID::
            Case "Abstract" '= ::CLASS_ABSTRACT,
                value = 0
            Case "Animal" ': ::CLASS_ANIMAL,
                value = 1
            Case "Feature" ': ::CLASS_FEATURE,
                value = 2
            Case "Manager" ': ::CLASS_MANAGER,
                value = 3
            Case "Objective" ': ::CLASS_OBJECTIVE,
                value = 4
            Case "SFX" ': ::CLASS_SFX,
                value = 5
            Case "Unit" ': ::CLASS_UNIT,
                value = 6
            Case "Vehicle" ': ::CLASS_VEHICLE,
                value = 7
            Case "Weapon" ': ::CLASS_WEAPON,
                value = 8
            Case "Weather" ': ::CLASS_WEATHER,
                value = 9
            Case "Session" ': FALCON
                value = 10
            Case "Game"
                value = 11
            Case "Group"
                value = 12
            Case "Dialog"
                value = 13
            Case Else
                value = -1
        End Select

        Return value
    End Function

    ' converts Enum in Value to String Klasse
    Public Function TypeToString(ByVal Domain As Byte, ByVal EClass As Byte, ByVal Type As Byte) As String
        ' The result depends on all three codes: the domain picks a branch, the class picks a
        ' table inside it, and the type indexes that table. An unmatched combination either keeps
        ' this empty string (an inner Select with no Case Else, or a domain above 7) or falls back
        ' to the type number as text, depending on the branch. For example, (2, 7, 9) gives "9"
        ' while (2, 6, 9) gives "".
        Dim valuetext As String = ""
        ' Domain 0 returns "0" whatever the class and type; TypeToInteger likewise returns 0 for
        ' domain 0 whatever the text.
        If Domain = 0 Then
            valuetext = "0"
        ElseIf Domain = 1 Then 'Abstract
            Select Case EClass
                Case 0 'Abstract
                    ' Abstract types 2 and 3 show as their digits, and any other type leaves "".
                    Select Case Type
                        Case 1
                            valuetext = "Flying Eye"
                        Case 2
                            valuetext = "2"
                        Case 3
                            valuetext = "3"
                    End Select
                Case 3 'Manager
                    Select Case Type
                        Case 1 'GTM
                            valuetext = "Team"
                    End Select
                Case 8 'Weapon
                    Select Case Type
                        Case 1
                            valuetext = "Nothing"
                        Case 2
                            valuetext = "MineSweep"
                        Case 3
                            valuetext = "Gun"
                        Case 4
                            valuetext = "Rack"
                        Case 5
                            valuetext = "Launcher"
                    End Select
                ' Classes 9 to 13 give "" here, while Abstract classes with no table, such as 1, 2
                ' or 4, reach Case Else and give the type digits.
                Case 9 To 13
                    '** others
                    valuetext = ""
                Case Else
                    valuetext = CStr(Type)
            End Select
        ElseIf Domain = 2 Then 'Air
            ' In Air, SFX (class 5) and any class without its own Case show the raw type number.
            ' The Manager, Unit and Weather tables have no Case Else, so an unlisted type there
            ' yields "".
            Select Case EClass
                '** Managers
                Case 3
                    Select Case Type
                        Case 1
                            valuetext = "ATM"
                    End Select
                Case 5 'SFX
                    valuetext = CStr(Type)
                    '** Units
                Case 6
                    Select Case Type
                        Case 1 'flights
                            valuetext = "Flight"
                        Case 2 'package
                            valuetext = "Package"
                        Case 3 'squadron
                            valuetext = "Squadron"
                    End Select
                    '** Vehicles
                Case 7
                    ' Air vehicle types 1 to 8 have names, and any other type is shown as its
                    ' digits, e.g. 9 gives "9".
                    Select Case Type
                        Case 1 'airplane
                            valuetext = "Airplane"
                        Case 2 'Bomb
                            valuetext = "Bomb"
                        Case 3 'PodExternal
                            valuetext = "External Pod"
                        Case 4 'tank
                            valuetext = "Fuel Tank"
                        Case 5
                            valuetext = "Helicopter"
                        Case 6
                            valuetext = "Missile"
                        Case 7
                            valuetext = "Recon"
                        Case 8
                            valuetext = "Rocket"
                        Case Else
                            valuetext = Type.ToString
                    End Select
                Case 9 'Weather
                    Select Case Type
                        Case 1 'clouds
                            valuetext = "Cloud"
                    End Select
                Case Else
                    '** others
                    valuetext = Type.ToString
            End Select
        ElseIf Domain = 3 Then 'Land
            Select Case EClass
                '** Abstracts
                Case 0
                    ' Abstract land types 1 and 2 show as digits and 3 as "?". TypeToInteger has
                    ' no table for Land class 0 and returns -1, so these do not map back.
                    Select Case Type
                        Case 1 '= ::CLUSTER,
                            valuetext = "1"
                        Case 2 '= ::PACKAGE,
                            valuetext = "2"
                        Case 3
                            valuetext = "?"
                    End Select
                Case 3 'Manager
                    Select Case Type
                        Case 1 'GTM
                            valuetext = "GTM"
                    End Select
                Case 2 'Feature
                    ' Feature types 1 to 68 form an unbroken list that TypeToInteger mirrors name
                    ' for name, e.g. 11 and "Runway". A type above 68 shows as its digits.
                    Select Case Type
                        Case 1
                            valuetext = "Nothing"
                        Case 2
                            valuetext = "Ctrl Tower"
                        Case 3
                            valuetext = "Barn"
                        Case 4
                            valuetext = "Bunker"
                        Case 5
                            valuetext = "Bush"
                        Case 6
                            valuetext = "Factorys"
                        Case 7
                            valuetext = "Church"
                        Case 8
                            valuetext = "City Hall"
                        Case 9
                            valuetext = "Dock"
                        Case 10
                            valuetext = "Depot"
                        Case 11
                            valuetext = "Runway"
                        Case 12
                            valuetext = "Warehouse"
                        Case 13
                            valuetext = "Helipad"
                        Case 14
                            valuetext = "Fuel Tanks"
                        Case 15
                            valuetext = "Nuke Plant"
                        Case 16
                            valuetext = "Bridges"
                        Case 17
                            valuetext = "Pier"
                        Case 18
                            valuetext = "Power Pole"
                        Case 19
                            valuetext = "Shop"
                        Case 20
                            valuetext = "Power Tower"
                        Case 21
                            valuetext = "Apartment"
                        Case 22
                            valuetext = "House"
                        Case 23
                            valuetext = "Power Plant"
                        Case 24
                            valuetext = "Taxi Sign"
                        Case 25
                            valuetext = "Nav Beacon"
                        Case 26
                            valuetext = "Radar Site"
                        Case 27
                            valuetext = "Craters"
                        Case 28
                            valuetext = "Radars"
                        Case 29
                            valuetext = "Radio Tower"
                        Case 30
                            valuetext = "Taxiway"
                        Case 31
                            valuetext = "Rail Terminals"
                        Case 32
                            valuetext = "Refinery"
                        Case 33
                            valuetext = "SAM"
                        Case 34
                            valuetext = "SHED"
                        Case 35
                            valuetext = "Barraks"
                        Case 36
                            valuetext = "Tree"
                        Case 37
                            valuetext = "Water Tower"
                        Case 38
                            valuetext = "Town Hall"
                        Case 39
                            valuetext = "Terminal"
                        Case 40
                            valuetext = "Shrine"
                        Case 41
                            valuetext = "Park"
                        Case 42
                            valuetext = "Office Block"
                        Case 43
                            valuetext = "TV Station"
                        Case 44
                            valuetext = "Hotel"
                        Case 45
                            valuetext = "Hanger"
                        Case 46
                            valuetext = "Lights"
                        Case 47
                            valuetext = "VASI"
                        Case 48
                            valuetext = "Tank"
                        Case 49
                            valuetext = "Fence"
                        Case 50
                            valuetext = "Parking Lot"
                        Case 51
                            valuetext = "Smoke Stack"
                        Case 52
                            valuetext = "Building"
                        Case 53
                            valuetext = "Cool Tower"
                        Case 54
                            valuetext = "Cont Dome"
                        Case 55
                            valuetext = "Guard House"
                        Case 56
                            valuetext = "Transformer"
                        Case 57
                            valuetext = "Ammo Dump"
                        Case 58
                            valuetext = "Art Site"
                        Case 59
                            valuetext = "Office"
                        Case 60
                            valuetext = "Chem Plant"
                        Case 61
                            valuetext = "Tower"
                        Case 62
                            valuetext = "Hospital"
                        Case 63
                            valuetext = "Shop Block"
                        Case 64
                            valuetext = "Static"
                        Case 65
                            valuetext = "Runway Marker"
                        Case 66
                            valuetext = "Stadium"
                        Case 67
                            valuetext = "Monument"
                        Case 68
                            valuetext = "Arrestor Cable"
                        Case Else
                            valuetext = Type.ToString
                    End Select
                Case 3 'Ground
                    Select Case Type
                        Case 1 'GTM
                            valuetext = "GTM"
                    End Select
                Case 4 'Objective
                    ' Objective types 1 to 31 use display-case names, and a type above 31 leaves
                    ' "". SubTypeToString prints upper-case identifiers keyed on this same type
                    ' code. TypeToInteger also accepts a few alternative spellings for codes 14,
                    ' 15 and 20.
                    Select Case Type '::OBJECTIVE_TYPES
                        Case 1 '::AIRBASE
                            valuetext = "Airbase" '::Airbase
                        Case 2 '::AIRSTRIP
                            valuetext = "AirStrip" '::Airbase
                        Case 3 '::ARMYBASE
                            valuetext = "ArmyBase" '::Airbase
                        Case 4 '::BEACH
                            valuetext = "Beach" '::Objective
                        Case 5 ':= "BORDER"
                            valuetext = "Border"
                        Case 6
                            valuetext = "Bridge"
                        Case 7 ': = "CHEMICAL"
                            valuetext = "Chemical"
                        Case 8 ': ::CITY
                            valuetext = "City" '::Objective
                        Case 9 ':= "COM_CONTROL"
                            valuetext = "Com Control"
                        Case 10 ': ::DEPOT
                            valuetext = "Depot"
                        Case 11 ': ::FACTORY
                            valuetext = "Factory" '::Objective
                        Case 12 ': ::FORT
                            valuetext = "Fort" ':= "FORT"
                        Case 13 ': ::FORTIFICATION
                            valuetext = "Fortification" ':= "FORT"
                        Case 14 ': ::NONE '::HILL_TOP,
                            valuetext = "Scenery" '::Objective
                        Case 15 ': ::INTERSECT
                            valuetext = "Intersection" '::Objective
                        Case 16 ':= "NAV_BEACON"
                            valuetext = "Nav Beacon"
                        Case 17 ':= "NUCLEAR"
                            valuetext = "Nuclear"
                        Case 18 ':= "PASS"
                            valuetext = "Pass"
                        Case 19 ' ::PORT
                            valuetext = "Port" '::Objective
                        Case 20 ': ::POWERPLANT
                            valuetext = "Power Plant" '::Objective
                        Case 21 ':= "RADAR"
                            valuetext = "Radar"
                        Case 22 ':= "RADIO_TOWER"
                            valuetext = "Radio Tower"
                        Case 23 ':= "RAIL_TERMINAL"
                            valuetext = "Rail Terminal"
                        Case 24 ': ::RAILROAD
                            valuetext = "Railroad" '::Objective
                        Case 25 ': ::REFINERY
                            valuetext = "Refinery"
                        Case 26 ': ::ROAD,
                            valuetext = "Road" '::Objective
                        Case 27 ': ::SEA,
                            valuetext = "Sea" '::Objective
                        Case 28 ': ::TOWN
                            valuetext = "Town" '::Objective
                        Case 29 ': ::VILLAGE
                            valuetext = "Village" '::Objective
                        Case 30 ':= "HARTS"
                            valuetext = "Harts"
                        Case 31 ':= "SAM_SITE"
                            valuetext = "SAM Site"
                    End Select
                Case 6 'Unit
                    ' Land units have names only for types 1 and 2; any other type leaves "".
                    Select Case Type
                        Case 1
                            valuetext = "Battalion"
                        Case 2
                            valuetext = "Brigade"
                    End Select
                Case 7 'Vehicle
                    ' Land vehicle types 1 to 4 have names, and higher types show as digits.
                    Select Case Type
                        Case 1
                            valuetext = "Foot"
                        Case 2
                            valuetext = "Towed"
                        Case 3
                            valuetext = "Tracked"
                        Case 4
                            valuetext = "Wheeled"
                        Case Else
                            valuetext = Type.ToString
                    End Select
                Case Else
                    '** others
                    valuetext = Type.ToString
            End Select
        ElseIf Domain = 4 Then 'Sea
            Select Case EClass
                Case 3 'Manager
                    Select Case Type
                        Case 1 'NTM
                            valuetext = "NTM"
                    End Select
                    '** Units
                Case 6
                    Select Case Type
                        Case 1
                            valuetext = "TaskForce"
                    End Select
                    '** Vehicles
                Case 7
                    ' Ship types 1 to 14 have names, and there is no Case Else, so type 15 or
                    ' above gives "" rather than digits.
                    Select Case Type
                        Case 1 'ships LstType
                            valuetext = "Assault"
                        Case 2
                            valuetext = "Boat"
                        Case 3
                            valuetext = "Buoy"
                        Case 4
                            valuetext = "Capital Ship"
                        Case 5
                            valuetext = "Cargo"
                        Case 6
                            valuetext = "Cruiser"
                        Case 7
                            valuetext = "Depth Charge"
                        Case 8
                            valuetext = "Destroyer"
                        Case 9
                            valuetext = "Frigate"
                        Case 10
                            valuetext = "Patrol"
                        Case 11
                            valuetext = "Raft"
                        Case 12
                            valuetext = "Ship"
                        Case 13
                            valuetext = "Tanker"
                        Case 14
                            valuetext = "Torpedo"
                    End Select
                ' Sea classes without a table, e.g. Objective or SFX, show the type digits.
                Case Else
                    '** others
                    valuetext = CStr(Type)
            End Select
        ElseIf Domain = 5 Then 'Space
            ' Space and UnderGround have no tables here, so every class and type in them shows as
            ' the type number.
            valuetext = CStr(Type)

        ElseIf Domain = 6 Then 'UnderGround

            valuetext = CStr(Type)
        ElseIf Domain = 7 Then 'UnderSea

            ' UnderSea has tables for Manager, Unit and Vehicle that each hold only type 1, so any
            ' other type in those classes stays "", and every other class shows digits.
            Select Case EClass
                Case 3 'Manager
                    Select Case Type
                        Case 1 'NTM
                            valuetext = "NTM"
                    End Select
                    '** Unit
                Case 6
                    Select Case Type
                        Case 1 'Wolfpack
                            valuetext = "Wolfpack"
                    End Select
                    'vehicle
                Case 7
                    Select Case Type
                        Case 1 'Submarine
                            valuetext = "Submarine"
                    End Select

                Case Else
                    valuetext = CStr(Type)

            End Select

        End If
        Return valuetext
    End Function

    ''' <summary>
    ''' Reverse of TypeToString: the same domain and class codes choose a table, and the name text
    ''' is looked up in it. Names must match exactly, so the digit strings TypeToString falls back
    ''' to, such as "9", find no case. Every miss, including an unknown domain, leaves this starting
    ''' -1.
    ''' </summary>
    Public Function TypeToInteger(ByVal Domain As Byte, ByVal EClass As Byte, ByVal Type As String) As Integer
        Dim value As Integer = -1

        If Domain = 0 Then
            value = 0
        ElseIf Domain = 1 Then 'abstract
            Select Case EClass
                'abstract
                Case 0
                    Select Case Type
                        Case "Flying Eye"
                            value = 1
                    End Select
                'managers
                Case 3
                    ' The Abstract domain has names only for classes 0, 3 and 8, and each of the
                    ' first two accepts a single name.
                    Select Case Type
                        Case "Team"
                            value = 1
                    End Select
                Case 8 'Weapon
                    Select Case Type
                        Case "Nothing"
                            value = 1
                        Case "MineSweep"
                            value = 2
                        Case "Gun"
                            value = 3
                        Case "Rack"
                            value = 4
                        Case "Launcher"
                            value = 5
                        Case Else
                            value = -1
                    End Select
                Case Else
                    value = -1
            End Select
        ElseIf Domain = 2 Then 'air
            Select Case EClass
                'managers
                Case 3
                    Select Case Type
                        Case "ATM"
                            value = 1
                    End Select
                '** Objectives
                Case 4
                    ' Air has no objective names, so class 4 always returns -1 here.
                    value = -1
                    '** Units
                Case 6
                    Select Case Type
                        Case "Flight"
                            value = 1
                        Case "Package"
                            value = 2
                        Case "Squadron"
                            value = 3
                        Case Else
                            value = -1
                    End Select
                    '** Vehicles
                Case 7
                    ' "Electronics" and "External Pod" both give 3, so TypeToString(2, 7, 3)
                    ' returns "External Pod", not "Electronics".
                    Select Case Type
                        Case "Airplane"
                            value = 1
                        Case "Bomb"
                            value = 2
                        Case "Electronics"
                            value = 3
                        Case "External Pod"
                            value = 3
                        Case "Fuel Tank"
                            value = 4
                        Case "Helicopter"
                            value = 5
                        Case "Missile"
                            value = 6
                        Case "Recon"
                            value = 7
                        Case "Rocket"
                            value = 8
                        Case Else
                            value = -1
                    End Select
                Case 9 'Weather
                    Select Case Type
                        Case "Cloud"
                            value = 1
                    End Select
                Case Else
                    value = -1
            End Select
        ElseIf Domain = 3 Then 'land
            Select Case EClass
                Case 2 'Feature
                    Select Case Type
                        Case "Nothing"
                            value = 1
                        Case "Ctrl Tower"
                            value = 2
                        Case "Barn"
                            value = 3
                        Case "Bunker"
                            value = 4
                        Case "Bush"
                            value = 5
                        Case "Factorys"
                            value = 6
                        Case "Church"
                            value = 7
                        Case "City Hall"
                            value = 8
                        Case "Dock"
                            value = 9
                        Case "Depot"
                            value = 10
                        Case "Runway"
                            value = 11
                        Case "Warehouse"
                            value = 12
                        Case "Helipad"
                            value = 13
                        Case "Fuel Tanks"
                            value = 14
                        Case "Nuke Plant"
                            value = 15
                        Case "Bridges"
                            value = 16
                        Case "Pier"
                            value = 17
                        Case "Power Pole"
                            value = 18
                        Case "Shop"
                            value = 19
                        Case "Power Tower"
                            value = 20
                        Case "Apartment"
                            value = 21
                        Case "House"
                            value = 22
                        Case "Power Plant"
                            value = 23
                        Case "Taxi Sign"
                            value = 24
                        Case "Nav Beacon"
                            value = 25
                        Case "Radar Site"
                            value = 26
                        Case "Craters"
                            value = 27
                        Case "Radars"
                            value = 28
                        Case "Radio Tower"
                            value = 29
                        Case "Taxiway"
                            value = 30
                        Case "Rail Terminals"
                            value = 31
                        Case "Refinery"
                            value = 32
                        Case "SAM"
                            value = 33
                        Case "SHED"
                            value = 34
                        Case "Barraks"
                            value = 35
                        Case "Tree"
                            value = 36
                        Case "Water Tower"
                            value = 37
                        Case "Town Hall"
                            value = 38
                        ' "Air Terminal" and "Terminal" both map to 39; TypeToString returns
                        ' "Terminal" for 39.
                        Case "Air Terminal"
                            value = 39
                        Case "Terminal"
                            value = 39
                        Case "Shrine"
                            value = 40
                        Case "Park"
                            value = 41
                        Case "Office Block"
                            value = 42
                        Case "TV Station"
                            value = 43
                        Case "Hotel"
                            value = 44
                        Case "Hanger"
                            value = 45
                        Case "Lights"
                            value = 46
                        Case "VASI"
                            value = 47
                        Case "Tank"
                            value = 48
                        Case "Fence"
                            value = 49
                        Case "Parking Lot"
                            value = 50
                        Case "Smoke Stack"
                            value = 51
                        Case "Building"
                            value = 52
                        Case "Cool Tower"
                            value = 53
                        Case "Cont Dome"
                            value = 54
                        Case "Guard House"
                            value = 55
                        Case "Transformer"
                            value = 56
                        Case "Ammo Dump"
                            value = 57
                        Case "Art Site"
                            value = 58
                        Case "Office"
                            value = 59
                        Case "Chem Plant"
                            value = 60
                        Case "Tower"
                            value = 61
                        Case "Hospital"
                            value = 62
                        Case "Shop Block"
                            value = 63
                        Case "Static"
                            value = 64
                        Case "Runway Marker"
                            value = 65
                        Case "Stadium"
                            value = 66
                        Case "Monument"
                            value = 67
                        Case "Arrestor Cable"
                            value = 68
                        Case Else
                            value = -1
                    End Select
                Case 3 'Ground
                    ' Land class 3 accepts only "GTM"; any other text leaves -1.
                    If Type = "GTM" Then
                        value = 1
                    End If
                Case 4 'Objective
                    Select Case Type '::OBJECTIVE_TYPES
                        Case "Airbase" '::Airbase
                            value = 1
                        Case "AirStrip" '::Airbase
                            value = 2
                        Case "ArmyBase" '::Airbase
                            value = 3
                        Case "Beach" '::Objective
                            value = 4
                        Case "Border" ':= "BORDER"
                            value = 5
                        Case "Bridge"
                            value = 6
                        Case "Chemical" ': = "CHEMICAL"
                            value = 7
                        Case "City" '  ::CITY
                            value = 8
                        Case "Com Control" ':= "COM_CONTROL"
                            value = 9
                        Case "Depot" '  ::DEPOT
                            value = 10
                        Case "Factory" ':::FACTORY
                            value = 11
                        Case "Fort" ': ::FORT
                            value = 12
                        Case "Fortification" ': ::FORTIFICATION
                            value = 13
                        ' "Hill Top" and "Scenery" both give 14, "Intersect" and "Intersection"
                        ' give 15, and "Power Plant" and "PowerPlant" give 20. TypeToString
                        ' produces only "Scenery", "Intersection" and "Power Plant" for these
                        ' codes.
                        Case "Hill Top" '::HILL_TOP
                            value = 14
                        Case "Scenery" ': ::NONE
                            value = 14
                        Case "Intersect" ': ::INTERSECT
                            value = 15
                        Case "Intersection"
                            value = 15
                        Case "Nav Beacon" ':= "NAV_BEACON"
                            value = 16
                        Case "Nuclear" ':= "NUCLEAR"
                            value = 17
                        Case "Pass" ':= "PASS"
                            value = 18
                        Case "Port" '::PORT
                            value = 19
                        Case "Power Plant" ': ::POWERPLANT
                            value = 20
                        Case "PowerPlant"
                            value = 20
                        Case "Radar" ':= "RADAR"
                            value = 21
                        Case "Radio Tower" ':= "RADIO_TOWER"
                            value = 22
                        Case "Rail Terminal" ':= "RAIL_TERMINAL"
                            value = 23
                        Case "Railroad" ': ::RAILROAD
                            value = 24
                        Case "Refinery" ': ::REFINERY
                            value = 25
                        Case "Road" ': ::ROAD,
                            value = 26
                        Case "Sea" ': ::SEA,
                            value = 27
                        Case "Town" ': ::TOWN
                            value = 28
                        Case "Village" ': ::VILLAGE
                            value = 29
                        Case "Harts" ':= "HARTS"
                            value = 30
                        Case "SAM Site" ':= "SAM_SITE"
                            value = 31
                        Case Else
                            value = -1
                    End Select
                Case 6 'Unit
                    Select Case Type
                        Case "Battalion"
                            value = 1
                        Case "Brigade"
                            value = 2
                        Case Else
                            value = -1
                    End Select
                Case 7 'Vehicle
                    Select Case Type
                        Case "Foot"
                            value = 1
                        Case "Towed"
                            value = 2
                        Case "Tracked"
                            value = 3
                        Case "Wheeled"
                            value = 4
                        Case Else
                            value = -1
                    End Select
                Case Else
                    value = -1
            End Select
        ElseIf Domain = 4 Then 'sea
            Select Case EClass
                Case 3 'managers
                    ' Sea class 3 accepts only "NTM", the same name UnderSea uses.
                    If Type = "NTM" Then
                        value = 1
                    End If
                    '** Units
                Case 6
                    Select Case Type
                        Case "TaskForce"
                            value = 1
                        Case Else
                            value = -1
                    End Select
                Case 7 'Vehicle
                    Select Case Type 'ships LstType
                        Case "Assault"
                            value = 1
                        Case "Boat"
                            value = 2
                        Case "Buoy"
                            value = 3
                        Case "Capital Ship"
                            value = 4
                        Case "Cargo"
                            value = 5
                        Case "Cruiser"
                            value = 6
                        Case "Depth Charge"
                            value = 7
                        Case "Destroyer"
                            value = 8
                        Case "Frigate"
                            value = 9
                        Case "Patrol"
                            value = 10
                        Case "Raft"
                            value = 11
                        Case "Ship"
                            value = 12
                        Case "Tanker"
                            value = 13
                        Case "Torpedo"
                            value = 14
                        Case Else
                            value = -1
                    End Select
                Case Else
                    value = -1
            End Select

        ElseIf Domain = 5 Then 'space
            ' Space has a single entry, Unit type "Flying_Eye" written with an underscore.
            ' TypeToString shows Space types only as numbers.
            Select Case EClass
                Case 6 'Unit
                    Select Case Type
                        Case "Flying_Eye"
                            value = 1
                        Case Else
                            value = -1
                    End Select

                Case Else
                    value = -1

            End Select

        ElseIf Domain = 6 Then 'underground
            ' UnderGround has no names, so every text gives -1.
            value = -1
        ElseIf Domain = 7 Then 'undersea
            ' UnderSea accepts "NTM" for class 3, "Wolfpack" for class 6 and "Submarine" for class
            ' 7, each as type 1.
            Select Case EClass
                Case 3 'managers
                    If Type = "NTM" Then
                        value = 1
                    End If
                    '** Units
                Case 6
                    Select Case Type
                        Case "Wolfpack"
                            value = 1
                        Case Else
                            value = -1
                    End Select
                    '** Vehicles
                Case 7
                    Select Case Type
                        Case "Submarine"
                            value = 1
                        Case Else
                            value = -1
                    End Select
                Case Else
                    value = -1
            End Select
        End If

        Return value
    End Function

    ' converts Enum in Value to String Klasse
    Public Function SubTypeToString(ByVal Domain As Integer, ByVal eClass As Integer, ByVal Type As Integer, ByVal SubType As Integer) As String
        ' Assigning the Integer SubType to a String stores its digits, so any combination with no
        ' table entry returns the subtype as text, e.g. (2, 7, 2, 5), an air Bomb, gives "5". The
        ' parameters are Integer, unlike TypeToString's Bytes, so negative or large values also
        ' fall through to this default.
        Dim valuetext As String = SubType
        If Domain = 1 Then 'Abstract
            Select Case eClass
                ' The Case lists with no body name the classes that have no subtype table, so they
                ' keep the digit default. A class missing from a list behaves the same way,
                ' because there is no Case Else.
                Case 0, 1, 13, 2, 11, 12, 3, 4, 10, 5, 6, 7
                Case 8 'Weapon
                    ' Only two weapon pairs have names: type 2 with subtype 1 and type 3 with
                    ' subtype 4; every other weapon keeps the digits.
                    Select Case Type
                        Case 2
                            If SubType = 1 Then
                                valuetext = "MINESWPBLADE"
                            End If
                        Case 3
                            If SubType = 4 Then
                                valuetext = "GUN"
                            End If
                        Case 5
                    End Select
                Case 9 'Weather
            End Select
        ElseIf Domain = 2 Then 'Air
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12
                Case 3 'Manager
                Case 4 'Objective
                Case 10 'Session
                Case 5 'SFX
                Case 6 'Unit
                    Select Case Type
                        Case 1 'Flight
                            ' Flights (type 1) and squadrons (type 3) share the same sixteen role
                            ' names for subtypes 1 to 16. For example, both (2, 6, 1, 8) and (2,
                            ' 6, 3, 8) give "UNIT FIGHTER", while a package (type 2) keeps the
                            ' digits.
                            Select Case SubType
                                Case 1
                                    valuetext = "UNIT AIR TRANSPORT"
                                Case 2
                                    valuetext = "UNIT ASW"
                                Case 3
                                    valuetext = "UNIT ATTACK"
                                Case 4
                                    valuetext = "UNIT ATTACK HELO"
                                Case 5
                                    valuetext = "UNIT AWACS"
                                Case 6
                                    valuetext = "UNIT BOMBER"
                                Case 7
                                    valuetext = "UNIT ECM"
                                Case 8
                                    valuetext = "UNIT FIGHTER"
                                Case 9
                                    valuetext = "UNIT FIGHTER BOMBER"
                                Case 10
                                    valuetext = "UNIT JSTAR"
                                Case 11
                                    valuetext = "UNIT RECON"
                                Case 12
                                    valuetext = "UNIT RECON HELO"
                                Case 13
                                    valuetext = "UNIT TANKER"
                                Case 14
                                    valuetext = "UNIT TRANSPORT HELO"
                                Case 15
                                    valuetext = "UNIT ELINT"
                                Case 16
                                    valuetext = "UNIT ABCCC"
                            End Select
                        Case 2 'Package
                        Case 3 'Squadron
                            Select Case SubType
                                Case 1
                                    valuetext = "UNIT AIR TRANSPORT"
                                Case 2
                                    valuetext = "UNIT ASW"
                                Case 3
                                    valuetext = "UNIT ATTACK"
                                Case 4
                                    valuetext = "UNIT ATTACK HELO"
                                Case 5
                                    valuetext = "UNIT AWACS"
                                Case 6
                                    valuetext = "UNIT BOMBER"
                                Case 7
                                    valuetext = "UNIT ECM"
                                Case 8
                                    valuetext = "UNIT FIGHTER"
                                Case 9
                                    valuetext = "UNIT FIGHTER BOMBER"
                                Case 10
                                    valuetext = "UNIT JSTAR"
                                Case 11
                                    valuetext = "UNIT RECON"
                                Case 12
                                    valuetext = "UNIT RECON HELO"
                                Case 13
                                    valuetext = "UNIT TANKER"
                                Case 14
                                    valuetext = "UNIT TRANSPORT HELO"
                                Case 15
                                    valuetext = "UNIT ELINT"
                                Case 16
                                    valuetext = "UNIT ABCCC"
                            End Select
                    End Select
                Case 7 'Vehicle
                    Select Case Type
                        Case 1 'Airplane
                            ' Airplane subtypes 1 to 14 have names; others keep the digits.
                            Select Case SubType
                                Case 1
                                    valuetext = "AIR ASW"
                                Case 2
                                    valuetext = "AIR ATTACK"
                                Case 3
                                    valuetext = "AIR AWACS"
                                Case 4
                                    valuetext = "AIR BOMBER"
                                Case 5
                                    valuetext = "AIR ECM"
                                Case 6
                                    valuetext = "AIR FIGHTER"
                                Case 7
                                    valuetext = "AIR FIGHTER BOMBER"
                                Case 8
                                    valuetext = "AIR JSTAR"
                                Case 9
                                    valuetext = "AIR RECON"
                                Case 10
                                    valuetext = "AIR TANKER"
                                Case 11
                                    valuetext = "AIR TRANSPORT"
                                Case 12
                                    valuetext = "AIR ELINT"
                                Case 13
                                    valuetext = "AIR ABCCC"
                                Case 14
                                    valuetext = "AIR UAV"
                            End Select
                        Case 2 'Bomb
                        Case 3 'External Pod
                            ' Pod subtypes 1 to 13 have names; others keep the digits.
                            Select Case SubType
                                Case 1
                                    valuetext = "POD ECM"
                                Case 2
                                    valuetext = "POD CM BOTH"
                                Case 3
                                    valuetext = "POD CM FLARE"
                                Case 4
                                    valuetext = "POD CM CHAFF"
                                Case 5
                                    valuetext = "POD TGT"
                                Case 6
                                    valuetext = "POD LD"
                                Case 7
                                    valuetext = "POD FLIR"
                                Case 8
                                    valuetext = "POD NAV"
                                Case 9
                                    valuetext = "POD ACMI"
                                Case 10
                                    valuetext = "POD DATALINK"
                                Case 11
                                    valuetext = "POD ELS"
                                Case 12
                                    valuetext = "POD ELINT"
                                Case 13
                                    valuetext = "POD SMOKE"
                            End Select
                        Case 4 'Fuel Tank
                        Case 5 'Helicopter
                            Select Case SubType
                                Case 1
                                    valuetext = "AIR ATTACK HELO"
                                Case 2
                                    valuetext = "AIR RECON HELO"
                                Case 3
                                    valuetext = "AIR TRANSPORT HELO"
                            End Select
                        Case 6 'Missile
                            ' Missile subtype 4 has no entry, so (2, 7, 6, 4) returns "4".
                            Select Case SubType
                                Case 1
                                    valuetext = "MISSILE AIR AIR"
                                Case 2
                                    valuetext = "MISSILE AIR GROUND"
                                Case 3
                                    valuetext = "MISSILE ANTI SHIP"
                                Case 5
                                    valuetext = "MISSILE SURF AIR"
                                Case 6
                                    valuetext = "MISSILE SURF SURF"
                            End Select
                        Case 7 'Recon
                        Case 8 'Rocket
                    End Select
                Case 8 'Weapon
                Case 9 'Weather
            End Select
        ElseIf Domain = 3 Then 'Land
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12, 3
                Case 4 'Objective
                    ' For land objectives the lookup keys on Type, not SubType, so every subtype
                    ' of one objective type gives the same text. Type 23 has no entry and shows
                    ' the subtype digits.
                    Select Case Type
                        Case 1
                            valuetext = "AIRBASE"
                        Case 2
                            valuetext = "AIRSTRIP"
                        Case 3
                            valuetext = "ARMYBASE"
                        Case 4
                            valuetext = "BEACH"
                        Case 5
                            valuetext = "BORDER"
                        Case 6
                            valuetext = "BRIDGE"
                        Case 7
                            valuetext = "CHEMICAL"
                        Case 8
                            valuetext = "CITY"
                        Case 9
                            valuetext = "COM_CONTROL"
                        Case 10
                            valuetext = "DEPOT"
                        Case 11
                            valuetext = "FACTORY"
                        Case 12
                            valuetext = "FORD"
                        Case 13
                            valuetext = "FORTIFICATION"
                        Case 14
                            valuetext = "HILL_TOP"
                        Case 15
                            valuetext = "INTERSECT"
                        Case 16
                            valuetext = "NAV_BEACON"
                        Case 17
                            valuetext = "NUCLEAR"
                        Case 18
                            valuetext = "PASS"
                        Case 19
                            valuetext = "PORT"
                        Case 20
                            valuetext = "POWERPLANT"
                        Case 21
                            valuetext = "RADAR"
                        Case 22
                            valuetext = "RADIO_TOWER"
                        Case 24
                            valuetext = "RAILROAD"
                        Case 25
                            valuetext = "REFINERY"
                        Case 26
                            valuetext = "ROAD"
                        Case 27
                            valuetext = "SEA"
                        Case 28
                            valuetext = "TOWN"
                        Case 29
                            valuetext = "VILLAGE"
                        Case 30
                            valuetext = "HARTS"
                        Case 31
                            valuetext = "SAM_SITE"
                    End Select
                Case 10, 5
                Case 6 'Unit
                    ' Land units key on SubType alone, so the unit's Type code does not change the
                    ' name.
                    Select Case SubType
                        Case 1
                            valuetext = "UNIT AIR DEFENSE"
                        Case 2
                            valuetext = "UNIT AIRMOBILE"
                        Case 2
                            valuetext = "UNIT AIRBORNE"
                        Case 3
                            valuetext = "UNIT ARMOR"
                        Case 4
                            valuetext = "UNIT ARMORED CAV"
                        Case 5
                            valuetext = "UNIT ENGINEER"
                        Case 6
                            valuetext = "UNIT HQ"
                        Case 7
                            valuetext = "UNIT INFANTRY"
                        Case 8
                            valuetext = "UNIT MARINE"
                        Case 9
                            valuetext = "UNIT MECHANIZED"
                        Case 10
                            valuetext = "UNIT ROCKET"
                        Case 11
                            valuetext = "UNIT SP ARTILLERY"
                        Case 12
                            valuetext = "UNIT SS MISSILE"
                        Case 13
                            valuetext = "UNIT SUPPLY"
                        Case 14
                            valuetext = "UNIT TOWED ARTILLERY"
                        Case 15
                            valuetext = "UNIT RESERVE"
                    End Select
                Case 7, 8, 9
            End Select
        ElseIf Domain = 4 Then 'Sea
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12, 3, 4, 10, 5
                Case 6 'Unit
                    ' Sea units also key on SubType alone; subtypes 1 to 13 have names and 14 and
                    ' above keep the digits.
                    Select Case SubType
                        Case 1
                            valuetext = "UNIT AMPHIBIOUS"
                        Case 2
                            valuetext = "UNIT BATTLESHIP"
                        Case 3
                            valuetext = "UNIT CARRIER"
                        Case 4
                            valuetext = "UNIT CRUISER"
                        Case 5
                            valuetext = "UNIT DESTROYER"
                        Case 6
                            valuetext = "UNIT FRIGATE"
                        Case 7
                            valuetext = "UNIT PATROL"
                        Case 8
                            valuetext = "SEA SUPPLY"
                        Case 9
                            valuetext = "UNIT SEA TANKER"
                        Case 10
                            valuetext = "UNIT SEA TRANSPORT"
                        Case 11
                            valuetext = "UNIT SSGN"
                        Case 12
                            valuetext = "UNIT SSN"
                        Case 13
                            valuetext = "UNIT SSBN"
                    End Select
                Case 7 'Vehicle
                    ' Sea vehicles list one or a few subtypes per ship type. Type 3 and any
                    ' unlisted subtype keep the digits, e.g. (4, 7, 8, 1) gives "1".
                    Select Case Type
                        Case 1
                            If SubType = 1 Then
                                valuetext = "AMPHIBIOUS"
                            ElseIf SubType = 2 Then
                                valuetext = "WASP"
                            End If
                        Case 2
                            If SubType = 1 Then
                                valuetext = "MISSILE BOAT"
                            End If
                        Case 4
                            If SubType = 1 Then
                                valuetext = "BATTLESHIP"
                            ElseIf SubType = 2 Then
                                valuetext = "CARRIER"
                            End If
                        Case 5
                            If SubType = 1 Then
                                valuetext = "AMMOSHIP"
                            ElseIf SubType = 2 Then
                                valuetext = "CSHIP1"
                            ElseIf SubType = 3 Then
                                ' Subtypes 3 and 4 of type 5 give a literal "?" instead of the
                                ' digits.
                                valuetext = "?"
                            ElseIf SubType = 4 Then
                                valuetext = "?"
                            ElseIf SubType = 5 Then
                                valuetext = "CSHIP2"
                            ElseIf SubType = 6 Then
                                valuetext = "CSHIP3"
                            ElseIf SubType = 7 Then
                                valuetext = "CSHIP4"
                            End If
                        Case 6
                            If SubType = 1 Then
                                valuetext = "CRUISER"
                            End If
                        Case 7
                            If SubType = 1 Then
                                valuetext = "DEPTHCHARGE"
                            End If
                        Case 8
                            If SubType = 2 Then
                                valuetext = "SPRUANCE"
                            End If
                        Case 9
                            If SubType = 1 Then
                                valuetext = "FRIGATE"
                            End If
                        Case 10
                            If SubType = 1 Then
                                valuetext = "PATROL BOAT"
                            End If
                        Case 11
                            If SubType = 1 Then
                                valuetext = "LIFE_RAFT"
                            End If
                        Case 12
                            If SubType = 2 Then
                                valuetext = "SEA_TRANSPORT"
                            End If
                        Case 13
                            If SubType = 1 Then
                                valuetext = "TANKER"
                            End If
                        Case 14
                            If SubType = 1 Then
                                valuetext = "TORPEDO"
                            End If
                    End Select
                Case 8, 9
            End Select
        ElseIf Domain = 5 Then 'Space
            ' Space, UnderGround and UnderSea list classes with no tables, so every subtype there
            ' is returned as digits.
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12, 3, 4, 10, 5, 6, 7, 8, 9
            End Select
        ElseIf Domain = 6 Then 'UnderGround
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12, 3, 4, 10, 5, 6, 7, 8, 9
            End Select
        ElseIf Domain = 7 Then 'UnderSea
            Select Case eClass
                Case 0, 1, 13, 2, 11, 12, 3, 4, 10, 5, 6, 7, 8
            End Select
        End If
        Return valuetext
    End Function

    ''' <summary>
    ''' Maps a handful of visual type numbers to model names and returns the number itself for any
    ''' other value. With no As clause the declared return type is Object, so callers convert the
    ''' result before using it as text.
    ''' </summary>
    Public Function VisTypeToString(ByVal Nr As Integer)

        Dim valuestring = ""

        Select Case Nr
            Case 105
                valuestring = "DNTRUK1"
            Case 106
                valuestring = "DNTRUK2"
            Case 107
                valuestring = "DTRUCK1"
            Case 108
                valuestring = "DTANK1"

            Case 113
                valuestring = "DLNCHR"

            Case 127
                valuestring = "CRATER2"
            Case 128
                valuestring = "CRATER3"
            Case 129
                valuestring = "CRATER4"

            Case 532
                valuestring = "FOOT_SQUAD"
            Case 556
                valuestring = "GUYDIE"
            Case Else
                valuestring = Nr
        End Select

        Return valuestring

    End Function
    Public Function ModeToInteger(ByVal Value As String) As Integer
        ' The result is assigned through the function name rather than Return. Unknown text,
        ' including "" and lower-case names under the default Binary comparison, gives 0, the same
        ' code as "NORMAL".
        Select Case Value
            Case "NORMAL"   'NORMAL=0,
                ModeToInteger = 0
            Case "CRIMSON"  'CRIMSON,
                ModeToInteger = 1
            Case "SHARK"    'SHARK,
                ModeToInteger = 2
            Case "VIPER"    'VIPER,
                ModeToInteger = 3
            Case "TIGER"    'TIGER,
                ModeToInteger = 4
            Case Else
                ModeToInteger = 0
        End Select
    End Function
    ' converts Enum in Value to String
    Public Function ModeToString(ByVal Value As Byte) As String

        ' Codes above 4 come back as their digits through the implicit Byte-to-String conversion,
        ' e.g. 7 gives "7", which ModeToInteger then reads as 0.
        Select Case Value
            Case 0 '  NORMAL=0,
                ModeToString = "NORMAL"
            Case 1 ' CRIMSON,
                ModeToString = "CRIMSON"
            Case 2 '  SHARK,
                ModeToString = "SHARK"
            Case 3 ' VIPER,
                ModeToString = "VIPER"
            Case 4 ' TIGER,
                ModeToString = "TIGER"
            Case Else
                ModeToString = Value
        End Select
    End Function
    'enum FortressType
    ' * FORT_UNKNOWN = 0,
    ' * FORT_FEATURE = 1,
    ' * FORT_SFX = 2,
    ' * FORT_OBJECTIVE = 3,
    ' * FORT_UNIT = 4,
    ' * FORT_VEHICLE = 5,
    ' * FORT_WEAPON = 6
#Region "FortressType"
    ' converts Enum in Value to String
    Public Function FtypeToString(ByVal Value As Byte) As String
        ' The Byte is compared with the F4Structs.FortressType members. With no Case Else, a value
        ' that matches none of them returns "", while "Unknown" is the name of FORT_UNKNOWN only.
        Dim result As String = ""
        Select Case Value
            Case F4Structs.FortressType.FORT_UNKNOWN
                result = "Unknown"
            Case F4Structs.FortressType.FORT_FEATURE
                result = "Feature"
            Case F4Structs.FortressType.FORT_SFX
                result = "SFX"
            Case F4Structs.FortressType.FORT_OBJECTIVE
                result = "Objective"
            Case F4Structs.FortressType.FORT_UNIT
                result = "Unit"
            Case F4Structs.FortressType.FORT_VEHICLE
                result = "Vehicle"
            Case F4Structs.FortressType.FORT_WEAPON
                result = "Weapon"
        End Select
        Return result
    End Function

#End Region

    'enum WpnDomain_Type
    '	WPN_NO_DOMAIN=0,	//Not a weapon
    '	WPN_AIR,			//Air to Air or Air to Ground
    '	WPN_GROUND,			//Surface to Air or Surface to Ground
    '	WPN_AIR_AND_GROUND
    ' converts Enum in Value to String
    Public Function WpndomainToString(ByVal Value As Byte) As String
        Dim result As String = ""
        ' Unmatched values read "Unknown" here, whereas the weapon class and weapon type helpers
        ' below return "".
        Select Case Value
            Case F4Structs.WpnDomain_Type.WPN_NO_DOMAIN
                result = "Not Weapon"
            Case F4Structs.WpnDomain_Type.WPN_AIR
                result = "Air Weapon"
            Case F4Structs.WpnDomain_Type.WPN_GROUND
                result = "Ground Weapon"
            Case F4Structs.WpnDomain_Type.WPN_AIR_AND_GROUND
                result = "Air/Ground Weapon"
            Case Else
                result = "Unknown"
        End Select
        Return result
    End Function

    'enum WpnClass_Type
    '    wpnClass value
    '    0 Air to Air
    '    1  Rocket
    '    2  Dumb Bomb
    '    3  Gun
    '    4  ECM-POD
    '    5  Drop Tank
    '    6   air to ground weapon
    '    7   Harm missile
    '    8   SAM missile
    '    9   GB U1 (gps)
    '    10   recon pod

    Public Function WpnclassToString(ByVal Value As Byte) As String
        Dim result As String = ""
        ' Codes 0 to 10 have labels; 11 and above return "".
        Select Case Value
            Case 0
                result = "Air to Air"
            Case 1
                result = "Rocket"
            Case 2
                result = "Dumb Bomb"
            Case 3
                result = "Gun"
            Case 4
                result = "ALQ-131"
            Case 5
                result = "Fuel Tank"
            Case 6
                result = "Air to Ground"
            Case 7
                result = "HARM"
            Case 8
                result = "SAM"
            Case 9
                result = "GBU"
            Case 10
                result = "Recon"
        End Select
        Return result
    End Function

    ' converts Enum in Value to String
    Public Function WpntypeToString(ByVal Value As Byte) As String
        Dim result As String = ""
        ' Codes 0 to 17 have labels; any higher Byte returns "".
        Select Case Value
            Case 0
                result = "Gun/Tank"
            Case 1
                result = "IR AAM"
            Case 2
                result = "Radar AAM"
            Case 3
                result = "HARM/AGM"
            Case 4
                result = "Optical"
            Case 5
                result = "Mk82/Anti Sea?"
            Case 6
                result = "Dumb Bomb"
            Case 7
                result = "Laser"
            Case 8
                result = "SAM"
            Case 9
                result = "ALQ131/Rocket"
            Case 10
                result = "Recon Pod"
            Case 11
                result = "GPS"
            Case 12
                result = "WCMD"
            Case 13
                result = "Man in the Loop"
            Case 14
                result = "LGM"
            Case 15
                result = "Harpoon/ASM"
            Case 16
                result = "LJDAM"
            Case 17
                result = "None"
        End Select
        Return result
    End Function

#Region "Enumeration MoveType"
    'moving line = 0,
    'fixed line = 1,
    'point = 2,
    Public Function MoveTypeToString(ByVal Nr As Integer) As String
        ' Enum.GetNames returns member names ordered by their underlying values, so indexing by Nr
        ' gives the member whose value is Nr only while MoveType's values run 0, 1, 2 and so on
        ' without gaps. An Nr outside the array throws IndexOutOfRangeException.
        Return [Enum].GetNames(GetType(F4Structs.MoveType))(Nr)
    End Function
#End Region

    ''' <summary>
    ''' Uses the same positional lookup as MoveTypeToString, so the same contiguous-from-zero rule
    ''' and out-of-range exception apply.
    ''' </summary>
    Public Function DamageDataTypeToString(ByVal Nr As Integer) As String
        'enum IDD_Flags{IDD_REPAIR=0,IDD_DESTROY=1,IDD_REPLACE=2};
        Return [Enum].GetNames(GetType(F4Structs.DamageDataType))(Nr)
    End Function
#Region "Enumeration PointTypes"
    '        RWYBEG = 0,  //10 is the first taxi point -- 50deg added to <x> to
    'locate the main landing point in deck.
    '        RWYEND = 1,
    '        TWYTUM = 2,		//Left side of taxi -- 10ft left of taxi point
    '        TWYLIP = 3,		//Right side of taxi -- 10ft right of taxi point
    '        GATE = 4,		//Plane at stop position
    '        RAMP = 5,		//Anti collision light at stop position
    '        MAINTENENCE = 6,
    '        DRIVEPOINT = 7,	//TaxPoint
    '        PARKING = 8,	//Parking Position
    '        BALL = 9,		//Deck landing point
    '        WIRE_POINT = 10,		//1st wire point
    '        FIRST_CATAPULT = 11,
    '        SECOND_CATAPULT = 12,
    '        FRIED_BAY = 13,		//fried egg bay
    '        RAMPPT	//Max ramp point
    Public Function PointTypesToString(ByVal Nr As Integer) As String
        ' Starts as Nr's digits, so a number past the last enum name is returned as text instead
        ' of throwing, e.g. 99 gives "99". Only the upper bound is checked, so a negative Nr
        ' passes the test and indexing A throws.
        Dim result As String = Nr
        ' The names come sorted by the enum's underlying values, so A(Nr) is the member with value
        ' Nr only while those values have no gaps from zero.
        Dim A() As String = [Enum].GetNames(GetType(F4Structs.PointTypes))
        If Nr < A.Length Then
            result = A(Nr)
        End If
        Return result
    End Function
#End Region

#Region "Enumeration PointListTypes"
    '    LANDING_GEAR = 0
    '    DEBRIS
    '    CATAPULT
    '    WIRE
    '    ARRIVAL_GATE
    Public Function PointListTypesToString(ByVal Nr As Integer) As String
        ' Same bounded lookup as PointTypesToString, here over the PointListTypes names, with the
        ' same digits fallback and the same unguarded negative case.
        Dim result As String = Nr
        Dim A() As String = [Enum].GetNames(GetType(F4Structs.PointListTypes))
        If Nr < A.Length Then
            result = A(Nr)
        End If
        Return result
    End Function
#End Region

    ''Undocfix for Names from Falcon
    Public Function FixName(ByVal uName As String) As String
        Dim tmpname As String = uName
        Dim nulIndex As Integer
        Dim FName As String

        ' Comparing a String to Nothing with = treats Nothing as the empty string, so both a null
        ' name and an empty name return Nothing here; every other input returns a String.
        If uName = Nothing Then
            Return Nothing
        End If

        nulIndex = uName.IndexOf(Chr(0)) 'found, trim at this point
        If nulIndex <> -1 Then
            ' nulIndex is the 0-based index of the NUL and Mid is 1-based, so this keeps exactly the
            ' nulIndex characters in front of it. A NUL in first place gives "".
            tmpname = Mid(uName, 1, nulIndex)
            uName = tmpname
        End If
        ' Trim removes leading and trailing spaces after the cut at the NUL, e.g. "  Alpha" &
        ' Chr(0) & "xx" first becomes "  Alpha" and then "Alpha".
        FName = Trim(tmpname)
        If FName = Nothing Then FName = ""
        Return FName

    End Function

    Public Function ActionString(ByVal Action As Integer) As String
        Dim aString As String

        ' Codes -1 to 30 have labels; any other number is returned as its digits through the
        ' implicit Integer-to-String conversion.
        Select Case Action
            Case -1
                aString = "Precision"
            Case 0
                aString = "Nav"
            Case 1
                aString = "TakeOff"
            Case 2
                aString = "Push"
            Case 3
                aString = "Split"
            Case 4
                aString = "Refuel"
            Case 5
                aString = "Rearm"
            Case 6
                aString = "PickUp"
            Case 7
                aString = "Land"
            Case 8
                aString = "Holding"
            Case 9
                aString = "CASCAP"
            Case 10
                aString = "Escort"
            Case 11
                aString = "Sweep"
            Case 12
                aString = "CAP"
            Case 13
                aString = "Intrcpt" 'ACTION_INTERCEPT "Intrcpt"
            Case 14
                aString = "GNDStrk" 'ACTION_STRIKE_GROUND "GNDStrk"
            Case 15
                aString = "NAVStrk" 'ACTION_STRIKE_NAVAL "NAVStrk"
            Case 16
                aString = "S&D"
            Case 17
                aString = "Strike"
            Case 18
                aString = "Bomb"
            Case 19
                aString = "SEAD"
            Case 20
                aString = "ELINT"
            Case 21
                aString = "RECON"
            Case 22
                aString = "Rescue"
            Case 23
                aString = "ASW"
            Case 24
                aString = "Tanker"
            Case 25
                aString = "Airdrop"
            Case 26
                aString = "JAM"
            Case 27
                ' The labels for 27 to 30 ("Land 2", "B5", "B6", "FAC") have no entry in
                ' ActionInteger and read back as -1.
                aString = "Land 2"
            Case 28
                aString = "B5"
            Case 29
                aString = "B6"
            Case 30
                aString = "FAC"
            Case Else
                aString = Action
        End Select
        Return aString
    End Function

    Public Function ActionInteger(ByVal Action As String) As Integer
        Dim Int As Integer = -1
        ' Accepts every label ActionString gives for -1 to 26, plus alternative spellings that
        ' share a code, e.g. "Assemble" and "Push" give 2 and "CAS" and "Sweep" give 11. Text that
        ' matches nothing keeps the starting -1, the same value as "Precision" and "".
        Select Case Action
            Case ""
                ' The string "-1" becomes the Integer -1 through implicit conversion.
                Int = "-1"
            Case "Precision"
                Int = "-1"
                'ACTION NUMBER = -1
            Case "Nav"
                Int = 0    'Nav = 0,
            Case "TakeOff"
                Int = 1    'TakeOff = 1,
            Case "Assemble"
                Int = 2    'Push = 2,  Assemble
            Case "Push"
                Int = 2    'Push = 2,  Assemble
            Case "Split"
                Int = 3    'Split = 3,
            Case "PostAssmble"
                Int = 3    'Split = 3,
            Case "Refuel"
                Int = 4    'Refuel = 4,
            Case "Rearm"
                Int = 5    'Rearm = 5,
            Case "PickUp"
                Int = 6    'PickUp,
            Case "Land"
                Int = 7    'Land = 7,
            Case "Holding"
                Int = 8    'Holding, Timing
            Case "Timing"
                Int = 8    'Holding, Timing
            Case "CASCAP"
                Int = 9    'CASCP
            Case "Escort"
                Int = 10   'Escort
            Case "CAS", "Sweep"
                Int = 11   'Sweep
            Case "CAP"
                Int = 12   'CAP
            Case "Intercept", "Intrcpt"
                Int = 13   ' ACTION_INTERCEPT "Intrcpt"
            Case "GNDStrike", "GNDStrk"
                Int = 14   ' ACTION_STRIKE_GROUND "GNDStrk"
            Case "NAVStrike", "NAVStrk"
                Int = 15   ' ACTION_STRIKE_NAVAL "NAVStrk"
            Case "SAD", "S&D"
                Int = 16
            Case "Strike"
                Int = 17   ' Strike = 17,
            Case "Bomb"
                Int = 18   ' Bomb = 18,
            Case "SEAD"
                Int = 19
            Case "ELINT"
                Int = 20

            Case "RECON"
                Int = 21

            Case "Rescue"
                Int = 22
            Case "ASW"
                Int = 23
            Case "Tanker"
                Int = 24
            Case "Airdrop"
                Int = 25
            Case "JAM"
                Int = 26
        End Select
        Return Int
    End Function


    ''' <summary>
    ''' With no As clause the function returns Object holding a String. Codes 27 to 29, 31 to 39 and
    ''' anything outside 0 to 50 give "". WpActionInteger reads every name produced here back to its
    ''' code.
    ''' </summary>
    Public Function WpActionString(ByVal Action As Integer)

        Dim aString As String = ""

        Select Case Action
            Case 0
                aString = "NOTHING"
            Case 1
                aString = "TAKEOFF"
            Case 2
                aString = "ASSEMBLE"
            Case 3
                aString = "POSTASSEMBLE"
            Case 4
                aString = "REFUEL"
            Case 5
                aString = "REARM"
            Case 6
                aString = "PICKUP"
            Case 7
                aString = "LAND"
            Case 8
                aString = "HOLDING"
            Case 9
                aString = "CASCP"
            Case 10
                aString = "ESCORT"
            Case 11
                aString = "CA"
            Case 12
                aString = "CAP"
            Case 13
                aString = "INTERCEPT"
            Case 14
                aString = "GNDSTRIKE"
            Case 15
                aString = "NAVSTRIKE"
            Case 16
                aString = "SAD"
            Case 17
                aString = "STRIKE"
            Case 18
                aString = "BOMB"
            Case 19
                aString = "SEAD"
            Case 20
                aString = "ELINT"
            Case 21
                aString = "RECON"
            Case 22
                aString = "RESCUE"
            Case 23
                aString = "ASW"
            Case 24
                aString = "TANKER"
            Case 25
                aString = "AIRDROP"
            Case 26
                aString = "JAM"
            Case 30
                aString = "FAC"
            Case 40
                aString = "MOVEOPPOSED"
            Case 41
                aString = "MOVEUNOPPOSED"
            Case 42
                aString = "AIRBORNE"
            Case 43
                aString = "AMPHIBIOUS"
            Case 44
                aString = "DEFEND"
            Case 45
                aString = "REPAIR"
            Case 46
                aString = "RESERVE"
            Case 47
                aString = "AIRDEFENSE"
            Case 48
                aString = "FIRESUPPORT"
            Case 49
                aString = "SECURE"
            Case 50
                aString = "LAST"
        End Select
        Return aString
    End Function

    ''' <summary>
    ''' Reads the upper-case names WpActionString writes; unknown text gives -1. Code 8 is accepted
    ''' as "TIMING" or "HOLDING", and "LAND2" gives 27, which WpActionString has no name for.
    ''' </summary>
    Public Function WpActionInteger(ByVal Text As String) As Integer
        Dim iAction As Integer
        ' Matching is exact, so mixed-case labels such as ActionString's "TakeOff" give -1 here
        ' under the default Binary comparison.
        Select Case Text
            Case "NOTHING"
                iAction = 0
            Case "TAKEOFF"
                iAction = 1
            Case "ASSEMBLE"
                iAction = 2
            Case "POSTASSEMBLE"
                iAction = 3
            Case "REFUEL"
                iAction = 4
            Case "REARM"
                iAction = 5
            Case "PICKUP"
                iAction = 6
            Case "LAND"
                iAction = 7
            Case "TIMING", "HOLDING" 'wp_hold
                iAction = 8
            Case "CASCP"
                iAction = 9
            Case "ESCORT"
                iAction = 10
            Case "CA"
                iAction = 11
            Case "CAP"
                iAction = 12
            Case "INTERCEPT"
                iAction = 13
            Case "GNDSTRIKE"
                iAction = 14
            Case "NAVSTRIKE"
                iAction = 15
            Case "SAD"
                iAction = 16
            Case "STRIKE"
                iAction = 17
            Case "BOMB"
                iAction = 18
            Case "SEAD"
                iAction = 19
            Case "ELINT"
                iAction = 20
            Case "RECON"
                iAction = 21
            Case "RESCUE"
                iAction = 22
            Case "ASW"
                iAction = 23
            Case "TANKER"
                iAction = 24
            Case "AIRDROP"
                iAction = 25
            Case "JAM"
                iAction = 26
            Case "LAND2"
                iAction = 27
            Case "FAC"
                iAction = 30
            Case "MOVEOPPOSED"
                iAction = 40
            Case "MOVEUNOPPOSED"
                iAction = 41
            Case "AIRBORNE"
                iAction = 42
            Case "AMPHIBIOUS"
                iAction = 43
            Case "DEFEND"
                iAction = 44
            Case "REPAIR"
                iAction = 45
            Case "RESERVE"
                iAction = 46
            Case "AIRDEFENSE"
                iAction = 47
            Case "FIRESUPPORT"
                iAction = 48
            Case "SECURE"
                iAction = 49
            Case "LAST"
                iAction = 50
            Case Else
                iAction = -1
        End Select
        Return iAction
    End Function


    ''' <summary>
    ''' Formats a millisecond campaign time as "day, hh:mm:ss", with day 1 covering the first 24
    ''' hours. Worked: 90,061,000 ms is 25 h 1 min 1 s, so H = 25, the loop leaves iHour = 1 and
    ''' iDay = 2, M = 61,000 / 60,000 → 1 and S = 1,000 / 1,000 → 1, giving "2, 01:01:01".
    ''' </summary>
    Public Function GetTimeDay(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        ' The / operator gives a Double; Fix below keeps the whole hours, and the minutes and
        ' seconds come from the milliseconds left over.
        rec = intTime / CampaignHours
        Dim H As Integer
        ' Truncation toward zero keeps H as whole hours elapsed; CInt alone would round 1.5 hours
        ' up to 2.
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        ' Subtracting 24 per pass gives H Mod 24 for the hour and H \ 24 + 1 for the day. The
        ' largest UInt32 time, 4,294,967,295 ms, is 1193 whole hours, so the loop runs at most 49
        ' times and ends at day 50, hour 17.
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        ' 60000 and 1000 are literals here, so only the hour split follows a changed
        ' CampaignHours; minutes and seconds always assume 60,000 and 1,000 ms whatever
        ' CampaignMinutes and CampaignSeconds hold.
        Dim frac As Double = (intTime Mod CampaignHours) / 60000
        Dim M As Integer = CInt(Fix(frac))
        Dim newFrac As Double = (intTime Mod 60000) / 1000
        Dim S As Integer = CInt(Fix(newFrac))
        Dim sHour As String
        Dim sMin As String
        Dim sSec As String

        ' Values under 10 get a leading "0" by concatenation. The day is never padded, so day 3
        ' prints as "3, ..." and day 12 as "12, ...".
        If iHour < 10 Then
            sHour = "0" & iHour
        Else
            sHour = iHour
        End If
        If M < 10 Then
            sMin = "0" & M
        Else
            sMin = M
        End If
        If S < 10 Then
            sSec = "0" & S
        Else
            sSec = S
        End If

        Return iDay & ", " & sHour & ":" & sMin & ":" & sSec


    End Function 'GetTimeDay

    ''' <summary>
    ''' Uses the same day and hour split as GetTimeDay, but takes the minutes from the fractional
    ''' part of rec, a Double, instead of an integer remainder, and stops at minutes. For example,
    ''' 5,400,000 ms gives rec = 1.5, M = 30 and "1, 01:30".
    ''' </summary>
    Public Function GetTimeDayNoSec(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        ' (rec - H) * 60 carries the rounding error of the earlier division, which is why the
        ' lines below check for a seconds value that lands just under 60.
        Dim frac As Double = (rec - H) * 60
        Dim M As Integer = CInt(Fix(frac))
        Dim newFrac As Double = (frac - M) * 60
        ' A seconds figure above 59.9999 is taken as a full minute: M goes up by one and the
        ' seconds reset to 0.
        If newFrac > 59.9999 Then
            M = M + 1
            newFrac = 0
        End If
        Dim S As Integer = CInt(Fix(newFrac))
        Dim sHour As String
        Dim sMin As String
        Dim sSec As String

        If iHour < 10 Then
            sHour = "0" & iHour
        Else
            sHour = iHour
        End If
        If M < 10 Then
            sMin = "0" & M
        Else
            sMin = M
        End If
        If S < 10 Then
            sSec = "0" & S
        Else
            sSec = S
        End If

        Return iDay & ", " & sHour & ":" & sMin


    End Function 'GetTimeDayNoSec

    ''' <summary>
    ''' Extends GetTimeDay with milliseconds as a fourth colon-separated field, padded to three
    ''' digits. Worked: 90,061,250 ms gives "2, 01:01:01:250", because the minute remainder is 1,250
    ''' ms, so newFrac = 1.25, S = 1 and MS = 250.
    ''' </summary>
    Public Function GetTimeDaySolderaSec(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim frac As Double = (intTime Mod CampaignHours) / 60000
        Dim M As Integer = CInt(Fix(frac))
        Dim newFrac As Double = (intTime Mod 60000) / 1000
        Dim S As Integer = CInt(Fix(newFrac))
        ' CInt rounds the leftover fraction to the nearest millisecond, which absorbs
        ' floating-point error such as 499.9999 becoming 500.
        Dim MS As Integer = CInt((newFrac - S) * 1000)
        Dim sHour As String
        Dim sMin As String
        Dim sSec As String
        Dim sMSec As String

        If iHour < 10 Then
            sHour = "0" & iHour
        Else
            sHour = iHour
        End If
        If M < 10 Then
            sMin = "0" & M
        Else
            sMin = M
        End If
        If S < 10 Then
            sSec = "0" & S
        Else
            sSec = S
        End If
        ' Pads to three digits: 5 becomes "005", 42 becomes "042", and 100 or more is printed as
        ' is.
        If MS < 10 Then
            sMSec = "00" & MS
        ElseIf MS < 100 And MS >= 10 Then
            sMSec = "0" & MS
        Else
            sMSec = MS
        End If

        Return iDay & ", " & sHour & ":" & sMin & ":" & sSec & ":" & sMSec


    End Function 'GetTimeDaySolderaSec
    ''' <summary>
    ''' Same arithmetic as GetTimeDay without the day, so the clock wraps every 24 hours: 90,061,000
    ''' ms and 3,661,000 ms both give "01:01:01".
    ''' </summary>
    Public Function GetTime(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim frac As Double = (intTime Mod CampaignHours) / 60000
        Dim M As Integer = CInt(Fix(frac))
        Dim newFrac As Double = (intTime Mod 60000) / 1000
        Dim S As Integer = CInt(Fix(newFrac))
        Dim sHour As String
        Dim sMin As String
        Dim sSec As String

        If iHour < 10 Then
            sHour = "0" & iHour
        Else
            sHour = iHour
        End If
        If M < 10 Then
            sMin = "0" & M
        Else
            sMin = M
        End If
        If S < 10 Then
            sSec = "0" & S
        Else
            sSec = S
        End If

        Return sHour & ":" & sMin & ":" & sSec


    End Function 'GetTime

    ''' <summary>
    ''' Returns only minutes and seconds within the current hour, e.g. 90,061,000 ms gives "01:01"
    ''' and 3,599,000 ms gives "59:59".
    ''' </summary>
    Public Function GetTimeNoHour(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour > 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim frac As Double = (intTime Mod CampaignHours) / 60000
        Dim M As Integer = CInt(Fix(frac))
        Dim newFrac As Double = (intTime Mod 60000) / 1000
        Dim S As Integer = CInt(Fix(newFrac))
        Dim sHour As String
        Dim sMin As String
        Dim sSec As String

        If iHour < 10 Then
            sHour = "0" & iHour
        Else
            sHour = iHour
        End If
        If M < 10 Then
            sMin = "0" & M
        Else
            sMin = M
        End If
        If S < 10 Then
            sSec = "0" & S
        Else
            sSec = S
        End If

        Return sMin & ":" & sSec


    End Function 'GetTimeNoHour


    'Get Days from time
    Public Function GetDay(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            iDay = ""
            Return iDay
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        ' The one-based day is returned as text through implicit conversion: 86,399,999 ms is
        ' still day "1", while 86,400,000 ms, exactly 24 hours, starts day "2".
        iHour = H
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Return iDay

    End Function 'GetDay

    ''' <summary>
    ''' Returns the hour of the day, 00 to 23, as two digits through Format with "00", e.g.
    ''' 90,061,000 ms gives "01".
    ''' </summary>
    Public Function GetHour(ByVal intTime As UInt32) As String

        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour >= 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Return Format(iHour, "00")

    End Function 'GetHour

    ''' <summary>
    ''' Returns the minute within the hour as two digits, taken only from intTime Mod CampaignHours,
    ''' e.g. 90,061,000 ms gives "01".
    ''' </summary>
    Public Function GetMin(ByVal intTime As UInt32) As String

        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour > 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim frac As Double = (intTime Mod CampaignHours) / 60000
        Dim M As Integer = CInt(Fix(frac))
        Return Format(M, "00")

    End Function 'GetMin

    ''' <summary>
    ''' Returns the second within the minute as two digits, taken from intTime Mod 60000, e.g.
    ''' 90,061,250 ms leaves 1,250 ms and gives "01".
    ''' </summary>
    Public Function GetSec(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour > 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim S As Integer = CInt(Fix((intTime Mod 60000) / 1000))
        Return Format(S, "00")
    End Function

    ''' <summary>
    ''' Returns the millisecond part of the time as three digits. Math.Round without a
    ''' MidpointRounding argument rounds half to even, which only acts on the floating-point residue
    ''' of (newFrac - S) * 1000. For example, 90,061,250 ms gives "250" and 90,060,007 ms gives
    ''' "007".
    ''' </summary>
    Public Function GetSolderaSec(ByVal intTime As UInt32) As String
        Dim iDay As Integer = 1
        If intTime < 0 Then
            Return ""
        End If
        Dim rec As Double
        rec = intTime / CampaignHours
        Dim H As Integer
        H = CInt(Fix(rec))

        Dim iHour As Integer

        iHour = H
        While iHour > 24
            iHour = (iHour - 24)
            iDay = iDay + 1
        End While

        Dim newFrac As Double = (intTime Mod 60000) / 1000
        Dim S As Integer = CInt(Fix(newFrac))
        Dim Msec As Integer = CInt(Math.Round((newFrac - S) * 1000, 0))
        Return Format(Msec, "000")
    End Function

    ''' <summary>
    ''' Parses "d, hh:mm:ss", as GetTimeDay writes it, back into milliseconds by cutting fields from
    ''' the right. Worked: "9, 05:12:33" gives Sec "33", Min "12", Hour " 05" and Day 9 - 1 = 8, so
    ''' 691,200,000 + 18,000,000 + 720,000 + 33,000 = 709,953,000. Text without a comma is read as a
    ''' time on day 1.
    ''' </summary>
    Public Function TimeToInteger(ByVal Time As String) As UInteger
        ''Day, Hour, Min, Sec need to be separated 9, 05:12:33,
        'parse Sec
        Dim c As UInteger = 0UI
        Try
            ' LastIndexOf is zero-based and Mid is one-based, so nPos + 2 is the first character
            ' after the colon, and Mid(Time, 1, nPos) keeps everything before it.
            Dim nPos As Integer = Time.LastIndexOf(":")
            Dim Sec = Mid(Time, nPos + 1 + 1, Time.Length) 'Keep : for next cut
            Time = Mid(Time, 1, nPos)
            'parse minutes
            nPos = Time.LastIndexOf(":")
            ' If this second colon is missing, nPos is -1 and Mid(Time, 1, -1) on the next line
            ' throws ArgumentException, so text with fewer than two colons ends in the Catch and
            ' returns 0. A Nothing Time fails at the first LastIndexOf and likewise returns 0.
            Dim Min = Mid(Time, nPos + 1 + 1, Time.Length)
            Time = Mid(Time, 1, nPos)
            'parse Hours
            Dim Hour As String
            Dim Day As UInteger
            nPos = Time.LastIndexOf(",")
            If nPos = -1 Then
                Hour = Time
                Day = 0
            Else
                ' The hour keeps the space after the comma, e.g. " 05"; the later String-to-number
                ' conversion accepts the surrounding space.
                Hour = Mid(Time, nPos + 1 + 1, Time.Length) 'Keep : for next cut
                Time = Mid(Time, 1, nPos)
                ' CUInt reads the day text; a negative or non-numeric day throws and ends in the
                ' Catch.
                Day = CUInt(Time)
                ' Day 1 and day 0 both give an offset of 0; the subtraction turns GetTimeDay's
                ' one-based day into whole days elapsed.
                If Day > 0 Then Day -= 1
            End If

            'Calculate
            Dim uSec As UInteger = CampaignSeconds * Sec
            ' Multiplying an Integer by a String converts the text to Double, so the product is a
            ' Double that is narrowed to UInteger on assignment; a non-numeric field throws
            ' InvalidCastException and ends in the Catch.
            Dim uMin As UInteger = CampaignMinutes * Min
            Dim uHour As UInteger = CampaignHours * Hour
            ' CampaignDay * Day is a Long product that must fit back into UInteger. Day 51 gives
            ' 50 × 86,400,000 = 4,320,000,000, which is above 4,294,967,295, so under VB's default
            ' overflow checking the assignment throws OverflowException and the Catch returns 0.
            Day = CampaignDay * Day
            c = Day + uHour + uMin + uSec

        Catch ex As Exception
            c = 0UI
        End Try
        Return c
    End Function
    ''' <summary>
    ''' Uses the same parse as the one-argument overload and differs only on failure: any exception,
    ''' such as a missing colon or a non-numeric field, returns OrigTime, so passing the previous
    ''' value keeps it when the text does not parse.
    ''' </summary>
    Public Function TimeToInteger(ByVal Time As String, ByVal OrigTime As Integer) As UInteger
        ''Day, Hour, Min, Sec need to be separated 9, 05:12:33,
        'parse Sec
        Dim c As UInteger = 0UI
        Try
            Dim nPos As Integer = Time.LastIndexOf(":")
            Dim Sec = Mid(Time, nPos + 1 + 1, Time.Length) 'Keep : for next cut
            Time = Mid(Time, 1, nPos)
            'parse minutes
            nPos = Time.LastIndexOf(":")
            Dim Min = Mid(Time, nPos + 1 + 1, Time.Length)
            Time = Mid(Time, 1, nPos)
            'parse Hours
            Dim Hour As String
            Dim Day As UInteger
            nPos = Time.LastIndexOf(",")
            If nPos = -1 Then
                Hour = Time
                Day = 0
            Else
                Hour = Mid(Time, nPos + 1 + 1, Time.Length) 'Keep : for next cut
                Time = Mid(Time, 1, nPos)
                Day = CUInt(Time)
                If Day > 0 Then Day -= 1
            End If

            'Calculate
            Dim uSec As UInteger = CampaignSeconds * Sec
            Dim uMin As UInteger = CampaignMinutes * Min
            Dim uHour As UInteger = CampaignHours * Hour
            Day = CampaignDay * Day
            c = Day + uHour + uMin + uSec

        Catch ex As Exception
            ' OrigTime is an Integer converted to UInteger here. A negative value cannot convert,
            ' and because that exception is raised inside the Catch, it leaves the method.
            c = OrigTime
        End Try
        Return c
    End Function

    ''This does not reflect the milisecond value changes that the game makes
    Public Function TimesToInteger(ByVal Day As String, ByVal Hour As String, ByVal Min As String, ByVal Sec As String) As UInteger

        ' Builds milliseconds from four separate text fields, each converted implicitly from
        ' String. Worked: ("2", "01", "01", "01") gives 86,400,000 + 3,600,000 + 60,000 + 1,000 =
        ' 90,061,000, the inverse of the GetTimeDay example.
        Dim uDay As UInteger
        'Calculate
        If Day < 1 Then
            ' A day below 1, e.g. "0", is treated as day 1, so the subtraction in the other branch
            ' never goes below zero.
            uDay = 0
        Else
            uDay = ((Day - 1) * CampaignDay)
        End If

        ' Non-numeric text throws InvalidCastException here. There is no Try, so unlike
        ' TimeToInteger the error reaches the caller.
        Dim uHour As UInteger = Hour * CampaignHours
        Dim uMin As UInteger = Min * CampaignMinutes
        Dim uSec As UInteger = Sec * CampaignSeconds
        Return uDay + uHour + uMin + uSec
    End Function
    ''This does reflect the milisecond value changes that the game makes
    Public Function TimesToInteger(ByVal Day As String, ByVal Hour As String, ByVal Min As String, ByVal Sec As String, ByVal Milsec As String) As UInteger

        ' Same as the four-field overload with a millisecond field added last: adding "250" to the
        ' earlier example gives 90,061,250, which GetTimeDaySolderaSec prints as "2,
        ' 01:01:01:250".
        Dim uDay As UInteger
        'Calculate
        If Day < 1 Then
            uDay = 0
        Else
            uDay = ((Day - 1) * CampaignDay)
        End If

        Dim uHour As UInteger = Hour * CampaignHours
        Dim uMin As UInteger = Min * CampaignMinutes
        Dim uSec As UInteger = Sec * CampaignSeconds
        ' Adding the String Milsec to UInteger terms makes the sum a Double, which is narrowed
        ' back to UInteger on return.
        Return uDay + uHour + uMin + uSec + Milsec
    End Function
    ' Example: FormationString (11)
    ' Description: Retrieves string name for a given formation
    ' Arguments: Formation (Integer) - Number of Formation
    ' Returns: Formationstring (String)
    ' Errorprotection: otherwise returns empty string
    Public Function FormationString(ByVal Formation As Integer) As String
        Dim formationName As String

        Select Case Formation
            ' -1 and every unknown code both give "", and FormationInteger maps "" back to -1, so
            ' all unknown codes become -1 on a round trip.
            Case -1
                formationName = ""
            Case 0
                formationName = "Spread"
            Case 1
                formationName = "Wedge"
            Case 2
                formationName = "Trail"
            Case 3
                formationName = "Ladder"
            Case 4
                formationName = "Stack"
            Case 5
                formationName = "ResCell"
            Case 6
                formationName = "Box"
            Case 7
                formationName = "Arrowhead"
            Case 8
                formationName = "Fluid"
            Case 9
                formationName = "Vic"
            Case 10
                formationName = "EchelonRight"
            Case 11
                formationName = "Finger 4"
            Case 12
                formationName = "LineAbreast"
            Case 13
                formationName = "EchelonLeft"
            Case 14
                formationName = "Diamond"
            Case Else
                formationName = ""
        End Select
        Return formationName
    End Function

    Public Function FormationInteger(ByVal Formation As String) As Integer
        Dim formationCode As Integer

        ' Exact inverse of FormationString for codes 0 to 14; unknown or empty text gives -1.
        Select Case Formation
            Case ""
                formationCode = -1
            Case "Spread"
                formationCode = 0
            Case "Wedge"
                formationCode = 1
            Case "Trail"
                formationCode = 2
            Case "Ladder"
                formationCode = 3
            Case "Stack"
                formationCode = 4
            Case "ResCell"
                formationCode = 5
            Case "Box"
                formationCode = 6
            Case "Arrowhead"
                formationCode = 7
            Case "Fluid"
                formationCode = 8
            Case "Vic"
                formationCode = 9
            Case "EchelonRight"
                formationCode = 10
            Case "Finger 4"
                formationCode = 11
            Case "LineAbreast"
                formationCode = 12
            Case "EchelonLeft"
                formationCode = 13
            Case "Diamond"
                formationCode = 14
            Case Else
                formationCode = -1
        End Select

        Return formationCode
    End Function

    Public Function GroundFormationString(ByVal Formation As Integer) As String
        Dim formationName As String = ""

        ' Code 2 has no name and, like any other unlisted code, gives "".
        Select Case Formation
            Case 0
                formationName = "DISPERSED"
            Case 1
                formationName = "COLUMN"
            Case 3
                formationName = "OVERWATCH"
            Case 4
                formationName = "WEDGE"
            Case 5
                formationName = "ECHELON"
            Case 6
                formationName = "LINE"
        End Select
        Return formationName
    End Function
    Public Function GroundFormationInteger(ByVal Formation As String) As String
        ' The function is declared As String, so the Integer code is returned as text: "WEDGE"
        ' gives "4" and any unknown name gives "-1".
        Dim formationCode As Integer = -1

        Select Case Formation
            Case "DISPERSED"
                formationCode = 0
            Case "COLUMN"
                formationCode = 1
            Case "OVERWATCH"
                formationCode = 3
            Case "WEDGE"
                formationCode = 4
            Case "ECHELON"
                formationCode = 5
            Case "LINE"
                formationCode = 6
        End Select

        Return formationCode
    End Function

    Public Function SpacingString(ByVal Spacing As Integer) As String
        Dim aString As String = ""

        ' Nine steps from -4 to 4, with 0 as "Default", negative values labelled closer and
        ' positive ones farther; anything outside that range gives "".
        If Spacing = -4 Then
            aString = "Very Close"
        ElseIf Spacing = -3 Then
            aString = "Med Close"
        ElseIf Spacing = -2 Then
            aString = "More Closer"
        ElseIf Spacing = -1 Then
            aString = "Close up"
        ElseIf Spacing = 0 Then
            aString = "Default"
        ElseIf Spacing = 1 Then
            aString = "Kicked out"
        ElseIf Spacing = 2 Then
            aString = "More Kicked out"
        ElseIf Spacing = 3 Then
            aString = "Med Far"
        ElseIf Spacing = 4 Then
            aString = "Very Far"
        End If

        Return aString
    End Function

    ''' <summary>
    ''' Finds the mission code whose F4Structs.MissionTypeEnum name equals aName, ignoring case
    ''' through LCase on both sides. The version pair sets the search range: codes up to 50 are
    ''' tried only when MinorPart is at least 35 and Build at least 20088, otherwise codes up to 41.
    ''' The range end is also the not-found result, so a miss returns 50 or 41, not -1.
    ''' </summary>
    Public Function AmisInteger(ByVal aName As String, ByVal MinorPart As Integer, ByVal Build As Integer) As Integer
        Dim Int As Integer
        Dim iMax As Integer
        Dim bString As String
        Dim MissionType As F4Structs.MissionTypeEnum

        If MinorPart >= 35 And Build >= 20088 Then ' MINOR_VERSION = 35 AND BUILD_VERSION > = 20088
            Int = 50
            iMax = 50
        Else
            Int = 41
            iMax = 41
        End If

        For i = 0 To iMax Step 1
            ' Casting i to the enum and calling ToString gives the member name. For a value with
            ' no member, Enum.ToString returns the digits, so numeric text can match such a code.
            MissionType = i
            bString = MissionType.ToString
            If LCase(aName) = LCase(bString) Then
                Int = i
                ' Exit For keeps the first, lowest code whose name matches.
                Exit For
            End If
        Next
        Return Int
    End Function

    Public Function AmisString(ByVal Nr As Integer, ByVal MinorPart As Integer, ByVal Build As Integer) As String

        Dim aString As String = ""

        ' Codes 0 to 50 get fixed AMIS_ identifiers and any other number gives ""; the version
        ' arguments matter only for code 41.
        Select Case Nr
            Case 0 'AMIS_NONE
                aString = "AMIS_NONE"
            Case 1 'AMIS_BARCAP1
                aString = "AMIS_BARCAP1"
            Case 2 'AMIS_BARCAP2
                aString = "AMIS_BARCAP2"
            Case 3 'AMIS_HAVCAP
                aString = "AMIS_HAVCAP"
            Case 4 'AMIS_TARCAP
                aString = "AMIS_TARCAP"
            Case 5 'AMIS_RESCORT
                aString = "AMIS_RESCORT"
            Case 6 'AMIS_AMBUSHCAP
                aString = "AMIS_AMBUSHCAP"
            Case 7 'AMIS_SWEEP
                aString = "AMIS_SWEEP"
            Case 8 'AMIS_ALERT
                aString = "AMIS_ALERT"
            Case 9 'AMIS_INTERCEPT
                aString = "AMIS_INTERCEPT"
            Case 10 'AMIS_ESCORT
                aString = "AMIS_ESCORT"
            Case 11 'AMIS_SEADSTRIKE
                aString = "AMIS_SEADSTRIKE"
            Case 12 'AMIS_SEADESCORT
                aString = "AMIS_SEADESCORT"
            Case 13 'AMIS_OCASTRIKE
                aString = "AMIS_OCASTRIKE"
            Case 14 'AMIS_INTSTRIKE
                aString = "AMIS_INTSTRIKE"
            Case 15 'AMIS_STRIKE
                aString = "AMIS_STRIKE"
            Case 16 'AMIS_DEEPSTRIKE
                aString = "AMIS_DEEPSTRIKE"
            Case 17 'AMIS_STSTRIKE
                aString = "AMIS_STSTRIKE"
            Case 18 'AMIS_STRATBOMB
                aString = "AMIS_STRATBOMB"
            Case 19 'AMIS_FAC
                aString = "AMIS_FAC"
            Case 20 'AMIS_ONCALLCAS
                aString = "AMIS_ONCALLCAS"
            Case 21 'AMIS_PRPLANCAS
                aString = "AMIS_PRPLANCAS"
            Case 22 'AMIS_CAS
                aString = "AMIS_CAS"
            Case 23 'AMIS_SAD
                aString = "AMIS_SAD"
            Case 24 'AMIS_INT
                aString = "AMIS_INT"
            Case 25 'AMIS_BAI
                aString = "AMIS_BAI"
            Case 26 'AMIS_AWACS
                aString = "AMIS_AWACS"
            Case 27 'AMIS_JSTAR
                aString = "AMIS_JSTAR"
            Case 28 'AMIS_TANKER
                aString = "AMIS_TANKER"
            Case 29 'AMIS_RECON
                aString = "AMIS_RECON"
            Case 30 'AMIS_BDA
                aString = "AMIS_BDA"
            Case 31 'AMIS_ECM
                aString = "AMIS_ECM"
            Case 32 'AMIS_AIRCAV
                aString = "AMIS_AIRCAV"
            Case 33 'AMIS_AIRLIFT
                aString = "AMIS_AIRLIFT"
            Case 34 'AMIS_SAR
                aString = "AMIS_SAR"
            Case 35 'AMIS_ASW
                aString = "AMIS_ASW"
            Case 36 'AMIS_ASHIP
                aString = "AMIS_ASHIP"
            Case 37 'AMIS_PATROL
                aString = "AMIS_PATROL"
            Case 38 'AMIS_RECONPATROL
                aString = "AMIS_RECONPATROL"
            Case 39 'AMIS_ABORT
                aString = "AMIS_ABORT"
            Case 40 'AMIS_TRAINING
                aString = "AMIS_TRAINING"
            Case 41 'AMIS_OTHER
                ' Code 41 reads AMIS_OTHER only when MinorPart is below 35 and Build is below
                ' 20088. For example, (34, 20000) gives AMIS_OTHER, while (34, 30000) and (35,
                ' 20000) give AMIS_RELOCATE. Code 50 always reads AMIS_OTHER.
                If MinorPart < 35 And Build < 20088 Then
                    aString = "AMIS_OTHER"
                Else
                    aString = "AMIS_RELOCATE"
                End If
            Case 42 'AMIS_DUMMY_02
                aString = "AMIS_DUMMY_02"
            Case 43 'AMIS_DUMMY_03
                aString = "AMIS_DUMMY_03"
            Case 44 'AMIS_DUMMY_04
                aString = "AMIS_DUMMY_04"
            Case 45 'AMIS_DUMMY_05
                aString = "AMIS_DUMMY_05"
            Case 46 'AMIS_DUMMY_06
                aString = "AMIS_DUMMY_06"
            Case 47 'AMIS_DUMMY_07
                aString = "AMIS_DUMMY_07"
            Case 48 'AMIS_DUMMY_08
                aString = "AMIS_DUMMY_08"
            Case 49 'AMIS_DUMMY_09
                aString = "AMIS_DUMMY_09"
            Case 50 'NUM_AMIS_MISSIONS
                aString = "AMIS_OTHER"
        End Select
        Return aString
    End Function

    ''' <summary>
    ''' With no As clause the function returns Object holding a String; codes 0 to 34 have names and
    ''' any other value gives "".
    ''' </summary>
    Public Function Tactics(ByVal num As Integer)
        Dim s As String = ""
        Select Case num
            Case 0
                s = "Nothing"
            Case 1
                s = "ENGAGE_AIR"
            Case 2
                s = "SHOOT_AND_RUN"
            Case 3
                s = "BEAM"
            Case 4
                s = "ENGAGE_STRIKE"
            Case 5
                s = "ENGAGE_SURFACE"
            Case 6
                s = "ENGAGE_NAVAL"
            Case 7
                s = "RETROGRADE"
            Case 8
                s = "ENGAGE_DEF"
            Case 9
                s = "IGNORE"
            Case 10
                s = "AVOID"
            Case 11
                s = "REFUEL"
            Case 12
                s = "ABORT"
            Case 13
                s = "DEFEND"
            Case 14
                s = "DELAY_HOLD"
            Case 15
                s = "DELAY_FALLBACK"
            Case 16
                s = "MOVE_AIRBORNE"
            Case 17
                s = "MOVE_MARINE"
            Case 18
                s = "MOVE_BRIGADE_COLUMN"
            Case 19
                s = "REPAIR"
            Case 20
                s = "SUPPORT_UNIT"
            Case 21
                s = "SUPPORT"
            Case 22
                s = "MOVE_COLUMN"
            Case 23
                s = "MOVE_OVERWATCH1"
            Case 24
                s = "MOVE_OVERWATCH2"
            Case 25
                s = "MOVE_WEDGE"
            Case 26
                s = "MOVE_ECHELON"
            Case 27
                s = "RESERVE"
            Case 28
                s = "MOVE_HOLD"
            Case 29
                s = "WAIT_TIL_READY"
            Case 30
                s = "WITHDRAW"

            Case 31
                s = "BRIG_SECURE"
            Case 32
                s = "BRIG_DEFEND"
            Case 33
                s = "BRIG_MOVE"
            Case 34
                s = "BRIG_WITHDRAW"
        End Select
        Return s
    End Function

    Public Function OrdersString(ByVal Order As Integer) As String
        Dim s As String = ""
        ' Codes 0 to 12 have names; any other value gives "", which OrdersInteger reads as 0.
        Select Case Order
            Case 0
                s = "RESERVE"
            Case 1
                s = "CAPTURE"
            Case 2
                s = "SECURE"
            Case 3
                s = "ASSAULT"
            Case 4
                s = "AIRBORNE"
            Case 5
                s = "COMMANDO"
            Case 6
                s = "DEFEND"
            Case 7
                s = "SUPPORT"
            Case 8
                s = "REPAIR"
            Case 9
                s = "AIRDEFENSE"
            Case 10
                s = "RECON"
            Case 11
                s = "RADAR"
            Case 12
                s = "LAST"
        End Select
        Return s
    End Function
    Public Function OrdersInteger(ByVal Order As String) As Integer
        Dim s As Integer = 0
        ' Unknown text gives 0, the same as "RESERVE", so a miss cannot be told apart from that
        ' order.
        Select Case Order
            Case "RESERVE"
                s = 0
            Case "CAPTURE"
                s = 1
            Case "SECURE"
                s = 2
            Case "ASSAULT"
                s = 3
            Case "AIRBORNE"
                s = 4
            Case "COMMANDO"
                s = 5
            Case "DEFEND"
                s = 6
            Case "SUPPORT"
                s = 7
            Case "REPAIR"
                s = 8
            Case "AIRDEFENSE"
                s = 9
            Case "RECON"
                s = 10
            Case "RADAR"
                s = 11
            Case "LAST"
                s = 12
        End Select
        Return s
    End Function

    Public Function RoleAirToString(ByVal Role As Integer) As String
        Dim roleAsString As String

        ' Code 16 and every unlisted value, negatives included, read "OTHER", so that text does
        ' not identify a single code.
        Select Case Role
            Case 0 'ROLE_NONE
                roleAsString = "None"
            Case 1 'ROLE_CAP
                roleAsString = "CAP"
            Case 2 'ROLE_TAC
                roleAsString = "TAC"
            Case 3 'ROLE_STRIKE
                roleAsString = "STRIKE"
            Case 4 'ROLE_CAS
                roleAsString = "CAS/Int"
            Case 5 'ROLE_STRATBOMB
                roleAsString = "Strat Bomb"
            Case 6 'ROLE_ECM
                roleAsString = "ECM"
            Case 7 'ROLE_SEAD
                roleAsString = "SEAD"
            Case 8 'ROLE_ASW
                roleAsString = "ASW"
            Case 9 'ROLE_ANTISHIP
                roleAsString = "Anti-Ship"
            Case 10 'ROLE_RECON
                roleAsString = "Recon"
            Case 11 'ROLE_TRANSPORT
                roleAsString = "Transport"
            Case 12 'ROLE_AEW
                roleAsString = "AEW/ABCCC"
            Case 13 'ROLE_ELINT
                roleAsString = "ELINT/JSTAR"
            Case 14 'ROLE_TANKER
                roleAsString = "Tanker"
            Case 15 'ROLE_FAC
                roleAsString = "FAC"
            Case 16 'ROLE_OTHER
                roleAsString = "OTHER"
            Case Else 'other
                roleAsString = "OTHER"
        End Select
        Return roleAsString
    End Function

    ''' <summary>
    ''' Tests the bit of Flag with value 2. Convert.ToString(Flag, 2) gives the binary digits most
    ''' significant first, and a one-digit result is padded to two, so a second digit always exists.
    ''' For example, 3 gives "11" and True, 2 gives "10" and True, 1 gives "01" and False, and 0
    ''' gives "00" and False. A negative Flag is written as 32-bit two's complement, and the same
    ''' bit test applies.
    ''' </summary>
    Public Function HaveTaget(ByVal Flag As Integer) As Boolean
        Dim result As Boolean

        'Flag as UInt2 1+2 = 3 have order and target
        Dim check As String = Convert.ToString(Flag, 2)
        If check.Length = 1 Then
            check = "0" + check
        End If
        'index starts with 0
        Dim index As Integer = (check.Length - 1)
        Dim myKeyArray As New System.Collections.BitArray(check.Length)
        For i As Integer = 0 To myKeyArray.Length - 1
            ' Every pass stores the same character, check(index - 1), the second digit from the
            ' right. The Try reads element 1, which holds that digit from the pass with i = 1
            ' onward, so the value left after the last pass is that bit.
            myKeyArray(i) = check(index - 1) = "1"
            Try
                If myKeyArray(1) Then
                    result = True
                Else
                    result = False
                End If

            Catch ex As Exception
                result = False
            End Try

        Next
        Return result
    End Function

    ''' <summary>
    ''' Tests the bit of Flag with value 1, e.g. 3 gives True and 2 gives False.
    ''' </summary>
    Public Function HaveDepart(ByVal Flag As Integer) As Boolean
        Dim result As Boolean

        'Flag as UInt2 1+2 = 3 have order and target
        Dim check As String = Convert.ToString(Flag, 2)
        If check.Length = 1 Then
            check = "0" + check
        End If
        'index starts with 0
        Dim index As Integer = (check.Length - 1)
        Dim myKeyArray As New System.Collections.BitArray(check.Length)
        For i As Integer = 0 To myKeyArray.Length - 1
            ' check(index - i) reads the digits from the right, so element i of the BitArray holds
            ' the bit with value 2^i, and element 0 is the lowest bit.
            myKeyArray(i) = check(index - i) = "1"
        Next

        Try
            If myKeyArray(0) Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the English ordinal suffix. Right and Left work on the number's text, so Ext1 is the
    ''' last digit and Ext2 the tens digit, or the only digit for 1 to 9. A tens digit of 1 gives
    ''' "th", which covers 11 to 13, 111 and so on. For example, 21 gives "st", 112 gives "th" and 3
    ''' gives "rd".
    ''' </summary>
    Public Function GetNumExt(ByVal Number As Integer) As String
        Dim Ext1 As String = Right(Number, 1)
        Dim Ext2 As String = Right(Number, 2)
        Ext2 = Left(Ext2, 1)
        If Ext1 = "1" Then
            ' The under-10 check matters only for 1: in this branch Ext2 is then the digit "1"
            ' itself and would otherwise give "th".
            If Number < 10 Then
                Return "st"
            ElseIf Number = "11" Then
                Return "th"
            ElseIf Ext2 = "1" Then
                Return "th"
            Else
                Return "st"
            End If
        ElseIf Ext1 = "2" Then
            If Number = "12" Then
                Return "th"
            ElseIf Ext2 = "1" Then
                Return "th"
            Else
                Return "nd"
            End If
        ElseIf Ext1 = "3" Then
            If Number = "13" Then
                Return "th"
            ElseIf Ext2 = "1" Then
                Return "th"
            Else
                Return "rd"
            End If
        Else
            Return "th"
        End If
    End Function

    ''' <summary>
    ''' Packs two flags into 0 to 3, with Bit1 as the value-1 bit and Bit2 as the value-2 bit, e.g.
    ''' (False, True) gives 2. BitToInt(HaveDepart(f), HaveTaget(f)) therefore equals f And 3. The
    ''' function is declared As Object, so the result is a boxed Integer.
    ''' </summary>
    Public Function BitToInt(ByVal Bit1 As Boolean, ByVal Bit2 As Boolean) As Object
        Dim Int As Integer

        If Bit1 = False And Bit2 = False Then
            Int = 0
        ElseIf Bit1 = True And Bit2 = False Then
            Int = 1
        ElseIf Bit1 = False And Bit2 = True Then
            Int = 2
        ElseIf Bit1 = True And Bit2 = True Then
            Int = 3
        End If
        Return Int
    End Function

    ''' <summary>
    ''' Computes the straight-line distance between two grid cells by Pythagoras. The ^ operator
    ''' works in Double, so (0, 0) to (3, 4) gives 5.0. The differences are Integer subtractions, so
    ''' coordinates near the Integer limits throw OverflowException before the squaring.
    ''' </summary>
    Public Function GridDistance(ByVal BeginX As Integer, ByVal BeginY As Integer, ByVal EndX As Integer, ByVal EndY As Integer) As Double
        Dim temp As Integer
        Dim DistX As Integer
        Dim DistY As Integer

        temp = EndX - BeginX
        DistX = Math.Abs(temp)
        temp = EndY - BeginY
        DistY = Math.Abs(temp)

        Return Math.Sqrt(DistX ^ 2 + DistY ^ 2)
    End Function

    ''' <summary>
    ''' Same formula on Single coordinates. The Double from Math.Sqrt is narrowed to Single on
    ''' return, so large distances keep only about seven significant digits.
    ''' </summary>
    Public Function GetDistFeet(ByVal BeginX As Single, ByVal BeginY As Single, ByVal EndX As Single, ByVal EndY As Single) As Single
        Dim temp As Single
        Dim DistX As Single
        Dim DistY As Single

        temp = EndX - BeginX
        DistX = Math.Abs(temp)
        temp = EndY - BeginY
        DistY = Math.Abs(temp)

        Return Math.Sqrt(DistX ^ 2 + DistY ^ 2)
    End Function
    ''' <summary>
    ''' Returns the compass bearing in degrees, clockwise from north, from the begin point to the
    ''' end point, where N is the north and E the east coordinate. With no As clause, the Single
    ''' result comes back as Object. Worked: a move of +1 north and +1 east gives 45, +1 east only
    ''' gives 90, -1 north only gives 180 and -1 east only gives 270.
    ''' </summary>
    Public Function GetBearingFeet(ByVal BeginN As Single, ByVal BeginE As Single, ByVal EndN As Single, ByVal EndE As Single)
        Dim degrees As Single
        ' 180 / Math.PI is degrees per radian, the same factor as the RTD field, held here as a
        ' Single.
        Dim rad2deg As Single = 180 / Math.PI
        Dim DistX As Double
        Dim DistY As Double

        DistX = EndN - BeginN

        DistY = EndE - BeginE

        Dim A As Boolean
        Dim B As Boolean
        'process first and third quad
        If DistX > 0 Then
            A = False
        Else
            A = True
        End If
        If DistY > 0 Then
            B = False
        Else
            B = True
        End If

        If A = True Then
            'second and third quad
            If B = True Then
                'third quad
                degrees = Math.Atan(Math.Abs(DistY) / Math.Abs(DistX)) * rad2deg
                degrees = 180 + degrees
            Else
                'second quad
                degrees = Math.Atan(Math.Abs(DistX / DistY)) * rad2deg
                degrees = 90 + degrees
            End If
        Else
            'first and fourth quad
            If B = True Then
                'fourth quad
                degrees = Math.Atan(Math.Abs(DistX / DistY)) * rad2deg
                degrees = 270 + degrees
            Else
                'first quad
                degrees = Math.Atan(Math.Abs(DistY / DistX)) * rad2deg
            End If
        End If

        ' If both differences are zero, the south-west branch divides 0 by 0, so the result is
        ' NaN.
        Return degrees

    End Function

#Region "Structures"

    ''' <summary>
    ''' Three Double components with no methods. Fields declared with Dim in a Structure are Public,
    ''' and as a value type the whole vector is copied on assignment.
    ''' </summary>
    Public Structure Dvector3
        Dim x As Double
        Dim y As Double
        Dim z As Double
    End Structure

#End Region


End Class
