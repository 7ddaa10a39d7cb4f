' Builds the stationary-unit lines of a mission file from the current rsUnits record, which must
' be an Independent combined unit. For each surviving member of that unit, looked up in
' hashCombinedUnit, it places the member near the record's start point and picks a normal or
' extended class. It then appends one line to the shared strMissionStationary, adding ship damage
' values or an artillery range where they apply. Each member written is named from the shared
' intStatic counter, and that name goes to Unit_Name_Mapping, either at once or as a tuple added
' to strSQLUNM for a later batched insert.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder


    'MM_IMPORT - update

    Private Function strEscapeSQL(ByVal value As Object) As String
        ' Doubles every single quote so the text can sit inside a quoted SQL literal, so Hill's
        ' becomes Hill''s.
        Return Replace(CStr(value & ""), "'", "''")
    End Function

    Private Sub subMakeStationaryCU(ByVal item As Integer)
        'purpose: Create the stationary unit section of a mission file text

        Dim intRange As Integer
        Dim dblShipHullDamage As Double
        Dim dblShipDeckFireDamage As Double
        Dim j As Integer
        Dim intLoop As Integer
        Dim intBreakDownRate As Integer

        Dim strTempName As String
        Dim strMemberName As String
        Dim strClass As String
        Dim strExtendedClass As String
        Dim strTempMissionStationary As String
        Dim strTransportType As String
        Dim strVehicleOrientation As String
        Dim strTempSide As String
        Dim strExtendedDefinition As String
        Dim strAltitude As String
        Dim strPosX As String
        Dim strPosY As String
        Dim strWaypoint As String
        Dim strCampaignName As String
        Dim rsTemp As ADODB.Recordset
        Dim rsTemp2 As ADODB.Recordset
        Dim strSQL As String
        Dim strSQLFields As String
        Dim bolVehicleAirborne As Boolean

        strTempMissionStationary = ""
        strTempName = ""
        strTempSide = ""
        strWaypoint = ""
        strPosX = ""
        strPosY = ""
        strVehicleOrientation = ""
        strAltitude = ""

        rsTemp = New ADODB.Recordset
        rsTemp2 = New ADODB.Recordset
        strSQLFields = ""
        strCampaignName = ""
        bolVehicleAirborne = False

        Try
            strTransportType = rsUnits.Fields("Obj_Type").Value    'set it early for a class of object
            'verify that object is designated as Independent in the database

            Dim typCombinedUnit As SE_CombinedUnit
            With rsUnits
                ' Rows of any other transporting group leave at once, writing nothing and leaving
                ' intStatic unchanged.
                If .Fields("Transporting_Group").Value <> "Independent" Then
                    Exit Sub
                End If
                typCombinedUnit = hashCombinedUnit(.Fields("Obj_Group_Name").Value)
            End With

            ' Seeds Rnd, which the breakdown roll below uses.
            Randomize()

            strTempSide = intNationality(rsUnits.Fields("Obj_Nationality").Value)

            With rsUnits

                If .Fields("Obj_Nationality").Value = "r" Then 'Allied
                    intBreakDownRate = CS_Allied_Vehicle_Breakdown_Rate
                ElseIf .Fields("Obj_Nationality").Value = "g" Then 'Axis
                    intBreakDownRate = CS_Axis_Vehicle_Breakdown_Rate
                Else
                    ' With a rate of 0 the breakdown test further down passes only when Rnd
                    ' returns exactly 0.
                    intBreakDownRate = 0
                End If

                strVehicleOrientation = strPad(.Fields("Start_Orientation").Value)
                strAltitude = "0.0"
                strWaypoint = strPad(.Fields("Start_X_Axis").Value) & "|" & strPad(.Fields("Start_Y_Axis").Value)

                ' Counts the units that share one start point: the first gets 0, the next 1 and so
                ' on, and the count goes to subSetInitialWaypoint.
                If Not hashSurfaceStart.ContainsKey(strWaypoint) Then
                    hashSurfaceStart(strWaypoint) = 0
                Else
                    hashSurfaceStart.Item(strWaypoint) += 1
                End If

                strPosX = .Fields("Start_X_Axis").Value
                strPosY = .Fields("Start_Y_Axis").Value
                subSetInitialWaypoint(hashSurfaceStart.Item(strWaypoint), strPosX, strPosY)

                intLoop = 0

                ' Only members 1 to MaxStrength are visited, taking their names from the fixed
                ' Member fields in order.
                For j = 1 To typCombinedUnit.MaxStrength Step 1

                    Select Case j
                        Case 1 : strMemberName = typCombinedUnit.Member1
                        Case 2 : strMemberName = typCombinedUnit.Member2
                        Case 3 : strMemberName = typCombinedUnit.Member3
                        Case 4 : strMemberName = typCombinedUnit.Member4
                        Case 5 : strMemberName = typCombinedUnit.Member5
                        Case 6 : strMemberName = typCombinedUnit.Member6
                        Case 7 : strMemberName = typCombinedUnit.Member7
                        Case 8 : strMemberName = typCombinedUnit.Member8
                        Case 9 : strMemberName = typCombinedUnit.Member9
                        Case 10 : strMemberName = typCombinedUnit.Member10
                        Case 11 : strMemberName = typCombinedUnit.Member11
                        Case 12 : strMemberName = typCombinedUnit.Member12
                    End Select

                    ' Destroyed members are skipped without using up a static number, so the
                    ' numbering stays contiguous.
                    If strMemberName <> COMBINED_MEMBER_DESTROYED Then 'member of combined unit exists

                        ' The number is intStatic plus the members written so far, so with
                        ' intStatic at 40 the third surviving member becomes "42_Static".
                        strTempName = (intStatic + intLoop) & "_Static" 'TAW for C++
                        ' Each member starts again from the record's raw start coordinates, so
                        ' dispersal offsets don't build up from one member to the next.
                        strPosX = .Fields("Start_X_Axis").Value
                        strPosY = .Fields("Start_Y_Axis").Value

                        ' The lookup must return at least three "|"-separated parts; fewer would
                        ' raise an index error, which the Catch below handles.
                        Dim astrUnits() As String = Split(strStationaryData(item, strMemberName), "|")
                        strClass = astrUnits(0)
                        strExtendedClass = astrUnits(1)
                        strExtendedDefinition = astrUnits(2)

                        subDisperseUnit(strPosX, strPosY, strVehicleOrientation, j, .Fields("Object_Class").Value)

                        ' In VB, And binds tighter than Or, so this reads as (fuel tracking on And
                        ' fuel at or below 0) Or the breakdown roll Or the disembark case.
                        If CS_Track_Fuel_Consumption = 1 And .Fields("Fuel").Value <= 0 Or _
                                (100 * Rnd()) <= intBreakDownRate Or _
                                (.Fields("Transporting_Group").Value = "Disembark" And CS_Disembarkation_Delay = 1) Then
                            ' The extended class is used, and the airborne flag later stops an
                            ' artillery range from being added.
                            strTransportType = strExtendedClass
                            bolVehicleAirborne = True
                        Else
                            strTransportType = strClass
                            bolVehicleAirborne = False
                        End If

                        'determine hull and deck fire status for ship
                        If Left(strExtendedDefinition, 1) = "S" Then
                            Call getShipDamageValues(rsUnits.Fields("Obj_Group_Name").Value, dblShipDeckFireDamage, dblShipHullDamage)
                            strTempMissionStationary = "  " & strTempName & " " & strTransportType & " " & strTempSide & " " & strPad(strPosX) & " " & strPad(strPosY) & " " & strPad(strVehicleOrientation) & " " & strAltitude & " 0 " & .Fields("Skill").Value & " " & strNROF(dblShipDeckFireDamage, dblShipHullDamage, .Fields("Fuel").Value) & vbCrLf
                        Else
                            strTempMissionStationary = "  " & strTempName & " " & strTransportType & " " & strTempSide & " " & strPad(strPosX) & " " & strPad(strPosY) & " " & strPad(strVehicleOrientation) & " " & strAltitude

                            If Not bolVehicleAirborne And InStr(strTransportType, "Artillery") > 0 Then

                                ' 100 uses Engagement_Range and 0 uses FPS_Range; any other
                                ' setting is a percentage, so 50 with a range of 4000 gives 2000.
                                If CS_Artillery_Range = 100 Then
                                    intRange = .Fields("Engagement_Range").Value
                                ElseIf CS_Artillery_Range = 0 Then
                                    intRange = .Fields("FPS_Range").Value
                                Else
                                    intRange = CS_Artillery_Range * .Fields("Engagement_Range").Value / 100
                                End If

                                ' AAA in weather at RAINSNOW or worse is capped at cloud height
                                ' plus 500, so a 1200 cloud and a 2000 range give 1700.
                                If strExtendedDefinition = "AAA" And intThisMissionVisibility >= RAINSNOW Then
                                    intRange = Math.Min(intRange, CInt(strThisMissionCloudHeight) + 500)
                                End If

                                ' The morale factor scales the range, and the product is rounded
                                ' back into the Integer.
                                intRange = dblMoraleMultiplier(.Fields("Morale").Value) * intRange

                                strTempMissionStationary = strTempMissionStationary & "  " & intRange & vbCrLf
                            Else
                                strTempMissionStationary = strTempMissionStationary & vbCrLf
                            End If
                        End If
                        ' Appends to the module-level text that builds up across calls.
                        strMissionStationary = strMissionStationary & strTempMissionStationary
                        intLoop = intLoop + 1

                        ' With MySQL extended inserts, the tuple is appended with a trailing comma
                        ' for a later multi-row insert; otherwise each member is inserted here,
                        ' one statement at a time.
                        If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
                            strSQLUNM = strSQLUNM & "('" & strEscapeSQL(.Fields("Obj_Group_Name").Value) & "', '" & strTempName & "', '" & strEscapeSQL(.Fields("Obj_Nationality").Value) & "', '" & strEscapeSQL(modCfg.User(item).TxtTheatre) & "', '" & strEscapeSQL(strThisMissionName) & ".mis')," ' MM_IMPORT - Add the SQLUNM multi insert string
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strEscapeSQL(.Fields("Obj_Group_Name").Value) & "', '" & strTempName & "', '" & strEscapeSQL(.Fields("Obj_Nationality").Value) & "', '" & strEscapeSQL(modCfg.User(item).TxtTheatre) & "', '" & strEscapeSQL(strThisMissionName) & ".mis')" ' MM_IMPORT - add the sql string
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                    End If
                Next j

                ' Moves the shared counter past the names used, so the next unit continues the
                ' numbering.
                intStatic += intLoop

            End With

        Catch ex As Exception
            ' On failure the counter still moves past the members already written, so their names
            ' aren't handed out again.
            intStatic += intLoop
            ' Err holds the caught exception's number and description, and 16 is passed through to
            ' the message box.
            basMess.MessageBox("basMissionBuilder.subMakeStationaryCU: " & Err.Number & " " & Err.Description, 16)
        End Try

    End Sub

End Module
