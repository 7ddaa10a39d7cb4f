Option Strict On
Option Explicit On

Imports System.IO
Imports Microsoft.Win32

Module basMain

#Region "DECLARE GLOBALES"
    '   Purpose:     This module contains variables and procedures shared between
    '                projects.

    'Ref 3.1B&Up Information about constants in current module 2004-07
    '   VAR not in basic module used by many module inside the library
#End Region

    ''' <summary>
    ''' Returns True whenever no exception occurs, even if the user cancels. On cancel strReturn is
    ''' left unchanged, so callers must test strReturn.
    ''' </summary>
    Public Function BrowserDialogFile(ByRef strReturn As String, ByVal title As String, ByVal filter As String) As Boolean
        'Ref 6.0.3.9 Add error trapping, capture file selection, remove line continuation spaces relics.
        Dim openFileDialog1 As New System.Windows.Forms.OpenFileDialog()

        BrowserDialogFile = False

        Try

            ' RestoreDirectory puts the process current directory back after the dialog closes.
            openFileDialog1.InitialDirectory = basFiles.strGamePath 'RECHECK
            openFileDialog1.Title = title
            ' The filter takes "label|pattern" pairs, as in FILTER_ALL_FILES. A malformed filter
            ' makes this setter raise an exception, which the Catch below reports.
            openFileDialog1.Filter = filter
            'Ref 3.4.6.11 End Filter with closing quotation mark.  The missing mark caused an error when trying to find the old .acf file.
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' CheckFileExists is the dialog option, True by default, not a test of the chosen
                ' file; while it is True the dialog accepts only existing files.
                If openFileDialog1.CheckFileExists Then
                    strReturn = openFileDialog1.FileName
                End If
            End If

            BrowserDialogFile = True

        Catch excp As Exception

            Call basMess.MessageBox("basMain.FileBrowserDialog: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)

        End Try

    End Function

    ''' <summary>
    ''' As with BrowserDialogFile, True means only that no exception occurred; on cancel strReturn
    ''' is unchanged.
    ''' </summary>
    Public Function BrowserDialogFolder(ByRef strReturn As String, ByVal title As String) As Boolean
        'Ref 3.2.02 Open a folder selection dialog.  Convert VB6 functionality to VB.Net.
        Dim openFolderDlg1 As New System.Windows.Forms.FolderBrowserDialog()

        BrowserDialogFolder = False

        Try
            openFolderDlg1.Description = title
            'Ref 4.08.06 Allow new folder to be created

            If openFolderDlg1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                strReturn = openFolderDlg1.SelectedPath

            End If

            BrowserDialogFolder = True

        Catch excp As Exception
            Call basMess.MessageBox("basMain.FolderBrowserDialog: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try

    End Function

#Region "CONSTANT LIBRARY"

    'Ref 3.1B&Up Campaign progress analysis order analysis flags
    'Ref 3.3.2.0 2007.30.04   Campign counle flags is divided into seperate numbers by thousands(e.g. 10,000 not 1,000); needs to be retrofitted.

    'Ref 3.1B&Up Campaign status flags are defined as:
    '   NoInit - Campaign is not yet initialized
    '   Initialized - All unit alive are confirmed via LOG, as determined at initialization
    '       and each succeeding build and analyze cycle.
    '   Built - Campaign mission set is built based on "Initialized" campaign picture.
    '   Analyzed - Campaign mission set is analyzed and target damage flagged in the
    '       database referencing archive directory VUPL directories.
    '       Campaign mission set is built based on "initialzed" campaign picture.

    Public Const CYCLE_NO_INIT As String = "NoInit"
    ''' <summary>
    ''' These texts are compared literally with stored Campaign_Status values, such as "Built" in
    ''' CheckMissionFilename. Changing one breaks matching with existing rows.
    ''' </summary>
    Public Const CYCLE_INIT As String = "Initialized"
    Public Const CYCLE_BUILT As String = "Built"
    Public Const CYCLE_ANALYZE As String = "Analyzed"
    Public Const CYCLE_ADVANCE As String = "ClockAdvance"

    'Ref 3.1B&Up--------------------- translate to constants further mission data __________________________USED
    Public intReconDecayRate As Integer
    Public intMaximumReconGain As Integer

    Public dblMinReconAltitude As Double
    Public dblMaxReconAltitude As Double
    Public dblMinReconRadius As Double
    Public dblMaxReconRadius As Double
    Public dblReconRadiusScale As Double
    Public dblReconMechanizedScale As Double
    Public dblReconCapitalShipScale As Double
    Public dblReconOtherShipScale As Double
    Public dblReconArmourScale As Double
    Public dblReconArtilleryScale As Double
    Public dblReconSpyScale As Double
    Public dblReconDetectSpyScale As Double
    Public dblReconOtherScale As Double

    'Ref 3.1B&Up Mission_Data file
    Public MISDATE As DateTime

    'Command results and common strings.
    Public Const CMD_OK As String = "CMD_OK"
    Public Const CMD_FALSE As String = "CMD_FALSE"
    Public Const CMD_APPLY As String = "CMD_APPLY"
    ''' <summary>
    ''' Unset settings hold this text. The checks strip it and treat a remaining length of 0 as
    ''' undefined.
    ''' </summary>
    Public Const TXT_UNDEFINED As String = "undefined"
    Public Const TXT_BLANK As String = ""
    Public Const FILTER_ALL_FILES As String = "All files|*.*"

    ''' <summary>
    ''' Matches mission dates such as "10 May 1941".
    ''' </summary>
    Public strMissionDateFormat As String = "d MMM yyyy"
    '   VWF-1.00  Remove string id's, 2005-04-02
    Public intCampaignDefaultSkill As Integer = 0

    'Ref 3.1B&Up Success can be replaced by "SuccessThreshold" parameter in the future
    Public intDemolitionSuccess As Integer = 85

    '   Minimum mission duration due to roll-back and upload concerns.
    '   During low network activity hours an upload for a small mission
    '   file roll-back was calculated at less than 30 seconds.
    '   Therefore, set this value to be safe.
    Public MINIMUMDURATION As Integer = 60 'Ref 3.3.13.3 reduce minimum acceptablly mission duration with countdown method.

    '   String to be populated from message files and used, when necessary,to
    '   designate that for a given island, whether group start or target, is not
    '   existent in land database.
    Public NOMATCHINGBASE As Object = "No matching base"
    Public NOFLAG As Object = "no flag"

    '   Threshold between normal base and temporary base.
    Public intNormalBaseThreshold As Integer = 1

    '   Threshold between temporary base and sea plane base.
    Public intTemporaryBaseThreshold As Integer = 1000
    Public intSeaplaneBaseThreshold As Integer = 2000

    '   String to be populated from message files and used, when necessary,to
    '   designate that a fixed base was determined to be temporary because both
    '   its host country and the aircraft host country of the aircraft were
    '   compatible with it, therefore a pilot died and the aircraft was deemed
    '   captured..
    Public HOSTRUNWAY As Object = "INF_HOSTRUNWAY"

    'Ref 3.1B&Up Variables shared by combined unit processing.
    Public COMBINED_VEHICLE As String = "Column"
    Public COMBINED_TRAIN As String = "Train"
    Public COMBINED_NO_MEMBER As String = "no member"
    '   String to signify in "combatUnit" section field parameter values that there are combined unit
    '   member which have been destroyed.  As an example, there are some Stuka's destroyed within this
    '   combatUnit section.
    Public COMBINED_MEMBER_DESTROYED As String = "X"
    '   String to signify in "combatUnit" section field parameter values that there are combined unit
    '   members which are not set.  This could occur if the units are well beyond their waypoints or
    '   due to incomplete field values in the ini file which were never populated.
    Public COMBINED_MEMBER_NOT_SET As String = "not set"

    'Ref 4.05.01 Initialize statistic counters used in BuildMessageCumulativeShipDamage()
    '   In 3.4.6.05, modifications were made to the variable "SHIPDAMAGEMODEL" to accommodate the
    '   less punitive approach to pristine ship damage use by most recordkeepers.
    '   To retain this pristine preference and approach, use the damage model
    '   "SHIPDAMAGEMODEL_INCREMENTAL" and place the associated code in the proper
    '   message handling routine.  Leave the code for the cumulative model in place
    '   so old saved files may be salvaged for post.
    Public SHIPDAMAGEMODEL_INCREMENTAL As String = "Incremental"
    Public SHIPDAMAGEMODEL_CUMULATIVE As String = "Cumulative"
    ''' <summary>
    ''' Module fields initialize in textual order, so this line must stay below
    ''' SHIPDAMAGEMODEL_INCREMENTAL or the default would be Nothing.
    ''' </summary>
    Public SHIPDAMAGEMODEL As String = basMain.SHIPDAMAGEMODEL_INCREMENTAL
    Public SHIPDAMAGE_BALLISTIC As String = "BallisticDamage"
    Public SHIPDAMAGE_EXPLOSIVE As String = "ExplosiveDamage"
    Public SHIPDAMAGE_REDUCTION As String = "ShipSpeedReduction"

    Public SHIPVITAL_BODY As String = "Body"
    Public SHIPVITAL_HULL1 As String = "Hull1"
    Public SHIPVITAL_HULL2 As String = "Hull2"
    Public SHIPVITAL_HULL3 As String = "Hull3"
    Public SHIPVITAL_DECK As String = "Deck"
    Public SHIPVITAL_GUNS As String = "Gun"
    Public SHIPVITAL_HEAD As String = "Head"
    Public SHIPVITAL_SUPER As String = "SS"
    Public SHIPVITAL_STACK As String = "Stack"
    Public SHIPVITAL_FUNNEL As String = "Funnel"

    'Ref 3.4.6.00 Move GUNFACTOR to this module, reduce "decay" of damaged value.
    'Ref 4.02.0 From 0.06 to 0.03 for suggestion of users
    Public SHIPVITAL_GUNFACTOR As Double = 0.03

    'Ref 4.05.01 These hashtables are used to accumulate damage if the DamageModel has been set
    'for cumulative damage values.
    Public hashShipStatus As New System.Collections.Hashtable()
    Public SKILLUPGRADE_ROOKIE As Double = 0.15
    Public SKILLUPGRADE_AVERAGE As Double = 0.12
    Public SKILLUPGRADE_VETERAN As Double = 0.07
    Public SKILLUPGRADE_ACE As Double = 0.0

    ''' <summary>
    ''' These tables are module-level, so their contents persist between campaign cycles until
    ''' cleared.
    ''' </summary>
    Public hashCombinedUnit As New System.Collections.Hashtable
    Public hashCombinedUnitDefinition As New System.Collections.Hashtable
    Public hashCapturedAICrew As New System.Collections.Hashtable

    Public PARTIALDAMAGETHRESHOLD As Double = 0.005 '3.4.6.16 Define threshold for considering a ship severly damaged.

#End Region 'end const / ENUM

#Region "ROBOT VAR"

    Public SHIP_SPEEDGOVERNOR_SEG_LENGTH As Object = 20000  'Ref 3.2.02.05 Five miles per bracket.
    Public SHIP_SPEEDGOVERNOR_END_LENGTH As Object = 10000  'Ref 3.2.02.05 Starting distance for slow down.

    Public RESPAWNBIGSHIP As Integer = 999999  'Default, not used, all big are used. 
    Public RESPAWNSHIP As Integer = 999999
    Public RESPAWNAEROANCHORED As Integer = 999999
    Public RESPAWNARTILLERY As Integer = 999999    'Default, all compulsory atilleries are used. 
    Public RESPAWNSEARCHLIGHT As Integer = 999999
    Public MISYEAR As Integer = 999999
    Public MISMONTH As Integer = 999999
    Public MISDAY As Integer = 999999
    Public MISHOUR As Integer = 999999
#End Region

#Region "DECLARE GLOBA PROTECTION"
    Public isAuthorized As Boolean = False
#End Region

    Public intProgressBarCount As Integer = 0
    Public intCycleExecutionDuration As Integer = 0

End Module
