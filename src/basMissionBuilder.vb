' Builds the next campaign mission for one configured user (item) from the campaign database.
' subGenerateMission is the entry point: it resets state, opens the connection, and calls
' subInitializeMission to find the latest recorded mission for the theatre and derive the new
' mission's time, sequence number and name. It then runs the section generators in a fixed order
' while driving a progress bar. Module-level strings hold section text and counters that the
' generators append to, and subGenerateTitles fills strProperties with the header text.
' subGetLastMissionMeteorology reads the previous slot's season and weather rows to set
' isDaylight, intVisibility and intCloudBase, and a successful build clears the per-build tables
' and counters so the next call starts empty.
Partial Module basMissionBuilder
    ''' <summary>
    ''' The last-mission fields are filled by subInitializeMission from the row with the highest
    ''' Mis_Nbr for the theatre, and the this-mission fields are derived from that row.
    ''' </summary>
    Public strLastMissionName As String = ""    'old mission
    Public dtLastMissionStart As Date
    Public dtLastMissionEnd As Date
    Public strThisMissionName As String = ""    'new mission
    Public dtThisMissionDateTime As Date
    Public strThisMissionMap As String = ""
    Public strThisMissionSequenceNumber As String = ""
    Public strThisMissionSeason As String = ""
    Public isWinterScenery As Boolean = False
    ''' <summary>
    ''' Set by subGetLastMissionMeteorology from the Sector_Weather row of the previous mission's
    ''' slot; if that read fails they keep whatever value they held before.
    ''' </summary>
    Private intVisibility As Integer
    Private intCloudBase As Integer
    Private intThisMissionVisibility As Integer
    Private strThisMissionCloudHeight As String
    Private strThisMissionWindDirection As String
    Private strThisMissionWindSpeed As String
    Private intThisMissionWindGust As String
    Private intThisMissionWindTurbulence As String
    ''' <summary>
    ''' True when the previous mission's start hour falls inside the season's dawn-to-dusk window,
    ''' as computed by subGetLastMissionMeteorology.
    ''' </summary>
    Private isDaylight As Boolean
    Private rsUnits As New ADODB.Recordset
    Private rsReconPoints As New ADODB.Recordset
    Private hashAirbaseParking As New Hashtable
    Private hashSupplyMission As New Hashtable
    Public hashReinforcement As New Hashtable   'rebuilt each time a mission is built
    Private hashAirbaseAirStart As New Hashtable
    Private hashGliderStart As New Hashtable
    Private hashSurfaceStart As New Hashtable
    Private hashTarget As New Hashtable
    Private hashRocketPar As New Hashtable
    Private hashTargetSuburb As New Hashtable
    Public hashFuelHolding As New Hashtable
    Public hashCampaignNotices As New Hashtable
    Private strTargetsRed As String = ""
    Private strTargetsBlue As String = ""
    Public DT_Allied_Industrial_Target As String = ""
    Public DT_Allied_Railway_Target As String = ""
    Public DT_Axis_Industrial_Target As String = ""
    Public DT_Axis_Railway_Target As String = ""
    Public DT_Neutral_Industrial_Target As String = ""
    Public DT_Neutral_Railway_Target As String = ""
    Public DT_Supply_Drop_Target As String = ""
    Public DT_Concrete_Runway_Light As String = ""
    Public DT_Grass_Runway_Light As String = ""
    Public DT_Bright_Light As String = ""
    Public DT_Dim_Light As String = ""
    Public DT_Campfire As String = ""
    Public DT_Green_Light As String = ""
    Public DT_Red_Light As String = ""
    Public DT_Infrastructure_Fire_1 As String = ""
    Public DT_Infrastructure_Fire_2 As String = ""
    Public DT_Infrastructure_Smoke_1 As String = ""
    Public DT_Infrastructure_Smoke_2 As String = ""
    Public DT_Infrastructure_Smoke_3 As String = ""
    Public DT_Combat_Fire_1 As String = ""
    Public DT_Combat_Fire_2 As String = ""
    Public DT_Combat_Smoke_1 As String = ""
    Public DT_Combat_Smoke_2 As String = ""
    Public DT_Combat_Smoke_3 As String = ""
    Public DT_Combat_Smoke_4 As String = ""
    Public DT_Siren As String = ""
    Public DT_Searchlight As String = ""
    Public DT_Sandbags_Round As String = ""
    Public DT_Sandbags_Wall As String = ""
    Public DT_Windsock_Strong As String = ""
    Public DT_Windsock_Medium As String = ""
    Public DT_Windsock_Light As String = ""
    Public DT_Factory_District_Large As String = ""
    Public DT_Factory_District_Medium As String = ""
    Public DT_Factory_District_Small As String = ""
    Public DT_Factory_Partial As String = ""
    Private hashTaskForceMember As New Hashtable
    ''' <summary>
    ''' Header text of the mission built by subGenerateTitles; the $VISIBILITY, $CLOUDHEIGHT and
    ''' wind tokens are left in it as literal text at that point.
    ''' </summary>
    Private strProperties As String = ""
    Private strPropertiesRed As String = ""
    Private strPropertiesBlue As String = ""
    Private strMission As String = ""
    Private strMissionMain As String = ""
    ''' <summary>
    ''' Each section buffer is reset to its bracketed header in subGenerateMission before any
    ''' generator appends lines to it.
    ''' </summary>
    Private strMissionWing As String = ""
    Private strMissionWingList As String = ""
    Private strMissionChiefs As String = ""
    Private strMissionChiefList As String = ""
    Public strMissionStationary As String = ""
    Private strMissionTarget As String = ""
    Public strMissionCamera As String = ""
    Public strMissionBuildings As String = ""
    Private strMissionBridge As String = ""
    Private strMissionHouse As String = ""
    Private strMissionFrontMarkers As String = ""
    Private strMissionRockets As String = ""
    Private strMissionCoopModSlot As String = ""
    Private intChief As Integer = 0
    Public intStatic As Integer = 0
    Public intBuilding As Integer = 0
    Private intRocket As Integer = 0
    Private dblAirbaseControlRadius As Double = 1000#
    Private dblCitySectorControlRadius As Double = 3000#
    Public dblIndustryControlRadius As Double = 2000#
    Private dblStationControlRadius As Double = 1000#
    Private dblSupplyPointControlRadius As Double = 5000#
    Public dblControlPointRadius As Double = 3000#
    Public dblMinWaypointSeparation As Double = 200.0#
    Public dblDefaultSpawnAltitude As Double = 4000.0#
    Private dblBarrageRadius As Double = 10000.0#
    Public RECONTHRESHOLDFULLID As Integer = 85
    Public RECONTHRESHOLDNOID As Integer = 50
    Public RECONTHRESHOLDNOTARGET As Integer = 20
    Public RECONNOTHRESHOLD As String = "no threshold"
    Public RECONAFFILIATION As String = "affiliation data"
    Public RECONIDENTITY As String = "identity data"
    Public RECONTARGETING As String = "targeting data"
    Private strLine As String = ""
    Private strLastMission As String = ""
    Private rsSeason As New ADODB.Recordset
    Private rsWeather As New ADODB.Recordset
    Private strAxisVisibility As String = ""
    Private strAxisCloudBase As String = ""
    Private strAlliedVisibility As String = ""
    Private strAlliedCloudBase As String = ""
    Private strNewName As String = ""
    Private strDateTime As String = ""
    Private strMap As String = ""
    Private rsWaypoints As New ADODB.Recordset
    Private strFuneralPyreLocations As String = ""
    Private strActiveAirbases As String = ""
    Private strGroundTargets As String = ""
    ''' <summary>
    ''' Human flight tallies reported in the closing message box; subGenerateMission zeroes the
    ''' human totals after a successful build.
    ''' </summary>
    Private intHumanFlights As Integer = 0
    Private intHumanFlightsRed As Integer = 0
    Private intOverrunFlightsRed As Integer = 0
    Private intHumanFlightsBlue As Integer = 0
    Private intOverrunFlightsBlue As Integer = 0
    Private intFlightAbandonedRed As Integer = 0
    Private intFlightAbandonedBlue As Integer = 0
    Private intMalfunctionedRed As Integer = 0
    Private intMalfunctionedBlue As Integer = 0
    Private rsArmyControl As New ADODB.Recordset
    Private arrTileCodes As Object
    Private strSQLUNM As String = ""
    Public strActiveFlightsAllied As String   'modified July 20
    Public strActiveFlightsAxis As String   'modified July 20
    Public strAlliedAirForce As String
    Public strAxisAirForce As String
    Private intFrontMarker As Integer
    Private strDominantAllied As String
    Private strDominantAxis As String
    ''' <summary>
    ''' Runs the whole build for one user in a fixed order, because later generators run against
    ''' state that earlier steps set: section headers, dominants, air forces and the army control
    ''' recordset. Any exception jumps to the Catch, so the campaign status is marked Built only
    ''' when every step before subUpdateCampaignStatus has finished.
    ''' </summary>
    Public Sub subGenerateMission(ByVal item As Integer)
        ' The mission folder comes from the user's settings and is created below if missing,
        ' before any generator runs.
        Dim objFolder As New System.IO.DirectoryInfo(modCfg.User(item).txtMissionFolder)
        Try
            Dim StartTime As Date
            Dim FinishTime As Date
            basMain.intProgressBarCount = 0

            'initialize variables
            subInitializeVariables()

            modDB.OpenDBConnection(item)

            ' False means MissionData has no rows for the configured theatre, so there is no
            ' previous mission to continue from; the connection is closed before leaving.
            If Not subInitializeMission(item) Then
                basMess.MessageBox("You need to parse a mission for the theatre listed in the Theatre box in order to build a mission for that Theatre.  See the ReadMe file for detailed information on working within or changing Theatres.", 16)
                modDB.CloseDBConnection()
                Exit Sub
            End If

            If Not objFolder.Exists Then
                objFolder.Create()
            End If
            StartTime = Now()

            Dim tspMissionBuildTime As TimeSpan
            basMess.ProgressBarShow()
            ' The progress bar gets a larger upper bound when fog of war is on.
            If CS_Fog_Of_War = 1 Then
                basMess.ProgressBarInit(1, 22)
            Else
                basMess.ProgressBarInit(1, 15)
            End If

            basMess.ProgressBarTitle("SEOW DCS Mission Generation")
            'authorization section
            basMess.ProgressBarLabel("Generating mission " & strThisMissionName & " ...")
            basMess.ProgressBarPerformStep()
            ' The section buffers start with their headers here so the generators called below can
            ' append straight after them.
            strMissionWing = "[WING]" & vbCrLf
            strMissionChiefs = "[Chiefs]" & vbCrLf
            strMissionStationary = "[NStationary]" & vbCrLf
            strMissionTarget = "[Target]" & vbCrLf
            strMissionBuildings = "[Buildings]" & vbCrLf
            strMissionCamera = "[StaticCamera]" & vbCrLf
            strMissionBridge = "[Bridge]" & vbCrLf
            strMissionHouse = "[House]" & vbCrLf
            strMissionFrontMarkers = "[FrontMarker]" & vbCrLf

            subGatherDominants(item)

            'analyze air force activity
            modUtilities.subGatherAirForces(item)

            subInitializeTargetObjects(item)

            ' Supply resources are loaded only when fuel tracking is on, and they are stored again
            ' after the supply dumps are generated further down.
            If CS_Track_Fuel_Consumption = 1 Then subLoadSupplyResources(item)

            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... authorization")
            basMess.ProgressBarPerformStep()
            subGenerateTitles(item)

            'open the previous mission meteorology
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... meteorology")
            basMess.ProgressBarPerformStep()
            subGenerateMainSection(item)
            subGetLastMissionMeteorology(item)

            'load the front line
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... making front line")
            basMess.ProgressBarPerformStep()
            ' The army control recordset is loaded here and stays open through unit deployment and
            ' subGenerateInfrastructure. It is closed by subClosersArmyControl below, or by the
            ' Catch when the build fails.
            subGetrsArmyControl(item)
            subGenerateFrontMarkers(item)

            'read reloaded fighter damage from the mission log and resolve active airbases and task force ties
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... situation analysis")
            basMess.ProgressBarPerformStep()
            ' The last mission is resolved only under fog of war; without it, this step goes
            ' straight on to the funeral pyres.
            If CS_Fog_Of_War = 1 Then subResolveLastMission(item)

            subGenerateFuneralPyres(item)

            'merge units from last mission
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... deploying forces")
            basMess.ProgressBarPerformStep()
            ' Combined units are loaded for the last mission's name before subGenerateUnits
            ' deploys forces.
            modUtilities.subLoadCombinedUnits(item, strLastMissionName, False)
            subGenerateUnits(item)

            'add targets
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... target points")
            basMess.ProgressBarPerformStep()
            If CS_Track_Fuel_Consumption = 1 Then
                GenerateSupplyDumps(item)
                subStoreSupplyResources(item)
                subGenerateDestroyedSupplyDumps(item)
            End If

            'train infrastructure generator
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... scanning infrastructure")
            basMess.ProgressBarPerformStep()
            ' The unit name mapping is written only for a MySQL provider with extended inserts
            ' enabled.
            If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                subWriteUnitNameMapping(item)
            End If
            subGenerateInfrastructure(item)
            subClosersArmyControl()


            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... scenery")
            'add damaged map tiles
            basMess.ProgressBarPerformStep()
            subLoadDamagedTiles(item)

            subAddBuildings(item)

            'add stationaries for effect
            subAddSceneryStationaries(item)

            'add cameras
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... cameras")
            basMess.ProgressBarPerformStep()
            subAddCameras(item)

            'compile mission file
            basMess.ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... compiling orders")
            basMess.ProgressBarPerformStep()
            subWriteMissionFiles(item)

            FinishTime = Now()

            tspMissionBuildTime = FinishTime.Subtract(StartTime)
            ' CInt rounds the elapsed seconds, so a 42.6 s build is stored as 43, while the status
            ' label below shows one decimal, "42.6".
            intCycleExecutionDuration = CInt(tspMissionBuildTime.TotalSeconds)

            'update Campaign Status
            subUpdateCampaignStatus(item, strThisMissionMap, "Built", strThisMissionSequenceNumber, strThisMissionName + ".mis", CInt(tspMissionBuildTime.TotalSeconds))

            basMess.ProgressBarValue(0)
            basMess.ProgressBarHide()
            basMess.StatusLabelTxt("Next mission built: '" & strThisMissionName & "' (" & tspMissionBuildTime.TotalSeconds.ToString("#####.0") & " sec).", True)
            Dim strBlock As String
            Dim strFlight As String
            Dim strSuffix As String
            ' With no human flights the host is still told to run the mission, and the overrun
            ' counts are shown instead.
            If intHumanFlights = 0 Then
                basMess.MessageBox("Mission '" & strThisMissionName & "' is ready to be hosted." & vbCrLf & "There are no flights for human pilots, but the mission must still be hosted to allow ground action to continue. Please use the """ & frmMain.VerboseAircraftFromHost(CS_Host_Aircraft) & """ host aircraft provided." & vbCrLf & "(Overrun or cancelled flights: " & intOverrunFlightsRed & " Allied; " & intOverrunFlightsBlue & " Axis)", 64)
            ElseIf intHumanFlights = 1 Then
                ' With exactly one flight, the side that owns it reads singular and the other
                ' reads plural: with intHumanFlightsRed = 1 the text is "1 human Allied Flight"
                ' and "0 human Axis Flights"; otherwise it is "0 human Allied Flights" and "1
                ' human Axis Flight".
                strFlight = "is 1 flight"
                If intHumanFlightsRed = 1 Then
                    strBlock = ""
                    strSuffix = "s"
                Else
                    strBlock = "s"
                    strSuffix = ""
                End If
                basMess.MessageBox("Mission '" & strThisMissionName & "' has been built and is ready to be hosted." & vbCrLf & "There " & strFlight & " for human pilots: " & vbCrLf & intHumanFlightsRed & " human Allied Flight" & strBlock & ", " & intOverrunFlightsRed & " overrun" & vbCrLf & intHumanFlightsBlue & " human Axis Flight" & strSuffix & ", " & intOverrunFlightsBlue & " overrun", 64)
            Else
                ' With several flights, each side is pluralized unless its own count is exactly 1,
                ' for example 3 Allied and 1 Axis give "3 human Allied Flights" and "1 human Axis
                ' Flight".
                strFlight = "are " & intHumanFlights & " flights"
                If intHumanFlightsRed = 1 Then
                    strBlock = ""
                Else
                    strBlock = "s"
                End If
                If intHumanFlightsBlue = 1 Then
                    strSuffix = ""
                Else
                    strSuffix = "s"
                End If
                basMess.MessageBox("Mission '" & strThisMissionName & "' is built and ready to be hosted." & vbCrLf & vbCrLf & "There " & strFlight & " for human pilots: " & vbCrLf & intHumanFlightsRed & " human Allied Flight" & strBlock & ", " & intOverrunFlightsRed & " overrun" & vbCrLf & intHumanFlightsBlue & " human Axis Flight" & strSuffix & ", " & intOverrunFlightsBlue & " overrun", 64)
            End If

            ' Per-build tables, strings and counters are reset here so they do not carry over into
            ' the next build in the same session.
            hashAirbaseParking.Clear()
            hashSupplyMission.Clear()
            hashReinforcement.Clear()
            hashAirbaseAirStart.Clear()
            hashSurfaceStart.Clear()
            hashGliderStart.Clear()
            hashTarget.Clear()
            hashTargetSuburb.Clear()
            hashSupplyResource.Clear()
            hashCombinedUnit.Clear()
            hashShipStatus.Clear()
            strFuneralPyreLocations = ""
            strActiveAirbases = ""
            strGroundTargets = ""
            strMissionRockets = ""
            intChief = 0
            intStatic = 0
            intBuilding = 0
            intRocket = 0
            intHumanFlights = 0
            intHumanFlightsRed = 0
            intHumanFlightsBlue = 0
        Catch ex As Exception
            ' Failure path: the error is reported, the progress bar is hidden, the army control
            ' recordset is closed only if it is still open (State above zero), and the connection
            ' is closed.
            basMess.MessageBox("basMissionBuilder.subGenerateMission: " & Err.Number & " " & Err.Description, 16)
            basMess.ProgressBarValue(0)
            basMess.ProgressBarHide()
            If rsArmyControl.State > 0 Then rsArmyControl.Close()
            modDB.CloseDBConnection()
        End Try
    End Sub
    ''' <summary>
    ''' Derives daylight from the previous mission's start hour and the sector's seasonal dawn and
    ''' dusk hours, then loads the visibility and cloud base recorded for that slot. Reading a field
    ''' when no row matches raises an error, which lands in the Catch.
    ''' </summary>
    Public Sub subGetLastMissionMeteorology(ByVal item As Integer)
        'analyze last mission meteorology to decide geography 
        Dim intDawn As Integer
        Dim rsDawnTime As New ADODB.Recordset
        Dim strSQL As String
        Dim m_rs_Weather As New ADODB.Recordset
        Try
            'open Map
            intDawn = CInt(Format(dtLastMissionStart, "HH"))
            ' Apostrophes in the map name are doubled so the name stays inside the SQL string
            ' literal.
            strSQL = "SELECT * FROM Sector_Seasons WHERE Campaign_Sector = '" & Replace(strThisMissionMap, "'", "''") & "'"
            modDB.openDBRecordset(item, rsDawnTime, strSQL)
            ' Any season other than exactly "Summer" uses the winter columns. Dawn is inclusive
            ' and dusk exclusive: with dawn 5 and dusk 21, hour 5 is daylight and hour 21 is not.
            If strThisMissionSeason = "Summer" Then
                If intDawn >= CInt(rsDawnTime.Fields("Summer_Map_Dawn").Value) And intDawn < CInt(rsDawnTime.Fields("Summer_Map_Dusk").Value) Then
                    isDaylight = True
                Else
                    isDaylight = False
                End If
            Else
                If intDawn >= CInt(rsDawnTime.Fields("Winter_Map_Dawn").Value) And intDawn < CInt(rsDawnTime.Fields("Winter_Map_Dusk").Value) Then
                    isDaylight = True
                Else
                    isDaylight = False
                End If
            End If
            rsDawnTime.Close()

            ' The weather row is matched by the sequence number of the previous mission's start,
            ' not the new one, so the values describe the slot just flown.
            strSQL = "SELECT * FROM Sector_Weather WHERE Campaign_Sector = '" & Replace(strThisMissionMap, "'", "''") & "' AND Sequence_Number = '" & DT2SN(dtLastMissionStart) & "'"
            modDB.openDBRecordset(item, m_rs_Weather, strSQL)
            intVisibility = m_rs_Weather.Fields("Actual_Visibility").Value
            intCloudBase = m_rs_Weather.Fields("Actual_CloudBase").Value
            m_rs_Weather.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subGetLastMissionMeteorology: " & Err.Number & " " & Err.Description, 16)
            ' Only recordsets that were actually opened are closed, because the error may occur
            ' before either query runs.
            If rsDawnTime.State > 0 Then rsDawnTime.Close()
            If m_rs_Weather.State > 0 Then m_rs_Weather.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Builds strProperties as a Name line, a Short line and a Description line; each ends with
    ''' vbCrLf except the Description, which closes with its &lt;/ARMY&gt; tag. Inside them, "\n" is
    ''' written as the two literal characters backslash and n, not as a line break.
    ''' </summary>
    Private Sub subGenerateTitles(ByVal item As Integer)
        Dim strLine As String
        Dim strSN As String
        Try
            strProperties = "Name " & strThisMissionName & vbCrLf
            ' The weather and wind figures are placeholders here, so the same text serves both the
            ' Short and Description lines.
            strLine = "Short " & "SEOW " & basCfg.StrDCSVersion & "\n\n" & Sector(strThisMissionMap) & " Campaign\n" & Format(dtThisMissionDateTime, "d MMMM yyyy, HH:mm") & " hours\n" & "Weather: $VISIBILITY ($CLOUDHEIGHT m)\nWinds: $WSPEED kmh, $WDIRECTION deg, $WGUST, $WTURBULENCE\n\nTheatre: " & modCfg.User(item).TxtTheatre & "\nHost: " & modCfg.User(item).TxtHost & "\n" & vbCrLf
            strProperties = strProperties & strLine

            strLine = "Description <ARMY NONE>SEOW - " & Sector(strThisMissionMap) & " Campaign" & "\nTheatre: " & modCfg.User(item).TxtTheatre & "\nDate:"
            strProperties = strProperties & strLine

            ' Takes the last four characters of the sequence number and puts a colon in the
            ' middle: a number ending in 1430 gives "14:30".
            strSN = Strings.Right(strThisMissionSequenceNumber, 4)
            strSN = Strings.Left(strSN, 2) & ":" & Strings.Right(strSN, 2)
            strLine = " " & Format(dtThisMissionDateTime, "d MMMM yyyy HH:mm") & " hours\n"
            strProperties = strProperties & strLine
            strLine = "Weather: $VISIBILITY ($CLOUDHEIGHT m)\nWinds: $WSPEED kmh, $WDIRECTION deg, $WGUST, $WTURBULENCE\n\n"
            strProperties = strProperties & strLine
            strLine = "Welcome to the " & Sector(strThisMissionMap) & " war zone. Choose your flight and read the associated flight briefing to get your orders. Good luck!\n\n\n"
            ' The host paragraph names the host aircraft and its alignment only when a host seat
            ' is created.
            If CS_Create_Host_Seat = 1 Then
                strLine = strLine & "The following aircraft is provided for the coop host: \n   " & frmMain.VerboseAircraftFromHost(CS_Host_Aircraft) & " in " & CS_Host_Alignment & " colours." & "\n\n"
            Else
                strLine = strLine & "There is no aircraft provided for the coop host in this mission.\n\n"
            End If
            strLine = strLine & "</ARMY>"
            strProperties = strProperties & strLine
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subGenerateTitles " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the latest mission for the theatre and derives the new mission's start, sequence
    ''' number and name from it. It returns False when the theatre has no rows.
    ''' </summary>
    Private Function subInitializeMission(ByVal item As Integer) As Boolean
        'determine the last mission
        'determine the last mission's time
        'create a name for this mission
        Dim mission As String
        Dim rs As New ADODB.Recordset
        Try
            ' Rows are ordered by Mis_Nbr so that MoveLast lands on the highest-numbered mission.
            mission = "SELECT * FROM MissionData WHERE Theatre = '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "' ORDER BY Mis_Nbr"
            modDB.openDBRecordset(item, rs, mission)
            If rs.EOF Then  'no records in database table
                subInitializeMission = False
            Else
                subInitializeMission = True
                rs.MoveLast()
                strLastMissionName = rs.Fields("Mission_Name").Value
                strThisMissionMap = rs.Fields("Map").Value
                ' Mis_Time is added as hours to Mis_Date, and CDbl allows fractions: 6.5 puts the
                ' start at 06:30. The new mission then starts CS_Mission_Length hours later, so a
                ' length of 3 moves 06:30 to 09:30.
                dtLastMissionStart = DateAdd(DateInterval.Hour, CDbl(rs.Fields("Mis_Time").Value), CDate(rs.Fields("Mis_Date").Value))
                dtThisMissionDateTime = DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart)
                strThisMissionSequenceNumber = modUtilities.DT2SN(dtThisMissionDateTime)
                ' The name joins "SE-", the theatre and the new sequence number, so two builds
                ' from the same last mission produce the same name.
                strThisMissionName = "SE-" & modCfg.User(item).TxtTheatre & "-" & strThisMissionSequenceNumber
            End If
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subInitializeMission " & Err.Number & " " & Err.Description, 16)
        End Try
    End Function

End Module
