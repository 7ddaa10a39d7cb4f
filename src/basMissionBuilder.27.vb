Option Strict Off
Option Explicit On
Imports ADODB
Partial Module basMissionBuilder
	
	''' <summary>
	''' Writes the group number into the first character of the part after the dot, e.g. 2 and
	''' "Armor.3-PzIV" give "Armor.2-PzIV". Any part after a second dot is dropped.
	''' </summary>
	Private Function getCombinedMobileForm(ByVal intNumber As Integer, ByVal strClass As String, ByVal strMobile As String)
		Try
			
			Dim Str() As String
			
			Str = Split(strMobile, ".")
			
			' A first unit whose class does not start with T, and which is not Armor or Infantry,
			' keeps its name unchanged.
			If intNumber = 1 And Left(strClass, 1) <> "T" And Str(0) <> "Armor" And Str(0) <> "Infantry" Then
				getCombinedMobileForm = strMobile
				Exit Function
			End If
			
			getCombinedMobileForm = Str(0) & "." & intNumber & Mid(Str(1), 2)
			
		Catch ex As Exception
			basMess.MessageBox("basMissionBuilder.getCombinedMobileForm: " & Err.Number & " " & Err.Description, 16)
		End Try
	End Function
	
	''' <summary>
	''' Reads the group size from the "N-" prefix after the dot, e.g. "Vehicles.4-Truck" gives 4.
	''' Any other form, or another class, gives 1.
	''' </summary>
	Private Function getMaximumCombination(ByVal strClass As String, ByVal strMobile As String)
		Try
			
			getMaximumCombination = 1
			
			If Left(strClass, 1) = "T" Or Left(strMobile, 6) = "Armor." Or Left(strMobile, 9) = "Infantry." Or Left(strMobile, 9) = "Vehicles." Then
				
				Dim strTemp As String
				Dim strEntry() As String
				
				strEntry = Split(strMobile, ".")
				strTemp = Left(strEntry(1), 2)
				
				Select Case strTemp
					Case "2-", "3-", "4-"
						getMaximumCombination = CInt(Left(strTemp, 1))
				End Select
			End If
			
		Catch ex As Exception
			basMess.MessageBox("basMissionBuilder.getMaximumCombination: " & Err.Number & " " & Err.Description, 16)
		End Try
	End Function
	
	''' <summary>
	''' Places the train held in the current rsUnits row, which must already be positioned. It finds
	''' the route waypoint at or near the unit's start and a neighbouring waypoint that sets the
	''' direction. It then appends the chief and road lines and records the unit. Returns False if
	''' no railway waypoint lies within 20000 of the start, if no neighbour can be used, or on an
	''' error.
	''' </summary>
	Private Function isParkActiveTrain(ByVal item As Integer) As Boolean
		
		Dim rs As New ADODB.Recordset
		Dim rsNotUsed As New ADODB.Recordset
		
		Dim strNationality As String
		Dim strChief_Name As String
		Dim strSQL_Orientation As String
		Dim lngHeading As Double
		Dim dblAlignHeading As Double
		Dim X_Axis_Active As String
		Dim Y_Axis_Active As String
		Dim X_Axis_Not_Used As String
		Dim Y_Axis_Not_Used As String
		Dim Orientation_Not_Used As String
		
		Dim strStringName As String
		Dim lngDeltaX As Double
		Dim lngDeltaY As Double
		Dim lngCalcHead As Double
		Dim intRoute As Integer
		Dim intWaypoint As Integer
		
		Dim blnDone As Boolean
		Dim arrList_All As New System.Collections.ArrayList
		Dim arrList_Not_Used As New System.Collections.ArrayList
		
		Dim nextEntry As String
		Dim enumEntries As System.Collections.IEnumerator
		
		Dim strX_Axis_Start As String
		Dim strY_Axis_Start As String
		Dim strOrientation_Start As String
		Dim strStart_X_Axis As String
		Dim strStart_Y_Axis As String
		Dim strStart_Orientation As String
		Dim strUnit_Name As String
		Dim strChief_Base_Name As String
		Dim strStarting_Waypoint As String
		Dim strChief_Road As String
		
		Dim strVehicle_Type As String
		
		Try
			
			isParkActiveTrain = True
			
			'Initialise all variables
			
			strVehicle_Type = rsUnits.Fields("Obj_Type").Value
			strUnit_Name = rsUnits.Fields("Obj_Group_Name").Value
			strNationality = intNationality(rsUnits.Fields("Obj_Nationality").Value)
			strX_Axis_Start = rsUnits.Fields("Start_X_Axis").Value
			strY_Axis_Start = rsUnits.Fields("Start_Y_Axis").Value
			strOrientation_Start = rsUnits.Fields("Start_Orientation").Value
			
			lngHeading = dblConvertFBAngle(strOrientation_Start)
			
			'first, ideally, the waypoint of the current unit is located
			
			strSQL_Orientation = "SELECT * FROM Railway_Intersections WHERE Map='" & Replace(strThisMissionMap, "'", "''") & "' AND Intersection_X_Axis=" & CInt(strX_Axis_Start) & " AND Intersection_Y_Axis=" & CInt(strY_Axis_Start) & ";"
			
			' Coordinates are rounded with CInt for this exact match. A point shared by several
			' routes adds one route|waypoint candidate per row.
			Call openDBRecordset(item, rs, strSQL_Orientation)
			
			blnDone = True
			While Not rs.EOF
				
				blnDone = False
				
				arrList_All.Add(rs.Fields("Route").Value & "|" & rs.Fields("Waypoint_Number").Value)
				' "20" is written as the orientation of the unit's own road point; the unit's own
				' heading is what is later compared against the computed angle of each neighbour.
				strStarting_Waypoint = "20"
				dblAlignHeading = CDbl(strOrientation_Start)
				
				rs.MoveNext()
			End While
			rs.Close()
			
			If blnDone Then
				
				If modCfg.User(item).DatabaseProvider = "mysql" Then
					' Only the first, nearest, of up to five waypoints within 20000 is read.
					' Access needs SQR and ^ where MySQL uses SQRT and POWER.
					strSQL_Orientation = "SELECT * FROM Railway_Waypoints WHERE Map='" & Replace(strThisMissionMap, "'", "''") & "' AND SQRT(POWER(X_Axis - " & strX_Axis_Start & ",2) + POWER(Y_Axis - " & strY_Axis_Start & ",2)) < " & 20000 & " ORDER BY SQRT(POWER(X_Axis - " & strX_Axis_Start & ",2) + POWER(Y_Axis - " & strY_Axis_Start & ",2)) LIMIT 5;"
				ElseIf modCfg.User(item).DatabaseProvider = "msaccess" Then 
					strSQL_Orientation = "SELECT TOP 5 * FROM Railway_Waypoints WHERE Map='" & Replace(strThisMissionMap, "'", "''") & "' AND SQR((X_Axis - " & strX_Axis_Start & ")^2 + (Y_Axis - " & strY_Axis_Start & ")^2) < " & 20000 & " ORDER BY SQR((X_Axis - " & strX_Axis_Start & ")^2 + (Y_Axis - " & strY_Axis_Start & ")^2);"
				End If
				
				Call openDBRecordset(item, rsNotUsed, strSQL_Orientation)
				
				If rsNotUsed.EOF Then
					rsNotUsed.Close()
					isParkActiveTrain = False
					Exit Function
				End If
				
				arrList_All.Add(rsNotUsed.Fields("Route").Value & "|" & rsNotUsed.Fields("Waypoint_Number").Value)
				strStarting_Waypoint = rsNotUsed.Fields("Orientation").Value
				dblAlignHeading = CDbl(strStarting_Waypoint)
				
				rsNotUsed.Close()
			End If
			
			' "not set" marks coordinates that no row has filled yet. The loop and branches below
			' test for it.
			strStart_X_Axis = "not set"
			strStart_Y_Axis = "not set"
			X_Axis_Active = "not set"
			Y_Axis_Active = "not set"
			X_Axis_Not_Used = "not set"
			Y_Axis_Not_Used = "not set"
			
			Dim arrEntries() As String
			Dim blnFound As Boolean
			
			enumEntries = arrList_All.GetEnumerator()
			' Stops at the first candidate that yields an aligned neighbour. Until then, a later
			' reverse match overwrites an earlier one.
			While enumEntries.MoveNext() And X_Axis_Active = "not set"
				
				nextEntry = enumEntries.Current.ToString()
				
				arrEntries = Split(nextEntry, "|")
				intRoute = CInt(arrEntries(0))
				
				intWaypoint = CInt(arrEntries(1))
				
				' Only the waypoints directly before and after the candidate on the same route are
				' examined.
				strSQL_Orientation = "SELECT * FROM Railway_Waypoints WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND Route=" & CInt(intRoute) & " AND (Waypoint_Number=" & CInt(intWaypoint) - 1 & " OR Waypoint_Number=" & CInt(intWaypoint) + 1 & ");"
				Call openDBRecordset(item, rsNotUsed, strSQL_Orientation)
				
				While Not rsNotUsed.EOF And X_Axis_Active = "not set"
					
					strStart_X_Axis = rsNotUsed.Fields("X_Axis").Value
					strStart_Y_Axis = rsNotUsed.Fields("Y_Axis").Value
					strStart_Orientation = rsNotUsed.Fields("Orientation").Value
					
					' With Option Strict Off, both strings are converted to Double for the
					' subtraction. A non-numeric value raises an error that is reported in the
					' handler.
					lngDeltaX = strX_Axis_Start - strStart_X_Axis
					lngDeltaY = strY_Axis_Start - strStart_Y_Axis
					
					lngCalcHead = dblConvertAtan2Angle(System.Math.Atan2(lngDeltaY, lngDeltaX))
					
					' A neighbour counts only if its orientation is positive and its bearing is
					' within 10 degrees.
					If System.Math.Abs(lngCalcHead - dblAlignHeading) < 10 And (CInt(strStart_Orientation) > 0) Then
						
						X_Axis_Active = strStart_X_Axis
						Y_Axis_Active = strStart_Y_Axis
						strStringName = strStart_Orientation
						blnFound = True
					End If
					
					If System.Math.Abs(dblReverseFBAngle(lngCalcHead) - CDbl(strOrientation_Start)) < 10 And (CInt(strStart_Orientation) > 0) Then
						
						X_Axis_Not_Used = strStart_X_Axis
						Y_Axis_Not_Used = strStart_Y_Axis
						Orientation_Not_Used = strStart_Orientation
						
						blnFound = True
						
					End If
					
					rsNotUsed.MoveNext()
					
				End While
				rsNotUsed.Close()
				
			End While
			
			' With no aligned or reverse neighbour, the last neighbour read becomes the start
			' point.
			If X_Axis_Active = "not set" And X_Axis_Not_Used = "not set" And strStart_X_Axis <> "not set" Then
				
				X_Axis_Active = strStart_X_Axis
				Y_Axis_Active = strStart_Y_Axis
				
			ElseIf X_Axis_Active = "not set" And X_Axis_Not_Used = "not set" Then 
				
				basMess.MessageBox("basMissionBuilder.isParkActiveTrain: Cannot park train aligned correctly " & strUnit_Name, 16)
				isParkActiveTrain = False
				Exit Function
				
			End If
			
			Dim strStartX As String
			Dim strStartY As String
			Dim strStartO As String
			Dim strEndX As String
			Dim strEndY As String
			Dim strEndO As String
			
			If X_Axis_Active <> "not set" Then
				
				' The aligned neighbour is the start and the unit's own position is the end. Each
				' end axis is then set 200 from the start unless both already match, e.g. start
				' 1000 and end 1350 give 1200.
				strStartX = X_Axis_Active
				strStartY = Y_Axis_Active
				strStartO = strStringName
				strEndX = strX_Axis_Start
				strEndY = strY_Axis_Start
				strEndO = strStarting_Waypoint
				
				'checks if the unit is on positive X side of starting position
				If System.Math.Sign(CInt(strEndX - strStartX)) > 0 And Not CInt(strEndX - strStartX) = 0 Then
					strEndX = CInt(strStartX) + 200
				ElseIf CInt(strEndX - strStartX) <> 0 Then 
					strEndX = CInt(strStartX) - 200
				End If
				
				If System.Math.Sign(CInt(strEndY - strStartY)) > 0 And Not CInt(strEndY - strStartY) = 0 Then
					strEndY = CInt(strStartY) + 200
				ElseIf CInt(strEndY - strStartY) <> 0 Then 
					strEndY = CInt(strStartY) - 200
				End If
				
			Else
				
				' The unit's own position is the start and the reverse neighbour the end. A
				' negative offset becomes -200 and a positive one +200, e.g. start 1000 and end
				' 700 give 800.
				strStartX = strX_Axis_Start
				strStartY = strY_Axis_Start
				strStartO = strStarting_Waypoint
				strEndX = X_Axis_Not_Used
				strEndY = Y_Axis_Not_Used
				strEndO = Orientation_Not_Used
				
				If System.Math.Sign(CInt(strEndX - strStartX)) < 0 And CInt(strEndX - strStartX) < 200 And Not CInt(strEndX - strStartX) = 0 Then
					strEndX = CInt(strStartX) - 200
				ElseIf CInt(strEndX - strStartX) <> 0 Then 
					strEndX = CInt(strStartX) + 200
				End If
				
				If System.Math.Sign(CInt(strEndY - strStartY)) < 0 And CInt(strEndY - strStartY) < 200 And Not CInt(strEndY - strStartY) = 0 Then
					strEndY = CInt(strStartY) - 200
				ElseIf CInt(strEndY - strStartY) <> 0 Then 
					strEndY = CInt(strStartY) + 200
				End If
				
			End If
			
			Dim strEntryPoint_ID As String
			
			'generate unique ID
			strEntryPoint_ID = strPad(strStartX) & "|" & strPad(strStartY)
			
			' Counts units per start point. The first gets 0 and each further one adds 1.
			If hashSurfaceStart.ContainsKey(strEntryPoint_ID) = False Then
				'as this is the first unit to start on this tile, generate new hash entry
				hashSurfaceStart.Item(strEntryPoint_ID) = 0
			Else
				'if the entry already exists, increase the item count in the hast list
				hashSurfaceStart.Item(strEntryPoint_ID) = hashSurfaceStart.Item(strEntryPoint_ID) + 1
			End If
			
			'add chief to mission file
			
			'generate unique chief name
			strChief_Name = CStr(intChief) & "_Chief"
			'increase counter
			intChief = intChief + 1
			'strChief_Base_Name to Name
			strChief_Base_Name = "  " & strChief_Name & " Trains." & strVehicle_Type & " " & strNationality & vbNewLine
			
			' Two lines per road: the start point with the number name, then the end point.
			strChief_Road = "  " & strPad(strStartX) & " " & strPad(strStartY) & " " & strPad(strStartO) & " 0 2 " & rsUnits.Fields("Number_Name").Value & vbNewLine & "  " & strPad(strEndX) & " " & strPad(strEndY) & " " & strPad(strEndO) & vbNewLine
			
			strMissionChiefs = strMissionChiefs & strChief_Base_Name
			
			'with members and start coordinates, all the files for the mission file can be created.
			'first, the railway group needs to be inserted into the chief list
			
			strMissionChiefList = strMissionChiefList & "[" & strChief_Name & "_Road]" & vbNewLine & strChief_Road
			
			'with all, mission chiefs created, we only need to insert all vehicles into unit name
			strSQL_Orientation = "INSERT INTO Railway_Rolling_Stop (Map,Mission,Unit_Name) VALUES ('" & Replace(strThisMissionMap, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis', '" & Replace(strUnit_Name, "'", "''") & "');"
			' Quotes in text values are doubled so they stay inside the SQL literal.
			ExecuteDBCommand(item, strSQL_Orientation, True)
			
			'insert into mapping table the unit name and the chief/battalion name, which it gets
			
			'insert the unit groupt name into the muting table
			If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
				' Each tuple ends with a comma, so the collected text is not a complete statement
				' and has to be trimmed and prefixed before it is run.
				strSQLUNM = strSQLUNM & "('" & Replace(strUnit_Name, "'", "''") & "', '" & strChief_Name & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis'),"
				
			Else
				strSQL_Orientation = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(strUnit_Name, "'", "''") & "', '" & strChief_Name & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"
				ExecuteDBCommand(item, strSQL_Orientation, True)
			End If
			
		Catch ex As Exception
			basMess.MessageBox("basMissionBuilder.isParkActiveTrain: " & Err.Number & " " & Err.Description, 16)
			isParkActiveTrain = False
		End Try
		
	End Function
	
End Module
