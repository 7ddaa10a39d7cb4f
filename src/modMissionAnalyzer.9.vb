' Turns three kinds of mission log line into recorded results: pilot disconnections, destruction,
' shoot-down or crash events, and airframe damage. Each handler splits the line with strLogFields,
' reads the event time from the first field and, for object events, the object from the second
' field and the X and Y coordinates from the last two. subActionEvent inserts ActionData rows,
' updates recon, supply and paratrooper orders, and passes the loss on to groups carried by the
' lost group. The handlers share module-level tables (hashPilotRecord, hashInstallation, hashUnit)
' and accumulating strings (strDiscoKills, strAirframesLost, strDestroyedBridges).
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module modMissionAnalyzer

    Private Sub subAddDisconnectionEvent(ByVal strLine As String)
        Try

            ' Tabs count as spaces, and a run of spaces leaves no empty entry in items.
            Dim items() As String = strLogFields(strLine)
            Dim EventTime As Date = CDate(Trim(Replace(items(0), "\t", "")))
            ' Drops the first nine characters, which hold the time prefix, and keeps the text up
            ' to " has disconnected" as the pilot name; a line without that phrase makes Left
            ' raise, which the Catch reports.
            Dim strPilotName As String = Right(strLine, Len(strLine) - 9)
            strPilotName = Left(strPilotName, InStr(strPilotName, " has disconnected") - 1)
            strPilotName = Replace(Replace(strPilotName, "\t", ""), "'", "")
            strPilotName = Trim(strPack(strPilotName))
            Dim pr As Pilot_Record
            ' Disconnections of pilots with no record are ignored.
            If hashPilotRecord.ContainsKey(strPilotName) Then
                pr = CType(hashPilotRecord.Item(strPilotName), Pilot_Record)
                ' Only a pilot still in control whose status is not already terminal becomes KIA,
                ' so a repeated disconnection changes nothing.
                If pr.inControl And pr.Pilot_Status <> "Landed" And pr.Pilot_Status <> "Crashed" And pr.Pilot_Status <> "KIA" And pr.Pilot_Status <> "Bailed" And pr.Pilot_Status <> "Captured" Then
                    pr.Pilot_Status = "KIA"
                    ' Stores the raw first field rather than the parsed Date.
                    pr.EventTime = items(0)
                    hashPilotRecord.Item(strPilotName) = pr
                    ' strDiscoKills holds entries shaped "^aircraft|HH:mm:ss"; searching for
                    ' "^aircraft|" keeps one entry per aircraft, e.g. aircraft "g01" at 12:05:30
                    ' adds "^g01|12:05:30" once.
                    If pr.inControl And InStr(strDiscoKills, "^" & pr.Pilot_Aircraft & "|") <= 0 Then
                        strDiscoKills = strDiscoKills & "^" & pr.Pilot_Aircraft & "|" & Format(EventTime, "HH:mm:ss")
                    End If
                End If
            End If

        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subAddDisconnectionEvent: " & Err.Number & " " & Err.Description, 16)

        End Try
    End Sub

    ''' <summary>
    ''' Records one destruction, shoot-down or crash line as ActionData rows, then repeats the loss
    ''' for every group carried by the lost group, reporting errors raised before the first database
    ''' write through ErrorHandler.
    ''' </summary>
    Private Sub subActionEvent(ByVal item As Integer, ByVal strLine As String)

        On Error GoTo ErrorHandler

        Dim strAction, strTarget, strActor, strActorGroupName As String

        Dim CrashingLand As Boolean = False
        Dim rsTemp As ADODB.Recordset = New ADODB.Recordset

        Dim intTargetQty As Integer
        Dim intIndex As Integer
        Dim isSubTarget As Boolean

        Dim items() As String = strLogFields(strLine)
        Dim EventTime As Date = CDate(Trim(Replace(items(0), "\t", "")))
        Dim fptr As String = Trim(Replace(items(1), "\t", ""))
        ' Cuts a parenthesised suffix, so "abc(1)" becomes "abc" before the bridge check and name
        ' lookup.
        If InStr(fptr, "(") > 0 Then fptr = Left(fptr, InStr(fptr, "(") - 1)

        '--exclude bridges already listed in strDestroyedBridges.  Their destruction is reported twice, once for 'Bridge' and again for the generic name
        If (InStr(strDestroyedBridges, fptr & "|") > 0) Then
            Exit Sub
        End If


        subGetProperName(item, fptr, isSubTarget)
        ' Events on the host runway, or on the flight named for the host alignment, are not
        ' recorded.
        If fptr = HOSTRUNWAY Then Exit Sub
        Dim strGroupName As String = getGroupName(fptr, isSubTarget)
        If strGroupName = frmMain.FlightFromAlignment(CS_Host_Alignment) Then Exit Sub

        Dim fptrXaxis As Double = items(UBound(items) - 1)
        Dim fptrYaxis As Double = items(UBound(items))
        Dim SQlString As String


        ' Chute phrases are tested first because "chute destroyed by" also contains "destroyed by"
        ' and would otherwise be classed as a plain destruction.
        If InStr(strLine, "chute destroyed by") > 0 Or InStr(strLine, "killed in his chute by") > 0 Then
            strAction = "parachute destroyed by"
        ElseIf InStr(strLine, "destroyed by") > 0 Then
            strAction = "destroyed by"
            strAirframesLost = strAirframesLost & fptr & "|"
            ' Objects whose class begins with "S" are ships, and their loss is registered
            ' separately.
            If Left(getObjectClass(strGroupName), 1) = "S" Then subRegisterShipDestruction(strGroupName)
            ' Installations are keyed without the "INF_" prefix, so both forms of the name mark
            ' the same installation destroyed.
            If hashInstallation.ContainsKey(Replace(fptr, "INF_", "")) Then
                Dim SEI As SE_Installation = CType(hashInstallation.Item(Replace(fptr, "INF_", "")), SE_Installation)
                SEI.isDestroyed = True
                hashInstallation.Item(Replace(fptr, "INF_", "")) = SEI
            End If
        ElseIf InStr(strLine, "shot down by") > 0 Then
            strAction = "shot down by"
            strAirframesLost = strAirframesLost & fptr & "|"
        ElseIf InStr(strLine, "crashed at") > 0 Then
            If Left(getObjectClass(strGroupName), 1) = "S" Then
                strAction = "sank"
                subRegisterShipDestruction(strGroupName)
            Else
                strAction = "crashed"
            End If
            ' Crashes and sinkings have no second object, so the insert below leaves Obj2 and
            ' Obj2Group empty.
            CrashingLand = True
            strAirframesLost = strAirframesLost & fptr & "|"
        Else
            ' Unrecognised lines are reported and nothing is written.
            MessageBox("modMissionAnalyzer.subActionEvent: Unknown action event '" & strLine & "'", vbInformation)
            Exit Sub
        End If

        If CrashingLand Then
            ' Coordinates are rounded to whole numbers by CInt and written in Y, X order to match
            ' the column list.
            SQlString = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(fptr) & "', '" & strSQLquote(strGroupName) & "', '" & strAction & "', '', '', '" & strSQLquote(StrMissionName) & "', '" & CInt(fptrYaxis) & "', '" & CInt(fptrXaxis) & "', '" & Format(EventTime, "HH:mm:ss") & "')"
        Else
            ' The actor is the first space-delimited word after " by ", e.g. "... shot down by
            ' xyz(0) at ..." gives "xyz(0)", then "xyz"; with no space after it, Left raises and
            ' ErrorHandler runs.
            intIndex = InStr(strLine, " by ") + 4
            strActor = Trim(Mid(strLine, intIndex))
            intIndex = InStr(strActor, " ")
            strActor = Replace(Left(strActor, intIndex - 1), "\t", "")
            If InStr(strActor, "(") > 0 Then strActor = Trim(Left(strActor, InStr(strActor, "(") - 1))
            subGetProperName(item, strActor, isSubTarget)
            strActorGroupName = getGroupName(strActor, isSubTarget)

            SQlString = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(fptr) & "', '" & strSQLquote(strGroupName) & "', '" & strAction & "', '" & strSQLquote(strActor) & "', '" & strSQLquote(strActorGroupName) & "', '" & strSQLquote(StrMissionName) & "', '" & CInt(fptrYaxis) & "', '" & CInt(fptrXaxis) & "', '" & Format(EventTime, "HH:mm:ss") & "')"
            ' Only named bridges are added, so a later report of the same object under its generic
            ' name stops at the check near the top.
            If InStr(fptr, "Bridge") > 0 Then strDestroyedBridges = strDestroyedBridges & fptr & "|"
        End If

        ' From here errors are skipped, so a failed insert does not stop the order updates and
        ' cargo rows, and ErrorHandler is no longer reached.
        On Error Resume Next
        ExecuteDBCommand(item, SQlString, False)


        ' Recon fails only when the unit is shot down or crashes, not when it is destroyed on the
        ' ground or by a chute event.
        If strAction = "shot down by" Or strAction = "crashed" Then
            SQlString = "UPDATE Mission_Recon SET Recon_Success = 0 WHERE Recon_Unit = '" & strSQLquote(strGroupName) & "' AND Mission_Name = '" & strSQLquote(StrMissionName) & "';"
            ExecuteDBCommand(item, SQlString, True)
        End If

        ' Seconds from the mission start to the loss; only drops due at or after it are marked
        ' failed, e.g. a loss at 600 s fails an order with Drop_ETA 900 and keeps one with 300.
        Dim SupplayETA As Integer = modUtilities.intMissionIntervalSeconds(strLastMissionSequenceNumber, EventTime)

        'Flag supply drops as unsuccessful if the flight is shot down or crashes.  
        If strAction = "shot down by" Or strAction = "crashed" Then
            SQlString = "UPDATE Supply_Drop_Orders SET Drop_Success = 0 WHERE Transport_Flight = '" & strSQLquote(strGroupName) & "' AND Mission_Name = '" & strSQLquote(StrMissionName) & "' AND Drop_ETA >= " & SupplayETA & ";"
            ExecuteDBCommand(item, SQlString, True)
        End If

        'Flag para drops as unsuccessful if the flight is shot down or crashes.  
        If strAction = "shot down by" Or strAction = "crashed" Then
            SQlString = "UPDATE Paratrooper_Assault_Orders SET Drop_Success = 0 WHERE Transport_Flight = '" & strSQLquote(strGroupName) & "' AND Mission_Name = '" & strSQLquote(StrMissionName) & "' AND Drop_ETA >= " & SupplayETA & ";"
            ExecuteDBCommand(item, SQlString, True)
        End If

        ' Combined units also get the raw line registered as a loss.
        If isCombinedUnit(strGroupName) Then registerCULoss(item, strLine)

        'Iterate through the transporting_group for each group record associated
        'with the transporting_group and register the event for each object.
        'Chute events skip this loop, since the transport itself is not lost.
        SQlString = "SELECT * FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strSQLquote(StrMissionName) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Transporting_Group = '" & strSQLquote(strGroupName) & "' AND ObjMissionData.Quantity > 0 AND Object_Specifications.Object_Class <> 'SAC' AND Object_Specifications.Object_Class <> 'SACE';"
        openDBRecordset(item, rsTemp, SQlString)

        ' strGroupName now takes each carried group's name; a group "abc" with Quantity 3 yields
        ' rows for "abc0", "abc1" and "abc2", using the carrier's action, actor and coordinates.
        Do While rsTemp.EOF = False And strAction <> "parachute destroyed by"
            strGroupName = rsTemp.Fields("Obj_Group_Name").Value
            intTargetQty = rsTemp.Fields("Quantity").Value

            For intIndex = 0 To intTargetQty - 1
                strTarget = strGroupName & intIndex

                If CrashingLand Then
                    SQlString = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(strTarget) & "', '" & strSQLquote(strGroupName) & "', '" & strAction & "', '', '', '" & strSQLquote(StrMissionName) & "', '" & CInt(fptrYaxis) & "', '" & CInt(fptrXaxis) & "', '" & Format(EventTime, "HH:mm:ss") & "')"
                Else
                    SQlString = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote(strTarget) & "', '" & strSQLquote(strGroupName) & "', '" & strAction & "', '" & strSQLquote(strActor) & "', '" & strSQLquote(strActorGroupName) & "', '" & strSQLquote(StrMissionName) & "', '" & CInt(fptrYaxis) & "', '" & CInt(fptrXaxis) & "', '" & Format(EventTime, "HH:mm:ss") & "')"
                End If

                ' Carried objects count as lost airframes like the carrier itself.
                strAirframesLost = strAirframesLost & strTarget & "|"
                ExecuteDBCommand(item, SQlString, True)
            Next intIndex

            rsTemp.MoveNext()

        Loop

        ' The recordset is closed only on this path; the handler below does not close it.
        rsTemp.Close()
        Exit Sub

ErrorHandler:
        MessageBox("modMissionAnalyzer.subActionEvent: " & Err.Number & " " & Err.Description, vbCritical)
    End Sub


    ''' <summary>
    ''' Parses a damage line and, when landing penalties are on and the damaged object is an
    ''' aircraft of a known unit, delays that airframe one mission with an explanatory message.
    ''' </summary>
    Private Sub subDelayDamagedAirframe(ByVal item As Integer, ByVal strLine As String)

        Dim MessageText, action, strGroupName, strActionType As String
        Dim isSubTarget As Boolean
        Dim fptrXaxis, fptrYaxis As Double
        Dim EventTime As Date
        Dim supplayETA As Integer

        Try
            Dim items() As String = strLogFields(strLine)
            EventTime = CDate(Trim(Replace(items(0), "\t", "")))
            action = Trim(Replace(items(1), "\t", ""))
            ' The unstripped field is kept because its last character gives the aircraft's index
            ' and the pilot lookup matches on it.
            Dim fptrOrig As String = action
            Dim fptr1 As String = action
            If InStr(action, "(") > 0 Then
                fptr1 = Trim(Left(action, InStr(action, "(") - 1))
                action = Left(action, InStr(action, "(") - 1)
            End If
            subGetProperName(item, action, isSubTarget)
            If action = HOSTRUNWAY Then Exit Sub
            strGroupName = getGroupName(action, isSubTarget)

            fptrXaxis = CDbl(items(UBound(items) - 1))
            fptrYaxis = CDbl(items(UBound(items)))
            ' Damage from landscape counts as a landing accident; any other source counts as
            ' combat.
            If InStr(strLine, "damaged by landscape") > 0 Then
                strActionType = "landing accident"
            Else
                strActionType = "combat action"
            End If
            supplayETA = modUtilities.intMissionIntervalSeconds(strLastMissionSequenceNumber, EventTime)

            'An additional responsibility of this sub is to delay damaged aircraft for one mission
            If CS_Landing_Penalties = 1 And hashUnit.ContainsKey(strGroupName) And isSubTarget Then
                Dim SEU As SE_Unit = CType(hashUnit.Item(strGroupName), SE_Unit)

                ' The last character is read as a zero-based index and shown one higher in the
                ' message, so a final "2" gives "aircraft 3"; a non-digit raises and is reported
                ' by the Catch.
                Dim iteration As Integer = CInt(Right(fptrOrig, 1))

                Dim pName As String = strGetPilotByAircraft(fptrOrig)
                ' AI pilots are named by the unit's skill level instead of a pilot name.
                If InStr(pName, "AI") > 0 Then pName = "AI (" & strSkillText(SEU.Skill) & ")"

                MessageText = strAlignment(SEU.Nationality) & " aircraft " & (iteration + 1) & " of " & SEU.Unit_Name & " (" & SEU.Verbose_Type & ") piloted by " & pName & " has sustained damage in a " & LCase(strActionType) & " and will be delayed one additional mission before returning to combat status."

                Call subAddPenaltyToAirframe(SEU, iteration, MessageText)

                ' The updated unit is stored back under the same key after the penalty is applied.
                hashUnit.Item(strGroupName) = SEU

            End If

        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subDelayDamagedAirframe: " & Err.Number & " " & Err.Description, 16)

        End Try

    End Sub

End Module
