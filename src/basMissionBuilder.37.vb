' Builds pieces of a mission file for ground units and burning wreckage, keeping running state in
' module-level strings that callers later assemble. The ground-unit routine nudges each start
' point away from units sharing the same start and from recorded wreckage, then splits the
' quantity into several chiefs, each with its own road of waypoints. Wreckage placement fills
' strFuneralPyreLocations, which the start-point and proximity checks then parse. Unit-name rows
' go to the database at once or build up in strSQLUNM until subWriteUnitNameMapping flushes them,
' and subInitializeVariables resets that buffer and the other per-mission state.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Math

Partial Module basMissionBuilder
	
	''' <summary>
	''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
	''' becomes O''Neil; every statement in this module passes its text values through here.
	''' </summary>
	Private Function strSQLText(ByVal strValue As String) As String
		strSQLText = Replace(strValue, "'", "''")
	End Function
	
	Private Sub subInitiateSubordinateGroundMission(ByVal item As Integer, ByVal strSubordinateUnit As String, ByVal strNationality As String, ByVal strObjClass As String, ByVal strNumberName As String, ByVal intQuantity As Integer, ByVal strStart_X As String, ByVal strStart_Y As String, ByVal dblOrientation As Double, ByVal strMobile As String, ByVal intSkill As Integer, ByVal strLeaderWP As String, ByVal dblRange As Double)
		
		Dim strWP() As String
		Dim strElement() As String
		Dim strLeaderX As String
		Dim strLeaderY As String
		Dim strSQL As String
		Dim strAbort As String
		Dim strWP_New As String
		Dim strWP_Old As String
		Dim strLeaderAlt As String
		Dim intPossible As Integer
		Dim intQuantityLeft As Integer
		Dim intMaximumCombination As Integer
		Dim i As Integer
		Dim j As Integer
		Dim dblDeltaX As Double
		Dim dblDeltaY As Double
		Dim strChief As String
		Dim strLeaderWPString As String
		Dim strInitialX As String
		Dim strInitialY As String
		Dim strInitial As String
		Try
			
			'Extract the Leader Waypoints
			strLeaderWPString = strLeaderWP
			' Start points are keyed by their padded coordinates, so the first unit at a spot gets
			' order 0 and each later one gets 1, 2, 3 and so on, which spreads them apart in
			' subSetInitialWaypoint.
			strInitial = modUtilities.strPad(CDbl(strStart_X)) & "|" & modUtilities.strPad(CDbl(strStart_Y))
			If Not hashSurfaceStart.ContainsKey(strInitial) Then
				hashSurfaceStart.Item(strInitial) = 0
			Else
				hashSurfaceStart.Item(strInitial) += 1
			End If
			strInitialX = strStart_X
			strInitialY = strStart_Y
			subSetInitialWaypoint(hashSurfaceStart.Item(strInitial), strInitialX, strInitialY)
			
			'To prevent fuel being emptied too quickly on SCG missions with small fuel basins, the maximum number of
			'ground waypoints is reduced if bespoke fuel burn algorithms are used.  This reduced amount thus ensures
			'that the waypoints will be aligned with the top of the fuel basin exactly.
			If modCS.CS_Track_Fuel_Consumption = 1 Then
				If UCase(strNationality) = "R" Then
					modComplexGround.intMaxGMOWP = modCS.CS_CGM_Maximum_Waypoints_Allied
				Else
					modComplexGround.intMaxGMOWP = modCS.CS_CGM_Maximum_Waypoints_Axis
				End If
				' Runs only when fuel tracking is on, after the side-specific waypoint cap has
				' been set, so the truncation works with that side's limit.
				Call modComplexGround.subTruncateWaypointsByRange(strLeaderWPString, dblRange)
			End If
			
			'Maximum combination of vehicles to be stored in one group
			intMaximumCombination = getMaximumCombination(strObjClass, strMobile)
			intQuantityLeft = intQuantity
			
			'Allocate quantity of units between chiefs
			Do While intQuantityLeft > 0
				strLeaderX = strInitialX
				strLeaderY = strInitialY
				' intChief is shared across the whole mission, so each chief name such as 5_Chief
				' is unique and the counter must be reset only at mission start.
				strAbort = CStr(intChief) & "_Chief"
				intChief = intChief + 1
				intPossible = modUtilities.Min(intMaximumCombination, intQuantityLeft)
				strChief = "  " & strAbort & " " & getCombinedMobileForm(intPossible, strObjClass, strMobile) & " " & modUtilities.intNationality(strNationality) & vbCrLf
				strWP_Old = "" 'Store the leaders waypoints
				' The dispersed leader start is compared with the first waypoint below, and that
				' difference is later added to the final waypoint.
				Call subDisperseUnit(strLeaderX, strLeaderY, "0", 0, strObjClass)
				
				' The two leading spaces of each waypoint line give empty fields, so X and Y sit
				' at indices 2 and 3 and the fields after them hold the rest of the waypoint.
				strWP = strLeaderWPString.Split(ControlChars.Cr)
				strElement = strWP(0).Split(" "c)
				dblDeltaX = CDbl(strLeaderX) - CDbl(strElement(2))
				dblDeltaY = CDbl(strLeaderY) - CDbl(strElement(3))
				strLeaderAlt = strElement(4) 'Needed to eliminate leader altitude error
				strWP_New = "  " & modUtilities.strPad(CDbl(strLeaderX)) & " " & modUtilities.strPad(CDbl(strLeaderY)) & " " & strElement(4) & " " & strElement(5) & " " & strElement(6) & " " & strNumberName & vbCrLf
				strWP_Old = strWP_New
		
				' Stops one short of the upper bound because the text after the last carriage
				' return is not a waypoint.
				For j = 1 To strWP.GetUpperBound(0) - 1
					strElement = strWP(j).Split(" "c)
					strLeaderX = strElement(2)
					strLeaderY = strElement(3)
					Call subDisperseUnit(strLeaderX, strLeaderY, "0", 0, strObjClass)
					' Only the final waypoint receives the start offset, so the unit ends
					' displaced from the leader by the same amount it started displaced.
					If j = strWP.GetUpperBound(0) - 1 Then
						'Add the offset for the unit sited on the airfield
						strLeaderX = modUtilities.strPad(CDbl(strLeaderX) + dblDeltaX)
						strLeaderY = modUtilities.strPad(CDbl(strLeaderY) + dblDeltaY)
					End If
					strWP_New = "  " & strLeaderX & " " & strLeaderY
					For i = 4 To strElement.GetUpperBound(0) - 1
						strWP_New = strWP_New & " " & strElement(i)
					Next i
					' Inner waypoints with extra fields get the unit's number name, the final
					' waypoint gets 120.00 appended, and short inner lines repeat field 4.
					If j < strWP.GetUpperBound(0) - 1 And strElement.GetUpperBound(0) > 4 Then
						strWP_New = strWP_New & " " & strNumberName & vbCrLf
					ElseIf j >= strWP.GetUpperBound(0) - 1 Then
						strWP_New = strWP_New & " 120.00" & vbCrLf
					Else
						strWP_New = strWP_New & " " & strElement(4) & vbCrLf
					End If
					strWP_Old = strWP_Old & strWP_New
				Next j
				
				'Remove duplicate waypoints
				Call modComplexGround.strRemoveDuplicateWP(strWP_Old)
				
				'Connect way
				Call modComplexGround.subConnectCGWay(strWP_Old)
				strMissionChiefs = strMissionChiefs & strChief
				' Each chief's road is written under its own section header built from the same
				' name as the chief entry.
				strMissionChiefList = strMissionChiefList & "[" & strAbort & "_Road]" & vbCrLf & strWP_Old
				
				'Add the unit name to the Unit_Name_Mapping table
				If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
					strSQLUNM = strSQLUNM & "('" & strSQLText(strSubordinateUnit) & "', '" & strSQLText(strAbort) & "', '" & strSQLText(strNationality) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(strThisMissionName) & ".mis'),"
				Else
					strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSQLText(strSubordinateUnit) & "', '" & strSQLText(strAbort) & "', '" & strSQLText(strNationality) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(strThisMissionName) & ".mis')"
					'Call Update Database writes to the database
					Call modDB.ExecuteDBCommand(item, strSQL, True)
				End If
				
				' Subtracting the amount just assigned ends the loop once every vehicle has a
				' chief; a quantity of zero or less creates no chiefs.
				intQuantityLeft = intQuantityLeft - intPossible
			Loop 
			' The orientation is written back to the previous mission's record for this group, not
			' to the mission being built.
			strSQL = "UPDATE ObjMissionData SET Start_Orientation = " & dblOrientation & " WHERE Obj_Group_Name = '" & strSQLText(strSubordinateUnit) & "' AND Mission_Name = '" & strSQLText(strLastMissionName) & "'"
			Call modDB.ExecuteDBCommand(item, strSQL, True)
			
		Catch excError As Exception
			
			MessageBox("basMissionBuilder.subInitiateSubordinateGroundMission: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Sub
	
	Private Sub subGenerateFuneralPyres(ByVal item As Integer)
		
		Dim rsFuneralPyre As New Recordset
		Dim dblRisk As Double
		Dim strEvent As String
		Dim strSQL As String
		Try
			
			Randomize()
			' Selects destroyed objects from the previous mission, excluding damaged or captured
			' events and groups whose names start with INF_, along with their class and
			' orientation.
			strSQL = "SELECT ActionData.X_Axis As X, ActionData.Y_Axis AS Y, ActionData.Event AS Event, ObjMissionData.Start_Orientation As Z, Object_Specifications.Object_Class As Role FROM ActionData, ObjMissionData, Object_Specifications WHERE ActionData.Mission = '" & strSQLText(strLastMissionName) & "' AND ActionData.Mission = ObjMissionData.Mission_Name AND ActionData.Obj1Group = ObjMissionData.Obj_Group_Name AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND INSTR(ActionData.Event,'damaged')=0 AND INSTR(ActionData.Event,'captured')=0 AND ActionData.Obj1Group NOT LIKE 'INF_%';"
            Call modDB.openDBRecordset(item, rsFuneralPyre, strSQL)
			With rsFuneralPyre
				Do Until ((.EOF))
					' Scaling by mission length lowers the chance per object; with length 2 and a
					' rate of 50, dblRisk falls in 0 to 200, so about a quarter of the rows pass.
					dblRisk = 100 * Rnd() * modCS.CS_Mission_Length
					If dblRisk <= modCS.CS_Wreckage_Rate Then
						strEvent = CStr(.Fields("Event").Value)
						' The first letter of the object class picks the wreck type: P gives a
						' shot-down or demolished aircraft, S a sunk ship, and any other class
						' except VRI a ground wreck, each gated by its own setting.
						If Left$(CStr(.Fields("Role").Value), 1) = "P" And strEvent <> "demolished by" And modCS.CS_Burning_Wreckage_Air = 1 Then 
							'Burning wreckage for aircraft destroyed in air
							Call subPlaceInfObject(item, "SHOTDOWN", "P", CStr(.Fields("X").Value), CStr(.Fields("Y").Value), strPad(CDbl(.Fields("Z").Value)), "0", 0, 0)
						ElseIf Left$(CStr(.Fields("Role").Value), 1) = "P" And strEvent = "demolished by" And modCS.CS_Burning_Wreckage_Air = 1 Then 
							Call subPlaceInfObject(item, "DEMOLISHED", "P", CStr(.Fields("X").Value), CStr(.Fields("Y").Value), strPad(CDbl(.Fields("Z").Value)), "0", 0, 0)
						ElseIf Left$(CStr(.Fields("Role").Value), 1) = "S" And modCS.CS_Burning_Wreckage_Sea = 1 Then 
							Call subPlaceInfObject(item, "SUNK", "S", CStr(.Fields("X").Value), CStr(.Fields("Y").Value), strPad(CDbl(.Fields("Z").Value)), "0", 0, 0)
						ElseIf modCS.CS_Burning_Wreckage_Ground = 1 And .Fields("Role").Value <> "VRI" Then 
							'Burning wreckage for GV/fuel/equipment wagons destroyed by air
							Call subPlaceInfObject(item, "DESTROYED", Left$(CStr(.Fields("Role").Value), 1), CStr(.Fields("X").Value), CStr(.Fields("Y").Value), strPad(CDbl(.Fields("Z").Value)), "0", 0, 0)
						End If
					End If
					.MoveNext()
				Loop 
				' The closing separator marks the end of the list; the parsers in
				' subSetInitialWaypoint and isNearPyre skip the last split element because of it.
				strFuneralPyreLocations = strFuneralPyreLocations & "|"
				.Close()
			End With
		Catch excError As Exception
			
			MessageBox("basMissionBuilder.subGenerateFuneralPyres: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			' Closes the recordset only if it was opened, so an error raised before opening does
			' not cause a second failure.
			If rsFuneralPyre.State > 0 Then rsFuneralPyre.Close()
			
		End Try
	End Sub
	
	Private Function strRadioSilence(ByVal intAircraftSilence As Integer, ByVal intNationSilence As Integer) As String
		Try
			' An aircraft-level setting of 1 forces silence whatever the nation setting is;
			' otherwise only a nation setting of 1 gives &1 and any other value gives &0.
			If intAircraftSilence = 1 Then
				strRadioSilence = " &1"
				Exit Function
			Else
				Select Case intNationSilence
					Case 1
						strRadioSilence = " &1"
					Case 0
						strRadioSilence = " &0"
					Case Else
						strRadioSilence = " &0"
				End Select
			End If
		Catch excError As Exception
			
			MessageBox("basMissionBuilder.strRadioSilence: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Function
	
	Private Sub subInitializeVariables()
		
		'Set variables to "" at start of mission
		strActiveAirbases = ""
		strAlliedVisibility = ""
		strAlliedCloudBase = ""
		strAxisVisibility = ""
		strAxisCloudBase = ""
		strGroundTargets = ""
		strProperties = ""
		strPropertiesBlue = ""
		strTargetsBlue = ""
		strPropertiesRed = ""
		strTargetsRed = ""
		strLastMissionName = ""
		strThisMissionName = ""
		strThisMissionSeason = ""
		strThisMissionSequenceNumber = ""
		strMission = ""
		strMissionMain = ""
		strMissionBridge = ""
		strMissionBuildings = ""
		strMissionCamera = ""
		strMissionChiefs = ""
		strMissionChiefList = ""
		strMissionFrontMarkers = ""
		strMissionCoopModSlot = ""
		strMissionHouse = ""
		strMissionStationary = ""
		strMissionTarget = ""
		strMissionWing = ""
		strMissionWingList = ""
		intChief = 0
		intHumanFlights = 0
		intHumanFlightsRed = 0
		intOverrunFlightsRed = 0
		intHumanFlightsBlue = 0
		intOverrunFlightsBlue = 0
		intFlightAbandonedRed = 0
		intFlightAbandonedBlue = 0
		intMalfunctionedRed = 0
		intMalfunctionedBlue = 0
		intStatic = 0
		hashCampaignNotices.Clear()
		' The buffer starts as the bare INSERT header; subWriteUnitNameMapping flushes only when
		' its length exceeds this header.
		strSQLUNM = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES "
	End Sub
	
	Private Sub subSetInitialWaypoint(ByRef intPeckingOrder As Integer, ByRef strInitialX As String, ByRef strInitialY As String)
		
		Dim strFuneralPyre() As String
		Dim strThisPyreX As String
		Dim strThisPyreY As String
		Dim intC As Integer
		Dim dblResX As Double
		Dim dblResY As Double
		Dim dblK As Double
		Dim strPeckingOrder As String
		Dim dblSpacing As Double
		
		Try
			
			Randomize()
			' Reads the class of the current rsUnits record, so that recordset must be positioned
			' on the unit being placed before this is called.
			strPeckingOrder = UCase(Left(CStr(rsUnits.Fields("Object_Class").Value), 1))
			Select Case strPeckingOrder
				Case "P", "R"
					dblSpacing = 120
				Case "S"
					' Ships are spread ten times wider than other classes.
					dblSpacing = 1200
				Case Else
					dblSpacing = 120
			End Select
			If intPeckingOrder = 0 Then
				dblResX = 0
				dblResY = 0
			Else
				' Units sit on rings of four, with the radius growing by one spacing every four
				' units; for order 1 at spacing 120 the radius is 120 and the angle is pi/2 - pi/2
				' = 0, giving offset (0, 120), and order 2 gives angle 5pi/4, about (-84.85,
				' -84.85).
				dblK = (Floor(intPeckingOrder / 4) + 1) * dblSpacing
				dblResX = dblK * Sin(2 * PI * (intPeckingOrder Mod 4) / 4 + ((-1) ^ intPeckingOrder) * PI / (2 * intPeckingOrder))
				dblResY = dblK * Cos(2 * PI * (intPeckingOrder Mod 4) / 4 + ((-1) ^ intPeckingOrder) * PI / (2 * intPeckingOrder))
			End If
			strInitialX = modUtilities.strPad(CDbl(strInitialX) + dblResX)
			strInitialY = modUtilities.strPad(CDbl(strInitialY) + dblResY)
			'Move the initial location away from funeral pyres
			strFuneralPyre = Split(Mid(strFuneralPyreLocations, 2), "|")
			For intC = 0 To strFuneralPyre.Length - 2
				strThisPyreX = Left(strFuneralPyre(intC), InStr(strFuneralPyre(intC), "'") - 1)
				strThisPyreY = Mid(strFuneralPyre(intC), InStr(strFuneralPyre(intC), "'") + 1)
				' For each wreck closer than 25 units the order goes up, and both coordinates move
				' by between one fifth and two fifths of the current ring radius; because the
				' order is ByRef, the caller sees the increase.
				If modUtilities.dblGetDistance(strInitialX, strInitialY, strThisPyreX, strThisPyreY) < 25 Then
					intPeckingOrder = intPeckingOrder + 1
					dblK = (Floor(intPeckingOrder / 4) + 1) * dblSpacing
					strInitialX = modUtilities.strPad(CDbl(strInitialX) + (1 + Rnd()) * dblK / 5)
					strInitialY = modUtilities.strPad(CDbl(strInitialY) + (1 + Rnd()) * dblK / 5)
				End If
			Next intC
			
		Catch excError As Exception
			
			MessageBox("modUtilities.subSetInitialWaypoint: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Sub
	
	
	Private Sub subGetrsArmyControl(ByVal item As Integer)
		
		Dim strSQL As String
        Try
            ' Loads the previous mission's units of class T*, A* or VMI that still have vehicles,
            ' limited to the current map and matching theatre, into the shared rsArmyControl.
            strSQL = "SELECT Obj_Group_Name, Start_X_Axis, Start_Y_Axis, Obj_Nationality As Nationality FROM ObjMissionData, Object_Specifications, MissionData WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND ObjMissionData.Mission_Name = '" & strSQLText(strLastMissionName) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity > 0 AND MissionData.Map = '" & strSQLText(strThisMissionMap) & "' AND MissionData.Theatre = ObjMissionData.Theatre AND (Object_Specifications.Object_Class LIKE 'T%' OR Object_Specifications.Object_Class LIKE 'A%' OR Object_Specifications.Object_Class = 'VMI')"
            Call modDB.openDBRecordset(item, rsArmyControl, strSQL)
        Catch excError As Exception
            MessageBox("subMissionBuilder.subGetrsArmy_Control: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub
	
	Private Sub subClosersArmyControl()
		' Assumes subGetrsArmyControl opened the recordset; there is no state check here.
		rsArmyControl.Close()
	End Sub
	
	Private Sub subWriteUnitNameMapping(ByVal item As Integer)
		
        Try
            'Update the Unit_Name_Mapping table
            Dim strSQL As String
            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES "
            ' Drops the trailing comma left by the last tuple, and sends nothing when no rows were
            ' added since the last reset.
            If Len(strSQLUNM) > Len(strSQL) Then Call modDB.ExecuteDBCommand(item, Left$(strSQLUNM, Len(strSQLUNM) - 1), True)
            ' Resets the buffer to the bare header so the next batch starts empty.
            strSQLUNM = strSQL

        Catch excError As Exception
            MessageBox("subMissionBuilder.subWriteUnitNameMapping: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub
	
	Private Function strDisperseWaypoints(ByVal strWPList As String, ByVal intMember As Integer, ByVal strUnitClass As String) As String
		
		Dim i As Integer
		Dim strEachWP As String
        Dim strElement() As String
		Dim strSplitWPList() As String
		Dim strNewX As String
		Dim strThisX As String
		Dim strNewY As String
		Dim strThisY As String
		Try
			
			strThisX = "0"
			strThisY = "0"
			' One offset is worked out from the origin for this member and then added to the
			' waypoints below, so all shifted points move by the same vector.
			Call subDisperseUnit(strThisX, strThisY, "0", intMember, strUnitClass)
			
			strDisperseWaypoints = ""
			' Ships have every waypoint shifted; other classes have only the first and last
			' waypoints shifted, and their inner route stays shared.
			If UCase(Left(strUnitClass, 1)) = "S" Then
				strSplitWPList = Split(strWPList, vbCrLf)
				For i = strSplitWPList.GetLowerBound(0) To strSplitWPList.GetUpperBound(0) - 1
					' Turning the leading double space into a single one leaves one empty field,
					' so X and Y sit at indices 1 and 2 here.
					strElement = Split(Replace(strSplitWPList(i), "  ", " "), " ")
					strNewX = strPad(CDbl(strElement(1)) + CDbl(strThisX))
					strNewY = strPad(CDbl(strElement(2)) + CDbl(strThisY))
					strEachWP = "  " & strNewX & " " & strNewY & " " & strElement(3)
					If strElement.GetUpperBound(0) > 3 Then strEachWP = strEachWP & " " & strElement(4) & " " & strElement(5) & " " & strElement(6)
					strDisperseWaypoints = strDisperseWaypoints & strEachWP & vbCrLf
				Next i
			Else
				strSplitWPList = Split(strWPList, vbCrLf)
				' The upper bound is excluded because the text after the final line break is
				' empty.
				For i = strSplitWPList.GetLowerBound(0) To strSplitWPList.GetUpperBound(0) - 1
					If i = 0 Or i = strSplitWPList.GetUpperBound(0) - 1 Then
						strElement = Split(Replace(strSplitWPList(i), "  ", " "), " ")
						strNewX = strPad(CDbl(strElement(1)) + CDbl(strThisX))
						strNewY = strPad(CDbl(strElement(2)) + CDbl(strThisY))
						strEachWP = "  " & strNewX & " " & strNewY & " " & strElement(3)
						If strElement.GetUpperBound(0) > 3 Then strEachWP = strEachWP & " " & strElement(4) & " " & strElement(5) & " " & strElement(6)
						strDisperseWaypoints = strDisperseWaypoints & strEachWP & vbCrLf
					Else
						strDisperseWaypoints = strDisperseWaypoints & strSplitWPList(i) & vbCrLf
					End If
				Next i
			End If
			
		Catch excError As Exception
			
			MessageBox("subMissionBuilder.strDisperseWaypoints: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Function
	
	
	
	Private Function isNearPyre(ByVal strX As String, ByVal strY As String) As Boolean
		
		Dim i As Integer
        Dim strElement() As String
        Dim strPyre() As String
		Try
			
			' Index 0 is the empty text before the leading separator and the last index is the
			' text after the closing one, so both are skipped.
			strPyre = Split(strFuneralPyreLocations, "|")
			For i = strPyre.GetLowerBound(0) + 1 To strPyre.GetUpperBound(0) - 1
				strElement = Split(strPyre(i), "'")
				' Uses a 20-unit radius and returns on the first wreck found within it.
				If modUtilities.dblGetDistance(strX, strY, strElement(0), strElement(1)) < 20 Then
					isNearPyre = True
					Exit Function
				End If
			Next i
			isNearPyre = False
		Catch excError As Exception
			
			MessageBox("basMissionBuilder.isNearPyre: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Function
End Module
