' Declares the constants and control fields that frmMain's settings screens share. These are the
' text keys for each tab, the English messages named after the isPossible checks in their
' prefixes, tree node icon indices and separator, and the integer codes for each option. Yes/no
' options are _True/_False pairs where True is 1 and False is 0. Multi-choice options such as
' bridge repair, campaign mode, fuel limit and front lines use gap-free codes starting at 0. Host
' constants pair a display text with an identifier, so each pair has to be edited together. No
' methods are declared; apart from the control fields and components, the only field is one
' private Boolean.
Imports SOLVONEX.User32
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Starts as False, the Visual Basic default for a Boolean field, and nothing among these
    ''' declarations assigns it; being Private, only frmMain's own members across its partial
    ''' declarations can change it.
    ''' </summary>
    Private lockAllEvenement As Boolean


#Region " "


    '**************************************************************************
    '************** METHODE POUR LES PANELS ET LES BOUTONS ********************
    '**************************************************************************
#Region "Boutons et Panels"


    'DESCRIPTION LIENS XML ET CONTROLES
#Region "Liens XML et controles"


    ''' <summary>
    ''' Tab keys are plain strings. Nine of the values (FlightMode, Statistics, Remote, Clock,
    ''' Environments, GroundMovement, TerritorialControl, Recon, Fuel) are spelled exactly like the
    ''' TabPage fields declared further down.
    ''' </summary>
    Private Const LIB_TAB_GENERATE As String = "Generate"
    Private Const LIB_TAB_DATABASE As String = "Database"
    ''' <summary>
    ''' The value is the short word "Files", not the constant's full name, so any match on this key
    ''' has to use "Files".
    ''' </summary>
    Private Const LIB_TAB_FILESANDMISC As String = "Files"
    Private Const LIB_TAB_CAMPAIGNMODE As String = "CampaignMode"
    Private Const LIB_TAB_FLIGHTMODE As String = "FlightMode"
    Private Const LIB_TAB_RECON As String = "Recon"
    Private Const LIB_TAB_FUEL As String = "Fuel"
    Private Const LIB_TAB_GROUNDMOVEMENT As String = "GroundMovement"
    Private Const LIB_TAB_TERRITORIALCONTROL As String = "TerritorialControl"
    Private Const LIB_TAB_ENVIRONMENTS As String = "Environments"
    Private Const LIB_TAB_PLAYABILITY As String = "Playability"
    ''' <summary>
    ''' The constant name is shortened to STAT, but its value is the full word "Statistics", the
    ''' same as the TabPage field's name.
    ''' </summary>
    Private Const LIB_TAB_STAT As String = "Statistics"
    Private Const LIB_TAB_REMOTE As String = "Remote"
    Private Const LIB_TAB_CLOCK As String = "Clock"


#End Region


    ' GESTION DES TEXTES DANS LA STATUTS BARRE
#Region "Gestion des textes"


    ''' <summary>
    ''' Messages follow the pattern isPossible&lt;Check&gt;_&lt;Condition&gt;: the middle part names
    ''' the check and the suffix names the situation that selects the text, for example NoDB when no
    ''' database connection is active.
    ''' </summary>
    Private Const LIBTXT_isPossibleGenerate_NoDB As String = "No database connection is active - you must set a database connection."

    ''' <summary>
    ''' Campaign-settings texts: NoDB says saving is impossible, Territorial and Now invite changes,
    ''' and Campaign and Fuel say those settings are locked once initialization has happened.
    ''' </summary>
    Private Const LIBTXT_isPossibleCampaignParam_NoDB As String = "No database connection is active - saving campaign settings is not possible."
    Private Const LIBTXT_isPossibleCampaignParam_Territorial As String = "You can change territorial control settings now and/or just before each build."
    Private Const LIBTXT_isPossibleCampaignParam_Campaign As String = "It is not possible to change campaign mode settings after initialization."
    Private Const LIBTXT_isPossibleCampaignParam_Fuel As String = "It is not possible to change fuel consumption settings after initialization."
    Private Const LIBTXT_isPossibleCampaignParam_Now As String = "Warning! If you want to change campaign/territorial settings, do it NOW."

    ''' <summary>
    ''' Mission-settings texts come in three states: no database, the initial state where changes
    ''' apply before each build, and a prompt to change them now for the next mission.
    ''' </summary>
    Private Const LIBTXT_isPossibleInGameParam_NoDB As String = "No database connection is active - saving mission settings is not possible."
    Private Const LIBTXT_isPossibleInGameParam_Init As String = "You can change mission settings now and/or just before each build."
    Private Const LIBTXT_isPossibleInGameParam_Now As String = "If you want to change these settings for the next mission, do it NOW."

    ''' <summary>
    ''' Statistics texts mirror the campaign group: NoDB, a refusal while changes are not possible,
    ''' and a Now warning.
    ''' </summary>
    Private Const LIBTXT_isPossibleStat_NoDB As String = "No database connection is active - saving statistics settings is not possible."
    Private Const LIBTXT_isPossibleStat_Campaign As String = "It is not possible to change production and statistics settings at this time."
    Private Const LIBTXT_isPossibleStat_Now As String = "Warning! If you want to change factory production or statistics settings, do it NOW."

    ''' <summary>
    ''' The clock texts tie advancing the clock to the moment right after a mission has been
    ''' analyzed, or report that the setting cannot be saved without a database.
    ''' </summary>
    Private Const LIBTXT_isPossibleAdvanceClock_AfterAnalyzed As String = "The campaign clock can only be advanced immediately after a campaign mission has been 'Analyzed'."
    Private Const LIBTXT_isPossibleAdvanceClock_NoDB As String = "No database connection is active - saving the clock advance setting is not possible."

    ''' <summary>
    ''' Texts for the import-or-analyze check cover a missing data provider, a new campaign needing
    ''' a template file, the campaign case and two required boxes.
    ''' </summary>
    Private Const LIBTXT_isPossibleImportOrAnalyze_NotDataProvider As String = "No database is defined - see Database Tab screen."
    ''' <summary>
    ''' The value begins with a space, and any comparison against this exact text has to include it.
    ''' </summary>
    Private Const LIBTXT_isPossibleImportOrAnalyze_NotCampaign As String = " New Campaign: choose a campaign template (*.mis) file."
    Private Const LIBTXT_isPossibleImportOrAnalyze_Campaign As String = "Locating log file ..."
    ''' <summary>
    ''' The host-name and theatre-name messages both name the box that must be filled before the
    ''' check can pass.
    ''' </summary>
    Private Const LIBTXT_isPossibleImportOrAnalyze_NoHost As String = "The Host Name box must be filled out. Please enter a Host Name!"
    Private Const LIBTXT_isPossibleImportOrAnalyze_NoTheatre As String = "The Theatre Name box must be filled out.  Please enter a Theatre Name!"


#End Region


    ' GESTION DES TREE VIEW
#Region "Treeview array"
    ''' <summary>
    ''' Icon indices keyed to a Boolean state: true selects 1 and false selects 0, so a flag picks
    ''' its icon with one If.
    ''' </summary>
    Private Const TREEVIEW_IDX_ICONTRUE As Integer = 1
    Private Const TREEVIEW_IDX_ICONFALSE As Integer = 0
    ''' <summary>
    ''' A space, a hyphen and a space; joining "A" &amp; TREEVIEW_SEPARATOR &amp; "B" gives "A - B".
    ''' </summary>
    Private Const TREEVIEW_SEPARATOR As String = " - "
#End Region


#End Region


    'DESCRIPTION CONSTANTES POUR LES ECRANS MASQUES
#Region "Ecran Masques"


    ''' <summary>
    ''' Codes run 0, 1, 2 without gaps, so a list holding the three texts in that order has each
    ''' text at the index equal to its code. For example, code 2 selects "Bridge Repair Only By
    ''' Engineers".
    ''' </summary>
    Private Const BRIDGE_REPAIR_VALUE_NoRepair As Integer = 0
    Private Const BRIDGE_REPAIR_VALUE_AutomaticRepair As Integer = 1
    Private Const BRIDGE_REPAIR_VALUE_OnlyEngineersRepair As Integer = 2

    ''' <summary>
    ''' Each text shares the suffix of its code above; edit both together, or the shown text and the
    ''' code will disagree.
    ''' </summary>
    Private Const BRIDGE_REPAIR_VALUE_NoRepairTxt As String = "No Bridge Repair"
    Private Const BRIDGE_REPAIR_VALUE_AutomaticRepairTxt As String = "Automatic Bridge Repair"
    Private Const BRIDGE_REPAIR_VALUE_OnlyEngineersRepairTxt As String = "Bridge Repair Only By Engineers"

    ''' <summary>
    ''' Every yes/no pair in this block has True = 1 and False = 0, so a check box converts as
    ''' If(chk.Checked, 1, 0) and a value v reads back as v = 1; for example, 0 for FOG_OF_WAR means
    ''' off.
    ''' </summary>
    Private Const DYNAMIC_RECONNAISSANCE_True As Integer = 1
    Private Const DYNAMIC_RECONNAISSANCE_False As Integer = 0
    Private Const LOAD_AT_FULL_STRENGTH_True As Integer = 1
    Private Const LOAD_AT_FULL_STRENGTH_False As Integer = 0
    Private Const FOG_OF_WAR_True As Integer = 1
    Private Const FOG_OF_WAR_False As Integer = 0
    Private Const AIRCRAFT_CAPTURE_True As Integer = 1
    Private Const AIRCRAFT_CAPTURE_False As Integer = 0
    Private Const PLANE_REFIT_DELAY_True As Integer = 1
    Private Const PLANE_REFIT_DELAY_False As Integer = 0
    Private Const AUTO_INDUSTRIAL_REPAIR_True As Integer = 1
    Private Const AUTO_INDUSTRIAL_REPAIR_False As Integer = 0
    Private Const TEMPORY_AIRBASES_True As Integer = 1
    Private Const TEMPORY_AIRBASES_False As Integer = 0
    Private Const TRUNCATE_SEA_MISSIONS_True As Integer = 1
    Private Const TRUNCATE_SEA_MISSIONS_False As Integer = 0
    Private Const TRUNCATE_GROUND_MISSIONS_True As Integer = 1
    Private Const TRUNCATE_GROUND_MISSIONS_False As Integer = 0
    Private Const TAKEOFF_UNDER_FIRE_True As Integer = 1
    Private Const TAKEOFF_UNDER_FIRE_False As Integer = 0


    ''' <summary>
    ''' Disembarkation delay follows the same 1/0 rule.
    ''' </summary>
    Private Const DISEMBARKATION_DELAY_True As Integer = 1
    Private Const DISEMBARKATION_DELAY_False As Integer = 0

    ''' <summary>
    ''' The host seat option uses the same 1/0 encoding; the side and aircraft for that seat are
    ''' described by the constants that follow.
    ''' </summary>
    Private Const CREATE_HOST_SEAT_True As Integer = 1
    Private Const CREATE_HOST_SEAT_False As Integer = 0

    ''' <summary>
    ''' Each side has three linked constants: the alignment word, the flight code, and a verbose
    ''' label that repeats that same flight code in parentheses. Changing a flight code means
    ''' changing the verbose label as well.
    ''' </summary>
    Private Const HOST_ALIGNMENT_Allied As String = "Allied"
    Private Const HOST_FLIGHT_Allied As String = "r0133"
    Private Const HOST_ALIGNMENT_VERBOSE_Allied As String = "Allied (flight r0133)"
    ''' <summary>
    ''' Axis mirrors the Allied trio with its own flight code, and the verbose label again embeds
    ''' it.
    ''' </summary>
    Private Const HOST_ALIGNMENT_Axis As String = "Axis"
    Private Const HOST_FLIGHT_Axis As String = "g0133"
    Private Const HOST_ALIGNMENT_VERBOSE_Axis As String = "Axis (flight g0133)"

    ''' <summary>
    ''' Public, so other classes can read them. There are seven pairs, each a readable VERBOSE label
    ''' plus an identifier written with underscores. A chosen label maps to its identifier by
    ''' matching the VERBOSE value; for example, "Yak-15" gives "YAK_15".
    ''' </summary>
    Public Const HOST_AIRCRAFT_VERBOSE_109Z As String = "Bf-109Z"
    Public Const HOST_AIRCRAFT_109Z As String = "BF_109Z"
    Public Const HOST_AIRCRAFT_VERBOSE_P11 As String = "PZL P.11c"
    Public Const HOST_AIRCRAFT_P11 As String = "P_11C"
    Public Const HOST_AIRCRAFT_VERBOSE_Nate As String = "Ki-27 Ko (Nate)"
    Public Const HOST_AIRCRAFT_Nate As String = "KI_27_KO"
    Public Const HOST_AIRCRAFT_VERBOSE_Yak As String = "Yak-15"
    Public Const HOST_AIRCRAFT_Yak As String = "YAK_15"
    Public Const HOST_AIRCRAFT_VERBOSE_Rufe As String = "A6M2-N (Rufe)"
    Public Const HOST_AIRCRAFT_Rufe As String = "A6M2N"
    ''' <summary>
    ''' The two radar entries follow the same pair pattern; their identifiers differ only by the
    ''' _Late suffix, and their labels only by " Late".
    ''' </summary>
    Public Const HOST_AIRCRAFT_VERBOSE_Radar As String = "Radar Control"
    Public Const HOST_AIRCRAFT_Radar As String = "RadarControlChainHome"
    Public Const HOST_AIRCRAFT_VERBOSE_Radar_Late As String = "Radar Control Late"
    Public Const HOST_AIRCRAFT_Radar_Late As String = "RadarControlChainHome_Late"


    ''' <summary>
    ''' Another block of on/off pairs, each with 1 for on and 0 for off.
    ''' </summary>
    Private Const RADIO_SILENCE_True As Integer = 1
    Private Const RADIO_SILENCE_False As Integer = 0
    Private Const AIR_STARTS_FOR_ESCORTS_True As Integer = 1
    Private Const AIR_STARTS_FOR_ESCORTS_False As Integer = 0
    Private Const TEMPORY_AIRBASES_AIRSTART_True As Integer = 1
    Private Const TEMPORY_AIRBASES_AIRSTART_False As Integer = 0
    Private Const GLIDER_AIRSTART_True As Integer = 1
    Private Const GLIDER_AIRSTART_False As Integer = 0
    Private Const ENFORCE_LANDING_True As Integer = 1
    Private Const ENFORCE_LANDING_False As Integer = 0
    Private Const FIXED_LOADOUTS_True As Integer = 1
    Private Const FIXED_LOADOUTS_False As Integer = 0


    ''' <summary>
    ''' Wreckage settings are split into four categories (air, ground, sea, infrastructure), each
    ''' with its own 1/0 pair, so each category is set independently of the others.
    ''' </summary>
    Private Const BURNING_WRECKAGE_AIR_True As Integer = 1
    Private Const BURNING_WRECKAGE_AIR_False As Integer = 0
    Private Const BURNING_WRECKAGE_GROUND_True As Integer = 1
    Private Const BURNING_WRECKAGE_GROUND_False As Integer = 0
    Private Const BURNING_WRECKAGE_SEA_True As Integer = 1
    Private Const BURNING_WRECKAGE_SEA_False As Integer = 0
    Private Const BURNING_WRECKAGE_INFRASTRUCTURE_True As Integer = 1
    Private Const BURNING_WRECKAGE_INFRASTRUCTURE_False As Integer = 0
    ''' <summary>
    ''' The costs option uses the same 1/0 encoding.
    ''' </summary>
    Private Const USE_COSTS_True As Integer = 1
    Private Const USE_COSTS_False As Integer = 0

    ''' <summary>
    ''' The interrogations option also uses 1 for on and 0 for off.
    ''' </summary>
    Private Const INTERROGATIONS_True As Integer = 1
    Private Const INTERROGATIONS_False As Integer = 0


    ''' <summary>
    ''' Four levels numbered 0 to 3 in rising order from Simple to Strict. Levels can be tested by
    ''' order, such as mode &gt;= CGM_MODE_Normal, and a 0-based list index maps straight onto a
    ''' mode.
    ''' </summary>
    Private Const CGM_MODE_Simple As Integer = 0
    Private Const CGM_MODE_Relaxed As Integer = 1
    Private Const CGM_MODE_Normal As Integer = 2
    Private Const CGM_MODE_Strict As Integer = 3


    ''' <summary>
    ''' The skins option follows the 1/0 rule.
    ''' </summary>
    Private Const USE_SKINS_True As Integer = 1
    Private Const USE_SKINS_False As Integer = 0

    ''' <summary>
    ''' Factory production on is 1 and off is 0.
    ''' </summary>
    Private Const FACTORY_PRODUCTION_True As Integer = 1
    Private Const FACTORY_PRODUCTION_False As Integer = 0

    ''' <summary>
    ''' These codes are indices, not percentages: code = percent / 25 - 1, so 25 gives 0, 75 gives 2
    ''' and 100 gives 3. The percentage comes back as (code + 1) * 25.
    ''' </summary>
    Private Const FLIGHT_FUEL_LIMIT_25 As Integer = 0
    Private Const FLIGHT_FUEL_LIMIT_50 As Integer = 1
    Private Const FLIGHT_FUEL_LIMIT_75 As Integer = 2
    Private Const FLIGHT_FUEL_LIMIT_100 As Integer = 3


    ''' <summary>
    ''' Front-line modes run 0 to 2 from none through strategic to all. Together with the host
    ''' aircraft names, these are the only Public constants here.
    ''' </summary>
    Public Const FRONT_LINES_None As Integer = 0
    Public Const FRONT_LINES_Strategic As Integer = 1
    Public Const FRONT_LINES_All As Integer = 2


    ''' <summary>
    ''' Unlike the other pairs, False is declared before True, but the values still keep False = 0
    ''' and True = 1.
    ''' </summary>
    Private Const TRACK_FUEL_CONSUMPTION_False As Integer = 0
    Private Const TRACK_FUEL_CONSUMPTION_True As Integer = 1

    ''' <summary>
    ''' Six separate caps, one for each side and arena, all set to 200; because they are separate,
    ''' one cap can change without touching the others.
    ''' </summary>
    Private Const PLAYABILITY_AIR_ALLIED_Max As Integer = 200
    Private Const PLAYABILITY_GROUND_ALLIED_Max As Integer = 200
    Private Const PLAYABILITY_SEA_ALLIED_Max As Integer = 200
    Private Const PLAYABILITY_AIR_AXIS_Max As Integer = 200
    Private Const PLAYABILITY_GROUND_AXIS_Max As Integer = 200
    Private Const PLAYABILITY_SEA_AXIS_Max As Integer = 200


#End Region


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Controls are Friend WithEvents fields, so any method with a Handles clause on one of them is
    ''' bound to whatever instance the field holds; assigning a new control to the field moves that
    ''' binding to the new instance.
    ''' </summary>
    Friend WithEvents chkDynamicRecon As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlaneRefit As System.Windows.Forms.CheckBox
    Friend WithEvents txtInitialIntelligenceAxis As System.Windows.Forms.Label
    Friend WithEvents txtIndustrialRepairTime As System.Windows.Forms.Label
    Friend WithEvents FlightMode As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Statistics As System.Windows.Forms.TabPage
    Friend WithEvents lblStatistics As System.Windows.Forms.Label
    ''' <summary>
    ''' Scroll bars mostly come with a label on the same subject (scrollPilotLossAllied with
    ''' lblPilotLossAllied). When the user moves an HScrollBar, its Value stays between Minimum and
    ''' Maximum - LargeChange + 1.
    ''' </summary>
    Friend WithEvents scrollPilotLossAllied As System.Windows.Forms.HScrollBar
    Friend WithEvents chkUseCosts As System.Windows.Forms.CheckBox
    Friend WithEvents lblPilotLossAllied As System.Windows.Forms.Label
    Friend WithEvents Remote As System.Windows.Forms.TabPage
    Friend WithEvents labelMacroHelp As System.Windows.Forms.Label
    Friend WithEvents cmdMacroHelp As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAutoArchiveFolder As System.Windows.Forms.TextBox
    Friend WithEvents chkUploadFiles As System.Windows.Forms.CheckBox
    Friend WithEvents txtWebService As System.Windows.Forms.TextBox
    Friend WithEvents Clock As System.Windows.Forms.TabPage
    Friend WithEvents chkMaintainRecon As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdvanceClockRefit As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Unlike the scroll bars, a TrackBar can reach its Maximum through user input.
    ''' </summary>
    Friend WithEvents trkAdvanceClock As System.Windows.Forms.TrackBar
    Friend WithEvents txtStatus As System.Windows.Forms.Label
    Friend WithEvents cmdDoAdvanceClock As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtCampaignNow As System.Windows.Forms.Label
    Friend WithEvents TxtdbConnection As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtBoxMessTab As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' The field shares its name with its type, so inside the form an unqualified TreeView means
    ''' this field; the type is therefore written with its full namespace.
    ''' </summary>
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents LblGen As System.Windows.Forms.Label
    Friend WithEvents TextBoxMes As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmdForCmdLineLogFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents labelWebService As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Menu entries use the MenuItem class, whose Click event is raised when the entry is chosen.
    ''' </summary>
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAddDbItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFaq As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Each Panel groups the controls of one settings area; Panel1 to Panel5 further down use the
    ''' designer's numbered names.
    ''' </summary>
    Friend WithEvents PanelMissionMode As System.Windows.Forms.Panel
    Friend WithEvents PanelGenerate As System.Windows.Forms.Panel
    Friend WithEvents PanelDatabase As System.Windows.Forms.Panel
    Friend WithEvents PanelFilesAndMisc As System.Windows.Forms.Panel
    Friend WithEvents PanelCampaignMode As System.Windows.Forms.Panel
    Friend WithEvents PanelStatistics As System.Windows.Forms.Panel
    Friend WithEvents PanelRemoteFunctions As System.Windows.Forms.Panel
    Friend WithEvents PanelClock As System.Windows.Forms.Panel
    Friend WithEvents txtCodeRevision As System.Windows.Forms.Label
    ''' <summary>
    ''' Despite the cmd prefix, cmdAddDB and cmdRemoveDB are LinkLabels, not Buttons; a LinkLabel
    ''' raises LinkClicked when its link area is clicked.
    ''' </summary>
    Friend WithEvents cmdAddDB As System.Windows.Forms.LinkLabel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmdRemoveDB As System.Windows.Forms.LinkLabel
    Friend WithEvents Environments As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroundMovement As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEnforceLandings As System.Windows.Forms.CheckBox
    Friend WithEvents chkGliderAirStarts As System.Windows.Forms.CheckBox
    Friend WithEvents chkTempAirbaseAirStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkHostSeat As System.Windows.Forms.CheckBox
    Friend WithEvents chkEscortAirStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlliedRadioSilence As System.Windows.Forms.CheckBox
    Friend WithEvents chkFixedLoadouts As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents txtArtilleryRange As System.Windows.Forms.Label
    Friend WithEvents scrollArtilleryRange As System.Windows.Forms.HScrollBar
    Friend WithEvents labelAircraftParking As System.Windows.Forms.Label
    Friend WithEvents scrollAircraftParking As System.Windows.Forms.HScrollBar
    Friend WithEvents txtBarrageBalloons As System.Windows.Forms.Label
    Friend WithEvents scrollBarrageBalloons As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollAxisVehicleBreakdown As System.Windows.Forms.HScrollBar
    Friend WithEvents txtAxisVehicleBreakdown As System.Windows.Forms.Label
    Friend WithEvents scrollNavalROF As System.Windows.Forms.HScrollBar
    Friend WithEvents labelNavalRateOfFire As System.Windows.Forms.Label
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBurningWreckageInfrastructure As System.Windows.Forms.CheckBox
    Friend WithEvents chkBurningWreckageSea As System.Windows.Forms.CheckBox
    Friend WithEvents chkBurningWreckageGround As System.Windows.Forms.CheckBox
    Friend WithEvents chkBurningWreckageAir As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TerritorialControl As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' A NumericUpDown's Value is a Decimal kept between Minimum and Maximum, so it has to be
    ''' converted where an Integer is wanted.
    ''' </summary>
    Friend WithEvents numControlArtillery As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numControlArmour As System.Windows.Forms.NumericUpDown
    Friend WithEvents numControlVehicles As System.Windows.Forms.NumericUpDown
    Friend WithEvents numControlMechInfantry As System.Windows.Forms.NumericUpDown
    Friend WithEvents numControlPlatoons As System.Windows.Forms.NumericUpDown
    Friend WithEvents labelControlRadius As System.Windows.Forms.Label
    Friend WithEvents scrollControlRadius As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCGMMaxWPAllied As System.Windows.Forms.Label
    Friend WithEvents scrollCGMMaxWPAllied As System.Windows.Forms.HScrollBar
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents MenuQuit As System.Windows.Forms.MenuItem
    Friend WithEvents cmdFlushIP As System.Windows.Forms.Button
    Friend WithEvents chkPilotInterrogations As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents numControlRegInfantry As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollAlliedFactoryProduction As System.Windows.Forms.HScrollBar
    Friend WithEvents chkFactoryProduction As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtAlliedFactoryProduction As System.Windows.Forms.Label
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A DomainUpDown holds a list of items; SelectedIndex is -1 when nothing is selected, and Text
    ''' holds the string on display.
    ''' </summary>
    Friend WithEvents domainHostAircraft As System.Windows.Forms.DomainUpDown
    Friend WithEvents lblHostAircraft As System.Windows.Forms.Label
    Friend WithEvents lblHostAlignment As System.Windows.Forms.Label
    Friend WithEvents domainHostAlignment As System.Windows.Forms.DomainUpDown
    Friend WithEvents txtAxisFactoryProduction As System.Windows.Forms.Label
    Friend WithEvents scrollAxisFactoryProduction As System.Windows.Forms.HScrollBar
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAxisFlightFuelLimit As System.Windows.Forms.Label
    Friend WithEvents scrollAxisFlightFuelLimit As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollAlliedFlightFuelLimit As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAlliedFlightFuelLimit As System.Windows.Forms.Label
    Friend WithEvents scrollFrontLines As System.Windows.Forms.HScrollBar
    Friend WithEvents lblFrontLines As System.Windows.Forms.Label
    Friend WithEvents MenuForums As System.Windows.Forms.MenuItem
    Friend WithEvents Recon As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Each scrollRecon bar pairs with the lblRecon label that has the same trailing letter.
    ''' </summary>
    Friend WithEvents scrollReconA As System.Windows.Forms.HScrollBar
    Friend WithEvents lblReconE As System.Windows.Forms.Label
    Friend WithEvents scrollReconE As System.Windows.Forms.HScrollBar
    Friend WithEvents lblReconA As System.Windows.Forms.Label
    Friend WithEvents lblReconP As System.Windows.Forms.Label
    Friend WithEvents scrollReconV As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollReconT As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollReconS As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollReconR As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollReconP As System.Windows.Forms.HScrollBar
    Friend WithEvents lblReconR As System.Windows.Forms.Label
    Friend WithEvents lblReconS As System.Windows.Forms.Label
    Friend WithEvents lblReconT As System.Windows.Forms.Label
    Friend WithEvents lblReconV As System.Windows.Forms.Label
    Friend WithEvents lblGlobalReconDecay As System.Windows.Forms.Label
    Friend WithEvents scrollGlobalReconDecay As System.Windows.Forms.HScrollBar
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents lblReconI As System.Windows.Forms.Label
    Friend WithEvents scrollReconI As System.Windows.Forms.HScrollBar
    Friend WithEvents Fuel As System.Windows.Forms.TabPage
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents groupFuelInitials As System.Windows.Forms.GroupBox
    Friend WithEvents lblAxisFuelLoad As System.Windows.Forms.Label
    Friend WithEvents scrollAxisUnitFuelLoad As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAxisFuelReserves As System.Windows.Forms.Label
    Friend WithEvents scrollAxisFuelReserves As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAlliedFuelLoad As System.Windows.Forms.Label
    Friend WithEvents scrollAlliedUnitFuelLoad As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAlliedFuelReserves As System.Windows.Forms.Label
    Friend WithEvents scrollAlliedFuelReserves As System.Windows.Forms.HScrollBar
    Friend WithEvents chkFuelConsumption As System.Windows.Forms.CheckBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents groupFuelMultiplier As System.Windows.Forms.GroupBox
    Friend WithEvents lblGlobalFuelConsumptionMultiplier As System.Windows.Forms.Label
    Friend WithEvents lblGlobalFuelMultiplier As System.Windows.Forms.Label
    ''' <summary>
    ''' A single global fuel-consumption scroll bar sits beside the per-side fuel load and reserve
    ''' bars.
    ''' </summary>
    Friend WithEvents scrollGlobalFuelConsumptionMultiplier As System.Windows.Forms.HScrollBar
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents lblAlliedInfrastructureLoad As System.Windows.Forms.Label
    Friend WithEvents scrollAlliedInfrastructureLoad As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAxisInfrastructureLoad As System.Windows.Forms.Label
    Friend WithEvents scrollAxisInfrastructureLoad As System.Windows.Forms.HScrollBar
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents scrollNeutralInfrastructureLoad As System.Windows.Forms.HScrollBar
    Friend WithEvents lblNeutralInfrastructureLoad As System.Windows.Forms.Label
    Friend WithEvents chkInformationals As System.Windows.Forms.CheckBox
    Friend WithEvents lblSupplyUnitWeight As System.Windows.Forms.Label
    Friend WithEvents scrollSupplyUnitWeight As System.Windows.Forms.HScrollBar
    ''' <summary>
    ''' The morale bars come as one per side, each paired with an lbl label.
    ''' </summary>
    Friend WithEvents scrollAxisMorale As System.Windows.Forms.HScrollBar
    Friend WithEvents scrollAlliedMorale As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAlliedMorale As System.Windows.Forms.Label
    Friend WithEvents lblAxisMorale As System.Windows.Forms.Label
    Friend WithEvents chkTruncateGroundMissions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chkAllTargets As System.Windows.Forms.CheckBox
    Friend WithEvents chkAxisRadioSilence As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' trackSkillAxis is a TrackBar like trkAdvanceClock despite its different prefix, so its Value
    ''' can also reach Maximum.
    ''' </summary>
    Friend WithEvents trackSkillAxis As System.Windows.Forms.TrackBar
    Friend WithEvents labelAxisSkill As System.Windows.Forms.Label
    Friend WithEvents lblCGMMaxWPAxis As System.Windows.Forms.Label
    Friend WithEvents scrollCGMMaxWPAxis As System.Windows.Forms.HScrollBar
    ''' <summary>
    ''' The Allied initial-intelligence scroll bar pairs with the txtInitialIntelligenceAllied
    ''' label.
    ''' </summary>
    Friend WithEvents scrollInitialIntelligenceAllied As System.Windows.Forms.HScrollBar
    Friend WithEvents txtInitialIntelligenceAllied As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region


#End Region


End Class
