' Writes the results of an analysed mission to the database through ADODB: pilot scores, aircraft
' and dispositions, AI crew dispositions, task forces carried into the next mission sequence, and
' human recon flights. The storing routines build INSERT text by appending one quoted value tuple
' per record. Each tuple is sent on its own when the provider is msaccess or extended inserts are
' off, or all tuples go as one multi-row statement at the end for mysql with extended inserts.
' subStorePilotRecords calls subDestroyUnlandedAircraft, which shares the module string
' strDestroyedUnlandedAircraft to handle each aircraft once. Every text value passes through
' fnSqlText, and errors are caught and shown with MessageBox.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module modMissionAnalyzer
	
		
	''' <summary>
	''' Walks hashPilotRecord and adds one row per pilot to Pilot_Scores, PilotMissionData and
	''' PilotMissionDisposition. The caller's isValid ends up True only if the whole routine
	''' completes without an exception.
	''' </summary>
	Private Sub subStorePilotRecords(ByVal item As Integer, ByRef isValid As Boolean)
		Try
			
			Dim strEnum As IDictionaryEnumerator
			Dim strKey As String
			Dim intCount As Integer
			Dim strSQL1 As String
			Dim strSQL2 As String
			Dim strSQL3 As String
			Dim strValuesLeft1 As String
			Dim strValuesLeft2 As String
			Dim strValuesLeft3 As String
			Dim strPilotRecord As Pilot_Record
			Dim strTemp As Pilot_Record
			
			' Reset first so that an exception caught below leaves the caller with False.
			isValid = False
			
			' Each base statement is also kept in a strValuesLeft variable, so per-row mode can
			' restore the bare statement after executing a row.
			strSQL1 = "INSERT INTO Pilot_Scores (Mission, Pilot_Name, Pilot_State, Pilot_Score, Enemy_Aircraft, Enemy_Static_Aircraft, Enemy_Tank, Enemy_Car, Enemy_Artillery, Enemy_AAA, Enemy_Wagon, Enemy_Ship, Friend_Aircraft, Friend_Static_Aircraft, Friend_Tank, Friend_Car, Friend_Artillery, Friend_AAA, Friend_Wagon, Friend_Ship, Fire_Bullets, Hit_Bullets, Hit_Air_Bullets, Fire_Rockets, Hit_Rockets, Fire_Bombs, Hit_Bombs) VALUES "
			strValuesLeft1 = strSQL1
			strSQL2 = "INSERT INTO PilotMissionData (Pilot, Mission, ObjectType, ObjGroup) VALUES "  'intentializes strSQL2
			strValuesLeft2 = strSQL2
			strSQL3 = "INSERT INTO PilotMissionDisposition (Pilot, Mission, Disposition, EventTime) VALUES " 'intentializes strSQL3
			strValuesLeft3 = strSQL3
			strEnum = hashPilotRecord.GetEnumerator
			intCount = 0
			
			Do While strEnum.MoveNext
				strKey = CStr(strEnum.Key)
				strTemp = strEnum.Value
                strPilotRecord = strTemp
				' The host pilot gets no rows. intCount counts only pilots that were written, and
				' the final batch uses it to avoid executing a statement with no tuples.
				If strKey <> strHostPilot Then
					intCount = intCount + 1
					' Applies only when landings are enforced (CS_Enforce_Landings = 1) and the
					' pilot is still in control. A status other than Landed, Crashed, Captured,
					' Bailed or KIA becomes KIA at EndTime, and the aircraft is destroyed in the
					' mission data.
					If modCS.CS_Enforce_Landings = 1 And strPilotRecord.inControl And strPilotRecord.Pilot_Status <> "Landed" And strPilotRecord.Pilot_Status <> "Crashed" And strPilotRecord.Pilot_Status <> "Captured" And strPilotRecord.Pilot_Status <> "Bailed" And strPilotRecord.Pilot_Status <> "KIA" Then
						strPilotRecord.Pilot_Status = "KIA"
						strPilotRecord.EventTime = EndTime
						Call subDestroyUnlandedAircraft(item, strPilotRecord.Pilot_Aircraft)
					End If
					' Pilots still in the cockpit or in flight get EndTime as their event time, so
					' their disposition row carries the mission end.
					If strPilotRecord.Pilot_Status = "In Cockpit" Or strPilotRecord.Pilot_Status = "In Flight" Then
						strPilotRecord.EventTime = EndTime
					End If
					' Text fields are quoted and escaped, but the numeric score and counter fields
					' are concatenated unquoted. Every tuple ends with a comma that is trimmed
					' before execution.
					strSQL1 = strSQL1 & "('" & fnSqlText(StrMissionName) & "', '" & fnSqlText(strPilotRecord.Pilot_Name) & "', '" & fnSqlText(strPilotRecord.Pilot_Status) & "'," & strPilotRecord.FBScore & ", " & strPilotRecord.E_Air & "," & strPilotRecord.E_StaticAir & "," & strPilotRecord.E_Tank & "," & strPilotRecord.E_Car & "," & strPilotRecord.E_Artillery & "," & strPilotRecord.E_AAA & "," & strPilotRecord.E_Wagon & "," & strPilotRecord.E_Ship & "," & strPilotRecord.F_Air & "," & strPilotRecord.F_StaticAir & "," & strPilotRecord.F_Tank & "," & strPilotRecord.F_Car & "," & strPilotRecord.F_Artillery & "," & strPilotRecord.F_AAA & "," & strPilotRecord.F_Wagon & "," & strPilotRecord.F_Ship & "," & strPilotRecord.Bullets & "," & strPilotRecord.BulletsHit & "," & strPilotRecord.BulletsHitAir & "," & strPilotRecord.Rockets & "," & strPilotRecord.RocketsHit & "," & strPilotRecord.Bombs & "," & strPilotRecord.BombsHit & "),"
                    ' When the aircraft name is a value in hashDriveable, the name itself is used
                    ' as ObjGroup. Otherwise the last character is dropped, so "ABC1" gives group
                    ' "ABC". An empty name makes Left raise, and the handler reports it.
                    If hashDriveable.ContainsValue(strPilotRecord.Pilot_Aircraft) Then
                        strSQL2 = strSQL2 & "('" & fnSqlText(strPilotRecord.Pilot_Name) & "', '" & fnSqlText(StrMissionName) & "', '" & fnSqlText(strPilotRecord.Pilot_Aircraft) & "', '" & fnSqlText(strPilotRecord.Pilot_Aircraft) & "')," 'Pilot, Mission, ObjType, ObjGroup
                    Else
                        strSQL2 = strSQL2 & "('" & fnSqlText(strPilotRecord.Pilot_Name) & "', '" & fnSqlText(StrMissionName) & "', '" & fnSqlText(strPilotRecord.Pilot_Aircraft) & "', '" & fnSqlText(Microsoft.VisualBasic.Left(strPilotRecord.Pilot_Aircraft, Microsoft.VisualBasic.Len(strPilotRecord.Pilot_Aircraft) - 1)) & "')," 'Pilot, Mission, ObjType, ObjGroup
                    End If
                    strSQL3 = strSQL3 & "('" & fnSqlText(strPilotRecord.Pilot_Name) & "', '" & fnSqlText(StrMissionName) & "', '" & fnSqlText(strPilotRecord.Pilot_Status) & "', '" & fnSqlText(strPilotRecord.EventTime) & "')," 'Pilot, Mission, Disposition, EventTime
                    ' Per-row mode. The trailing comma is cut, each of the three statements is
                    ' executed at once, and each is reset to its bare base text.
                    If User(item).DatabaseProvider = "msaccess" Or (Not User(item).chkUseExtendedInserts) Then
                        strSQL1 = Microsoft.VisualBasic.Left(strSQL1, Microsoft.VisualBasic.Len(strSQL1) - 1) 'remove the last comma so the update will work.
                        Call ExecuteDBCommand(item, strSQL1, True)
                        strSQL1 = strValuesLeft1
                        strSQL2 = Microsoft.VisualBasic.Left(strSQL2, Microsoft.VisualBasic.Len(strSQL2) - 1) 'remove the last comma so the update will work.
                        Call ExecuteDBCommand(item, strSQL2, True)
                        strSQL2 = strValuesLeft2
                        strSQL3 = Microsoft.VisualBasic.Left(strSQL3, Microsoft.VisualBasic.Len(strSQL3) - 1) 'remove the last comma so the update will work.
                        Call ExecuteDBCommand(item, strSQL3, True)
                        strSQL3 = strValuesLeft3
                    End If
				End If
			Loop 
            ' Batch mode. With extended inserts on, the accumulated tuples are executed here only
            ' when the provider is mysql. With no pilots written, trimming would only cut the
            ' space after VALUES, so nothing is sent.
            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                If intCount > 0 Then
                    strSQL1 = Microsoft.VisualBasic.Left(strSQL1, Microsoft.VisualBasic.Len(strSQL1) - 1) 'remove the last comma so the update will work.
                    Call ExecuteDBCommand(item, strSQL1, True)
                    strSQL2 = Microsoft.VisualBasic.Left(strSQL2, Microsoft.VisualBasic.Len(strSQL2) - 1) 'remove the last comma so the update will work.
                    Call ExecuteDBCommand(item, strSQL2, True)
                    strSQL3 = Microsoft.VisualBasic.Left(strSQL3, Microsoft.VisualBasic.Len(strSQL3) - 1) 'remove the last comma so the update will work.
                    Call ExecuteDBCommand(item, strSQL3, True)
                End If
			End If
			isValid = True
		Catch excError As Exception
			MessageBox("modMissionAnalyzer.subStorePilotRecords: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
		End Try
	End Sub
	
    ''' <summary>
    ''' Stores each entry of hashAICrewDisposition in AI_Crew_Disposition, using the same per-row or
    ''' batch choice as the pilot records. isValid becomes True only on completion.
    ''' </summary>
    Private Sub subStoreAICrewDisposition(ByVal item As Integer, ByRef isValid As Boolean)
        Try


            Dim strSQL As String
            Dim strValuesLeft As String
            Dim strTemp As AICrewDisposition
            Dim strDispostion As AICrewDisposition
            Dim strEnum As IDictionaryEnumerator
            Dim intCount As Integer

            isValid = False

            strSQL = "INSERT INTO AI_Crew_Disposition (Mission, Disposition, Air_Regiment, Alignment, Command_Index, Crew_Index, Skill, Airframe_Type, Airframe_Class, Event_Time, X, Y) VALUES "
            strValuesLeft = strSQL
            strEnum = hashAICrewDisposition.GetEnumerator
            intCount = 0
            Do While strEnum.MoveNext

                strTemp = strEnum.Value
                strDispostion = strTemp
                ' Entries with a negative Crew_Index are skipped and not counted.
                If strDispostion.Crew_Index >= 0 Then
                    intCount = intCount + 1
                    ' Airframe_Index is written, quoted as text, into the Command_Index column.
                    ' Crew_Index, Skill, X and Y go in unquoted.
                    strSQL = strSQL & "('" & fnSqlText(StrMissionName) & "', '" & fnSqlText(strDispostion.Disposition) & "', '" & fnSqlText(strDispostion.Air_Regiment) & "', '" & fnSqlText(strDispostion.Alignment) & "', '" & fnSqlText(strDispostion.Airframe_Index) & "', " & strDispostion.Crew_Index & ", " & strDispostion.Skill & ", '" & fnSqlText(strDispostion.Airframe_Type) & "', '" & fnSqlText(strDispostion.Airframe_Class) & "', '" & fnSqlText(strDispostion.EventTime) & "', " & strDispostion.X & ", " & strDispostion.Y & "),"
                    If User(item).DatabaseProvider = "msaccess" Or (Not User(item).chkUseExtendedInserts) Then
                        strSQL = Microsoft.VisualBasic.Left(strSQL, Microsoft.VisualBasic.Len(strSQL) - 1) 'remove the last comma so the update will work.
                        Call ExecuteDBCommand(item, strSQL, True)
                        strSQL = strValuesLeft
                    End If
                End If
            Loop
            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                If intCount > 0 Then
                    strSQL = Microsoft.VisualBasic.Left(strSQL, Microsoft.VisualBasic.Len(strSQL) - 1) 'remove the last comma so the update will work.
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            End If
            isValid = True
        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subStoreAICrewDisposition: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one aircraft from its group's Quantity in ObjMissionData and logs a Crashed event
    ''' for it at the group's start position.
    ''' </summary>
    Private Sub subDestroyUnlandedAircraft(ByVal item As Integer, ByVal strAircraft As String)
        Try


            Dim rsTemp As Recordset = New ADODB.Recordset
            Dim strFlight As String
            Dim intQuantity As Integer
            Dim strSQL As String
            Dim strAircraftName As String
            Dim strStartXAxis As String
            Dim strStartYAxis As String
            ' strDestroyedUnlandedAircraft is a pipe-terminated list of aircraft already handled.
            ' InStr returns 0 when the name is absent, so a repeated call for the same aircraft
            ' exits without changing anything.
            If InStr(strDestroyedUnlandedAircraft, strAircraft & "|") <= 0 Then
                strDestroyedUnlandedAircraft = strDestroyedUnlandedAircraft & strAircraft & "|"
            Else
                Exit Sub
            End If
            ' The flight name is the aircraft name without its last character. It is matched
            ' against Unit_Name_Mapping.InGame_Name to find the group.
            strFlight = Microsoft.VisualBasic.Left(strAircraft, Microsoft.VisualBasic.Len(strAircraft) - 1)
            strSQL = "SELECT ObjMissionData.Obj_Group_Name, ObjMissionData.Quantity, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis FROM ObjMissionData, Unit_Name_Mapping WHERE ObjMissionData.Mission_Name=Unit_Name_Mapping.Mission AND ObjMissionData.Mission_Name='" & fnSqlText(StrMissionName) & "' AND Unit_Name_Mapping.InGame_Name = '" & fnSqlText(strFlight) & "' AND ObjMissionData.Obj_Group_Name = Unit_Name_Mapping.Unit_Name;"
            Call openDBRecordset(item, rsTemp, strSQL)
            ' Only the first matching row is used. Without a match, the recordset is just closed
            ' and nothing is written.
            If Not rsTemp.EOF Then
                strAircraftName = rsTemp.Fields("Obj_Group_Name").Value
                strStartXAxis = rsTemp.Fields("Start_X_Axis").Value
                strStartYAxis = rsTemp.Fields("Start_Y_Axis").Value
                ' Quantity 3 becomes 2. Max with 0 keeps a quantity of 0 from going negative.
                intQuantity = Max(0, rsTemp.Fields("Quantity").Value - 1)
                rsTemp.Close()

                strSQL = "UPDATE ObjMissionData SET Quantity= " & CStr(intQuantity) & "  WHERE Mission_Name = '" & fnSqlText(StrMissionName) & "' AND Obj_Group_Name = '" & fnSqlText(strAircraftName) & "';"
                Call ExecuteDBCommand(item, strSQL, False)
                'Write Crashed Event
                strSQL = "INSERT INTO ObjMissionDisposition (" & "EventTime" & "," & "Obj" & "," & "ObjGroup" & "," & "Mission" & "," & "Disposition" & "," & "X_Axis" & "," & "Y_Axis" & ") VALUES ('" & fnSqlText(strEndOfMission) & "', '" & fnSqlText(strAircraft) & "', '" & fnSqlText(strAircraftName) & "', '" & fnSqlText(StrMissionName) & "', '" & "Crashed" & "', " & CStr(CDbl(strStartXAxis)) & ", " & CStr(CDbl(strStartYAxis)) & ");"
                ' The crash event uses strEndOfMission as its time and the group's start
                ' coordinates. These pass through CDbl and CStr to be written as unquoted numbers.
                Call ExecuteDBCommand(item, strSQL, True)
            Else
                rsTemp.Close()
            End If

        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subDestroyUnlandedAircraft: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
	
    ''' <summary>
    ''' Copies the Task_Forces rows of strLastMissionSequenceNumber on this map to the next
    ''' sequence. That sequence is CS_Mission_Length hours later: with a length of 2, the new number
    ''' is DT2SN of the last sequence's time plus two hours.
    ''' </summary>
    Private Sub subMaintainTaskForces(ByVal item As Integer)
        Try


            Dim dtCurrenMissionTime As Date
            Dim dtNewMissionTime As Date
            Dim rsTemp As Recordset = New ADODB.Recordset
            Dim strNewMissionSequenceNumber As String
            Dim strSQL As String
            'Copy each Task_Force record of the current Mission_Sequence to the next one
            dtCurrenMissionTime = SN2DT(strLastMissionSequenceNumber)
            dtNewMissionTime = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, CS_Mission_Length, dtCurrenMissionTime)
            strNewMissionSequenceNumber = DT2SN(dtNewMissionTime)
            ' Existing rows for the target sequence are deleted before copying, so running this
            ' again replaces the copy instead of adding duplicates.
            strSQL = "DELETE " & strSQLglob(item) & " FROM Task_Forces WHERE Map = '" & fnSqlText(strThisMap) & "' AND Mission_Sequence = '" & strNewMissionSequenceNumber & "';"
            Call ExecuteDBCommand(item, strSQL, True)
            strSQL = "SELECT * FROM Task_Forces WHERE Map = '" & fnSqlText(strThisMap) & "' AND Mission_Sequence = '" & strLastMissionSequenceNumber & "' ORDER BY Task_Force_Name, Task_Force_Rank, Unit_Group_Name;"
            Call openDBRecordset(item, rsTemp, strSQL)
            Do Until rsTemp.EOF
                ' Each copied row keeps Map, Task_Force_Name, Unit_Group_Name, Task_Force_Rank and
                ' Nationality; only Mission_Sequence changes.
                strSQL = "INSERT INTO Task_Forces (" & "Map" & "," & "Mission_Sequence" & "," & "Task_Force_Name" & "," & "Unit_Group_Name" & "," & "Task_Force_Rank" & "," & "Nationality" & ") VALUES ('" & fnSqlText(rsTemp.Fields("Map").Value) & "', '" & strNewMissionSequenceNumber & "', '" & fnSqlText(rsTemp.Fields("Task_Force_Name").Value) & "', '" & fnSqlText(rsTemp.Fields("Unit_Group_Name").Value) & "', '" & fnSqlText(rsTemp.Fields("Task_Force_Rank").Value) & "', '" & fnSqlText(rsTemp.Fields("Nationality").Value) & "')"
                Call ExecuteDBCommand(item, strSQL, True)
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subMaintainTaskForces: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Parses one space-separated event line: token 0 is the time, 1 the recon unit, 7 and 8 the X
    ''' and Y position, and an optional 9 the altitude. Records a human recon flight only while the
    ''' unit's recon capacity is not used up.
    ''' </summary>
    Private Sub subAddHumanReconPhoto(ByVal item As Integer, ByVal strLine As String)
        Dim arrStrings() As String
        Dim intMissionIntervalSeconds As Integer
        Dim intReconCapacity As Integer
        Dim intReconFlown As Integer
        Dim rsRecon As Recordset = New ADODB.Recordset
        Dim strSQL As String
        Dim strRecon_Type As String
        Dim strNation As String
        Dim strReconTime As String
        Dim strReconUnit As String
        Dim strReconXAxis As String
        Dim strReconYAxis As String
        Dim strReconAlt As String
        Try
            ' A line with fewer than nine tokens makes the indexing throw, and the handler reports
            ' it.
            arrStrings = Trim(strLine).Split(" "c)
            strReconTime = arrStrings(0)
            strReconUnit = arrStrings(1)
            strReconXAxis = arrStrings(7)
            strReconYAxis = arrStrings(8)
            ' The altitude is used only when the line has exactly ten tokens; otherwise "2500.0"
            ' is assumed. A negative value is multiplied by -50, so -20 becomes "1000".
            If arrStrings.GetUpperBound(0) = 9 Then
                strReconAlt = arrStrings(9)
                If arrStrings(9) < 0 Then
                    strReconAlt = Format(-50 * CDbl(arrStrings(9)), "######")
                End If
            Else
                strReconAlt = "2500.0"
            End If
            ' Recon_ETA is the number of seconds from the last mission sequence start to the recon
            ' time.
            intMissionIntervalSeconds = modUtilities.intMissionIntervalSeconds(strLastMissionSequenceNumber, CDate(strReconTime))
            strSQL = "SELECT Mission_Recon.Recon_Type, Mission_Recon.Nationality AS Nation, Object_Specifications.Recon_Capacity, Mission_Recon.Human_Flight " & "FROM Mission_Recon, Object_Specifications " & "WHERE Mission_Recon.Mission_Name = '" & fnSqlText(StrMissionName) & "' AND Mission_Recon.Recon_Unit = '" & fnSqlText(Microsoft.VisualBasic.Left(strReconUnit, Microsoft.VisualBasic.Len(strReconUnit) - 1)) & "' AND Mission_Recon.Recon_Type = Object_Specifications.Object_Type;"
            Call openDBRecordset(item, rsRecon, strSQL)
            ' Recon_Capacity, Recon_Type and Nation come from the first row. The loop then counts
            ' rows already flown by humans. With capacity 2 and one human row, another human row
            ' is inserted; with two human rows, none is inserted.
            If Not rsRecon.EOF Then
                intReconCapacity = rsRecon.Fields("Recon_Capacity").Value
                intReconFlown = 0
                strRecon_Type = rsRecon.Fields("Recon_Type").Value
                strNation = rsRecon.Fields("Nation").Value
                Do Until rsRecon.EOF
                    If rsRecon.Fields("Human_Flight").Value = 1 Then
                        intReconFlown = intReconFlown + 1
                    End If
                    rsRecon.MoveNext()
                Loop
                rsRecon.Close()
                If intReconFlown < intReconCapacity Then
                    strSQL = "INSERT INTO Mission_Recon (Mission_Name, Human_Flight, Recon_Unit, Recon_Type, Nationality, Recon_X, Recon_Y, Recon_Alt, Recon_ETA, Recon_Success) VALUES ('" & fnSqlText(StrMissionName) & "' , 1 , '" & fnSqlText(Microsoft.VisualBasic.Left(strReconUnit, Microsoft.VisualBasic.Len(strReconUnit) - 1)) & "' , '" & fnSqlText(strRecon_Type) & "' , '" & fnSqlText(strNation) & "', '" & CStr(CDbl(strReconXAxis)) & "', '" & CStr(CDbl(strReconYAxis)) & "', '" & CStr(CDbl(strReconAlt)) & "', '" & CStr(intMissionIntervalSeconds) & "',1)" ', makes sure than an airframe can only fly a max of Recon_Capacity missions
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
                ' Runs whether or not the insert happened, removing every non-human recon row for
                ' this unit and nation in the mission.
                strSQL = "DELETE " & strSQLglob(item) & " FROM Mission_Recon WHERE Mission_Name = '" & fnSqlText(StrMissionName) & "' AND Recon_Unit = '" & fnSqlText(Microsoft.VisualBasic.Left(strReconUnit, Microsoft.VisualBasic.Len(strReconUnit) - 1)) & "' AND Nationality = '" & fnSqlText(strNation) & "' AND Human_Flight = 0;"
                Call ExecuteDBCommand(item, strSQL, True)
            Else
                rsRecon.Close()
            End If
        Catch excError As Exception
            ' State above zero means the recordset is still open, for example when a failure comes
            ' before Close.
            If rsRecon.State > 0 Then rsRecon.Close()
            MessageBox("modMissionAnalyzer.subAddHumanReconPhoto: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, so "it's"
    ''' becomes "it''s". Appending "" first makes Nothing come out as an empty string.
    ''' </summary>
    Private Function fnSqlText(ByVal objValue As Object) As String
        Return Replace(CStr(objValue & ""), "'", "''")
    End Function

End Module
