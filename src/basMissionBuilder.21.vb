' Runs the post-mission bookkeeping: it ages plane refit timers, decays reconnaissance values,
' repairs industrial installations once enough time has passed, and carries ship repairs forward,
' all for the last mission and map held in module-level variables. The updates are sent back
' through modDB one row at a time. Two helper predicates decide whether the unit on the current
' row of the module-level rsUnits recordset, alone or through its task force, counts as active for
' the mission being built. The module-level mission name, map and sequence number, and the
' positioned rsUnits row, must be set before any of these are called.
Option Strict Off
Option Explicit On
Partial Module basMissionBuilder
	
	'UPGRADE_NOTE: strLastMissionName ist nun auf Modulebene deklariert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	
	'UPGRADE_NOTE: strThisMissionMap ist nun auf Modulebene deklariert. Klicken Sie hier für weitere Informationse: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	
	'UPGRADE_NOTE: strThisMissionSequenceNumber ist nun auf Modulebene deklariert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	
	Private Sub subUpdateReconRefitAndRepair(ByVal item As Integer)
		
		' Makes three passes in a fixed order: object refit and recon, then installations, then
		' ships. If any pass throws, the Catch ends the whole routine, so the passes after it do
		' not run for that call.
		Dim rsTempDB As New ADODB.Recordset
		Dim rsTempDB2 As New ADODB.Recordset
		Dim rsTempDB3 As New ADODB.Recordset
		Dim sngTotalDamage As Double
		Dim sngHull1Damage As Double
		Dim sngHull2Damage As Double
		Dim sngHull3Damage As Double
		Dim sngGunsDamage As Double
		Dim sngTentativeTotalDamage As Double
		Dim sngTentativeHull1Damage As Double
		Dim sngTentativeHull2Damage As Double
		Dim sngTentativeHull3Damage As Double
		Dim sngTentativeGunsDamage As Double
		Dim intTentativeValue As Integer
		Dim intHoursDirect As Integer
		Dim intIndustryRepairDays As Double
		Dim sngTentativeFuelLevel As Double
		Dim intObjects As Integer
		Dim intReconPercent As Integer
		Dim strSQL As String
		Dim strLocation As String
		Dim strControlled As String
		Dim strCapacity As String
		Dim intPP As Integer
		Dim strEventDate As String
		Dim strStatus As String
		Dim intRecon As Integer
		Dim strShipUnit As String
		Dim strShipNation As String
		Try
			
			' Joins each object group of the last mission to its specification and to the
			' mission's map row, which gives the Object_Class needed below. Infantry is left out.
			strSQL = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND ObjMissionData.Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND MissionData.Map = '" & modDB.strSQLquote(strThisMissionMap) & "' AND Object_Specifications.Object_Class <> 'INF'"
			modDB.openDBRecordset(item, rsTempDB, strSQL)
			
			' One counter is shared by the first two loops, so the every-20 screen refresh keeps
			' its rhythm across both.
			intObjects = 0
			While Not rsTempDB.EOF
				
				' For planes, Penalty is tested against Refueling before Refueling is reduced.
				' With Refueling 0 and Penalty 3, Penalty is sent as 3 - 1, passed through
				' modUtilities.Max with 0. With Refueling 5 and a mission length of 2, Refueling
				' becomes 3 and Penalty stays the same.
				If CS_Plane_Refit_Delays = 1 And Left(rsTempDB.Fields("Object_Class").Value, 1) = "P" Then
					
					If rsTempDB.Fields("Refueling").Value = 0 Then
						intTentativeValue = modUtilities.Max(0, (rsTempDB.Fields("Penalty").Value - 1))
					Else
						intTentativeValue = rsTempDB.Fields("Penalty").Value
					End If
					intHoursDirect = modUtilities.Max(0, (rsTempDB.Fields("Refueling").Value - CS_Mission_Length))
					' The update is keyed only on mission and group name, so every row sharing
					' that group name in the mission gets the same values.
					strSQL = "UPDATE ObjMissionData SET Refueling = " & intHoursDirect & ", Penalty = " & intTentativeValue & " WHERE " & "Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND " & "Obj_Group_Name = '" & modDB.strSQLquote(rsTempDB.Fields("Obj_Group_Name").Value & "") & "'"
					
					modDB.ExecuteDBCommand(item, strSQL, True)
					
				End If
				
				If CS_Dynamic_Reconnaissance = 1 Then
					' Recon drops by the class-specific decay rate. System.Math.Max in the SQL
					' keeps the stored value at 0 or above even if the subtraction goes negative.
					intReconPercent = modUtilities.Max(0, rsTempDB.Fields("Recon_Percent").Value - modUtilities.intReconDecayRateByClass(rsTempDB.Fields("Object_Class").Value))
					strSQL = "UPDATE ObjMissionData SET Recon_Percent = " & System.Math.Max(0, intReconPercent) & " WHERE " & "Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND " & "Obj_Group_Name = '" & modDB.strSQLquote(rsTempDB.Fields("Obj_Group_Name").Value & "") & "'"
					
					modDB.ExecuteDBCommand(item, strSQL, True)
				End If
				
				rsTempDB.MoveNext()
				intObjects = intObjects + 1
				' The refresh fires only when the count is a multiple of 20. For 40, 20 *
				' Floor(40/20) = 40 matches; for 41, the result 40 does not.
				If (20 * CInt(Math.Floor(intObjects / 20))) = intObjects Then frmMain.Refresh()
			End While 
			rsTempDB.Close()
			' do installations refit
			
			If modCfg.User(item).DatabaseProvider = "mysql" Then
				' Only installations with a non-empty Event_Date are read. MySQL spells the length
				' function LENGTH, while other providers use LEN.
				strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & modDB.strSQLquote(strThisMissionMap) & "' AND LENGTH(Event_Date)>0 ORDER BY Location;"
			Else
				strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & modDB.strSQLquote(strThisMissionMap) & "' AND LEN(Event_Date)>0 ORDER BY Location;"
			End If
			modDB.openDBRecordset(item, rsTempDB2, strSQL)
			While Not rsTempDB2.EOF
				
				strLocation = rsTempDB2.Fields("Location").Value
				strControlled = rsTempDB2.Fields("Controlled").Value
				strCapacity = rsTempDB2.Fields("Capacity").Value
				intPP = rsTempDB2.Fields("Production_Points").Value
				strEventDate = rsTempDB2.Fields("Event_Date").Value
				strStatus = rsTempDB2.Fields("Status").Value
				intRecon = rsTempDB2.Fields("Recon").Value
				' Installations use the decay rate for class "I". When dynamic recon is off, their
				' recon is reset to 100 instead.
				If CS_Dynamic_Reconnaissance = 1 Then
					intReconPercent = modUtilities.Max(0, intRecon - modUtilities.intReconDecayRateByClass("I"))
				Else
					intReconPercent = 100
				End If
				
				If strStatus = "Destroyed" Then
					' Despite its name, this variable holds hours: the gap between the destruction
					' event and the current mission sequence, less one mission length. For
					' example, an event 30 hours earlier with a mission length of 6 gives 24.
					intIndustryRepairDays = DateDiff(Microsoft.VisualBasic.DateInterval.Hour, modUtilities.SN2DT((strEventDate)), modUtilities.SN2DT((strThisMissionSequenceNumber)), vbSunday, vbFirstJan1) - CS_Mission_Length
					' Once the repair time is reached, the site becomes Operational. Non-fuel
					' sites also lose their stored capacity.
					If intIndustryRepairDays >= CS_Industrial_Repair_Time Then
						strStatus = "Operational"
						If rsTempDB2.Fields("Installation_Type").Value <> "Fuel" Then
							strCapacity = "Empty"
						End If
						' Clearing Event_Date removes the installation from this query's result
						' set in later runs.
						strEventDate = ""
					End If
				End If
				
				' Every column is written back, including the Controlled and Production_Points
				' values that were read unchanged, so the row ends up matching the values computed
				' above.
				strSQL = "UPDATE Industrial_Installations SET " & "Controlled = '" & modDB.strSQLquote(strControlled) & "', " & "Capacity = '" & modDB.strSQLquote(strCapacity) & "', " & "Status = '" & modDB.strSQLquote(strStatus) & "', " & "Recon = " & intReconPercent & ", " & "Production_Points = " & intPP & ", " & "Event_Date = '" & modDB.strSQLquote(strEventDate) & "' " & "WHERE Map = '" & modDB.strSQLquote(strThisMissionMap) & "' AND Location = '" & modDB.strSQLquote((rsTempDB2.Fields("Location").Value)) & "';"
				
				modDB.ExecuteDBCommand(item, strSQL, True)
				rsTempDB2.MoveNext()
				intObjects = intObjects + 1
				If (20 * CInt(Math.Floor(intObjects / 20))) = intObjects Then frmMain.Refresh()
			End While 
			rsTempDB2.Close()
			' do ships damage
			strSQL = "SELECT * FROM ObjMissionData, Object_Specifications, Ship_Damage_Status" & " WHERE" & " ObjMissionData.Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "'" & " AND" & " ObjMissionData.Mission_Name = Ship_Damage_Status.Mission_Name" & " AND" & " ObjMissionData.Obj_Group_Name = Ship_Damage_Status.Ship_Unit" & " AND" & " ObjMissionData.Obj_Nationality = Ship_Damage_Status.Ship_Nation" & " AND" & " ObjMissionData.Obj_Type = Object_Specifications.Object_Type" & " AND" & " ObjMissionData.Quantity > 0" & " AND" & " LEFT(Object_Specifications.Object_Class,1) = 'S'"
			' Selects ships of the last mission that still have Quantity above 0, paired with
			' their damage record by mission, unit name and nation.
			openDBRecordset(item, rsTempDB3, strSQL)
			While Not rsTempDB3.EOF
				
				strShipUnit = rsTempDB3.Fields("Ship_Unit").Value
				strShipNation = rsTempDB3.Fields("Ship_Nation").Value
				sngTotalDamage = rsTempDB3.Fields("Total_Damage").Value
				sngHull1Damage = rsTempDB3.Fields("Hull1").Value
				sngHull2Damage = rsTempDB3.Fields("Hull2").Value
				sngHull3Damage = rsTempDB3.Fields("Hull3").Value
				sngGunsDamage = rsTempDB3.Fields("Guns").Value
				
				' The tentative damage and fuel variables read after this call are exactly what
				' the two updates below store.
				subRepairShipDamage(1, sngTotalDamage, sngHull1Damage, sngHull2Damage, sngHull3Damage, sngGunsDamage, rsTempDB3.Fields("Fuel").Value, rsTempDB3.Fields("Fuel_Capacity").Value, sngTentativeTotalDamage, sngTentativeHull1Damage, sngTentativeHull2Damage, sngTentativeHull3Damage, sngTentativeGunsDamage, sngTentativeFuelLevel)
				
				' Fuel is written only when consumption tracking is off and the new level is lower
				' than the current one. CInt rounds the value to a whole number before storage.
				If CS_Track_Fuel_Consumption = 0 And sngTentativeFuelLevel < rsTempDB3.Fields("Fuel").Value Then
					strSQL = "UPDATE ObjMissionData SET " & "Fuel = " & CInt(sngTentativeFuelLevel) & " WHERE " & "Obj_Group_Name = '" & modDB.strSQLquote(strShipUnit) & "' AND " & "Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND " & "Obj_Nationality = '" & modDB.strSQLquote(strShipNation) & "';"
					
					modDB.ExecuteDBCommand(item, strSQL, True)
				End If
				' The damage row is rewritten for every ship selected, whether or not the fuel
				' update ran.
				strSQL = "UPDATE Ship_Damage_Status SET " & "Total_Damage = " & sngTentativeTotalDamage & ", " & "Hull1 = " & sngTentativeHull1Damage & ", " & "Hull2 = " & sngTentativeHull2Damage & ", " & "Hull3 = " & sngTentativeHull3Damage & ", " & "Guns = " & sngTentativeGunsDamage & " WHERE " & "Ship_Unit = '" & modDB.strSQLquote(strShipUnit) & "' AND " & "Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND " & "Ship_Nation = '" & modDB.strSQLquote(strShipNation) & "';"
				
				modDB.ExecuteDBCommand(item, strSQL, True)
				rsTempDB3.MoveNext()
				
			End While 
			rsTempDB3.Close()
			
		Catch excep As Exception
			' Errors are reported from Err rather than from the caught exception, and the routine
			' then returns normally to its caller.
			MessageBox("basMissionBuilder.subUpdateReconRefitAndRepair: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Sub
	
	'************************
	'****** isActive
	Private Function isActive(ByVal item As Integer) As Boolean
		
		' Reads the current row of rsUnits and returns True only when one of the lookups below
		' finds a row. Attached units that are not planes return False immediately.
		Dim rsTempDB As New ADODB.Recordset
		Dim rsDB As New ADODB.Recordset
		Dim strSQL As String
		
		Try
			
			isActive = False
			' A unit that is transported by another group and is not a plane is never active on
			' its own.
			If ((rsUnits.Fields("Transporting_Group").Value <> "Independent") And (Not Left(rsUnits.Fields("Object_Class").Value, 1) = "P")) Then Exit Function
			If Left(rsUnits.Fields("Object_Class").Value, 1) = "P" Then
				
				' A plane counts only when its refueling time has run out and its group has an
				' entry in GroupMissionData for this mission sequence.
				If rsUnits.Fields("Refueling").Value <= 0 Then
					
					strSQL = "SELECT * FROM GroupMissionData WHERE " & "Obj_Group = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Group_Name").Value & "") & "' AND " & "Mission_Nbr = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "'"
					
					modDB.openDBRecordset(item, rsTempDB, strSQL)
					If Not rsTempDB.EOF Then isActive = True
					rsTempDB.Close()
				End If
			ElseIf (CS_Track_Fuel_Consumption = 0) Or (rsUnits.Fields("Fuel").Value > 0) Then 
				
				' A non-plane unit qualifies when fuel is not tracked or it still has fuel. It
				' then needs either a GroupMissionData entry for this sequence or, failing that,
				' an unreached waypoint left over from the last mission.
				strSQL = "SELECT * FROM GroupMissionData WHERE " & "Obj_Group = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Group_Name").Value & "") & "' AND " & "Mission_Nbr = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "'"
				
				modDB.openDBRecordset(item, rsTempDB, strSQL)
				
				If Not rsTempDB.EOF Then 
					isActive = True
					rsTempDB.Close()
					Exit Function
				End If
				
				rsTempDB.Close()
				' This second lookup runs only when the first one found nothing, and it is keyed
				' on the last mission's name rather than the sequence number.
				strSQL = "SELECT * FROM Waypoints WHERE " & "Unit_Group = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Group_Name").Value & "") & "' AND " & "Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "' AND " & "Reached = 0"
				
				modDB.openDBRecordset(item, rsTempDB, strSQL)
				If Not rsTempDB.EOF Then isActive = True
				rsTempDB.Close()
			End If
			
		Catch excep As Exception
			MessageBox("basMissionBuilder.isActive: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Function
	
	'************************
	'****** isActiveTF
	Private Function isActiveTF(ByVal item As Integer)
		
		' Declared without a return type, so the result is an Object holding True or False.
		' Returns True when the unit on the current rsUnits row belongs to a task force of its
		' nation that has at least one member active in this sequence.
		Dim rsTempDB2 As New ADODB.Recordset
		Dim rsTempDB1 As New ADODB.Recordset
		Dim strSQL As String
		
		Try
			
			isActiveTF = False
			
			' Lists task forces in this sequence that have at least one member group with a
			' GroupMissionData entry for the same sequence.
			strSQL = "SELECT DISTINCT Task_Forces.Task_Force_Name" & " FROM Task_Forces, GroupMissionData" & " WHERE Task_Forces.Mission_Sequence = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "'" & " AND" & " Task_Forces.Unit_Group_Name = GroupMissionData.Obj_Group" & " AND" & " Task_Forces.Mission_Sequence = GroupMissionData.Mission_Nbr" & " AND" & " Task_Forces.Nationality = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Nationality").Value & "") & "';"
			
			modDB.openDBRecordset(item, rsTempDB1, strSQL)
			While Not rsTempDB1.EOF
				' Checks whether the current unit's group is a member of the listed task force.
				strSQL = "SELECT * FROM Task_Forces WHERE " & "Mission_Sequence = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "' AND " & "Task_Force_Name = '" & modDB.strSQLquote(rsTempDB1.Fields("Task_Force_Name").Value & "") & "' AND " & "Unit_Group_Name = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Group_Name").Value & "") & "';"
				
				modDB.openDBRecordset(item, rsTempDB2, strSQL)
				If Not rsTempDB2.EOF Then 
					isActiveTF = True
					' Both recordsets are closed before the early exit, since the loop-end Close
					' calls are skipped.
					rsTempDB1.Close()
					rsTempDB2.Close()
					Exit Function
				End If
				rsTempDB2.Close()
				rsTempDB1.MoveNext()
			End While 
			rsTempDB1.Close()
			
			' This is a second chance for the unit: task forces of the unit's nation whose members
			' still have unreached waypoints from the last mission. DISTINCT collapses repeated
			' names produced by the joined tables.
			strSQL = "SELECT DISTINCT Task_Forces.Task_Force_Name" & " FROM Task_Forces, GroupMissionData, Waypoints" & " WHERE Task_Forces.Mission_Sequence = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "'" & " AND" & " Waypoints.Mission_Name = '" & modDB.strSQLquote(strLastMissionName) & "'" & " AND" & " Task_Forces.Unit_Group_Name = Waypoints.Unit_Group" & " AND" & " Task_Forces.Nationality = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Nationality").Value & "") & "'" & " AND" & " Reached = 0;"
			
			openDBRecordset(item, rsTempDB1, strSQL)
			While Not rsTempDB1.EOF
				strSQL = "SELECT * FROM Task_Forces WHERE " & "Mission_Sequence = '" & modDB.strSQLquote(strThisMissionSequenceNumber) & "' AND " & "Task_Force_Name = '" & modDB.strSQLquote(rsTempDB1.Fields("Task_Force_Name").Value & "") & "' AND " & "Unit_Group_Name = '" & modDB.strSQLquote(rsUnits.Fields("Obj_Group_Name").Value & "") & "';"
				
				modDB.openDBRecordset(item, rsTempDB2, strSQL)
				If Not rsTempDB2.EOF Then 
					isActiveTF = True
					rsTempDB1.Close()
					rsTempDB2.Close()
					Exit Function
				End If
				rsTempDB2.Close()
				rsTempDB1.MoveNext()
			End While 
			rsTempDB1.Close()
			
		Catch excep As Exception
			' On error the function keeps whatever value it held at that point, which is False
			' unless a match was already found.
			MessageBox("basMissionBuilder.isActiveTF: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
			
		End Try
	End Function
End Module
