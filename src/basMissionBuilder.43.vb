' Builds text for a mission file: waypoint and wing blocks for one driveable vehicle unit, and a
' coop [MODSLOT] section. subMakeDriveableVehicleMission reads the row rsUnits is currently
' positioned on, plus that unit's NewWaypoints and GroupMissionData rows for
' strThisMissionSequenceNumber. It appends its output to module-level accumulators
' (strMissionWing, strMissionWingList, strPropertiesRed/Blue, strSQLUNM) and bumps the human
' flight counters, so callers must position rsUnits first and read the accumulators after every
' unit is processed. strCoopModSlotSection is independent and returns its section text directly.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Module basMissionBuilder
	
	'This module contains only what is need to generate the mission file
	'Contains structure declarations and variables used in the mission generator
	Private Structure SE_UrbanTile
		Dim Tile_X As String
		Dim Tile_Y As String
		Dim Damage As Integer
	End Structure
	
	Private Structure SE_TargetSuburb
		Dim Type As String
		Dim City As String
		Dim Sector As String
		Dim Aggressor As String
	End Structure
	
	Public Structure SE_TaskForceMember
		Dim X As String
		Dim Y As String
		Dim Rank As String
		Dim TaskForce As String
	End Structure
	
	''' <summary>
	''' Appending "" turns Nothing into an empty string, then each single quote is doubled so the
	''' value can sit inside a quoted SQL literal, e.g. it's becomes it''s.
	''' </summary>
	Private Function strSQLText(ByVal value As Object) As String
		strSQLText = Replace(value & "", "'", "''")
	End Function
	
	''' <summary>
	''' The unit's callsign links three outputs: the waypoint header, the wing entry and the
	''' Unit_Name_Mapping row.
	''' </summary>
	Private Sub subMakeDriveableVehicleMission(ByVal item As Integer)
		
		Dim rsAny As New ADODB.Recordset
		Dim rsMission As New ADODB.Recordset
		Dim strWeapons As String
		Dim strSilence As String
		Dim strScriptsObjectives As String
		Dim strSQL As String
		Dim blnFirstTime As Boolean
		Dim strFlight As String
		Dim strWayType As String
		Dim strCallsign As String
		Dim strWaypoints As String
		Dim strWaypointHeader As String
		Dim strWing As String
		Dim strWingList As String
		Dim strBriefing As String
		Dim i As Double
		Dim intFuel As Integer
		
		Try
			strWing = ""
			strWingList = ""
			strWaypoints = ""
			strWaypointHeader = ""
			
			Call Randomize()
			strScriptsObjectives = ""
			
			' Only "R" (case-insensitive) selects the allied radio silence setting; every other
			' nationality falls to the axis one.
			If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
				strSilence = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Allied_Radio_Silence)
			Else
				strSilence = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Axis_Radio_Silence)
			End If
			
			' Ordering by Way_Nbr matters because the first row returned becomes the TAKEOFF
			' point.
			strSQL = "SELECT * FROM NewWaypoints WHERE Unit_Group = '" & strSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "' AND Mission_Nbr = '" & strSQLText(strThisMissionSequenceNumber) & "' ORDER BY Way_Nbr"
			
			openDBRecordset(item, rsAny, strSQL)
			
			If rsAny.EOF = False Then
				strCallsign = modUtilities.strGetFlightAlias(item, rsUnits.Fields("Obj_Nationality").Value)
				strWaypointHeader = "[" & strCallsign & "_Way]" & vbCrLf
				blnFirstTime = True
				Do While rsAny.EOF = False
					' Altitude is always written as 0 for these ground units.
					i = 0
					
					strFlight = CStr(22)
					
					' In VB True equals -1, so the first Case whose expression is True wins: the
					' first waypoint gets TAKEOFF and clears the flag (0 is False), and all later
					' ones get NORMFLY.
					Select Case -1
						Case blnFirstTime : strWayType = "TAKEOFF" : blnFirstTime = 0
						Case Else : strWayType = "NORMFLY"
							
					End Select
					
					strLine = "  " & strWayType & " " & modUtilities.strPad(rsAny.Fields("Way_X_Axis").Value) & " " & _
					  modUtilities.strPad(rsAny.Fields("Way_Y_Axis").Value) & " " & modUtilities.strPad((i)) & " " & _
					   strFlight & strSilence & vbCrLf
					
					strWaypoints &= strLine
					
					rsAny.MoveNext()
					
				Loop
				' The header is prepended only after the loop, because the loop builds just the
				' point lines.
				strWaypoints = strWaypointHeader & strWaypoints
			Else
				' With no waypoints strCallsign stays empty, so the wing and mapping output below
				' carry an empty name.
				basMess.MessageBox("basMissionBuilder.subMakeDriveableVehicleMission: trying to read non-existent air waypoints!", vbOKOnly + vbExclamation)
			End If
			
			rsAny.Close()
			
			'get type group mission data
			strSQL = "SELECT * FROM GroupMissionData WHERE Obj_Group = '" & strSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "' AND Mission_Nbr = '" & strSQLText(strThisMissionSequenceNumber) & "'"
			
			openDBRecordset(item, rsMission, strSQL)
			
			If rsMission.EOF = False Then
				
				strLine = "  " & strCallsign & vbCrLf
				strWing = strWing & strLine
				
				strLine = "[" & strCallsign & "]" & vbCrLf
				strWingList = strWingList & strLine
				
				strLine = "  Planes " & rsUnits.Fields("Quantity").Value & vbCrLf
				strWingList = strWingList & strLine
				
				strLine = "  Skill " & rsUnits.Fields("Skill").Value & vbCrLf
				strWingList = strWingList & strLine
				
				strLine = "  Class " & rsUnits.Fields("Mobile").Value & vbCrLf
				strWingList = strWingList & strLine
				
				' Fuel is rounded down to a quarter of capacity with a floor of 25, e.g. Fuel 60
				' of 100 gives Int(2.4)=2 and 50; Fuel 10 gives 0, raised to 25. A zero capacity
				' makes CInt overflow, which the Catch reports.
				intFuel = Math.Max(25, 25 * CInt(Int(4 * CDbl(rsUnits.Fields("Fuel").Value) / CDbl(rsUnits.Fields("Fuel_Capacity").Value))))
				strLine = "  Fuel " & CStr(intFuel) & vbCrLf
				strWingList = strWingList & strLine
				
				'get weapons loadout for each wing/flight
				strWeapons = "default"
				
				strLine = "  weapons " & strWeapons & vbCrLf
				strWingList = strWingList & Replace(strLine, "DEFAULT", "default")
				
				' Counted for any unit with mission data, whichever side; the per-side counters
				' below only increase for "R" or "G".
				intHumanFlights = intHumanFlights + 1
				
				strBriefing = toASCIIString(rsMission.Fields("Briefing").Value)
				Select Case UCase(rsUnits.Fields("Obj_Nationality").Value)
					Case "R"
						' "\n" here is the literal two-character sequence written into the
						' briefing text, not a line break.
						strLine = rsUnits.Fields("Unit_Name").Value & "\n" & _
						          "Flight Affiliation: " & modUtilities.Affiliation(item, strCallsign, "PTR", rsUnits.Fields("Obj_Nationality").Value) & "\n" & _
						          "Vehicle: " & rsUnits.Fields("Quantity").Value & " x " & rsUnits.Fields("Verbose_Names_Allies").Value & "\n"
						strLine &= (strBriefing & "\n\n")
						intHumanFlightsRed = intHumanFlightsRed + 1
						strPropertiesRed = strPropertiesRed & "*****\n" & strLine
					Case "G"
						strLine = rsUnits.Fields("Unit_Name").Value & "\n" & _
						          "Flight Affiliation: " & modUtilities.Affiliation(item, strCallsign, "PTR", rsUnits.Fields("Obj_Nationality").Value) & "\n" & _
						          "Vehicle: " & rsUnits.Fields("Quantity").Value & " x " & rsUnits.Fields("Verbose_Names_Axis").Value & "\n"
						strLine &= (strBriefing & "\n\n")
						intHumanFlightsBlue = intHumanFlightsBlue + 1
						strPropertiesBlue = strPropertiesBlue & "*****\n" & strLine
					Case Else
						basMess.MessageBox("basMissionBuilder.subMakeDriveableVehicleMission: trying to make briefing for non-aligned unit!", vbOKOnly + vbExclamation)
				End Select
				
			Else
				basMess.MessageBox("basMissionBuilder.subMakeDriveableVehicleMission: trying to read non-existent mission specs!", vbOKOnly + vbExclamation)
			End If
			
			rsMission.Close()
			
			' Waypoints follow the wing's own keys, so they are appended even when no mission data
			' was found.
			strWingList = strWingList & strWaypoints
			
			' With MySQL extended inserts the row tuple is only queued with a trailing comma in
			' strSQLUNM for a later batched INSERT; otherwise it is inserted at once.
			If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
				strSQLUNM = strSQLUNM & "('" & strSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strSQLText(strCallsign) & "', '" & _
				  strSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & _
				  strSQLText(strThisMissionName) & ".mis'),"
			Else
				strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & _
				  strSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strSQLText(strCallsign) & "', '" & _
				  strSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & _
				  strSQLText(strThisMissionName) & ".mis')"
				ExecuteDBCommand(item, strSQL, True)
			End If
			
			' Both accumulators keep growing across calls, one unit per call.
			strMissionWing = strMissionWing & strWing
			strMissionWingList = strMissionWingList & strWingList
			
		Catch ex As Exception
			basMess.MessageBox("basMissionBuilder.subMakeDriveableVehicleMission: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
			If rsMission.State > 0 Then rsMission.Close()
		End Try
		
	End Sub
	
	Private Function strCoopModSlotSection(ByVal item As Integer) As String
		'************************************************************************************
		'   Procedure Name: strCoopModSlotSection
		'   Description:    Creates Coop [MODSLOT] section of .mis file.
		'
		'   Parameters:     item - index to modCfg.User[] array for current user.
		'   Returns:          strCoopModSlotSection
		'************************************************************************************
		
		Dim rsAny As New ADODB.Recordset
		
		Try
			' Empty is returned when the table has no rows or an error occurs, letting callers
			' concatenate the result unconditionally.
			strCoopModSlotSection = ""
			
			Dim strSQL As String
			Dim strAlliedDirective As String
			Dim strAxisDirective As String
			
			strSQL = "SELECT * FROM Coop_Mod_Slot;"
			
			openDBRecordset(item, rsAny, strSQL)
			
			If rsAny.EOF Then
				rsAny.Close()
				Exit Function
			End If
			
			' Only the first row is read; a null directive falls back to the bare side letter.
			If rsAny.Fields("Allied_Directive").Value Is DBNull.Value Then
				strAlliedDirective = "R " & vbCrLf
			Else
				' Commas become spaces, e.g. "a, b" becomes "a  b" after trimming only the ends.
				strAlliedDirective = Replace(Trim(rsAny.Fields("Allied_Directive").Value), ",", " ") & vbCrLf
			End If
			
			If rsAny.Fields("Axis_Directive").Value Is DBNull.Value Then
				strAxisDirective = "G " & vbCrLf
			Else
				strAxisDirective = Replace(Trim(rsAny.Fields("Axis_Directive").Value), ",", " ") & vbCrLf
			End If
			
			rsAny.Close()
			
			strCoopModSlotSection = "[MODSLOT]" & vbCrLf & strAlliedDirective & strAxisDirective
			
		Catch ex As Exception
			basMess.MessageBox("basMissionBuilder.strCoopModSlotSection: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
		End Try
		
	End Function
	
End Module
