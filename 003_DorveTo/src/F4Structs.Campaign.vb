''' <summary>
''' The campaign records: ids, the campaign header (CreateByteArray.Cmp, the program's
''' ReadCampaign), events, persistent objects, the political file and pilots. Field types follow
''' the widths the readers and writers use.
''' </summary>
Partial Public Class F4Structs

#Region "Campaign"
    ''' <summary>
    ''' A VU_ID takes eight bytes on the wire. Unit.ReadId and ObjectiveDeltas read num_ first, then
    ''' creator_, each as a 4-byte unsigned value.
    ''' </summary>
    Public Structure VU_ID
        Public num_ As UInteger
        Public creator_ As UInteger
    End Structure

    ''' <summary>
    ''' creator_ is declared before num_, the reverse of VU_ID's order, and a one-byte index_ is
    ''' added, so the two structures do not line up field by field.
    ''' </summary>
    Public Structure PackedVUID
        Public creator_ As UInteger
        Public num_ As UInteger
        Public index_ As Byte
    End Structure

    Public Structure EventNode
        Public x As Short
        Public y As Short
        Public time As UInteger
        Public flags As Byte
        Public Team As Byte
        Public EventTextSkip As Integer
        Public UiEventNode As Integer
        Public eventTextSize As UShort
        Public eventText As String
    End Structure

    ''' <summary>One entry of the campaign's squadron list (40-byte names, 80 from version 102).</summary>
    Public Structure SquadronInfo
        Public X As Single
        Public Y As Single
        Public id As VU_ID
        Public descriptionIndex As Short
        Public nameId As Short
        Public airbaseIcon As Short
        Public squadronPath As Short
        Public specialty As Byte
        Public currentStrength As Byte
        Public country As Byte
        ''' <summary>
        ''' airbaseName and squadronName are Char arrays rather than Strings. They start as Nothing
        ''' and take whatever length the code filling them allocates.
        ''' </summary>
        Public airbaseName() As Char
        Public padding As Byte
        Public flags As Integer
        Public campId As Short
        Public texSet As Short
        Public squadronName() As Char
    End Structure

    Public Structure CampaignClassDataType
        Public CurrentTime As UInteger
        Public StartTime As UInteger
        Public TimeLimit As UInteger
        Public TE_VictoryPoints As Integer
        Public TE_Type As Integer
        Public TE_number_teams As Integer
        ''' <summary>
        ''' The arrays in this structure start as Nothing. Copying a CampaignClassDataType copies
        ''' only the array references, so both copies share the same arrays until one is replaced.
        ''' </summary>
        Public TE_number_aircraft() As Integer
        Public TE_number_f16s() As Integer
        Public TE_team As Integer
        Public TE_team_pts() As Integer
        Public TE_flags As Integer
        Public LastMajorEvent As UInteger
        Public LastResupply As UInteger
        Public LastRepair As UInteger
        Public LastReinforcement As UInteger
        Public TimeStamp As Short
        Public Group As Short
        Public GroundRatio As Short
        Public AirRatio As Short
        Public AirDefenseRatio As Short
        Public NavalRatio As Short
        Public Brief As Short
        Public TheaterSizeX As Short
        Public TheaterSizeY As Short
        Public CurrentDay As Byte
        Public ActiveTeam As Byte
        Public DayZero As Byte
        Public EndgameResult As Byte
        Public Situation As Byte
        Public EnemyAirExp As Byte
        Public EnemyADExp As Byte
        Public BullseyeName As Byte
        Public BullseyeX As Short
        Public BullseyeY As Short
        Public TheaterName As String
        Public Scenario As String
        Public SaveFile As String
        Public UIName As String
        Public PlayerSquadronID As VU_ID
        ''' <summary>
        ''' The counts here are signed Shorts, so each holds at most 32767; CampMapSize is a UShort
        ''' holding 0 to 65535.
        ''' </summary>
        Public NumRecentEventEntries As Short
        Public RecentEventEntries() As EventNode
        Public NumPriorityEventEntries As Short
        Public PriorityEventEntries() As EventNode
        Public CampMapSize As UShort
        Public CampMap() As Byte
        Public LastIndexNum As Short
        Public NumAvailableSquadrons As Short
        Public SquadInfo() As SquadronInfo
        Public Tempo As Byte
        Public CreatorIP As UInteger
        Public CreationTime As UInteger
        Public CreationRand As UInteger
    End Structure

    Public Structure TeamBasicInfo
        Public teamFlag As Byte
        Public teamColor As Byte
        Public teamName As String  ' 20 bytes
        Public teamMotto As String ' 200 bytes
    End Structure

    Public Structure CampEvent
        Public id As Short
        Public flags As Short
    End Structure

    Public Structure PersistantObject
        Public x As Single
        Public y As Single
        ''' <summary>
        ''' Holds a PackedVUID, with its extra index_ byte, rather than a plain VU_ID.
        ''' </summary>
        Public unionData As PackedVUID
        Public visType As Short
        Public flags As Short
    End Structure

    Public Structure PrimaryObjective
        Public id As VU_ID
        Public priority() As Short ' per team
        Public Flags() As Byte     ' per team, may be Nothing
    End Structure

    Public Structure Pilots
        Public Usage As Short
        Public Voice As Byte
        Public Photo As Byte
    End Structure

    Public Structure Callsigns
        Public No As Byte
    End Structure
#End Region

End Class
