Imports System.Linq
Imports System.Xml.Linq
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module basMissionBuilder

    ' ************************************************************
    ' create the main MAIN mission section
    ' ************************************************************
    Private Sub subGenerateMainSection(ByVal item As Integer)

        Dim sngTime As Double
        Dim dtThisDateTime As Date
        Dim strMainSection As String
        Dim strSeasonSection As String
        Dim strQuery As String
        Dim strWeatherSection As String

        Try
            ' MAIN, SEASON and WEATHER are built separately and joined at the end. CloudType and
            ' CloudHeight go into MAIN, while wind values go into WEATHER.
            strMainSection = "[MAIN]" & vbNewLine
            strSeasonSection = "[SEASON]" & vbNewLine
            strWeatherSection = "[WEATHER]" & vbNewLine

            ' build and insert MapLoader string
            strMainSection = strMainSection & getMapLoader(item, strThisMissionMap, strThisMissionSequenceNumber)

            ' convert sequence number to date
            dtThisDateTime = SN2DT(strThisMissionSequenceNumber)

            ' set global variables
            basMain.MISYEAR = CInt(Format$(dtThisDateTime, "yyyy"))
            ' The % prefix makes M, d and H read as custom specifiers. Alone, each is a standard
            ' date pattern whose text CInt could not convert.
            basMain.MISMONTH = CInt(Format$(dtThisDateTime, "%M"))
            basMain.MISDAY = CInt(Format$(dtThisDateTime, "%d"))
            basMain.MISHOUR = CInt(Format$(dtThisDateTime, "%H"))
            sngTime = CDbl(Right$(strThisMissionSequenceNumber, 4)) / 100

            ' create Main section string to write
            strLine = "  TIME " & Format$(basMain.MISHOUR, "##.0") & vbNewLine
            ' TIME carries only the whole hour from MISHOUR. For example, hour 9 gives "9.0".
            ' Because # is optional, hour 0 gives ".0".
            strMainSection = strMainSection & strLine
            ' insert the WEAPONSCONSTANT parameter if applicable
            If CS_Fixed_Loadouts = 1 Then
                ' Written only when CS_Fixed_Loadouts is 1. Otherwise MAIN has no WEAPONSCONSTANT
                ' line.
                strLine = "  " & "WEAPONSCONSTANT" & " 1" & vbNewLine
                strMainSection = strMainSection & strLine
            End If

            ' create Season section string to write
            strLine = "  " & "Year " & basMain.MISYEAR & vbNewLine
            strSeasonSection = strSeasonSection & strLine
            strLine = "  " & "Month " & basMain.MISMONTH & vbNewLine
            strSeasonSection = strSeasonSection & strLine
            strLine = "  " & "Day " & basMain.MISDAY & vbNewLine
            strSeasonSection = strSeasonSection & strLine

            ' get last weather data at this map and reset weather section
            ' set weather, if no data available write default values to prevent an irrecoverable AAM error
            strQuery = "SELECT * FROM Sector_Weather WHERE " & _
                        "Campaign_Sector = '" & Replace(Sector(strThisMissionMap), "'", "''") & _
                        "' AND Sequence_Number = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "';"
            ' The row must match this sector and this exact sequence number. Rows for other times
            ' on the same sector are not used, and the defaults below apply instead.
            openDBRecordset(item, rsWeather, strQuery)
            If rsWeather.EOF Then
                MessageBox("basMissionBuilder.subGenerateMainSection: no weather found, setting default values.", MsgBoxStyle.Exclamation)
                ' insert misson made clear state weather parameters
                strLine = "  " & "CloudType 0" & vbNewLine
                strMainSection = strMainSection & strLine
                ' default cloud height
                strLine = "  " & "CloudHeight 1500.0" & vbNewLine
                strMainSection = strMainSection & strLine
                'weather section
                strLine = "  " & "WindDirection 90.0" & vbNewLine
                strThisMissionWindDirection = "90.0"
                strWeatherSection = strWeatherSection & strLine
                strLine = "  " & "WindSpeed 0.0" & vbNewLine
                ' On this path intThisMissionVisibility and strThisMissionCloudHeight are not
                ' assigned, so they keep the values from an earlier call. Only the wind fields are
                ' reset to match the default lines.
                strThisMissionWindSpeed = "0.0"
                strWeatherSection = strWeatherSection & strLine
                strLine = "  " & "Gust 0" & vbNewLine
                intThisMissionWindGust = CStr(0)
                strWeatherSection = strWeatherSection & strLine
                strLine = "  " & "Turbulence 0" & vbNewLine
                intThisMissionWindTurbulence = CStr(0)
                strWeatherSection = strWeatherSection & strLine

            Else
                ' CloudType is taken from the Actual_Visibility column. A null value makes CInt
                ' throw, which skips the rest of the section.
                intThisMissionVisibility = CInt(rsWeather("Actual_Visibility").Value)
                strLine = "  " & "CloudType " & intThisMissionVisibility & vbNewLine
                strMainSection = strMainSection & strLine

                ' calculate cloud height
                strThisMissionCloudHeight = CStr(rsWeather("Actual_CloudBase").Value)
                strLine = "  " & "CloudHeight " & strThisMissionCloudHeight & vbNewLine
                strMainSection = strMainSection & strLine
                ' write values to Weather section
                strThisMissionWindDirection = Format$(rsWeather("Actual_WindDirection").Value, "###.0")
                strLine = "  " & "WindDirection " & strThisMissionWindDirection & vbNewLine
                strWeatherSection = strWeatherSection & strLine
                ' The optional # digits drop the leading zero, so a speed of 0.4 is written as
                ' ".4" and 7.46 as "7.5". The default branch writes "0.0" explicitly.
                strThisMissionWindSpeed = Format$(rsWeather("Actual_WindSpeed").Value, "##.0")
                strLine = "  " & "WindSpeed " & strThisMissionWindSpeed & vbNewLine
                strWeatherSection = strWeatherSection & strLine
                intThisMissionWindGust = CStr(rsWeather("Actual_WindGust").Value)
                strLine = "  " & "Gust " & intThisMissionWindGust & vbNewLine
                strWeatherSection = strWeatherSection & strLine
                intThisMissionWindTurbulence = CStr(rsWeather("Actual_WindTurbulence").Value)
                strLine = "  " & "Turbulence " & intThisMissionWindTurbulence & vbNewLine
                strWeatherSection = strWeatherSection & strLine

            End If
            rsWeather.Close()

            ' finally define the full Main section string that will be written to the mission file
            strMissionMain = strMainSection & strSeasonSection & strWeatherSection

        Catch ex As Exception
            ' strMissionMain is assigned only after all three sections are built, so after an
            ' error here it still holds whatever an earlier call left in it.
            If rsWeather.State > 0 Then rsWeather.Close()
            MessageBox("basMissionBuilder.subGenerateMainSection: " & _
                       Err.Number & " " & Err.Description, MsgBoxStyle.Critical)

        End Try

    End Sub


    ''' <summary>
    ''' Collects rolling-stop trains for one map and mission and removes their waypoint rows for
    ''' that mission.
    ''' </summary>
    Public Sub subLoadRollingStopTrains(ByVal item As Integer, ByVal strMap As String, ByVal strMission As String)
        Dim rsStop As New Recordset
        Dim strQuery As String
        Try
            ' Quotes in map and mission names are doubled so the literal stays intact.
            strQuery = "SELECT * FROM Railway_Rolling_Stop WHERE Map = '" & Replace(strMap, "'", "''") & "' AND Mission = '" & Replace(strMission, "'", "''") & "';"
            openDBRecordset(item, rsStop, strQuery)
            Do While rsStop.EOF = False
                ' add rolling stop trains to global string variable
                ' the subLoadWaypoints will delete Waypoints parameters so the rolling stop asrails parameters added in subLoadWaypoints
                strRollingStopTrains &= rsStop("Unit_Name").Value & "|"

                ' make sure the waypoint parameters are cleared on the selected train
                strQuery = "DELETE " & strSQLglob(item) & " FROM Waypoints WHERE " & _
                "Mission_Name='" & Replace(strMission, "'", "''") & "' AND " & _
                "Unit_Group='" & Replace(rsStop("Unit_Name").Value & "", "'", "''") & "';"
                ExecuteDBCommand(item, strQuery, True)
                rsStop.MoveNext()
            Loop
            rsStop.Close()
        Catch ex As Exception
            MessageBox("basMissionBuilder.subLoadRollingStopTrains: " & _
                       Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub


    Public Sub subResolveLastMission(ByVal item As Integer)
        ' ************************************************************
        ' Resolves the last mission flown (scans the Combat1_Events file)
        ' and accordingly updates the DataBase tables
        ' It then selects viable future units scheduled to fly in
        ' the current Mission time frame and prepares the units
        ' array with the selected flights and waypoints for the
        ' Mission EvArray file
        ' This is an important step that conditions what the planning
        ' will produce when executed on the Combat1_Resources2.DYN file
        ' ************************************************************
        Dim intThisMissionStartHour As Integer
        Dim nLoop As Integer
        Dim intObjMissionDataQuantity As Integer
        Dim intSuccess As Integer
        Dim rsRoles As New Recordset
        Dim strHashKey As String
        Dim strQuery As String
        Dim strObjMissionDataTaskForce As String
        Dim strRelationship As String
        Dim taskForceObjMissionData As SE_TaskForceMember
        Dim strSafeMissionName As String

        Try
            ' indicate start route and clear response array
            StatusLabelTxt("Debriefing mission performance ...", False)

            ProgressBarLabel("Updating order of battle (surface units) ...")
            ProgressBarPerformStep()

            ' get last mission start time (15 seconds after sucessful termination)
            subMissionTimes(item, intThisMissionStartHour)
            ' load Mission Object once to enable other CS functions
            getMapLoader(item, strThisMissionMap, DT2SN(dtLastMissionStart))

            ' The quotes are doubled once here and reused in every query below, so
            ' strLastMissionName must not change during this sub.
            strSafeMissionName = Replace(strLastMissionName, "'", "''")

            ' update completed Recon and supply drop orders in DB
            ' recon orders that where launched and came back before the end of mission become permanent
            ' if some have been lost the recon-ed tiles are reset to 0
            strQuery = "UPDATE Mission_Recon SET Recon_Success = 0 WHERE " & _
                        "Mission_Name = '" & strSafeMissionName & _
                        "' AND Recon_ETA >= " & intThisMissionStartHour
            ' Orders whose ETA is at or after the start value returned by subMissionTimes did not
            ' finish within the mission, so their success flag is cleared. Earlier ETAs keep their
            ' flag.
            ExecuteDBCommand(item, strQuery, True)
            ' update supply drop orders status
            strQuery = "UPDATE Supply_Drop_Orders SET Drop_Success = 0 WHERE " & _
                        "Mission_Name = '" & strSafeMissionName & _
                        "' AND Drop_ETA >= " & intThisMissionStartHour
            ExecuteDBCommand(item, strQuery, True)
            ' update paratrooper drop orders status
            strQuery = "UPDATE Paratrooper_Assault_Orders SET Drop_Success = 0 WHERE " & _
                        "Mission_Name = '" & strSafeMissionName & _
                        "' AND Drop_ETA >= " & intThisMissionStartHour
            ExecuteDBCommand(item, strQuery, True)

            subLoadReconParameters(item, strThisMissionMap)

            ' load combined units entries to be able to update
            subLoadCombinedUnits(item, strLastMissionName, False)

            ' Collects this map's rolling-stop trains for the last mission into
            ' strRollingStopTrains and deletes their waypoints before the unit updates run.
            subLoadRollingStopTrains(item, strThisMissionMap, strLastMissionName)

            ' Initialize fuel status of routed (MOVE, ATTACK, SUPPORT..) land units prior to mission
            If CS_Track_Fuel_Consumption = 1 Then getMovementCosts(item)

            ' only those surface units and aircraft that flew the last mission (if mission duration > 1 minute)
            If intThisMissionStartHour > 60 Then

                StatusLabelTxt("Debriefing mission performance ...", False)
                ProgressBarLabel("Updating paratrooper locations ...")
                ProgressBarPerformStep()

                ' load the escorted transport groups for vehicle units that moved out last mission
                ' so they can be transported by the standard transport allocation procedure
                loadVehicleConvoys(item)

                ' make paratroopers drop (if option selected)
                subEstablishParatrooperAssaults(item)

                StatusLabelTxt("Debriefing mission performance ...", False)
                ProgressBarLabel("Updating unit damage and recon status ...")
                ProgressBarPerformStep()
                ' Infantry classes are excluded. The inner join on Object_Roles means a unit whose
                ' class has no role row is never visited by this loop.
                strQuery = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData, Object_Roles WHERE " & _
                            "ObjMissionData.Mission_Name = MissionData.Mission_Name AND " & _
                            "ObjMissionData.Mission_Name = '" & strSafeMissionName & _
                            "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                            "ObjMissionData.Theatre = MissionData.Theatre AND " & _
                            "MissionData.Map = '" & Replace(strThisMissionMap, "'", "''") & _
                            "' AND Object_Specifications.Object_Class <> 'INF' AND Object_Specifications.Object_Class = Object_Roles.Unit_Class;"
                ' rsUnits is a module field, not a local. The per-row subs called below receive
                ' only item and the start hour, not the row's values.
                openDBRecordset(item, rsUnits, strQuery)
                ' update current status for each ground, ship, non-transported (independent) unit
                nLoop = 0
                Do Until rsUnits.EOF
                    ' Resets the member record on every row, so X, Y and TaskForce from the
                    ' previous unit never carry into this one.
                    Call subSetTaskForceMemberDefault(taskForceObjMissionData)


                    strRelationship = strUnitRelationship(item, rsUnits("Obj_Group_Name").Value, strLastMissionSequenceNumber, strObjMissionDataTaskForce)

                    Select Case strRelationship
                        Case "Leader"

                            taskForceObjMissionData.X = rsUnits("Start_X_Axis").Value
                            taskForceObjMissionData.Y = rsUnits("Start_Y_Axis").Value
                            taskForceObjMissionData.TaskForce = strObjMissionDataTaskForce
                            taskForceObjMissionData.Rank = "Leader"
                            ' The key is group and nationality joined by "^", for example "A" and
                            ' "B" give "A^B". The Hashtable indexer replaces an existing entry, so
                            ' a repeated key keeps the last row read.
                            strHashKey = rsUnits("Obj_Group_Name").Value & "^" & rsUnits("Obj_Nationality").Value
                            hashTaskForceMember(strHashKey) = taskForceObjMissionData

                        Case "Subordinate"
                            taskForceObjMissionData.X = rsUnits("Start_X_Axis").Value
                            taskForceObjMissionData.Y = rsUnits("Start_Y_Axis").Value
                            taskForceObjMissionData.TaskForce = strObjMissionDataTaskForce
                            taskForceObjMissionData.Rank = "Subordinate"
                            strHashKey = rsUnits("Obj_Group_Name").Value & "^" & rsUnits("Obj_Nationality").Value
                            hashTaskForceMember(strHashKey) = taskForceObjMissionData

                        Case Else
                            ' do nothing
                    End Select

                    'damage the cub
                    intObjMissionDataQuantity = rsUnits("Quantity").Value
                    ' Rows with zero quantity get neither losses nor advance nor parked recon.
                    ' Classes starting with "P" take the parked-aircraft branch, and all others
                    ' take the losses branch.
                    If intObjMissionDataQuantity > 0 And Left(rsUnits("Object_Class").Value, 1) <> "P" Then
                        ' Only groups marked Independent get losses allocated. Units in any other
                        ' transport state still advance below.
                        If rsUnits("Transporting_Group").Value = "Independent" Then
                            ' on a per unit basis (single surface vehicles like SAM, AAA, logistic, amphibious...)
                            If hashCombinedUnit.ContainsKey(rsUnits("Obj_Group_Name").Value) Then
                                subAllocateCULosses(item, intObjMissionDataQuantity)
                                ' skip, as surface units in CU are already processed
                            Else
                                ' SAC-class independent units get no group losses here.
                                If Left(rsUnits("Object_Class").Value, 3) = "SAC" Then
                                    ' skip (SACG have to be units resupplied with loadouts before being available again)
                                Else
                                    ' on a per group basis
                                    subAllocateLosses(item, intObjMissionDataQuantity)
                                End If
                            End If
                        End If
                        ' advance unit(s) in tile direction and update OFFSET, RTB, recon status ...
                        If intObjMissionDataQuantity > 0 Then subAdvanceUnit(item, intThisMissionStartHour)
                    ElseIf intObjMissionDataQuantity > 0 And Left(rsUnits("Object_Class").Value, 1) = "P" Then
                        ' update the recon parked aircraft
                        subUpdateParkedAircraftRecon(item, intThisMissionStartHour)
                    End If

                    ' Runs for every row, including rows with zero quantity.
                    If CS_Dynamic_Reconnaissance = 1 Then subUpdateReconByProximity(item)
                    rsUnits.MoveNext()
                    nLoop += 1
                    ' Refreshes the form only on every 20th row. For example, nLoop 20 gives 20 *
                    ' 1 = 20, while 21 gives 20 ≠ 21.
                    If 20 * Int(nLoop / 20) = nLoop Then frmMain.Refresh()
                Loop


                rsUnits.Close()

                ' recover independent units lost that are ready to move
                ' and convert roles to none for capable units that did not move (lost sight status)
                strQuery = "UPDATE ObjMissionData SET Transporting_Group = 'Independent' WHERE " & _
                            "Transporting_Group = 'Disembark' AND ObjMissionData.Mission_Name = '" & _
                            strSafeMissionName & "';"
                ' Runs after the loop, so units still marked Disembark were not treated as
                ' Independent for losses this time. They will be on the next debrief.
                ExecuteDBCommand(item, strQuery, True)
            End If
            ' --------------------------------------------------------------------------------------------
            ' Analyze terrain objectives from events
            ' --------------------------------------------------------------------------------------------
            ' update bridge damage status
            StatusLabelTxt("Debriefing mission performance ...", False)
            ' This and every later step runs whether or not the unit block above ran for a mission
            ' of 60 or less.
            ProgressBarLabel("Updating bridge status ...")
            ProgressBarPerformStep()


            ' Event damage is applied before repair progress for bridges. Industry and urban areas
            ' below follow the same order.
            subUpdateBridgeDamageFromEvents(item)
            subUpdateBridgeDamageFromRepair(item)

            '' update static structures (refineries, factories, urbans, supply dumps ...) damage status
            StatusLabelTxt("Debriefing mission performance ...", False)
            ProgressBarLabel("Updating industrial and urban status ...")
            ProgressBarPerformStep()

            'call demolitions before we update damage status (destroyed object will not appear on recon map anymore)
            subPerformDemolitions(item)

            subUpdateIndustrialInfrastructureDamageFromEvents(item)
            subUpdateSupplyDropDamageFromEvents(item)
            subUpdateUrbanDamageFromEvents(item)            ' countdown of urban damage

            subUpdateIndustrialInfrastructureRecon(item)    ' randomly generated unknown targets
            subUpdateIndInfDamageFromRepair(item)
            subUpdateUrbanDamageFromRepair(item)           ' countdown of urban restoration
            ' Chooses between the flat and the grouped production model. Only one of them runs per
            ' debrief.
            If CS_Factory_Production_Groups = 0 Then
                subAllocateIndustrialProduction(item)
            Else
                subAllocateGroupedIndustrialProduction(item)        ' for the grouped model
            End If

            ' finally correct for delays on ground transit due to in-transit battles (milliticks converted to 10th of a minutes above)
            subUpdateTransitDelays(item)

            frmMain.Refresh()

            ' --------------------------------------------------------------------------------------------
            ' Analyze Task Force information
            ' --------------------------------------------------------------------------------------------
            StatusLabelTxt("Debriefing mission performance ...", False)
            ProgressBarLabel("Updating task force status ...")
            ProgressBarPerformStep()

            subAdjustTaskForceDispersal(item)
            ' update surface Task Forces that were on routes and may still need to move
            subUpdateTaskForces(item)

            ' --------------------------------------------------------------------------------------------
            ' Resupply units in battle and scan for unit desertions
            ' --------------------------------------------------------------------------------------------
            If CS_Track_Fuel_Consumption = 1 And User(item).IsCampaignInitialized Then

                ' Resupply and the desertion scan run only when fuel is tracked and the campaign
                ' is initialized.
                StatusLabelTxt("Debriefing mission performance ...", False)
                ProgressBarLabel("Resupplying units ...")
                ProgressBarPerformStep()

                subEstablishSupplyDumps(item)
                intSuccess = isPerformResupply(item)
                ' fix when fuel is negative value
                strQuery = "UPDATE ObjMissionData SET Fuel=0 WHERE Mission_Name='" & strSafeMissionName & "' AND Fuel<0;"
                ' Negative fuel is clamped to 0 after resupply and before the desertion scan.
                ExecuteDBCommand(item, strQuery, True)

                StatusLabelTxt("Debriefing mission performance ...", False)
                ProgressBarLabel("Scanning for desertions ...")
                ProgressBarPerformStep()

                intSuccess = isPerformDesertion(item)
            End If

            ' Combined units loaded near the start are stored only here, after the loss,
            ' task-force and resupply steps in between.
            subStoreCombinedUnits(item, strLastMissionName)

            ' upgrade skill level of pilots based on career status accumulated kills
            subUpgradeSkillFromCharisma(item, strLastMissionName)

            ' --------------------------------------------------------------------------------------------
            ' Analyze infrastructure (airbases, C2, improvements transportation and supply hubs) objectives
            ' --------------------------------------------------------------------------------------------
            StatusLabelTxt("Debriefing mission performance ...", False)
            ProgressBarLabel("Updating infrastructure status ...")
            ProgressBarPerformStep()

            subUpdateAirbaseControl(item)
            subUpdateControlPoints(item)
            subUpdateIndustrials(item)
            subUpdateRailwayStations(item)
            subUpdateSupplyPoints(item)

            frmMain.Refresh()

            StatusLabelTxt("Debriefing mission performance ...", False)
            ProgressBarLabel("Interrogating captured pilots ...")
            ProgressBarPerformStep()

            subInterrogateCapturedPilots(item)
            subInterrogateCapturedAIPilots(item)

        Catch ex As Exception
            ' Any exception ends the whole debrief. Steps that ran before it have already written
            ' to the database and are not undone here, and the later steps do not run.
            MessageBox("basMissionBuilder.subResolveLastMission: " & _
                       Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub


End Module
