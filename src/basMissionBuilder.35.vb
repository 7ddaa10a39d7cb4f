Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    ''' <summary>
    ''' Builds the chief entries and waypoint routes for a sea group. It writes one chief per ship,
    ''' and each ship follows the group's NewWaypoints route with its own dispersion offset; it also
    ''' records each chief-to-group mapping. If the group leads a task force, the route text of its
    ''' last ship is passed to subInitiateSubordinateSeaMission for every subordinate group. Output
    ''' is appended to the shared strings strMissionChiefs, strMissionChiefList and, for MySQL
    ''' extended inserts, strSQLUNM. Errors are shown in a message box and not rethrown.
    ''' </summary>
    Private Sub subInitiateSeaMission(ByVal item As Integer, ByVal strObjGroupName As String, ByVal strNationality As String, ByVal strObjClass As String, ByVal intQuantity As Integer, ByVal strStart_X As String, ByVal strStart_Y As String, ByVal strMobile As String, ByVal intSkill As Integer, ByVal dblRangeRemaining As Double)

        Dim X As Integer, strKey As String, _
        strLeaderNewWayPt As String, strSubordinateNewWayPt As String, _
        strChiefName As String, strChiefMission As String, _
        dblOrientation As Double, _
        strSQL As String, strLeaderUnitName As String

        Dim dblKo As Double, dblSpeed As Double, _
        intDamage As Double, dblFuel As Double

        Dim varTmp_1 As String, varTmp_2 As String, varTmp_3 As String, _
        varTmp_6 As String, _
        varTmp_7 As String, varTmp_9 As String, _
        rsWay As New ADODB.Recordset, rsSub As New ADODB.Recordset, varEnd_X As String, varEnd_Y As String, dblDistance As Double, varStart_X As String, varStart_Y As String, _
        varWay_X_Axis As String, varWay_Y_Axis As String

        Try

            ' The rows are read in the order the recordset returns them, and that order is taken
            ' as the route order.
            strSQL = "SELECT * FROM NewWaypoints WHERE Mission_Nbr = '" & strThisMissionSequenceNumber & "' AND Unit_Group = '" & strObjGroupName & "'"
            modDB.openDBRecordset(item, rsWay, strSQL)

            ' With no waypoint rows, or with a quantity of zero, no chief is written; the
            ' orientation update below can still run whenever rows exist.
            If rsWay.EOF = False And intQuantity > 0 Then

                ' The key is the padded start point joined by "|". Every unit whose padded start
                ' is the same shares one counter.
                strKey = strPad(CDbl(strStart_X)) & "|" & strPad(CDbl(strStart_Y))

                ' The first unit at a point gets 0 and each later one gets 1, 2 and so on. The
                ' counter is kept across calls and is shared with the subordinate and rail
                ' builders.
                If hashSurfaceStart.ContainsKey(strKey) = False Then
                    hashSurfaceStart(strKey) = 0
                Else
                    'X instance of unit(unit ship) has the same initial WayPt as older unit
                    hashSurfaceStart(strKey) += 1
                End If
                varStart_X = strStart_X
                varStart_Y = strStart_Y

                ' The per-point counter and the start coordinates go to subSetInitialWaypoint once
                ' for the whole group, before each ship is dispersed.
                subSetInitialWaypoint(hashSurfaceStart(strKey), varStart_X, varStart_Y)

                ' The group's fuel and damage feed the NROF field of every chief line below.
                getShipDamageValues(strObjGroupName, dblFuel, intDamage)

                dblSpeed = dblShipSpeedFactor(dblFuel)

                For X = 0 To intQuantity - 1

                    varWay_X_Axis = varStart_X
                    varWay_Y_Axis = varStart_Y
                    ' intChief is module-wide, so chief names stay unique across all groups, for
                    ' example 7_Chief and then 8_Chief.
                    strChiefName = intChief & "_Chief"
                    intChief = intChief + 1

                    ' The chief line holds the name, mobile form, nationality code, a fixed 0,
                    ' skill and the NROF value. It also reads Fuel from whatever row rsUnits is
                    ' currently on.
                    strChiefMission = "  " & strChiefName & " " & strMobile & " " & intNationality(strNationality) & " 0" & " " & intSkill & " " & strNROF(dblFuel, intDamage, rsUnits.Fields("Fuel").Value) & vbNewLine

                    ' This is reset for each ship, so after the loop it holds only the last ship's
                    ' route, which is the text the subordinates copy.
                    strSubordinateNewWayPt = ""

                    ' Offsets the start by ship index X so that the ships of one group get
                    ' separate coordinates.
                    subDisperseUnit(varWay_X_Axis, varWay_Y_Axis, "0", X, strObjClass)

                    'do leader unit (ship #1)
                    varTmp_7 = varWay_X_Axis
                    ' The route's Delay is read from the first row only; later legs are written
                    ' with 0.
                    varTmp_9 = varWay_Y_Axis
                    varTmp_3 = rsWay.Fields("Delay").Value

                    Do While rsWay.EOF = False

                        ' The current position line gets its trailing fields once it is known
                        ' whether another waypoint follows.
                        varTmp_6 = "  " & strPad(varWay_X_Axis) & " " & strPad(varWay_Y_Axis) & " 120.00"

                        ' Advancing first lets each leg take its speed from the next row, the
                        ' point being steered to.
                        rsWay.MoveNext()

                        ' Each non-final point gets the delay, the fixed 2 and the speed of the
                        ' leg that starts there.
                        If rsWay.EOF = False Then
                            '================================================================================
                            strSubordinateNewWayPt = strSubordinateNewWayPt & varTmp_6 & " " & varTmp_3 & " 2 " & strShipSpeed(rsWay.Fields("Way_Speed").Value) & vbNewLine
                            varTmp_7 = varWay_X_Axis
                            varTmp_9 = varWay_Y_Axis
                            varEnd_X = rsWay.Fields("Way_X_Axis").Value
                            varEnd_Y = rsWay.Fields("Way_Y_Axis").Value

                            dblDistance = dblGetDistance(varTmp_7, varTmp_9, varEnd_X, varEnd_Y)

                            ' Long legs get an extra point placed before the destination. dblKo is
                            ' the share of the leg run first: with a distance of 10000 and an end
                            ' length of 2000 it is 0.8, so the point lies 80% of the way along.
                            ' That point carries the same delay and speed as the leg.
                            If dblDistance >= SHIP_SPEEDGOVERNOR_SEG_LENGTH Then
                                dblKo = (dblDistance - SHIP_SPEEDGOVERNOR_END_LENGTH) / dblDistance
                                varTmp_1 = strPad(varTmp_7 + (dblKo * (varEnd_X - varTmp_7)))
                                varTmp_2 = strPad(varTmp_9 + (dblKo * (varEnd_Y - varTmp_9)))

                                strLeaderNewWayPt = "  " & varTmp_1 & " " & varTmp_2 & " 120.00 " & varTmp_3 & " 2 " & strShipSpeed(rsWay.Fields("Way_Speed").Value)
                                strSubordinateNewWayPt = strSubordinateNewWayPt & strLeaderNewWayPt & vbNewLine
                                varTmp_7 = varTmp_1
                                varTmp_9 = varTmp_2
                            End If
                            '================================================================================
                            varWay_X_Axis = rsWay.Fields("Way_X_Axis").Value
                            ' The next row becomes the current position and is dispersed just
                            ' below with the same index X, so each ship keeps its own offset along
                            ' the whole route.
                            varWay_Y_Axis = rsWay.Fields("Way_Y_Axis").Value
                            'Calculate coordinates for ship #2 in the group
                            subDisperseUnit(varWay_X_Axis, varWay_Y_Axis, "0", X, strObjClass)
                            varTmp_3 = "0"
                        Else
                            ' The final point has no delay or speed fields.
                            strSubordinateNewWayPt = strSubordinateNewWayPt & varTmp_6 & vbNewLine
                        End If

                    Loop
                    '________________________________________________
                    'end leader unit processing
                    '________________________________________________
                    'associate subs with their leader
                    rsWay.MoveFirst()

                    ' With fuel tracking on, each ship's route is cut to what dblRangeRemaining
                    ' allows before it is stored.
                    If CS_Track_Fuel_Consumption = 1 Then
                        subTruncateWaypointsByRange(strSubordinateNewWayPt, dblRangeRemaining)
                    End If
                    strMissionChiefs = strMissionChiefs & strChiefMission

                    ' Each chief gets its own "[N_Chief_Road]" section followed by its waypoint
                    ' lines.
                    strMissionChiefList = strMissionChiefList & "[" & strChiefName & "_Road]" & vbNewLine & strSubordinateNewWayPt

                    '==============================================================================
                    'chiefs mapping
                    If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
                        ' For MySQL with extended inserts, each value tuple is appended to
                        ' strSQLUNM with a trailing comma; otherwise each mapping row is inserted
                        ' at once.
                        strSQLUNM = strSQLUNM & "('" & strObjGroupName & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                    Else
                        strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission)" & _
                        " VALUES ('" & strObjGroupName & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                        Call ExecuteDBCommand(item, strSQL, True)
                    End If
                    '==============================================================================
                Next X
            End If

            ' After the MoveFirst above, the orientation comes from the first row, so MoveLast
            ' does not change the value written.
            If rsWay.EOF = False Then
                dblOrientation = rsWay.Fields("Orientation").Value
                rsWay.MoveLast()
                ' The orientation is stored against this group's record for strLastMissionName.
                strSQL = "UPDATE ObjMissionData SET Start_Orientation = " & dblOrientation & _
                " WHERE Obj_Group_Name = '" & strObjGroupName & "' AND Mission_Name = '" & strLastMissionName & "'"
                Call ExecuteDBCommand(item, strSQL, True)
            End If

            rsWay.Close()

            '***********************************************************************
            'if leader of group, find and process subordinates
            '***********************************************************************
            If strSubordinateNewWayPt <> "" AndAlso strUnitRelationship(item, strObjGroupName, strThisMissionSequenceNumber, strLeaderUnitName) = "Leader" Then

                ' This runs only if a route was built. strLeaderUnitName is used uninitialised in
                ' the relationship call and then as Task_Force_Name here, so the query uses
                ' whatever value it holds after that call. It selects the subordinate groups of
                ' that task force that have the same nationality and ships left, ordered by group
                ' name.
                strSQL = "SELECT Task_Forces.Unit_Group_Name, ObjMissionData.Quantity, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, Object_Specifications.Mobile, ObjMissionData.Skill, ObjMissionData.Fuel, Object_Specifications.Object_Class, Object_Specifications.Fuel_Capacity, Object_Specifications.Range, Object_Specifications.Number_Name" & _
                " FROM Task_Forces,ObjMissionData,Object_Specifications" & _
                " WHERE Task_Forces.Mission_Sequence = '" & strThisMissionSequenceNumber & "' AND Task_Forces.Task_Force_Name = '" & strLeaderUnitName & "' AND Task_Forces.Nationality = '" & strNationality & "' AND Task_Forces.Task_Force_Rank = '" & "Subordinate" & "'" & _
                " AND ObjMissionData.Quantity>0 AND Task_Forces.Unit_Group_Name=ObjMissionData.Obj_Group_Name AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND ObjMissionData.Mission_Name='" & _
                strLastMissionName & "'" & " ORDER BY Unit_Group_Name;"

                openDBRecordset(item, rsSub, strSQL)

                Do While rsSub.EOF = False
                    ' Range is the fuel fraction, divided by a tenth of the global multiplier,
                    ' times Range times 1000. For example, fuel 50 of 100, a multiplier of 10 and
                    ' a Range of 200 give 0.5 / 1 * 200 * 1000 = 100000.
                    dblRangeRemaining = CDbl(rsSub.Fields("Fuel").Value) / CDbl(rsSub.Fields("Fuel_Capacity").Value) / (CS_Global_Fuel_Consumption_Multiplier / 10) * CDbl(rsSub.Fields("Range").Value) * 1000

                    ' Each subordinate receives the leader's last-ship route and the leader's
                    ' orientation.
                    Call subInitiateSubordinateSeaMission(item, _
                    rsSub.Fields("Unit_Group_Name").Value, _
                    strNationality, _
                    rsSub.Fields("Object_Class").Value, _
                    rsSub.Fields("Quantity").Value, _
                    rsSub.Fields("Start_X_Axis").Value, _
                    rsSub.Fields("Start_Y_Axis").Value, _
                    dblOrientation, _
                    rsSub.Fields("Mobile").Value, _
                    rsSub.Fields("Skill").Value, _
                    strSubordinateNewWayPt, _
                    dblRangeRemaining)

                    rsSub.MoveNext()
                Loop
                rsSub.Close()
            End If

        Catch ex As Exception
            MessageBox("basMissionBuilder.subInitiateSeaMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        Finally
            ' State above 0 means the recordset is open. rsWay is already closed on the normal
            ' path, and this check prevents a second close.
            If rsWay.State > 0 Then rsWay.Close()
            If rsSub.State > 0 Then rsSub.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Builds chiefs for a subordinate sea group by copying the leader's route text. Every point is
    ''' shifted by the offset between this ship's dispersed start and the leader's first point, so
    ''' the group keeps its position relative to the leader. Delay, speed and the other fields of
    ''' each leader line are copied unchanged. It shares intChief, hashSurfaceStart and the output
    ''' strings with subInitiateSeaMission.
    ''' </summary>
    Private Sub subInitiateSubordinateSeaMission(ByVal item As Integer, ByVal strSubordinateUnit As String, ByVal strNationality As String, ByVal strObjClass As String, ByVal intQuantity As Integer, ByVal strStart_X As String, ByVal strStart_Y As String, ByVal dblOrientation As Double, ByVal strMobile As String, ByVal intSkill As Integer, ByVal strLeaderWP As String, ByVal dblRange As Double)

        'X is the index for the number of units being initiated
        Dim X As Integer, strKey As String, _
        strSubordinateNewWayPt As String, _
        strChiefName As String, strChiefMission As String, _
        strTasks() As String, strItem() As String, strSQL As String, _
        strSubordinateUnit_Name As String

        Dim Y As Integer, intCount As Integer, dblDeltaX As Double, dblDeltaY As Double, _
        intDamage As Double, dblFuel As Double

        Dim varTmp_4 As String, varTmp_5 As String, _
        varStart_X As String, varStart_Y As String, _
        varWay_X_Axis As String, varWay_Y_Axis As String

        Try

            ' Fuel truncation below works on this copy, once for all ships of the group.
            strSubordinateNewWayPt = strLeaderWP

            ' This uses the same shared start-point counter as the leader builder.
            strKey = strPad(CDbl(strStart_X)) & "|" & strPad(CDbl(strStart_Y))

            If hashSurfaceStart.ContainsKey(strKey) = False Then
                hashSurfaceStart(strKey) = 0
            Else
                hashSurfaceStart(strKey) += 1 'X instance of unit(unit ship) has the same initial WayPt as older unit
            End If

            varStart_X = strStart_X
            varStart_Y = strStart_Y

            subSetInitialWaypoint(hashSurfaceStart(strKey), varStart_X, varStart_Y)

            If CS_Track_Fuel_Consumption = 1 Then
                subTruncateWaypointsByRange(strSubordinateNewWayPt, dblRange)
            End If

            getShipDamageValues(strSubordinateUnit, dblFuel, intDamage)

            For X = 0 To intQuantity - 1

                varWay_X_Axis = varStart_X
                varWay_Y_Axis = varStart_Y
                strChiefName = intChief & "_Chief"
                intChief = intChief + 1

                strChiefMission = "  " & strChiefName & " " & strMobile & " " & intNationality(strNationality) & " 0" & " " & intSkill & " " & strNROF(dblFuel, intDamage, rsUnits.Fields("Fuel").Value) & vbNewLine

                varTmp_5 = ""

                ' Disperses this ship's start by its index.
                subDisperseUnit(varWay_X_Axis, varWay_Y_Axis, "0", X, strObjClass)

                'get units relative disposition to leader unit
                strTasks = strSubordinateNewWayPt.Split(Chr(13))
                ' vbNewLine is CR LF, so after the split on CR every element except the first
                ' starts with LF. Splitting a line on spaces puts x and y at indexes 2 and 3,
                ' followed by 120.00, delay, 2 and speed.
                strItem = strTasks(0).Split(" ")

                ' This is the ship's offset from the leader's first point. A start of (5200,5900)
                ' against (5000,6000) gives (200,-100), which is added to every later point.
                dblDeltaX = (varWay_X_Axis - strItem(2))
                dblDeltaY = (varWay_Y_Axis - strItem(3))

                strSubordinateUnit_Name = strItem(4)

                varTmp_4 = "  " & strPad(varWay_X_Axis) & " " & strPad(varWay_Y_Axis) & " "

                ' The first line uses this ship's own start with the leader's fields 4 to 7.
                varTmp_4 = varTmp_4 & strItem(4) & " " & strItem(5) & " " & strItem(6) & " " & strItem(7) & vbNewLine

                varTmp_5 = varTmp_4

                ' Because each line ends in vbNewLine, the last element holds only the trailing
                ' LF, and stopping at the upper bound minus one skips it.
                For Y = 1 To strTasks.GetUpperBound(0) - 1
                    strItem = strTasks(Y).Split(" ")

                    varWay_X_Axis = strItem(2)
                    varWay_Y_Axis = strItem(3)
                    ' Each leader point is dispersed for this ship's index and then shifted by the
                    ' start offset.
                    subDisperseUnit(varWay_X_Axis, varWay_Y_Axis, "0", X, strObjClass)
                    varWay_X_Axis = strPad(varWay_X_Axis + dblDeltaX)
                    varWay_Y_Axis = strPad(varWay_Y_Axis + dblDeltaY)
                    varTmp_4 = "  " & varWay_X_Axis & " " & varWay_Y_Axis
                    ' Copies every remaining field, so the final point, which has only 120.00,
                    ' keeps that short form.
                    For intCount = 4 To strItem.GetUpperBound(0)
                        varTmp_4 = varTmp_4 & " " & strItem(intCount)
                    Next
                    varTmp_4 = varTmp_4 & vbNewLine
                    varTmp_5 = varTmp_5 & varTmp_4
                Next Y

                strMissionChiefs = strMissionChiefs & strChiefMission

                strMissionChiefList = strMissionChiefList & "[" & strChiefName & "_Road]" & vbNewLine & varTmp_5

                '==============================================================================
                'chiefs mapping
                If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
                    strSQLUNM = strSQLUNM & "('" & strSubordinateUnit & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                Else
                    strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSubordinateUnit & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
                '==============================================================================
            Next X

            ' Runs once after all ships and writes the orientation given by the leader.
            strSQL = "UPDATE ObjMissionData SET Start_Orientation = " & dblOrientation & _
            " WHERE Obj_Group_Name = '" & strSubordinateUnit & "' AND Mission_Name = '" & strLastMissionName & "'"
            Call ExecuteDBCommand(item, strSQL, True)

        Catch ex As Exception
            MessageBox("basMissionBuilder.subInitiateSubordinateSeaMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one chief for a rail group when intQuantity is above zero. It follows a rail route
    ''' found using highways, bridges and ground data loaded for the group's NewWaypoints. If a load
    ''' fails or no route is found, it shows a message and returns without writing a chief or
    ''' mapping, but intChief and the start counter have already advanced by then. Otherwise the
    ''' route is optionally cut by range and appended to the shared chief strings, with the same
    ''' mapping write as the sea builders.
    ''' </summary>
    Private Sub subInitiateRailMission(ByVal item As Integer, ByVal strObjGroupName As String, ByVal strNationality As String, ByVal strObjClass As String, ByVal intQuantity As Integer, ByVal strStart_X As String, ByVal strStart_Y As String, ByVal strMobile As String, ByVal strNumberName As String, ByVal dblRangeRemaining As String)

        Dim strKey As String, strChiefName As String, _
        strChiefMission As String, strSQL As String, _
        bolHighways As Boolean, bolBridges As Boolean, bolGMO As Boolean, bolRail As Boolean

        Dim Temp_X As String, Temp_Y As String, varStart_X As String, varStart_Y As String, strRailWP As String, _
        strConvoyWP As String, rsWaypoints As New ADODB.Recordset

        Try

            'get requested route from NewWayPoints
            strSQL = "SELECT * FROM NewWaypoints WHERE Mission_Nbr = '" & strThisMissionSequenceNumber & "' AND Unit_Group = '" & strObjGroupName & "'"
            openDBRecordset(item, rsWaypoints, strSQL)

            If rsWaypoints.EOF = False And intQuantity > 0 Then

                '==================================================================================
                'mark for _RAIL in case _HWY mission file already exists

                CGM_Mode_Requested = "RAIL"
                ' Both mode globals are set before any loader runs, and they stay set after this
                ' method returns.
                CURRENT_CGM_VALUE = 3
                bolHighways = loadHighways(item)
                bolBridges = loadBridges(item)
                bolGMO = loadGMO(CommanderGMO, rsWaypoints)

                ' The route search runs only if highways, bridges and the ground data for these
                ' waypoints all loaded; strRailWP is then used as the route.
                If bolHighways = True And bolBridges = True And bolGMO = True Then
                    bolRail = isInitiateComplexGroundMission(strNumberName, strRailWP, strNationality)
                Else
                    bolRail = False
                End If

                strKey = strPad(CDbl(strStart_X)) & "|" & strPad(CDbl(strStart_Y))

                ' Only the shared counter is advanced here, with no subInitiateWaypoint call, so
                ' later units starting at the same point see this one counted.
                If hashSurfaceStart.ContainsKey(strKey) = False Then
                    hashSurfaceStart(strKey) = 0
                Else
                    hashSurfaceStart(strKey) += 1 'X instance of unit(unit ship) has the same initial WayPt as older unit
                End If

                Temp_X = strPad(CDbl(strStart_X))
                Temp_Y = strPad(CDbl(strStart_Y))
                varStart_X = Temp_X
                varStart_Y = Temp_Y

                strChiefName = intChief & "_Chief"
                intChief = intChief + 1

                ' The rail chief line has no skill or NROF fields.
                strChiefMission = "  " & strChiefName & " " & getCombinedMobileForm(1, strObjClass, strMobile) & " " & _
                intNationality(strNationality) & vbNewLine

                If bolRail = True Then
                    ' strMakeWP turns the rail route and the padded start into waypoint text.
                    strConvoyWP = strMakeWP(strRailWP, varStart_X, varStart_Y)
                Else
                    MessageBox("basMissionBuilder.subInitiateRailMission: cannot establish rail route!", MsgBoxStyle.Critical)
                    rsWaypoints.Close()
                    Exit Sub
                End If

                If CS_Track_Fuel_Consumption = 1 Then
                    ' dblRangeRemaining is a String in this method and is passed on as it is.
                    subTruncateWaypointsByRange(strConvoyWP, dblRangeRemaining)
                End If

                strMissionChiefs = strMissionChiefs & strChiefMission

                strMissionChiefList = strMissionChiefList & "[" & strChiefName & "_Road]" & vbNewLine & strConvoyWP

                '==============================================================================
                'chiefs mapping
                If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
                    strSQLUNM = strSQLUNM & "('" & strObjGroupName & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                Else
                    strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission)" & _
                    " VALUES ('" & strObjGroupName & "', '" & strChiefName & "', '" & strNationality & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
                '==============================================================================
            End If

            ' The recordset is closed here on the normal path, and in the failure branch above.
            rsWaypoints.Close()

        Catch ex As Exception
            MessageBox("basMissionBuilder.subInitiateRailMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

End Module
