Partial Class fclsMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fclsMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLoadBackground = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoadTorsatraBackground = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSaveWXMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFalconLoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRecent0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblFalconLoc = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblCurTheater = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFileVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTheaterSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblXcells = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblYCells = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Map1 = New MapControl.Map()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.grpSettings = New System.Windows.Forms.GroupBox()
        Me.lblBrushSize = New System.Windows.Forms.Label()
        Me.trbBrushSize = New System.Windows.Forms.TrackBar()
        Me.lblBrushS = New System.Windows.Forms.Label()
        Me.lblColorOpacity = New System.Windows.Forms.Label()
        Me.trbOpacity = New System.Windows.Forms.TrackBar()
        Me.lblFillPerc = New System.Windows.Forms.Label()
        Me.chbShowGrid = New System.Windows.Forms.CheckBox()
        Me.btnSunny = New System.Windows.Forms.Button()
        Me.btnFair = New System.Windows.Forms.Button()
        Me.btnPoor = New System.Windows.Forms.Button()
        Me.btnInclement = New System.Windows.Forms.Button()
        Me.btnBasicData = New System.Windows.Forms.Button()
        Me.btnSetMove = New System.Windows.Forms.Button()
        Me.lblMovement = New System.Windows.Forms.Label()
        Me.btnAnimation = New System.Windows.Forms.Button()
        Me.btnFalconLoc = New System.Windows.Forms.Button()
        Me.lblAnimMin = New System.Windows.Forms.Label()
        Me.lblCursorValue = New System.Windows.Forms.Label()
        Me.lblTabX = New System.Windows.Forms.Label()
        Me.lblTabY = New System.Windows.Forms.Label()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.numYear = New System.Windows.Forms.NumericUpDown()
        Me.numMonth = New System.Windows.Forms.NumericUpDown()
        Me.numDay = New System.Windows.Forms.NumericUpDown()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabType = New System.Windows.Forms.TabPage()
        Me.tabPressure = New System.Windows.Forms.TabPage()
        Me.tabTemperature = New System.Windows.Forms.TabPage()
        Me.tabWind = New System.Windows.Forms.TabPage()
        Me.tabCBase = New System.Windows.Forms.TabPage()
        Me.tabCDensity = New System.Windows.Forms.TabPage()
        Me.tabCSize = New System.Windows.Forms.TabPage()
        Me.tabHasTower = New System.Windows.Forms.TabPage()
        Me.tabHasShower = New System.Windows.Forms.TabPage()
        Me.tabFogEnd = New System.Windows.Forms.TabPage()
        Me.tabFogZ = New System.Windows.Forms.TabPage()
        Me.grpWeatherTypes = New System.Windows.Forms.GroupBox()
        Me.cboWeatherType = New System.Windows.Forms.ComboBox()
        Me.WeatherTypeLabel1 = New System.Windows.Forms.Label()
        Me.lblType_1 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel2 = New System.Windows.Forms.Label()
        Me.lblType_2 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel3 = New System.Windows.Forms.Label()
        Me.lblType_3 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel4 = New System.Windows.Forms.Label()
        Me.lblType_4 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel5 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel6 = New System.Windows.Forms.Label()
        Me.WeatherTypeLabel7 = New System.Windows.Forms.Label()
        Me.grpSetPressure = New System.Windows.Forms.GroupBox()
        Me.lblHpa = New System.Windows.Forms.Label()
        Me.HpaLabel950 = New System.Windows.Forms.Label()
        Me.HpaLabel960 = New System.Windows.Forms.Label()
        Me.HpaLabel970 = New System.Windows.Forms.Label()
        Me.HpaLabel980 = New System.Windows.Forms.Label()
        Me.HpaLabel990 = New System.Windows.Forms.Label()
        Me.HpaLabel1000 = New System.Windows.Forms.Label()
        Me.HpaLabel1010 = New System.Windows.Forms.Label()
        Me.HpaLabel1020 = New System.Windows.Forms.Label()
        Me.HpaLabel1030 = New System.Windows.Forms.Label()
        Me.HpaLabel1040 = New System.Windows.Forms.Label()
        Me.HpaLabel1050 = New System.Windows.Forms.Label()
        Me.HpaLabel1060 = New System.Windows.Forms.Label()
        Me.lblPressM1 = New System.Windows.Forms.Label()
        Me.lblPress0 = New System.Windows.Forms.Label()
        Me.lblPress1 = New System.Windows.Forms.Label()
        Me.lblPress2 = New System.Windows.Forms.Label()
        Me.lblPress3 = New System.Windows.Forms.Label()
        Me.lblPress4 = New System.Windows.Forms.Label()
        Me.lblPress5 = New System.Windows.Forms.Label()
        Me.lblPress6 = New System.Windows.Forms.Label()
        Me.lblPress7 = New System.Windows.Forms.Label()
        Me.lblPress8 = New System.Windows.Forms.Label()
        Me.lblPress9 = New System.Windows.Forms.Label()
        Me.lblPress10 = New System.Windows.Forms.Label()
        Me.lblPress11 = New System.Windows.Forms.Label()
        Me.lblPress12 = New System.Windows.Forms.Label()
        Me.lblPress13 = New System.Windows.Forms.Label()
        Me.lblPress14 = New System.Windows.Forms.Label()
        Me.lblPress15 = New System.Windows.Forms.Label()
        Me.lblPress16 = New System.Windows.Forms.Label()
        Me.lblPressHpaVal = New System.Windows.Forms.Label()
        Me.trbPressure = New System.Windows.Forms.TrackBar()
        Me.lblPressInVal = New System.Windows.Forms.Label()
        Me.lblInHg = New System.Windows.Forms.Label()
        Me.InHgLabel28Point05 = New System.Windows.Forms.Label()
        Me.InHgLabel28Point35 = New System.Windows.Forms.Label()
        Me.InHgLabel28Point64 = New System.Windows.Forms.Label()
        Me.InHgLabel28Point94 = New System.Windows.Forms.Label()
        Me.InHgLabel29Point23 = New System.Windows.Forms.Label()
        Me.InHgLabel29Point53 = New System.Windows.Forms.Label()
        Me.InHgLabel29Point83 = New System.Windows.Forms.Label()
        Me.InHgLabel30Point12 = New System.Windows.Forms.Label()
        Me.InHgLabel30Point42 = New System.Windows.Forms.Label()
        Me.InHgLabel30Point71 = New System.Windows.Forms.Label()
        Me.InHgLabel31Point01 = New System.Windows.Forms.Label()
        Me.InHgLabel31Point30 = New System.Windows.Forms.Label()
        Me.grpSetTemp = New System.Windows.Forms.GroupBox()
        Me.lblC = New System.Windows.Forms.Label()
        Me.CelsiusLabelMinus20 = New System.Windows.Forms.Label()
        Me.CelsiusLabelMinus15 = New System.Windows.Forms.Label()
        Me.CelsiusLabelMinus10 = New System.Windows.Forms.Label()
        Me.CelsiusLabelMinus5 = New System.Windows.Forms.Label()
        Me.CelsiusLabel0 = New System.Windows.Forms.Label()
        Me.CelsiusLabel5 = New System.Windows.Forms.Label()
        Me.CelsiusLabel10 = New System.Windows.Forms.Label()
        Me.CelsiusLabel15 = New System.Windows.Forms.Label()
        Me.CelsiusLabel20 = New System.Windows.Forms.Label()
        Me.CelsiusLabel25 = New System.Windows.Forms.Label()
        Me.CelsiusLabel30 = New System.Windows.Forms.Label()
        Me.CelsiusLabel35 = New System.Windows.Forms.Label()
        Me.CelsiusLabel40 = New System.Windows.Forms.Label()
        Me.lblTemp3 = New System.Windows.Forms.Label()
        Me.lblTemp4 = New System.Windows.Forms.Label()
        Me.lblTemp5 = New System.Windows.Forms.Label()
        Me.lblTemp6 = New System.Windows.Forms.Label()
        Me.lblTemp7 = New System.Windows.Forms.Label()
        Me.lblTemp8 = New System.Windows.Forms.Label()
        Me.lblTemp9 = New System.Windows.Forms.Label()
        Me.lblTemp10 = New System.Windows.Forms.Label()
        Me.lblTemp11 = New System.Windows.Forms.Label()
        Me.lblTemp12 = New System.Windows.Forms.Label()
        Me.lblTemp13 = New System.Windows.Forms.Label()
        Me.lblTemp14 = New System.Windows.Forms.Label()
        Me.lblTemp15 = New System.Windows.Forms.Label()
        Me.lblTemp16 = New System.Windows.Forms.Label()
        Me.lblTemp17 = New System.Windows.Forms.Label()
        Me.lblTemp18 = New System.Windows.Forms.Label()
        Me.lblTemp19 = New System.Windows.Forms.Label()
        Me.lblTemp20 = New System.Windows.Forms.Label()
        Me.lblTemp22 = New System.Windows.Forms.Label()
        Me.lblTempCVal = New System.Windows.Forms.Label()
        Me.trbTemp = New System.Windows.Forms.TrackBar()
        Me.lblTempFVal = New System.Windows.Forms.Label()
        Me.lblF = New System.Windows.Forms.Label()
        Me.FahrenheitLabelMinus4 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel5 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel14 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel23 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel32 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel41 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel50 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel59 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel68 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel77 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel86 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel95 = New System.Windows.Forms.Label()
        Me.FahrenheitLabel104 = New System.Windows.Forms.Label()
        Me.grpSetWind = New System.Windows.Forms.GroupBox()
        Me.dlcWindHeading = New SOLDERA.Controls.DialControl()
        Me.lblWindHdg = New System.Windows.Forms.Label()
        Me.lblWindSpd = New System.Windows.Forms.Label()
        Me.lblWindAlt = New System.Windows.Forms.Label()
        Me.cboWindAlt = New System.Windows.Forms.ComboBox()
        Me.trbWindSpeed = New System.Windows.Forms.TrackBar()
        Me.WindSpeedGoodLabel0 = New System.Windows.Forms.Label()
        Me.WindSpeedGoodLabel50 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_100 = New System.Windows.Forms.Label()
        Me.WindSpeedGoodLabel150 = New System.Windows.Forms.Label()
        Me.grpWind = New System.Windows.Forms.GroupBox()
        Me.lblWind1 = New System.Windows.Forms.Label()
        Me.lblWind2 = New System.Windows.Forms.Label()
        Me.lblWind3 = New System.Windows.Forms.Label()
        Me.lblWind4 = New System.Windows.Forms.Label()
        Me.lblWind5 = New System.Windows.Forms.Label()
        Me.lblWind6 = New System.Windows.Forms.Label()
        Me.lblWind7 = New System.Windows.Forms.Label()
        Me.lblWind8 = New System.Windows.Forms.Label()
        Me.lblWind9 = New System.Windows.Forms.Label()
        Me.lblWind10 = New System.Windows.Forms.Label()
        Me.lblWind11 = New System.Windows.Forms.Label()
        Me.lblWind12 = New System.Windows.Forms.Label()
        Me.lblWind13 = New System.Windows.Forms.Label()
        Me.lblWind14 = New System.Windows.Forms.Label()
        Me.lblWind15 = New System.Windows.Forms.Label()
        Me.lblWind16 = New System.Windows.Forms.Label()
        Me.lblWind17 = New System.Windows.Forms.Label()
        Me.lblWind18 = New System.Windows.Forms.Label()
        Me.picWindSpeed = New System.Windows.Forms.PictureBox()
        Me.lblWindFlagsClick = New System.Windows.Forms.Label()
        Me.grpCumulusBase = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lblCbase0to1 = New System.Windows.Forms.Label()
        Me.lblCbase1to2 = New System.Windows.Forms.Label()
        Me.lblCbase2to3 = New System.Windows.Forms.Label()
        Me.lblCbase3to4 = New System.Windows.Forms.Label()
        Me.lblCbase4to5 = New System.Windows.Forms.Label()
        Me.lblCbase5to6 = New System.Windows.Forms.Label()
        Me.lblCbase6to7 = New System.Windows.Forms.Label()
        Me.lblCbase7to8 = New System.Windows.Forms.Label()
        Me.lblCbase8to9 = New System.Windows.Forms.Label()
        Me.lblCbase9to10 = New System.Windows.Forms.Label()
        Me.trbCumulusBase = New System.Windows.Forms.TrackBar()
        Me.lblCBaseHeight = New System.Windows.Forms.Label()
        Me.lblFeet = New System.Windows.Forms.Label()
        Me.grpCumulusDensity = New System.Windows.Forms.GroupBox()
        Me.trbCumDensity = New System.Windows.Forms.TrackBar()
        Me.lblCumDensity = New System.Windows.Forms.Label()
        Me.lblCumDensityFew = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.lblCumDensitySct = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lblCumDensityBkn = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.lblCumDensityOvc = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.lblCumDensityInfo = New System.Windows.Forms.Label()
        Me.grpCumulusSize = New System.Windows.Forms.GroupBox()
        Me.trbCumulusSize = New System.Windows.Forms.TrackBar()
        Me.lblCumSize = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCumSizeLargest = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblCumSizeLarge = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblCumSizeMedium = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblCumSizeSmall = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblCumSizeSmaller = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblCumSizeSmallest = New System.Windows.Forms.Label()
        Me.grpHasTower = New System.Windows.Forms.GroupBox()
        Me.lblHasTower = New System.Windows.Forms.Label()
        Me.lblHasTowerYes = New System.Windows.Forms.Label()
        Me.lblHasTowerNo = New System.Windows.Forms.Label()
        Me.grpHasShower = New System.Windows.Forms.GroupBox()
        Me.lblHasShower = New System.Windows.Forms.Label()
        Me.lblHasShowerYes = New System.Windows.Forms.Label()
        Me.lblHasShowerNo = New System.Windows.Forms.Label()
        Me.lblFogEnd0 = New System.Windows.Forms.Label()
        Me.lblFogEnd5 = New System.Windows.Forms.Label()
        Me.lblFogEnd10 = New System.Windows.Forms.Label()
        Me.lblFogEnd15 = New System.Windows.Forms.Label()
        Me.lblFogEnd20 = New System.Windows.Forms.Label()
        Me.lblFogEnd25 = New System.Windows.Forms.Label()
        Me.lblFogEnd30 = New System.Windows.Forms.Label()
        Me.lblFogEnd35 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.lblFogEnd45 = New System.Windows.Forms.Label()
        Me.lblFogEnd50 = New System.Windows.Forms.Label()
        Me.lblFogEnd55 = New System.Windows.Forms.Label()
        Me.lblFogEnd60 = New System.Windows.Forms.Label()
        Me.lblFogEnd0to5 = New System.Windows.Forms.Label()
        Me.lblFogEnd5to10 = New System.Windows.Forms.Label()
        Me.lblFogEnd10to15 = New System.Windows.Forms.Label()
        Me.lblFogEnd15to20 = New System.Windows.Forms.Label()
        Me.lblFogEnd20to25 = New System.Windows.Forms.Label()
        Me.lblFogEnd25to30 = New System.Windows.Forms.Label()
        Me.lblFogEnd30to35 = New System.Windows.Forms.Label()
        Me.lblFogEnd35to40 = New System.Windows.Forms.Label()
        Me.lblFogEnd40to45 = New System.Windows.Forms.Label()
        Me.lblFogEnd45to50 = New System.Windows.Forms.Label()
        Me.lblFogEnd50to55 = New System.Windows.Forms.Label()
        Me.lblFogEnd55to60 = New System.Windows.Forms.Label()
        Me.trbFogEnd = New System.Windows.Forms.TrackBar()
        Me.lblFogEndValue = New System.Windows.Forms.Label()
        Me.lblFogEndKm = New System.Windows.Forms.Label()
        Me.grpFogZ = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.lblFogZ0to1 = New System.Windows.Forms.Label()
        Me.lblFogZ1to2 = New System.Windows.Forms.Label()
        Me.lblFogZ2to3 = New System.Windows.Forms.Label()
        Me.lblFogZ3to4 = New System.Windows.Forms.Label()
        Me.lblFogZ4to5 = New System.Windows.Forms.Label()
        Me.lblFogZ5to6 = New System.Windows.Forms.Label()
        Me.lblFogZ6to7 = New System.Windows.Forms.Label()
        Me.lblFogZ7to8 = New System.Windows.Forms.Label()
        Me.lblFogZ8to9 = New System.Windows.Forms.Label()
        Me.lblFogZ9to10 = New System.Windows.Forms.Label()
        Me.trbFogZ = New System.Windows.Forms.TrackBar()
        Me.lblFogZ = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.bgwAnim = New System.ComponentModel.BackgroundWorker()
        Me.trayicon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.grpSettings.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabType.SuspendLayout()
        Me.tabPressure.SuspendLayout()
        Me.tabTemperature.SuspendLayout()
        Me.tabWind.SuspendLayout()
        Me.tabCBase.SuspendLayout()
        Me.tabCDensity.SuspendLayout()
        Me.tabCSize.SuspendLayout()
        Me.tabHasTower.SuspendLayout()
        Me.tabHasShower.SuspendLayout()
        Me.tabFogEnd.SuspendLayout()
        Me.tabFogZ.SuspendLayout()
        Me.grpWeatherTypes.SuspendLayout()
        Me.grpSetPressure.SuspendLayout()
        Me.grpSetTemp.SuspendLayout()
        Me.grpSetWind.SuspendLayout()
        Me.grpWind.SuspendLayout()
        Me.grpCumulusBase.SuspendLayout()
        Me.grpCumulusDensity.SuspendLayout()
        Me.grpCumulusSize.SuspendLayout()
        Me.grpHasTower.SuspendLayout()
        Me.grpHasShower.SuspendLayout()
        Me.grpFogZ.SuspendLayout()
        CType(Me.trbBrushSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbWindSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWindSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbCumulusBase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbCumDensity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbCumulusSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbFogEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbFogZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1264, 24)
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.ToolStripSeparator4, Me.mnuOpen, Me.ToolStripSeparator1, Me.mnuSave, Me.mnuSaveAs, Me.ToolStripSeparator2, Me.mnuLoadBackground, Me.mnuLoadTorsatraBackground, Me.ToolStripSeparator3, Me.mnuSaveWXMap, Me.ToolStripSeparator5, Me.mnuFalconLoc, Me.ToolStripSeparator6, Me.mnuRecent0, Me.mnuRecent1, Me.mnuRecent2, Me.mnuRecent3, Me.mnuRecent4, Me.mnuRecent5, Me.mnuRecent6, Me.mnuRecent7, Me.mnuRecent8, Me.mnuRecent9, Me.mnuRecent10, Me.mnuRecent11})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Size = New System.Drawing.Size(223, 22)
        Me.mnuNew.Text = "New fMap"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(220, 6)
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpen.Text = "&Open..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(220, 6)
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(223, 22)
        Me.mnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(223, 22)
        Me.mnuSaveAs.Text = "Save &As..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(220, 6)
        '
        'mnuLoadBackground
        '
        Me.mnuLoadBackground.Name = "mnuLoadBackground"
        Me.mnuLoadBackground.Size = New System.Drawing.Size(223, 22)
        Me.mnuLoadBackground.Text = "Load own background..."
        '
        'mnuLoadTorsatraBackground
        '
        Me.mnuLoadTorsatraBackground.Name = "mnuLoadTorsatraBackground"
        Me.mnuLoadTorsatraBackground.Size = New System.Drawing.Size(223, 22)
        Me.mnuLoadTorsatraBackground.Text = "Load TORSATRA background"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(220, 6)
        '
        'mnuSaveWXMap
        '
        Me.mnuSaveWXMap.Name = "mnuSaveWXMap"
        Me.mnuSaveWXMap.Size = New System.Drawing.Size(223, 22)
        Me.mnuSaveWXMap.Text = "Save WX map..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(220, 6)
        '
        'mnuFalconLoc
        '
        Me.mnuFalconLoc.Name = "mnuFalconLoc"
        Me.mnuFalconLoc.Size = New System.Drawing.Size(223, 22)
        Me.mnuFalconLoc.Text = "Falcon location..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(220, 6)
        '
        'mnuRecent0
        '
        Me.mnuRecent0.Name = "mnuRecent0"
        Me.mnuRecent0.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent0.Text = "1 "
        '
        'mnuRecent1
        '
        Me.mnuRecent1.Name = "mnuRecent1"
        Me.mnuRecent1.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent1.Text = "2 "
        '
        'mnuRecent2
        '
        Me.mnuRecent2.Name = "mnuRecent2"
        Me.mnuRecent2.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent2.Text = "3 "
        '
        'mnuRecent3
        '
        Me.mnuRecent3.Name = "mnuRecent3"
        Me.mnuRecent3.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent3.Text = "4 "
        '
        'mnuRecent4
        '
        Me.mnuRecent4.Name = "mnuRecent4"
        Me.mnuRecent4.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent4.Text = "5 "
        '
        'mnuRecent5
        '
        Me.mnuRecent5.Name = "mnuRecent5"
        Me.mnuRecent5.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent5.Text = "6 "
        '
        'mnuRecent6
        '
        Me.mnuRecent6.Name = "mnuRecent6"
        Me.mnuRecent6.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent6.Text = "7 "
        '
        'mnuRecent7
        '
        Me.mnuRecent7.Name = "mnuRecent7"
        Me.mnuRecent7.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent7.Text = "8 "
        '
        'mnuRecent8
        '
        Me.mnuRecent8.Name = "mnuRecent8"
        Me.mnuRecent8.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent8.Text = "9 "
        '
        'mnuRecent9
        '
        Me.mnuRecent9.Name = "mnuRecent9"
        Me.mnuRecent9.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent9.Text = "10 "
        '
        'mnuRecent10
        '
        Me.mnuRecent10.Name = "mnuRecent10"
        Me.mnuRecent10.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent10.Text = "11 "
        '
        'mnuRecent11
        '
        Me.mnuRecent11.Name = "mnuRecent11"
        Me.mnuRecent11.Size = New System.Drawing.Size(223, 22)
        Me.mnuRecent11.Text = "12 "
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFalconLoc, Me.lblCurTheater, Me.lblFileVersion, Me.lblTheaterSize, Me.lblXcells, Me.lblYCells})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 963)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1264, 22)
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblFalconLoc
        '
        Me.lblFalconLoc.Name = "lblFalconLoc"
        Me.lblFalconLoc.Size = New System.Drawing.Size(10, 17)
        Me.lblFalconLoc.Text = ""
        '
        'lblCurTheater
        '
        Me.lblCurTheater.Name = "lblCurTheater"
        Me.lblCurTheater.Size = New System.Drawing.Size(10, 17)
        Me.lblCurTheater.Text = ""
        '
        'lblFileVersion
        '
        Me.lblFileVersion.Name = "lblFileVersion"
        Me.lblFileVersion.Size = New System.Drawing.Size(10, 17)
        Me.lblFileVersion.Text = ""
        '
        'lblTheaterSize
        '
        Me.lblTheaterSize.Name = "lblTheaterSize"
        Me.lblTheaterSize.Size = New System.Drawing.Size(10, 17)
        Me.lblTheaterSize.Text = ""
        '
        'lblXcells
        '
        Me.lblXcells.Name = "lblXcells"
        Me.lblXcells.Size = New System.Drawing.Size(10, 17)
        Me.lblXcells.Text = ""
        '
        'lblYCells
        '
        Me.lblYCells.Name = "lblYCells"
        Me.lblYCells.Size = New System.Drawing.Size(10, 17)
        Me.lblYCells.Text = ""
        '
        'Map1
        '
        Me.Map1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Map1.Location = New System.Drawing.Point(440, 24)
        Me.Map1.Name = "Map1"
        Me.Map1.Size = New System.Drawing.Size(824, 939)
        '
        'pnlSettings
        '
        Me.pnlSettings.Controls.Add(Me.grpSettings)
        Me.pnlSettings.Controls.Add(Me.btnBasicData)
        Me.pnlSettings.Controls.Add(Me.btnSetMove)
        Me.pnlSettings.Controls.Add(Me.lblMovement)
        Me.pnlSettings.Controls.Add(Me.btnAnimation)
        Me.pnlSettings.Controls.Add(Me.btnFalconLoc)
        Me.pnlSettings.Controls.Add(Me.lblAnimMin)
        Me.pnlSettings.Controls.Add(Me.lblCursorValue)
        Me.pnlSettings.Controls.Add(Me.lblTabX)
        Me.pnlSettings.Controls.Add(Me.lblTabY)
        Me.pnlSettings.Controls.Add(Me.lblValue)
        Me.pnlSettings.Controls.Add(Me.lblDate)
        Me.pnlSettings.Controls.Add(Me.numYear)
        Me.pnlSettings.Controls.Add(Me.numMonth)
        Me.pnlSettings.Controls.Add(Me.numDay)
        Me.pnlSettings.Controls.Add(Me.tabMain)
        Me.pnlSettings.AutoScroll = True
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSettings.Location = New System.Drawing.Point(0, 24)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(440, 939)
        '
        'grpSettings
        '
        Me.grpSettings.Controls.Add(Me.lblBrushSize)
        Me.grpSettings.Controls.Add(Me.trbBrushSize)
        Me.grpSettings.Controls.Add(Me.lblBrushS)
        Me.grpSettings.Controls.Add(Me.lblColorOpacity)
        Me.grpSettings.Controls.Add(Me.trbOpacity)
        Me.grpSettings.Controls.Add(Me.lblFillPerc)
        Me.grpSettings.Controls.Add(Me.chbShowGrid)
        Me.grpSettings.Controls.Add(Me.btnSunny)
        Me.grpSettings.Controls.Add(Me.btnFair)
        Me.grpSettings.Controls.Add(Me.btnPoor)
        Me.grpSettings.Controls.Add(Me.btnInclement)
        Me.grpSettings.Location = New System.Drawing.Point(6, 3)
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.Size = New System.Drawing.Size(410, 145)
        Me.grpSettings.TabIndex = 0
        Me.grpSettings.Text = "Settings"
        '
        'lblBrushSize
        '
        Me.lblBrushSize.Location = New System.Drawing.Point(6, 24)
        Me.lblBrushSize.Name = "lblBrushSize"
        Me.lblBrushSize.Size = New System.Drawing.Size(70, 13)
        Me.lblBrushSize.TabIndex = 0
        Me.lblBrushSize.Text = "Brush size"
        '
        'trbBrushSize
        '
        Me.trbBrushSize.Location = New System.Drawing.Point(80, 16)
        Me.trbBrushSize.Maximum = 25
        Me.trbBrushSize.Minimum = 1
        Me.trbBrushSize.Name = "trbBrushSize"
        Me.trbBrushSize.Size = New System.Drawing.Size(270, 45)
        Me.trbBrushSize.TabIndex = 1
        Me.trbBrushSize.TickFrequency = 1
        Me.trbBrushSize.Value = 1
        '
        'lblBrushS
        '
        Me.lblBrushS.Location = New System.Drawing.Point(356, 24)
        Me.lblBrushS.Name = "lblBrushS"
        Me.lblBrushS.Size = New System.Drawing.Size(40, 13)
        Me.lblBrushS.TabIndex = 2
        Me.lblBrushS.Text = "1"
        '
        'lblColorOpacity
        '
        Me.lblColorOpacity.Location = New System.Drawing.Point(6, 69)
        Me.lblColorOpacity.Name = "lblColorOpacity"
        Me.lblColorOpacity.Size = New System.Drawing.Size(70, 13)
        Me.lblColorOpacity.TabIndex = 3
        Me.lblColorOpacity.Text = "Opacity"
        '
        'trbOpacity
        '
        Me.trbOpacity.Location = New System.Drawing.Point(80, 61)
        Me.trbOpacity.Maximum = 255
        Me.trbOpacity.Minimum = 0
        Me.trbOpacity.Name = "trbOpacity"
        Me.trbOpacity.Size = New System.Drawing.Size(270, 45)
        Me.trbOpacity.TabIndex = 4
        Me.trbOpacity.TickFrequency = 16
        Me.trbOpacity.Value = 127
        '
        'lblFillPerc
        '
        Me.lblFillPerc.Location = New System.Drawing.Point(356, 69)
        Me.lblFillPerc.Name = "lblFillPerc"
        Me.lblFillPerc.Size = New System.Drawing.Size(40, 13)
        Me.lblFillPerc.TabIndex = 5
        Me.lblFillPerc.Text = "50%"
        '
        'chbShowGrid
        '
        Me.chbShowGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbShowGrid.Checked = True
        Me.chbShowGrid.Location = New System.Drawing.Point(9, 112)
        Me.chbShowGrid.Name = "chbShowGrid"
        Me.chbShowGrid.Size = New System.Drawing.Size(80, 17)
        Me.chbShowGrid.TabIndex = 6
        Me.chbShowGrid.Text = "Show grid"
        Me.chbShowGrid.UseVisualStyleBackColor = True
        '
        'btnSunny
        '
        Me.btnSunny.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnSunny.Location = New System.Drawing.Point(95, 108)
        Me.btnSunny.Name = "btnSunny"
        Me.btnSunny.Size = New System.Drawing.Size(72, 23)
        Me.btnSunny.TabIndex = 7
        Me.btnSunny.Text = "Sunny"
        Me.btnSunny.UseVisualStyleBackColor = False
        '
        'btnFair
        '
        Me.btnFair.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnFair.Location = New System.Drawing.Point(172, 108)
        Me.btnFair.Name = "btnFair"
        Me.btnFair.Size = New System.Drawing.Size(72, 23)
        Me.btnFair.TabIndex = 8
        Me.btnFair.Text = "Fair"
        Me.btnFair.UseVisualStyleBackColor = False
        '
        'btnPoor
        '
        Me.btnPoor.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnPoor.Location = New System.Drawing.Point(249, 108)
        Me.btnPoor.Name = "btnPoor"
        Me.btnPoor.Size = New System.Drawing.Size(72, 23)
        Me.btnPoor.TabIndex = 9
        Me.btnPoor.Text = "Poor"
        Me.btnPoor.UseVisualStyleBackColor = False
        '
        'btnInclement
        '
        Me.btnInclement.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnInclement.Location = New System.Drawing.Point(326, 108)
        Me.btnInclement.Name = "btnInclement"
        Me.btnInclement.Size = New System.Drawing.Size(72, 23)
        Me.btnInclement.TabIndex = 10
        Me.btnInclement.Text = "Inclement"
        Me.btnInclement.UseVisualStyleBackColor = False
        '
        'btnBasicData
        '
        Me.btnBasicData.Location = New System.Drawing.Point(9, 154)
        Me.btnBasicData.Name = "btnBasicData"
        Me.btnBasicData.Size = New System.Drawing.Size(110, 23)
        Me.btnBasicData.TabIndex = 1
        Me.btnBasicData.Text = "Basic data..."
        Me.btnBasicData.UseVisualStyleBackColor = True
        '
        'btnSetMove
        '
        Me.btnSetMove.Location = New System.Drawing.Point(125, 154)
        Me.btnSetMove.Name = "btnSetMove"
        Me.btnSetMove.Size = New System.Drawing.Size(110, 23)
        Me.btnSetMove.TabIndex = 2
        Me.btnSetMove.Text = "Set movement..."
        Me.btnSetMove.UseVisualStyleBackColor = True
        '
        'lblMovement
        '
        Me.lblMovement.Location = New System.Drawing.Point(241, 159)
        Me.lblMovement.Name = "lblMovement"
        Me.lblMovement.Size = New System.Drawing.Size(175, 13)
        Me.lblMovement.TabIndex = 3
        Me.lblMovement.Text = ""
        '
        'btnAnimation
        '
        Me.btnAnimation.Location = New System.Drawing.Point(9, 183)
        Me.btnAnimation.Name = "btnAnimation"
        Me.btnAnimation.Size = New System.Drawing.Size(110, 23)
        Me.btnAnimation.TabIndex = 4
        Me.btnAnimation.Text = "Run Animation"
        Me.btnAnimation.UseVisualStyleBackColor = True
        '
        'btnFalconLoc
        '
        Me.btnFalconLoc.Location = New System.Drawing.Point(125, 183)
        Me.btnFalconLoc.Name = "btnFalconLoc"
        Me.btnFalconLoc.Size = New System.Drawing.Size(110, 23)
        Me.btnFalconLoc.TabIndex = 5
        Me.btnFalconLoc.Text = "Falcon location"
        Me.btnFalconLoc.UseVisualStyleBackColor = True
        '
        'lblAnimMin
        '
        Me.lblAnimMin.Location = New System.Drawing.Point(241, 188)
        Me.lblAnimMin.Name = "lblAnimMin"
        Me.lblAnimMin.Size = New System.Drawing.Size(175, 13)
        Me.lblAnimMin.TabIndex = 6
        Me.lblAnimMin.Text = ""
        '
        'lblCursorValue
        '
        Me.lblCursorValue.Location = New System.Drawing.Point(6, 214)
        Me.lblCursorValue.Name = "lblCursorValue"
        Me.lblCursorValue.Size = New System.Drawing.Size(300, 13)
        Me.lblCursorValue.TabIndex = 7
        Me.lblCursorValue.Text = ""
        '
        'lblTabX
        '
        Me.lblTabX.Location = New System.Drawing.Point(312, 214)
        Me.lblTabX.Name = "lblTabX"
        Me.lblTabX.Size = New System.Drawing.Size(50, 13)
        Me.lblTabX.TabIndex = 8
        Me.lblTabX.Text = ""
        '
        'lblTabY
        '
        Me.lblTabY.Location = New System.Drawing.Point(366, 214)
        Me.lblTabY.Name = "lblTabY"
        Me.lblTabY.Size = New System.Drawing.Size(50, 13)
        Me.lblTabY.TabIndex = 9
        Me.lblTabY.Text = ""
        '
        'lblValue
        '
        Me.lblValue.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValue.Location = New System.Drawing.Point(6, 232)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(410, 20)
        Me.lblValue.TabIndex = 10
        Me.lblValue.Text = ""
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(6, 262)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(40, 13)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "Date"
        '
        'numYear
        '
        Me.numYear.Location = New System.Drawing.Point(52, 258)
        Me.numYear.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.numYear.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.numYear.Name = "numYear"
        Me.numYear.Size = New System.Drawing.Size(60, 20)
        Me.numYear.TabIndex = 12
        Me.numYear.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'numMonth
        '
        Me.numMonth.Location = New System.Drawing.Point(118, 258)
        Me.numMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.numMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMonth.Name = "numMonth"
        Me.numMonth.Size = New System.Drawing.Size(45, 20)
        Me.numMonth.TabIndex = 13
        Me.numMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numDay
        '
        Me.numDay.Location = New System.Drawing.Point(169, 258)
        Me.numDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.numDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numDay.Name = "numDay"
        Me.numDay.Size = New System.Drawing.Size(45, 20)
        Me.numDay.TabIndex = 14
        Me.numDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabType)
        Me.tabMain.Controls.Add(Me.tabPressure)
        Me.tabMain.Controls.Add(Me.tabTemperature)
        Me.tabMain.Controls.Add(Me.tabWind)
        Me.tabMain.Controls.Add(Me.tabCBase)
        Me.tabMain.Controls.Add(Me.tabCDensity)
        Me.tabMain.Controls.Add(Me.tabCSize)
        Me.tabMain.Controls.Add(Me.tabHasTower)
        Me.tabMain.Controls.Add(Me.tabHasShower)
        Me.tabMain.Controls.Add(Me.tabFogEnd)
        Me.tabMain.Controls.Add(Me.tabFogZ)
        Me.tabMain.Location = New System.Drawing.Point(6, 286)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(410, 640)
        Me.tabMain.TabIndex = 15
        '
        'tabType
        '
        Me.tabType.Controls.Add(Me.grpWeatherTypes)
        Me.tabType.Location = New System.Drawing.Point(4, 40)
        Me.tabType.Name = "tabType"
        Me.tabType.Padding = New System.Windows.Forms.Padding(3)
        Me.tabType.Size = New System.Drawing.Size(402, 596)
        Me.tabType.TabIndex = 0
        Me.tabType.Text = "Type"
        Me.tabType.UseVisualStyleBackColor = True
        '
        'tabPressure
        '
        Me.tabPressure.Controls.Add(Me.grpSetPressure)
        Me.tabPressure.Location = New System.Drawing.Point(4, 40)
        Me.tabPressure.Name = "tabPressure"
        Me.tabPressure.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPressure.Size = New System.Drawing.Size(402, 596)
        Me.tabPressure.TabIndex = 1
        Me.tabPressure.Text = "Pressure"
        Me.tabPressure.UseVisualStyleBackColor = True
        '
        'tabTemperature
        '
        Me.tabTemperature.Controls.Add(Me.grpSetTemp)
        Me.tabTemperature.Location = New System.Drawing.Point(4, 40)
        Me.tabTemperature.Name = "tabTemperature"
        Me.tabTemperature.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTemperature.Size = New System.Drawing.Size(402, 596)
        Me.tabTemperature.TabIndex = 2
        Me.tabTemperature.Text = "Temp."
        Me.tabTemperature.UseVisualStyleBackColor = True
        '
        'tabWind
        '
        Me.tabWind.Controls.Add(Me.grpSetWind)
        Me.tabWind.Controls.Add(Me.grpWind)
        Me.tabWind.Location = New System.Drawing.Point(4, 40)
        Me.tabWind.Name = "tabWind"
        Me.tabWind.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWind.Size = New System.Drawing.Size(402, 596)
        Me.tabWind.TabIndex = 3
        Me.tabWind.Text = "Wind"
        Me.tabWind.UseVisualStyleBackColor = True
        '
        'tabCBase
        '
        Me.tabCBase.Controls.Add(Me.grpCumulusBase)
        Me.tabCBase.Location = New System.Drawing.Point(4, 40)
        Me.tabCBase.Name = "tabCBase"
        Me.tabCBase.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCBase.Size = New System.Drawing.Size(402, 596)
        Me.tabCBase.TabIndex = 4
        Me.tabCBase.Text = "Base"
        Me.tabCBase.UseVisualStyleBackColor = True
        '
        'tabCDensity
        '
        Me.tabCDensity.Controls.Add(Me.grpCumulusDensity)
        Me.tabCDensity.Location = New System.Drawing.Point(4, 40)
        Me.tabCDensity.Name = "tabCDensity"
        Me.tabCDensity.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCDensity.Size = New System.Drawing.Size(402, 596)
        Me.tabCDensity.TabIndex = 5
        Me.tabCDensity.Text = "Density"
        Me.tabCDensity.UseVisualStyleBackColor = True
        '
        'tabCSize
        '
        Me.tabCSize.Controls.Add(Me.grpCumulusSize)
        Me.tabCSize.Location = New System.Drawing.Point(4, 40)
        Me.tabCSize.Name = "tabCSize"
        Me.tabCSize.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCSize.Size = New System.Drawing.Size(402, 596)
        Me.tabCSize.TabIndex = 6
        Me.tabCSize.Text = "Size"
        Me.tabCSize.UseVisualStyleBackColor = True
        '
        'tabHasTower
        '
        Me.tabHasTower.Controls.Add(Me.grpHasTower)
        Me.tabHasTower.Location = New System.Drawing.Point(4, 40)
        Me.tabHasTower.Name = "tabHasTower"
        Me.tabHasTower.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHasTower.Size = New System.Drawing.Size(402, 596)
        Me.tabHasTower.TabIndex = 7
        Me.tabHasTower.Text = "Towers"
        Me.tabHasTower.UseVisualStyleBackColor = True
        '
        'tabHasShower
        '
        Me.tabHasShower.Controls.Add(Me.grpHasShower)
        Me.tabHasShower.Location = New System.Drawing.Point(4, 40)
        Me.tabHasShower.Name = "tabHasShower"
        Me.tabHasShower.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHasShower.Size = New System.Drawing.Size(402, 596)
        Me.tabHasShower.TabIndex = 8
        Me.tabHasShower.Text = "Showers"
        Me.tabHasShower.UseVisualStyleBackColor = True
        '
        'tabFogEnd
        '
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd0)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd5)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd10)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd15)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd20)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd25)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd30)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd35)
        Me.tabFogEnd.Controls.Add(Me.Label60)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd45)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd50)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd55)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd60)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd0to5)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd5to10)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd10to15)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd15to20)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd20to25)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd25to30)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd30to35)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd35to40)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd40to45)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd45to50)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd50to55)
        Me.tabFogEnd.Controls.Add(Me.lblFogEnd55to60)
        Me.tabFogEnd.Controls.Add(Me.trbFogEnd)
        Me.tabFogEnd.Controls.Add(Me.lblFogEndValue)
        Me.tabFogEnd.Controls.Add(Me.lblFogEndKm)
        Me.tabFogEnd.Location = New System.Drawing.Point(4, 40)
        Me.tabFogEnd.Name = "tabFogEnd"
        Me.tabFogEnd.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFogEnd.Size = New System.Drawing.Size(402, 596)
        Me.tabFogEnd.TabIndex = 9
        Me.tabFogEnd.Text = "Fog end"
        Me.tabFogEnd.UseVisualStyleBackColor = True
        '
        'tabFogZ
        '
        Me.tabFogZ.Controls.Add(Me.grpFogZ)
        Me.tabFogZ.Location = New System.Drawing.Point(4, 40)
        Me.tabFogZ.Name = "tabFogZ"
        Me.tabFogZ.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFogZ.Size = New System.Drawing.Size(402, 596)
        Me.tabFogZ.TabIndex = 10
        Me.tabFogZ.Text = "Fog alt."
        Me.tabFogZ.UseVisualStyleBackColor = True
        '
        'grpWeatherTypes
        '
        Me.grpWeatherTypes.Controls.Add(Me.cboWeatherType)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel1)
        Me.grpWeatherTypes.Controls.Add(Me.lblType_1)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel2)
        Me.grpWeatherTypes.Controls.Add(Me.lblType_2)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel3)
        Me.grpWeatherTypes.Controls.Add(Me.lblType_3)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel4)
        Me.grpWeatherTypes.Controls.Add(Me.lblType_4)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel5)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel6)
        Me.grpWeatherTypes.Controls.Add(Me.WeatherTypeLabel7)
        Me.grpWeatherTypes.Location = New System.Drawing.Point(6, 6)
        Me.grpWeatherTypes.Name = "grpWeatherTypes"
        Me.grpWeatherTypes.Size = New System.Drawing.Size(390, 250)
        Me.grpWeatherTypes.TabIndex = 0
        Me.grpWeatherTypes.Text = "Weather type"
        '
        'cboWeatherType
        '
        Me.cboWeatherType.Items.AddRange(New Object() {"Sunny", "Fair", "Poor", "Inclement"})
        Me.cboWeatherType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWeatherType.FormattingEnabled = True
        Me.cboWeatherType.Location = New System.Drawing.Point(16, 24)
        Me.cboWeatherType.Name = "cboWeatherType"
        Me.cboWeatherType.Size = New System.Drawing.Size(150, 21)
        Me.cboWeatherType.TabIndex = 0
        '
        'WeatherTypeLabel1
        '
        Me.WeatherTypeLabel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel1.Location = New System.Drawing.Point(16, 60)
        Me.WeatherTypeLabel1.Name = "WeatherTypeLabel1"
        Me.WeatherTypeLabel1.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel1.TabIndex = 1
        Me.WeatherTypeLabel1.Text = ""
        '
        'lblType_1
        '
        Me.lblType_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblType_1.Location = New System.Drawing.Point(62, 63)
        Me.lblType_1.Name = "lblType_1"
        Me.lblType_1.Size = New System.Drawing.Size(100, 13)
        Me.lblType_1.TabIndex = 2
        Me.lblType_1.Text = "Sunny"
        '
        'WeatherTypeLabel2
        '
        Me.WeatherTypeLabel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel2.Location = New System.Drawing.Point(16, 90)
        Me.WeatherTypeLabel2.Name = "WeatherTypeLabel2"
        Me.WeatherTypeLabel2.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel2.TabIndex = 3
        Me.WeatherTypeLabel2.Text = ""
        '
        'lblType_2
        '
        Me.lblType_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblType_2.Location = New System.Drawing.Point(62, 93)
        Me.lblType_2.Name = "lblType_2"
        Me.lblType_2.Size = New System.Drawing.Size(100, 13)
        Me.lblType_2.TabIndex = 4
        Me.lblType_2.Text = "Fair"
        '
        'WeatherTypeLabel3
        '
        Me.WeatherTypeLabel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel3.Location = New System.Drawing.Point(16, 120)
        Me.WeatherTypeLabel3.Name = "WeatherTypeLabel3"
        Me.WeatherTypeLabel3.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel3.TabIndex = 5
        Me.WeatherTypeLabel3.Text = ""
        '
        'lblType_3
        '
        Me.lblType_3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblType_3.Location = New System.Drawing.Point(62, 123)
        Me.lblType_3.Name = "lblType_3"
        Me.lblType_3.Size = New System.Drawing.Size(100, 13)
        Me.lblType_3.TabIndex = 6
        Me.lblType_3.Text = "Poor"
        '
        'WeatherTypeLabel4
        '
        Me.WeatherTypeLabel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel4.Location = New System.Drawing.Point(16, 150)
        Me.WeatherTypeLabel4.Name = "WeatherTypeLabel4"
        Me.WeatherTypeLabel4.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel4.TabIndex = 7
        Me.WeatherTypeLabel4.Text = ""
        '
        'lblType_4
        '
        Me.lblType_4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblType_4.Location = New System.Drawing.Point(62, 153)
        Me.lblType_4.Name = "lblType_4"
        Me.lblType_4.Size = New System.Drawing.Size(100, 13)
        Me.lblType_4.TabIndex = 8
        Me.lblType_4.Text = "Inclement"
        '
        'WeatherTypeLabel5
        '
        Me.WeatherTypeLabel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel5.Location = New System.Drawing.Point(16, 190)
        Me.WeatherTypeLabel5.Name = "WeatherTypeLabel5"
        Me.WeatherTypeLabel5.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel5.TabIndex = 9
        Me.WeatherTypeLabel5.Text = ""
        '
        'WeatherTypeLabel6
        '
        Me.WeatherTypeLabel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel6.Location = New System.Drawing.Point(62, 190)
        Me.WeatherTypeLabel6.Name = "WeatherTypeLabel6"
        Me.WeatherTypeLabel6.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel6.TabIndex = 10
        Me.WeatherTypeLabel6.Text = ""
        '
        'WeatherTypeLabel7
        '
        Me.WeatherTypeLabel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WeatherTypeLabel7.Location = New System.Drawing.Point(108, 190)
        Me.WeatherTypeLabel7.Name = "WeatherTypeLabel7"
        Me.WeatherTypeLabel7.Size = New System.Drawing.Size(40, 20)
        Me.WeatherTypeLabel7.TabIndex = 11
        Me.WeatherTypeLabel7.Text = ""
        '
        'grpSetPressure
        '
        Me.grpSetPressure.Controls.Add(Me.lblHpa)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel950)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel960)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel970)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel980)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel990)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1000)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1010)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1020)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1030)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1040)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1050)
        Me.grpSetPressure.Controls.Add(Me.HpaLabel1060)
        Me.grpSetPressure.Controls.Add(Me.lblPressM1)
        Me.grpSetPressure.Controls.Add(Me.lblPress0)
        Me.grpSetPressure.Controls.Add(Me.lblPress1)
        Me.grpSetPressure.Controls.Add(Me.lblPress2)
        Me.grpSetPressure.Controls.Add(Me.lblPress3)
        Me.grpSetPressure.Controls.Add(Me.lblPress4)
        Me.grpSetPressure.Controls.Add(Me.lblPress5)
        Me.grpSetPressure.Controls.Add(Me.lblPress6)
        Me.grpSetPressure.Controls.Add(Me.lblPress7)
        Me.grpSetPressure.Controls.Add(Me.lblPress8)
        Me.grpSetPressure.Controls.Add(Me.lblPress9)
        Me.grpSetPressure.Controls.Add(Me.lblPress10)
        Me.grpSetPressure.Controls.Add(Me.lblPress11)
        Me.grpSetPressure.Controls.Add(Me.lblPress12)
        Me.grpSetPressure.Controls.Add(Me.lblPress13)
        Me.grpSetPressure.Controls.Add(Me.lblPress14)
        Me.grpSetPressure.Controls.Add(Me.lblPress15)
        Me.grpSetPressure.Controls.Add(Me.lblPress16)
        Me.grpSetPressure.Controls.Add(Me.lblPressHpaVal)
        Me.grpSetPressure.Controls.Add(Me.trbPressure)
        Me.grpSetPressure.Controls.Add(Me.lblPressInVal)
        Me.grpSetPressure.Controls.Add(Me.lblInHg)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel28Point05)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel28Point35)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel28Point64)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel28Point94)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel29Point23)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel29Point53)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel29Point83)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel30Point12)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel30Point42)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel30Point71)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel31Point01)
        Me.grpSetPressure.Controls.Add(Me.InHgLabel31Point30)
        Me.grpSetPressure.Location = New System.Drawing.Point(6, 6)
        Me.grpSetPressure.Name = "grpSetPressure"
        Me.grpSetPressure.Size = New System.Drawing.Size(390, 580)
        Me.grpSetPressure.TabIndex = 0
        Me.grpSetPressure.Text = "Pressure"
        '
        'lblHpa
        '
        Me.lblHpa.Location = New System.Drawing.Point(16, 14)
        Me.lblHpa.Name = "lblHpa"
        Me.lblHpa.Size = New System.Drawing.Size(40, 13)
        Me.lblHpa.TabIndex = 0
        Me.lblHpa.Text = "hPa"
        '
        'HpaLabel950
        '
        Me.HpaLabel950.Location = New System.Drawing.Point(16, 508)
        Me.HpaLabel950.Name = "HpaLabel950"
        Me.HpaLabel950.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel950.TabIndex = 1
        Me.HpaLabel950.Text = "950"
        '
        'HpaLabel960
        '
        Me.HpaLabel960.Location = New System.Drawing.Point(16, 465)
        Me.HpaLabel960.Name = "HpaLabel960"
        Me.HpaLabel960.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel960.TabIndex = 2
        Me.HpaLabel960.Text = "960"
        '
        'HpaLabel970
        '
        Me.HpaLabel970.Location = New System.Drawing.Point(16, 422)
        Me.HpaLabel970.Name = "HpaLabel970"
        Me.HpaLabel970.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel970.TabIndex = 3
        Me.HpaLabel970.Text = "970"
        '
        'HpaLabel980
        '
        Me.HpaLabel980.Location = New System.Drawing.Point(16, 379)
        Me.HpaLabel980.Name = "HpaLabel980"
        Me.HpaLabel980.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel980.TabIndex = 4
        Me.HpaLabel980.Text = "980"
        '
        'HpaLabel990
        '
        Me.HpaLabel990.Location = New System.Drawing.Point(16, 336)
        Me.HpaLabel990.Name = "HpaLabel990"
        Me.HpaLabel990.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel990.TabIndex = 5
        Me.HpaLabel990.Text = "990"
        '
        'HpaLabel1000
        '
        Me.HpaLabel1000.Location = New System.Drawing.Point(16, 293)
        Me.HpaLabel1000.Name = "HpaLabel1000"
        Me.HpaLabel1000.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1000.TabIndex = 6
        Me.HpaLabel1000.Text = "1000"
        '
        'HpaLabel1010
        '
        Me.HpaLabel1010.Location = New System.Drawing.Point(16, 250)
        Me.HpaLabel1010.Name = "HpaLabel1010"
        Me.HpaLabel1010.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1010.TabIndex = 7
        Me.HpaLabel1010.Text = "1010"
        '
        'HpaLabel1020
        '
        Me.HpaLabel1020.Location = New System.Drawing.Point(16, 207)
        Me.HpaLabel1020.Name = "HpaLabel1020"
        Me.HpaLabel1020.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1020.TabIndex = 8
        Me.HpaLabel1020.Text = "1020"
        '
        'HpaLabel1030
        '
        Me.HpaLabel1030.Location = New System.Drawing.Point(16, 164)
        Me.HpaLabel1030.Name = "HpaLabel1030"
        Me.HpaLabel1030.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1030.TabIndex = 9
        Me.HpaLabel1030.Text = "1030"
        '
        'HpaLabel1040
        '
        Me.HpaLabel1040.Location = New System.Drawing.Point(16, 121)
        Me.HpaLabel1040.Name = "HpaLabel1040"
        Me.HpaLabel1040.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1040.TabIndex = 10
        Me.HpaLabel1040.Text = "1040"
        '
        'HpaLabel1050
        '
        Me.HpaLabel1050.Location = New System.Drawing.Point(16, 78)
        Me.HpaLabel1050.Name = "HpaLabel1050"
        Me.HpaLabel1050.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1050.TabIndex = 11
        Me.HpaLabel1050.Text = "1050"
        '
        'HpaLabel1060
        '
        Me.HpaLabel1060.Location = New System.Drawing.Point(16, 35)
        Me.HpaLabel1060.Name = "HpaLabel1060"
        Me.HpaLabel1060.Size = New System.Drawing.Size(40, 13)
        Me.HpaLabel1060.TabIndex = 12
        Me.HpaLabel1060.Text = "1060"
        '
        'lblPressM1
        '
        Me.lblPressM1.Location = New System.Drawing.Point(60, 428)
        Me.lblPressM1.Name = "lblPressM1"
        Me.lblPressM1.Size = New System.Drawing.Size(30, 86)
        Me.lblPressM1.TabIndex = 13
        Me.lblPressM1.Text = ""
        '
        'lblPress0
        '
        Me.lblPress0.Location = New System.Drawing.Point(60, 406)
        Me.lblPress0.Name = "lblPress0"
        Me.lblPress0.Size = New System.Drawing.Size(30, 22)
        Me.lblPress0.TabIndex = 14
        Me.lblPress0.Text = ""
        '
        'lblPress1
        '
        Me.lblPress1.Location = New System.Drawing.Point(60, 385)
        Me.lblPress1.Name = "lblPress1"
        Me.lblPress1.Size = New System.Drawing.Size(30, 21)
        Me.lblPress1.TabIndex = 15
        Me.lblPress1.Text = ""
        '
        'lblPress2
        '
        Me.lblPress2.Location = New System.Drawing.Point(60, 364)
        Me.lblPress2.Name = "lblPress2"
        Me.lblPress2.Size = New System.Drawing.Size(30, 21)
        Me.lblPress2.TabIndex = 16
        Me.lblPress2.Text = ""
        '
        'lblPress3
        '
        Me.lblPress3.Location = New System.Drawing.Point(60, 342)
        Me.lblPress3.Name = "lblPress3"
        Me.lblPress3.Size = New System.Drawing.Size(30, 22)
        Me.lblPress3.TabIndex = 17
        Me.lblPress3.Text = ""
        '
        'lblPress4
        '
        Me.lblPress4.Location = New System.Drawing.Point(60, 320)
        Me.lblPress4.Name = "lblPress4"
        Me.lblPress4.Size = New System.Drawing.Size(30, 22)
        Me.lblPress4.TabIndex = 18
        Me.lblPress4.Text = ""
        '
        'lblPress5
        '
        Me.lblPress5.Location = New System.Drawing.Point(60, 299)
        Me.lblPress5.Name = "lblPress5"
        Me.lblPress5.Size = New System.Drawing.Size(30, 21)
        Me.lblPress5.TabIndex = 19
        Me.lblPress5.Text = ""
        '
        'lblPress6
        '
        Me.lblPress6.Location = New System.Drawing.Point(60, 278)
        Me.lblPress6.Name = "lblPress6"
        Me.lblPress6.Size = New System.Drawing.Size(30, 21)
        Me.lblPress6.TabIndex = 20
        Me.lblPress6.Text = ""
        '
        'lblPress7
        '
        Me.lblPress7.Location = New System.Drawing.Point(60, 256)
        Me.lblPress7.Name = "lblPress7"
        Me.lblPress7.Size = New System.Drawing.Size(30, 22)
        Me.lblPress7.TabIndex = 21
        Me.lblPress7.Text = ""
        '
        'lblPress8
        '
        Me.lblPress8.Location = New System.Drawing.Point(60, 234)
        Me.lblPress8.Name = "lblPress8"
        Me.lblPress8.Size = New System.Drawing.Size(30, 22)
        Me.lblPress8.TabIndex = 22
        Me.lblPress8.Text = ""
        '
        'lblPress9
        '
        Me.lblPress9.Location = New System.Drawing.Point(60, 213)
        Me.lblPress9.Name = "lblPress9"
        Me.lblPress9.Size = New System.Drawing.Size(30, 21)
        Me.lblPress9.TabIndex = 23
        Me.lblPress9.Text = ""
        '
        'lblPress10
        '
        Me.lblPress10.Location = New System.Drawing.Point(60, 192)
        Me.lblPress10.Name = "lblPress10"
        Me.lblPress10.Size = New System.Drawing.Size(30, 21)
        Me.lblPress10.TabIndex = 24
        Me.lblPress10.Text = ""
        '
        'lblPress11
        '
        Me.lblPress11.Location = New System.Drawing.Point(60, 170)
        Me.lblPress11.Name = "lblPress11"
        Me.lblPress11.Size = New System.Drawing.Size(30, 22)
        Me.lblPress11.TabIndex = 25
        Me.lblPress11.Text = ""
        '
        'lblPress12
        '
        Me.lblPress12.Location = New System.Drawing.Point(60, 148)
        Me.lblPress12.Name = "lblPress12"
        Me.lblPress12.Size = New System.Drawing.Size(30, 22)
        Me.lblPress12.TabIndex = 26
        Me.lblPress12.Text = ""
        '
        'lblPress13
        '
        Me.lblPress13.Location = New System.Drawing.Point(60, 127)
        Me.lblPress13.Name = "lblPress13"
        Me.lblPress13.Size = New System.Drawing.Size(30, 21)
        Me.lblPress13.TabIndex = 27
        Me.lblPress13.Text = ""
        '
        'lblPress14
        '
        Me.lblPress14.Location = New System.Drawing.Point(60, 106)
        Me.lblPress14.Name = "lblPress14"
        Me.lblPress14.Size = New System.Drawing.Size(30, 21)
        Me.lblPress14.TabIndex = 28
        Me.lblPress14.Text = ""
        '
        'lblPress15
        '
        Me.lblPress15.Location = New System.Drawing.Point(60, 84)
        Me.lblPress15.Name = "lblPress15"
        Me.lblPress15.Size = New System.Drawing.Size(30, 22)
        Me.lblPress15.TabIndex = 29
        Me.lblPress15.Text = ""
        '
        'lblPress16
        '
        Me.lblPress16.Location = New System.Drawing.Point(60, 41)
        Me.lblPress16.Name = "lblPress16"
        Me.lblPress16.Size = New System.Drawing.Size(30, 43)
        Me.lblPress16.TabIndex = 30
        Me.lblPress16.Text = ""
        '
        'lblPressHpaVal
        '
        Me.lblPressHpaVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPressHpaVal.Location = New System.Drawing.Point(100, 237)
        Me.lblPressHpaVal.Name = "lblPressHpaVal"
        Me.lblPressHpaVal.Size = New System.Drawing.Size(60, 20)
        Me.lblPressHpaVal.TabIndex = 31
        Me.lblPressHpaVal.Text = "1013"
        '
        'trbPressure
        '
        Me.trbPressure.Location = New System.Drawing.Point(170, 30)
        Me.trbPressure.Maximum = 1060
        Me.trbPressure.Minimum = 950
        Me.trbPressure.Name = "trbPressure"
        Me.trbPressure.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbPressure.Size = New System.Drawing.Size(45, 500)
        Me.trbPressure.TabIndex = 32
        Me.trbPressure.TickFrequency = 10
        Me.trbPressure.Value = 1013
        '
        'lblPressInVal
        '
        Me.lblPressInVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPressInVal.Location = New System.Drawing.Point(243, 237)
        Me.lblPressInVal.Name = "lblPressInVal"
        Me.lblPressInVal.Size = New System.Drawing.Size(60, 20)
        Me.lblPressInVal.TabIndex = 33
        Me.lblPressInVal.Text = "29.91"
        '
        'lblInHg
        '
        Me.lblInHg.Location = New System.Drawing.Point(320, 14)
        Me.lblInHg.Name = "lblInHg"
        Me.lblInHg.Size = New System.Drawing.Size(40, 13)
        Me.lblInHg.TabIndex = 34
        Me.lblInHg.Text = "inHg"
        '
        'InHgLabel28Point05
        '
        Me.InHgLabel28Point05.Location = New System.Drawing.Point(320, 508)
        Me.InHgLabel28Point05.Name = "InHgLabel28Point05"
        Me.InHgLabel28Point05.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel28Point05.TabIndex = 35
        Me.InHgLabel28Point05.Text = "28.05"
        '
        'InHgLabel28Point35
        '
        Me.InHgLabel28Point35.Location = New System.Drawing.Point(320, 465)
        Me.InHgLabel28Point35.Name = "InHgLabel28Point35"
        Me.InHgLabel28Point35.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel28Point35.TabIndex = 36
        Me.InHgLabel28Point35.Text = "28.35"
        '
        'InHgLabel28Point64
        '
        Me.InHgLabel28Point64.Location = New System.Drawing.Point(320, 422)
        Me.InHgLabel28Point64.Name = "InHgLabel28Point64"
        Me.InHgLabel28Point64.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel28Point64.TabIndex = 37
        Me.InHgLabel28Point64.Text = "28.64"
        '
        'InHgLabel28Point94
        '
        Me.InHgLabel28Point94.Location = New System.Drawing.Point(320, 379)
        Me.InHgLabel28Point94.Name = "InHgLabel28Point94"
        Me.InHgLabel28Point94.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel28Point94.TabIndex = 38
        Me.InHgLabel28Point94.Text = "28.94"
        '
        'InHgLabel29Point23
        '
        Me.InHgLabel29Point23.Location = New System.Drawing.Point(320, 336)
        Me.InHgLabel29Point23.Name = "InHgLabel29Point23"
        Me.InHgLabel29Point23.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel29Point23.TabIndex = 39
        Me.InHgLabel29Point23.Text = "29.23"
        '
        'InHgLabel29Point53
        '
        Me.InHgLabel29Point53.Location = New System.Drawing.Point(320, 293)
        Me.InHgLabel29Point53.Name = "InHgLabel29Point53"
        Me.InHgLabel29Point53.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel29Point53.TabIndex = 40
        Me.InHgLabel29Point53.Text = "29.53"
        '
        'InHgLabel29Point83
        '
        Me.InHgLabel29Point83.Location = New System.Drawing.Point(320, 250)
        Me.InHgLabel29Point83.Name = "InHgLabel29Point83"
        Me.InHgLabel29Point83.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel29Point83.TabIndex = 41
        Me.InHgLabel29Point83.Text = "29.83"
        '
        'InHgLabel30Point12
        '
        Me.InHgLabel30Point12.Location = New System.Drawing.Point(320, 207)
        Me.InHgLabel30Point12.Name = "InHgLabel30Point12"
        Me.InHgLabel30Point12.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel30Point12.TabIndex = 42
        Me.InHgLabel30Point12.Text = "30.12"
        '
        'InHgLabel30Point42
        '
        Me.InHgLabel30Point42.Location = New System.Drawing.Point(320, 164)
        Me.InHgLabel30Point42.Name = "InHgLabel30Point42"
        Me.InHgLabel30Point42.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel30Point42.TabIndex = 43
        Me.InHgLabel30Point42.Text = "30.42"
        '
        'InHgLabel30Point71
        '
        Me.InHgLabel30Point71.Location = New System.Drawing.Point(320, 121)
        Me.InHgLabel30Point71.Name = "InHgLabel30Point71"
        Me.InHgLabel30Point71.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel30Point71.TabIndex = 44
        Me.InHgLabel30Point71.Text = "30.71"
        '
        'InHgLabel31Point01
        '
        Me.InHgLabel31Point01.Location = New System.Drawing.Point(320, 78)
        Me.InHgLabel31Point01.Name = "InHgLabel31Point01"
        Me.InHgLabel31Point01.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel31Point01.TabIndex = 45
        Me.InHgLabel31Point01.Text = "31.01"
        '
        'InHgLabel31Point30
        '
        Me.InHgLabel31Point30.Location = New System.Drawing.Point(320, 35)
        Me.InHgLabel31Point30.Name = "InHgLabel31Point30"
        Me.InHgLabel31Point30.Size = New System.Drawing.Size(40, 13)
        Me.InHgLabel31Point30.TabIndex = 46
        Me.InHgLabel31Point30.Text = "31.30"
        '
        'grpSetTemp
        '
        Me.grpSetTemp.Controls.Add(Me.lblC)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabelMinus20)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabelMinus15)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabelMinus10)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabelMinus5)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel0)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel5)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel10)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel15)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel20)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel25)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel30)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel35)
        Me.grpSetTemp.Controls.Add(Me.CelsiusLabel40)
        Me.grpSetTemp.Controls.Add(Me.lblTemp3)
        Me.grpSetTemp.Controls.Add(Me.lblTemp4)
        Me.grpSetTemp.Controls.Add(Me.lblTemp5)
        Me.grpSetTemp.Controls.Add(Me.lblTemp6)
        Me.grpSetTemp.Controls.Add(Me.lblTemp7)
        Me.grpSetTemp.Controls.Add(Me.lblTemp8)
        Me.grpSetTemp.Controls.Add(Me.lblTemp9)
        Me.grpSetTemp.Controls.Add(Me.lblTemp10)
        Me.grpSetTemp.Controls.Add(Me.lblTemp11)
        Me.grpSetTemp.Controls.Add(Me.lblTemp12)
        Me.grpSetTemp.Controls.Add(Me.lblTemp13)
        Me.grpSetTemp.Controls.Add(Me.lblTemp14)
        Me.grpSetTemp.Controls.Add(Me.lblTemp15)
        Me.grpSetTemp.Controls.Add(Me.lblTemp16)
        Me.grpSetTemp.Controls.Add(Me.lblTemp17)
        Me.grpSetTemp.Controls.Add(Me.lblTemp18)
        Me.grpSetTemp.Controls.Add(Me.lblTemp19)
        Me.grpSetTemp.Controls.Add(Me.lblTemp20)
        Me.grpSetTemp.Controls.Add(Me.lblTemp22)
        Me.grpSetTemp.Controls.Add(Me.lblTempCVal)
        Me.grpSetTemp.Controls.Add(Me.trbTemp)
        Me.grpSetTemp.Controls.Add(Me.lblTempFVal)
        Me.grpSetTemp.Controls.Add(Me.lblF)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabelMinus4)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel5)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel14)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel23)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel32)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel41)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel50)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel59)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel68)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel77)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel86)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel95)
        Me.grpSetTemp.Controls.Add(Me.FahrenheitLabel104)
        Me.grpSetTemp.Location = New System.Drawing.Point(6, 6)
        Me.grpSetTemp.Name = "grpSetTemp"
        Me.grpSetTemp.Size = New System.Drawing.Size(390, 580)
        Me.grpSetTemp.TabIndex = 0
        Me.grpSetTemp.Text = "Temperature"
        '
        'lblC
        '
        Me.lblC.Location = New System.Drawing.Point(16, 14)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(40, 13)
        Me.lblC.TabIndex = 0
        Me.lblC.Text = "C"
        '
        'CelsiusLabelMinus20
        '
        Me.CelsiusLabelMinus20.Location = New System.Drawing.Point(16, 508)
        Me.CelsiusLabelMinus20.Name = "CelsiusLabelMinus20"
        Me.CelsiusLabelMinus20.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabelMinus20.TabIndex = 1
        Me.CelsiusLabelMinus20.Text = "-20"
        '
        'CelsiusLabelMinus15
        '
        Me.CelsiusLabelMinus15.Location = New System.Drawing.Point(16, 469)
        Me.CelsiusLabelMinus15.Name = "CelsiusLabelMinus15"
        Me.CelsiusLabelMinus15.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabelMinus15.TabIndex = 2
        Me.CelsiusLabelMinus15.Text = "-15"
        '
        'CelsiusLabelMinus10
        '
        Me.CelsiusLabelMinus10.Location = New System.Drawing.Point(16, 429)
        Me.CelsiusLabelMinus10.Name = "CelsiusLabelMinus10"
        Me.CelsiusLabelMinus10.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabelMinus10.TabIndex = 3
        Me.CelsiusLabelMinus10.Text = "-10"
        '
        'CelsiusLabelMinus5
        '
        Me.CelsiusLabelMinus5.Location = New System.Drawing.Point(16, 390)
        Me.CelsiusLabelMinus5.Name = "CelsiusLabelMinus5"
        Me.CelsiusLabelMinus5.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabelMinus5.TabIndex = 4
        Me.CelsiusLabelMinus5.Text = "-5"
        '
        'CelsiusLabel0
        '
        Me.CelsiusLabel0.Location = New System.Drawing.Point(16, 350)
        Me.CelsiusLabel0.Name = "CelsiusLabel0"
        Me.CelsiusLabel0.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel0.TabIndex = 5
        Me.CelsiusLabel0.Text = "0"
        '
        'CelsiusLabel5
        '
        Me.CelsiusLabel5.Location = New System.Drawing.Point(16, 311)
        Me.CelsiusLabel5.Name = "CelsiusLabel5"
        Me.CelsiusLabel5.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel5.TabIndex = 6
        Me.CelsiusLabel5.Text = "5"
        '
        'CelsiusLabel10
        '
        Me.CelsiusLabel10.Location = New System.Drawing.Point(16, 272)
        Me.CelsiusLabel10.Name = "CelsiusLabel10"
        Me.CelsiusLabel10.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel10.TabIndex = 7
        Me.CelsiusLabel10.Text = "10"
        '
        'CelsiusLabel15
        '
        Me.CelsiusLabel15.Location = New System.Drawing.Point(16, 232)
        Me.CelsiusLabel15.Name = "CelsiusLabel15"
        Me.CelsiusLabel15.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel15.TabIndex = 8
        Me.CelsiusLabel15.Text = "15"
        '
        'CelsiusLabel20
        '
        Me.CelsiusLabel20.Location = New System.Drawing.Point(16, 193)
        Me.CelsiusLabel20.Name = "CelsiusLabel20"
        Me.CelsiusLabel20.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel20.TabIndex = 9
        Me.CelsiusLabel20.Text = "20"
        '
        'CelsiusLabel25
        '
        Me.CelsiusLabel25.Location = New System.Drawing.Point(16, 153)
        Me.CelsiusLabel25.Name = "CelsiusLabel25"
        Me.CelsiusLabel25.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel25.TabIndex = 10
        Me.CelsiusLabel25.Text = "25"
        '
        'CelsiusLabel30
        '
        Me.CelsiusLabel30.Location = New System.Drawing.Point(16, 114)
        Me.CelsiusLabel30.Name = "CelsiusLabel30"
        Me.CelsiusLabel30.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel30.TabIndex = 11
        Me.CelsiusLabel30.Text = "30"
        '
        'CelsiusLabel35
        '
        Me.CelsiusLabel35.Location = New System.Drawing.Point(16, 74)
        Me.CelsiusLabel35.Name = "CelsiusLabel35"
        Me.CelsiusLabel35.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel35.TabIndex = 12
        Me.CelsiusLabel35.Text = "35"
        '
        'CelsiusLabel40
        '
        Me.CelsiusLabel40.Location = New System.Drawing.Point(16, 35)
        Me.CelsiusLabel40.Name = "CelsiusLabel40"
        Me.CelsiusLabel40.Size = New System.Drawing.Size(40, 13)
        Me.CelsiusLabel40.TabIndex = 13
        Me.CelsiusLabel40.Text = "40"
        '
        'lblTemp3
        '
        Me.lblTemp3.Location = New System.Drawing.Point(60, 475)
        Me.lblTemp3.Name = "lblTemp3"
        Me.lblTemp3.Size = New System.Drawing.Size(30, 39)
        Me.lblTemp3.TabIndex = 14
        Me.lblTemp3.Text = ""
        '
        'lblTemp4
        '
        Me.lblTemp4.Location = New System.Drawing.Point(60, 435)
        Me.lblTemp4.Name = "lblTemp4"
        Me.lblTemp4.Size = New System.Drawing.Size(30, 40)
        Me.lblTemp4.TabIndex = 15
        Me.lblTemp4.Text = ""
        '
        'lblTemp5
        '
        Me.lblTemp5.Location = New System.Drawing.Point(60, 396)
        Me.lblTemp5.Name = "lblTemp5"
        Me.lblTemp5.Size = New System.Drawing.Size(30, 39)
        Me.lblTemp5.TabIndex = 16
        Me.lblTemp5.Text = ""
        '
        'lblTemp6
        '
        Me.lblTemp6.Location = New System.Drawing.Point(60, 356)
        Me.lblTemp6.Name = "lblTemp6"
        Me.lblTemp6.Size = New System.Drawing.Size(30, 40)
        Me.lblTemp6.TabIndex = 17
        Me.lblTemp6.Text = ""
        '
        'lblTemp7
        '
        Me.lblTemp7.Location = New System.Drawing.Point(60, 341)
        Me.lblTemp7.Name = "lblTemp7"
        Me.lblTemp7.Size = New System.Drawing.Size(30, 15)
        Me.lblTemp7.TabIndex = 18
        Me.lblTemp7.Text = ""
        '
        'lblTemp8
        '
        Me.lblTemp8.Location = New System.Drawing.Point(60, 317)
        Me.lblTemp8.Name = "lblTemp8"
        Me.lblTemp8.Size = New System.Drawing.Size(30, 24)
        Me.lblTemp8.TabIndex = 19
        Me.lblTemp8.Text = ""
        '
        'lblTemp9
        '
        Me.lblTemp9.Location = New System.Drawing.Point(60, 301)
        Me.lblTemp9.Name = "lblTemp9"
        Me.lblTemp9.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp9.TabIndex = 20
        Me.lblTemp9.Text = ""
        '
        'lblTemp10
        '
        Me.lblTemp10.Location = New System.Drawing.Point(60, 278)
        Me.lblTemp10.Name = "lblTemp10"
        Me.lblTemp10.Size = New System.Drawing.Size(30, 23)
        Me.lblTemp10.TabIndex = 21
        Me.lblTemp10.Text = ""
        '
        'lblTemp11
        '
        Me.lblTemp11.Location = New System.Drawing.Point(60, 262)
        Me.lblTemp11.Name = "lblTemp11"
        Me.lblTemp11.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp11.TabIndex = 22
        Me.lblTemp11.Text = ""
        '
        'lblTemp12
        '
        Me.lblTemp12.Location = New System.Drawing.Point(60, 238)
        Me.lblTemp12.Name = "lblTemp12"
        Me.lblTemp12.Size = New System.Drawing.Size(30, 24)
        Me.lblTemp12.TabIndex = 23
        Me.lblTemp12.Text = ""
        '
        'lblTemp13
        '
        Me.lblTemp13.Location = New System.Drawing.Point(60, 222)
        Me.lblTemp13.Name = "lblTemp13"
        Me.lblTemp13.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp13.TabIndex = 24
        Me.lblTemp13.Text = ""
        '
        'lblTemp14
        '
        Me.lblTemp14.Location = New System.Drawing.Point(60, 199)
        Me.lblTemp14.Name = "lblTemp14"
        Me.lblTemp14.Size = New System.Drawing.Size(30, 23)
        Me.lblTemp14.TabIndex = 25
        Me.lblTemp14.Text = ""
        '
        'lblTemp15
        '
        Me.lblTemp15.Location = New System.Drawing.Point(60, 183)
        Me.lblTemp15.Name = "lblTemp15"
        Me.lblTemp15.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp15.TabIndex = 26
        Me.lblTemp15.Text = ""
        '
        'lblTemp16
        '
        Me.lblTemp16.Location = New System.Drawing.Point(60, 159)
        Me.lblTemp16.Name = "lblTemp16"
        Me.lblTemp16.Size = New System.Drawing.Size(30, 24)
        Me.lblTemp16.TabIndex = 27
        Me.lblTemp16.Text = ""
        '
        'lblTemp17
        '
        Me.lblTemp17.Location = New System.Drawing.Point(60, 143)
        Me.lblTemp17.Name = "lblTemp17"
        Me.lblTemp17.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp17.TabIndex = 28
        Me.lblTemp17.Text = ""
        '
        'lblTemp18
        '
        Me.lblTemp18.Location = New System.Drawing.Point(60, 120)
        Me.lblTemp18.Name = "lblTemp18"
        Me.lblTemp18.Size = New System.Drawing.Size(30, 23)
        Me.lblTemp18.TabIndex = 29
        Me.lblTemp18.Text = ""
        '
        'lblTemp19
        '
        Me.lblTemp19.Location = New System.Drawing.Point(60, 104)
        Me.lblTemp19.Name = "lblTemp19"
        Me.lblTemp19.Size = New System.Drawing.Size(30, 16)
        Me.lblTemp19.TabIndex = 30
        Me.lblTemp19.Text = ""
        '
        'lblTemp20
        '
        Me.lblTemp20.Location = New System.Drawing.Point(60, 80)
        Me.lblTemp20.Name = "lblTemp20"
        Me.lblTemp20.Size = New System.Drawing.Size(30, 24)
        Me.lblTemp20.TabIndex = 31
        Me.lblTemp20.Text = ""
        '
        'lblTemp22
        '
        Me.lblTemp22.Location = New System.Drawing.Point(60, 41)
        Me.lblTemp22.Name = "lblTemp22"
        Me.lblTemp22.Size = New System.Drawing.Size(30, 39)
        Me.lblTemp22.TabIndex = 32
        Me.lblTemp22.Text = ""
        '
        'lblTempCVal
        '
        Me.lblTempCVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTempCVal.Location = New System.Drawing.Point(114, 232)
        Me.lblTempCVal.Name = "lblTempCVal"
        Me.lblTempCVal.Size = New System.Drawing.Size(50, 20)
        Me.lblTempCVal.TabIndex = 33
        Me.lblTempCVal.Text = "15 C"
        '
        'trbTemp
        '
        Me.trbTemp.Location = New System.Drawing.Point(170, 30)
        Me.trbTemp.Maximum = 40
        Me.trbTemp.Minimum = -20
        Me.trbTemp.Name = "trbTemp"
        Me.trbTemp.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbTemp.Size = New System.Drawing.Size(45, 500)
        Me.trbTemp.TabIndex = 34
        Me.trbTemp.TickFrequency = 5
        Me.trbTemp.Value = 15
        '
        'lblTempFVal
        '
        Me.lblTempFVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTempFVal.Location = New System.Drawing.Point(236, 232)
        Me.lblTempFVal.Name = "lblTempFVal"
        Me.lblTempFVal.Size = New System.Drawing.Size(50, 20)
        Me.lblTempFVal.TabIndex = 35
        Me.lblTempFVal.Text = "59 F"
        '
        'lblF
        '
        Me.lblF.Location = New System.Drawing.Point(320, 14)
        Me.lblF.Name = "lblF"
        Me.lblF.Size = New System.Drawing.Size(40, 13)
        Me.lblF.TabIndex = 36
        Me.lblF.Text = "F"
        '
        'FahrenheitLabelMinus4
        '
        Me.FahrenheitLabelMinus4.Location = New System.Drawing.Point(320, 508)
        Me.FahrenheitLabelMinus4.Name = "FahrenheitLabelMinus4"
        Me.FahrenheitLabelMinus4.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabelMinus4.TabIndex = 37
        Me.FahrenheitLabelMinus4.Text = "-4"
        '
        'FahrenheitLabel5
        '
        Me.FahrenheitLabel5.Location = New System.Drawing.Point(320, 469)
        Me.FahrenheitLabel5.Name = "FahrenheitLabel5"
        Me.FahrenheitLabel5.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel5.TabIndex = 38
        Me.FahrenheitLabel5.Text = "5"
        '
        'FahrenheitLabel14
        '
        Me.FahrenheitLabel14.Location = New System.Drawing.Point(320, 429)
        Me.FahrenheitLabel14.Name = "FahrenheitLabel14"
        Me.FahrenheitLabel14.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel14.TabIndex = 39
        Me.FahrenheitLabel14.Text = "14"
        '
        'FahrenheitLabel23
        '
        Me.FahrenheitLabel23.Location = New System.Drawing.Point(320, 390)
        Me.FahrenheitLabel23.Name = "FahrenheitLabel23"
        Me.FahrenheitLabel23.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel23.TabIndex = 40
        Me.FahrenheitLabel23.Text = "23"
        '
        'FahrenheitLabel32
        '
        Me.FahrenheitLabel32.Location = New System.Drawing.Point(320, 350)
        Me.FahrenheitLabel32.Name = "FahrenheitLabel32"
        Me.FahrenheitLabel32.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel32.TabIndex = 41
        Me.FahrenheitLabel32.Text = "32"
        '
        'FahrenheitLabel41
        '
        Me.FahrenheitLabel41.Location = New System.Drawing.Point(320, 311)
        Me.FahrenheitLabel41.Name = "FahrenheitLabel41"
        Me.FahrenheitLabel41.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel41.TabIndex = 42
        Me.FahrenheitLabel41.Text = "41"
        '
        'FahrenheitLabel50
        '
        Me.FahrenheitLabel50.Location = New System.Drawing.Point(320, 272)
        Me.FahrenheitLabel50.Name = "FahrenheitLabel50"
        Me.FahrenheitLabel50.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel50.TabIndex = 43
        Me.FahrenheitLabel50.Text = "50"
        '
        'FahrenheitLabel59
        '
        Me.FahrenheitLabel59.Location = New System.Drawing.Point(320, 232)
        Me.FahrenheitLabel59.Name = "FahrenheitLabel59"
        Me.FahrenheitLabel59.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel59.TabIndex = 44
        Me.FahrenheitLabel59.Text = "59"
        '
        'FahrenheitLabel68
        '
        Me.FahrenheitLabel68.Location = New System.Drawing.Point(320, 193)
        Me.FahrenheitLabel68.Name = "FahrenheitLabel68"
        Me.FahrenheitLabel68.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel68.TabIndex = 45
        Me.FahrenheitLabel68.Text = "68"
        '
        'FahrenheitLabel77
        '
        Me.FahrenheitLabel77.Location = New System.Drawing.Point(320, 153)
        Me.FahrenheitLabel77.Name = "FahrenheitLabel77"
        Me.FahrenheitLabel77.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel77.TabIndex = 46
        Me.FahrenheitLabel77.Text = "77"
        '
        'FahrenheitLabel86
        '
        Me.FahrenheitLabel86.Location = New System.Drawing.Point(320, 114)
        Me.FahrenheitLabel86.Name = "FahrenheitLabel86"
        Me.FahrenheitLabel86.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel86.TabIndex = 47
        Me.FahrenheitLabel86.Text = "86"
        '
        'FahrenheitLabel95
        '
        Me.FahrenheitLabel95.Location = New System.Drawing.Point(320, 74)
        Me.FahrenheitLabel95.Name = "FahrenheitLabel95"
        Me.FahrenheitLabel95.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel95.TabIndex = 48
        Me.FahrenheitLabel95.Text = "95"
        '
        'FahrenheitLabel104
        '
        Me.FahrenheitLabel104.Location = New System.Drawing.Point(320, 35)
        Me.FahrenheitLabel104.Name = "FahrenheitLabel104"
        Me.FahrenheitLabel104.Size = New System.Drawing.Size(40, 13)
        Me.FahrenheitLabel104.TabIndex = 49
        Me.FahrenheitLabel104.Text = "104"
        '
        'grpSetWind
        '
        Me.grpSetWind.Controls.Add(Me.dlcWindHeading)
        Me.grpSetWind.Controls.Add(Me.lblWindHdg)
        Me.grpSetWind.Controls.Add(Me.lblWindSpd)
        Me.grpSetWind.Controls.Add(Me.lblWindAlt)
        Me.grpSetWind.Controls.Add(Me.cboWindAlt)
        Me.grpSetWind.Controls.Add(Me.trbWindSpeed)
        Me.grpSetWind.Controls.Add(Me.WindSpeedGoodLabel0)
        Me.grpSetWind.Controls.Add(Me.WindSpeedGoodLabel50)
        Me.grpSetWind.Controls.Add(Me.lblWindSpdGood_100)
        Me.grpSetWind.Controls.Add(Me.WindSpeedGoodLabel150)
        Me.grpSetWind.Location = New System.Drawing.Point(6, 6)
        Me.grpSetWind.Name = "grpSetWind"
        Me.grpSetWind.Size = New System.Drawing.Size(390, 330)
        Me.grpSetWind.TabIndex = 0
        Me.grpSetWind.Text = "Wind"
        '
        'dlcWindHeading
        '
        Me.dlcWindHeading.Angle = 360!
        Me.dlcWindHeading.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dlcWindHeading.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dlcWindHeading.DialColor = System.Drawing.Color.WhiteSmoke
        Me.dlcWindHeading.DialHeight = 1
        Me.dlcWindHeading.ForeColor = System.Drawing.Color.LimeGreen
        Me.dlcWindHeading.Intervals = 360
        Me.dlcWindHeading.Level = 90
        Me.dlcWindHeading.Location = New System.Drawing.Point(10, 20)
        Me.dlcWindHeading.Maximum = 359
        Me.dlcWindHeading.Minimum = 0
        Me.dlcWindHeading.Name = "dlcWindHeading"
        Me.dlcWindHeading.NeedleColor = System.Drawing.Color.LimeGreen
        Me.dlcWindHeading.NeedleLength = 30
        Me.dlcWindHeading.NeedleWidth = 3
        Me.dlcWindHeading.RangeIndicator = True
        Me.dlcWindHeading.RangeIndicatorColor = System.Drawing.Color.LimeGreen
        Me.dlcWindHeading.RangeIndicatorWidth = 5
        Me.dlcWindHeading.RangeOutIndicatorColor = System.Drawing.Color.LimeGreen
        Me.dlcWindHeading.ShowLevel = True
        Me.dlcWindHeading.Size = New System.Drawing.Size(200, 200)
        Me.dlcWindHeading.TabIndex = 0
        Me.dlcWindHeading.TextAlign = SOLDERA.Controls.TextAlign.Left
        Me.dlcWindHeading.TextFormat = ""
        '
        'lblWindHdg
        '
        Me.lblWindHdg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWindHdg.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindHdg.Location = New System.Drawing.Point(222, 30)
        Me.lblWindHdg.Name = "lblWindHdg"
        Me.lblWindHdg.Size = New System.Drawing.Size(100, 26)
        Me.lblWindHdg.TabIndex = 1
        Me.lblWindHdg.Text = "270°"
        '
        'lblWindSpd
        '
        Me.lblWindSpd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWindSpd.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpd.Location = New System.Drawing.Point(222, 66)
        Me.lblWindSpd.Name = "lblWindSpd"
        Me.lblWindSpd.Size = New System.Drawing.Size(100, 26)
        Me.lblWindSpd.TabIndex = 2
        Me.lblWindSpd.Text = "5 kts"
        '
        'lblWindAlt
        '
        Me.lblWindAlt.Location = New System.Drawing.Point(222, 110)
        Me.lblWindAlt.Name = "lblWindAlt"
        Me.lblWindAlt.Size = New System.Drawing.Size(100, 13)
        Me.lblWindAlt.TabIndex = 3
        Me.lblWindAlt.Text = "Altitude (ft)"
        '
        'cboWindAlt
        '
        Me.cboWindAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWindAlt.FormattingEnabled = True
        Me.cboWindAlt.Location = New System.Drawing.Point(222, 128)
        Me.cboWindAlt.Name = "cboWindAlt"
        Me.cboWindAlt.Size = New System.Drawing.Size(100, 21)
        Me.cboWindAlt.TabIndex = 4
        '
        'trbWindSpeed
        '
        Me.trbWindSpeed.Location = New System.Drawing.Point(10, 236)
        Me.trbWindSpeed.Maximum = 150
        Me.trbWindSpeed.Minimum = 0
        Me.trbWindSpeed.Name = "trbWindSpeed"
        Me.trbWindSpeed.Size = New System.Drawing.Size(370, 45)
        Me.trbWindSpeed.TabIndex = 5
        Me.trbWindSpeed.TickFrequency = 10
        Me.trbWindSpeed.Value = 5
        '
        'WindSpeedGoodLabel0
        '
        Me.WindSpeedGoodLabel0.Location = New System.Drawing.Point(13, 280)
        Me.WindSpeedGoodLabel0.Name = "WindSpeedGoodLabel0"
        Me.WindSpeedGoodLabel0.Size = New System.Drawing.Size(30, 13)
        Me.WindSpeedGoodLabel0.TabIndex = 6
        Me.WindSpeedGoodLabel0.Text = "0"
        '
        'WindSpeedGoodLabel50
        '
        Me.WindSpeedGoodLabel50.Location = New System.Drawing.Point(128, 280)
        Me.WindSpeedGoodLabel50.Name = "WindSpeedGoodLabel50"
        Me.WindSpeedGoodLabel50.Size = New System.Drawing.Size(30, 13)
        Me.WindSpeedGoodLabel50.TabIndex = 7
        Me.WindSpeedGoodLabel50.Text = "50"
        '
        'lblWindSpdGood_100
        '
        Me.lblWindSpdGood_100.Location = New System.Drawing.Point(242, 280)
        Me.lblWindSpdGood_100.Name = "lblWindSpdGood_100"
        Me.lblWindSpdGood_100.Size = New System.Drawing.Size(30, 13)
        Me.lblWindSpdGood_100.TabIndex = 8
        Me.lblWindSpdGood_100.Text = "100"
        '
        'WindSpeedGoodLabel150
        '
        Me.WindSpeedGoodLabel150.Location = New System.Drawing.Point(357, 280)
        Me.WindSpeedGoodLabel150.Name = "WindSpeedGoodLabel150"
        Me.WindSpeedGoodLabel150.Size = New System.Drawing.Size(30, 13)
        Me.WindSpeedGoodLabel150.TabIndex = 9
        Me.WindSpeedGoodLabel150.Text = "150"
        '
        'grpWind
        '
        Me.grpWind.Controls.Add(Me.lblWind1)
        Me.grpWind.Controls.Add(Me.lblWind2)
        Me.grpWind.Controls.Add(Me.lblWind3)
        Me.grpWind.Controls.Add(Me.lblWind4)
        Me.grpWind.Controls.Add(Me.lblWind5)
        Me.grpWind.Controls.Add(Me.lblWind6)
        Me.grpWind.Controls.Add(Me.lblWind7)
        Me.grpWind.Controls.Add(Me.lblWind8)
        Me.grpWind.Controls.Add(Me.lblWind9)
        Me.grpWind.Controls.Add(Me.lblWind10)
        Me.grpWind.Controls.Add(Me.lblWind11)
        Me.grpWind.Controls.Add(Me.lblWind12)
        Me.grpWind.Controls.Add(Me.lblWind13)
        Me.grpWind.Controls.Add(Me.lblWind14)
        Me.grpWind.Controls.Add(Me.lblWind15)
        Me.grpWind.Controls.Add(Me.lblWind16)
        Me.grpWind.Controls.Add(Me.lblWind17)
        Me.grpWind.Controls.Add(Me.lblWind18)
        Me.grpWind.Controls.Add(Me.picWindSpeed)
        Me.grpWind.Controls.Add(Me.lblWindFlagsClick)
        Me.grpWind.Location = New System.Drawing.Point(6, 342)
        Me.grpWind.Name = "grpWind"
        Me.grpWind.Size = New System.Drawing.Size(390, 240)
        Me.grpWind.TabIndex = 1
        Me.grpWind.Text = "Wind speed (kts)"
        '
        'lblWind1
        '
        Me.lblWind1.Location = New System.Drawing.Point(10, 20)
        Me.lblWind1.Name = "lblWind1"
        Me.lblWind1.Size = New System.Drawing.Size(38, 20)
        Me.lblWind1.TabIndex = 0
        Me.lblWind1.Text = "0"
        Me.lblWind1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind2
        '
        Me.lblWind2.Location = New System.Drawing.Point(51, 20)
        Me.lblWind2.Name = "lblWind2"
        Me.lblWind2.Size = New System.Drawing.Size(38, 20)
        Me.lblWind2.TabIndex = 1
        Me.lblWind2.Text = "3"
        Me.lblWind2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind3
        '
        Me.lblWind3.Location = New System.Drawing.Point(92, 20)
        Me.lblWind3.Name = "lblWind3"
        Me.lblWind3.Size = New System.Drawing.Size(38, 20)
        Me.lblWind3.TabIndex = 2
        Me.lblWind3.Text = "4"
        Me.lblWind3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind4
        '
        Me.lblWind4.Location = New System.Drawing.Point(133, 20)
        Me.lblWind4.Name = "lblWind4"
        Me.lblWind4.Size = New System.Drawing.Size(38, 20)
        Me.lblWind4.TabIndex = 3
        Me.lblWind4.Text = "5"
        Me.lblWind4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind5
        '
        Me.lblWind5.Location = New System.Drawing.Point(174, 20)
        Me.lblWind5.Name = "lblWind5"
        Me.lblWind5.Size = New System.Drawing.Size(38, 20)
        Me.lblWind5.TabIndex = 4
        Me.lblWind5.Text = "6"
        Me.lblWind5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind6
        '
        Me.lblWind6.Location = New System.Drawing.Point(215, 20)
        Me.lblWind6.Name = "lblWind6"
        Me.lblWind6.Size = New System.Drawing.Size(38, 20)
        Me.lblWind6.TabIndex = 5
        Me.lblWind6.Text = "7"
        Me.lblWind6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind7
        '
        Me.lblWind7.Location = New System.Drawing.Point(256, 20)
        Me.lblWind7.Name = "lblWind7"
        Me.lblWind7.Size = New System.Drawing.Size(38, 20)
        Me.lblWind7.TabIndex = 6
        Me.lblWind7.Text = "8"
        Me.lblWind7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind8
        '
        Me.lblWind8.Location = New System.Drawing.Point(297, 20)
        Me.lblWind8.Name = "lblWind8"
        Me.lblWind8.Size = New System.Drawing.Size(38, 20)
        Me.lblWind8.TabIndex = 7
        Me.lblWind8.Text = "10"
        Me.lblWind8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind9
        '
        Me.lblWind9.Location = New System.Drawing.Point(338, 20)
        Me.lblWind9.Name = "lblWind9"
        Me.lblWind9.Size = New System.Drawing.Size(38, 20)
        Me.lblWind9.TabIndex = 8
        Me.lblWind9.Text = "12"
        Me.lblWind9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind10
        '
        Me.lblWind10.Location = New System.Drawing.Point(10, 44)
        Me.lblWind10.Name = "lblWind10"
        Me.lblWind10.Size = New System.Drawing.Size(38, 20)
        Me.lblWind10.TabIndex = 9
        Me.lblWind10.Text = "14"
        Me.lblWind10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind11
        '
        Me.lblWind11.Location = New System.Drawing.Point(51, 44)
        Me.lblWind11.Name = "lblWind11"
        Me.lblWind11.Size = New System.Drawing.Size(38, 20)
        Me.lblWind11.TabIndex = 10
        Me.lblWind11.Text = "16"
        Me.lblWind11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind12
        '
        Me.lblWind12.Location = New System.Drawing.Point(92, 44)
        Me.lblWind12.Name = "lblWind12"
        Me.lblWind12.Size = New System.Drawing.Size(38, 20)
        Me.lblWind12.TabIndex = 11
        Me.lblWind12.Text = "18"
        Me.lblWind12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind13
        '
        Me.lblWind13.Location = New System.Drawing.Point(133, 44)
        Me.lblWind13.Name = "lblWind13"
        Me.lblWind13.Size = New System.Drawing.Size(38, 20)
        Me.lblWind13.TabIndex = 12
        Me.lblWind13.Text = "20"
        Me.lblWind13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind14
        '
        Me.lblWind14.Location = New System.Drawing.Point(174, 44)
        Me.lblWind14.Name = "lblWind14"
        Me.lblWind14.Size = New System.Drawing.Size(38, 20)
        Me.lblWind14.TabIndex = 13
        Me.lblWind14.Text = "22"
        Me.lblWind14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind15
        '
        Me.lblWind15.Location = New System.Drawing.Point(215, 44)
        Me.lblWind15.Name = "lblWind15"
        Me.lblWind15.Size = New System.Drawing.Size(38, 20)
        Me.lblWind15.TabIndex = 14
        Me.lblWind15.Text = "24"
        Me.lblWind15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind16
        '
        Me.lblWind16.Location = New System.Drawing.Point(256, 44)
        Me.lblWind16.Name = "lblWind16"
        Me.lblWind16.Size = New System.Drawing.Size(38, 20)
        Me.lblWind16.TabIndex = 15
        Me.lblWind16.Text = "26"
        Me.lblWind16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind17
        '
        Me.lblWind17.Location = New System.Drawing.Point(297, 44)
        Me.lblWind17.Name = "lblWind17"
        Me.lblWind17.Size = New System.Drawing.Size(38, 20)
        Me.lblWind17.TabIndex = 16
        Me.lblWind17.Text = "28"
        Me.lblWind17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWind18
        '
        Me.lblWind18.Location = New System.Drawing.Point(338, 44)
        Me.lblWind18.Name = "lblWind18"
        Me.lblWind18.Size = New System.Drawing.Size(38, 20)
        Me.lblWind18.TabIndex = 17
        Me.lblWind18.Text = "30"
        Me.lblWind18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picWindSpeed
        '
        Me.picWindSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picWindSpeed.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picWindSpeed.Location = New System.Drawing.Point(10, 72)
        Me.picWindSpeed.Name = "picWindSpeed"
        Me.picWindSpeed.Size = New System.Drawing.Size(368, 130)
        Me.picWindSpeed.TabIndex = 18
        Me.picWindSpeed.TabStop = False
        '
        'lblWindFlagsClick
        '
        Me.lblWindFlagsClick.Location = New System.Drawing.Point(10, 210)
        Me.lblWindFlagsClick.Name = "lblWindFlagsClick"
        Me.lblWindFlagsClick.Size = New System.Drawing.Size(368, 13)
        Me.lblWindFlagsClick.TabIndex = 19
        Me.lblWindFlagsClick.Text = "Click the picture for the wind flags chart"
        '
        'grpCumulusBase
        '
        Me.grpCumulusBase.Controls.Add(Me.Label8)
        Me.grpCumulusBase.Controls.Add(Me.Label9)
        Me.grpCumulusBase.Controls.Add(Me.Label10)
        Me.grpCumulusBase.Controls.Add(Me.Label11)
        Me.grpCumulusBase.Controls.Add(Me.Label12)
        Me.grpCumulusBase.Controls.Add(Me.Label13)
        Me.grpCumulusBase.Controls.Add(Me.Label14)
        Me.grpCumulusBase.Controls.Add(Me.Label15)
        Me.grpCumulusBase.Controls.Add(Me.Label16)
        Me.grpCumulusBase.Controls.Add(Me.Label17)
        Me.grpCumulusBase.Controls.Add(Me.Label18)
        Me.grpCumulusBase.Controls.Add(Me.Label19)
        Me.grpCumulusBase.Controls.Add(Me.Label20)
        Me.grpCumulusBase.Controls.Add(Me.Label21)
        Me.grpCumulusBase.Controls.Add(Me.Label23)
        Me.grpCumulusBase.Controls.Add(Me.Label25)
        Me.grpCumulusBase.Controls.Add(Me.Label27)
        Me.grpCumulusBase.Controls.Add(Me.Label29)
        Me.grpCumulusBase.Controls.Add(Me.Label31)
        Me.grpCumulusBase.Controls.Add(Me.Label32)
        Me.grpCumulusBase.Controls.Add(Me.Label34)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase0to1)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase1to2)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase2to3)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase3to4)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase4to5)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase5to6)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase6to7)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase7to8)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase8to9)
        Me.grpCumulusBase.Controls.Add(Me.lblCbase9to10)
        Me.grpCumulusBase.Controls.Add(Me.trbCumulusBase)
        Me.grpCumulusBase.Controls.Add(Me.lblCBaseHeight)
        Me.grpCumulusBase.Controls.Add(Me.lblFeet)
        Me.grpCumulusBase.Location = New System.Drawing.Point(6, 6)
        Me.grpCumulusBase.Name = "grpCumulusBase"
        Me.grpCumulusBase.Size = New System.Drawing.Size(390, 580)
        Me.grpCumulusBase.TabIndex = 0
        Me.grpCumulusBase.Text = "Cumulus base"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 508)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "0"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 484)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(50, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "500"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 461)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "1000"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 437)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "1500"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 413)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "2000"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 390)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(50, 13)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "2500"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 366)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 13)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "3000"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(16, 342)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(50, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "3500"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 319)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(50, 13)
        Me.Label16.TabIndex = 8
        Me.Label16.Text = "4000"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(16, 295)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(50, 13)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "4500"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(16, 272)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(50, 13)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = "5000"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(16, 248)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 13)
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "5500"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 224)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 13)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "6000"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(16, 201)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 13)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "6500"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(16, 177)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(50, 13)
        Me.Label23.TabIndex = 14
        Me.Label23.Text = "7000"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(16, 153)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(50, 13)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = "7500"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(16, 130)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(50, 13)
        Me.Label27.TabIndex = 16
        Me.Label27.Text = "8000"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(16, 106)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(50, 13)
        Me.Label29.TabIndex = 17
        Me.Label29.Text = "8500"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(16, 82)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(50, 13)
        Me.Label31.TabIndex = 18
        Me.Label31.Text = "9000"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(16, 59)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(50, 13)
        Me.Label32.TabIndex = 19
        Me.Label32.Text = "9500"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(16, 35)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(50, 13)
        Me.Label34.TabIndex = 20
        Me.Label34.Text = "10000"
        '
        'lblCbase0to1
        '
        Me.lblCbase0to1.Location = New System.Drawing.Point(70, 467)
        Me.lblCbase0to1.Name = "lblCbase0to1"
        Me.lblCbase0to1.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase0to1.TabIndex = 21
        Me.lblCbase0to1.Text = ""
        '
        'lblCbase1to2
        '
        Me.lblCbase1to2.Location = New System.Drawing.Point(70, 419)
        Me.lblCbase1to2.Name = "lblCbase1to2"
        Me.lblCbase1to2.Size = New System.Drawing.Size(30, 48)
        Me.lblCbase1to2.TabIndex = 22
        Me.lblCbase1to2.Text = ""
        '
        'lblCbase2to3
        '
        Me.lblCbase2to3.Location = New System.Drawing.Point(70, 372)
        Me.lblCbase2to3.Name = "lblCbase2to3"
        Me.lblCbase2to3.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase2to3.TabIndex = 23
        Me.lblCbase2to3.Text = ""
        '
        'lblCbase3to4
        '
        Me.lblCbase3to4.Location = New System.Drawing.Point(70, 325)
        Me.lblCbase3to4.Name = "lblCbase3to4"
        Me.lblCbase3to4.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase3to4.TabIndex = 24
        Me.lblCbase3to4.Text = ""
        '
        'lblCbase4to5
        '
        Me.lblCbase4to5.Location = New System.Drawing.Point(70, 278)
        Me.lblCbase4to5.Name = "lblCbase4to5"
        Me.lblCbase4to5.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase4to5.TabIndex = 25
        Me.lblCbase4to5.Text = ""
        '
        'lblCbase5to6
        '
        Me.lblCbase5to6.Location = New System.Drawing.Point(70, 230)
        Me.lblCbase5to6.Name = "lblCbase5to6"
        Me.lblCbase5to6.Size = New System.Drawing.Size(30, 48)
        Me.lblCbase5to6.TabIndex = 26
        Me.lblCbase5to6.Text = ""
        '
        'lblCbase6to7
        '
        Me.lblCbase6to7.Location = New System.Drawing.Point(70, 183)
        Me.lblCbase6to7.Name = "lblCbase6to7"
        Me.lblCbase6to7.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase6to7.TabIndex = 27
        Me.lblCbase6to7.Text = ""
        '
        'lblCbase7to8
        '
        Me.lblCbase7to8.Location = New System.Drawing.Point(70, 136)
        Me.lblCbase7to8.Name = "lblCbase7to8"
        Me.lblCbase7to8.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase7to8.TabIndex = 28
        Me.lblCbase7to8.Text = ""
        '
        'lblCbase8to9
        '
        Me.lblCbase8to9.Location = New System.Drawing.Point(70, 88)
        Me.lblCbase8to9.Name = "lblCbase8to9"
        Me.lblCbase8to9.Size = New System.Drawing.Size(30, 48)
        Me.lblCbase8to9.TabIndex = 29
        Me.lblCbase8to9.Text = ""
        '
        'lblCbase9to10
        '
        Me.lblCbase9to10.Location = New System.Drawing.Point(70, 41)
        Me.lblCbase9to10.Name = "lblCbase9to10"
        Me.lblCbase9to10.Size = New System.Drawing.Size(30, 47)
        Me.lblCbase9to10.TabIndex = 30
        Me.lblCbase9to10.Text = ""
        '
        'trbCumulusBase
        '
        Me.trbCumulusBase.Location = New System.Drawing.Point(170, 30)
        Me.trbCumulusBase.Maximum = 99
        Me.trbCumulusBase.Minimum = 0
        Me.trbCumulusBase.Name = "trbCumulusBase"
        Me.trbCumulusBase.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbCumulusBase.Size = New System.Drawing.Size(45, 500)
        Me.trbCumulusBase.TabIndex = 31
        Me.trbCumulusBase.TickFrequency = 5
        Me.trbCumulusBase.Value = 50
        '
        'lblCBaseHeight
        '
        Me.lblCBaseHeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCBaseHeight.Location = New System.Drawing.Point(230, 30)
        Me.lblCBaseHeight.Name = "lblCBaseHeight"
        Me.lblCBaseHeight.Size = New System.Drawing.Size(70, 20)
        Me.lblCBaseHeight.TabIndex = 32
        Me.lblCBaseHeight.Text = "5000"
        '
        'lblFeet
        '
        Me.lblFeet.Location = New System.Drawing.Point(306, 33)
        Me.lblFeet.Name = "lblFeet"
        Me.lblFeet.Size = New System.Drawing.Size(30, 13)
        Me.lblFeet.TabIndex = 33
        Me.lblFeet.Text = "ft"
        '
        'grpCumulusDensity
        '
        Me.grpCumulusDensity.Controls.Add(Me.trbCumDensity)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensity)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensityFew)
        Me.grpCumulusDensity.Controls.Add(Me.Label38)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensitySct)
        Me.grpCumulusDensity.Controls.Add(Me.Label39)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensityBkn)
        Me.grpCumulusDensity.Controls.Add(Me.Label41)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensityOvc)
        Me.grpCumulusDensity.Controls.Add(Me.Label42)
        Me.grpCumulusDensity.Controls.Add(Me.lblCumDensityInfo)
        Me.grpCumulusDensity.Location = New System.Drawing.Point(6, 6)
        Me.grpCumulusDensity.Name = "grpCumulusDensity"
        Me.grpCumulusDensity.Size = New System.Drawing.Size(390, 580)
        Me.grpCumulusDensity.TabIndex = 0
        Me.grpCumulusDensity.Text = "Cumulus density"
        '
        'trbCumDensity
        '
        Me.trbCumDensity.Location = New System.Drawing.Point(16, 24)
        Me.trbCumDensity.Maximum = 4
        Me.trbCumDensity.Minimum = 1
        Me.trbCumDensity.Name = "trbCumDensity"
        Me.trbCumDensity.Size = New System.Drawing.Size(250, 45)
        Me.trbCumDensity.TabIndex = 0
        Me.trbCumDensity.TickFrequency = 1
        Me.trbCumDensity.Value = 2
        '
        'lblCumDensity
        '
        Me.lblCumDensity.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCumDensity.Location = New System.Drawing.Point(280, 30)
        Me.lblCumDensity.Name = "lblCumDensity"
        Me.lblCumDensity.Size = New System.Drawing.Size(70, 20)
        Me.lblCumDensity.TabIndex = 1
        Me.lblCumDensity.Text = "SCT"
        '
        'lblCumDensityFew
        '
        Me.lblCumDensityFew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumDensityFew.Location = New System.Drawing.Point(16, 90)
        Me.lblCumDensityFew.Name = "lblCumDensityFew"
        Me.lblCumDensityFew.Size = New System.Drawing.Size(80, 22)
        Me.lblCumDensityFew.TabIndex = 2
        Me.lblCumDensityFew.Text = "FEW"
        Me.lblCumDensityFew.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(110, 95)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(100, 13)
        Me.Label38.TabIndex = 3
        Me.Label38.Text = "1/8 - 2/8"
        '
        'lblCumDensitySct
        '
        Me.lblCumDensitySct.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumDensitySct.Location = New System.Drawing.Point(16, 120)
        Me.lblCumDensitySct.Name = "lblCumDensitySct"
        Me.lblCumDensitySct.Size = New System.Drawing.Size(80, 22)
        Me.lblCumDensitySct.TabIndex = 4
        Me.lblCumDensitySct.Text = "SCT"
        Me.lblCumDensitySct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(110, 125)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(100, 13)
        Me.Label39.TabIndex = 5
        Me.Label39.Text = "3/8 - 4/8"
        '
        'lblCumDensityBkn
        '
        Me.lblCumDensityBkn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumDensityBkn.Location = New System.Drawing.Point(16, 150)
        Me.lblCumDensityBkn.Name = "lblCumDensityBkn"
        Me.lblCumDensityBkn.Size = New System.Drawing.Size(80, 22)
        Me.lblCumDensityBkn.TabIndex = 6
        Me.lblCumDensityBkn.Text = "BKN"
        Me.lblCumDensityBkn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(110, 155)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(100, 13)
        Me.Label41.TabIndex = 7
        Me.Label41.Text = "5/8 - 7/8"
        '
        'lblCumDensityOvc
        '
        Me.lblCumDensityOvc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumDensityOvc.Location = New System.Drawing.Point(16, 180)
        Me.lblCumDensityOvc.Name = "lblCumDensityOvc"
        Me.lblCumDensityOvc.Size = New System.Drawing.Size(80, 22)
        Me.lblCumDensityOvc.TabIndex = 8
        Me.lblCumDensityOvc.Text = "OVC"
        Me.lblCumDensityOvc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(110, 185)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(100, 13)
        Me.Label42.TabIndex = 9
        Me.Label42.Text = "8/8"
        '
        'lblCumDensityInfo
        '
        Me.lblCumDensityInfo.Location = New System.Drawing.Point(16, 220)
        Me.lblCumDensityInfo.Name = "lblCumDensityInfo"
        Me.lblCumDensityInfo.Size = New System.Drawing.Size(360, 30)
        Me.lblCumDensityInfo.TabIndex = 10
        Me.lblCumDensityInfo.Text = "Poor and inclement weather take at least BKN."
        '
        'grpCumulusSize
        '
        Me.grpCumulusSize.Controls.Add(Me.trbCumulusSize)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSize)
        Me.grpCumulusSize.Controls.Add(Me.Label1)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeLargest)
        Me.grpCumulusSize.Controls.Add(Me.Label4)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeLarge)
        Me.grpCumulusSize.Controls.Add(Me.Label5)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeMedium)
        Me.grpCumulusSize.Controls.Add(Me.Label6)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeSmall)
        Me.grpCumulusSize.Controls.Add(Me.Label7)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeSmaller)
        Me.grpCumulusSize.Controls.Add(Me.Label22)
        Me.grpCumulusSize.Controls.Add(Me.lblCumSizeSmallest)
        Me.grpCumulusSize.Location = New System.Drawing.Point(6, 6)
        Me.grpCumulusSize.Name = "grpCumulusSize"
        Me.grpCumulusSize.Size = New System.Drawing.Size(390, 580)
        Me.grpCumulusSize.TabIndex = 0
        Me.grpCumulusSize.Text = "Cumulus size"
        '
        'trbCumulusSize
        '
        Me.trbCumulusSize.Location = New System.Drawing.Point(16, 24)
        Me.trbCumulusSize.Maximum = 5
        Me.trbCumulusSize.Minimum = 0
        Me.trbCumulusSize.Name = "trbCumulusSize"
        Me.trbCumulusSize.Size = New System.Drawing.Size(250, 45)
        Me.trbCumulusSize.TabIndex = 0
        Me.trbCumulusSize.TickFrequency = 1
        Me.trbCumulusSize.Value = 3
        '
        'lblCumSize
        '
        Me.lblCumSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCumSize.Location = New System.Drawing.Point(280, 30)
        Me.lblCumSize.Name = "lblCumSize"
        Me.lblCumSize.Size = New System.Drawing.Size(80, 20)
        Me.lblCumSize.TabIndex = 1
        Me.lblCumSize.Text = "Small"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "0"
        '
        'lblCumSizeLargest
        '
        Me.lblCumSizeLargest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeLargest.Location = New System.Drawing.Point(40, 90)
        Me.lblCumSizeLargest.Name = "lblCumSizeLargest"
        Me.lblCumSizeLargest.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeLargest.TabIndex = 3
        Me.lblCumSizeLargest.Text = "Largest"
        Me.lblCumSizeLargest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "1"
        '
        'lblCumSizeLarge
        '
        Me.lblCumSizeLarge.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeLarge.Location = New System.Drawing.Point(40, 120)
        Me.lblCumSizeLarge.Name = "lblCumSizeLarge"
        Me.lblCumSizeLarge.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeLarge.TabIndex = 5
        Me.lblCumSizeLarge.Text = "Large"
        Me.lblCumSizeLarge.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 155)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "2"
        '
        'lblCumSizeMedium
        '
        Me.lblCumSizeMedium.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeMedium.Location = New System.Drawing.Point(40, 150)
        Me.lblCumSizeMedium.Name = "lblCumSizeMedium"
        Me.lblCumSizeMedium.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeMedium.TabIndex = 7
        Me.lblCumSizeMedium.Text = "Medium"
        Me.lblCumSizeMedium.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "3"
        '
        'lblCumSizeSmall
        '
        Me.lblCumSizeSmall.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeSmall.Location = New System.Drawing.Point(40, 180)
        Me.lblCumSizeSmall.Name = "lblCumSizeSmall"
        Me.lblCumSizeSmall.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeSmall.TabIndex = 9
        Me.lblCumSizeSmall.Text = "Small"
        Me.lblCumSizeSmall.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 215)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "4"
        '
        'lblCumSizeSmaller
        '
        Me.lblCumSizeSmaller.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeSmaller.Location = New System.Drawing.Point(40, 210)
        Me.lblCumSizeSmaller.Name = "lblCumSizeSmaller"
        Me.lblCumSizeSmaller.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeSmaller.TabIndex = 11
        Me.lblCumSizeSmaller.Text = "Smaller"
        Me.lblCumSizeSmaller.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 245)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(20, 13)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = "5"
        '
        'lblCumSizeSmallest
        '
        Me.lblCumSizeSmallest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCumSizeSmallest.Location = New System.Drawing.Point(40, 240)
        Me.lblCumSizeSmallest.Name = "lblCumSizeSmallest"
        Me.lblCumSizeSmallest.Size = New System.Drawing.Size(90, 22)
        Me.lblCumSizeSmallest.TabIndex = 13
        Me.lblCumSizeSmallest.Text = "Smallest"
        Me.lblCumSizeSmallest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpHasTower
        '
        Me.grpHasTower.Controls.Add(Me.lblHasTower)
        Me.grpHasTower.Controls.Add(Me.lblHasTowerYes)
        Me.grpHasTower.Controls.Add(Me.lblHasTowerNo)
        Me.grpHasTower.Location = New System.Drawing.Point(6, 6)
        Me.grpHasTower.Name = "grpHasTower"
        Me.grpHasTower.Size = New System.Drawing.Size(390, 150)
        Me.grpHasTower.TabIndex = 0
        Me.grpHasTower.Text = "Towering cumulus"
        '
        'lblHasTower
        '
        Me.lblHasTower.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHasTower.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHasTower.Location = New System.Drawing.Point(16, 28)
        Me.lblHasTower.Name = "lblHasTower"
        Me.lblHasTower.Size = New System.Drawing.Size(80, 22)
        Me.lblHasTower.TabIndex = 0
        Me.lblHasTower.Text = "NO"
        '
        'lblHasTowerYes
        '
        Me.lblHasTowerYes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblHasTowerYes.Location = New System.Drawing.Point(16, 70)
        Me.lblHasTowerYes.Name = "lblHasTowerYes"
        Me.lblHasTowerYes.Size = New System.Drawing.Size(80, 22)
        Me.lblHasTowerYes.TabIndex = 1
        Me.lblHasTowerYes.Text = "YES"
        Me.lblHasTowerYes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHasTowerNo
        '
        Me.lblHasTowerNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblHasTowerNo.Location = New System.Drawing.Point(110, 70)
        Me.lblHasTowerNo.Name = "lblHasTowerNo"
        Me.lblHasTowerNo.Size = New System.Drawing.Size(80, 22)
        Me.lblHasTowerNo.TabIndex = 2
        Me.lblHasTowerNo.Text = "NO"
        Me.lblHasTowerNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpHasShower
        '
        Me.grpHasShower.Controls.Add(Me.lblHasShower)
        Me.grpHasShower.Controls.Add(Me.lblHasShowerYes)
        Me.grpHasShower.Controls.Add(Me.lblHasShowerNo)
        Me.grpHasShower.Location = New System.Drawing.Point(6, 6)
        Me.grpHasShower.Name = "grpHasShower"
        Me.grpHasShower.Size = New System.Drawing.Size(390, 150)
        Me.grpHasShower.TabIndex = 0
        Me.grpHasShower.Text = "Showers"
        '
        'lblHasShower
        '
        Me.lblHasShower.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHasShower.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHasShower.Location = New System.Drawing.Point(16, 28)
        Me.lblHasShower.Name = "lblHasShower"
        Me.lblHasShower.Size = New System.Drawing.Size(80, 22)
        Me.lblHasShower.TabIndex = 0
        Me.lblHasShower.Text = "NO"
        '
        'lblHasShowerYes
        '
        Me.lblHasShowerYes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblHasShowerYes.Location = New System.Drawing.Point(16, 70)
        Me.lblHasShowerYes.Name = "lblHasShowerYes"
        Me.lblHasShowerYes.Size = New System.Drawing.Size(80, 22)
        Me.lblHasShowerYes.TabIndex = 1
        Me.lblHasShowerYes.Text = "YES"
        Me.lblHasShowerYes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHasShowerNo
        '
        Me.lblHasShowerNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblHasShowerNo.Location = New System.Drawing.Point(110, 70)
        Me.lblHasShowerNo.Name = "lblHasShowerNo"
        Me.lblHasShowerNo.Size = New System.Drawing.Size(80, 22)
        Me.lblHasShowerNo.TabIndex = 2
        Me.lblHasShowerNo.Text = "NO"
        Me.lblHasShowerNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFogEnd0
        '
        Me.lblFogEnd0.Location = New System.Drawing.Point(16, 508)
        Me.lblFogEnd0.Name = "lblFogEnd0"
        Me.lblFogEnd0.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd0.TabIndex = 0
        Me.lblFogEnd0.Text = "0"
        '
        'lblFogEnd5
        '
        Me.lblFogEnd5.Location = New System.Drawing.Point(16, 469)
        Me.lblFogEnd5.Name = "lblFogEnd5"
        Me.lblFogEnd5.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd5.TabIndex = 1
        Me.lblFogEnd5.Text = "5"
        '
        'lblFogEnd10
        '
        Me.lblFogEnd10.Location = New System.Drawing.Point(16, 429)
        Me.lblFogEnd10.Name = "lblFogEnd10"
        Me.lblFogEnd10.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd10.TabIndex = 2
        Me.lblFogEnd10.Text = "10"
        '
        'lblFogEnd15
        '
        Me.lblFogEnd15.Location = New System.Drawing.Point(16, 390)
        Me.lblFogEnd15.Name = "lblFogEnd15"
        Me.lblFogEnd15.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd15.TabIndex = 3
        Me.lblFogEnd15.Text = "15"
        '
        'lblFogEnd20
        '
        Me.lblFogEnd20.Location = New System.Drawing.Point(16, 350)
        Me.lblFogEnd20.Name = "lblFogEnd20"
        Me.lblFogEnd20.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd20.TabIndex = 4
        Me.lblFogEnd20.Text = "20"
        '
        'lblFogEnd25
        '
        Me.lblFogEnd25.Location = New System.Drawing.Point(16, 311)
        Me.lblFogEnd25.Name = "lblFogEnd25"
        Me.lblFogEnd25.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd25.TabIndex = 5
        Me.lblFogEnd25.Text = "25"
        '
        'lblFogEnd30
        '
        Me.lblFogEnd30.Location = New System.Drawing.Point(16, 272)
        Me.lblFogEnd30.Name = "lblFogEnd30"
        Me.lblFogEnd30.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd30.TabIndex = 6
        Me.lblFogEnd30.Text = "30"
        '
        'lblFogEnd35
        '
        Me.lblFogEnd35.Location = New System.Drawing.Point(16, 232)
        Me.lblFogEnd35.Name = "lblFogEnd35"
        Me.lblFogEnd35.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd35.TabIndex = 7
        Me.lblFogEnd35.Text = "35"
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(16, 193)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(40, 13)
        Me.Label60.TabIndex = 8
        Me.Label60.Text = "40"
        '
        'lblFogEnd45
        '
        Me.lblFogEnd45.Location = New System.Drawing.Point(16, 153)
        Me.lblFogEnd45.Name = "lblFogEnd45"
        Me.lblFogEnd45.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd45.TabIndex = 9
        Me.lblFogEnd45.Text = "45"
        '
        'lblFogEnd50
        '
        Me.lblFogEnd50.Location = New System.Drawing.Point(16, 114)
        Me.lblFogEnd50.Name = "lblFogEnd50"
        Me.lblFogEnd50.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd50.TabIndex = 10
        Me.lblFogEnd50.Text = "50"
        '
        'lblFogEnd55
        '
        Me.lblFogEnd55.Location = New System.Drawing.Point(16, 74)
        Me.lblFogEnd55.Name = "lblFogEnd55"
        Me.lblFogEnd55.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd55.TabIndex = 11
        Me.lblFogEnd55.Text = "55"
        '
        'lblFogEnd60
        '
        Me.lblFogEnd60.Location = New System.Drawing.Point(16, 35)
        Me.lblFogEnd60.Name = "lblFogEnd60"
        Me.lblFogEnd60.Size = New System.Drawing.Size(40, 13)
        Me.lblFogEnd60.TabIndex = 12
        Me.lblFogEnd60.Text = "60"
        '
        'lblFogEnd0to5
        '
        Me.lblFogEnd0to5.Location = New System.Drawing.Point(60, 475)
        Me.lblFogEnd0to5.Name = "lblFogEnd0to5"
        Me.lblFogEnd0to5.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd0to5.TabIndex = 13
        Me.lblFogEnd0to5.Text = ""
        '
        'lblFogEnd5to10
        '
        Me.lblFogEnd5to10.Location = New System.Drawing.Point(60, 435)
        Me.lblFogEnd5to10.Name = "lblFogEnd5to10"
        Me.lblFogEnd5to10.Size = New System.Drawing.Size(30, 40)
        Me.lblFogEnd5to10.TabIndex = 14
        Me.lblFogEnd5to10.Text = ""
        '
        'lblFogEnd10to15
        '
        Me.lblFogEnd10to15.Location = New System.Drawing.Point(60, 396)
        Me.lblFogEnd10to15.Name = "lblFogEnd10to15"
        Me.lblFogEnd10to15.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd10to15.TabIndex = 15
        Me.lblFogEnd10to15.Text = ""
        '
        'lblFogEnd15to20
        '
        Me.lblFogEnd15to20.Location = New System.Drawing.Point(60, 356)
        Me.lblFogEnd15to20.Name = "lblFogEnd15to20"
        Me.lblFogEnd15to20.Size = New System.Drawing.Size(30, 40)
        Me.lblFogEnd15to20.TabIndex = 16
        Me.lblFogEnd15to20.Text = ""
        '
        'lblFogEnd20to25
        '
        Me.lblFogEnd20to25.Location = New System.Drawing.Point(60, 317)
        Me.lblFogEnd20to25.Name = "lblFogEnd20to25"
        Me.lblFogEnd20to25.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd20to25.TabIndex = 17
        Me.lblFogEnd20to25.Text = ""
        '
        'lblFogEnd25to30
        '
        Me.lblFogEnd25to30.Location = New System.Drawing.Point(60, 278)
        Me.lblFogEnd25to30.Name = "lblFogEnd25to30"
        Me.lblFogEnd25to30.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd25to30.TabIndex = 18
        Me.lblFogEnd25to30.Text = ""
        '
        'lblFogEnd30to35
        '
        Me.lblFogEnd30to35.Location = New System.Drawing.Point(60, 238)
        Me.lblFogEnd30to35.Name = "lblFogEnd30to35"
        Me.lblFogEnd30to35.Size = New System.Drawing.Size(30, 40)
        Me.lblFogEnd30to35.TabIndex = 19
        Me.lblFogEnd30to35.Text = ""
        '
        'lblFogEnd35to40
        '
        Me.lblFogEnd35to40.Location = New System.Drawing.Point(60, 199)
        Me.lblFogEnd35to40.Name = "lblFogEnd35to40"
        Me.lblFogEnd35to40.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd35to40.TabIndex = 20
        Me.lblFogEnd35to40.Text = ""
        '
        'lblFogEnd40to45
        '
        Me.lblFogEnd40to45.Location = New System.Drawing.Point(60, 159)
        Me.lblFogEnd40to45.Name = "lblFogEnd40to45"
        Me.lblFogEnd40to45.Size = New System.Drawing.Size(30, 40)
        Me.lblFogEnd40to45.TabIndex = 21
        Me.lblFogEnd40to45.Text = ""
        '
        'lblFogEnd45to50
        '
        Me.lblFogEnd45to50.Location = New System.Drawing.Point(60, 120)
        Me.lblFogEnd45to50.Name = "lblFogEnd45to50"
        Me.lblFogEnd45to50.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd45to50.TabIndex = 22
        Me.lblFogEnd45to50.Text = ""
        '
        'lblFogEnd50to55
        '
        Me.lblFogEnd50to55.Location = New System.Drawing.Point(60, 80)
        Me.lblFogEnd50to55.Name = "lblFogEnd50to55"
        Me.lblFogEnd50to55.Size = New System.Drawing.Size(30, 40)
        Me.lblFogEnd50to55.TabIndex = 23
        Me.lblFogEnd50to55.Text = ""
        '
        'lblFogEnd55to60
        '
        Me.lblFogEnd55to60.Location = New System.Drawing.Point(60, 41)
        Me.lblFogEnd55to60.Name = "lblFogEnd55to60"
        Me.lblFogEnd55to60.Size = New System.Drawing.Size(30, 39)
        Me.lblFogEnd55to60.TabIndex = 24
        Me.lblFogEnd55to60.Text = ""
        '
        'trbFogEnd
        '
        Me.trbFogEnd.Location = New System.Drawing.Point(170, 30)
        Me.trbFogEnd.Maximum = 600
        Me.trbFogEnd.Name = "trbFogEnd"
        Me.trbFogEnd.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbFogEnd.Size = New System.Drawing.Size(45, 500)
        Me.trbFogEnd.TabIndex = 25
        Me.trbFogEnd.TickFrequency = 50
        Me.trbFogEnd.Value = 200
        '
        'lblFogEndValue
        '
        Me.lblFogEndValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFogEndValue.Location = New System.Drawing.Point(230, 30)
        Me.lblFogEndValue.Name = "lblFogEndValue"
        Me.lblFogEndValue.Size = New System.Drawing.Size(60, 20)
        Me.lblFogEndValue.TabIndex = 26
        Me.lblFogEndValue.Text = "20"
        '
        'lblFogEndKm
        '
        Me.lblFogEndKm.Location = New System.Drawing.Point(296, 33)
        Me.lblFogEndKm.Name = "lblFogEndKm"
        Me.lblFogEndKm.Size = New System.Drawing.Size(30, 13)
        Me.lblFogEndKm.TabIndex = 27
        Me.lblFogEndKm.Text = "km"
        '
        'grpFogZ
        '
        Me.grpFogZ.Controls.Add(Me.Label3)
        Me.grpFogZ.Controls.Add(Me.Label24)
        Me.grpFogZ.Controls.Add(Me.Label26)
        Me.grpFogZ.Controls.Add(Me.Label28)
        Me.grpFogZ.Controls.Add(Me.Label30)
        Me.grpFogZ.Controls.Add(Me.Label33)
        Me.grpFogZ.Controls.Add(Me.Label35)
        Me.grpFogZ.Controls.Add(Me.Label36)
        Me.grpFogZ.Controls.Add(Me.Label44)
        Me.grpFogZ.Controls.Add(Me.Label45)
        Me.grpFogZ.Controls.Add(Me.Label46)
        Me.grpFogZ.Controls.Add(Me.Label47)
        Me.grpFogZ.Controls.Add(Me.Label48)
        Me.grpFogZ.Controls.Add(Me.Label49)
        Me.grpFogZ.Controls.Add(Me.Label50)
        Me.grpFogZ.Controls.Add(Me.Label51)
        Me.grpFogZ.Controls.Add(Me.Label52)
        Me.grpFogZ.Controls.Add(Me.Label54)
        Me.grpFogZ.Controls.Add(Me.Label55)
        Me.grpFogZ.Controls.Add(Me.Label57)
        Me.grpFogZ.Controls.Add(Me.Label58)
        Me.grpFogZ.Controls.Add(Me.lblFogZ0to1)
        Me.grpFogZ.Controls.Add(Me.lblFogZ1to2)
        Me.grpFogZ.Controls.Add(Me.lblFogZ2to3)
        Me.grpFogZ.Controls.Add(Me.lblFogZ3to4)
        Me.grpFogZ.Controls.Add(Me.lblFogZ4to5)
        Me.grpFogZ.Controls.Add(Me.lblFogZ5to6)
        Me.grpFogZ.Controls.Add(Me.lblFogZ6to7)
        Me.grpFogZ.Controls.Add(Me.lblFogZ7to8)
        Me.grpFogZ.Controls.Add(Me.lblFogZ8to9)
        Me.grpFogZ.Controls.Add(Me.lblFogZ9to10)
        Me.grpFogZ.Controls.Add(Me.trbFogZ)
        Me.grpFogZ.Controls.Add(Me.lblFogZ)
        Me.grpFogZ.Controls.Add(Me.Label61)
        Me.grpFogZ.Location = New System.Drawing.Point(6, 6)
        Me.grpFogZ.Name = "grpFogZ"
        Me.grpFogZ.Size = New System.Drawing.Size(390, 580)
        Me.grpFogZ.TabIndex = 0
        Me.grpFogZ.Text = "Fog altitude"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 508)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "0"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(16, 484)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(50, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "500"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(16, 461)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(50, 13)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "1000"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(16, 437)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(50, 13)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "1500"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(16, 413)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(50, 13)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "2000"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(16, 390)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(50, 13)
        Me.Label33.TabIndex = 5
        Me.Label33.Text = "2500"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(16, 366)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(50, 13)
        Me.Label35.TabIndex = 6
        Me.Label35.Text = "3000"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(16, 342)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(50, 13)
        Me.Label36.TabIndex = 7
        Me.Label36.Text = "3500"
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(16, 319)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(50, 13)
        Me.Label44.TabIndex = 8
        Me.Label44.Text = "4000"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(16, 295)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(50, 13)
        Me.Label45.TabIndex = 9
        Me.Label45.Text = "4500"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(16, 272)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(50, 13)
        Me.Label46.TabIndex = 10
        Me.Label46.Text = "5000"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(16, 248)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(50, 13)
        Me.Label47.TabIndex = 11
        Me.Label47.Text = "5500"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(16, 224)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(50, 13)
        Me.Label48.TabIndex = 12
        Me.Label48.Text = "6000"
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(16, 201)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(50, 13)
        Me.Label49.TabIndex = 13
        Me.Label49.Text = "6500"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(16, 177)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(50, 13)
        Me.Label50.TabIndex = 14
        Me.Label50.Text = "7000"
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(16, 153)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(50, 13)
        Me.Label51.TabIndex = 15
        Me.Label51.Text = "7500"
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(16, 130)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(50, 13)
        Me.Label52.TabIndex = 16
        Me.Label52.Text = "8000"
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(16, 106)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(50, 13)
        Me.Label54.TabIndex = 17
        Me.Label54.Text = "8500"
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(16, 82)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(50, 13)
        Me.Label55.TabIndex = 18
        Me.Label55.Text = "9000"
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(16, 59)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(50, 13)
        Me.Label57.TabIndex = 19
        Me.Label57.Text = "9500"
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(16, 35)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(50, 13)
        Me.Label58.TabIndex = 20
        Me.Label58.Text = "10000"
        '
        'lblFogZ0to1
        '
        Me.lblFogZ0to1.Location = New System.Drawing.Point(70, 467)
        Me.lblFogZ0to1.Name = "lblFogZ0to1"
        Me.lblFogZ0to1.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ0to1.TabIndex = 21
        Me.lblFogZ0to1.Text = ""
        '
        'lblFogZ1to2
        '
        Me.lblFogZ1to2.Location = New System.Drawing.Point(70, 419)
        Me.lblFogZ1to2.Name = "lblFogZ1to2"
        Me.lblFogZ1to2.Size = New System.Drawing.Size(30, 48)
        Me.lblFogZ1to2.TabIndex = 22
        Me.lblFogZ1to2.Text = ""
        '
        'lblFogZ2to3
        '
        Me.lblFogZ2to3.Location = New System.Drawing.Point(70, 372)
        Me.lblFogZ2to3.Name = "lblFogZ2to3"
        Me.lblFogZ2to3.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ2to3.TabIndex = 23
        Me.lblFogZ2to3.Text = ""
        '
        'lblFogZ3to4
        '
        Me.lblFogZ3to4.Location = New System.Drawing.Point(70, 325)
        Me.lblFogZ3to4.Name = "lblFogZ3to4"
        Me.lblFogZ3to4.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ3to4.TabIndex = 24
        Me.lblFogZ3to4.Text = ""
        '
        'lblFogZ4to5
        '
        Me.lblFogZ4to5.Location = New System.Drawing.Point(70, 278)
        Me.lblFogZ4to5.Name = "lblFogZ4to5"
        Me.lblFogZ4to5.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ4to5.TabIndex = 25
        Me.lblFogZ4to5.Text = ""
        '
        'lblFogZ5to6
        '
        Me.lblFogZ5to6.Location = New System.Drawing.Point(70, 230)
        Me.lblFogZ5to6.Name = "lblFogZ5to6"
        Me.lblFogZ5to6.Size = New System.Drawing.Size(30, 48)
        Me.lblFogZ5to6.TabIndex = 26
        Me.lblFogZ5to6.Text = ""
        '
        'lblFogZ6to7
        '
        Me.lblFogZ6to7.Location = New System.Drawing.Point(70, 183)
        Me.lblFogZ6to7.Name = "lblFogZ6to7"
        Me.lblFogZ6to7.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ6to7.TabIndex = 27
        Me.lblFogZ6to7.Text = ""
        '
        'lblFogZ7to8
        '
        Me.lblFogZ7to8.Location = New System.Drawing.Point(70, 136)
        Me.lblFogZ7to8.Name = "lblFogZ7to8"
        Me.lblFogZ7to8.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ7to8.TabIndex = 28
        Me.lblFogZ7to8.Text = ""
        '
        'lblFogZ8to9
        '
        Me.lblFogZ8to9.Location = New System.Drawing.Point(70, 88)
        Me.lblFogZ8to9.Name = "lblFogZ8to9"
        Me.lblFogZ8to9.Size = New System.Drawing.Size(30, 48)
        Me.lblFogZ8to9.TabIndex = 29
        Me.lblFogZ8to9.Text = ""
        '
        'lblFogZ9to10
        '
        Me.lblFogZ9to10.Location = New System.Drawing.Point(70, 41)
        Me.lblFogZ9to10.Name = "lblFogZ9to10"
        Me.lblFogZ9to10.Size = New System.Drawing.Size(30, 47)
        Me.lblFogZ9to10.TabIndex = 30
        Me.lblFogZ9to10.Text = ""
        '
        'trbFogZ
        '
        Me.trbFogZ.Location = New System.Drawing.Point(170, 30)
        Me.trbFogZ.Maximum = 99
        Me.trbFogZ.Minimum = 0
        Me.trbFogZ.Name = "trbFogZ"
        Me.trbFogZ.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbFogZ.Size = New System.Drawing.Size(45, 500)
        Me.trbFogZ.TabIndex = 31
        Me.trbFogZ.TickFrequency = 5
        Me.trbFogZ.Value = 0
        '
        'lblFogZ
        '
        Me.lblFogZ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFogZ.Location = New System.Drawing.Point(230, 30)
        Me.lblFogZ.Name = "lblFogZ"
        Me.lblFogZ.Size = New System.Drawing.Size(70, 20)
        Me.lblFogZ.TabIndex = 32
        Me.lblFogZ.Text = "0"
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(306, 33)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(30, 13)
        Me.Label61.TabIndex = 33
        Me.Label61.Text = "ft"
        '
        'trayicon
        '
        Me.trayicon.Icon = CType(resources.GetObject("trayicon.Icon"), System.Drawing.Icon)
        Me.trayicon.Text = "Weather Commander"
        '
        'fclsMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 985)
        Me.Controls.Add(Me.Map1)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "fclsMain"
        Me.Text = "Weather Commander"
        CType(Me.trbFogZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbFogEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbCumulusSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbCumDensity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbCumulusBase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWindSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbWindSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbPressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbBrushSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFogZ.ResumeLayout(False)
        Me.grpFogZ.PerformLayout()
        Me.grpHasShower.ResumeLayout(False)
        Me.grpHasShower.PerformLayout()
        Me.grpHasTower.ResumeLayout(False)
        Me.grpHasTower.PerformLayout()
        Me.grpCumulusSize.ResumeLayout(False)
        Me.grpCumulusSize.PerformLayout()
        Me.grpCumulusDensity.ResumeLayout(False)
        Me.grpCumulusDensity.PerformLayout()
        Me.grpCumulusBase.ResumeLayout(False)
        Me.grpCumulusBase.PerformLayout()
        Me.grpWind.ResumeLayout(False)
        Me.grpWind.PerformLayout()
        Me.grpSetWind.ResumeLayout(False)
        Me.grpSetWind.PerformLayout()
        Me.grpSetTemp.ResumeLayout(False)
        Me.grpSetTemp.PerformLayout()
        Me.grpSetPressure.ResumeLayout(False)
        Me.grpSetPressure.PerformLayout()
        Me.grpWeatherTypes.ResumeLayout(False)
        Me.grpWeatherTypes.PerformLayout()
        Me.tabFogZ.ResumeLayout(False)
        Me.tabFogZ.PerformLayout()
        Me.tabFogEnd.ResumeLayout(False)
        Me.tabFogEnd.PerformLayout()
        Me.tabHasShower.ResumeLayout(False)
        Me.tabHasShower.PerformLayout()
        Me.tabHasTower.ResumeLayout(False)
        Me.tabHasTower.PerformLayout()
        Me.tabCSize.ResumeLayout(False)
        Me.tabCSize.PerformLayout()
        Me.tabCDensity.ResumeLayout(False)
        Me.tabCDensity.PerformLayout()
        Me.tabCBase.ResumeLayout(False)
        Me.tabCBase.PerformLayout()
        Me.tabWind.ResumeLayout(False)
        Me.tabWind.PerformLayout()
        Me.tabTemperature.ResumeLayout(False)
        Me.tabTemperature.PerformLayout()
        Me.tabPressure.ResumeLayout(False)
        Me.tabPressure.PerformLayout()
        Me.tabType.ResumeLayout(False)
        Me.tabType.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlSettings.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabType As System.Windows.Forms.TabPage
    Friend WithEvents tabPressure As System.Windows.Forms.TabPage
    Friend WithEvents tabTemperature As System.Windows.Forms.TabPage
    Friend WithEvents tabWind As System.Windows.Forms.TabPage
    Friend WithEvents grpWeatherTypes As System.Windows.Forms.GroupBox
    Friend WithEvents WeatherTypeLabel7 As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel6 As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel5 As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel4 As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel3 As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel1 As System.Windows.Forms.Label
    Friend WithEvents btnFalconLoc As System.Windows.Forms.Button
    Friend WithEvents lblColorOpacity As System.Windows.Forms.Label
    Friend WithEvents lblFillPerc As System.Windows.Forms.Label
    Friend WithEvents trbOpacity As System.Windows.Forms.TrackBar
    Friend WithEvents lblPress6 As System.Windows.Forms.Label
    Friend WithEvents lblPress5 As System.Windows.Forms.Label
    Friend WithEvents lblPress4 As System.Windows.Forms.Label
    Friend WithEvents lblPress3 As System.Windows.Forms.Label
    Friend WithEvents lblPress2 As System.Windows.Forms.Label
    Friend WithEvents lblPressM1 As System.Windows.Forms.Label
    Friend WithEvents lblPress10 As System.Windows.Forms.Label
    Friend WithEvents lblPress9 As System.Windows.Forms.Label
    Friend WithEvents lblPress8 As System.Windows.Forms.Label
    Friend WithEvents lblPress7 As System.Windows.Forms.Label
    Friend WithEvents lblPress11 As System.Windows.Forms.Label
    Friend WithEvents lblPress13 As System.Windows.Forms.Label
    Friend WithEvents lblPress12 As System.Windows.Forms.Label
    Friend WithEvents lblPress16 As System.Windows.Forms.Label
    Friend WithEvents lblTemp22 As System.Windows.Forms.Label
    Friend WithEvents lblTemp14 As System.Windows.Forms.Label
    Friend WithEvents lblTemp12 As System.Windows.Forms.Label
    Friend WithEvents lblTemp10 As System.Windows.Forms.Label
    Friend WithEvents lblTemp8 As System.Windows.Forms.Label
    Friend WithEvents lblTemp6 As System.Windows.Forms.Label
    Friend WithEvents lblTemp5 As System.Windows.Forms.Label
    Friend WithEvents lblTemp4 As System.Windows.Forms.Label
    Friend WithEvents lblTemp3 As System.Windows.Forms.Label
    Friend WithEvents grpWind As System.Windows.Forms.GroupBox
    Friend WithEvents lblWind14 As System.Windows.Forms.Label
    Friend WithEvents lblWind13 As System.Windows.Forms.Label
    Friend WithEvents lblWind12 As System.Windows.Forms.Label
    Friend WithEvents lblWind11 As System.Windows.Forms.Label
    Friend WithEvents lblWind10 As System.Windows.Forms.Label
    Friend WithEvents lblWind9 As System.Windows.Forms.Label
    Friend WithEvents lblWind8 As System.Windows.Forms.Label
    Friend WithEvents lblWind7 As System.Windows.Forms.Label
    Friend WithEvents lblWind6 As System.Windows.Forms.Label
    Friend WithEvents lblWind5 As System.Windows.Forms.Label
    Friend WithEvents lblWind4 As System.Windows.Forms.Label
    Friend WithEvents lblWind3 As System.Windows.Forms.Label
    Friend WithEvents lblWind2 As System.Windows.Forms.Label
    Friend WithEvents lblWind1 As System.Windows.Forms.Label
    Friend WithEvents lblTemp20 As System.Windows.Forms.Label
    Friend WithEvents lblTemp18 As System.Windows.Forms.Label
    Friend WithEvents lblTemp16 As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblTabY As System.Windows.Forms.Label
    Friend WithEvents lblTabX As System.Windows.Forms.Label
    Friend WithEvents WeatherTypeLabel2 As System.Windows.Forms.Label
    Friend WithEvents WindSpeedGoodLabel50 As System.Windows.Forms.Label
    Friend WithEvents WindSpeedGoodLabel150 As System.Windows.Forms.Label
    Friend WithEvents lblWindHdg As System.Windows.Forms.Label
    Friend WithEvents lblWindSpd As System.Windows.Forms.Label
    Friend WithEvents WindSpeedGoodLabel0 As System.Windows.Forms.Label
    Friend WithEvents trbWindSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents dlcWindHeading As SOLDERA.Controls.DialControl
    Friend WithEvents lblTempCVal As System.Windows.Forms.Label
    Friend WithEvents trbTemp As System.Windows.Forms.TrackBar
    Friend WithEvents lblType_1 As System.Windows.Forms.Label
    Friend WithEvents lblType_2 As System.Windows.Forms.Label
    Friend WithEvents lblType_3 As System.Windows.Forms.Label
    Friend WithEvents lblType_4 As System.Windows.Forms.Label
End Class
