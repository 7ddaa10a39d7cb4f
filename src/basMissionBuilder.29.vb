' Turns the current row of rsUnits into stationary-object lines of the mission text. Combined-unit
' groups, infantry with vehicles and radio beacons are handed to their own routines. Independent
' or disembarking units whose class does not start with "P" get one line per member appended to
' strMissionStationary. Each member is numbered from the shared intStatic counter, and its in-game
' name is recorded for Unit_Name_Mapping, either batched in strSQLUNM or inserted at once. All
' remaining units go to subParkAircraft and, when under strength, to subMakeTopUp, and rsUnits
' must already sit on the row to process.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module basMissionBuilder

    ''' <summary>
    ''' item indexes User and is passed to every helper, intFirstMemberIndex only reaches the
    ''' infantry and radio-beacon routines, and dblOrientation also sets the heading of rail units
    ''' when it is above zero.
    ''' </summary>
    Private Sub subMakeStationary(ByVal item As Integer, ByVal intFirstMemberIndex As Integer, ByVal dblOrientation As Double)
        '*****************************************************************************
        'Purpose:   Sets up the mission file to include 'Stationary' objects - Units
        '           whose Transporting_Group value is 'Fixed_Wing' or 'Helicopter'
        '           Units whose normal parent is a ship that is still with its parent
        '           Units that are in dock groups
        '           Artillery units
        'Inputs:    Current Record of tblUnit Recordset
        'Returns:   None
        'Modifies:  strMissionStationary, which will become part of the mission file
        'Calls:     subMakeStationaryTrain
        '           subMakeStationaryCU
        '           subMakeStationaryInfantry
        '           subMakeStationaryRadioNav
        '           subPlaceArtilleryFurniture
        '           subParkAircraft
        '           subMakeTopUp
        '           ExecuteDBCommand
        '           subSetInitialWaypoint
        '*****************************************************************************

        Dim dblShipHealth As Double
        ' Filled by getShipDamageValues together with dblShipHealth and passed to strNROF, only
        ' for ships.
        Dim intBaseBombs As Double
        Dim intArtilleryRange As Integer

        ' Counts the members written so far, running from 0 up to Quantity, and is added to
        ' intStatic to build each member's ID.
        Dim intSequence As Integer
        Dim strMissionLine As String
        Dim strCountry As String
        Dim strUnitStatus As String
        Dim strMissionPosition As String
        Dim strMissionID As String
        Dim strOrientation As String
        Dim strAltitude As String
        Dim rsToPosition As Recordset
        Dim rsFuel As Recordset
        Dim strTransportingGroup As String
        Dim strInsertStatement As String
        Dim strThisFlight As String
        ' Copy of Quantity that ends the member loop; with a quantity of 0 no line is written and
        ' intStatic does not move.
        Dim intBirds As Integer
        Dim intBreakdownRate As Integer
        ' True when the current member was written with the Inactive status, which keeps a firing
        ' range off its line.
        Dim blnDisembarkTopup As Boolean
        Dim strSurface_X_Axis As String
        Dim strSurface_Y_Axis As String

        strMissionLine = ""
        intSequence = 0
        strMissionID = ""
        strUnitStatus = ""
        strCountry = ""
        strMissionPosition = ""
        strSurface_X_Axis = ""
        strSurface_Y_Axis = ""
        strOrientation = ""
        strAltitude = ""
        rsToPosition = New Recordset
        rsFuel = New Recordset
        strThisFlight = ""
        strTransportingGroup = ""
        blnDisembarkTopup = False


        Try
            ' Only a starting value; inside the member loop it is replaced by the Inactive or
            ' Stationary field.
            strUnitStatus = rsUnits.Fields("Obj_Type").Value
            ' The first true case wins, so a combined-unit group whose class starts with "R" goes
            ' to subMakeStationaryTrain, and the same group with any other class falls to
            ' subMakeStationaryCU.
            Select Case True
                Case hashCombinedUnit.ContainsKey(rsUnits.Fields("Obj_Group_Name").Value) And Left(rsUnits.Fields("Object_Class").Value, 1) = "R"
                    subMakeStationaryTrain(item)
                Case hashCombinedUnit.ContainsKey(rsUnits.Fields("Obj_Group_Name").Value)
                    subMakeStationaryCU(item)
                Case rsUnits.Fields("Object_Class").Value = "VRI" 'Infantry with vehicles
                    subMakeStationaryInfantry(item, intFirstMemberIndex, dblOrientation)
                Case rsUnits.Fields("Object_Class").Value = "VNDB" Or rsUnits.Fields("Object_Class").Value = "VDB" Or rsUnits.Fields("Object_Class").Value = "VAMR" 'Radio Beacon
                    subMakeStationaryRadioNav(item, intFirstMemberIndex, dblOrientation)
                Case Else
                    ' Seeds Rnd from the timer so breakdown rolls differ between runs.
                    Randomize()
                    ' Classes starting with "P", and any Transporting_Group other than Independent
                    ' or Disembark, drop to the Else branch at the end.
                    If Not Left(rsUnits.Fields("Object_Class").Value, 1) = "P" And (rsUnits.Fields("Transporting_Group").Value = "Independent" Or rsUnits.Fields("Transporting_Group").Value = "Disembark") Then
                        strCountry = intNationality(rsUnits.Fields("Obj_Nationality").Value)
                        ' Only "r" and "g" carry a breakdown percentage; any other code gets 0, so
                        ' a chance breakdown then needs Rnd() to return exactly 0.
                        Select Case rsUnits.Fields("Obj_Nationality").Value
                            Case "r"
                                intBreakdownRate = CS_Allied_Vehicle_Breakdown_Rate
                            Case "g"
                                intBreakdownRate = CS_Axis_Vehicle_Breakdown_Rate 'default top up rate, in %
                            Case Else
                                intBreakdownRate = 0
                        End Select

                        ' Ship classes never break down by chance, except SSU and SPB.
                        If Left(rsUnits.Fields("Object_Class").Value, 1) = "S" Then
                            If rsUnits.Fields("Object_Class").Value <> "SSU" And rsUnits.Fields("Object_Class").Value <> "SPB" Then
                                intBreakdownRate = 0
                            End If
                        End If

                        ' Rail units with a positive dblOrientation keep that heading, balloons
                        ' face the converted mission wind, and everything else, including rail at
                        ' 0, uses Start_Orientation.
                        If Left(rsUnits.Fields("Object_Class").Value, 1) = "R" And dblOrientation > 0 Then
                            strOrientation = strPad(dblOrientation) 'set by subMakeTopup
                        ElseIf InStr(rsUnits.Fields("Object_Type").Value, "Balloon") > 0 Then
                            strOrientation = strPad(dblConvertBearing(CDbl(strThisMissionWindDirection)))
                        Else
                            strOrientation = strPad(rsUnits.Fields("Start_Orientation").Value)
                        End If

                        strAltitude = "0.0"
                        intBirds = rsUnits.Fields("Quantity").Value
                        ' Counts units sharing one padded X|Y start: the first gets 0, the second
                        ' 1, and so on, and that count goes to subSetInitialWaypoint.
                        strMissionPosition = strPad(rsUnits.Fields("Start_X_Axis").Value) & "|" & strPad(rsUnits.Fields("Start_Y_Axis").Value)
                        If Not hashSurfaceStart.ContainsKey(strMissionPosition) Then
                            hashSurfaceStart.Item(strMissionPosition) = 0
                        Else
                            hashSurfaceStart.Item(strMissionPosition) += 1
                        End If
                        ' Reloaded on every pass of the loop, so any change subDisperseUnit makes
                        ' to them applies to one member only.
                        strSurface_X_Axis = rsUnits.Fields("Start_X_Axis").Value
                        strSurface_Y_Axis = rsUnits.Fields("Start_Y_Axis").Value
                        subSetInitialWaypoint(hashSurfaceStart.Item(strMissionPosition), strSurface_X_Axis, strSurface_Y_Axis)
                        While intSequence <> intBirds
                            ' + binds tighter than &, so intStatic 40 and intSequence 2 give
                            ' "42_Static".
                            strMissionID = intStatic + intSequence & "_Static"
                            strSurface_X_Axis = rsUnits.Fields("Start_X_Axis").Value
                            strSurface_Y_Axis = rsUnits.Fields("Start_Y_Axis").Value
                            ' Rail members are not dispersed and all share the group start point.
                            If Left(rsUnits.Fields("Object_Class").Value, 1) <> "R" Then subDisperseUnit(strSurface_X_Axis, strSurface_Y_Axis, strOrientation, intSequence, rsUnits.Fields("Object_Class").Value)

                            ' A member goes inactive if fuel tracking is on and Fuel is 0 or less,
                            ' if the roll hits the rate (rate 5 and roll 3.2 means inactive), or
                            ' if it is disembarking while the delay option is set.
                            If (CS_Track_Fuel_Consumption = 1 And rsUnits.Fields("Fuel").Value <= 0) Or 100 * Rnd() <= intBreakdownRate Or (rsUnits.Fields("Transporting_Group").Value = "Disembark" And CS_Disembarkation_Delay = 1) Then 'Breakdown
                                strUnitStatus = rsUnits.Fields("Inactive").Value
                                blnDisembarkTopup = True
                            Else
                                strUnitStatus = rsUnits.Fields("Stationary").Value
                                blnDisembarkTopup = False

                            End If
                            ' Ship lines add a 0, the Skill value and strNROF from health, bombs
                            ' and fuel, and never carry a range or furniture.
                            If Left(rsUnits.Fields("Object_Class").Value, 1) = "S" Then
                                getShipDamageValues(rsUnits.Fields("Obj_Group_Name").Value, dblShipHealth, intBaseBombs)
                                strMissionLine = "  " & strMissionID & " " & strUnitStatus & " " & strCountry & " " & strPad(strSurface_X_Axis) & " " & strPad(strSurface_Y_Axis) & " " & strPad(strOrientation) & " " & strAltitude & " 0" & " " & rsUnits.Fields("Skill").Value & " " & strNROF(dblShipHealth, intBaseBombs, rsUnits.Fields("Fuel").Value) & vbCrLf
                            Else
                                strMissionLine = "  " & strMissionID & " " & strUnitStatus & " " & strCountry & " " & strPad(strSurface_X_Axis) & " " & strPad(strSurface_Y_Axis) & " " & strPad(strOrientation) & " " & strAltitude
                                ' A range is appended only when the status text contains
                                ' "Artillery" and the member is not inactive.
                                If Not blnDisembarkTopup And InStr(strUnitStatus, "Artillery") > 0 Then 'artillery
                                    ' 100 uses Engagement_Range, 0 uses FPS_Range, and any other
                                    ' value is a percentage of it: 50 on 3000 gives 1500.
                                    If CS_Artillery_Range = 100 Then
                                        intArtilleryRange = rsUnits.Fields("Engagement_Range").Value
                                    ElseIf CS_Artillery_Range = 0 Then
                                        intArtilleryRange = rsUnits.Fields("FPS_Range").Value
                                    Else
                                        intArtilleryRange = CS_Artillery_Range * rsUnits.Fields("Engagement_Range").Value / 100
                                    End If
                                    ' In rain or worse, AAA range is capped at cloud height plus
                                    ' 500: with cloud at 800, a range of 1500 becomes 1300.
                                    If rsUnits.Fields("Object_Class").Value = "AAA" And intThisMissionVisibility >= RAINSNOW Then
                                        intArtilleryRange = Math.Min(intArtilleryRange, CInt(strThisMissionCloudHeight) + 500) 'Cloudbase + 500 for limited ground vision
                                    End If
                                    ' The morale scaling comes after the cap, so a multiplier
                                    ' above 1 can lift the range back over it.
                                    intArtilleryRange = Math.Round(dblMoraleMultiplier(rsUnits.Fields("Morale").Value) * intArtilleryRange)
                                    strMissionLine = strMissionLine & " " & intArtilleryRange & vbCrLf
                                Else
                                    strMissionLine = strMissionLine & vbCrLf
                                End If
                                ' Runs for every non-ship member when furniture is on, not only
                                ' for artillery.
                                If CS_Furniture = 1 Then subPlaceArtilleryFurniture(item, strUnitStatus, rsUnits.Fields("Object_Class").Value, strSurface_X_Axis, strSurface_Y_Axis, strOrientation, intNationality(rsUnits.Fields("Obj_Nationality").Value))
                            End If
                            strMissionStationary = strMissionStationary & strMissionLine
                            ' With MySQL extended inserts, a values tuple with a trailing comma is
                            ' added to strSQLUNM for a later batched insert; otherwise one INSERT
                            ' runs per member. In both cases quotes are doubled, and & "" turns
                            ' Null into an empty string.
                            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                                strSQLUNM = strSQLUNM & "('" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', '" & strMissionID & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(User(item).TxtTheatre & "", "'", "''") & "', '" & Replace(strThisMissionName & "", "'", "''") & ".mis'),"
                            Else
                                strInsertStatement = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', '" & strMissionID & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(User(item).TxtTheatre & "", "'", "''") & "', '" & Replace(strThisMissionName & "", "'", "''") & ".mis')"
                                ExecuteDBCommand(item, strInsertStatement, True)
                            End If
                            intSequence = intSequence + 1
                        End While

                        ' Advances the shared counter past this unit's IDs, so the next unit's
                        ' numbering follows on.
                        intStatic = intStatic + intBirds
                    Else
                        ' Parks the unit's present aircraft, then fills the gap up to
                        ' Normal_Group_Strength at the unit's start point.
                        If rsUnits.Fields("Quantity").Value > 0 Then subParkAircraft(item, rsUnits.Fields("Quantity").Value, 0)
                        If rsUnits.Fields("Quantity").Value < rsUnits.Fields("Normal_Group_Strength").Value Then subMakeTopUp(item, rsUnits.Fields("Start_X_Axis").Value, rsUnits.Fields("Start_Y_Axis").Value)
                    End If
            End Select
        Catch ex As Exception
            ' An error stops the unit partway: lines already added stay in strMissionStationary,
            ' but intStatic is not advanced for them.
            MessageBox("basMissionBuilder.subMakeStationary: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

End Module
