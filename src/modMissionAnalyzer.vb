Imports System.Math
Imports ADODB
Imports System.IO
Imports System.Web.HttpUtility


Partial Module modMissionAnalyzer

#Region "Declarations"

#Region "New Mission Initialization declarations"

    Public dtMissionStartDate As Date
    Public intMissionDuration As Integer
    Public strMissionCommencement As String
    Public strPreviousMissionFileName As String
    Public strThisMap As String
    Public strPreviousMap As String
    Private strHostPilot As String

#End Region

#Region "File declarations"

    Public srLogMA As StreamReader      ' Stream Reader - Object that reads from a stream (LOG file)
    Public srMissionMA As StreamReader  ' Stream Reader - Object that reads from a stream (MISSION file)
    Private BeginDate As String         ' The date the coop mission began (e.g. '1941-08-23')
    Public BeginTime As String          ' The time the coop mission began (e.g. '15:45:03')
    Private EndTime As String           ' The time the coop mission ended (e.g. '15:45:03')

#End Region

#Region "End of Mission Report declarations"

    Public strEndOfMission As String
    Public strLastMissionSequenceNumber As String
    Public strDestroyedBridges As String
    Public strDiscoKills As String
    Public strDestroyedUnlandedAircraft As String

#End Region

#Region "Dominant Nation declarations"

    Public strDominantAllied As String
    Public strDominantAxis As String

#End Region

#Region "Destroyed Rolling Stock declarations"

    Public strRollingStopTrains As String

#End Region

#Region "Country Disposition declarations"

    Public strAlliedNavyName As String
    Public strAlliedRailwayName As String
    Public strAlliedFlotillas As String
    Public strAlliedPlatoons As String
    Public strAlliedTrains As String
    Public strAxisNavyName As String
    Public strAxisRailwayName As String
    Public strAxisFlotillas As String
    Public strAxisPlatoons As String
    Public strAxisTrains As String

#End Region

#Region "Hashtables"

    Public hashUnit As New Hashtable    ' Hashtable of units (key=Unit_Name, Value=hashUnitData)
    ' * ...each Unit itself is a Hashtable (hashUnitData) of its characteristics (key=Data_Label, Value=Data_Value) as follows:
    '   "Regno"                 Value=Registration number (e.g. '1')
    '   "RegDate"               Value=Registration date
    '   "Mission_Name"          Value=Name of active (in progress) mission (e.g. 'AArcro3G.Cri', 'null')
    '   "Parent_Name"           Value=Name of parent unit (e.g. 'plane_list_AF_RFCWingBf109Es_1077799760')
    '   "Unit_Type"             Value=Type of unit (e.g. 'Airframe')
    '   "Unit_Group"            Value=Group name of unit (e.g. 'AArcro3G.Cri')
    '   "Unit_Flight_Squadron"  Not applicable to this type of unit so this key is not defined for this hashUnitData.

    Private hashShipEvents As New Hashtable

    Private hashShipPriorState As New Hashtable

    Public hashShipSpeedProfile As New Hashtable

    Public hashInstallation As New Hashtable

    Private hashDriveable As New Hashtable

    Public hashPilotRecord As New Hashtable
    Public hashAICrewDisposition As New Hashtable

    Private hashTransporter As New Hashtable

    Public hashAirRegiment As New Hashtable
    Public hashAirRegimentStruct As New Hashtable

#End Region

#Region "Unit identification"

    ''' <summary>
    ''' Reset to 0 before each analysis, so unit numbering restarts on every run.
    ''' </summary>
    Public intNext_SE_Unit_Number As Integer = 0 ' Tracks next sequential unit no for assignment to new units

#End Region

#Region "Discovery/Sortie variables"

    Public intControlPoints As Integer = 0                      ' No of Discovery Special Areas
    Public strAllReconFlights As String = ""                    ' All Reconnaissance flights
    Public strConfirmedHumanReconFlights As String = ""         ' All confirmable Human Reconnaissance flights
    Public strVanquishedUnits As String = ""                    ' recon targets to be cancelled - vanquished units that move outside control point
    Public strAllSupplyDropFlights As String = ""               ' String to store all supply drop flights - used for confirming supply drop attacks
    Public strConfirmedHumanSupplyDropFlights As String = ""    ' String to store Human (Host) flights - used for confirming Supply drop with a photograph
    Public hashSupplyDropTime As New Hashtable                  ' Hashtable of DateTimes - key: pilotname index key, value: DateTime$ = expiry date and time
    Public strAllParatrooperAssaultFlights As String = ""       ' String to store all paratrooper assault flights - used for confirming paratrooper assaults
    Public strConfirmedHumanParatrooperAssaultFlights As String = "" ' String to store Human (Host) flights - used for confirming Paratrooper Assault with a photograph
    Public hashParatroooperAssaultTime As New Hashtable          ' Hashtable of DateTimes - key: pilotname index key, value: DateTime$ = expiry date and time
    Public hashCaptureEvents As New Hashtable                    ' Hashtable of DateTimes - key: pilotname index key, value: DateTime$ = expiry date and time

#End Region

#Region "Entity transfers (Discontinued)"

    Public strAirframesLost As String = ""

#End Region

#Region "Army Groups and their Divisions"

    ''' <summary>
    ''' The division arrays below are sized from this value once, when the module is first used;
    ''' changing intMaxDivisions afterwards does not resize them. With 250 the valid indices are 0
    ''' to 249.
    ''' </summary>
    Public intMaxDivisions As Integer = 250

    Public AlliedArmy As Array = Array.CreateInstance(
    GetType(Army_Division), intMaxDivisions)
    Public AxisArmy As Array = Array.CreateInstance(
    GetType(Army_Division), intMaxDivisions)

#End Region

#End Region

End Module

 '<Summary> Module to analyse events that occurred during the last mission and update the database accordingly </Summary>
Partial Module modMissionAnalyzer

#Region "Entry Point"

    Public Sub GetAnalyzedMission(ByVal item As Integer, ByRef strAnalyzedMissionName As String)

        ' Routine to return the last analyzed mission name
        ' The missions are selected and a recordset opened
        ' Then the mission name is extracted from the database

        ' The most recent mission is selected from the MissionData by finding the mission with the highest Mis_Nbr (mission number) field

        Dim rsMis As New Recordset

        Try

            ' The rows are sorted so the first record is the mission with the highest Mis_Nbr;
            ' only that row is read.
            Dim strSQLQuery As String = "SELECT * FROM MissionData ORDER BY Mis_Nbr DESC"
            openDBRecordset(item, rsMis, strSQLQuery)

            ' Extract the last Mission data from the recordset
            If Not rsMis.EOF Then
                ' The last analyzed mission was found so return its details back to the calling form:
                ' - Mission Name
                ' - Mission Sequence Number

                strAnalyzedMissionName = rsMis.Fields("Mission_Name").Value

                Dim dblTimeElapsed As Double = rsMis.Fields("Mis_Time").Value
                Dim dtmLastMissionStartDate As Date = rsMis.Fields("Mis_Date").Value
                ' The sequence number is taken from the end of the last mission, the start date
                ' plus the elapsed hours. For example, Mis_Date 1941-08-23 06:00 with Mis_Time 3
                ' gives 09:00 on that day, which DT2SN then converts.
                strLastMissionSequenceNumber = modUtilities.DT2SN(DateAdd(DateInterval.Hour, dblTimeElapsed, dtmLastMissionStartDate))

            Else    ' EOF - No mission in database
                ' When MissionData is empty, the sequence number is cleared, so later labels and
                ' uploads built from it carry an empty segment.
                strAnalyzedMissionName = "no mission"
                strLastMissionSequenceNumber = ""
            End If


            ' Finished with the recordset so close it
            rsMis.Close()

        Catch excError As Exception

            basMess.MessageBox("frmAdvanceClock.subGetAnalyzedMission: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

    Public Sub subAnalyzeMission(ByRef frm As Form, ByVal item As Integer, ByRef isSuccessful As Boolean)

        ' Top routine to Analyze the Mission
        ' This routine has the main call to the main routine subDoMissionAnalysis
        '       it also has support for creating a new campaign (mission not initialized)
        '       it also has support for debriefing an existing campaign (mission initialized)

        Try

            ' Set to False first, so every exit before the analysis completes reports failure to
            ' the caller.
            isSuccessful = False
            Dim Start_Time As Date = Now
            intProgressBarCount = 0
            OpenDBConnection(item)
            ProgressBarShow()                       ' Show progress bar
            If CS_Fog_Of_War = 1 Then               ' reserve some progress bar slots for special pre-debriefing processing
                ProgressBarInit(1, 25)
            Else
                ProgressBarInit(1, 32)
            End If
            ProgressBarTitle("SE DCS Mission Analysis")

            ' The mission analyser processes the Log and Mission files to obtain active unit details
            ' Then it updates the Unit table in the database with the updated details

            ' Once the Mission file line data is added to the UnitsData table,
            '   this is processed to fill various database tables with information
            '   as required.

            ' ================ SECTION 1 = COMMON TO ALL MISSIONS ==================

            ' =========== Part A - initialize log/mission files etc        ===========

            basMess.ProgressBarLabel("Opening Files ...")                                      ' Let user know what is happening
            ' A result greater than zero means the file could not be opened. These exits jump past
            ' Section 2 and the Catch straight to the progress bar reset, so nothing is written to
            ' the database.
            If OpenLogFile(item) > 0 Then
                ' No valid mission at all has been recorded in the log file
                basMess.StatusLabelTxt("Log file " + strFileName + " not found.", True)
                basMess.MessageBox("No valid mission has been recorded in the log file '" + strFileName + "'. You must run a coop mission in FB/AEP before you can analyze its log and mission data here in the DCS.", vbOKOnly + vbInformation)
                GoTo RecordAnalysisAborted
            End If
            If OpenMissionFile(item) > 0 Then
                ' If there is no mission file open then quit...
                basMess.StatusLabelTxt("Mission """ + basFiles.StrMissionFileName + """ not found.", True)
                basMess.MessageBox("Mission file """ + basFiles.StrMissionFileName + """ not found - check the Mission Folder location under the File : Options menu.", vbOKOnly + vbInformation)
                ' The log file is already open at this point, so it is closed before leaving.
                CloseLogFile(item)
                GoTo RecordAnalysisAborted
            End If

            If CheckMissionFilename(item) > 0 Then
                ' The mission name in the log file does not match the last build
                basMess.StatusLabelTxt("Mission filename """ + basFiles.StrMissionName + """ does not match!", True)
                basMess.MessageBox("Mission filename """ + basFiles.StrMissionName + """ found in the logfile does not match the filename generated during the last Build.", vbOKOnly + vbInformation)
                CloseLogFile(item)
                CloseMissionFile()
                GoTo RecordAnalysisAborted
            End If

            ' =========== Part B - do the mission analysis                 ===========

            intNext_SE_Unit_Number = 0                       ' Tracks next sequential unit no for assignment to new units
            hashPilotRecord.Clear()                         ' Hashtable to hold pilot event counts
            strAlliedPlatoons = ""                          ' Older format Tank units
            strAxisPlatoons = ""                            ' Older format Tank units
            strRollingStopTrains = ""
            hashUnit.Clear()                                ' Each run holds only its own units
            hashShipEvents.Clear()                          ' Each run applies only its own log's ship hits
            hashShipSpeedProfile.Clear()                    ' Each run profiles its own ships
            hashAICrewDisposition.Clear()                   ' Each run stores only its own AI crews
            MISYEAR = 999999                                ' No date until [SEASON] or the user gives one
            intControlPoints = 0                            ' Each run names its control points from CP1
            intMissionDuration = 0                          ' Set by the log's BEGIN/END pair
            BeginTime = ""
            EndTime = ""

            ' isSuccessful was set to False at the start and is passed by reference, so any early
            ' Exit Sub inside the analysis that leaves it unassigned still reads as a failure
            ' below.
            Call subDoMissionAnalysis(frm, item, isSuccessful) ' Call the main processing routine

            ' ============== SECTION 2 = mission resolution ============

            ' *Not* if we are initializing a campaign...
            Dim isGoal As Boolean
            ' Mission resolution runs only without fog of war. With fog of war, the only extra
            ' step is airbase control, and it runs only while the campaign is being initialized.
            If CS_Fog_Of_War = 0 And isSuccessful Then
                strLastMissionName = StrMissionName ' Update last mission name
                strThisMissionMap = strThisMap      ' Set last mission map to this mission's map
                basMess.StatusLabelTxt("Debriefing mission performance ...", False)                                      ' Let user know what is happening
                basMess.ProgressBarLabel("Gathering force reports ...")
                basMess.ProgressBarPerformStep()
                frmMain.Refresh()
                subResolveLastMission(item)
                modUtilities.subWriteStoredCampaignNotices(item, isGoal)
            ElseIf CS_Fog_Of_War = 1 And isSuccessful And Not User(item).IsCampaignInitialized Then
                strLastMissionName = StrMissionName ' Update last mission name
                strThisMissionMap = strThisMap      ' Set last mission map to this mission's map
                '   Special processing required for Airbase Control
                basMess.ProgressBarLabel("Controlling airbases ...")
                basMess.ProgressBarPerformStep()
                subUpdateAirbaseControl(item)

            End If

            ' Off-map reserves, fuel dumps and airbase fuel are seeded only on the run that
            ' creates the campaign; a debrief never resets them.
            If Not User(item).IsCampaignInitialized And isSuccessful Then
                ' Initialize Fuel Supplies only when initializing the campaign
                basMess.StatusLabelTxt("Initializing fuel supplies ...", False)
                basMess.ProgressBarLabel("Initializing fuel supplies ...")
                basMess.ProgressBarPerformStep()
                isInitializeOffMapReserves(item)
                isInitializeFuelDumps(item)
                isInitializeAirbaseFuelReserves(item)

            End If

            ' Freight is packed on every path that reaches here, including a failed analysis.
            packFreight(item)   ' Pack freight when mission analysis is complete

            frmSEMB.Text = "SEOW DCS Mission Analysis Complete!"

            Dim tsElapsed As TimeSpan = Now.Subtract(Start_Time)
            ' CInt rounds half to even, so 12.5 elapsed seconds are stored as 12.
            Dim intSecsElapsed As Integer = CInt(tsElapsed.TotalSeconds)
            intCycleExecutionDuration = intSecsElapsed

            If User(item).IsCampaignInitialized And isSuccessful Then

                'ANALYSIS MUST HAPPEN AFTER CAMPAIGN INITIALIZATION IS COMPLETE
                'THIS BLOCK LEADS TO IMMEDIATE CAMPAIGN UPLOAD TO MC2 SERVER
                Dim strFileExt As String = Path.GetExtension(User(item).txtLogFileLocation)
                ' The label is the log file name with the theatre and sequence number inserted
                ' before its extension. For example, "eventlog.lst" in theatre "East" with
                ' sequence "123" becomes "eventlog_SE-East-123.lst".
                Dim strMissionLabel As String = Path.GetFileName(User(item).txtLogFileLocation)
                strMissionLabel = Replace(strMissionLabel, strFileExt, "")
                strMissionLabel += "_SE-" + User(item).TxtTheatre + "-" + strLastMissionSequenceNumber + strFileExt


                subUpdateCampaignStatus(item, strThisMap, "Analyzed", strLastMissionSequenceNumber, strMissionLabel, intSecsElapsed)
                ' Both readers are closed before the upload, so this module no longer holds the
                ' log file open while it is sent.
                CloseLogFile(item)
                CloseMissionFile()

                User(item).strLoadedSector = strThisMap
                subUploadFile(item, User(item).txtLogFileLocation, strThisMap, strLastMissionSequenceNumber, strMissionLabel)
                User(item).IsCampaignInitialized = True

                basMess.StatusLabelTxt("Mission analysis complete (" + tsElapsed.TotalSeconds.ToString("#####.0") + " sec).", True)                      ' Let user know what is happening

                ' Inform user of successful completion
                basMess.MessageBox("The latest campaign mission for Sector " + strThisMap + _
                    ", Theatre '" + User(item).TxtTheatre + "' has been analyzed. There are " + CStr(intInProgress(item)) + _
                    " missions in progress. Check the situation map in the MP.", _
                    vbOKOnly + vbInformation)

            ElseIf isSuccessful Then
                ' The campaign has just been initialized so flag user and inform user how many missions are in progress
                subUpdateCampaignStatus(item, strThisMap, "Initialized", strLastMissionSequenceNumber, Path.GetFileName(StrAbsoluteMissionFileName), intSecsElapsed)
                subUploadFile(item, StrAbsoluteMissionFileName, strThisMap, strLastMissionSequenceNumber)
                ' The companion file is found by replacing ".mis" in the path. For example,
                ' "C:\Missions\Crimea1.mis" becomes "C:\Missions\Crimea1.properties".
                subUploadFile(item, Replace(StrAbsoluteMissionFileName, ".mis", ".properties"), strThisMap, strLastMissionSequenceNumber)
                User(item).strLoadedSector = strThisMap
                CloseLogFile(item)
                CloseMissionFile()

                ' The flag is set only after the status update and both uploads have returned; an
                ' exception in any of them jumps to the Catch and leaves the campaign flagged as
                ' not initialized.
                User(item).IsCampaignInitialized = True
                basMess.MessageBox("A new campaign has been created for Sector " + strThisMap + _
                    ", Theatre '" + User(item).TxtTheatre + "' (with " + CStr(intInProgress(item)) + _
                    " missions in progress). Check the situation map in the MP.", _
                    vbOKOnly + vbInformation)

                basMess.StatusLabelTxt("Campaign initialization complete (" + tsElapsed.TotalSeconds.ToString("#####.0") + " sec).", True)

            ElseIf Not isSuccessful Then

                ' On failure, MissionData decides the outcome. With no rows, nothing was stored
                ' and only a status message is shown. With rows in an uninitialized campaign, the
                ' partial initialization is flushed from the database. With rows in an initialized
                ' campaign, the data is kept and the user is warned.
                Dim rsMis As New Recordset
                openDBRecordset(item, rsMis, "SELECT * FROM MissionData")

                ' Extract the last Mission data from the recordset
                If rsMis.EOF Then ' EOF - No missions in database, must not have been initialized correctly before
                    If User(item).IsCampaignInitialized Then
                        basMess.StatusLabelTxt("Campaign Aborted!", True)

                    Else
                        basMess.StatusLabelTxt("Campaign Initialization Aborted - Try Again!", True)
                    End If

                    rsMis.Close()

                Else
                    rsMis.Close()
                    If User(item).IsCampaignInitialized Then
                        basMess.StatusLabelTxt("Mission Analysis Failed - Proceed at Own Risk!", True)
                    Else
                        basMess.StatusLabelTxt("Campaign Initialization Failed - Flush the Database!", True)
                        subFlushDB(item)
                    End If
                End If
                ' A failed run leaves no sector loaded, whichever branch above was taken.
                User(item).strLoadedSector = "no sector"
                CloseLogFile(item)
                CloseMissionFile()
            End If

            ' ================= Section 3 = Common to all missions =============

            frmSEMB.Text = "SEOW DCS Alert"

        Catch excError As Exception

            basMess.MessageBox("modMissionAnalyzer.subAnalyzeMission: " & Err.Number & " " & Err.Description, vbCritical)
            If srLogMA IsNot Nothing Then CloseLogFile(item)
            If srMissionMA IsNot Nothing Then CloseMissionFile()

        End Try

        '  ========================================================
RecordAnalysisAborted: ' Jump here if the mission analysis is exited early due to data entry errors
        ' Reached on every path: normal completion, after the Catch, and from the early GoTo
        ' exits. The progress bar is always reset and hidden.
        ProgressBarValue(0)                         ' Reset bar
        ProgressBarHide()                               ' Hide progress bar

    End Sub

    Private Function intInProgress(ByVal item As Integer) As Integer

        ' Routine to return the number of missions still in progress
        Dim rss As New ADODB.Recordset
        Dim strSQLString As String

        Try

            ' Each distinct pair of mission and unit group with an unreached waypoint counts once.
            ' Quotes in the mission name are doubled so the name stays inside the SQL string
            ' literal.
            strSQLString = "SELECT DISTINCT Mission_Name,Unit_Group FROM Waypoints WHERE Mission_Name='" + Replace(StrMissionName, "'", "''") + "' AND Reached=0;"

            openDBRecordset(item, rss, strSQLString)
            ' If an exception occurs before this assignment, the function returns 0.
            intInProgress = rss.RecordCount
            rss.Close()

        Catch excError As Exception

            basMess.MessageBox("modMissionAnalyzer.intInProgress: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

#End Region

#Region "Highest Level Sequence"

    ''' <summary>
    ''' The steps run in a fixed order. Everything that fills hashUnit must run before
    ''' subStoreUnitHashtable writes it back, and the loss allocation, pilot records and
    ''' confirmations run after it.
    ''' </summary>
    Private Sub subDoMissionAnalysis(ByRef frm As Form, ByVal item As Integer, ByRef isValid As Boolean)

        ' This routine orchestrates the analysis of the mission
        ' Each section processes the Mission file line data
        ' and fills various database tables with information as required.
        Try

            ' =========== Part A - Initialize              ===========
            basMess.StatusLabelTxt("Debriefing mission plans ...", False)
            Dim strMisLine As String = Nothing
            ' The first mission line is read once here and passed to each section, which all share
            ' the module-level reader srMissionMA.
            strMisLine = srMissionMA.ReadLine() ' get first mission line

            ' =========== Part B - Load sector environment ===========
            basMess.ProgressBarLabel("Processing sector environment ...")     ' Let user know
            basMess.ProgressBarPerformStep()
            ' Returning here leaves isValid untouched, so the False set by subAnalyzeMission
            ' stands and no later step runs.
            If Not subLoadEnvironment(frm, item, strMisLine) Then
                Exit Sub
            End If

            ' Load Movement Costs if we are using that feature
            ' This uses rdgDatabase.  Run before any DB transactions.
            If CS_Track_Fuel_Consumption = 1 Then

                Dim strtmp As String = getMapLoader(item, strThisMap, strLastMissionSequenceNumber)
                getMovementCosts(item)

            End If

            ' =========== Part C - Maintain TaskForces =========

            basMess.FormRefresh(frm)

            basMess.ProgressBarLabel("Maintaining task forces and combined units ...")     ' Let user know
            basMess.ProgressBarPerformStep()

            subMaintainTaskForces(item)

            ' Load the Scenario Generator Combined Unit definitions
            ' before loading the Unit Hashtable
            loadCombinedUnitDefinitions(item)

            ' =========== Part D - Load the Unit hashtable ===========

            basMess.ProgressBarLabel("Gathering forces ...")
            basMess.ProgressBarPerformStep()

            ' Load the Unit Hashtable
            subLoadUnitHashtable(item, isValid)
            If Not isValid Then
                Exit Sub
            End If

            ' =========== Part E - Air units ===========

            basMess.ProgressBarLabel("Processing active air units ...")
            basMess.ProgressBarPerformStep()

            subProcessWings(item, strMisLine, isValid)
            If Not isValid Then
                Exit Sub
            End If

            ' =========== Part F - Ground/sea units ===========

            ' Load Rolling Stop Trains
            basMess.ProgressBarLabel("Processing active ground/sea units ... mobile details")
            basMess.ProgressBarPerformStep()

            ' Loaded just before the mobile units are processed; strRollingStopTrains was cleared
            ' before this analysis began.
            basMissionBuilder.subLoadRollingStopTrains(item, strThisMap, StrMissionName)

            subProcessChiefs(item, strMisLine, isValid)
            If Not isValid Then
                Exit Sub
            End If

            ' =========== Part G - Stationary ground/sea units ===========
            basMess.ProgressBarLabel("Processing stationary ground/sea units ... parked")
            basMess.ProgressBarPerformStep()

            ' Scenery is purged before the stationary units and buildings are processed for this
            ' mission.
            modScenery.subPurgeScenery(item)

            subProcessStationaries(item, strMisLine, isValid)
            If Not isValid Then
                Exit Sub
            End If

            subProcessRockets(item, strMisLine, isValid)
            If Not isValid Then
                Exit Sub
            End If

            basMess.ProgressBarLabel("Processing off-map units ... parked")
            basMess.ProgressBarPerformStep()
            ' =========== Part H - Off-map parked units ===========
            subProcessOffMapParked(item, isValid)
            If Not isValid Then
                Exit Sub
            End If


            ' ========== Part I - Scenery, cameras ===========

            ' Get BuildingAreas
            basMess.ProgressBarLabel("Processing scenery ...")
            basMess.ProgressBarPerformStep()
            modScenery.subGetBuildings(item, strMisLine)

            basMess.ProgressBarLabel("Processing targets ...")
            basMess.ProgressBarPerformStep()

            ' Calculate Cameras
            basMess.ProgressBarLabel("Processing cameras ...")
            basMess.ProgressBarPerformStep()
            modCamera.subGetCameras(item, strMisLine)

            basMess.ProgressBarLabel("Processing bridges ...")
            basMess.ProgressBarPerformStep()

            basMess.ProgressBarLabel("Processing urban areas ...")
            basMess.ProgressBarPerformStep()

            basMess.ProgressBarLabel("Processing front line ...")      ' Let user know
            basMess.ProgressBarPerformStep()

            ' Process Coop Mod Slot
            If CS_Coop_Mod_Slot = 1 Then
                ' Process disposition/shelter directives selected by the player.

                basMess.ProgressBarLabel("Processing Coop Mod Slot directives ...")
                basMess.ProgressBarPerformStep()

                subLoadCoopModSlot(item, strMisLine)
            End If

            ' Update Transporter Vehicles

            basMess.ProgressBarLabel("Processing transportation logistics ...")
            basMess.ProgressBarPerformStep()

            subUpdateTransporters()

            ' An initialized campaign is debriefed from the event reports. Otherwise this run
            ' builds the campaign from objectives, installations and railway stations instead.
            If User(item).IsCampaignInitialized Then

                basMess.StatusLabelTxt("Debriefing mission performance ...", False)

                basMess.ProgressBarLabel("Processing action reports ...")      ' Let user know what is happening
                basMess.ProgressBarPerformStep()
                subLoadEventReports(item)


                ' The disconnection penalty applies only when landings are enforced, and only
                ' during a debrief.
                If CS_Enforce_Landings = 1 Then ' apply landing shock to active air/ground units
                    subPenalizeDisconnections(item)
                End If

                ' ADD MISSION COMMENCED NOTICE
                subMissionCommencement(item)

            Else

                basMess.StatusLabelTxt("Loading campaign objectives ...", False)
                basMess.ProgressBarLabel("Processing campaign objectives ...")
                basMess.ProgressBarPerformStep()

                ' New mission not yet debriefed
                subLoadCampaignObjectives(item)

                ' Initialize industrial facilities
                basMess.StatusLabelTxt("Initializing industrial facilities ...", False)
                basMess.ProgressBarLabel("Initializing infrastructure resources ...")
                basMess.ProgressBarPerformStep()
                subInitializeInstallations(item) ' initialize factories and stuff
                subInitializeRailwayStations(item) ' initialize railway stations

            End If

            basMess.StatusLabelTxt("Consolidating reports ...", False)                                      ' Let user know what is happening

            ' Update ShipDamageStatus (so freight can be allocated to ships lost)

            basMess.ProgressBarLabel("Consolidating reports ...")                                      ' Let user know what is happening

            ' This runs before the unit hashtable is stored and before freight is allocated to
            ' lost ships.
            subUpdateShipDamageStatus(item, isValid)

            ' Only the result of this call decides whether the remaining steps are skipped.
            subStoreUnitHashtable(item, isValid)
            If Not isValid Then
                Exit Sub
            End If
            ' The combined units as this mission leaves them, which the next build reads.
            subStoreCombinedUnits(item, StrMissionName)

            basMess.StatusLabelTxt("Debriefing mission performance ...", False)

            basMess.ProgressBarPerformStep()
            basMess.ProgressBarLabel("Updating order of battle (naval units) ...")

            subGetVanquished(item)

            ' allocate freight to ships sunk
            subAllocateShipDamageToFreight(item, isValid)

            ' Update Installation destruction including the impact of partial bombings

            subScanPartialIndustrialDamage(item, isValid)

            basMess.ProgressBarLabel("Updating order of battle (air units) ...")
            subAllocateAirLosses(item, isValid)
            basMess.StatusLabelTxt("Debriefing mission performance ...", False)
            ' =========== CHECK PILOT activities loop ===========
            ' Updates the Pilot Record statistics
            basMess.ProgressBarLabel("Updating pilot/crew performance ...")
            basMess.ProgressBarPerformStep()

            frmMain.Refresh()

            subStorePilotRecords(item, isValid)

            subStoreAICrewDisposition(item, isValid)

            basMess.StatusLabelTxt("Debriefing mission performance ...", False)
            basMess.ProgressBarLabel("Updating recon, supply drop, leaflet drop and assault records ...")
            basMess.ProgressBarPerformStep()
            ' =========== CHECK ALL RECONNAISSANCE and SUPPLY DROP Flights  ===========

            frmMain.Refresh()
            ' The confirmations run last, after the pilot records and unit data have been stored.
            subConfirmReconPhotos(item)
            subConfirmSupplyDrops(item)
            subConfirmParatrooperAssaults(item)
            subAdjustAssaultEvents(item)

        Catch excError As Exception

            ' An exception ends the remaining steps and marks the analysis as not valid.
            isValid = False
            basMess.MessageBox("modMissionAnalyzer.subDoMissionAnalysis: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

#End Region

End Module
