Partial Class frmMain
    Inherits System.Windows.Forms.Form


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ParserMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuHostName = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuQuit = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuAddDbItem = New System.Windows.Forms.MenuItem
        Me.MenuOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuHelp = New System.Windows.Forms.MenuItem
        Me.MenuFaq = New System.Windows.Forms.MenuItem
        Me.MenuForums = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TxtBoxMessTab = New System.Windows.Forms.TextBox
        Me.TabCO = New System.Windows.Forms.TabControl
        Me.Generate = New System.Windows.Forms.TabPage
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.txtMissionLength = New System.Windows.Forms.Label
        Me.numMissionLength = New System.Windows.Forms.NumericUpDown
        Me.chkInformationals = New System.Windows.Forms.CheckBox
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.txtTheatre = New System.Windows.Forms.TextBox
        Me.txtHost = New System.Windows.Forms.TextBox
        Me.lblHost = New System.Windows.Forms.Label
        Me.lblTheatre = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cmdFlushIP = New System.Windows.Forms.Button
        Me.cmdFlushDatabaseOK = New System.Windows.Forms.Button
        Me.cmdImportLog = New System.Windows.Forms.Button
        Me.cmdAnalyzeLastMission = New System.Windows.Forms.Button
        Me.cmdBuildMission = New System.Windows.Forms.Button
        Me.PanelGenerate = New System.Windows.Forms.Panel
        Me.CampaignMode = New System.Windows.Forms.TabPage
        Me.GroupBox21 = New System.Windows.Forms.GroupBox
        Me.chkAceCharisma = New System.Windows.Forms.CheckBox
        Me.chkHSFX_Mod = New System.Windows.Forms.CheckBox
        Me.chkHumanReconSupply = New System.Windows.Forms.CheckBox
        Me.chkSkins = New System.Windows.Forms.CheckBox
        Me.txtInitialIntelligenceAllied = New System.Windows.Forms.Label
        Me.scrollInitialIntelligenceAllied = New System.Windows.Forms.HScrollBar
        Me.labelAxisSkill = New System.Windows.Forms.Label
        Me.trackSkillAxis = New System.Windows.Forms.TrackBar
        Me.chkTruncateGroundMissions = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblBridgeRepairMode = New System.Windows.Forms.Label
        Me.chkTemporaryAirbases = New System.Windows.Forms.CheckBox
        Me.chkTruncateSeaMissions = New System.Windows.Forms.CheckBox
        Me.chkDisembarkationDelay = New System.Windows.Forms.CheckBox
        Me.chkAircraftCapture = New System.Windows.Forms.CheckBox
        Me.chkFogOfWar = New System.Windows.Forms.CheckBox
        Me.chkLoadAtFullStrength = New System.Windows.Forms.CheckBox
        Me.cmdRestoreDefaults = New System.Windows.Forms.Button
        Me.scrollBridgeRepairTime = New System.Windows.Forms.HScrollBar
        Me.txtBridgeRepairTime = New System.Windows.Forms.Label
        Me.scrollIndustrialRepairTime = New System.Windows.Forms.HScrollBar
        Me.chkAutoIndustrialRepair = New System.Windows.Forms.CheckBox
        Me.scrollInitialIntelligenceAxis = New System.Windows.Forms.HScrollBar
        Me.trackSkillAllied = New System.Windows.Forms.TrackBar
        Me.labelAlliedSkill = New System.Windows.Forms.Label
        Me.chkDynamicRecon = New System.Windows.Forms.CheckBox
        Me.chkPlaneRefit = New System.Windows.Forms.CheckBox
        Me.txtInitialIntelligenceAxis = New System.Windows.Forms.Label
        Me.txtIndustrialRepairTime = New System.Windows.Forms.Label
        Me.trackBridgeRepair = New System.Windows.Forms.TrackBar
        Me.PanelCampaignMode = New System.Windows.Forms.Panel
        Me.Label22 = New System.Windows.Forms.Label
        Me.Recon = New System.Windows.Forms.TabPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.GroupBox26 = New System.Windows.Forms.GroupBox
        Me.lblReconI = New System.Windows.Forms.Label
        Me.scrollReconI = New System.Windows.Forms.HScrollBar
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.lblGlobalReconDecay = New System.Windows.Forms.Label
        Me.scrollGlobalReconDecay = New System.Windows.Forms.HScrollBar
        Me.lblReconV = New System.Windows.Forms.Label
        Me.lblReconT = New System.Windows.Forms.Label
        Me.lblReconS = New System.Windows.Forms.Label
        Me.lblReconR = New System.Windows.Forms.Label
        Me.lblReconP = New System.Windows.Forms.Label
        Me.scrollReconV = New System.Windows.Forms.HScrollBar
        Me.scrollReconT = New System.Windows.Forms.HScrollBar
        Me.scrollReconS = New System.Windows.Forms.HScrollBar
        Me.scrollReconR = New System.Windows.Forms.HScrollBar
        Me.scrollReconP = New System.Windows.Forms.HScrollBar
        Me.lblReconE = New System.Windows.Forms.Label
        Me.scrollReconE = New System.Windows.Forms.HScrollBar
        Me.lblReconA = New System.Windows.Forms.Label
        Me.scrollReconA = New System.Windows.Forms.HScrollBar
        Me.Fuel = New System.Windows.Forms.TabPage
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.groupFuelMultiplier = New System.Windows.Forms.GroupBox
        Me.lblAxisMorale = New System.Windows.Forms.Label
        Me.lblAlliedMorale = New System.Windows.Forms.Label
        Me.lblGlobalFuelConsumptionMultiplier = New System.Windows.Forms.Label
        Me.scrollAxisMorale = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedMorale = New System.Windows.Forms.HScrollBar
        Me.lblSupplyUnitWeight = New System.Windows.Forms.Label
        Me.scrollSupplyUnitWeight = New System.Windows.Forms.HScrollBar
        Me.lblGlobalFuelMultiplier = New System.Windows.Forms.Label
        Me.scrollGlobalFuelConsumptionMultiplier = New System.Windows.Forms.HScrollBar
        Me.chkFuelConsumption = New System.Windows.Forms.CheckBox
        Me.groupFuelInitials = New System.Windows.Forms.GroupBox
        Me.lblNeutralInfrastructureLoad = New System.Windows.Forms.Label
        Me.scrollNeutralInfrastructureLoad = New System.Windows.Forms.HScrollBar
        Me.Label30 = New System.Windows.Forms.Label
        Me.lblAlliedInfrastructureLoad = New System.Windows.Forms.Label
        Me.scrollAlliedInfrastructureLoad = New System.Windows.Forms.HScrollBar
        Me.lblAxisInfrastructureLoad = New System.Windows.Forms.Label
        Me.scrollAxisInfrastructureLoad = New System.Windows.Forms.HScrollBar
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.lblAlliedFuelLoad = New System.Windows.Forms.Label
        Me.scrollAlliedUnitFuelLoad = New System.Windows.Forms.HScrollBar
        Me.lblAlliedFuelReserves = New System.Windows.Forms.Label
        Me.scrollAlliedFuelReserves = New System.Windows.Forms.HScrollBar
        Me.lblAxisFuelLoad = New System.Windows.Forms.Label
        Me.scrollAxisUnitFuelLoad = New System.Windows.Forms.HScrollBar
        Me.lblAxisFuelReserves = New System.Windows.Forms.Label
        Me.scrollAxisFuelReserves = New System.Windows.Forms.HScrollBar
        Me.IdleUse = New System.Windows.Forms.TabPage
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Label42 = New System.Windows.Forms.Label
        Me.groupIdleUsage = New System.Windows.Forms.GroupBox
        Me.txtIdleDefault = New System.Windows.Forms.Label
        Me.txtIdleArmour = New System.Windows.Forms.Label
        Me.txtIdleUse = New System.Windows.Forms.Label
        Me.txtIdleVehicle = New System.Windows.Forms.Label
        Me.txtIdleAircraft = New System.Windows.Forms.Label
        Me.scrollDefaultIdleUse = New System.Windows.Forms.HScrollBar
        Me.scrollIdleArmourUse = New System.Windows.Forms.HScrollBar
        Me.txtIdleEngineer = New System.Windows.Forms.Label
        Me.scrollIdleAircraftUse = New System.Windows.Forms.HScrollBar
        Me.txtIdleShipping = New System.Windows.Forms.Label
        Me.txtIdleArtillery = New System.Windows.Forms.Label
        Me.scrollIdleShipUse = New System.Windows.Forms.HScrollBar
        Me.scrollIdleVehicleUse = New System.Windows.Forms.HScrollBar
        Me.scrollIdleArtilleryUse = New System.Windows.Forms.HScrollBar
        Me.scrollIdleEngineerUse = New System.Windows.Forms.HScrollBar
        Me.txtIdleUseTitle = New System.Windows.Forms.Label
        Me.FlightMode = New System.Windows.Forms.TabPage
        Me.Label13 = New System.Windows.Forms.Label
        Me.PanelMissionMode = New System.Windows.Forms.Panel
        Me.GroupBox25 = New System.Windows.Forms.GroupBox
        Me.lblAircraftBreakdownRateAxis = New System.Windows.Forms.Label
        Me.lblAircraftBreakdownRateAllied = New System.Windows.Forms.Label
        Me.scrollAircraftBreakdownAxis = New System.Windows.Forms.HScrollBar
        Me.scrollAircraftBreakdownAllied = New System.Windows.Forms.HScrollBar
        Me.Label36 = New System.Windows.Forms.Label
        Me.lblAlliedFlightFuelLimit = New System.Windows.Forms.Label
        Me.lblAxisFlightFuelLimit = New System.Windows.Forms.Label
        Me.scrollAxisFlightFuelLimit = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedFlightFuelLimit = New System.Windows.Forms.HScrollBar
        Me.GroupBox24 = New System.Windows.Forms.GroupBox
        Me.lblHostLocation = New System.Windows.Forms.Label
        Me.numHostY = New System.Windows.Forms.NumericUpDown
        Me.numHostX = New System.Windows.Forms.NumericUpDown
        Me.Label35 = New System.Windows.Forms.Label
        Me.lblHostAlignment = New System.Windows.Forms.Label
        Me.domainHostAlignment = New System.Windows.Forms.DomainUpDown
        Me.lblHostAircraft = New System.Windows.Forms.Label
        Me.domainHostAircraft = New System.Windows.Forms.DomainUpDown
        Me.chkHostSeat = New System.Windows.Forms.CheckBox
        Me.GroupBox23 = New System.Windows.Forms.GroupBox
        Me.chkLandingPenalties = New System.Windows.Forms.CheckBox
        Me.chkAlliedRadioSilence = New System.Windows.Forms.CheckBox
        Me.chkAxisRadioSilence = New System.Windows.Forms.CheckBox
        Me.chkBestPerfCeiling = New System.Windows.Forms.CheckBox
        Me.chkNoOffmapAxis = New System.Windows.Forms.CheckBox
        Me.chkNoOffmapAllied = New System.Windows.Forms.CheckBox
        Me.chkTOUnderFire = New System.Windows.Forms.CheckBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.chkEnforceLandings = New System.Windows.Forms.CheckBox
        Me.chkGliderAirStarts = New System.Windows.Forms.CheckBox
        Me.chkTempAirbaseAirStart = New System.Windows.Forms.CheckBox
        Me.chkEscortAirStart = New System.Windows.Forms.CheckBox
        Me.chkFixedLoadouts = New System.Windows.Forms.CheckBox
        Me.chkPilotInterrogations = New System.Windows.Forms.CheckBox
        Me.chkDelayedFlights = New System.Windows.Forms.CheckBox
        Me.TerritorialControl = New System.Windows.Forms.TabPage
        Me.GroupBox20 = New System.Windows.Forms.GroupBox
        Me.chkLockDissolve = New System.Windows.Forms.CheckBox
        Me.chkForwardSupply = New System.Windows.Forms.CheckBox
        Me.chkCreateSupplyPoints = New System.Windows.Forms.CheckBox
        Me.lblEnemyProximity = New System.Windows.Forms.Label
        Me.scrollEnemyProximity = New System.Windows.Forms.HScrollBar
        Me.Label21 = New System.Windows.Forms.Label
        Me.lblFrontLines = New System.Windows.Forms.Label
        Me.scrollFrontLines = New System.Windows.Forms.HScrollBar
        Me.numControlRegInfantry = New System.Windows.Forms.NumericUpDown
        Me.numControlArtillery = New System.Windows.Forms.NumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.numControlArmour = New System.Windows.Forms.NumericUpDown
        Me.numControlVehicles = New System.Windows.Forms.NumericUpDown
        Me.numControlMechInfantry = New System.Windows.Forms.NumericUpDown
        Me.numControlPlatoons = New System.Windows.Forms.NumericUpDown
        Me.labelControlRadius = New System.Windows.Forms.Label
        Me.scrollControlRadius = New System.Windows.Forms.HScrollBar
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.GroundMovement = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label25 = New System.Windows.Forms.Label
        Me.GroupBox22 = New System.Windows.Forms.GroupBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.comboCGMOtherAxis = New System.Windows.Forms.ComboBox
        Me.comboCGMInfantryAxis = New System.Windows.Forms.ComboBox
        Me.comboCGMColumnAxis = New System.Windows.Forms.ComboBox
        Me.comboCGMArmourAxis = New System.Windows.Forms.ComboBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.comboCGMOtherAllied = New System.Windows.Forms.ComboBox
        Me.comboCGMColumnAllied = New System.Windows.Forms.ComboBox
        Me.comboCGMInfantryAllied = New System.Windows.Forms.ComboBox
        Me.comboCGMArmourAllied = New System.Windows.Forms.ComboBox
        Me.txtDurationAirAxis = New System.Windows.Forms.Label
        Me.txtDurationGroundAxis = New System.Windows.Forms.Label
        Me.scrollAirDurationAxis = New System.Windows.Forms.HScrollBar
        Me.scrollGroundDurationAxis = New System.Windows.Forms.HScrollBar
        Me.txtDurationAirAllied = New System.Windows.Forms.Label
        Me.txtDurationGroundAllied = New System.Windows.Forms.Label
        Me.scrollAirDurationAllied = New System.Windows.Forms.HScrollBar
        Me.scrollGroundDurationAllied = New System.Windows.Forms.HScrollBar
        Me.scrollCGMMaxWPAxis = New System.Windows.Forms.HScrollBar
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.lblCGMMaxWPAxis = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblCGMMaxWPAllied = New System.Windows.Forms.Label
        Me.scrollCGMMaxWPAllied = New System.Windows.Forms.HScrollBar
        Me.Database = New System.Windows.Forms.TabPage
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.labelConnectionResult = New System.Windows.Forms.Label
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.radioMSAccess = New System.Windows.Forms.RadioButton
        Me.radioMySQL = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.cmdDatabaseConnection = New System.Windows.Forms.Button
        Me.panelMySQL = New System.Windows.Forms.Panel
        Me.chkUseExtendedInserts = New System.Windows.Forms.CheckBox
        Me.chkUseMySQLTransactions = New System.Windows.Forms.CheckBox
        Me.chkUseCompression = New System.Windows.Forms.CheckBox
        Me.cmdResetMySQL = New System.Windows.Forms.Button
        Me.lblMySQL4 = New System.Windows.Forms.Label
        Me.lblMySQL3 = New System.Windows.Forms.Label
        Me.lblMySQL2 = New System.Windows.Forms.Label
        Me.lblMySQL1 = New System.Windows.Forms.Label
        Me.lblMySQL5 = New System.Windows.Forms.Label
        Me.txtMySQLPassword = New System.Windows.Forms.TextBox
        Me.txtMySQLLogin = New System.Windows.Forms.TextBox
        Me.txtMySQLDatabase = New System.Windows.Forms.TextBox
        Me.txtMySQLPort = New System.Windows.Forms.TextBox
        Me.txtMySQLServer = New System.Windows.Forms.TextBox
        Me.panelMSAccess = New System.Windows.Forms.Panel
        Me.cmdResetMSAccess = New System.Windows.Forms.Button
        Me.lblMSAccess1 = New System.Windows.Forms.Label
        Me.cmdMSAccessDBFolder = New System.Windows.Forms.Button
        Me.lblMSAccess2 = New System.Windows.Forms.Label
        Me.txtDBLoc = New System.Windows.Forms.TextBox
        Me.PanelDatabase = New System.Windows.Forms.Panel
        Me.Environments = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox27 = New System.Windows.Forms.GroupBox
        Me.chkCCCIRestriction = New System.Windows.Forms.CheckBox
        Me.chkFurniture = New System.Windows.Forms.CheckBox
        Me.chkHeavyRailFreight = New System.Windows.Forms.CheckBox
        Me.chkAllTargets = New System.Windows.Forms.CheckBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.lblRunwayLights = New System.Windows.Forms.Label
        Me.scrollRunwayLights = New System.Windows.Forms.HScrollBar
        Me.txtAlliedVehicleBreakdown = New System.Windows.Forms.Label
        Me.scrollAlliedVehicleBreakdown = New System.Windows.Forms.HScrollBar
        Me.txtWreckageRate = New System.Windows.Forms.Label
        Me.scrollWreckageRate = New System.Windows.Forms.HScrollBar
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtArtilleryRange = New System.Windows.Forms.Label
        Me.scrollArtilleryRange = New System.Windows.Forms.HScrollBar
        Me.labelAircraftParking = New System.Windows.Forms.Label
        Me.scrollAircraftParking = New System.Windows.Forms.HScrollBar
        Me.txtBarrageBalloons = New System.Windows.Forms.Label
        Me.scrollBarrageBalloons = New System.Windows.Forms.HScrollBar
        Me.scrollAxisVehicleBreakdown = New System.Windows.Forms.HScrollBar
        Me.txtAxisVehicleBreakdown = New System.Windows.Forms.Label
        Me.scrollNavalROF = New System.Windows.Forms.HScrollBar
        Me.labelNavalRateOfFire = New System.Windows.Forms.Label
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.chkBurningWreckageInfrastructure = New System.Windows.Forms.CheckBox
        Me.chkBurningWreckageSea = New System.Windows.Forms.CheckBox
        Me.chkBurningWreckageGround = New System.Windows.Forms.CheckBox
        Me.chkBurningWreckageAir = New System.Windows.Forms.CheckBox
        Me.Statistics = New System.Windows.Forms.TabPage
        Me.PanelStatistics = New System.Windows.Forms.Panel
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.lblPilotLossAxis = New System.Windows.Forms.Label
        Me.scrollPilotLossAxis = New System.Windows.Forms.HScrollBar
        Me.lblStatistics = New System.Windows.Forms.Label
        Me.scrollPilotLossAllied = New System.Windows.Forms.HScrollBar
        Me.chkUseCosts = New System.Windows.Forms.CheckBox
        Me.lblPilotLossAllied = New System.Windows.Forms.Label
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.chkLockProductionAxis = New System.Windows.Forms.CheckBox
        Me.chkLockProductionAllied = New System.Windows.Forms.CheckBox
        Me.chkFactoryProductionGroups = New System.Windows.Forms.CheckBox
        Me.txtAxisSupplyProductionRate = New System.Windows.Forms.Label
        Me.txtAlliedSupplyProductionRate = New System.Windows.Forms.Label
        Me.scrollAxisSupplyProduction = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedSupplyProduction = New System.Windows.Forms.HScrollBar
        Me.txtProductionMode = New System.Windows.Forms.Label
        Me.scrollFactoryProductionMode = New System.Windows.Forms.HScrollBar
        Me.txtAxisFactoryProduction = New System.Windows.Forms.Label
        Me.scrollAxisFactoryProduction = New System.Windows.Forms.HScrollBar
        Me.txtAlliedFactoryProduction = New System.Windows.Forms.Label
        Me.scrollAlliedFactoryProduction = New System.Windows.Forms.HScrollBar
        Me.chkFactoryProduction = New System.Windows.Forms.CheckBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Radar = New System.Windows.Forms.TabPage
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.chkAxisIFF = New System.Windows.Forms.CheckBox
        Me.chkAxisShipRadar = New System.Windows.Forms.CheckBox
        Me.chkAxisGroundRadar = New System.Windows.Forms.CheckBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.chkAlliedShipRadar = New System.Windows.Forms.CheckBox
        Me.chkAlliedIFF = New System.Windows.Forms.CheckBox
        Me.chkAlliedGroundRadar = New System.Windows.Forms.CheckBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.chkRadar = New System.Windows.Forms.CheckBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.Playability = New System.Windows.Forms.TabPage
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.txtAxisSeaMax = New System.Windows.Forms.Label
        Me.txtAxisGroundMax = New System.Windows.Forms.Label
        Me.txtAxisAirMax = New System.Windows.Forms.Label
        Me.txtAlliedSeaMax = New System.Windows.Forms.Label
        Me.txtAlliedGroundMax = New System.Windows.Forms.Label
        Me.txtAlliedAirMax = New System.Windows.Forms.Label
        Me.scrollAxisSeaMax = New System.Windows.Forms.HScrollBar
        Me.scrollAxisGroundMax = New System.Windows.Forms.HScrollBar
        Me.scrollAxisAirMax = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedSeaMax = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedGroundMax = New System.Windows.Forms.HScrollBar
        Me.scrollAlliedAirMax = New System.Windows.Forms.HScrollBar
        Me.Label41 = New System.Windows.Forms.Label
        Me.Files = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.chkCoopModSlot = New System.Windows.Forms.CheckBox
        Me.chkRUProperties = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtLogFileLocation = New System.Windows.Forms.TextBox
        Me.cmdLogFileLocation = New System.Windows.Forms.Button
        Me.cmdMissionsFolder = New System.Windows.Forms.Button
        Me.chkOverWriteLog = New System.Windows.Forms.CheckBox
        Me.txtMissionFolder = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkSplashScreen = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CmdForCmdLineLogFile = New System.Windows.Forms.Button
        Me.TxtCmdLineFolder = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelFilesAndMisc = New System.Windows.Forms.Panel
        Me.Remote = New System.Windows.Forms.TabPage
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.labelWebService = New System.Windows.Forms.Label
        Me.txtWebService = New System.Windows.Forms.TextBox
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.labelMacroHelp = New System.Windows.Forms.Label
        Me.cmdMacroHelp = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAutoArchiveFolder = New System.Windows.Forms.TextBox
        Me.chkUploadFiles = New System.Windows.Forms.CheckBox
        Me.PanelRemoteFunctions = New System.Windows.Forms.Panel
        Me.Clock = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.chkConsumeSupply = New System.Windows.Forms.CheckBox
        Me.chkContinueFactoryProduction = New System.Windows.Forms.CheckBox
        Me.chkRepairInfrastructure = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtStatus = New System.Windows.Forms.Label
        Me.txtCampaignNow = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.chkMaintainRecon = New System.Windows.Forms.CheckBox
        Me.cmdDoAdvanceClock = New System.Windows.Forms.Button
        Me.trkAdvanceClock = New System.Windows.Forms.TrackBar
        Me.chkAdvanceClockRefit = New System.Windows.Forms.CheckBox
        Me.PanelClock = New System.Windows.Forms.Panel
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TxtdbConnection = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdRemoveDB = New System.Windows.Forms.LinkLabel
        Me.cmdAddDB = New System.Windows.Forms.LinkLabel
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.TextBoxMes = New System.Windows.Forms.TextBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.LblGen = New System.Windows.Forms.Label
        Me.txtCodeRevision = New System.Windows.Forms.Label
        Me.DCSBanner = New System.Windows.Forms.PictureBox
        Me.timeSEOWBlock = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.TabCO.SuspendLayout()
        Me.Generate.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.numMissionLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.CampaignMode.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        CType(Me.trackSkillAxis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackSkillAllied, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackBridgeRepair, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCampaignMode.SuspendLayout()
        Me.Recon.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GroupBox26.SuspendLayout()
        Me.Fuel.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.groupFuelMultiplier.SuspendLayout()
        Me.groupFuelInitials.SuspendLayout()
        Me.IdleUse.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.groupIdleUsage.SuspendLayout()
        Me.FlightMode.SuspendLayout()
        Me.PanelMissionMode.SuspendLayout()
        Me.GroupBox25.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        CType(Me.numHostY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHostX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox23.SuspendLayout()
        Me.TerritorialControl.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        CType(Me.numControlRegInfantry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numControlArtillery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numControlArmour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numControlVehicles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numControlMechInfantry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numControlPlatoons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.GroundMovement.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.Database.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.panelMySQL.SuspendLayout()
        Me.panelMSAccess.SuspendLayout()
        Me.Environments.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.Statistics.SuspendLayout()
        Me.PanelStatistics.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Radar.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Playability.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Files.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Remote.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.Clock.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        CType(Me.trkAdvanceClock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DCSBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ParserMenu
        '
        Me.ParserMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHostName, Me.MenuItem5, Me.MenuQuit})
        Me.MenuItem1.Text = "File"
        '
        'MenuHostName
        '
        Me.MenuHostName.Index = 0
        Me.MenuHostName.Text = "Change Host Name"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'MenuQuit
        '
        Me.MenuQuit.Index = 2
        Me.MenuQuit.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.MenuQuit.Text = "Quit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAddDbItem, Me.MenuOptions})
        Me.MenuItem2.Text = "Tools"
        '
        'MenuAddDbItem
        '
        Me.MenuAddDbItem.Index = 0
        Me.MenuAddDbItem.Text = "Add database"
        '
        'MenuOptions
        '
        Me.MenuOptions.Index = 1
        Me.MenuOptions.Text = "Options..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHelp, Me.MenuFaq, Me.MenuForums, Me.MenuItem11})
        Me.MenuItem3.Text = "Help"
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 0
        Me.MenuHelp.Text = "FENDALIA Resources"
        '
        'MenuFaq
        '
        Me.MenuFaq.Index = 1
        Me.MenuFaq.Text = "FENDALIA Wiki"
        '
        'MenuForums
        '
        Me.MenuForums.Index = 2
        Me.MenuForums.Text = "Official FENDALIA Forums"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.Text = "Development Credits"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "s_error.gif")
        Me.ImageList.Images.SetKeyName(1, "s_okay.gif")
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.Info
        Me.Label10.Location = New System.Drawing.Point(4, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(130, 22)
        Me.Label10.TabIndex = 59
        Me.Label10.Text = "Selected Database :"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TxtBoxMessTab)
        Me.GroupBox2.Controls.Add(Me.TabCO)
        Me.GroupBox2.Controls.Add(Me.ProgressBar)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(252, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(609, 440)
        Me.GroupBox2.TabIndex = 69
        Me.GroupBox2.TabStop = False
        '
        'TxtBoxMessTab
        '
        Me.TxtBoxMessTab.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.TxtBoxMessTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtBoxMessTab.CausesValidation = False
        Me.TxtBoxMessTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBoxMessTab.ForeColor = System.Drawing.Color.AliceBlue
        Me.TxtBoxMessTab.Location = New System.Drawing.Point(10, 16)
        Me.TxtBoxMessTab.Name = "TxtBoxMessTab"
        Me.TxtBoxMessTab.ReadOnly = True
        Me.TxtBoxMessTab.ShortcutsEnabled = False
        Me.TxtBoxMessTab.Size = New System.Drawing.Size(590, 13)
        Me.TxtBoxMessTab.TabIndex = 77
        Me.TxtBoxMessTab.TabStop = False
        Me.TxtBoxMessTab.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabCO
        '
        Me.TabCO.Controls.Add(Me.Generate)
        Me.TabCO.Controls.Add(Me.CampaignMode)
        Me.TabCO.Controls.Add(Me.Recon)
        Me.TabCO.Controls.Add(Me.Fuel)
        Me.TabCO.Controls.Add(Me.IdleUse)
        Me.TabCO.Controls.Add(Me.FlightMode)
        Me.TabCO.Controls.Add(Me.TerritorialControl)
        Me.TabCO.Controls.Add(Me.GroundMovement)
        Me.TabCO.Controls.Add(Me.Database)
        Me.TabCO.Controls.Add(Me.Environments)
        Me.TabCO.Controls.Add(Me.Statistics)
        Me.TabCO.Controls.Add(Me.Radar)
        Me.TabCO.Controls.Add(Me.Playability)
        Me.TabCO.Controls.Add(Me.Files)
        Me.TabCO.Controls.Add(Me.Remote)
        Me.TabCO.Controls.Add(Me.Clock)
        Me.TabCO.HotTrack = True
        Me.TabCO.Location = New System.Drawing.Point(3, 39)
        Me.TabCO.Multiline = True
        Me.TabCO.Name = "TabCO"
        Me.TabCO.SelectedIndex = 0
        Me.TabCO.Size = New System.Drawing.Size(601, 401)
        Me.TabCO.TabIndex = 73
        '
        'Generate
        '
        Me.Generate.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Generate.Controls.Add(Me.GroupBox12)
        Me.Generate.Controls.Add(Me.GroupBox8)
        Me.Generate.Controls.Add(Me.PanelGenerate)
        Me.Generate.Location = New System.Drawing.Point(4, 40)
        Me.Generate.Name = LIB_TAB_GENERATE
        Me.Generate.Size = New System.Drawing.Size(593, 357)
        Me.Generate.TabIndex = 5
        Me.Generate.Text = "Generate/Manage"
        Me.Generate.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.txtMissionLength)
        Me.GroupBox12.Controls.Add(Me.numMissionLength)
        Me.GroupBox12.Controls.Add(Me.chkInformationals)
        Me.GroupBox12.Controls.Add(Me.StatusLabel)
        Me.GroupBox12.Controls.Add(Me.txtTheatre)
        Me.GroupBox12.Controls.Add(Me.txtHost)
        Me.GroupBox12.Controls.Add(Me.lblHost)
        Me.GroupBox12.Controls.Add(Me.lblTheatre)
        Me.GroupBox12.Location = New System.Drawing.Point(9, 11)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(468, 340)
        Me.GroupBox12.TabIndex = 65
        Me.GroupBox12.TabStop = False
        '
        'txtMissionLength
        '
        Me.txtMissionLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMissionLength.Location = New System.Drawing.Point(6, 76)
        Me.txtMissionLength.Name = "txtMissionLength"
        Me.txtMissionLength.Size = New System.Drawing.Size(178, 23)
        Me.txtMissionLength.TabIndex = 61
        Me.txtMissionLength.Text = "Mission Length (hours) :"
        Me.txtMissionLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numMissionLength
        '
        Me.numMissionLength.Location = New System.Drawing.Point(189, 78)
        Me.numMissionLength.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.numMissionLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMissionLength.Name = "numMissionLength"
        Me.numMissionLength.Size = New System.Drawing.Size(35, 20)
        Me.numMissionLength.TabIndex = 60
        Me.numMissionLength.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkInformationals
        '
        Me.chkInformationals.Location = New System.Drawing.Point(189, 107)
        Me.chkInformationals.Name = "chkInformationals"
        Me.chkInformationals.Size = New System.Drawing.Size(250, 24)
        Me.chkInformationals.TabIndex = 59
        Me.chkInformationals.Text = "Enable Informational Popups"
        Me.chkInformationals.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.SystemColors.Info
        Me.StatusLabel.Location = New System.Drawing.Point(6, 102)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(457, 223)
        Me.StatusLabel.TabIndex = 53
        Me.StatusLabel.Text = "Enter a Host Name."
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTheatre
        '
        Me.txtTheatre.BackColor = System.Drawing.SystemColors.Menu
        Me.txtTheatre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTheatre.ForeColor = System.Drawing.Color.Black
        Me.txtTheatre.Location = New System.Drawing.Point(189, 48)
        Me.txtTheatre.MaxLength = 50
        Me.txtTheatre.Name = "txtTheatre"
        Me.txtTheatre.Size = New System.Drawing.Size(250, 21)
        Me.txtTheatre.TabIndex = 55
        '
        'txtHost
        '
        Me.txtHost.BackColor = System.Drawing.SystemColors.Menu
        Me.txtHost.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHost.ForeColor = System.Drawing.Color.Black
        Me.txtHost.Location = New System.Drawing.Point(189, 18)
        Me.txtHost.MaxLength = 50
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(250, 21)
        Me.txtHost.TabIndex = 54
        '
        'lblHost
        '
        Me.lblHost.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblHost.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHost.ForeColor = System.Drawing.SystemColors.Info
        Me.lblHost.Location = New System.Drawing.Point(41, 18)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(144, 21)
        Me.lblHost.TabIndex = 57
        Me.lblHost.Text = "Host Name :"
        Me.lblHost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTheatre
        '
        Me.lblTheatre.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblTheatre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTheatre.ForeColor = System.Drawing.SystemColors.Info
        Me.lblTheatre.Location = New System.Drawing.Point(53, 48)
        Me.lblTheatre.Name = "lblTheatre"
        Me.lblTheatre.Size = New System.Drawing.Size(131, 19)
        Me.lblTheatre.TabIndex = 58
        Me.lblTheatre.Text = "Theatre Name :"
        Me.lblTheatre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cmdFlushIP)
        Me.GroupBox8.Controls.Add(Me.cmdFlushDatabaseOK)
        Me.GroupBox8.Controls.Add(Me.cmdImportLog)
        Me.GroupBox8.Controls.Add(Me.cmdAnalyzeLastMission)
        Me.GroupBox8.Controls.Add(Me.cmdBuildMission)
        Me.GroupBox8.Location = New System.Drawing.Point(484, 10)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(98, 341)
        Me.GroupBox8.TabIndex = 63
        Me.GroupBox8.TabStop = False
        '
        'cmdFlushIP
        '
        Me.cmdFlushIP.BackgroundImage = CType(resources.GetObject("cmdFlushIP.BackgroundImage"), System.Drawing.Image)
        Me.cmdFlushIP.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdFlushIP.Location = New System.Drawing.Point(9, 251)
        Me.cmdFlushIP.Name = "cmdFlushIP"
        Me.cmdFlushIP.Size = New System.Drawing.Size(80, 40)
        Me.cmdFlushIP.TabIndex = 63
        Me.cmdFlushIP.Text = "Remove In Progress"
        Me.cmdFlushIP.UseVisualStyleBackColor = True
        '
        'cmdFlushDatabaseOK
        '
        Me.cmdFlushDatabaseOK.BackgroundImage = CType(resources.GetObject("cmdFlushDatabaseOK.BackgroundImage"), System.Drawing.Image)
        Me.cmdFlushDatabaseOK.Enabled = False
        Me.cmdFlushDatabaseOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFlushDatabaseOK.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdFlushDatabaseOK.Location = New System.Drawing.Point(9, 298)
        Me.cmdFlushDatabaseOK.Name = "cmdFlushDatabaseOK"
        Me.cmdFlushDatabaseOK.Size = New System.Drawing.Size(80, 37)
        Me.cmdFlushDatabaseOK.TabIndex = 61
        Me.cmdFlushDatabaseOK.Text = "Flush Database"
        '
        'cmdImportLog
        '
        Me.cmdImportLog.BackgroundImage = CType(resources.GetObject("cmdImportLog.BackgroundImage"), System.Drawing.Image)
        Me.cmdImportLog.Enabled = False
        Me.cmdImportLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImportLog.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdImportLog.Location = New System.Drawing.Point(9, 15)
        Me.cmdImportLog.Name = "cmdImportLog"
        Me.cmdImportLog.Size = New System.Drawing.Size(80, 38)
        Me.cmdImportLog.TabIndex = 56
        Me.cmdImportLog.Text = "Initialize Campaign"
        '
        'cmdAnalyzeLastMission
        '
        Me.cmdAnalyzeLastMission.BackgroundImage = CType(resources.GetObject("cmdAnalyzeLastMission.BackgroundImage"), System.Drawing.Image)
        Me.cmdAnalyzeLastMission.Enabled = False
        Me.cmdAnalyzeLastMission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnalyzeLastMission.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdAnalyzeLastMission.Location = New System.Drawing.Point(9, 109)
        Me.cmdAnalyzeLastMission.Name = "cmdAnalyzeLastMission"
        Me.cmdAnalyzeLastMission.Size = New System.Drawing.Size(80, 38)
        Me.cmdAnalyzeLastMission.TabIndex = 62
        Me.cmdAnalyzeLastMission.Text = "Analyze Last Mission"
        '
        'cmdBuildMission
        '
        Me.cmdBuildMission.BackgroundImage = CType(resources.GetObject("cmdBuildMission.BackgroundImage"), System.Drawing.Image)
        Me.cmdBuildMission.Enabled = False
        Me.cmdBuildMission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBuildMission.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdBuildMission.Location = New System.Drawing.Point(9, 62)
        Me.cmdBuildMission.Name = "cmdBuildMission"
        Me.cmdBuildMission.Size = New System.Drawing.Size(80, 37)
        Me.cmdBuildMission.TabIndex = 59
        Me.cmdBuildMission.Text = "Build Next Mission"
        '
        'PanelGenerate
        '
        Me.PanelGenerate.Location = New System.Drawing.Point(0, 1)
        Me.PanelGenerate.Name = "PanelGenerate"
        Me.PanelGenerate.Size = New System.Drawing.Size(591, 385)
        Me.PanelGenerate.TabIndex = 59
        '
        'CampaignMode
        '
        Me.CampaignMode.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.CampaignMode.Controls.Add(Me.GroupBox21)
        Me.CampaignMode.Controls.Add(Me.PanelCampaignMode)
        Me.CampaignMode.Location = New System.Drawing.Point(4, 40)
        Me.CampaignMode.Name = LIB_TAB_CAMPAIGNMODE
        Me.CampaignMode.Padding = New System.Windows.Forms.Padding(3)
        Me.CampaignMode.Size = New System.Drawing.Size(593, 357)
        Me.CampaignMode.TabIndex = 2
        Me.CampaignMode.Text = "Campaign Modes"
        Me.CampaignMode.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.chkAceCharisma)
        Me.GroupBox21.Controls.Add(Me.chkHSFX_Mod)
        Me.GroupBox21.Controls.Add(Me.chkHumanReconSupply)
        Me.GroupBox21.Controls.Add(Me.chkSkins)
        Me.GroupBox21.Controls.Add(Me.txtInitialIntelligenceAllied)
        Me.GroupBox21.Controls.Add(Me.scrollInitialIntelligenceAllied)
        Me.GroupBox21.Controls.Add(Me.labelAxisSkill)
        Me.GroupBox21.Controls.Add(Me.trackSkillAxis)
        Me.GroupBox21.Controls.Add(Me.chkTruncateGroundMissions)
        Me.GroupBox21.Controls.Add(Me.Label12)
        Me.GroupBox21.Controls.Add(Me.lblBridgeRepairMode)
        Me.GroupBox21.Controls.Add(Me.chkTemporaryAirbases)
        Me.GroupBox21.Controls.Add(Me.chkTruncateSeaMissions)
        Me.GroupBox21.Controls.Add(Me.chkDisembarkationDelay)
        Me.GroupBox21.Controls.Add(Me.chkAircraftCapture)
        Me.GroupBox21.Controls.Add(Me.chkFogOfWar)
        Me.GroupBox21.Controls.Add(Me.chkLoadAtFullStrength)
        Me.GroupBox21.Controls.Add(Me.cmdRestoreDefaults)
        Me.GroupBox21.Controls.Add(Me.scrollBridgeRepairTime)
        Me.GroupBox21.Controls.Add(Me.txtBridgeRepairTime)
        Me.GroupBox21.Controls.Add(Me.scrollIndustrialRepairTime)
        Me.GroupBox21.Controls.Add(Me.chkAutoIndustrialRepair)
        Me.GroupBox21.Controls.Add(Me.scrollInitialIntelligenceAxis)
        Me.GroupBox21.Controls.Add(Me.trackSkillAllied)
        Me.GroupBox21.Controls.Add(Me.labelAlliedSkill)
        Me.GroupBox21.Controls.Add(Me.chkDynamicRecon)
        Me.GroupBox21.Controls.Add(Me.chkPlaneRefit)
        Me.GroupBox21.Controls.Add(Me.txtInitialIntelligenceAxis)
        Me.GroupBox21.Controls.Add(Me.txtIndustrialRepairTime)
        Me.GroupBox21.Controls.Add(Me.trackBridgeRepair)
        Me.GroupBox21.Location = New System.Drawing.Point(8, 35)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(580, 319)
        Me.GroupBox21.TabIndex = 114
        Me.GroupBox21.TabStop = False
        '
        'chkAceCharisma
        '
        Me.chkAceCharisma.Location = New System.Drawing.Point(305, 170)
        Me.chkAceCharisma.Name = "chkAceCharisma"
        Me.chkAceCharisma.Size = New System.Drawing.Size(256, 24)
        Me.chkAceCharisma.TabIndex = 121
        Me.chkAceCharisma.Text = "Enable Famous Ace Charisma for Skill Upgrades"
        Me.chkAceCharisma.UseVisualStyleBackColor = True
        '
        'chkHSFX_Mod
        '
        Me.chkHSFX_Mod.Location = New System.Drawing.Point(24, 170)
        Me.chkHSFX_Mod.Name = "chkHSFX_Mod"
        Me.chkHSFX_Mod.Size = New System.Drawing.Size(277, 24)
        Me.chkHSFX_Mod.TabIndex = 120
        Me.chkHSFX_Mod.Text = "Enable HistorySFX Mod Objects"
        Me.chkHSFX_Mod.UseVisualStyleBackColor = True
        '
        'chkHumanReconSupply
        '
        Me.chkHumanReconSupply.Location = New System.Drawing.Point(305, 154)
        Me.chkHumanReconSupply.Name = "chkHumanReconSupply"
        Me.chkHumanReconSupply.Size = New System.Drawing.Size(235, 24)
        Me.chkHumanReconSupply.TabIndex = 119
        Me.chkHumanReconSupply.Text = "Enable Human Recon and Supply Flights"
        Me.chkHumanReconSupply.UseVisualStyleBackColor = True
        '
        'chkSkins
        '
        Me.chkSkins.Location = New System.Drawing.Point(24, 154)
        Me.chkSkins.Name = "chkSkins"
        Me.chkSkins.Size = New System.Drawing.Size(188, 20)
        Me.chkSkins.TabIndex = 118
        Me.chkSkins.Text = "Use Aircraft Paint Schemes (skins)"
        Me.chkSkins.UseVisualStyleBackColor = True
        '
        'txtInitialIntelligenceAllied
        '
        Me.txtInitialIntelligenceAllied.Location = New System.Drawing.Point(192, 198)
        Me.txtInitialIntelligenceAllied.Name = "txtInitialIntelligenceAllied"
        Me.txtInitialIntelligenceAllied.Size = New System.Drawing.Size(219, 20)
        Me.txtInitialIntelligenceAllied.TabIndex = 117
        Me.txtInitialIntelligenceAllied.Text = "... Initial Allied Campaign Intelligence (50%)"
        Me.txtInitialIntelligenceAllied.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollInitialIntelligenceAllied
        '
        Me.scrollInitialIntelligenceAllied.Location = New System.Drawing.Point(412, 200)
        Me.scrollInitialIntelligenceAllied.Maximum = 110
        Me.scrollInitialIntelligenceAllied.Name = "scrollInitialIntelligenceAllied"
        Me.scrollInitialIntelligenceAllied.Size = New System.Drawing.Size(156, 17)
        Me.scrollInitialIntelligenceAllied.TabIndex = 116
        Me.scrollInitialIntelligenceAllied.Value = 50
        '
        'labelAxisSkill
        '
        Me.labelAxisSkill.Location = New System.Drawing.Point(100, 49)
        Me.labelAxisSkill.Name = "labelAxisSkill"
        Me.labelAxisSkill.Size = New System.Drawing.Size(347, 23)
        Me.labelAxisSkill.TabIndex = 115
        Me.labelAxisSkill.Text = "Axis AI Skill Setting:"
        Me.labelAxisSkill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'trackSkillAxis
        '
        Me.trackSkillAxis.LargeChange = 1
        Me.trackSkillAxis.Location = New System.Drawing.Point(20, 49)
        Me.trackSkillAxis.Maximum = 6
        Me.trackSkillAxis.Name = "trackSkillAxis"
        Me.trackSkillAxis.Size = New System.Drawing.Size(80, 45)
        Me.trackSkillAxis.TabIndex = 114
        Me.trackSkillAxis.Value = 4
        '
        'chkTruncateGroundMissions
        '
        Me.chkTruncateGroundMissions.Location = New System.Drawing.Point(305, 122)
        Me.chkTruncateGroundMissions.Name = "chkTruncateGroundMissions"
        Me.chkTruncateGroundMissions.Size = New System.Drawing.Size(235, 20)
        Me.chkTruncateGroundMissions.TabIndex = 113
        Me.chkTruncateGroundMissions.Text = "Truncate Ground Mission Duration"
        Me.chkTruncateGroundMissions.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.Info
        Me.Label12.Location = New System.Drawing.Point(10, -2)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(174, 17)
        Me.Label12.TabIndex = 88
        Me.Label12.Text = "Campaign Mode Options"
        '
        'lblBridgeRepairMode
        '
        Me.lblBridgeRepairMode.Location = New System.Drawing.Point(65, 270)
        Me.lblBridgeRepairMode.Name = "lblBridgeRepairMode"
        Me.lblBridgeRepairMode.Size = New System.Drawing.Size(179, 20)
        Me.lblBridgeRepairMode.TabIndex = 112
        Me.lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_OnlyEngineersRepairTxt
        Me.lblBridgeRepairMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTemporaryAirbases
        '
        Me.chkTemporaryAirbases.Location = New System.Drawing.Point(305, 90)
        Me.chkTemporaryAirbases.Name = "chkTemporaryAirbases"
        Me.chkTemporaryAirbases.Size = New System.Drawing.Size(235, 20)
        Me.chkTemporaryAirbases.TabIndex = 110
        Me.chkTemporaryAirbases.Text = "Use Temporary Airbases"
        '
        'chkTruncateSeaMissions
        '
        Me.chkTruncateSeaMissions.Location = New System.Drawing.Point(305, 106)
        Me.chkTruncateSeaMissions.Name = "chkTruncateSeaMissions"
        Me.chkTruncateSeaMissions.Size = New System.Drawing.Size(243, 20)
        Me.chkTruncateSeaMissions.TabIndex = 108
        Me.chkTruncateSeaMissions.Text = "Truncate Sea Mission Duration (carrier ops)"
        '
        'chkDisembarkationDelay
        '
        Me.chkDisembarkationDelay.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkDisembarkationDelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.chkDisembarkationDelay.ForeColor = System.Drawing.SystemColors.Info
        Me.chkDisembarkationDelay.Location = New System.Drawing.Point(305, 138)
        Me.chkDisembarkationDelay.Name = "chkDisembarkationDelay"
        Me.chkDisembarkationDelay.Size = New System.Drawing.Size(184, 20)
        Me.chkDisembarkationDelay.TabIndex = 107
        Me.chkDisembarkationDelay.Text = "Enable Disembarkation Delays"
        Me.chkDisembarkationDelay.UseVisualStyleBackColor = False
        '
        'chkAircraftCapture
        '
        Me.chkAircraftCapture.Checked = True
        Me.chkAircraftCapture.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAircraftCapture.Location = New System.Drawing.Point(24, 122)
        Me.chkAircraftCapture.Name = "chkAircraftCapture"
        Me.chkAircraftCapture.Size = New System.Drawing.Size(256, 20)
        Me.chkAircraftCapture.TabIndex = 99
        Me.chkAircraftCapture.Text = "Enable Aircraft Capture at Overrun Airbases"
        '
        'chkFogOfWar
        '
        Me.chkFogOfWar.Location = New System.Drawing.Point(24, 106)
        Me.chkFogOfWar.Name = "chkFogOfWar"
        Me.chkFogOfWar.Size = New System.Drawing.Size(277, 20)
        Me.chkFogOfWar.TabIndex = 96
        Me.chkFogOfWar.Text = "Enable Fog of War (1 hour delay on intel updates)"
        '
        'chkLoadAtFullStrength
        '
        Me.chkLoadAtFullStrength.Location = New System.Drawing.Point(24, 90)
        Me.chkLoadAtFullStrength.Name = "chkLoadAtFullStrength"
        Me.chkLoadAtFullStrength.Size = New System.Drawing.Size(288, 20)
        Me.chkLoadAtFullStrength.TabIndex = 95
        Me.chkLoadAtFullStrength.Text = "Load all Ground/Sea Units with Maximum Strength"
        '
        'cmdRestoreDefaults
        '
        Me.cmdRestoreDefaults.ForeColor = System.Drawing.Color.Firebrick
        Me.cmdRestoreDefaults.Location = New System.Drawing.Point(457, 10)
        Me.cmdRestoreDefaults.Name = "cmdRestoreDefaults"
        Me.cmdRestoreDefaults.Size = New System.Drawing.Size(118, 62)
        Me.cmdRestoreDefaults.TabIndex = 94
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()

    End Sub

End Class
