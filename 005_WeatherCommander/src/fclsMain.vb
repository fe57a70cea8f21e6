Imports DorveTo 'DorveTo.dll
Imports MapControl 'MapControl.dll
Imports SOLDERA 'SOLDERADial.dll

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fclsMain
    Inherits System.Windows.Forms.Form

    ':Weather Commander form.

    Private ProgramPath As String 'To obtain program path.
    Private strProgramName As String
    Private SetupFileName As String 'TORSATRA setup file name that stores local Falcontheater path.
    Private blnMapLoaded As Boolean 'Detects whether a theater map has been loaded at the start or not.
    Private blnLoading As Boolean 'Detects that a map is being loaded.

    Private strLocalFalconLoc As String 'String to store local falcon location.
    Private strFalconDir As String 'String to store local falcon location.

    Private MissionPath As String 'Folder path for mission files.
    Private strLastFile As String 'Last opened file (backup purposes).
    Private strLastTheatre As String 'Last theatre opened (backup purposes).

    Private strThrMap As String
    Dim CurTheater As String 'Currently loaded theatre.
    'File locations.
    Private arrTheaters() As Theaters
    Private arrTdf() As String

    Private ExtraSpace As String

    Private blnNeedSave As Boolean 'Data need saved.

    ':DEV mode enabled.
    Private blnDev As Boolean

    Dim blnFalconFound As Boolean
    Dim FoundKeyName As String

    Private FalconVer As FalconType

    Public Ver As String
    Public MajorPart As Integer
    Public MinorPart As Integer
    Public Build As Integer

    Public WriteBuild As String


    'Theater names and paths.
    Private thrName As String
    Private campaigndir As String
    Private terraindir As String
    Private artdir As String
    Private moviedir As String
    Private objectdir As String
    Private sounddir As String

    Private bitThrMap As Bitmap 'Theater terrain bitmap.

    Private Colors As clsColors 'Color objects for weather types.

    Dim Alpha As Integer 'Alpha (opacity) for color objects.

    Dim MapFileName As String

    Dim FileExtension As String
    Dim FileVersion As Integer
    Dim LatestFileVersion As Integer
    Dim arrLines() As String

    Dim arrRecentList() As String

    Dim TheaterSizeX As Integer
    Dim TheaterSizeY As Integer

    Dim TheaterXCells As Integer
    Dim TheaterYCells As Integer

    Dim XCELLS As Integer
    Dim YCELLS As Integer

    Dim XCELLSLarge As Integer
    Dim YCELLSLarge As Integer

    Dim Year As Integer
    Dim Month As Integer
    Dim Day As Integer

    Dim Map_Wind_Heading As Integer
    Dim Map_Wind_Speed As Single
    Dim Map_StratusZ_Fair As Integer
    Dim Map_StratusZ_Incl As Integer
    Dim Map_ContrailLayer() As Integer 'Contrail altitudes in feet: sunny, fair, poor, inclement.


    Dim WeatherType(,) As Integer
    Dim Pressure(,) As Integer
    Dim Temperature(,) As Single
    Dim WindSpeedNew(,,) As Single
    Dim WindHeadingNew(,,) As Single
    Dim WindSpeed(,) As Single
    Dim WindHeading(,) As Single
    Dim StratusBase(,) As Single
    Dim CumulusBase(,) As Single
    Dim CumulusSize(,) As Single
    Dim CumulusDensity(,) As Integer
    Dim HasTowerCumulus(,) As Integer
    Dim HasShowerCumulus(,) As Integer
    Dim FogEndBelowLayerMapData(,) As Single
    Dim FogLayerZ(,) As Single



    'Temp arrays prior to AddWeatherInfo():
    Dim WeatherTypeOrg(,) As Integer
    Dim PressureOrg(,) As Integer
    Dim TemperatureOrg(,) As Single
    Dim WindSpeedOrgNew(,,) As Single
    Dim WindHeadingOrgNew(,,) As Single
    Dim WindSpeedOrg(,) As Single
    Dim WindHeadingOrg(,) As Single


    Dim WeatherTypeLarge(,) As Single
    Dim PressureLarge(,) As Single
    Dim TemperatureLarge(,) As Single
    Dim WindSpdLarge(,) As Single
    Dim WindHdgLarge(,) As Single


    Dim SelectedAlt As Integer

    Dim MouseTypeX As Integer
    Dim MouseTypeY As Integer


    Public theCampaign As DorveTo.F4Structs.CampaignClassDataType

    Public TeamBasicInfoTable() As DorveTo.F4Structs.TeamBasicInfo


    Dim blnRun As Boolean


    Dim MoveDir As Integer
    Dim MoveSpd As Integer

    Dim g_fWxFogEndFair As Single
    Dim g_fWxFogStartFair As Single

    Dim NUMCELLS As Integer
    Dim CELLSIZE As Integer
    Dim HALFCELLSIZE As Single
    Dim HALFCELLS As Single
    Dim VPSHIFT As Single

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ0to1 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ1to2 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ2to3 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ3to4 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ As System.Windows.Forms.Label
    Friend WithEvents lblFogZ5to6 As System.Windows.Forms.Label
    Friend WithEvents lblFogZ8to9 As System.Windows.Forms.Label
    Friend WithEvents trbFogZ As System.Windows.Forms.TrackBar

End Class
