Option Strict Off
Option Explicit On

Imports ADODB
''' <summary>
''' Builds mission text for the mobile group on which the shared recordset rsUnits is positioned. It
''' reads the group's unreached waypoints, turns them into a waypoint list split into segments at
''' terrain markers, and appends chief definitions and road sections to the shared strings
''' strMissionChiefs and strMissionChiefList. Groups with no waypoints are handed to separate
''' initiate routines chosen by object class, and a destroyed bridge near a segment start or too
''' short a list makes the group stationary instead. Every chief created advances the shared
''' intChief counter and records a name mapping, and a group leading a task force then starts its
''' subordinates on the same waypoint list.
''' </summary>
Module basMissionBuilder
	
	''' <summary>
	''' Works on the current rsUnits row; item selects the user configuration and the database
	''' connection passed to every database call. Any exception is caught and shown as a message,
	''' and strings appended before the failure stay appended.
	''' </summary>
	Private Sub subMakeMobile(ByVal item As Integer)
		Dim number As Double
		Dim terrain As Integer
		Dim fuel As Double
		Dim maxamount As Double
		Dim intWP As Integer
		Dim dSpeed As Double
		Dim km As Double
		Dim hill As Double
		Dim elevation As Double
		Dim orientation As Double
		Dim cnt As Integer
		Dim i As Integer
		Dim element As Integer
		' Holds the group's unreached waypoints in Way_Nbr order; each normal exit path closes it
		' before leaving.
		Dim rsWay As New Recordset
		Dim strSQL As String
		' Grows into segment headers (position, speed field, delay, point count, name or ship
		' speed) each followed by its terrain point lines; subordinate groups receive the finished
		' text.
		Dim strWaypointList As String = ""
		Dim strFirstWaypoint As String = ""
		Dim strLine As String = ""
		Dim intSurfaceX As String
		Dim intSurfaceY As String
		Dim StrBuffer As String = ""
		Dim strLastX As String = ""
		Dim strLastY As String = ""
		
		Dim strWaypoint As String
		Dim strWeather As String = ""
		Dim strPreviousMission As String = ""
		Dim strMobile As String = ""
		Dim bolTerrainChanged As Boolean = False
		Dim strChiefType As String
		Dim strEndAltitude As String = ""
		
		' Subordinate groups of the task force, read only when this group is a leader.
		Dim rsSub As New Recordset
		Dim strStartingPositions As String
		Dim strLeadChiefName As String
		Dim strWaypointCount As String
		
		Dim strLaneStart As String = ""
		Dim intCount1 As Integer
		Dim combUnit As SE_CombinedUnit
		Dim intCurrentStrength As Integer
		Dim intMaxStrength As Integer
		Dim remainingFuel As Double
		Dim n As Integer
		Dim array() As String
		Dim group As String
		Dim member As String
		Dim mobile As String
		Dim strMemberMobile As String
		Dim strWPMember As String
		
		Try
            ' Get length of one element (or hex)
            Select Case UCase(Left(rsUnits.Fields.Item("Object_Class").Value, 1))
                ' Sea classes use the sea multiplier and all others the ground multiplier;
                ' nationality "R" picks the allied value, any other nationality the axis value.
                Case "S"
                    Select Case UCase(rsUnits.Fields("Obj_Nationality").Value)
                        Case "R"
                            number = ALLIED_SEA_MOVEMENT_MULTIPLIER
                        Case Else
                            number = AXIS_SEA_MOVEMENT_MULTIPLIER
                    End Select

                Case Else
                    Select Case UCase(rsUnits.Fields("Obj_Nationality").Value)
                        Case "R"
                            number = ALLIED_GROUND_MOVEMENT_MULTIPLIER
                        Case Else
                            number = AXIS_GROUND_MOVEMENT_MULTIPLIER
                    End Select

            End Select

            ' Fuel share times range in metres, scaled by the global consumption setting and
            ' divided by the multiplier: Fuel 50, capacity 100, setting 10, Range 200, multiplier
            ' 2 gives 0.5 / 1 * 200 * 1000 / 2 = 50000. These are Double divisions, so a zero
            ' capacity yields infinity or NaN rather than an error.
            fuel = CDbl(rsUnits.Fields.Item("Fuel").Value) / CDbl(rsUnits.Fields.Item("Fuel_Capacity").Value) / (CS_Global_Fuel_Consumption_Multiplier / 10) * CDbl(rsUnits.Fields.Item("Range").Value) * 1000 / number

            ' Get the mobility
            strSQL = "SELECT * FROM Waypoints WHERE Mission_Name = '" & strLastMissionName & "' " & "AND Unit_Group = '" & rsUnits.Fields.Item("Obj_Group_Name").Value & "' " & "AND Reached = 0 ORDER BY Way_Nbr"
            ' Only waypoints with Reached = 0 for this group in strLastMissionName are read,
            ' ordered by Way_Nbr, so the loops below walk the remaining route in order.
            openDBRecordset(item, rsWay, strSQL)

            ' Each branch here ends in Exit Try, which leaves the whole Try block, so a group
            ' without waypoints never reaches the subordinate handling at the end.
            If rsWay.EOF Then
                rsWay.Close()
                ' If the mobile element does not have any waypoints, go to either the subInitiateSeaMission(), subInitiateRailMission(), or subInitiateGroundMission() sub.

                Select Case UCase(Left(rsUnits.Fields.Item("Object_Class").Value, 1))

                    Case "S" ' Sea mission
                        subInitiateSeaMission(item, rsUnits.Fields.Item("Obj_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsUnits.Fields.Item("Object_Class").Value, rsUnits.Fields.Item("Quantity").Value, rsUnits.Fields.Item("Start_X_Axis").Value, rsUnits.Fields.Item("Start_Y_Axis").Value, rsUnits.Fields.Item("Mobile").Value, rsUnits.Fields.Item("Skill").Value, fuel)

                    Case "R" ' Rail mission
                        subInitiateRailMission(item, rsUnits.Fields.Item("Obj_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsUnits.Fields.Item("Object_Class").Value, rsUnits.Fields.Item("Quantity").Value, rsUnits.Fields.Item("Start_X_Axis").Value, rsUnits.Fields.Item("Start_Y_Axis").Value, rsUnits.Fields.Item("Mobile").Value, rsUnits.Fields.Item("Number_Name").Value, fuel)

                    Case Else
                        ' Check if the element is a combined unit

                        Dim key As String
                        key = rsUnits.Fields.Item("Obj_Group_Name").Value
                        ' A combined unit whose current strength is below its maximum gets the
                        ' damaged-unit mission; a full-strength one falls through to the standard
                        ' ground mission.
                        If hashCombinedUnit.ContainsKey(key) Then
                            combUnit = CType(hashCombinedUnit.Item(key), SE_CombinedUnit)

                            ' If it is a combined unit, and its strength is reduced, then
                            ' initiate a special combined group mission
                            If combUnit.CurrentStrength < combUnit.MaxStrength Then
                                ' Exit Try here also skips the standard ground mission call that
                                ' follows.
                                subInitiateDamagedCUMission(item, rsUnits.Fields.Item("Obj_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsUnits.Fields.Item("Object_Type").Value, rsUnits.Fields.Item("Object_Class").Value, rsUnits.Fields.Item("Quantity").Value, rsUnits.Fields.Item("Start_X_Axis").Value, rsUnits.Fields.Item("Start_Y_Axis").Value, rsUnits.Fields.Item("Mobile").Value, rsUnits.Fields.Item("Number_Name").Value, fuel)
                                Exit Try
                            End If
                        End If
                        ' Otherwise initiate a standard mission
                        subInitiateGroundMission(item, rsUnits.Fields.Item("Obj_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsUnits.Fields.Item("Object_Type").Value, rsUnits.Fields.Item("Object_Class").Value, rsUnits.Fields.Item("Quantity").Value, rsUnits.Fields.Item("Start_X_Axis").Value, rsUnits.Fields.Item("Start_Y_Axis").Value, rsUnits.Fields.Item("Mobile").Value, rsUnits.Fields.Item("Number_Name").Value, fuel)

                End Select

                ' Exit the sub
                Exit Try
            Else

                ' Place the starting positions for the AI database
                strStartingPositions = strPad(rsUnits.Fields.Item("Start_X_Axis").Value) & "|" & strPad(rsUnits.Fields.Item("Start_Y_Axis").Value)

                ' This loop will perform every time a change in terrain has been encountered

                ' Determine the initial waypoint for the surface component
                intSurfaceX = rsUnits.Fields.Item("Start_X_Axis").Value
                ' The start coordinates are copied into string variables and handed, with the
                ' start index, to subSetInitialWaypoint before any header uses them.
                intSurfaceY = rsUnits.Fields.Item("Start_Y_Axis").Value

                ' Counts groups sharing the same padded "X|Y" start: the first stores 0 and each
                ' later one adds 1, so three groups starting at one spot get 0, 1 and 2.
                If hashSurfaceStart.ContainsKey(strStartingPositions) = False Then
                    hashSurfaceStart.Item(strStartingPositions) = 0
                Else
                    hashSurfaceStart.Item(strStartingPositions) += 1
                End If

                ' Setting surface lane and point starting waypoint
                subSetInitialWaypoint(hashSurfaceStart.Item(strStartingPositions), intSurfaceX, intSurfaceY)

                ' Place the header for this waypoint set
                ' The strWaypointList variable incorporates the waypoint header, and all waypoints for each unit
                ' so each category delay needs its own equation.
                If UCase(Left(rsUnits.Fields.Item("Object_Class").Value, 1)) = "R" Then

                    ' Railcars, 20 km/h
                    strFirstWaypoint = "  " & strPad(intSurfaceX) & " " & strPad(intSurfaceY) & " 20.00 " & CInt(rsWay.Fields.Item("Delay").Value) & " NNN " & rsUnits.Fields.Item("Number_Name").Value & vbNewLine

                ElseIf UCase(Left(rsUnits.Fields("Object_Class").Value, 1)) = "S" Then

                    'get the average damage of the ship
                    getShipDamageValues(rsUnits.Fields("Obj_Group_Name").Value, remainingFuel, maxamount)

                    ' Ship headers end with a speed instead of the unit name: the smaller of (1 -
                    ' remainingFuel) * Speed / 3600 and the waypoint's Way_Speed. With
                    ' remainingFuel 0.25 and Speed 36000 that is 7.5, so a Way_Speed of 5 wins.
                    Dim strTheHeader As Object = "  " & strPad(intSurfaceX) & " " & strPad(intSurfaceY) & " 120.00 " & CInt(rsWay.Fields.Item("Delay").Value) & " NNN "
                    'ships, speeds up to 120 knots
                    strFirstWaypoint = strTheHeader & strShipSpeed(Math.Min((1 - remainingFuel) * rsUnits.Fields("Speed").Value / 3600, rsWay.Fields("Way_Speed").Value)) & vbNewLine
                Else
                    ' Rail headers carry 20.00 and others 120.00 in the speed field; in every
                    ' header "NNN" is a placeholder for the segment's point count, filled in after
                    ' the inner loop.
                    strFirstWaypoint = "  " & strPad(intSurfaceX) & " " & strPad(intSurfaceY) & " 120.00 " & CInt(rsWay.Fields.Item("Delay").Value) & " NNN " & rsUnits.Fields.Item("Number_Name").Value & vbNewLine
                End If

                ' Distances are measured from the last emitted point, starting at the surface
                ' start, so a first waypoint sitting on the start is skipped.
                strLastX = strPad(intSurfaceX)

                strLastY = strPad(intSurfaceY)

                ' Determine the subgroups for this group
                ' Insert the formation first
                Do While Not rsWay.EOF

                    ' Initialize the counters
                    intWP = 1
                    ' Each pass of the outer loop builds one segment; intWP starts at 1 to count
                    ' the header line.
                    strLine = ""

                    ' Place the termination value into strLine if the unit does not continue
                    ' Determine whether we are still on the same line

                    Do While Not rsWay.EOF

                        ' Points closer than dblMinWaypointSeparation are dropped; strLastX and
                        ' strLastY change only when a point is emitted, so a run of close points
                        ' is measured against the same point.
                        If dblGetDistance(strLastX, strLastY, rsWay.Fields.Item("Way_X_Axis").Value, rsWay.Fields.Item("Way_Y_Axis").Value) < dblMinWaypointSeparation Then

                            rsWay.MoveNext()

                        Else

                            ' The terrain code is negated and shifted before the bridge check,
                            ' e.g. Terrain 3 becomes -4.
                            terrain = 0 - CInt(rsWay.Fields.Item("Terrain").Value) - 1

                            ' Check for bridge
                            ' If form is mobile and new terrain is bridge then
                            If isBridgeDestroyed(item, terrain, 0) = True Then
                                ' A destroyed bridge while the current segment has at most one
                                ' point makes the whole group stationary and leaves the method at
                                ' once, skipping subordinate handling.
                                If intWP <= 2 Then
                                    hill = rsWay.Fields.Item("Way_X_Axis").Value - rsUnits.Fields.Item("Start_X_Axis").Value
                                    km = rsWay.Fields.Item("Way_Y_Axis").Value - rsUnits.Fields.Item("Start_Y_Axis").Value
                                    ' hill is the x offset and km the y offset from the start, so
                                    ' a waypoint straight up the y axis gives Atan2(100, 0) = pi/2
                                    ' before conversion.
                                    elevation = dblConvertAtan2Angle(System.Math.Atan2(km, hill))
                                    Call subMakeStationary(item, 0, elevation)
                                    rsWay.Close()
                                    Exit Sub
                                Else
                                    ' Later in a segment, the route ends here: the partial segment
                                    ' is still appended, then the outer loop stops, and the
                                    ' blocking waypoint is not consumed.
                                    bolTerrainChanged = True
                                    Exit Do
                                End If
                            End If

                            ' Terrain 120 closes the segment without emitting or consuming the
                            ' record; intWP still counts it, so a header, three points and the
                            ' marker give a count of 5.
                            If rsWay.Fields.Item("Terrain").Value = 120 Then
                                intWP = intWP + 1
                                Exit Do
                            Else
                                strLine = strLine & "  " & strPad(rsWay.Fields.Item("Way_X_Axis").Value) & " " & strPad(rsWay.Fields.Item("Way_Y_Axis").Value) & " " & strPad(rsWay.Fields.Item("Terrain").Value) & vbNewLine

                                ' Else assign rs to the variables lastx and lasty
                                strLastX = strPad(rsWay.Fields.Item("Way_X_Axis").Value)
                                strLastY = strPad(rsWay.Fields.Item("Way_Y_Axis").Value)

                                ' increment the counter
                                intWP = intWP + 1

                                ' move to the next position in the recordset
                                rsWay.MoveNext()
                            End If
                        End If
                    Loop

                    ' A segment ended by running out of waypoints gets no marker count, e.g. a
                    ' header plus three points gives 4.
                    strFirstWaypoint = Replace(strFirstWaypoint, "NNN", intWP)

                    ' Set the first waypoint to the waypoint header plus the first terrain points
                    strWaypointList = strWaypointList & strFirstWaypoint & strLine
                    ' Jump out of the loop if the termination point has been encountered
                    If bolTerrainChanged = True Then
                        ' The route stops after the segment holding the blocked bridge.
                        Exit Do
                    End If

                    ' Check to determine  whether a secondary waypoint exists
                    If Not rsWay.EOF Then

                        ' Introduce a new waypoint if the terrain type changes
                        If UCase(Left(rsUnits.Fields.Item("Object_Class").Value, 1)) = "S" Then

                            ' On this path the current record is always the Terrain 120 marker
                            ' that closed the segment, so it becomes the next segment's header.
                            Dim strTheHeader As Object = "  " & strPad(rsWay.Fields.Item("Way_X_Axis").Value) & " " & strPad(rsWay.Fields.Item("Way_Y_Axis").Value) & " 120.00 " & CInt(rsWay.Fields.Item("Delay").Value) & " NNN "
                            'ships, speeds up to 120 knots
                            strFirstWaypoint = strTheHeader & strShipSpeed(Math.Min((1 - remainingFuel) * rsUnits.Fields("Speed").Value / 3600, rsWay.Fields("Way_Speed").Value)) & vbNewLine
                        Else
                            ' Non-ship headers here put the terrain value in the field the first
                            ' header filled with 120.00.
                            strFirstWaypoint = "  " & strPad(rsWay.Fields.Item("Way_X_Axis").Value) & " " & strPad(rsWay.Fields.Item("Way_Y_Axis").Value) & " " & strPad(rsWay.Fields.Item("Terrain").Value) & " " & CInt(rsWay.Fields.Item("Delay").Value) & " NNN " & rsUnits.Fields.Item("Number_Name").Value & vbNewLine
                        End If

                        ' Consumes the marker so the next inner loop starts at the following
                        ' waypoint.
                        rsWay.MoveNext()

                        If rsWay.EOF Then
                            ' When the marker was the last waypoint, its Orientation is kept for
                            ' subordinates and its position is added as a final point; stepping
                            ' forward again restores EOF so both loops end. On any other route
                            ' orientation stays at its default of 0.
                            rsWay.MovePrevious()
                            orientation = rsWay.Fields.Item("Orientation").Value
                            strWaypointList = strWaypointList & "  " & strPad(rsWay.Fields.Item("Way_X_Axis").Value) & " " & strPad(rsWay.Fields.Item("Way_Y_Axis").Value) & " " & strPad(rsWay.Fields.Item("Terrain").Value) & vbNewLine
                            rsWay.MoveNext()
                        End If

                    End If

                Loop

                ' Fuel handling.

                If CS_Track_Fuel_Consumption = 1 Then
                    ' With fuel tracking on, the list is cut to the distance the fuel value
                    ' allows.
                    subTruncateWaypointsByRange(strWaypointList, fuel)
                End If

                ' If the group does not have any waypoints, exit the sub
                strWaypointCount = UBound(Split(strWaypointList, vbNewLine))
                ' Every line ends in vbNewLine, so the split count equals the line count: a lone
                ' header gives 1 and goes stationary, while a header plus one point gives 2 and
                ' continues.
                If strWaypointCount <= 1 Then

                    ' If the mobile element does not have any waypoints, go to subMakeStationary()
                    Call subMakeStationary(item, 0, -99)
                    rsWay.Close()

                    Exit Try

                End If

                Dim bolHash As Boolean
                ' intMaxStrength and intCurrentStrength stay 0 unless the group is combined, so
                ' the reverse branch below needs both this flag and reduced strength.
                bolHash = hashCombinedUnit.ContainsKey(rsUnits.Fields.Item("Obj_Group_Name").Value)

                ' Before making the group, we must check how many units it has and then
                ' make the chiefs accordingly
                If bolHash Then
                    combUnit = CType(hashCombinedUnit.Item(rsUnits.Fields.Item("Obj_Group_Name").Value), SE_CombinedUnit)
                    intCurrentStrength = combUnit.CurrentStrength
                    intMaxStrength = combUnit.MaxStrength
                End If

                ' For a combined unit, make the chiefs in the reverse manner
                ' So that the background image of the most combatant member
                ' is drawn last, and therefore visible

                If bolHash And intMaxStrength > intCurrentStrength And Left(rsUnits.Fields.Item("Object_Class").Value, 1) <> "R" Then
                    ' Walks member slots from the maximum strength down to 1, matching slot
                    ' numbers to the Member1 to Member12 fields.
                    For intCount1 = intMaxStrength To 1 Step -1
                        Select Case intCount1
                            Case 1
                                member = combUnit.Member1

                            Case 2
                                member = combUnit.Member2

                            Case 3
                                member = combUnit.Member3

                            Case 4
                                member = combUnit.Member4

                            Case 5
                                member = combUnit.Member5

                            Case 6
                                member = combUnit.Member6

                            Case 7
                                member = combUnit.Member7

                            Case 8
                                member = combUnit.Member8

                            Case 9
                                member = combUnit.Member9

                            Case 10
                                member = combUnit.Member10

                            Case 11
                                member = combUnit.Member11

                            Case 12
                                member = combUnit.Member12
                        End Select
                        ' Destroyed members get no chief, so intChief does not advance for them.
                        If member = COMBINED_MEMBER_DESTROYED Then
                            GoTo ContinueLoop1
                        End If

                        ' strMobileData must return at least three "|" fields (group, mobile name,
                        ' member mobile); fewer raise an index error that the outer Catch reports.
                        array = Split(strMobileData(item, member), "|")
                        group = array(0)
                        mobile = array(1)
                        strMemberMobile = array(2)
                        ' Both chiefs paths start from the surface start adjusted by
                        ' subSetInitialWaypoint.
                        strLaneStart = intSurfaceX
                        strEndAltitude = intSurfaceY

                        ' Chief names come from the shared counter, e.g. 7 gives "7_Chief" and the
                        ' road section "[7_Chief_Road]".
                        StrBuffer = intChief & "_Chief"

                        i = 1
                        ' i is 1, so each surviving member becomes a single-unit chief.
                        strWPMember = "  " & StrBuffer & " " & getCombinedMobileForm(i, strMemberMobile, group) & " " & intNationality(combUnit.Nation) & vbNewLine

                        ' Print the appropriate AI waypoints to a variable which will contain the segments for
                        ' the appropriate chief

                        strWaypoint = strMakeWP(strWaypointList, strLaneStart, strEndAltitude)

                        ' Replace the name number with the appropriate variable
                        strWaypoint = strWPChangeNumberName(strWaypoint, rsUnits.Fields.Item("Number_Name").Value, mobile)

                        ' Add the member definitions to the mission definition string
                        strMissionChiefs = strMissionChiefs & strWPMember

                        ' Add the waypoint to the mobile variable
                        strMissionChiefList = strMissionChiefList & "[" & StrBuffer & "_Road]" & vbNewLine & strDisperseWaypoints(strWaypoint, intCount1, strMemberMobile)


                        ' Write the unit name to the name of the dscg chief
                        If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                            ' For MySQL with extended inserts, a value tuple with a trailing comma
                            ' is appended to strSQLUNM for a later batched insert; otherwise the
                            ' row is inserted at once.
                            strSQLUNM &= "('" & rsUnits.Fields.Item("Obj_Group_Name").Value & "', '" & StrBuffer & "', '" & rsUnits.Fields.Item("Obj_Nationality").Value & "', '" & modCfg.User(item).TxtTheatre & "', '" & strThisMissionName & ".mis'),"
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & rsUnits.Fields.Item("Obj_Group_Name").Value & "', '" & StrBuffer & "', '" & rsUnits.Fields.Item("Obj_Nationality").Value & "', '" & modCfg.User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                            Call ExecuteDBCommand(item, strSQL, True)
                        End If

                        ' Increment the chief counter by one
                        intChief = intChief + 1
ContinueLoop1:
                    Next intCount1

                Else

                    ' Quantity is split into chiefs of at most n units each: Quantity 7 with n 3
                    ' gives chiefs of 3, 3 and 1.
                    n = getMaximumCombination(rsUnits.Fields.Item("Object_Class").Value, rsUnits.Fields.Item("Mobile").Value)
                    element = rsUnits.Fields.Item("Quantity").Value
                    strMobile = rsUnits.Fields.Item("Mobile").Value

                    Do While element <> 0
                        cnt = Min(n, element)
                        StrBuffer = intChief & "_Chief"
                        If UCase(Left(rsUnits.Fields.Item("Object_Class").Value, 1)) = "S" Then
                            ' Ship chiefs also carry " 0", the skill and a strNROF value;
                            ' remainingFuel and maxamount are set, because every sea group with
                            ' waypoints went through getShipDamageValues in the header step.
                            strMissionChiefs = strMissionChiefs & "  " & StrBuffer & " " & getCombinedMobileForm(cnt, rsUnits.Fields.Item("Object_Class").Value, strMobile) & " " & intNationality(rsUnits.Fields.Item("Obj_Nationality").Value) & " 0" & " " & rsUnits.Fields.Item("Skill").Value & " " & strNROF(remainingFuel, maxamount, rsUnits.Fields.Item("Fuel").Value) & vbNewLine
                        Else
                            strMissionChiefs = strMissionChiefs & "  " & StrBuffer & " " & getCombinedMobileForm(cnt, rsUnits.Fields.Item("Object_Class").Value, strMobile) & " " & intNationality(rsUnits.Fields.Item("Obj_Nationality").Value) & vbNewLine
                        End If


                        ' The dispersion index is the number of units already placed, giving 0, 3
                        ' and 6 in the 3, 3, 1 example.
                        strMissionChiefList = strMissionChiefList & "[" & StrBuffer & "_Road]" & vbNewLine & strDisperseWaypoints(strWaypointList, (rsUnits.Fields.Item("Quantity").Value - element), rsUnits.Fields.Item("Object_Class").Value)

                        ' Write the unit name to the name of the dscg chief
                        If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                            strSQLUNM &= "('" & rsUnits.Fields.Item("Obj_Group_Name").Value & "', '" & StrBuffer & "', '" & rsUnits.Fields.Item("Obj_Nationality").Value & "', '" & modCfg.User(item).TxtTheatre & "', '" & strThisMissionName & ".mis'),"
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & rsUnits.Fields.Item("Obj_Group_Name").Value & "', '" & StrBuffer & "', '" & rsUnits.Fields.Item("Obj_Nationality").Value & "', '" & modCfg.User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                            Call ExecuteDBCommand(item, strSQL, True)
                        End If

                        ' Reaching exactly 0 ends the loop, since cnt never exceeds what remains.
                        element = element - cnt

                        intChief = intChief + 1

                    Loop

                End If

                ' Close the current recordset
                rsWay.Close()

            End If

            ' Check all subordinate groups and
            ' write the waypoint data if any exist
            If strUnitRelationship(item, rsUnits.Fields.Item("Obj_Group_Name").Value, strThisMissionSequenceNumber, strLeadChiefName) = "Leader" Then
                ' strLeadChiefName is assigned nowhere in this method except through the
                ' strUnitRelationship call. Only Subordinate rows of that task force with Quantity
                ' above 0 in strLastMissionName are read.
                strSQL = "SELECT Task_Forces.Unit_Group_Name, ObjMissionData.Quantity, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, Object_Specifications.Mobile, ObjMissionData.Skill, ObjMissionData.Fuel, Object_Specifications.Object_Class, Object_Specifications.Fuel_Capacity, Object_Specifications.Range, Object_Specifications.Number_Name FROM Task_Forces,ObjMissionData,Object_Specifications WHERE Task_Forces.Mission_Sequence = '" & strThisMissionSequenceNumber & "' AND " & "Task_Forces.Task_Force_Name = '" & strLeadChiefName & "' AND " & "Task_Forces.Nationality = '" & rsUnits.Fields.Item("Obj_Nationality").Value & "' AND " & "Task_Forces.Task_Force_Rank = 'Subordinate' AND " & "ObjMissionData.Quantity>0 AND " & "Task_Forces.Unit_Group_Name=ObjMissionData.Obj_Group_Name AND " & "ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND " & "ObjMissionData.Mission_Name='" & strLastMissionName & "' " & "ORDER BY Unit_Group_Name;"
                openDBRecordset(item, rsSub, strSQL)
                Do While rsSub.EOF <> True

                    ' Same fuel-range formula as the leader's, without the movement multiplier:
                    ' Fuel 50, capacity 100, setting 10, Range 200 give 100000.
                    dSpeed = CDbl(rsSub.Fields.Item("Fuel").Value) / CDbl(rsSub.Fields.Item("Fuel_Capacity").Value) / (CS_Global_Fuel_Consumption_Multiplier / 10) * CDbl(rsSub.Fields.Item("Range").Value) * 1000

                    strChiefType = rsSub.Fields.Item("Object_Class").Value
                    If Left(rsSub.Fields.Item("Object_Class").Value, 1) = "S" Then
                        'object/task force is a sea group
                        subInitiateSubordinateSeaMission(item, rsSub.Fields.Item("Unit_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsSub.Fields.Item("Object_Class").Value, rsSub.Fields.Item("Quantity").Value, rsSub.Fields.Item("Start_X_Axis").Value, rsSub.Fields.Item("Start_Y_Axis").Value, orientation, rsSub.Fields.Item("Mobile").Value, rsSub.Fields.Item("Skill").Value, strWaypointList, dSpeed)

                    Else
                        ' Subordinates use the leader's nationality, waypoint list and final
                        ' orientation, plus their own start, quantity, skill and fuel range.
                        subInitiateSubordinateGroundMission(item, rsSub.Fields.Item("Unit_Group_Name").Value, rsUnits.Fields.Item("Obj_Nationality").Value, rsSub.Fields.Item("Object_Class").Value, rsSub.Fields.Item("Number_Name").Value, rsSub.Fields.Item("Quantity").Value, rsSub.Fields.Item("Start_X_Axis").Value, rsSub.Fields.Item("Start_Y_Axis").Value, orientation, rsSub.Fields.Item("Mobile").Value, rsSub.Fields.Item("Skill").Value, strWaypointList, dSpeed)
                    End If
                    rsSub.MoveNext()
                Loop
                rsSub.Close()
            End If

        Catch ex As Exception

            ' Uses the legacy Err object for the number and description; 16 is the style argument
            ' passed to the message routine.
            basMess.MessageBox("basMissionBuilder.subMakeMobile: " & Err.Number & " " & Err.Description, 16)

        End Try
		
	End Sub
End Module
