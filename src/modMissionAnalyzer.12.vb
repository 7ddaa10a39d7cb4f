' Turns parsed mission-log lines about paratroopers and aircrew into database rows or in-memory
' status changes. subParatrooperEvent reads a line's time, object and coordinates and resolves the
' transport's group. It asks getParatroopers for the units ordered onto that transport in the
' current mission, then picks one at random to record as destroyed or strafed, or updates the
' assault order when the drop succeeds. subUpdatePilotStatus splits a seat string into regiment,
' airframe index and crew index, then updates matching human entries in hashPilotRecord or else
' creates or updates an AI entry in hashAICrewDisposition keyed by the seat. strGetPilotByAircraft
' reads the same hashPilotRecord to map a seat or aircraft back to a pilot key, skipping the host
' pilot as subUpdatePilotStatus does.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.ControlChars
Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Each recorded outcome is randomly thinned and attributed to one randomly chosen paratrooper
    ''' unit of the transport, not to a logged individual.
    ''' </summary>
    Private Sub subParatrooperEvent(ByVal item As Integer, ByVal strLine As String)
        '---record paratrooper mortality---
        Try
            Dim intFirstSpace, i, intCount, intUnitIndex As Integer
            Dim lngActionTime As Date
            Dim dblObjectX, dblObjectY As Double
            Dim bLog As Boolean
            Dim strTmp, strObjectUnitGroup, strKillerGroup, strPara, strTParas(), strFields() As String
            Dim strObject As String
            Dim strSQL As String
            Randomize()
            ' Lines whose killer is given as _para_, NONAME or blank are dropped before any
            ' parsing or database work.
            If InStr(strLine, "has chute destroyed by _para_") > 0 Or InStr(strLine, "has chute destroyed by NONAME") > 0 Or InStr(strLine, "has chute destroyed by  at") > 0 Or InStr(strLine, "was killed at ") > 0 Then Exit Sub
            '---determine killed paratrooper---
            strFields = strLogFields(strLine)
            ' Field 0 is the event time, field 1 the object and the last two fields the X and Y
            ' coordinates.
            lngActionTime = Trim(strFields(0))
            dblObjectX = strFields(strFields.Length - 2)
            dblObjectY = strFields(strFields.Length - 1)
            strObject = Trim(strFields(1))
            ' Strips a seat suffix, so "name(255)" becomes "name" before the group lookup.
            If InStr(strObject, "(") > 0 Then strObject = Trim(Left(strObject, InStr(strObject, "(") - 1))
            '---get proper object name ---
            subGetProperName(item, strObject, bLog)
            strObjectUnitGroup = modUtilities.getGroupName(strObject, bLog)
            strPara = getParatroopers(item, StrMissionName, strObjectUnitGroup)
            strTParas = Split(strPara, "|")
            ' The unit list ends with "|", so Split leaves an empty last element; "A|B|" gives
            ' three elements, intCount 1 and an index of 0 or 1. With no units, strPara is "",
            ' intCount is -1 and the index is 0, which selects the empty string.
            intCount = strTParas.Length - 2
            intUnitIndex = Int((intCount + 1) * Rnd())
            If InStr(strLine, "(255) was killed in his chute by") > 0 Or InStr(strLine, "(-1) was killed in his chute by") > 0 Then
                'determine killer
                If Rnd() < 0.2 Then Exit Sub
                ' The killer is the first word after " by "; for "... by abc01 at 10 20" strTmp
                ' becomes "abc01", and a seat suffix is then cut off.
                intFirstSpace = InStr(strLine, " by ") + 4
                strTmp = Trim(Mid(strLine, intFirstSpace))
                i = InStr(strTmp, " ")
                strTmp = Replace(Left(strTmp, i - 1), "\t", "")
                If InStr(strTmp, "(") > 0 Then strTmp = Trim(Left(strTmp, InStr(strTmp, "(") - 1))
                subGetProperName(item, strTmp, bLog)
                '---get proper name of friendly and object groups---
                strKillerGroup = modUtilities.getGroupName(strTmp, bLog)
                '--insert killed paratrooper---
                strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(strTParas(intUnitIndex)) & "', '" & strSQLquote(strTParas(intUnitIndex)) & "', 'destroyed by', '" & strSQLquote(strTmp) & "', '" & strSQLquote(strKillerGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & CInt(dblObjectY) & "', '" & CInt(dblObjectX) & "', '" & Format(lngActionTime, "HH:mm:ss") & "')"
                ' The chosen unit is written as both Obj1 and Obj1Group, and CInt rounds the
                ' coordinates to whole numbers.
                ExecuteDBCommand(item, strSQL, True)
                Exit Sub
            End If
            If InStr(strLine, "(255) has chute destroyed by ") > 0 Or InStr(strLine, "(-1) has chute destroyed by ") > 0 Then
                'determine killer
                If Rnd() < 0.5 Then Exit Sub
                intFirstSpace = InStr(strLine, " by ") + 4
                strTmp = Trim(Mid(strLine, intFirstSpace))
                i = InStr(strTmp, " ")
                strTmp = Replace(Left(strTmp, i - 1), "\t", "")
                If InStr(strTmp, "(") > 0 Then strTmp = Trim(Left(strTmp, InStr(strTmp, "(") - 1))
                subGetProperName(item, strTmp, bLog)
                '---get proper name of friendly and object groups---
                strKillerGroup = modUtilities.getGroupName(strTmp, bLog)
                '--insert strafed parachute---
                strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('parachute', '" & strSQLquote(strTParas(intUnitIndex)) & "', 'strafed by', '" & strSQLquote(strTmp) & "', '" & strSQLquote(strKillerGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & CInt(dblObjectY) & "', '" & CInt(dblObjectX) & "', '" & Format(lngActionTime, "HH:mm:ss") & "')"
                ' Obj1 is the literal 'parachute', with the chosen unit as its group, so the row
                ' records the strafing, not a unit loss.
                ExecuteDBCommand(item, strSQL, True)
                Exit Sub
            End If
            If InStr(strLine, "(255) was killed at ") > 0 Or InStr(strLine, "(-1) was killed at ") > 0 Then
                'report paratrooper killed not in chute
                If Rnd() < 0.5 Then Exit Sub
                strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(strTParas(intUnitIndex)) & "', '" & strSQLquote(strTParas(intUnitIndex)) & "', 'killed', '', '', '" & strSQLquote(StrMissionName) & "', '" & CInt(dblObjectY) & "', '" & CInt(dblObjectX) & "', '" & Format(lngActionTime, "HH:mm:ss") & "')"
                ExecuteDBCommand(item, strSQL, True)
                Exit Sub
            End If
            If InStr(strLine, "(255) successfully bailed out at ") > 0 Or InStr(strLine, "(-1) successfully bailed out at ") > 0 Then
                'report paratrooper as bailed not landed
                Dim lngOriginAction As Date = Format(SN2DT(strLastMissionSequenceNumber), "HH:mm:ss")
                ' Seconds from the mission start, taken from the last mission sequence number, to
                ' the bail-out; a start of 12:00:00 and a bail-out at 12:03:30 give 210.
                Dim intDropETA As Integer = DateDiff(DateInterval.Second, lngOriginAction, lngActionTime)
                dblObjectX = strFields(strFields.Length - 2)
                dblObjectY = strFields(strFields.Length - 1)
                ' Drop_ETA > intDropETA lets a row only move to an earlier time, so the earliest
                ' bail-out seen for the flight is the one kept.
                strSQL = "UPDATE Paratrooper_Assault_Orders SET Drop_Success = 1, Drop_X = " & dblObjectX & ", Drop_Y = " & dblObjectY & ", Drop_ETA = " & intDropETA & " WHERE Transport_Flight = '" & strSQLquote(strObjectUnitGroup) & "' AND Mission_Name = '" & strSQLquote(StrMissionName) & "' AND Drop_ETA > " & intDropETA & ";"
                ExecuteDBCommand(item, strSQL, True)
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subParatrooperEvent: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Paratrooper_Unit values of the matching orders, each followed by "|", or "" when
    ''' there are no rows or the query fails.
    ''' </summary>
    Private Function getParatroopers(ByVal item As Integer, ByVal strMissionName As String, ByVal strFreighter As String) As String
        'obtain paratrooper units at given base
        Dim strTmp As String
        Dim rsTmp As Recordset = New Recordset
        Try
            strTmp = ""
            openDBRecordset(item, rsTmp, "SELECT * FROM Paratrooper_Assault_Orders WHERE Paratrooper_Assault_Orders.Mission_Name='" & strSQLquote(strMissionName) & "' AND Paratrooper_Assault_Orders.Transport_Flight='" & strSQLquote(strFreighter) & "';")
            While rsTmp.EOF = False
                strTmp &= rsTmp.Fields("Paratrooper_Unit").Value & "|"
                rsTmp.MoveNext()
            End While
            ' Close is reached only when reading succeeds; on an error the exception is reported
            ' and whatever was collected is returned.
            rsTmp.Close()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.getParatroopers: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return strTmp
    End Function

    ''' <summary>
    ''' Seats carry a crew suffix such as "(1)"; a seat without one stands for the whole aircraft
    ''' and is matched against Pilot_Aircraft.
    ''' </summary>
    Private Sub subUpdatePilotStatus(ByVal item As Integer, ByVal strPilotSeat As String, ByVal strAction As String, ByVal strLine As String, ByVal strDriveableSeat As String)
        'always called from seat 0 for specified aircraft OR specific occupied seat
        Try
            Dim strFText(), strTmp, strEventTime, strAcX, strAcY, strFGroup As String
            Dim strRegiment, strAirframeClass, strAirframeIndex, strAirframeType As String
            Dim strPilotSkill, strPilotAlignment As String
            Dim intCrewIndex As Integer
            Dim bLog As Boolean
            Dim tmpAIRecord As AICrewDisposition
            Dim bMatched As Boolean = False
            ' The (255) and (-1) suffixes are the paratrooper seats that subParatrooperEvent
            ' handles, so they never reach either table.
            If InStr(strPilotSeat, "(255)") > 0 Or InStr(strPilotSeat, "(-1)") > 0 Then Exit Sub
            strFText = Split(strLine, " ")
            strEventTime = strFText(0)
            strAcX = strFText(UBound(strFText) - 1)
            strAcY = strFText(UBound(strFText))
            ' For "abc012(1)" the "(" is at position 7, giving regiment "abc", airframe index
            ' "012" and crew index 1; without "(" the last three characters are the index and the
            ' crew index is -99.
            If InStr(strFText(1), "(") > 0 Then
                strRegiment = Left(strFText(1), InStr(strFText(1), "(") - 4)
                strAirframeIndex = Mid(strFText(1), InStr(strFText(1), "(") - 3, 3) : intCrewIndex = Replace(Mid(strFText(1), InStr(strFText(1), "(") + 1, 3), ")", "")
            Else
                strRegiment = Left(strFText(1), Len(strFText(1)) - 3)
                strAirframeIndex = Mid(strFText(1), Len(strFText(1)) - 2, 3)
                intCrewIndex = -99
            End If
            ' The flight group is the regiment plus the first two index digits, "abc01" in the
            ' example, and the unit details come from it.
            strFGroup = strRegiment & Left(strAirframeIndex, 2)
            subGetProperName(item, strFGroup, bLog)
            strAirframeClass = modUtilities.getUnitDetails(strFGroup, "Class")
            strAirframeType = modUtilities.getUnitDetails(strFGroup, "Type")
            strPilotAlignment = modUtilities.getUnitDetails(strFGroup, "Alignment")
            strPilotSkill = modUtilities.getUnitDetails(strFGroup, "Skill")
            ' Keys are copied first because assigning hashPilotRecord(strTmp) while enumerating
            ' the Hashtable's own Keys would throw.
            Dim tmp As New ArrayList(hashPilotRecord.Keys)
            For Each key As String In tmp
                ' get the key at the current position
                strTmp = Trim(key)
                ' get the hashtable value for the same entry
                Dim prItem As Pilot_Record = hashPilotRecord(strTmp)
                '---update AC loss/mission abort
                If strTmp <> strHostPilot Then
                    ' Matches the exact seat, or any pilot of the aircraft when the event names
                    ' the aircraft without a crew suffix.
                    If prItem.Pilot_Seat = strPilotSeat Or (prItem.Pilot_Aircraft = strPilotSeat And InStr(strPilotSeat, "(") <= 0) Then
                        Select Case strAction
                            ' KIA and Captured are never overwritten; Crashed or Bailed can still
                            ' be replaced by another of these four actions.
                            Case Is = "KIA", "Crashed", "Captured", "Bailed"
                                If prItem.Pilot_Status <> "KIA" And prItem.Pilot_Status <> "Captured" Then
                                    If strPilotSeat = strDriveableSeat Or prItem.Raw_Seat = strDriveableSeat Then
                                        prItem.Pilot_Status = strAction
                                        prItem.EventTime = strEventTime
                                    End If
                                End If
                            Case Else
                                ' A non-terminal action is ignored once the pilot holds any of the
                                ' four terminal statuses.
                                If prItem.Pilot_Status <> "KIA" And prItem.Pilot_Status <> "Crashed" And prItem.Pilot_Status <> "Captured" And prItem.Pilot_Status <> "Bailed" Then
                                    ' A raw seat equal to the driveable seat plus "(0)" also
                                    ' qualifies, so an event for the aircraft reaches its
                                    ' seat-zero crew.
                                    If strPilotSeat = strDriveableSeat Or prItem.Raw_Seat = strDriveableSeat Or prItem.Raw_Seat = strDriveableSeat & "(0)" Then 'conditional test added v.2.0.1 b/c associated AI crew at seat zero were getting zeroed out before response action
                                        prItem.Pilot_Status = strAction
                                        prItem.EventTime = strEventTime
                                    End If
                                End If
                        End Select
                        hashPilotRecord(strTmp) = prItem
                        ' Set on any seat or aircraft match, even when the status was left
                        ' unchanged, so matched humans never get an AI entry.
                        bMatched = True
                    End If
                End If
            Next
            ' Only unmatched seats are kept as AI crew, keyed by the full seat string.
            If Not bMatched Then 'set AI crew disposition
                If Not hashAICrewDisposition.ContainsKey(strPilotSeat) Then
                    'create new AI crew member
                    setAICrewDefault(tmpAIRecord)
                    tmpAIRecord.Disposition = strAction
                    tmpAIRecord.EventTime = strEventTime
                    tmpAIRecord.Air_Regiment = strRegiment
                    tmpAIRecord.Airframe_Class = strAirframeClass
                    tmpAIRecord.Airframe_Index = strAirframeIndex
                    tmpAIRecord.Airframe_Type = strAirframeType
                    tmpAIRecord.Skill = strPilotSkill
                    tmpAIRecord.Alignment = strPilotAlignment
                    tmpAIRecord.Crew_Index = intCrewIndex
                    tmpAIRecord.X = strAcX
                    tmpAIRecord.Y = strAcY
                    hashAICrewDisposition.Add(strPilotSeat, tmpAIRecord)
                Else
                    'update AI crew member
                    tmpAIRecord = hashAICrewDisposition(strPilotSeat)
                    ' An existing entry changes only its disposition, time and position; its unit
                    ' details stay as first recorded.
                    tmpAIRecord.Disposition = strAction
                    tmpAIRecord.EventTime = strEventTime
                    tmpAIRecord.X = strAcX
                    tmpAIRecord.Y = strAcY
                    hashAICrewDisposition(strPilotSeat) = tmpAIRecord
                End If
            End If
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subUpdatePilotStatus: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Function strGetPilotByAircraft(ByVal strPilotSeat As String) As String
        Try
            ' "AI" is returned when no non-host pilot matches or when an exception occurs after
            ' this assignment.
            strGetPilotByAircraft = "AI"

            Dim strTmp As String
            Dim tmp As New ArrayList(hashPilotRecord.Keys)
            For Each key As String In tmp
                ' get the key at the current position
                strTmp = Trim(key)
                ' get the hashtable value for the same entry
                Dim prItem As Pilot_Record = hashPilotRecord(strTmp)
                If strTmp <> strHostPilot Then
                    ' An aircraft-wide match here also needs inControl, and the first key found in
                    ' Hashtable order is returned if several match.
                    If prItem.Pilot_Seat = strPilotSeat Or (prItem.Pilot_Aircraft = strPilotSeat And InStr(strPilotSeat, "(") <= 0 And prItem.inControl = True) Then
                        strGetPilotByAircraft = strTmp
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.strGetPilotByAircraft: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

End Module
