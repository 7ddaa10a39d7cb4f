' Builds ground-unit entries for the mission being generated from the NewWaypoints rows of one
' unit group: one routine handles a combined unit with one chief per surviving member slot, the
' other splits a plain group into chiefs of limited size. Both choose between the complex road
' path and a direct copy of the waypoint rows, then append a chief line to strMissionChiefs and a
' "_Road" waypoint block to strMissionChiefList. For each chief they also record a
' Unit_Name_Mapping row. After that, both write the last row's orientation back to ObjMissionData
' for the previous mission. A leader group then starts each of its subordinate groups with its own
' waypoint text and orientation. The chief counter intChief and the start-point counter
' hashSurfaceStart are shared across calls, so chief names and start offsets keep counting across
' every group built for a mission.
Partial Module basMissionBuilder

    '--- Initiate Complex or Ground Mission

    Private Sub subInitiateDamagedCUMission(ByVal item As Integer, _
                                      ByVal strObjGroupName As String, _
                                      ByVal strNationality As String, _
                                      ByVal strObjType As String, _
                                      ByVal strObjClass As String, _
                                      ByVal intQuantity As Integer, _
                                      ByVal strStart_X As String, _
                                      ByVal strStart_Y As String, _
                                      ByVal strMobile As String, _
                                      ByVal strNumberName As String, _
                                      ByVal dblRangeRemaining As String)
        ' Builds one chief per member slot of a combined unit that is not marked destroyed, each
        ' with quantity 1. Any exception in the body is caught at the end and reported in a
        ' message box, so chiefs, list text and mapping rows appended before the failure stay in
        ' the module-level strings.
        Try

            Dim dblOrientation As Double
            Dim rstWaypoints As New ADODB.Recordset
            Dim rstObjMissionData As New ADODB.Recordset
            Dim blnRoads As Boolean
            Dim blnBridges As Boolean
            Dim blnGMO As Boolean
            Dim blnComplex As Boolean

            Dim strName As String
            Dim strMember As String
            Dim strMemberData As String
            Dim strWaypointName As String
            Dim strChiefData As String
            Dim strSubWaypoints As String
            Dim strVariedWaypoint As String
            Dim intMember As Integer
            Dim intGroupSize As Integer '--- Combined unit group size
            Dim strWaypoints As String
            Dim strWaypoint As String
            Dim strStartKey As String
            Dim strChiefGroupName As String
            Dim intMaxSize As Integer
            Dim intSubQuantity As Integer
            Dim strIndex As String
            Dim strGroupName As String
            Dim strSQL As String
            Dim dblNewFuel As Double
            Dim hcu As SE_CombinedUnit = Nothing
            Dim strCmbMemberName As String
            Dim strCmbMemberDetail As String()
            Dim strCmbMemberNumberName As String
            Dim strCmbMemberHealth As String

            ' The combined-unit record supplies both strength figures and the member strings read
            ' by the slot loop below.
            hcu = hashCombinedUnit.Item(strObjGroupName)

            intGroupSize = hcu.CurrentStrength
            ' The member loop runs over MaxStrength slots rather than CurrentStrength, because
            ' destroyed members keep their slot and are skipped by the COMBINED_MEMBER_DESTROYED
            ' test.
            intMaxSize = hcu.MaxStrength

            '--- Initiate a GROUP OF CUs unit mission

            strSQL = "SELECT * FROM NewWaypoints " & _
            "WHERE Mission_Nbr = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "' " & _
            "AND Unit_Group = '" & Replace(strObjGroupName, "'", "''") & "'"

            ' This one recordset is walked once per chief and rewound after each walk. Afterwards
            ' it is moved to its last row for the orientation update, so it must allow both
            ' forward and backward moves.
            openDBRecordset(item, rstWaypoints, strSQL)

            '--- See if any waypoints
            If Not rstWaypoints.EOF And intQuantity > 0 Then
                '--- Open GMO

                '--- Allocate CGM value once for each mission
                CURRENT_CGM_VALUE = allocateCGMValue(strObjType, strObjClass, strNationality)

                ' Complex routing is considered only when the allocated value is positive.
                ' Otherwise every chief gets a direct copy of the waypoint rows.
                If (CURRENT_CGM_VALUE > 0) Then
                    CGM_Mode_Requested = "ROAD"
                    blnRoads = loadHighways(item)
                    blnBridges = loadBridges(item)
                    blnGMO = modComplexGround.loadGMO(CommanderGMO, rstWaypoints)

                    If blnRoads And blnBridges And blnGMO Then
                        ' The complex path is tried only after highways, bridges and the GMO data
                        ' have all loaded. A failure in any one of them falls back to the direct
                        ' copy.
                        blnComplex = isInitiateComplexGroundMission(strNumberName, strName, strNationality)
                    Else
                        blnComplex = False
                    End If
                Else
                    blnComplex = False
                End If

                ' Groups that start at the same padded coordinates share one counter. The first
                ' stores 0 and each later one adds 1, so three groups starting at one point get 0,
                ' 1 and 2.
                strStartKey = strPad(CDbl(strStart_X)) & "|" & strPad(CDbl(strStart_Y))
                If Not hashSurfaceStart.ContainsKey(strStartKey) Then
                    hashSurfaceStart.Item(strStartKey) = 0
                Else
                    hashSurfaceStart.Item(strStartKey) += 1
                End If
                ' These two variables hold the X and Y start coordinates. They are passed to
                ' subSetInitialWaypoint with the counter, and whatever they hold afterwards is the
                ' base point copied for every chief below.
                strWaypointName = strStart_X
                strChiefData = strStart_Y
                subSetInitialWaypoint(hashSurfaceStart.Item(strStartKey), strWaypointName, strChiefData)
                ' Slots 1 to 16 are mapped to the matching Member property of the combined unit.
                For intMember = 1 To intMaxSize

                    '--- Set data for chief

                    Select Case intMember

                        Case 1
                            strMember = hcu.Member1
                        Case 2
                            strMember = hcu.Member2
                        Case 3
                            strMember = hcu.Member3
                        Case 4
                            strMember = hcu.Member4
                        Case 5
                            strMember = hcu.Member5
                        Case 6
                            strMember = hcu.Member6
                        Case 7
                            strMember = hcu.Member7
                        Case 8
                            strMember = hcu.Member8
                        Case 9
                            strMember = hcu.Member9
                        Case 10
                            strMember = hcu.Member10
                        Case 11
                            strMember = hcu.Member11
                        Case 12
                            strMember = hcu.Member12
                        Case 13
                            strMember = hcu.Member13
                        Case 14
                            strMember = hcu.Member14
                        Case 15
                            strMember = hcu.Member15
                        Case 16
                            strMember = hcu.Member16
                    End Select

                    ' A surviving member's mobile data is split on "|" into name, number name and
                    ' health at indices 0 to 2, so that data must contain at least three fields.
                    If strMember <> COMBINED_MEMBER_DESTROYED Then
                        strCmbMemberDetail = Split(strMobileData(item, strMember), "|")
                        strCmbMemberName = strCmbMemberDetail(0)
                        strCmbMemberNumberName = strCmbMemberDetail(1)
                        strCmbMemberHealth = strCmbMemberDetail(2)

                        strSubWaypoints = strWaypointName
                        strVariedWaypoint = strChiefData
                        ' intChief is shared across groups, so chief names stay unique for the
                        ' whole mission. If it is 5 on entry, two surviving members become 5_Chief
                        ' and 6_Chief and leave it at 7.
                        strChiefGroupName = CStr(intChief) & "_Chief"
                        intChief = intChief + 1
                        intSubQuantity = 1

                        ' For combined units the chief form is built from quantity 1 plus the
                        ' member's health and name. The ground routine passes class and mobile
                        ' instead.
                        strMemberData = "  " & strChiefGroupName & " " & getCombinedMobileForm(intSubQuantity, strCmbMemberHealth, strCmbMemberName) & " " & intNationality(strNationality) & vbCrLf
                        If blnComplex Then
                            ' The complex path builds waypoints from the base point and then swaps
                            ' the group's number name for the member's own, so each chief carries
                            ' its own number name.
                            strWaypoints = strMakeWP(strName, strSubWaypoints, strVariedWaypoint)

                            '--- Change number name
                            strWaypoints = strWPChangeNumberName(strWaypoints, strNumberName, strCmbMemberNumberName)

                        Else
                            ' The counter is applied to the base coordinates again for each chief
                            ' before its copy of the rows is written.
                            strWaypoints = ""
                            subSetInitialWaypoint(hashSurfaceStart.Item(strStartKey), strSubWaypoints, strVariedWaypoint)

                            '--- Copy waypoints applying appropriate delay
                            strIndex = CStr(rstWaypoints.Fields("Delay").Value)

                            ' Each pass writes the current coordinates and then advances the
                            ' cursor. If another row follows, the line gets the delay value, " 2 "
                            ' and the member number name, and the coordinates move to that row.
                            ' For rows A, B and C, the lines are: start point with A's Delay, then
                            ' B with "0", then C with no trailing fields. A's own Way_X_Axis and
                            ' Way_Y_Axis are never read.
                            Do Until rstWaypoints.EOF
                                strWaypoint = "  " & strPad(CDbl(strSubWaypoints)) & " " & strPad(CDbl(strVariedWaypoint)) & " 120.00"
                                rstWaypoints.MoveNext()
                                If Not rstWaypoints.EOF Then
                                    strWaypoints = strWaypoints & strWaypoint & " " & strIndex & " 2 " & strCmbMemberNumberName & vbCrLf
                                    strSubWaypoints = rstWaypoints.Fields("Way_X_Axis").Value
                                    strVariedWaypoint = rstWaypoints.Fields("Way_Y_Axis").Value
                                    strIndex = "0"
                                Else
                                    strWaypoints = strWaypoints & strWaypoint & vbCrLf
                                End If
                            Loop

                            ' Rewinding lets the next surviving member walk the same rows from the
                            ' first one.
                            rstWaypoints.MoveFirst()
                        End If

                        '--- Track Fuel Consumption

                        If CS_Track_Fuel_Consumption = 1 Then
                            '--- Truncate waypoints
                            subTruncateWaypointsByRange(strWaypoints, dblRangeRemaining)
                        End If

                        ' strWaypoints at this point already reflects any range truncation applied
                        ' just above.
                        strMissionChiefs = strMissionChiefs & strMemberData

                        ' The dispersal offset counts slots, including destroyed ones. With
                        ' quantity 4, member 1 gets 3 and member 2 gets 2.
                        strMissionChiefList = strMissionChiefList & "[" & strChiefGroupName & "_Road]" & vbCrLf & _
                        strDisperseWaypoints(strWaypoints, intQuantity - intMember, strObjClass)

                        ' With MySQL and extended inserts, the value tuple is appended with a
                        ' trailing comma to strSQLUNM for a batched insert. Otherwise the mapping
                        ' row is inserted at once. Text values have single quotes doubled; the
                        ' chief name is digits plus "_Chief" and is inserted as is.
                        If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                            strSQLUNM = strSQLUNM & "('" & Replace(strObjGroupName, "'", "''") & "', '" & strChiefGroupName & "', '" & Replace(strNationality, "'", "''") & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')" & ","
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(strObjGroupName, "'", "''") & "', " & "'" & strChiefGroupName & "', '" & Replace(strNationality, "'", "''") & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"
                            ExecuteDBCommand(item, strSQL, True)
                        End If

                    End If

                Next intMember

            Else
                '--- No point in dispersing that
            End If

            '--- Update Object_Mission_Data with LAST orientation

            If Not (rstWaypoints.BOF And rstWaypoints.EOF) Then
                ' BOF and EOF are both true only for an empty recordset, so this step is skipped
                ' when the group has no waypoint rows.
                rstWaypoints.MoveLast()

                ' This runs when waypoint rows exist, whether or not any groups were built. The last
                ' row's orientation is stored on the previous mission's row and handed to subordinates.
                dblOrientation = CDbl(rstWaypoints.Fields("Orientation").Value)

                ' The raw field value is written into the SQL, while dblOrientation is the parsed
                ' copy passed to subordinates. Only rows of the previous mission,
                ' strLastMissionName, are changed.
                strSQL = "UPDATE ObjMissionData " & _
                "SET Start_Orientation = " & rstWaypoints.Fields("Orientation").Value & " " & _
                        "WHERE Obj_Group_Name = '" & Replace(strObjGroupName, "'", "''") & "' AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                ExecuteDBCommand(item, strSQL, True)
            End If

            ' After this point the waypoint text and dblOrientation are all that carry the
            ' leader's route to its subordinates.
            rstWaypoints.Close()

            ' strGroupName is passed to strUnitRelationship before it is used as the task-force
            ' name in the subordinate query.
            Select Case strUnitRelationship(item, strObjGroupName, strThisMissionSequenceNumber, strGroupName)

                Case "Leader"
                    ' strWaypoints holds the text of the last chief built. If no chief was built
                    ' it was never assigned, and Nothing compares equal to "" in Visual Basic, so
                    ' no subordinates are started.
                    If strWaypoints = "" Then Exit Select

                    '--- Define Mission Chiefs

                    strSQL = "SELECT Task_Forces.Unit_Group_Name, ObjMissionData.Quantity, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, Object_Specifications.Mobile, ObjMissionData.Skill, ObjMissionData.Fuel, Object_Specifications.Object_Class, Object_Specifications.Fuel_Capacity, Object_Specifications.Range, Object_Specifications.Number_Name FROM Task_Forces,ObjMissionData,Object_Specifications WHERE Task_Forces.Mission_Sequence = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "' AND " & _
                        "Task_Forces.Task_Force_Name = '" & Replace(strGroupName, "'", "''") & "' AND " & _
                        "Task_Forces.Nationality = '" & Replace(strNationality, "'", "''") & "' AND " & _
                        "Task_Forces.Task_Force_Rank = 'Subordinate' AND " & _
                        "ObjMissionData.Quantity>0 AND " & _
                        "Task_Forces.Unit_Group_Name=ObjMissionData.Obj_Group_Name AND " & _
                        "ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND " & _
                            "ObjMissionData.Mission_Name='" & Replace(strLastMissionName, "'", "''") & "' " & _
                                "ORDER BY Unit_Group_Name;"

                    ' The query selects subordinates in the same task force and nationality with a
                    ' positive quantity, joined to their specifications, from the previous
                    ' mission's data, ordered by group name.
                    openDBRecordset(item, rstObjMissionData, strSQL)

                    Do Until rstObjMissionData.EOF
                        ' Range is the fuel fraction divided by a tenth of the global multiplier,
                        ' times Range times 1000. With Fuel 50, capacity 100, multiplier 10 and
                        ' Range 200, the result is 0.5 / 1 × 200 × 1000 = 100000. A multiplier of
                        ' 20 halves it to 50000.
                        dblNewFuel = (CDbl(rstObjMissionData.Fields("Fuel").Value) / CDbl(rstObjMissionData.Fields("Fuel_Capacity").Value) / (CS_Global_Fuel_Consumption_Multiplier / 10)) * CDbl(rstObjMissionData.Fields("Range").Value) * 1000

                        ' Every subordinate receives the same leader waypoint text and the
                        ' leader's last orientation.
                        subInitiateSubordinateGroundMission(item, rstObjMissionData.Fields("Unit_Group_Name").Value, strNationality, rstObjMissionData.Fields("Object_Class").Value, _
                            rstObjMissionData.Fields("Number_Name").Value, rstObjMissionData.Fields("Quantity").Value, rstObjMissionData.Fields("Start_X_Axis").Value, _
                            rstObjMissionData.Fields("Start_Y_Axis").Value, dblOrientation, rstObjMissionData.Fields("Mobile").Value, _
                            rstObjMissionData.Fields("Skill").Value, strWaypoints, dblNewFuel)

                        rstObjMissionData.MoveNext()
                    Loop

                    rstObjMissionData.Close()

                ' Subordinate groups are started only from their leader's pass, so they do nothing
                ' here.
                Case "Subordinate"

                    '--- Drop through

            End Select

        Catch excp As Exception
            ' The Visual Basic Err object supplies the number and text shown with the routine
            ' name.
            MessageBox("basMissionBuilder.subInitiateDamagedCUMission: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try

    End Sub

    Private Sub subInitiateGroundMission(ByVal item As Integer, _
                                      ByVal strObjGroupName As String, _
                                      ByVal strNationality As String, _
                                      ByVal strObjType As String, _
                                      ByVal strObjClass As String, _
                                      ByVal intQuantity As Integer, _
                                      ByVal strStart_X As String, _
                                      ByVal strStart_Y As String, _
                                      ByVal strMobile As String, _
                                      ByVal strNumberName As String, _
                                      ByVal dblRangeRemaining As String)
        ' Splits intQuantity units of one group into chiefs of at most the maximum combination
        ' size. The waypoints, mapping rows, orientation update and leader handling follow the
        ' combined-unit routine above. Any exception ends the routine with a message box.
        Try
            Dim dblOrientation As Double
            Dim rstWaypoints As ADODB.Recordset = New ADODB.Recordset
            Dim rstObjMissionData As ADODB.Recordset = New ADODB.Recordset
            Dim blnComplexGroundMission As Boolean
            Dim blnRoads As Boolean
            Dim blnBridges As Boolean
            Dim blnGMO As Boolean
            Dim strName As String
            Dim strSQL As String
            Dim strVariedWaypoints As String
            Dim strVariedWaypoint As String
            Dim strWaypointName As String
            Dim strChiefData As String
            Dim strIndex As String
            Dim intMaximumCombination As Integer
            Dim strSubWaypoints As String
            Dim strWaypoint As String
            Dim strStartKey As String
            Dim strMemberData As String
            Dim strChiefGroupName As String
            Dim intSubQuantity As Integer
            Dim intChiefQuantity As Integer
            Dim strGroupName As String
            Dim dblNewFuel As Double

            '--- Initiate a GROUP OF GROUND units mission

            strSQL = "SELECT * FROM NewWaypoints " & _
            "WHERE Mission_Nbr = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "' AND Unit_Group = '" & Replace(strObjGroupName, "'", "''") & "'"
            openDBRecordset(item, rstWaypoints, strSQL)

            '--- See if any waypoints
            If Not rstWaypoints.EOF And intQuantity > 0 Then

                '--- Allocate CGM value once for each mission
                CURRENT_CGM_VALUE = allocateCGMValue(strObjType, strObjClass, strNationality)

                ' Complex routing requires a positive allocated value and successful loads of
                ' highways, bridges and GMO. Otherwise the rows are copied directly.
                If (CURRENT_CGM_VALUE > 0) Then
                    CGM_Mode_Requested = "ROAD"
                    blnRoads = loadHighways(item)
                    blnBridges = loadBridges(item)
                    blnGMO = modComplexGround.loadGMO(CommanderGMO, rstWaypoints)

                    If blnRoads And blnBridges And blnGMO Then
                        blnComplexGroundMission = isInitiateComplexGroundMission(strNumberName, strName, strNationality)
                    Else
                        blnComplexGroundMission = False
                    End If
                Else
                    blnComplexGroundMission = False
                End If

                ' Each pass of the split loop below subtracts at most this value from the
                ' remaining quantity, so the loop relies on it being positive to finish.
                intMaximumCombination = CInt(getMaximumCombination(strObjClass, strMobile))

                ' Repeated start points share a counter that begins at 0 and rises by 1 for each
                ' later group starting there.
                strStartKey = strPad(CDbl(strStart_X)) & "|" & strPad(CDbl(strStart_Y))
                If Not hashSurfaceStart.ContainsKey(strStartKey) Then
                    hashSurfaceStart.Item(strStartKey) = 0
                Else
                    hashSurfaceStart.Item(strStartKey) += 1
                End If
                strWaypointName = strStart_X
                strChiefData = strStart_Y
                subSetInitialWaypoint(hashSurfaceStart.Item(strStartKey), strWaypointName, strChiefData)
                ' The remaining quantity drives the loop. With 7 units and a maximum of 3, the
                ' chiefs receive 3, 3 and 1.
                intSubQuantity = intQuantity

                Do While intSubQuantity > 0
                    strSubWaypoints = strWaypointName
                    strVariedWaypoint = strChiefData

                    strChiefGroupName = CStr(intChief) & "_Chief"
                    intChief = intChief + 1

                    ' Each chief takes the smaller of the maximum combination and what remains, so
                    ' only the last chief can be short.
                    intChiefQuantity = CInt(Min(intMaximumCombination, intSubQuantity))
                    ' The chief form is built from the chief's quantity, the group's class and its
                    ' mobile value.
                    strMemberData = "  " & strChiefGroupName & " " & getCombinedMobileForm(intChiefQuantity, strObjClass, strMobile) & " " & intNationality(strNationality) & vbCrLf
                    If blnComplexGroundMission Then
                        '--- Use strMakeWP to set up a waypoint
                        strVariedWaypoints = strMakeWP(strName, strSubWaypoints, strVariedWaypoint)
                    Else
                        strVariedWaypoints = ""
                        subSetInitialWaypoint(hashSurfaceStart.Item(strStartKey), strSubWaypoints, strVariedWaypoint)

                        strIndex = CStr(rstWaypoints.Fields("Delay").Value)

                        ' The rows are walked as in the combined-unit routine: each line is
                        ' written from the current coordinates, and all lines but the last carry
                        ' the delay value (the first row's Delay, then "0"), " 2 " and the group's
                        ' number name.
                        Do Until rstWaypoints.EOF
                            strWaypoint = "  " & strPad(CDbl(strSubWaypoints)) & " " & strPad(CDbl(strVariedWaypoint)) & " 120.00"
                            rstWaypoints.MoveNext()
                            If Not rstWaypoints.EOF Then
                                strVariedWaypoints = strVariedWaypoints & strWaypoint & " " & strIndex & " 2 " & strNumberName & vbCrLf
                                strSubWaypoints = rstWaypoints.Fields("Way_X_Axis").Value
                                strVariedWaypoint = rstWaypoints.Fields("Way_Y_Axis").Value
                                strIndex = "0"
                            Else
                                strVariedWaypoints = strVariedWaypoints & strWaypoint & vbCrLf
                            End If
                        Loop

                        ' Rewinding lets every chief reuse the same rows.
                        rstWaypoints.MoveFirst()
                    End If

                    '--- Track Fuel Consumption

                    If CS_Track_Fuel_Consumption = 1 Then
                        '--- Truncate waypoints
                        subTruncateWaypointsByRange(strVariedWaypoints, dblRangeRemaining)
                    End If

                    strMissionChiefs = strMissionChiefs & strMemberData

                    strMissionChiefList = strMissionChiefList & "[" & strChiefGroupName & "_Road]" & vbCrLf & _
                    strDisperseWaypoints(strVariedWaypoints, intQuantity - intSubQuantity, strObjClass)

                    If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                        strSQLUNM = strSQLUNM & "('" & Replace(strObjGroupName, "'", "''") & "', '" & strChiefGroupName & "', '" & Replace(strNationality, "'", "''") & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')" & ","
                    Else
                        strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(strObjGroupName, "'", "''") & "', " & "'" & strChiefGroupName & "', '" & Replace(strNationality, "'", "''") & "', '" & Replace(User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"
                        ExecuteDBCommand(item, strSQL, True)
                    End If

                    ' Subtracting the chief's share is what ends the loop once all units are
                    ' assigned.
                    intSubQuantity = intSubQuantity - intChiefQuantity

                Loop

            Else
                '--- No point in dispersing that
            End If

            '--- Update Object_Mission_Data with LAST orientation

            If Not (rstWaypoints.BOF And rstWaypoints.EOF) Then
                rstWaypoints.MoveLast()

                ' This orientation, from the last waypoint row, is stored for the previous mission
                ' and later handed to each subordinate.
                dblOrientation = CDbl(rstWaypoints.Fields("Orientation").Value)

                strSQL = "UPDATE ObjMissionData " & _
                "SET Start_Orientation = " & rstWaypoints.Fields("Orientation").Value & " " & _
                        "WHERE Obj_Group_Name = '" & Replace(strObjGroupName, "'", "''") & "' AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                ExecuteDBCommand(item, strSQL, True)
            End If

            rstWaypoints.Close()

            Select Case strUnitRelationship(item, strObjGroupName, strThisMissionSequenceNumber, strGroupName)

                Case "Leader"
                    ' strVariedWaypoints holds the last chief's text. It is Nothing when no chief
                    ' was built, which compares equal to "", so no subordinates are started in
                    ' that case.
                    If strVariedWaypoints = "" Then Exit Select

                    '--- Define Mission Chiefs

                    strSQL = "SELECT Task_Forces.Unit_Group_Name, ObjMissionData.Quantity, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, Object_Specifications.Mobile, ObjMissionData.Skill, ObjMissionData.Fuel, Object_Specifications.Object_Class, Object_Specifications.Fuel_Capacity, Object_Specifications.Range, Object_Specifications.Number_Name FROM Task_Forces,ObjMissionData,Object_Specifications WHERE Task_Forces.Mission_Sequence = '" & Replace(strThisMissionSequenceNumber, "'", "''") & "' AND " & _
                        "Task_Forces.Task_Force_Name = '" & Replace(strGroupName, "'", "''") & "' AND " & _
                        "Task_Forces.Nationality = '" & Replace(strNationality, "'", "''") & "' AND " & _
                        "Task_Forces.Task_Force_Rank = 'Subordinate' AND " & _
                        "ObjMissionData.Quantity>0 AND " & _
                        "Task_Forces.Unit_Group_Name=ObjMissionData.Obj_Group_Name AND " & _
                        "ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND " & _
                            "ObjMissionData.Mission_Name='" & Replace(strLastMissionName, "'", "''") & "' " & _
                                "ORDER BY Unit_Group_Name;"

                    openDBRecordset(item, rstObjMissionData, strSQL)

                    Do Until rstObjMissionData.EOF
                        ' Same range formula as above. With Fuel 30, capacity 60, multiplier 10
                        ' and Range 100, the result is 0.5 × 100 × 1000 = 50000.
                        dblNewFuel = (CDbl(rstObjMissionData.Fields("Fuel").Value) / CDbl(rstObjMissionData.Fields("Fuel_Capacity").Value) / (CS_Global_Fuel_Consumption_Multiplier / 10)) * CDbl(rstObjMissionData.Fields("Range").Value) * 1000

                        ' Each subordinate follows the leader's last waypoint text with the
                        ' leader's final orientation.
                        subInitiateSubordinateGroundMission(item, rstObjMissionData.Fields("Unit_Group_Name").Value, strNationality, rstObjMissionData.Fields("Object_Class").Value, _
                            rstObjMissionData.Fields("Number_Name").Value, rstObjMissionData.Fields("Quantity").Value, rstObjMissionData.Fields("Start_X_Axis").Value, _
                            rstObjMissionData.Fields("Start_Y_Axis").Value, dblOrientation, rstObjMissionData.Fields("Mobile").Value, _
                            rstObjMissionData.Fields("Skill").Value, strVariedWaypoints, dblNewFuel)

                        rstObjMissionData.MoveNext()
                    Loop

                    rstObjMissionData.Close()

                Case "Subordinate"

                    '--- Drop through

            End Select

        Catch excp As Exception
            ' The message names this routine so failures in the two routines can be told apart.
            MessageBox("basMissionBuilder.subInitiateGroundMission: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try

    End Sub

End Module
