' Moves one unit, the current row of rsUnits, along its stored waypoints for a time step of
' intDuration seconds, and writes the result back to the mission database. Travel time builds up
' leg by leg from each leg's distance and a speed: sea units take it from the waypoint capped by
' the group's speed profile, other units from their hourly Speed. Running out of time or fuel, a
' bridge, or a destroyed bridge can cut a leg short, and subFindLocation then places the unit
' partway along it. Waypoints passed get Reached = 1 and waypoints backed out of get Reached = 0,
' so later calls see the progress. Units with no waypoints to follow only get recon analysis and
' idle fuel use, and afterwards missions may be truncated and subordinate task force waypoints
' deleted.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module basMissionBuilder

    ''' <summary>
    ''' Works on whatever row rsUnits is positioned on, so the caller must move rsUnits to the unit
    ''' first; item is passed through to every database call. intDuration is the length of the step
    ''' in seconds.
    ''' </summary>
    Private Sub subAdvanceUnit(ByVal item As Integer, ByVal intDuration As Integer)

        'Advance this unit to a new location based on its speed

        Dim taskForce As SE_TaskForceMember
        Dim rsWaypoint As ADODB.Recordset = New ADODB.Recordset

        Try

            ' Despite their names, intDistance and intTotalDistanceToWaypoint hold elapsed
            ' seconds, not distance; dblMoveDistance and dblDistance hold map distance, and speeds
            ' are distance per second.
            Dim dblDeltaX As Double
            Dim dblDeltaY As Double
            Dim dblAngle As Double
            Dim dblMovementMultiplier As Double
            Dim dblMoveDistance As Double
            Dim dblFuelDistance As Double
            Dim dblDistance As Double
            Dim dblPrevSpeed As Double
            Dim dblSpeed As Double
            Dim dblWaypointSpeed As Double
            Dim dblSpeedToStartOfTransit As Double
            Dim intDistance As Integer
            Dim intBridgeID As Integer
            Dim intTotalDistanceToWaypoint As Integer
            Dim intRange As Integer
            Dim intMaxFuel As Integer
            Dim intOrientation As Integer
            Dim intIdleUse As Integer
            Dim intFuelUsed As Integer
            Dim intUnitDelay As Integer
            Dim intFuel As Integer
            Dim intSuppliesUsed As Integer
            Dim strWaypointQuery As String
            Dim strClassTerrainCode As String
            Dim strUsingTransport As String
            Dim strGroupName As String
            Dim strGroupSQL As String
            Dim strMissionSQL As String
            Dim strCode As String
            Dim strClass As String
            Dim strStartY As String
            Dim strStartX As String
            Dim strEndY As String
            Dim strEndX As String
            Dim strPrevX As String
            Dim strPrevY As String
            Dim strXbar As String
            Dim strYbar As String
            Dim strUpdate As String
            Dim shipSpeedProfile As SE_MaxSpeedProfile

            ' Only the first letter of the class matters here: "S" picks the sea multiplier and
            ' anything else the ground one, with nationality "R" choosing the allied value over
            ' the axis one.
            strClass = UCase(VB.Left(rsUnits.Fields("Object_Class").Value, 1))
            If strClass = "S" Then
                If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
                    dblMovementMultiplier = ALLIED_SEA_MOVEMENT_MULTIPLIER
                Else
                    dblMovementMultiplier = AXIS_SEA_MOVEMENT_MULTIPLIER
                End If
            Else
                If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
                    dblMovementMultiplier = ALLIED_GROUND_MOVEMENT_MULTIPLIER
                Else
                    dblMovementMultiplier = AXIS_GROUND_MOVEMENT_MULTIPLIER
                End If
            End If

            intFuel = CInt(rsUnits.Fields("Fuel").Value) '=daily fuel use
            intRange = CInt(rsUnits.Fields("Range").Value)
            intMaxFuel = CInt(rsUnits.Fields("Fuel_Capacity").Value)
            strCode = CStr(rsUnits.Fields("Object_Class").Value)
            strGroupName = CStr(rsUnits.Fields("Obj_Group_Name").Value)
            ' Single quotes are doubled so the names can be embedded in the SQL string literals
            ' built below.
            strGroupSQL = Replace(strGroupName, "'", "''")
            strMissionSQL = Replace(strLastMissionName, "'", "''")

            ' Ordering by Way_Nbr lets the loop walk the route in sequence and step back with
            ' MovePrevious when it has to retreat.
            strWaypointQuery = "SELECT * FROM Waypoints WHERE " & "Mission_Name = '" & strMissionSQL & "' AND " & "Unit_Group = '" & strGroupSQL & "' " & "ORDER BY Way_Nbr"
            Call modDB.openDBRecordset(item, rsWaypoint, strWaypointQuery)
            ' A group listed in strRollingStopTrains, which uses "|" as a terminator, is handled
            ' like a unit with no waypoints and stays in place.
            If Not rsWaypoint.EOF And InStr(strRollingStopTrains, strGroupName & "|") < 1 Then
                ' Only the lowest-numbered waypoint is checked; if it is already reached, the sub
                ' returns at once, skipping the position, fuel, truncation and task force updates
                ' below.
                If CObj(rsWaypoint.Fields("Reached").Value) = 1 Then
                    rsWaypoint.Close()
                    Exit Sub
                End If

                ' intDistance counts seconds used so far in this step, starting at zero.
                intDistance = 0 'distance traveled this move
                strStartX = CStr(rsUnits.Fields("Start_X_Axis").Value)
                strStartY = CStr(rsUnits.Fields("Start_Y_Axis").Value)
                strPrevX = strStartX : strPrevY = strStartY
                ' "120.0" converts to 120 with CInt, which is not negative, so the transport
                ' branch further down cannot fire on the first leg.
                strUsingTransport = "120.0" 'WHY??

                ' If no profile exists, a message is shown and shipSpeedProfile stays unset, but
                ' processing still continues.
                If hashShipSpeedProfile.ContainsKey(strGroupName) Then
                    shipSpeedProfile = hashShipSpeedProfile(strGroupName)
                Else
                    MessageBox("basMissionBuilder.subAdvanceUnit: cannot find speed profile for Chief " & strGroupName & ": " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
                End If

                ' For sea units the starting speed is the lower of the first waypoint's Way_Speed
                ' and the profile's limit at time zero.
                If Left$(strCode, 1) = "S" Then
                    dblPrevSpeed = CDbl(rsWaypoint.Fields("Way_Speed").Value)
                    dblSpeed = dblMaxSpeedFromProfile(intDistance, shipSpeedProfile)
                    dblPrevSpeed = Math.Min(dblPrevSpeed, dblSpeed) 'take care of unlimited speed
                Else
                    ' Speed is stored per hour; dividing by 3600 gives distance per second to
                    ' match the time bookkeeping.
                    dblPrevSpeed = CDbl(rsUnits.Fields("Speed").Value) / 3600
                    dblSpeed = dblPrevSpeed
                End If

                ' Each pass handles the leg from the current start point to the waypoint under the
                ' cursor. Most exits are by Exit Do; EOF ends the loop once the last waypoint is
                ' reached in time.
                Do Until intDistance > intDuration Or rsWaypoint.EOF
                    strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                    strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                    strClassTerrainCode = CStr(rsWaypoint.Fields("Terrain").Value)
                    If Left$(strCode, 1) = "S" Then
                        dblWaypointSpeed = CDbl(rsWaypoint.Fields("Way_Speed").Value)
                    Else
                        dblWaypointSpeed = rsUnits.Fields("Speed").Value / 3600.0
                    End If
                    ' A negative terrain code marks a bridge, whose ID is recovered as -code - 1;
                    ' for example, terrain -5 gives bridge 4. Non-negative codes give the marker
                    ' -99.
                    If CInt(strClassTerrainCode) < 0 Then
                        intBridgeID = -CInt(strClassTerrainCode) - 1
                    Else
                        intBridgeID = -99
                    End If

                    dblDistance = dblGetDistance(strStartX, strStartY, strEndX, strEndY)

                    'if the speed this time is less than last time, then the speed profile must be used to calculate
                    'transit time, otherwise, use the transit time based on the slower of the previous speed or the 
                    'next maximum speed based on the new distance to consider traveling at the more constrained speed
                    'for a shorter distance traveled to the waypoint
                    intTotalDistanceToWaypoint = CInt(Math.Round(dblDistance / dblPrevSpeed)) 'seconds between waypoints
                    ' The profile speed at the expected arrival time is compared with the current
                    ' speed. If it is lower, the leg speed becomes the average; for example, 10
                    ' and 6 give 8, and the transit time is recomputed. dblPrevSpeed keeps this
                    ' value for later legs.
                    dblSpeedToStartOfTransit = dblMaxSpeedFromProfile(intDistance + intTotalDistanceToWaypoint, shipSpeedProfile)
                    If dblSpeed <> dblSpeedToStartOfTransit And dblSpeedToStartOfTransit < dblPrevSpeed Then
                        dblPrevSpeed = (dblPrevSpeed + dblSpeedToStartOfTransit) / 2
                        intTotalDistanceToWaypoint = CInt(Math.Round(dblDistance / dblPrevSpeed))
                    End If
                    ' Supplies needed for the whole leg decide below whether the unit can finish
                    ' it on its remaining fuel.
                    intSuppliesUsed = intSupplyUseByDistance(dblDistance, intRange, intMaxFuel, strCode, rsUnits.Fields("Obj_Nationality").Value)

                    ' A stop happens when finishing the leg would use up the remaining time, or
                    ' when fuel tracking is on and the fuel left is less than the leg needs.
                    If intDistance + intTotalDistanceToWaypoint >= intDuration Or _
                        (CS_Track_Fuel_Consumption = 1 And intFuel < intSuppliesUsed) Then 'unit will stop here
                        ' The partial move is the distance coverable in the remaining seconds, but
                        ' at least the minimum separation and no further than the minimum
                        ' separation short of the waypoint. For example, with 100 s left at speed
                        ' 5, a 2000 leg and a separation of 100: Min(1900, Max(500, 100)) = 500.
                        dblMoveDistance = Min(dblGetDistance(strStartX, strStartY, strEndX, strEndY) - dblMinWaypointSeparation, _
                                            Max(CInt((intDuration - intDistance) * dblPrevSpeed), CInt(dblMinWaypointSeparation)))
                        If CS_Track_Fuel_Consumption = 1 And intFuel < intSuppliesUsed Then '20060207 - Also track unit fuel
                            ' The reachable distance scales Range × 1000 by the fraction of
                            ' capacity left, divided by the movement and global fuel multipliers
                            ' over 10, with the minimum separation as a floor.
                            dblFuelDistance = Max(CInt(dblMinWaypointSeparation), CInt((intFuel / intMaxFuel) * (intRange * 1000) / (dblMovementMultiplier * CS_Global_Fuel_Consumption_Multiplier / 10)))
                            dblMoveDistance = Min(CInt(dblMoveDistance), CInt(dblFuelDistance))
                        End If
                        ' The stop would fall on a bridge, so the unit backs off instead. Each
                        ' preceding waypoint with terrain <= 0 is set back to unreached and
                        ' becomes the start, the waypoint where the walk stops is also reset, and
                        ' the one before it becomes the end.
                        If intBridgeID >= 0 Then
                            Do While (rsWaypoint.Fields("Terrain").Value <= 0)
                                rsWaypoint.MovePrevious()
                                strUpdate = "UPDATE Waypoints SET Reached = 0 " & _
                                "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                                    "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                                Call modDB.ExecuteDBCommand(item, strUpdate, True)
                                strStartX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                                strStartY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            Loop
                            rsWaypoint.MovePrevious()
                            strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            ' The offset is half the leg, clamped between one and two minimum
                            ' separations, measured from the start away from the bridge.
                            dblMoveDistance = Max(dblMinWaypointSeparation, Min(2 * dblMinWaypointSeparation, dblGetDistance(strStartX, strStartY, strEndX, strEndY) / 2.0))
                        ElseIf CInt(strUsingTransport) < 0 Then 'another unit in that transport has already moved and is still "transporting" this unit, so mark the next upcoming waypoint as reached
                            strStartX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strStartY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            strUpdate = "UPDATE Waypoints SET Reached = 1 " & _
                            "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                                "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                            Call modDB.ExecuteDBCommand(item, strUpdate, True)
                            rsWaypoint.MoveNext()
                            strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            dblMoveDistance = Max(dblMinWaypointSeparation, Min(2 * dblMinWaypointSeparation, dblGetDistance(strStartX, strStartY, strEndX, strEndY) / 2.0))
                        End If
                        ' Sets strXbar and strYbar to the point dblMoveDistance along the line
                        ' from start toward end.
                        Call subFindLocation(dblMoveDistance, strStartX, strStartY, strEndX, strEndY, strXbar, strYbar)
                        If CS_Track_Fuel_Consumption = 1 Then '20060207 - Also track unit fuel
                            ' On a partial move, fuel is debited only for the distance actually
                            ' covered, never below zero.
                            intFuel = Max(0, intFuel - intSupplyUseByDistance(dblMoveDistance, intRange, intMaxFuel, strCode, rsUnits.Fields("Obj_Nationality").Value))
                        End If
                        Exit Do
                    End If

                    ' The whole leg was completed in time, so its seconds and its full supply cost
                    ' are booked.
                    intDistance = intDistance + intTotalDistanceToWaypoint
                    If CS_Track_Fuel_Consumption = 1 Then '20060207 - Also track unit fuel
                        intFuel = Max(0, intFuel - intSuppliesUsed)
                    End If
                    ' Units of class "VSP" are excluded from recon analysis; others are analysed
                    ' over the leg's start and end times and coordinates.
                    If rsUnits.Fields("Object_Class").Value <> "VSP" Then
                        Call subAnalyzeEnemyReconPoint(item, intDistance - intTotalDistanceToWaypoint, intDistance, strStartX, strStartY, strEndX, strEndY)
                    End If

                    ' The waypoint delay acts as an earliest departure time, not an added wait.
                    ' For example, an arrival at 300 s with a 10 minute delay gives Max(300, 600)
                    ' = 600.
                    intUnitDelay = rsWaypoint.Fields("Delay").Value * 60 'convert minutes to seconds
                    If intUnitDelay > 0 Then intDistance = Max(intDistance, intUnitDelay)
                    ' The bridge check uses the time after the delay, so a bridge destroyed while
                    ' the unit waits still blocks it.
                    If isBridgeDestroyed(item, intBridgeID, intDistance) = True Then
                        ' AbsolutePosition is 1-based, so 2 means the bridge is at the second
                        ' waypoint and there is only one waypoint to fall back to. The unit is
                        ' placed near the bridge point on the leg back toward the first waypoint.
                        If rsWaypoint.AbsolutePosition = 2 Then 'special handling in case bridge at first waypoint destroyed
                            strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            rsWaypoint.MovePrevious()
                            strStartX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strStartY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            dblMoveDistance = Max(dblMinWaypointSeparation, Min(2 * dblMinWaypointSeparation, dblGetDistance(strStartX, strStartY, strEndX, strEndY) / 2.0))
                            Call subFindLocation(dblMoveDistance, strEndX, strEndY, strStartX, strStartY, strXbar, strYbar)
                            Exit Do 'patch(?) to ensure unit does not remain in transport when tranport's bridge is destroyed
                        End If
                        ' Otherwise the waypoint before the broken bridge is set back to unreached
                        ' and becomes the end, the one before that becomes the start, and the unit
                        ' is placed near the end, facing back along that leg.
                        rsWaypoint.MovePrevious()
                        strUpdate = "UPDATE Waypoints SET Reached = 0 " & _
                        "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                            "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                        Call modDB.ExecuteDBCommand(item, strUpdate, True)
                        strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                        strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                        rsWaypoint.MovePrevious()
                        strStartX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                        strStartY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                        dblMoveDistance = Max(dblMinWaypointSeparation, Min(2 * dblMinWaypointSeparation, dblGetDistance(strStartX, strStartY, strEndX, strEndY) / 2.0))
                        Call subFindLocation(dblMoveDistance, strEndX, strEndY, strStartX, strStartY, strXbar, strYbar)
                        Exit Do
                    End If

                    ' Time ran out exactly on arrival. If the arrival point is a bridge, the same
                    ' back-off as in the early-stop branch applies; otherwise the unit sits on the
                    ' waypoint.
                    If intDistance >= intDuration Then
                        If intBridgeID >= 0 Then
                            Do While (rsWaypoint.Fields("Terrain").Value <= 0)
                                rsWaypoint.MovePrevious()
                                strUpdate = "UPDATE Waypoints SET Reached = 0 " & _
                                "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                                    "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                                Call modDB.ExecuteDBCommand(item, strUpdate, True)
                                strStartX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                                strStartY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            Loop
                            rsWaypoint.MovePrevious()
                            strEndX = CStr(rsWaypoint.Fields("Way_X_Axis").Value)
                            strEndY = CStr(rsWaypoint.Fields("Way_Y_Axis").Value)
                            dblMoveDistance = Max(dblMinWaypointSeparation, Min(2 * dblMinWaypointSeparation, dblGetDistance(strStartX, strStartY, strEndX, strEndY) / 2.0))
                            Call subFindLocation(dblMoveDistance, strStartX, strStartY, strEndX, strEndY, strXbar, strYbar)
                            Exit Do
                        Else
                            ' Arriving with no time left still counts the waypoint as reached.
                            strUpdate = "UPDATE Waypoints SET Reached = 1 " & _
                            "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                                "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                            Call modDB.ExecuteDBCommand(item, strUpdate, True)
                            strXbar = strEndX : strYbar = strEndY
                            Exit Do
                        End If
                    Else
                        ' Time remains, so the waypoint is reached and becomes the next leg's
                        ' start. The previous start is kept in strPrevX and strPrevY for the
                        ' orientation calculation.
                        strUpdate = "UPDATE Waypoints SET Reached = 1 " & _
                        "WHERE Mission_Name = '" & strMissionSQL & "' AND Unit_Group = '" & strGroupSQL & "' AND " & _
                            "Way_Nbr = " & rsWaypoint.Fields("Way_Nbr").Value
                        Call modDB.ExecuteDBCommand(item, strUpdate, True)
                        strPrevX = strStartX : strPrevY = strStartY
                        strStartX = strEndX : strStartY = strEndY
                        ' The terrain code is carried into the next pass, where a negative value
                        ' triggers the transport branch.
                        strUsingTransport = strClassTerrainCode
                        strXbar = strEndX : strYbar = strEndY
                        ' Advancing here is what lets the loop move on to the next leg.
                        rsWaypoint.MoveNext()
                    End If
                Loop
                ' Only classes starting with "R" get an orientation, taken from the direction
                ' between the last start point and the final position.
                If Left$(CStr(rsUnits.Fields("Object_Class").Value), 1) = "R" Then
                    dblDeltaX = CDbl(strXbar) - CDbl(strPrevX)
                    dblDeltaY = CDbl(strYbar) - CDbl(strPrevY)
                    dblAngle = dblConvertAtan2Angle(Math.Atan2(dblDeltaY, dblDeltaX))
                    intOrientation = CInt(dblAngle)
                    ' Units carried by this group with Quantity > 0 are moved to the same
                    ' coordinates, so they stay with their carrier.
                    strUpdate = "UPDATE ObjMissionData " & _
                    "SET Start_X_Axis = '" & strXbar & "', " & _
                        "Start_Y_Axis = '" & strYbar & "', " & _
                        "Start_Orientation = " & intOrientation & " " & _
                    "WHERE Mission_Name = '" & strMissionSQL & "' AND " & _
                        "(Obj_Group_Name = '" & strGroupSQL & "' OR " & _
                            "(Transporting_Group = '" & strGroupSQL & "' AND " & _
                            "Quantity > 0))"
                Else
                    strUpdate = "UPDATE ObjMissionData " & _
                    "SET Start_X_Axis = '" & strXbar & "', " & _
                        "Start_Y_Axis = '" & strYbar & "' " & _
                    "WHERE Mission_Name = '" & strMissionSQL & "' AND " & _
                        "(Obj_Group_Name = '" & strGroupSQL & "' OR " & _
                            "(Transporting_Group = '" & strGroupSQL & "' AND " & _
                            "Quantity > 0))"
                End If
                Call modDB.ExecuteDBCommand(item, strUpdate, True)
                If CS_Track_Fuel_Consumption = 1 Then '20060207 - Also track unit fuel
                    ' Fuel used is the stored fuel minus what is left, raised to at least the idle
                    ' use so every unit pays at least its idle cost. The result is floored at
                    ' zero. Only the group's own rows are updated, not transported units.
                    intFuelUsed = CInt(rsUnits.Fields("Fuel").Value) - intFuel
                    intFuelUsed = Math.Max(intFuelUsed, intIdleSupplyUse(strCode, intMaxFuel)) 'fixup damaged/retreating units that didn't use their idle fuel
                    intFuel = Math.Max(0, CInt(rsUnits.Fields("Fuel").Value) - intFuelUsed)
                    strUpdate = "UPDATE ObjMissionData " & _
                    "SET Fuel = " & intFuel & " " & _
                    "WHERE Mission_Name = '" & strMissionSQL & "' AND " & _
                        "Obj_Group_Name = '" & strGroupSQL & "' AND " & _
                        "Quantity > 0"
                    Call modDB.ExecuteDBCommand(item, strUpdate, True)
                End If
            Else
                ' Without waypoints to follow, recon is analysed at a fixed point over the whole
                ' step, from second 0 to intDuration.
                If CS_Dynamic_Reconnaissance = 1 Then Call subAnalyzeEnemyReconPoint(item, 0, intDuration, CStr(rsUnits.Fields("Start_X_Axis").Value), CStr(rsUnits.Fields("Start_Y_Axis").Value), CStr(rsUnits.Fields("Start_X_Axis").Value), CStr(rsUnits.Fields("Start_Y_Axis").Value))
                If CS_Track_Fuel_Consumption = 1 Then '20060207 - Also track unit fuel
                    ' A stationary unit still burns its idle supply, passed with the unit's
                    ' details to subSubtractIdleUse to write back.
                    intIdleUse = intIdleSupplyUse(strCode, intMaxFuel)
                    intFuel = Max(0, intFuel - intIdleUse)
                    subSubtractIdleUse(item, CStr(rsUnits.Fields("Obj_Group_Name").Value), CStr(rsUnits.Fields("Obj_Nationality").Value), strCode, CStr(rsUnits.Fields("Transporting_Group").Value), CInt(rsUnits.Fields("Quantity").Value), CStr(rsUnits.Fields("Start_X_Axis").Value), CStr(rsUnits.Fields("Start_Y_Axis").Value), intIdleUse, intFuel)
                End If
            End If
            ' Truncation runs after the recordset is closed and marks every waypoint of the group
            ' reached, so later calls exit early at the first-waypoint check.
            rsWaypoint.Close()
            If CS_Truncate_Sea_Missions = 1 And Left$(CStr(rsUnits.Fields("Object_Class").Value), 1) = "S" Then
                strUpdate = "UPDATE Waypoints SET Reached = 1 " & _
                "WHERE Mission_Name = '" & strMissionSQL & "' AND " & _
                    "Unit_Group = '" & strGroupSQL & "';"
                Call modDB.ExecuteDBCommand(item, strUpdate, True)
            End If
            ' Ground truncation covers every class whose first letter is neither "S" nor "P".
            If CS_Truncate_Ground_Missions = 1 And Not (Left$(CStr(rsUnits.Fields("Object_Class").Value), 1) = "S") And Not (Left$(CStr(rsUnits.Fields("Object_Class").Value), 1) = "P") Then
                strUpdate = "UPDATE Waypoints SET Reached = 1 " & _
                "WHERE Mission_Name = '" & strMissionSQL & "' AND " & _
                    "Unit_Group = '" & strGroupSQL & "';"
                Call modDB.ExecuteDBCommand(item, strUpdate, True)
            End If

            ' The task force lookup key is the group name and nationality joined by "^", unlike
            ' the plain group name used for the speed profile.
            strGroupName = CStr(rsUnits.Fields("Obj_Group_Name").Value & "^" & rsUnits.Fields("Obj_Nationality").Value)
            If hashTaskForceMember.ContainsKey(strGroupName) Then
                taskForce = hashTaskForceMember(strGroupName)
                ' For a group ranked "Subordinate", all its waypoints for this mission are deleted
                ' after it moves.
                If taskForce.Rank = "Subordinate" Then 'delete all waypoint detail
                    strUpdate = "DELETE " & strSQLglob(item) & " FROM Waypoints " & _
                    "WHERE " & _
                    "Mission_Name = '" & strMissionSQL & "' AND " & _
                    "Unit_Group = '" & strGroupSQL & "';"
                    Call modDB.ExecuteDBCommand(item, strUpdate, True)
                End If
            End If

        Catch ex As Exception
            ' Any error shows the Err details and closes the waypoint recordset if it is still
            ' open. Database updates made before the error are not rolled back.
            MessageBox("basMissionBuilder.subAdvanceUnit: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            If rsWaypoint.State > 0 Then rsWaypoint.Close()
        End Try

    End Sub

End Module
