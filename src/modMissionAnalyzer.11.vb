' Turns single debriefing log lines about what happened to a unit into database records and
' in-memory state. subDispositionEvent splits a line into fields and cuts the crew text down to an
' object name. It then passes that name to subGetProperName, which maps in-game names through the
' Unit_Name_Mapping table and the hashUnit and hashDriveable tables, and reports whether the
' object counts as an aircraft. The resulting name picks a group through getGroupName. The wording
' of the event picks an outcome that drives pilot status updates, landing penalties, the capture
' tables, the lost-airframe list and the recon, supply-drop and paratrooper order tables. Both
' routines read the shared module-level hash tables, so those tables must be filled before any
' line is processed.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic


Partial Module modMissionAnalyzer
	
	'****************************************************************************************
	' Analyzes raw mission debriefings.
	' ****************************************************************************************
	
	' Aggregate unit group array by vic number
	
	' List of all driveable units owned by the mission designer
	' ie. BTR-80, T-55, etc.
	' The key is the name of the object and the value is the vic number of the unit
	
	' Time of paradrop mission power-up
	' Uses vic_parent object as key and YYYY-MM-DD:hh:nn as value
	
	' Time of paratrooper landing assault airdrop
	' Uses vic_parent object as key and YYYY-MM-DD:hh:nn as value

	Private Sub subGetProperName(ByVal item As Integer, ByRef strObjName As String, ByRef isAircraft As Boolean)

		'****************************************************************************************
		'Get the in-game name of the unit
		' ****************************************************************************************

		Dim rs As New Recordset
		Dim strSQL As String
		Dim unit As SE_Unit
		Dim lastChar As String
		Try
            ' isAircraft stays False for ground objects and for the early exits; only the final
            ' Else branch and a unit whose class starts with P set it True.
            isAircraft = False
			' The first matching suffix wins. InStr is 1-based, so each cut keeps the text up to
			' the end of its suffix: for "Tank_Chief0" the match is at 5, and Left(…, 5 + 5) gives
			' "Tank_Chief". The seven-letter suffixes use +6 and "_SE" uses +2.
			If InStr(strObjName, "_Chief") > 0 Then
				strObjName = VB.Left(strObjName, InStr(strObjName, "_Chief") + 5)
			ElseIf InStr(strObjName, "_Static") > 0 Then 
				strObjName = VB.Left(strObjName, InStr(strObjName, "_Static") + 6)
			ElseIf InStr(strObjName, "_Rocket") > 0 Then 
				strObjName = VB.Left(strObjName, InStr(strObjName, "_Rocket") + 6)
            ElseIf InStr(strObjName, "Bridge") > 0 Then
                Exit Sub
			ElseIf InStr(strObjName, "landscape") > 0 Then 
				Exit Sub
			ElseIf InStr(strObjName, "NONAME") > 0 Then 
                Exit Sub
            ElseIf InStr(strObjName, "_SE") > 0 Then
                strObjName = VB.Left(strObjName, InStr(strObjName, "_SE") + 2)
			Else
                isAircraft = True
			End If

            ' Looks up the display name for this in-game name within the current user's theatre
            ' and mission. Single quotes are doubled so that names containing them stay valid SQL.
            strSQL = "SELECT * FROM Unit_Name_Mapping WHERE InGame_Name = '" & Replace(strObjName, "'", "''") & "' AND Theatre = '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "' AND Unit_Name_Mapping.Mission = '" & Replace(basFiles.StrMissionName, "'", "''") & "'"
			openDBRecordset(item, rs, strSQL)
			If Not rs.EOF Then
				strObjName = rs.Fields("Unit_Name").Value
				' Drops any parenthesised suffix and keeps only the text before the first "(".
				If InStr(strObjName, "(") > 0 Then
                    strObjName = VB.Left(strObjName, InStr(strObjName, "(") - 1)
				End If
			End If
			rs.Close()
			
			' Despite its name, lastChar holds the whole name minus its final character, so
			' "Group10" becomes "Group1". That shortened name is the key into hashUnit and
			' hashDriveable.
			lastChar = VB.Left(strObjName, Len(strObjName) - 1)
			If hashUnit.ContainsKey(lastChar) Then
				unit = hashUnit(lastChar)
				' A hashUnit entry whose class starts with P, in either case, marks an aircraft.
				If UCase(VB.Left(unit.Object_Class, 1)) = "P" Then
					isAircraft = True
					Exit Sub
				End If
			ElseIf hashDriveable.ContainsKey(lastChar) Then 
                ' A driveable entry replaces the name with its stored value and forces ground
                ' handling.
                strObjName = hashDriveable(lastChar)
                isAircraft = False
				Exit Sub
			End If
		Catch ex As Exception
            ' On any failure the error is reported, and the name stays as far as it had been
            ' rewritten.
            MessageBox("modMissionAnalyzer.subGetProperName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
			Exit Sub
		End Try
	End Sub
	
	''' <summary>
	''' Handles one disposition line, whose fields are the time first, the crew text second and the
	''' X/Y coordinates last. Three separate Try blocks run in turn, so a failure while classifying
	''' the event still lets the stored INSERT and the order-table updates be attempted.
	''' </summary>
	Private Sub subDispositionEvent(ByVal item As Integer, ByVal strLine As String)
		
		'****************************************************************************************
		' Record mission disposition events
		'****************************************************************************************
		
		Dim intWingman As Integer
		Dim intMissionSeconds As Integer
		Dim dblDistance As Double
		Dim dblX_Axis, dblY_Axis As Double
		Dim dtTime As Date
        Dim isAircraft As Boolean
		Dim blnRecon As Boolean
		Dim blnSupplyDrop As Boolean
		Dim blnParatroopers As Boolean
		Dim strMissionOutcome As String
		Dim strCrewMember As String
		Dim strObjGroup As String
		Dim strUnitName As String
		Dim strPenalty As String
		Dim strTemp As String
		Dim strPilot As String
        Dim strPilotSeat As String
		Dim strTemp2 As String
		Dim Words() As String
		Dim po As SE_Unit
		Dim airframe_capture As SE_AirframeCapture
		Dim ai_crew_capture As AICrewCapture
        Dim isDriveable As Boolean
		Try
			' The recon, supply-drop and paratrooper flags start True. Only the loss outcomes
			' (KIA, captured, bailed, crashed) recompute them.
			blnRecon = True
			blnSupplyDrop = True
			blnParatroopers = True
			isDriveable = False
			
			' Tabs count as spaces and runs of spaces as one. Then trim and split on datablock.
			Words = strLogFields(strLine)
			
			' Time of the event
			dtTime = Trim(Words(0))
			
			' The pilot involved in the event
			strCrewMember = Trim(Words(1))
            ' strPilotSeat and strTemp2 keep the full crew text, including any rank and seat in
            ' parentheses, for the pilot lookups and status updates further down.
            strPilotSeat = strCrewMember
			
			strTemp2 = strCrewMember
			
			' Remove the rank and seat from the pilot name
            If InStr(strCrewMember, "(") > 0 Then
                strUnitName = Trim(VB.Left(strCrewMember, InStr(strCrewMember, "(") - 1))
                strCrewMember = Trim(VB.Left(strCrewMember, InStr(strCrewMember, "(") - 1))
            End If

            subGetProperName(item, strCrewMember, isAircraft)

            ' A non-aircraft object counts as driveable when the line contains one of the loss or
            ' landing phrases; "landed" also matches "emergency landed".
            If Not isAircraft And (InStr(strLine, "in his chute") > 0 Or InStr(strLine, "was killed") > 0 Or InStr(strLine, "wounded") > 0 Or InStr(strLine, "captured") > 0 Or InStr(strLine, "bailed") > 0 Or InStr(strLine, "crashed") > 0 Or InStr(strLine, "emergency landed") > 0 Or InStr(strLine, "landed") > 0) Then
                isDriveable = True
            End If

            ' Determine the flight of the aircraft involved in the event
            ' Determine the alignment of the flight involved in the event
            strObjGroup = getGroupName(strCrewMember, isAircraft)

			' Record events other than AI player AI plane destroyed in the Disposition table
			If CS_Create_Host_Seat = 0 Or strObjGroup <> frmMain.FlightFromAlignment(CS_Host_Alignment) Then

                ' Update the pilot's status if they were hit
                If InStr(strLine, "in his chute") > 0 Then
                    strMissionOutcome = "KIA"
                    blnRecon = False
                    blnSupplyDrop = hasDropMissionOccurred(strLine, hashSupplyDropTime)
                    blnParatroopers = hasDropMissionOccurred(strLine, hashParatroooperAssaultTime)
                ElseIf InStr(strLine, "was killed") > 0 Then
                    strMissionOutcome = "KIA"
                    blnRecon = False
                    blnSupplyDrop = hasDropMissionOccurred(strLine, hashSupplyDropTime)
                    blnParatroopers = hasDropMissionOccurred(strLine, hashParatroooperAssaultTime)
                ElseIf InStr(strLine, "heavily wounded") > 0 Then
                    strMissionOutcome = "Heavily Wounded"
                ElseIf InStr(strLine, "wounded") > 0 Then
                    strMissionOutcome = "Wounded"
                ElseIf InStr(strLine, "was captured") > 0 Then
                    strMissionOutcome = "Captured"
                    blnRecon = False
                    blnSupplyDrop = hasDropMissionOccurred(strLine, hashSupplyDropTime)
                    blnParatroopers = hasDropMissionOccurred(strLine, hashParatroooperAssaultTime)
                    ' Captures take the position from fields 5 and 6 rather than from the last two
                    ' fields. Only the first capture for each name is kept.
                    airframe_capture.Airframe_Name = strCrewMember
                    airframe_capture.X = Words(5)
                    airframe_capture.Y = Words(6)
                    airframe_capture.Time = Words(0)
                    airframe_capture.isDriveable = isDriveable
                    airframe_capture.PilotSeat = strPilotSeat
                    If Not hashCaptureEvents.ContainsKey(strCrewMember) Then
                        hashCaptureEvents(strCrewMember) = airframe_capture
                    End If
                    ' The AI crew table is keyed on the raw crew text. It only takes crews whose
                    ' aircraft has "AI" as its pilot.
                    ai_crew_capture.CrewMember = Trim(Words(1))
                    ai_crew_capture.Flight = strObjGroup
                    ai_crew_capture.EventTime = Trim(Words(0))
                    ai_crew_capture.X = Trim(Words(5))
                    ai_crew_capture.Y = Trim(Words(6))
                    If Not hashCapturedAICrew.ContainsKey(ai_crew_capture.CrewMember) And strGetPilotByAircraft(ai_crew_capture.CrewMember) = "AI" Then
                        hashCapturedAICrew(ai_crew_capture.CrewMember) = ai_crew_capture
                    End If
                ElseIf InStr(strLine, "bailed out") > 0 Then
                    strMissionOutcome = "Bailed"
                    blnRecon = False
                    blnSupplyDrop = hasDropMissionOccurred(strLine, hashSupplyDropTime)
                    blnParatroopers = hasDropMissionOccurred(strLine, hashParatroooperAssaultTime)
                ElseIf InStr(strLine, "crashed at") > 0 Then
                    strMissionOutcome = "Crashed"
                    blnRecon = False
                    blnSupplyDrop = hasDropMissionOccurred(strLine, hashSupplyDropTime)
                    blnParatroopers = hasDropMissionOccurred(strLine, hashParatroooperAssaultTime)
                    ' Crashed airframes are appended to strAirframesLost, each name followed by
                    ' "|".
                    strAirframesLost = strAirframesLost & strCrewMember & "|"
                ElseIf InStr(strLine, "emergency") > 0 Then
                    strMissionOutcome = "Emergency Landed"
                ElseIf InStr(strLine, "landed") > 0 Then
                    strMissionOutcome = "Landed"
                ElseIf InStr(strLine, "in flight") > 0 Then
                    strMissionOutcome = "In Flight"
                ElseIf InStr(strLine, "removed at") > 0 Then
                    strMissionOutcome = "Landed"
                Else
                    MessageBox("modMissionAnalyzer.subDispositionEvent: Unknown action event '" & strLine & "'", MsgBoxStyle.Information)
                End If

                ' Record the location of the event for the aircraft if not a player controlled aircraft
                If InStr(Words(1), "(") <= 0 Or isDriveable Then
                    dblX_Axis = Words(Words.Length - 2)
                    dblY_Axis = Words(Words.Length - 1)

                    strTemp = "INSERT INTO ObjMissionDisposition (Obj, ObjGroup, Mission, Disposition, Y_Axis, X_Axis, EventTime) " & "VALUES ('" & Replace(strCrewMember, "'", "''") & "', '" & Replace(strObjGroup, "'", "''") & "', '" & Replace(basFiles.StrMissionName, "'", "''") & "', '" & Replace(strMissionOutcome, "'", "''") & "', '" & dblY_Axis & "', '" & dblX_Axis & "', '" & Format(dtTime, "HH:mm:ss") & "')"

                    If hashUnit.ContainsKey(strObjGroup) Then
                        po = hashUnit.Item(strObjGroup)
                        ' For groups of class PGL, or whose class starts with VP, the event
                        ' position becomes the group's position and is stored back under the same
                        ' key.
                        If po.Object_Class = "PGL" Or VB.Left(po.Object_Class, 2) = "VP" Then
                            po.X = dblX_Axis
                            po.Y = dblY_Axis
                            hashUnit.Item(strObjGroup) = po
                        End If
                    End If

                    ' Penalty code
                    If strMissionOutcome = "Landed" Or strMissionOutcome = "Emergency Landed" Or strMissionOutcome = "Crashed" Or strMissionOutcome = "Captured" Or strMissionOutcome = "KIA" Or strMissionOutcome = "Bailed" Or strMissionOutcome = "In Flight" Then
                        If isDriveable Then
                            subUpdatePilotStatus(item, strObjGroup, strMissionOutcome, strLine, strTemp2)
                        Else
                            subUpdatePilotStatus(item, strPilotSeat, strMissionOutcome, strLine, strPilotSeat)
                        End If
                    End If
                Else
                    ' Update the pilot status and recorded event in the database
                    If isDriveable Then
                        subUpdatePilotStatus(item, strObjGroup, strMissionOutcome, strLine, strTemp2)
                    Else
                        subUpdatePilotStatus(item, strPilotSeat, strMissionOutcome, strLine, strPilotSeat)
                    End If
                End If
				
				' Landing penalty code
				' Based on distance from landing destination
                If CS_Landing_Penalties = 1 And hashUnit.ContainsKey(strObjGroup) And (strMissionOutcome = "Landed" Or strMissionOutcome = "Emergency Landed" Or strMissionOutcome = "Crashed") Then
					po = hashUnit.Item(strObjGroup)
                    ' The last character of the seat is taken as the 0-based aircraft index and
                    ' shown 1-based in the message, so seat digit 2 reads "aircraft 3".
                    intWingman = VB.Right(strPilotSeat, 1)
					dblDistance = dblGetDistance(po.X, po.Y, dblX_Axis, dblY_Axis)
                    ' Distances are in metres, since the message divides by 1000 to show km. With
                    ' CS_Control_Radius 50 the threshold is 5000: a distance of 7350 adds a
                    ' penalty reading "7.35 km", while 4200 cancels the airframe's pending
                    ' penalties instead.
                    If dblDistance > CS_Control_Radius * 100 Then
                        strPilot = strGetPilotByAircraft(strPilotSeat)
                        strPenalty = strAlignment(po.Nationality) & " pilot " & strPilot & " in control of aircraft " & intWingman + 1 & " of " & po.Unit_Name & " (" & po.Verbose_Type & ") has " & LCase(strMissionOutcome) & " " & Format(dblDistance / 1000, "0.00") & " km from the planned destination, incurring an additional one mission penalty for that aircraft."
                        subAddPenaltyToAirframe(po, intWingman, strPenalty)
                        hashUnit.Item(strObjGroup) = po
                    Else
                        subCancelAirframePenalties(po, intWingman)
                        hashUnit.Item(strObjGroup) = po
                    End If
                End If
			End If
		Catch ex As Exception
            MessageBox("modMissionAnalyzer.subDispositionEvent: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		End Try

		Try
			' Repeats the host-seat filter. strTemp holds the INSERT only if the position branch
			' ran, and any failure here is ignored.
			If CS_Create_Host_Seat = 0 Or strObjGroup <> frmMain.FlightFromAlignment(CS_Host_Alignment) Then
				ExecuteDBCommand(item, strTemp, False)
			End If
		Catch ex As Exception
		End Try

		Try
			' If the group is not in hashUnit, po keeps whatever it last held in this call.
			If hashUnit.ContainsKey(strObjGroup) Then
				po = hashUnit.Item(strObjGroup)
			End If
			' A lost unit fails its recon entry unless its class is PSE.
			If Not blnRecon And Not po.Object_Class = "PSE" Then
				strTemp = "UPDATE Mission_Recon SET Recon_Success = 0 WHERE Recon_Unit = '" & Replace(strObjGroup, "'", "''") & "' AND Mission_Name = '" & Replace(basFiles.StrMissionName, "'", "''") & "'"
				ExecuteDBCommand(item, strTemp, True)
			End If
			' Converts the event time into seconds into the mission, counted from the last mission
			' sequence number, so it can be compared with order ETAs.
			intMissionSeconds = intMissionIntervalSeconds(strLastMissionSequenceNumber, dtTime)
			If blnSupplyDrop = False Then
                ' Only supply drops due at or after the event are marked failed; earlier drops
                ' keep their result.
                strTemp = "UPDATE Supply_Drop_Orders SET Drop_Success = 0 WHERE Transport_Flight = '" & Replace(strObjGroup, "'", "''") & "' AND Mission_Name = '" & Replace(basFiles.StrMissionName, "'", "''") & "' AND Drop_ETA >= " & intMissionSeconds & ";"
                ExecuteDBCommand(item, strTemp, True)
			End If
			' The flag starts True, so any event that is not a loss, including events skipped by
			' the host filter, marks this flight's pending paratrooper orders as dropped. The drop
			' takes the event's coordinates and time.
			If blnParatroopers = True Then
				dblX_Axis = Words(Words.Length - 2)
				dblY_Axis = Words(Words.Length - 1)
                strTemp = "UPDATE Paratrooper_Assault_Orders SET Drop_Success = 1, Drop_X = " & dblX_Axis & ", Drop_Y = " & dblY_Axis & ", Drop_ETA = " & intMissionSeconds & " WHERE Transport_Flight = '" & Replace(strObjGroup, "'", "''") & "' AND Drop_Success = 0 AND Mission_Name = '" & Replace(basFiles.StrMissionName, "'", "''") & "';"
                ExecuteDBCommand(item, strTemp, True)
			End If
		Catch ex As Exception
		End Try
	End Sub
End Module
