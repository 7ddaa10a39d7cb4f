' Builds one air group's part of a generated mission from the unit row that `rsUnits` is
' positioned on, and appends the result to the module-level strings `strMissionWing` and
' `strMissionWingList`. Control first passes through abort checks: an enemy overrun near the start
' point, or a breakdown roll on a one-plane flight, parks the aircraft and exits. Otherwise the
' group's NewWaypoints rows are turned into command lines, and the first line becomes the spawn
' point. The GroupMissionData row then supplies plane count, skill, skins, fuel, loadout, start
' time, airbase fuel deduction and the human briefing. State is shared with other groups through
' `hashAirbaseAirStart`, `hashTarget`, the side counters and the pending name-mapping text in
' `strSQLUNM`.
Partial Module basMissionBuilder

	''' <summary>
	''' Produces no return value. It either appends a wing header ("  group"), a wing section
	''' ("[group]" plus properties and "[group_Way]" waypoints) and, when a GLIDER command is
	''' present, a second section for the glider; or it exits early after parking aircraft or
	''' showing a message. It inserts recon, supply-drop, paratrooper-order and name-mapping rows as
	''' side effects. `rsUnits` must already be on the group's row before the call.
	''' </summary>
	Private Sub subMakeAirMission(ByVal item As Integer)
		Dim lngX, lngY As Double
		Dim oldX, oldY As Double
		Dim oldZ As Double
		Dim NewZ As Double
		Dim lngCheckX, lngCheckY As Double
		' Despite the name, this accumulates an estimated elapsed time in seconds along the route.
		' The recon, supply and paratrooper order rows use it as their ETA.
		Dim iPlaneStartSpeed As Double
		Dim TransferAirbaseAltitude As Double
		Dim dblAirbaseAltitude As Double
		Dim dblLandingBaseAltitude As Double
		Dim dblAirStartAltitude As Double
		' Starts at -99 and is passed to each `strAirbaseName` call. It is then compared against
		' the base-type thresholds, so after a LANDING waypoint it reflects the landing base
		' rather than the home base.
		Dim pernaltI As Integer
		Dim intHomeBaseType As Integer
		Dim intFreight As Integer
		Dim i As Integer
		Dim intLineIndex As Integer
		Dim intPlaneCount As Integer
		Dim intCurrentDelay As Integer
		Dim intFlightAltitude As Integer
		Dim intPositionForHash As Integer
		Dim lngMaxFuelKg As Integer
		Dim intFuelKg As Integer
		Dim blnMalfunction As Boolean
		Dim blnParatrooperAssault As Boolean
		Dim bnlEscort As Boolean
		Dim blnPastDepartureDelay As Boolean
		Dim blnGlider As Boolean
		Dim blnBriefingAdded As Boolean
		Dim blnSupplyMission As Boolean
		Dim blnPropaganda As Boolean
		Dim blnDynamicRecon As Boolean
		Dim blnHumansOnboard As Boolean
		Dim blnSupplyDrop As Boolean
		Dim TempString As String
		Dim TempFormation As String
		Dim TempSpawnstring As String
		Dim TransferAirbaseName As String
		Dim strStartX As String
		Dim strStartY As String
		Dim strGliderName As String
		Dim strGliderMission As String
		Dim strPhotoDrops As String
		Dim strWeaponsLoad As String
		Dim strLoadoutDefaultWingVerbose As String
		Dim strPlanesCrashOnstart As String
		Dim strNumberOn As String
		Dim strFreight As String
		Dim strSilence As String
		Dim strTransition As String
		Dim strFreightList() As String
		Dim strLines() As String
		Dim strCrewSkinsMark As String
		Dim strWaypointsMec As String
		Dim strWayHeader As String
		Dim strWaitingWing As String
		Dim strWaitingWingList As String
		Dim strPlanes As String
		Dim strWayTypeLead As String
		Dim strTargetLead As String
		Dim strCommandSuffix As String
		Dim TMPstrWay_Type As String
		Dim strWayPointProperties As String
		Dim strBriefing As String
		Dim strSkinDescription As String
		Dim varAlignment As String
		Dim strSqlGroupName As String
		Dim strSqlNationality As String
		Dim strSqlObjType As String
		Dim strSqlMissionName As String
		Dim rsAirMission As New ADODB.Recordset
		Dim rsWayPoints As New ADODB.Recordset
		Dim rsMissionData As ADODB.Recordset
		Dim rsGroupCheck As New ADODB.Recordset
		Dim rsGlider As ADODB.Recordset
		' Only used when the home airbase name contains "Supply". `subSetSkill` is run on it, and
		' its Skill later replaces the unit's skill for that flight when dynamic reconnaissance is
		' on.
		Dim avoidance As New modMissionAnalyzer.SE_Unit

		TempFormation = ""
		TempSpawnstring = ""
		strWayTypeLead = ""
		strTargetLead = ""
		strCommandSuffix = ""
		blnDynamicRecon = False
		bnlEscort = False
		blnGlider = False
		blnParatrooperAssault = False
		blnHumansOnboard = False
		blnSupplyDrop = False
		blnPropaganda = False
		TransferAirbaseName = ""
		strCrewSkinsMark = ""
		strPlanes = ""
		strTransition = ""

		' The glider and mission-data recordsets are created before the Try, so both exist for the
		' whole method regardless of which branch runs.
		rsMissionData = New ADODB.Recordset
		rsGlider = New ADODB.Recordset

		Try

			strWaitingWing = ""
			strWaitingWingList = ""
			strWaypointsMec = ""
			strWayHeader = ""

			' Single quotes are doubled so these values can be embedded inside quoted SQL string
			' literals in the queries and inserts below.
			strSqlGroupName = Replace(Convert.ToString(rsUnits.Fields("Obj_Group_Name").Value), "'", "''")
			strSqlNationality = Replace(Convert.ToString(rsUnits.Fields("Obj_Nationality").Value), "'", "''")
			strSqlObjType = Replace(Convert.ToString(rsUnits.Fields("Obj_Type").Value), "'", "''")
			strSqlMissionName = Replace(strThisMissionName, "'", "''")

			' initiate randomizer
			Randomize()

			If CS_Takeoff_Under_Fire = 0 Then
				'
				' Overrun KnockOns
				'
				' look for enemy groups nearby
				strStartX = rsUnits.Fields("Start_X_Axis").Value
				' The query counts enemy groups in the previous mission's data whose squared
				' distance from this start point is below (`CS_Control_Radius` × 100)². For
				' example, a radius of 50 gives 5000 m, so the comparison is against 25,000,000.
				' Only hostile, independent groups with Quantity > 0 are counted.
				strStartY = rsUnits.Fields("Start_Y_Axis").Value
				TempString = "SELECT COUNT(*) AS Enemies FROM ObjMissionData" _
				& " WHERE (Start_X_Axis - " & strStartX & ")*(Start_X_Axis - " & strStartX & ") + " _
				& "(Start_Y_Axis - " & strStartY & ")*(Start_Y_Axis - " & strStartY & ") < " _
				& CS_Control_Radius * CS_Control_Radius * 10000.0 & " AND " _
				& "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
				& "Obj_Nationality <> '" & strSqlNationality & "' AND " _
				& "Quantity > 0 AND " _
				& "Transporting_Group = 'Independent';"

				Dim dub_Temp As Double
				dub_Temp = Math.Sqrt(CS_Control_Radius * CS_Control_Radius * 10000.0)

				' is there an enemy nearby?
				openDBRecordset(item, rsMissionData, TempString)
				' Only independent groups can be overrun here; groups carried by another group
				' skip the check.
				If Not rsMissionData.EOF And rsUnits.Fields("Transporting_Group").Value = "Independent" Then
					' Any non-zero enemy count aborts the whole flight, whatever its size.
					Select Case rsMissionData.Fields("Enemies").Value
						Case 0
							' with no enemy nearby, the airbase is not going to be attacked.
						Case Else
							' Nationality "g" counts as Axis; every other value is booked on the
							' red counter.
							If rsUnits.Fields("Obj_Nationality").Value = "g" Then
								' then this groups flight is going to get consistently shot while attempting to take off
								intOverrunFlightsBlue = intOverrunFlightsBlue + 1
								subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Axis planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Axis").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " aborted due to enemy overrun attack.")
							Else
								' then this groups flight is going to get consistently shot while attempting to take off
								intOverrunFlightsRed = intOverrunFlightsRed + 1
								subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Allied planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Allies").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " aborted due to enemy overrun attack.")
							End If
							' the parked aircraft stay on the ground
							subParkAircraft(item, rsUnits.Fields("Quantity").Value, 0)
							' The recordset is closed before Exit Sub so the early return leaves
							' nothing open from this query.
							rsMissionData.Close()
							Exit Sub
					End Select
				End If
				rsMissionData.Close()
			End If

			' The first breakdown roll can cancel only a single-plane group. `100 * Rnd()` is
			' rounded into an Integer from 0 to 100. For example, a rate of 10 cancels on rolls
			' 0–9. The ElseIf means at most one side's rate is applied.
			If CS_Aircraft_Breakdown_Rate_Allied > 0 And rsUnits.Fields("Obj_Nationality").Value = "r" Then
				intPlaneCount = 100 * Rnd()
				If intPlaneCount < CS_Aircraft_Breakdown_Rate_Allied And rsUnits.Fields("Quantity").Value = 1 Then

					' The cancelled breakdown is counted with the overrun counters rather than a
					' separate tally.
					intOverrunFlightsRed = intOverrunFlightsRed + 1

					subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Allied planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Allies").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " aborted due to equipment malfunction.")

					subParkAircraft(item, rsUnits.Fields("Quantity").Value, 0)

					Exit Sub

				End If
			ElseIf CS_Aircraft_Breakdown_Rate_Axis > 0 And rsUnits.Fields("Obj_Nationality").Value = "g" Then

				intPlaneCount = 100 * Rnd()

				If intPlaneCount < CS_Aircraft_Breakdown_Rate_Axis And rsUnits.Fields("Quantity").Value = 1 Then

					intOverrunFlightsBlue = intOverrunFlightsBlue + 1

					subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Axis planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Axis").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " aborted due to equipment malfunction.")

					subParkAircraft(item, rsUnits.Fields("Quantity").Value, 0)

					Exit Sub

				End If
			End If

			' A second roll, at half the configured rate and for any group size, does not cancel
			' the flight. It sets `blnMalfunction`, which blocks the recon, supply, propaganda and
			' assault orders below and is passed to `subMakeAbortingMission`. For example, a rate
			' of 20 triggers on rolls below 10.
			blnMalfunction = False

			If CS_Aircraft_Breakdown_Rate_Allied > 0 And rsUnits.Fields("Obj_Nationality").Value = "r" Then

				intPlaneCount = 100 * Rnd()

				If intPlaneCount < (CS_Aircraft_Breakdown_Rate_Allied / 2) Then

					blnMalfunction = True

					subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Allied planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Allies").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " cut short due to equipment malfunction.")

				End If

			ElseIf CS_Aircraft_Breakdown_Rate_Axis > 0 And rsUnits.Fields("Obj_Nationality").Value = "g" Then

				intPlaneCount = 100 * Rnd()

				If intPlaneCount < (CS_Aircraft_Breakdown_Rate_Axis / 2) Then

					blnMalfunction = True

					subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Axis planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Axis").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " cut short due to equipment malfunction.")

				End If

			End If

			' PGL groups leave here, after the breakdown rolls. Their flight is written by the tow
			' group when it meets a GLIDER command.
			If rsUnits.Fields("Object_Class").Value = "PGL" Then
				' return if group is a Glider independent of wing it belongs to
				Exit Sub
			Else
				strCrewSkinsMark = ""
			End If

			' The radio-silence suffix is computed once and appended to every waypoint line of
			' this group.
			If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
				strSilence = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Allied_Radio_Silence)
			Else
				strSilence = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Axis_Radio_Silence)
			End If

			' Rows ordered by Way_Nbr: the first row gives the spawn and home airfield, and the
			' rest follow in flight order.
			TempString = "SELECT * FROM NewWaypoints WHERE Unit_Group = '" & strSqlGroupName & "' AND Mission_Nbr = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "' ORDER BY Way_Nbr"
			openDBRecordset(item, rsWayPoints, TempString)

			If Not rsWayPoints.EOF Then

				' Find the spawn point
				lngX = rsWayPoints.Fields("Way_X_Axis").Value
				' `lngX`/`lngY` keep the first waypoint for the rest of the method. They are used
				' for the air-start position, the glider launch point and the airbase fuel
				' deduction.
				lngY = rsWayPoints.Fields("Way_Y_Axis").Value
				NewZ = rsWayPoints.Fields("Way_Alt").Value

				' `oldX`/`oldY` begin at the unit's start position and later track the previous
				' waypoint for leg distances.
				oldX = rsUnits.Fields("Start_X_Axis").Value
				oldY = rsUnits.Fields("Start_Y_Axis").Value
				oldZ = 0
				intFlightAltitude = 0
				' -99 marks the first loop pass in the timing calculation.
				iPlaneStartSpeed = -99

				' Only the first waypoint's Delay is used. It feeds the timing as minutes (×60)
				' and the StartTime line.
				intCurrentDelay = rsWayPoints.Fields("Delay").Value
				' True only while the first row is processed, which routes that row's formatted
				' line into `TempSpawnstring` instead of the waypoint list.
				blnPastDepartureDelay = True

				TempString = "SELECT * FROM GroupMissionData WHERE Obj_Group = '" & strSqlGroupName & "' AND Mission_Nbr = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "'"
				' Opened here, before the waypoint loop, because the abandon path below closes it,
				' while its fields are read mainly after the loop.
				openDBRecordset(item, rsAirMission, TempString)

				pernaltI = -99
				' Carried groups get a fixed base name. `pernaltI` then stays at -99, so the
				' temporary-airbase threshold tests fail for them.
				If rsUnits.Fields("Transporting_Group").Value <> "Independent" Then
					TransferAirbaseName = "Carrier Deployment"
				Else
					TransferAirbaseName = strAirbaseName(item, strThisMissionMap, lngX, lngY, pernaltI)
				End If
				dblAirbaseAltitude = dblBaseAltitude(item, TransferAirbaseName)

				' Snapshot of the home base type, because later LANDING waypoints overwrite
				' `pernaltI`.
				intHomeBaseType = pernaltI
				' check how far way point 1 is from the start point
				If Math.Sqrt((oldX - lngX) ^ 2 + (oldY - lngY) ^ 2) > 4000 Then
					subMakeStationary(item, 0, -99)
					If rsUnits.Fields("Obj_Nationality").Value = "r" Then
						intFlightAbandonedRed = intFlightAbandonedRed + 1
					Else
						intFlightAbandonedBlue = intFlightAbandonedBlue + 1
					End If
					rsWayPoints.Close()
					rsAirMission.Close()
					Exit Sub
				End If

				' `And` binds tighter than `Or`. An air start applies when the first waypoint
				' altitude is above 0, when the base name contains "Supply", or when
				' temporary-airbase air starts are both enabled and the base type is at least
				' `intTemporaryBaseThreshold` but below `intSeaplaneBaseThreshold`.
				If NewZ > 0 Or InStr(TransferAirbaseName, "Supply") > 0 Or CS_Temporary_Airbases = 1 And CS_Temporary_Airbases_AirStart = 1 And pernaltI >= intTemporaryBaseThreshold And pernaltI < intSeaplaneBaseThreshold Then
					If InStr(TransferAirbaseName, "Supply") > 0 Then
						modMissionAnalyzer.subSetSkill(avoidance)
						blnSupplyMission = True
					End If
					' `hashAirbaseAirStart` is shared across groups, so each further air start
					' from the same base is stacked 300 m higher. For example, with a base
					' altitude of 50, the first group starts at 50, the second at 350 and the
					' third at 650.
					If Not hashAirbaseAirStart.ContainsKey(TransferAirbaseName) Then
						hashAirbaseAirStart(TransferAirbaseName) = 0
					End If
					hashAirbaseAirStart(TransferAirbaseName) += 1
					TransferAirbaseAltitude = dblAirbaseAltitude + ((hashAirbaseAirStart(TransferAirbaseName) - 1) * 300.0)
				ElseIf rsUnits.Fields("Object_Class").Value = "PSE" And InStr(TransferAirbaseName, NOMATCHINGBASE) > 0 Then
					TransferAirbaseAltitude = NewZ
				ElseIf InStr(TransferAirbaseName, NOMATCHINGBASE) > 0 Then
					TransferAirbaseAltitude = NewZ
				Else
					subAddActiveAirbase(item, lngX, lngY, rsUnits.Fields("Obj_Nationality").Value, True)
					TransferAirbaseAltitude = NewZ
				End If

				' start a new Wing String
				strWayHeader = "[" & rsUnits.Fields("Obj_Group_Name").Value & "_Way]" & vbNewLine
				' ghost flight
				If InStr(strWayHeader, "[_Way]") > 0 Then
					MessageBox("basMissionBuilder.subMakeAirMission: apparent ghost flight identified!" & vbNewLine & "Ignoring " & rsUnits.Fields("Unit_Name").Value & ", strength " & rsUnits.Fields("Quantity").Value & ".", MsgBoxStyle.Critical)
					rsWayPoints.Close()
					Exit Sub
				End If

				Dim initialX, initialY As Double
				Randomize()
				' A per-group offset of up to 2500 m either way on each axis. It is applied only
				' to the spawn-style NORMFLY and the converted TAKEOFF lines.
				initialX = 5000 * (Rnd() - 0.5)
				initialY = 5000 * (Rnd() - 0.5)

				Do While Not rsWayPoints.EOF
					' determine the plane start time from the distance and speed to each way point
					If iPlaneStartSpeed < 0 Then
						iPlaneStartSpeed = 120 + intCurrentDelay * 60
					Else
						iPlaneStartSpeed = iPlaneStartSpeed + dblGetDistance(oldX, oldY, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value) / (CDbl(rsWayPoints.Fields("Way_Speed").Value) * 1000 / 3600)
						' 20m / second climb rate
						iPlaneStartSpeed = iPlaneStartSpeed + (20 * (CDbl(rsWayPoints.Fields("Way_Alt").Value) - oldZ) / 1000)
					End If
					' set the Ceiling (maximum altitude) for the flight
					intFlightAltitude = Math.Max(intFlightAltitude, rsWayPoints.Fields("Way_Alt").Value)
					' A plain first NORMFLY becomes the spawn at the air-start altitude, shifted
					' by the random offset. Its speed is raised to at least 250.
					If Trim(rsWayPoints.Fields("Target").Value) = "" And Trim(rsWayPoints.Fields("Way_Type").Value) = "NORMFLY" And blnPastDepartureDelay Then
						strWayPointProperties = strPad(Max(CInt(rsWayPoints.Fields("Way_Speed").Value), 250))
						TempFormation = "  " & rsWayPoints.Fields("Way_Type").Value & " " & strPad(CDbl(rsWayPoints.Fields("Way_X_Axis").Value) + initialX) & " " & strPad(CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) + initialY) & " " & strPad(TransferAirbaseAltitude) & " " & strWayPointProperties & strSilence & vbNewLine
					ElseIf Trim(rsWayPoints.Fields("Target").Value) = "" And Trim(rsWayPoints.Fields("Way_Type").Value) = "NORMFLY" Then
						TempFormation = "  " & rsWayPoints.Fields("Way_Type").Value & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Alt").Value) & " " & strPad(rsWayPoints.Fields("Way_Speed").Value) & strSilence & vbNewLine
					ElseIf InStr(rsWayPoints.Fields("Way_Type").Value, "TAKEOFF") > 0 And TransferAirbaseAltitude > 0 Then
						TempFormation = "  " & "NORMFLY" & " " & strPad(CDbl(rsWayPoints.Fields("Way_X_Axis").Value) + initialX) & " " & strPad(CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) + initialY) & " " & strPad(TransferAirbaseAltitude) & " " & strPad(300) & strSilence & vbNewLine
						If CS_Temporary_Airbases = 1 And CS_Temporary_Airbases_AirStart = 1 And pernaltI >= intTemporaryBaseThreshold And pernaltI < intSeaplaneBaseThreshold Then
							TempFormation &= "  " & "NORMFLY" & " " & strPad(CDbl(rsWayPoints.Fields("Way_X_Axis").Value) + ((2 * Rnd() - 1) * 5000)) & " " & strPad(CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) - ((2 * Rnd() - 1) * 5000)) & " " & strPad(TransferAirbaseAltitude) & " " & strPad(300) & strSilence & vbNewLine
						End If
					ElseIf Trim(rsWayPoints.Fields("Way_Type").Value) = "TAKEOFFAC" Or Trim(rsWayPoints.Fields("Way_Type").Value) = "LANDINGAC" Then
						' The "AC" suffix is stripped and altitude and speed are written as 0. The
						' first group to name a target fixes its nationality in `hashTarget`, and
						' later groups leave it unchanged.
						TempFormation = "  " & Replace(Trim(rsWayPoints.Fields("Way_Type").Value), "AC", "") & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & "0" & " " & "0" & " " & rsWayPoints.Fields("Target").Value & strSilence & vbNewLine
						If Not hashTarget.ContainsKey(rsWayPoints.Fields("Target").Value) Then
							hashTarget(rsWayPoints.Fields("Target").Value) = rsUnits.Fields("Obj_Nationality").Value
						End If
					ElseIf Trim(rsWayPoints.Fields("Way_Type").Value) = "TAKEOFFTA" Or Trim(rsWayPoints.Fields("Way_Type").Value) = "LANDINGTA" Then
						' The "TA" variants map back to plain TAKEOFF or LANDING and are recorded
						' in `hashTarget` the same way.
						If Trim(rsWayPoints.Fields("Way_Type").Value) = "TAKEOFFTA" Then
							TMPstrWay_Type = "TAKEOFF"
						Else
							TMPstrWay_Type = "LANDING"
						End If
						TempFormation = "  " & TMPstrWay_Type & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & "0" & " " & "0" & " " & rsWayPoints.Fields("Target").Value & strSilence & vbNewLine
						If Not hashTarget.ContainsKey(rsWayPoints.Fields("Target").Value) Then
							hashTarget(rsWayPoints.Fields("Target").Value) = rsUnits.Fields("Obj_Nationality").Value
						End If
					ElseIf (Trim(rsWayPoints.Fields("Way_Type").Value) = "TAKEOFF" Or Trim(rsWayPoints.Fields("Way_Type").Value) = "LANDING") And Not bnlEscort Then
						' Used only before an ESCORT command has set `bnlEscort`. A LANDING
						' re-resolves the base at the landing point and registers a withdrawal if
						' it is a "(Withdraw)" base at or above `intNormalBaseThreshold`.
						TempFormation = "  " & rsWayPoints.Fields("Way_Type").Value & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Alt").Value) & " 0" & strSilence & vbNewLine
						If Trim(rsWayPoints.Fields("Way_Type").Value) = "LANDING" Then
							TransferAirbaseName = strAirbaseName(item, strThisMissionMap, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value, pernaltI)
							If InStr(TransferAirbaseName, "(Withdraw)") > 0 And pernaltI >= intNormalBaseThreshold Then
								subRegisterWithdrawal(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Unit_Name").Value, rsUnits.Fields("Obj_Type").Value, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value)
							End If
						End If
					ElseIf Trim(rsWayPoints.Fields("Way_Type").Value) = "LANDING" And bnlEscort Then
						' After an ESCORT command, landings are checked against the landing base.
						' On a Supply or Withdraw base below `intNormalBaseThreshold`, the flight
						' passes over at the base's altitude and 300 instead of landing.
						TransferAirbaseName = strAirbaseName(item, strThisMissionMap, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value, pernaltI)
						dblLandingBaseAltitude = dblBaseAltitude(item, TransferAirbaseName)
						If InStr(TransferAirbaseName, "Supply") > 0 Or InStr(TransferAirbaseName, "Withdraw") > 0 Then
							If pernaltI >= intNormalBaseThreshold Then
								TempFormation = "  " & "LANDING" & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(0) & " " & strPad(0) & strSilence & vbNewLine
								If InStr(TransferAirbaseName, "Withdraw") > 0 Then
									subRegisterWithdrawal(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Unit_Name").Value, rsUnits.Fields("Obj_Type").Value, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value)
								End If
							Else
								TempFormation = "  " & "NORMFLY" & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(dblLandingBaseAltitude) & " " & strPad(300) & strSilence & vbNewLine
								' register
								If InStr(TransferAirbaseName, "Withdraw") > 0 Then
									subRegisterWithdrawal(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Unit_Name").Value, rsUnits.Fields("Obj_Type").Value, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value)
								End If
							End If
						Else
							TempFormation = "  " & rsWayPoints.Fields("Way_Type").Value & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(0) & " 0" & strSilence & vbNewLine
						End If
					ElseIf Trim(rsWayPoints.Fields("Way_Type").Value) = "OFFMAP" Then
						' OFFMAP is written as NORMFLY. As the first row it takes the air-start
						' altitude; later it keeps the waypoint's own altitude.
						If blnPastDepartureDelay Then
							TempFormation = "  " & "NORMFLY" & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(TransferAirbaseAltitude) & " " & strPad(rsWayPoints.Fields("Way_Speed").Value) & strSilence & vbNewLine
						Else
							' well it is just offmap then
							TempFormation = "  " & "NORMFLY" & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Alt").Value) & " " & strPad(rsWayPoints.Fields("Way_Speed").Value) & strSilence & vbNewLine
						End If
					ElseIf Trim(rsWayPoints.Fields("Way_Type").Value) = "WDRAW" Then
						' WDRAW is flown as a NORMFLY and also registers a withdrawal at its
						' coordinates.
						TempFormation = "  " & "NORMFLY" & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Alt").Value) & " " & strPad(rsWayPoints.Fields("Way_Speed").Value) & strSilence & vbNewLine
						subRegisterWithdrawal(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Unit_Name").Value, rsUnits.Fields("Obj_Type").Value, rsWayPoints.Fields("Way_X_Axis").Value, rsWayPoints.Fields("Way_Y_Axis").Value)
					Else
						' mission commands
						strWayTypeLead = Trim(rsWayPoints.Fields("Way_Type").Value)
						strTargetLead = Trim(rsWayPoints.Fields("Target").Value)
						strCommandSuffix = ""
						' Only GATTACK targets are recorded, and any target containing "Bridge" is
						' left out of `hashTarget`.
						If Not hashTarget.ContainsKey(rsWayPoints.Fields("Target").Value) And InStr(rsWayPoints.Fields("Target").Value, "Bridge") <= 0 And strWayTypeLead = "GATTACK" Then
							hashTarget(rsWayPoints.Fields("Target").Value) = rsUnits.Fields("Obj_Nationality").Value
						End If
						'
						If CS_Dynamic_Reconnaissance = 1 And strWayTypeLead = "RECON" And Not blnMalfunction Then
							' Dynamic recon inserts a Mission_Recon order with the position and
							' the ETA in whole seconds, then flies the point as a NORMFLY.
							' `strCrewSkinsMark` is set here, so the default crew flag after the
							' loop is skipped.
							blnDynamicRecon = True
							TempString = "INSERT INTO Mission_Recon" _
							& " (Mission_Name, Human_Flight, Recon_Unit, Recon_Type, Nationality, Recon_X, Recon_Y, Recon_Alt, Recon_ETA, Recon_Success)" _
							& " VALUES ('" & strSqlMissionName & ".mis' , " _
							& "0 , '" _
							& strSqlGroupName & "' , '" _
							& strSqlObjType & "' , '" _
							& strSqlNationality & "', '" _
							& rsWayPoints.Fields("Way_X_Axis").Value & "', '" _
							& rsWayPoints.Fields("Way_Y_Axis").Value & "', '" _
							& rsWayPoints.Fields("Way_Alt").Value & "', '" _
							& CInt(iPlaneStartSpeed) & "',1)"
							ExecuteDBCommand(item, TempString, True)

							strWayTypeLead = "NORMFLY"
							'
							If CS_Human_Recon_Supply_Flights = 1 And rsAirMission.Fields("AIonly").Value = 0 Then
								strCrewSkinsMark = "  OnlyAI" & " " & "0" & vbNewLine
								blnHumansOnboard = False
							Else
								strCrewSkinsMark = "  OnlyAI" & " " & "1" & vbNewLine
								blnHumansOnboard = True
							End If
							'
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value

						ElseIf strWayTypeLead = "RECON" Then
							strWayTypeLead = "NORMFLY"
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value
						ElseIf CS_Track_Fuel_Consumption = 1 And strWayTypeLead = "SUPPLY" And rsUnits.Fields("Fuel_Freight").Value > 0 And Not blnMalfunction Then
							blnSupplyDrop = True
							TempString = "INSERT INTO Supply_Drop_Orders" _
							& " (Mission_Name,Human_Flight,Transport_Flight,Transport_Type,Nationality,Supply_Holding,Drop_X,Drop_Y,Drop_ETA,Drop_Success)" _
							& " VALUES ('" & strSqlMissionName & ".mis" & "', " _
							& "0, " _
							& "'" & strSqlGroupName & "', " _
							& "'" & strSqlObjType & "', " _
							& "'" & strSqlNationality & "', " _
							& rsUnits.Fields("Fuel_Freight").Value & ", " _
							& CDbl(rsWayPoints.Fields("Way_X_Axis").Value) & ", " _
							& CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) & ", " _
							& CInt(iPlaneStartSpeed) & ",1);"
							ExecuteDBCommand(item, TempString, True)

							strWayTypeLead = "GATTACK"
							'
							If CS_Human_Recon_Supply_Flights = 1 And rsAirMission.Fields("AIonly").Value = 0 Then
								strCrewSkinsMark = "  OnlyAI" & " " & "0" & vbNewLine
								blnHumansOnboard = False
							Else
								strCrewSkinsMark = "  OnlyAI" & " " & "1" & vbNewLine
								blnHumansOnboard = True
							End If
							'
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value

						ElseIf strWayTypeLead = "PRPGNDA" And rsUnits.Fields("Fuel_Freight").Value = 0 And Not blnMalfunction Then
							blnPropaganda = True
							TempString = "INSERT INTO Supply_Drop_Orders" _
							& " (Mission_Name,Human_Flight,Transport_Flight,Transport_Type,Nationality,Supply_Holding,Drop_X,Drop_Y,Drop_ETA,Drop_Success)" _
							& " VALUES ('" & strSqlMissionName & ".mis" & "', " _
							& "0, " _
							& "'" & strSqlGroupName & "', " _
							& "'" & strSqlObjType & "', " _
							& "'" & strSqlNationality & "', " _
							& -1 * rsUnits.Fields("Transport_Capacity").Value & ", " _
							& CDbl(rsWayPoints.Fields("Way_X_Axis").Value) & ", " _
							& CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) & ", " _
							& CInt(iPlaneStartSpeed) & ",1);"
							ExecuteDBCommand(item, TempString, True)

							strWayTypeLead = "GATTACK"
							'
							If CS_Human_Recon_Supply_Flights = 1 And rsAirMission.Fields("AIonly").Value = 0 Then
								strCrewSkinsMark = "  OnlyAI" & " " & "0" & vbNewLine
								blnHumansOnboard = False
							Else
								strCrewSkinsMark = "  OnlyAI" & " " & "1" & vbNewLine
								blnHumansOnboard = True
							End If
							'
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value

						ElseIf strWayTypeLead = "ASSAULT" And Not blnMalfunction Then
							blnParatrooperAssault = True
							' The freight text is split on "|". The loop stops one element short,
							' so a list ending in "|" such as "A|B|" gives order rows for A and B
							' only, one per paratrooper unit.
							strFreight = strFreightParatroopers(item, rsUnits.Fields("Obj_Group_Name").Value)
							strFreightList = Split(strFreight, "|")
							For intFreight = 0 To strFreightList.Length - 2
								TempString = "INSERT INTO Paratrooper_Assault_Orders" _
								& " (Mission_Name,Human_Flight,Transport_Flight,Transport_Type,Nationality,Paratrooper_Unit,Drop_X,Drop_Y,Drop_ETA,Drop_Success)" _
								& " VALUES ('" & strSqlMissionName & ".mis" & "', " _
								& "0, " _
								& "'" & strSqlGroupName & "', " _
								& "'" & strSqlObjType & "', " _
								& "'" & strSqlNationality & "', '" _
								& Replace(strFreightList(intFreight), "'", "''") & "', " _
								& CDbl(rsWayPoints.Fields("Way_X_Axis").Value) & ", " _
								& CDbl(rsWayPoints.Fields("Way_Y_Axis").Value) & ", " _
								& CInt(iPlaneStartSpeed) & ",1);"
								ExecuteDBCommand(item, TempString, True)
							Next

							strWayTypeLead = "GATTACK"
							'
							If CS_Human_Recon_Supply_Flights = 1 And rsAirMission.Fields("AIonly").Value = 0 Then
								strCrewSkinsMark = "  OnlyAI" & " " & "0" & vbNewLine
								blnHumansOnboard = False
							Else
								strCrewSkinsMark = "  OnlyAI" & " " & "1" & vbNewLine
								blnHumansOnboard = True
							End If
							'
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value

						ElseIf strWayTypeLead = "SUPPLY" Then
							strWayTypeLead = "NORMFLY"
							strTargetLead = ""
							strCommandSuffix = ""
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value
						ElseIf strWayTypeLead = "GATTACK" Or strWayTypeLead = "ASSAULT" Then
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value
						End If

						' ESCORT is written as a NORMFLY that carries the escorted target and its
						' Tgt_Way. `bnlEscort` then changes how later LANDING rows and the
						' air-start decision are handled.
						If strWayTypeLead = "ESCORT" Then
							bnlEscort = True
							strWayTypeLead = "NORMFLY"
							strTargetLead = rsWayPoints.Fields("Target").Value
							strCommandSuffix = rsWayPoints.Fields("Tgt_Way").Value
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value
						End If

						' A "GLIDER_name" command builds the glider's own waypoint block with
						' ALTITUDE and SPEED placeholders. Those are filled in after the loop once
						' the air-start altitude is known. Clearing `blnMalfunction` means
						' `subMakeAbortingMission` is given False for glider tows.
						If Left(strWayTypeLead, 6) = "GLIDER" Then
							' craft the commands that launch the gliders but make no glider flight at this point
							blnGlider = True
							blnMalfunction = False
							strGliderName = strWayTypeLead.Replace("GLIDER_", "")
							strGliderMission = "[" & strGliderName & "_Way]" & vbNewLine _
							& "  NORMFLY " & strPad(lngX) & " " & strPad(lngY) & " ALTITUDE" & " SPEED" & " " _
							& rsUnits.Fields("Obj_Group_Name").Value & " 0 " & strSilence & vbNewLine
							' For this tow type, the glider copies the tow's waypoints collected
							' so far. `strWaypointsMec` ends with a newline, so `Split` leaves a
							' final empty element that stops the copy; an empty list gives a
							' single empty element and copies nothing. A GATTACK at the release
							' point is then added.
							If rsUnits.Fields("Obj_Type").Value = "G4M2E" Then
								' the glider follows the way points of its tow
								intLineIndex = 0
								strLines = Split(strWaypointsMec, vbNewLine)
								Do While Len(strLines(intLineIndex)) > 0
									strGliderMission = strGliderMission & strLines(intLineIndex) & vbNewLine
									intLineIndex = intLineIndex + 1
								Loop
								strGliderMission &= "  GATTACK " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " ALTITUDE" & " SPEED" & " " _
								& rsWayPoints.Fields("Target").Value & " 0 " & strSilence & vbNewLine
							End If
							' The tow's own command is rewritten to a target-less GATTACK at the
							' waypoint altitude.
							strWayTypeLead = "GATTACK"
							TransferAirbaseAltitude = rsWayPoints.Fields("Way_Alt").Value
							strTargetLead = ""
							strCommandSuffix = ""
						End If
						' write the command way point
						TempFormation = "  " & strWayTypeLead & " " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(TransferAirbaseAltitude) & " " & strPad(rsWayPoints.Fields("Way_Speed").Value) & " " & Trim(strTargetLead) & " " & Trim(strCommandSuffix) & strSilence & vbNewLine
						' With an empty target and suffix, the line has extra blanks before the
						' silence suffix; a run of three blanks before "&" is collapsed to one.
						TempFormation = Replace(TempFormation, "   &", " &")

					End If
					'
					If blnPastDepartureDelay Then
						TempSpawnstring = TempFormation
						blnPastDepartureDelay = False
					Else
						strWaypointsMec = strWaypointsMec & TempFormation
					End If
					' The previous waypoint is remembered for the next leg's distance and climb.
					' After the loop it holds the last waypoint.
					oldX = rsWayPoints.Fields("Way_X_Axis").Value
					oldY = rsWayPoints.Fields("Way_Y_Axis").Value
					oldZ = rsWayPoints.Fields("Way_Alt").Value
					rsWayPoints.MoveNext()
				Loop

				' And binds tighter than Or. The air-start spawn replaces the ground spawn for
				' escorts when CS_Air_Starts_For_Escorts is 1, and for glider tows when
				' CS_Glider_AirStart is 1 or the home base type is below intNormalBaseThreshold.
				If bnlEscort And CS_Air_Starts_For_Escorts = 1 Or blnGlider And CS_Glider_AirStart = 1 Or blnGlider And intHomeBaseType < intNormalBaseThreshold Then

					' Rewinds to the first waypoint so the glider spawn below can read its
					' coordinates.
					rsWayPoints.MoveFirst()

					' Escort and glider air starts use the same shared per-base counter, so they
					' stack 300 m apart with any earlier air starts from that base.
					TransferAirbaseName = strAirbaseName(item, strThisMissionMap, lngX, lngY, pernaltI)

					dblAirbaseAltitude = dblBaseAltitude(item, TransferAirbaseName)
					If Not hashAirbaseAirStart.ContainsKey(TransferAirbaseName) Then
						hashAirbaseAirStart(TransferAirbaseName) = 0
					End If
					hashAirbaseAirStart(TransferAirbaseName) += 1

					dblAirStartAltitude = dblAirbaseAltitude + ((hashAirbaseAirStart(TransferAirbaseName) - 1) * 300.0)

					If Not blnGlider Then
						' non-gliders start in the air over their home airbase
						TempSpawnstring = "  NORMFLY " & strPad(lngX) & " " & strPad(lngY) & " " & strPad(dblAirStartAltitude) & " " & strPad(300) & strSilence & vbNewLine
						TempSpawnstring = TempSpawnstring & "  " & "NORMFLY" & " " & strPad(lngX + 4000) & " " & strPad(lngY + 4000) & " " & strPad(dblAirStartAltitude) & " " & strPad(300) & strSilence & vbNewLine
					ElseIf blnGlider Then
						' A glider tow spawns over the first waypoint, at 300 for this type and
						' 200 for all others.
						If rsUnits.Fields("Obj_Type").Value = "G4M2E" Then
							TempSpawnstring = "  NORMFLY " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(dblAirStartAltitude) & " 300.00" & strSilence & vbNewLine
						Else
							TempSpawnstring = "  NORMFLY " & strPad(rsWayPoints.Fields("Way_X_Axis").Value) & " " & strPad(rsWayPoints.Fields("Way_Y_Axis").Value) & " " & strPad(dblAirStartAltitude) & " 200.00" & strSilence & vbNewLine
						End If
					End If

				End If

				' The placeholders are filled in. If no air start ran, `dblAirStartAltitude` is
				' still its Double default of 0.
				If blnGlider Then

					If rsUnits.Fields("Obj_Type").Value = "G4M2E" Then
						strGliderMission = strGliderMission.Replace("ALTITUDE SPEED", strPad(dblAirStartAltitude) & " " & strPad(300))
					Else
						strGliderMission = strGliderMission.Replace("ALTITUDE SPEED", strPad(dblAirStartAltitude) & " " & strPad(200))
					End If

				End If

				' Assembles the finished section: the "[group_Way]" header, then the spawn line,
				' then the remaining waypoints.
				strWaypointsMec = strWayHeader & TempSpawnstring & strWaypointsMec
				' The last waypoint is kept for the active-airbase registration here and for
				' `subMakeTopUp` at the end. With no waypoints these stay 0.
				lngCheckX = oldX
				lngCheckY = oldY
				subAddActiveAirbase(item, lngCheckX, lngCheckY, rsUnits.Fields("Obj_Nationality").Value, True)
			Else
				MessageBox("basMissionBuilder.subMakeAirMission: trying to read non-existent air waypoints!", MsgBoxStyle.Exclamation)
			End If
			rsWayPoints.Close()

			' Get the group details from the unit
			If Not rsAirMission.EOF Then

				' The crew flag is defaulted only when no recon, supply, propaganda or assault
				' branch has set it. AI-only missions, and AI control without the HSFX mod, get
				' OnlyAI 1.
				If rsAirMission.Fields("AIonly").Value = 1 And Len(strCrewSkinsMark) = 0 Then
					strCrewSkinsMark = "  OnlyAI 1" & vbNewLine
					blnHumansOnboard = True
				ElseIf rsUnits.Fields("Control").Value = "AI" And Len(strCrewSkinsMark) = 0 And CS_HSFX_Mod = 0 Then
					strCrewSkinsMark = "  OnlyAI 1" & vbNewLine
					blnHumansOnboard = True
				ElseIf Len(strCrewSkinsMark) = 0 Then
					strCrewSkinsMark = "  OnlyAI 0" & vbNewLine
					blnHumansOnboard = False
				End If

				TempFormation = "  " & rsUnits.Fields("Obj_Group_Name").Value & vbNewLine
				' `strWaitingWing` receives the group's name line, while `strWaitingWingList`
				' receives the group's bracketed section.
				strWaitingWing = strWaitingWing & TempFormation

				TempFormation = "[" & rsUnits.Fields("Obj_Group_Name").Value & "]" & vbNewLine
				strWaitingWingList = strWaitingWingList & TempFormation

				' planes that are not flight worthy
				strPlanesCrashOnstart = ""
				TempFormation = ""
				' The Planes line is written only when Strength is above 0. `intFlightworthy` may
				' return fewer than requested. For example, Strength 4 and a result of 3 give "1
				' requested aircraft malfunctioned." with a notice and the side counter raised by
				' 1.
				If rsAirMission.Fields("Strength").Value > 0 Then
					strPlanes = intFlightworthy(rsUnits.Fields("Quantity").Value, rsAirMission.Fields("Strength").Value, rsUnits.Fields("Obj_Nationality").Value)
					If CInt(strPlanes) <> rsAirMission.Fields("Strength").Value Then
						strPlanesCrashOnstart = CStr(rsAirMission.Fields("Strength").Value - CInt(strPlanes)) & " requested aircraft malfunctioned.\n"

						varAlignment = strAlignment(rsUnits.Fields("Obj_Nationality").Value)

						If varAlignment = "Allied" Then

							intMalfunctionedRed = intMalfunctionedRed + (rsAirMission.Fields("Strength").Value - CInt(strPlanes))

							subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Allied planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Allies").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " unexpectedly reduced to " & strPlanes & " aircraft due to equipment failure.")

						ElseIf varAlignment = "Axis" Then

							intMalfunctionedBlue = intMalfunctionedBlue + (rsAirMission.Fields("Strength").Value - CInt(strPlanes))

							subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, "Axis planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Axis").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " unexpectedly reduced to " & strPlanes & " aircraft due to equipment failure.")

						End If

					End If
					' Dynamic recon flights are capped at a single aircraft.
					If CInt(strPlanes) > 1 And blnDynamicRecon Then
						MessageBox("basMissionBuilder.subMakeAirMission: forcing RECON flight " & Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & " to send only 1 aircraft.", MsgBoxStyle.Information)
						strPlanes = "1"
					End If
					TempFormation = "  " & "Planes " & strPlanes & vbNewLine
				End If
				strWaitingWingList = strWaitingWingList & TempFormation

				' `And` binds before `Or`, so the crew line is written for dynamic recon flights
				' or for AI-only mission rows.
				If CS_Dynamic_Reconnaissance = 1 And blnDynamicRecon Or rsAirMission.Fields("AIonly").Value = 1 Then
					strWaitingWingList = strWaitingWingList & strCrewSkinsMark
				End If

				' The Parachute line is written only when the unit's Parachutes field is 0.
				If rsUnits.Fields("Parachutes").Value = 0 Then
					TempFormation = "  " & "Parachute 0" & vbNewLine
					strWaitingWingList = strWaitingWingList & TempFormation
				End If

				' Aircraft of an independent group that are not flying are parked. For example,
				' Quantity 6 and Strength 4 park 2.
				intPositionForHash = rsUnits.Fields("Quantity").Value - Min(rsUnits.Fields("Quantity").Value, rsAirMission.Fields("Strength").Value)
				If intPositionForHash > 0 And rsUnits.Fields("Transporting_Group").Value = "Independent" Then
					subParkAircraft(item, intPositionForHash, CInt(strPlanes))
				End If
				'
				If CS_Dynamic_Reconnaissance = 1 And blnDynamicRecon Then
					TempFormation = "  Skill 0" & vbNewLine
				ElseIf CS_Dynamic_Reconnaissance = 1 And blnSupplyMission Then
					TempFormation = "  Skill " & avoidance.Skill & vbNewLine
				Else
					TempFormation = "  Skill" & " " & rsUnits.Fields("Skill").Value & vbNewLine
				End If
				strWaitingWingList = strWaitingWingList & TempFormation
				'
				If CS_Use_Skins = 1 And rsUnits.Fields("Skin").Value <> "default" Then
					strNumberOn = ""
					For i = 0 To CInt(strPlanes) - 1
						TempFormation = "  " & "skin" & CStr(i) & " " & strDecodeQ(rsUnits.Fields("Skin").Value) & vbNewLine
						strWaitingWingList = strWaitingWingList & TempFormation
						If Left(rsUnits.Fields("Skin").Value, 1) = "$" Then
							strNumberOn = strNumberOn & "  numberOn" & CStr(i) & " " & "0" & vbNewLine
						End If
					Next i
					If Len(strNumberOn) > 0 Then
						strWaitingWingList = strWaitingWingList & strNumberOn
					End If
				End If
				'
				TempFormation = "  Class " & rsUnits.Fields("Mobile").Value & vbNewLine
				strWaitingWingList = strWaitingWingList & TempFormation

				' Fuel is the lower of the mission default and (side limit + 1) × 10. For example,
				' a limit of 4 caps a default of 100 at 50.
				If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
					lngMaxFuelKg = Math.Min(rsAirMission.Fields("Default_Fuel").Value, (CS_Flight_Fuel_Limit_Allied + 1) * 10)
				Else
					lngMaxFuelKg = Math.Min(rsAirMission.Fields("Default_Fuel").Value, (CS_Flight_Fuel_Limit_Axis + 1) * 10)
				End If
				TempFormation = "  " & "Fuel" & " " & CStr(lngMaxFuelKg) & vbNewLine
				strWaitingWingList = strWaitingWingList & TempFormation

				' recon, supply and paratrooper flights get their own loadouts
				If CS_Dynamic_Reconnaissance = 1 And blnDynamicRecon And rsUnits.Fields("Object_Class").Value = "PFI" Then
					strWeaponsLoad = "none"
					strLoadoutDefaultWingVerbose = "empty"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf CS_Dynamic_Reconnaissance = 1 And blnDynamicRecon Then
					strWeaponsLoad = "default"
					strLoadoutDefaultWingVerbose = "default"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf CS_Track_Fuel_Consumption = 1 And blnSupplyDrop And rsUnits.Fields("Object_Class").Value = "PFI" Then
					strWeaponsLoad = "none"
					strLoadoutDefaultWingVerbose = "empty"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf CS_Track_Fuel_Consumption = 1 And blnSupplyDrop Then
					getSupplyDropLoadout(item, rsUnits.Fields("Mobile").Value, strWeaponsLoad, strLoadoutDefaultWingVerbose)
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf blnPropaganda And rsUnits.Fields("Object_Class").Value = "PFI" Then
					strWeaponsLoad = "none"
					strLoadoutDefaultWingVerbose = "empty"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf blnPropaganda Then
					strWeaponsLoad = "default"
					strLoadoutDefaultWingVerbose = "default"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf blnParatrooperAssault Then
					getAssaultMissionLoadout(item, rsUnits.Fields("Mobile").Value, strWeaponsLoad, strLoadoutDefaultWingVerbose)
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				ElseIf rsAirMission.Fields("Default_Ord").Value <> "" And rsAirMission.Fields("Default_Ord").Value <> "undefined" Then
					strWeaponsLoad = rsAirMission.Fields("Default_Ord").Value
					strLoadoutDefaultWingVerbose = rsAirMission.Fields("Default_Ord_Verbose").Value
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				Else
					strWeaponsLoad = "default"
					strLoadoutDefaultWingVerbose = "default"
					TempFormation = "  weapons" & " " & strWeaponsLoad & vbNewLine
				End If
				'
				strWaitingWingList = strWaitingWingList & Replace(TempFormation, "DEFAULT", "default")
				'
				If intCurrentDelay > 0 Then
					TempFormation = "  " & "StartTime" & " " & CStr(intCurrentDelay) & vbNewLine
					strWaitingWingList = strWaitingWingList & TempFormation
				End If
				'
				' Deduct fuel usage from the airbase reserves if required
				If CS_Track_Fuel_Consumption = 1 Then
					' Fuel is treated as a percentage of Fuel_Capacity. For example, Fuel 50 and a
					' capacity of 400 deduct 200.
					intFuelKg = lngMaxFuelKg * CDbl(rsUnits.Fields("Fuel_Capacity").Value) / 100
					' If the airbase cannot supply the planes, fuel and weapons, every aircraft is
					' parked and the method exits before anything is appended. The whole flight is
					' therefore absent from the mission text and the name mapping.
					If Not isDecrementAirbaseReserves(item, rsUnits.Fields("Obj_Nationality").Value, CInt(strPlanes), intFuelKg, strWeaponsLoad, lngX, lngY, rsUnits.Fields("Transporting_Group").Value) Then

						subParkAircraft(item, rsUnits.Fields("Quantity").Value, 0)
						If rsUnits.Fields("Obj_Nationality").Value = "r" Then
							intFlightAbandonedRed = intFlightAbandonedRed + 1
						Else
							intFlightAbandonedBlue = intFlightAbandonedBlue + 1
						End If
						If strAlignment(rsUnits.Fields("Obj_Nationality").Value) = "Allied" Then
							subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, strAlignment(rsUnits.Fields("Obj_Nationality").Value) & " planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Allies").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " was cancelled due to insufficient fuel at airbase.")
						Else
							subCampaignNotice(item, strThisMissionMap, strThisMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, strAlignment(rsUnits.Fields("Obj_Nationality").Value) & " planned flight of " & rsUnits.Fields("Quantity").Value & " " & rsUnits.Fields("Verbose_Names_Axis").Value & " aircraft from " & rsUnits.Fields("Unit_Name").Value & " was cancelled due to insufficient fuel at airbase.")
						End If

						rsAirMission.Close()
						Exit Sub
					End If

				End If
				' The HSFX mod briefs every flight. Otherwise only human-controlled flights whose
				' crew flag is not OnlyAI 1 are briefed, and recon, supply and propaganda flights
				' get an extra limit line.
				blnBriefingAdded = False

				If CS_HSFX_Mod = 1 Then
					blnBriefingAdded = True
					strPhotoDrops = ""
				ElseIf blnDynamicRecon And CS_Human_Recon_Supply_Flights = 1 And Not blnHumansOnboard And rsUnits.Fields("Control").Value = "Human" Then
					blnBriefingAdded = True
					strPhotoDrops = "Max Photos: " & rsUnits.Fields("Recon_Capacity").Value & "\n"
				ElseIf blnSupplyDrop And CS_Human_Recon_Supply_Flights = 1 And Not blnHumansOnboard And rsUnits.Fields("Control").Value = "Human" Then
					blnBriefingAdded = True
					strPhotoDrops = "Max Supply Drops: 1\n"
				ElseIf blnPropaganda And Not blnHumansOnboard And rsUnits.Fields("Control").Value = "Human" Then
					blnBriefingAdded = True
					strPhotoDrops = "Max Propaganda Drops: 1\n"
				ElseIf rsUnits.Fields("Control").Value = "Human" And Not blnHumansOnboard Then
					blnBriefingAdded = True
					strPhotoDrops = ""
				End If

				' Then append the human briefing stuff
				If blnBriefingAdded Then
					' `intHumanFlights` counts every briefing attempt, including a non-aligned
					' unit that then only shows a message.
					intHumanFlights = intHumanFlights + 1
					strBriefing = toASCIIString(rsAirMission.Fields("Briefing").Value)

					If CS_Use_Skins = 1 Then
						strSkinDescription = "Skin: " & rsUnits.Fields("Skin").Value
						If Left(rsUnits.Fields("Skin").Value, 1) = "$" Then
							' The "\n" sequences are literal backslash-n text, because VB strings
							' have no escapes. They are kept as written in the briefing text.
							strSkinDescription = strSkinDescription & " (turn markings off)\n"
						Else
							strSkinDescription = strSkinDescription & " (turn markings on)\n"
						End If
					Else
						strSkinDescription = ""
					End If

					Select Case UCase(rsUnits.Fields("Obj_Nationality").Value)
						Case "R"
							TempFormation = Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & "\nAircraft: " & strPlanes & " x " & rsUnits.Fields("Verbose_Names_Allies").Value & "\n"
							TempFormation = TempFormation & strPlanesCrashOnstart
							TempFormation = TempFormation & strPhotoDrops
							TempFormation = TempFormation & "Maximum Altitude: " & CStr(intFlightAltitude) & " metres" & "\n"
							If blnDynamicRecon Then
								TempFormation &= "Photos: " & rsUnits.Fields("Recon_Capacity").Value & " maximum" & "\n"
							End If
							TempFormation = TempFormation & "Loadout: " & strLoadoutDefaultWingVerbose & "\n"
							TempFormation = TempFormation & strSkinDescription
							TempFormation = TempFormation & strBriefing & "\n\n"

							intHumanFlightsRed = intHumanFlightsRed + 1
							' Each briefing is appended to the side's properties text, separated
							' by "*****\n".
							strPropertiesRed = strPropertiesRed & "*****\n" & TempFormation

						Case "G"
							TempFormation = Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & "\nAircraft: " & strPlanes & " x " & rsUnits.Fields("Verbose_Names_Axis").Value & "\n"
							TempFormation = TempFormation & strPlanesCrashOnstart
							TempFormation = TempFormation & strPhotoDrops
							TempFormation = TempFormation & "Maximum Altitude: " & CStr(intFlightAltitude) & " metres" & "\n"
							If blnDynamicRecon Then
								TempFormation &= "Photos: " & rsUnits.Fields("Recon_Capacity").Value & " maximum" & "\n"
							End If
							TempFormation = TempFormation & "Loadout: " & strLoadoutDefaultWingVerbose & "\n"
							TempFormation = TempFormation & strSkinDescription
							TempFormation = TempFormation & strBriefing & "\n\n"

							intHumanFlightsBlue = intHumanFlightsBlue + 1
							strPropertiesBlue = strPropertiesBlue & "*****\n" & TempFormation

						Case Else
							MessageBox("basMissionBuilder.subMakeAirMission: trying to make briefing for non-aligned unit!", MsgBoxStyle.Exclamation)
					End Select
				End If
			Else
				MessageBox("basMissionBuilder.subMakeAirMission: trying to read non-existent air specs!", MsgBoxStyle.Exclamation)
			End If
			rsAirMission.Close()

			' Called after the waypoint section is complete and before it is appended to the wing
			' list, with the malfunction flag from the half-rate roll.
			subMakeAbortingMission(strWaypointsMec, blnMalfunction)

			strWaitingWingList = strWaitingWingList & strWaypointsMec

			' Do the Glider Flight and Mission
			If blnGlider Then
				' The glider group is looked up in the previous mission's data by the name taken
				' from the GLIDER command.
				TempString = "SELECT * FROM ObjMissionData WHERE Obj_Group_Name = '" & Replace(strGliderName, "'", "''") & "' AND Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "';"

				openDBRecordset(item, rsGlider, TempString)

				If Not rsGlider.EOF Then
					' The glider section always has one plane, skill 3, fuel 100 and default
					' weapons. It reuses the tow's crew flag and ends with the filled-in glider
					' waypoints.
					strWaitingWingList = strWaitingWingList & "[" & strGliderName & "]" & vbNewLine _
					& "  Planes 1" & vbNewLine _
					& strCrewSkinsMark _
					& "  Skill 3" & vbNewLine _
					& "  Class air." & rsGlider.Fields("Obj_Type").Value & vbNewLine _
					& "  Fuel 100" & vbNewLine _
					& "  weapons default" & vbNewLine _
					& strGliderMission
					strWaitingWing = strWaitingWing & "  " & strGliderName & vbNewLine
					' With MySQL and extended inserts, a value tuple ending in a comma is added to
					' `strSQLUNM`; otherwise one INSERT runs immediately.
					If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
						strSQLUNM &= "('" & Replace(strGliderName, "'", "''") & "', '" & Replace(strGliderName, "'", "''") & "', '" & strSqlNationality & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & strSqlMissionName & ".mis'" & "),"
					Else
						TempString = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(strGliderName, "'", "''") & "', '" & Replace(strGliderName, "'", "''") & "', '" & strSqlNationality & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & strSqlMissionName & ".mis')"
						ExecuteDBCommand(item, TempString, True)
					End If
				Else
					MessageBox("basMissionBuilder.subMakeAirMission: Cannot generate Glider Flight for " & strGliderName & ".", MsgBoxStyle.Exclamation)
				End If
				rsGlider.Close()
			End If

			' The group's own name mapping is recorded the same way as the glider's, with the unit
			' name and in-game name identical.
			If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
				strSQLUNM &= "('" & strSqlGroupName & "', '" & strSqlGroupName & "', '" & strSqlNationality & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & strSqlMissionName & ".mis'" & "),"
			Else
				TempString = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSqlGroupName & "', '" & strSqlGroupName & "', '" & strSqlNationality & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & strSqlMissionName & ".mis" & "')"
				ExecuteDBCommand(item, TempString, True)
			End If
			'
			strMissionWing = strMissionWing & strWaitingWing
			strMissionWingList = strMissionWingList & strWaitingWingList

			' top up the strength of the group if it is below normal
			If rsUnits.Fields("Quantity").Value < rsUnits.Fields("Normal_Group_Strength").Value Then subMakeTopUp(item, lngCheckX, lngCheckY)

		Catch e As Exception
			' Any exception ends this group's build with the error number and description shown.
			' Local text is lost unless the append above has already run.
			MessageBox("basMissionBuilder.subMakeAirMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		End Try

	End Sub

End Module
