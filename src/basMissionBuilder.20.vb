Partial Module basMissionBuilder

    Public Sub subAllocateCULosses(ByVal item As Integer, ByRef intUnitStrength As Integer)
        'allocates losses - fighter aircraft, army units, bombers/transports, specialists, surface combatants, submarines

        Dim dblFuelProportionRemaining As Double
        Dim dblThisX, dblThisY As Double
        Dim intNewFuelTotal As Integer
        Dim intNewFuelFreightTotal As Integer
        Dim strQuery As String
        Dim str1Object As String
        Dim strEvent As String
        Dim rsTempLevel1 As New ADODB.Recordset
        Dim intCurrentStrength As Integer
        Dim intLostQuantity As Integer
        Dim intNewMorale As Integer
        Dim thisUnit As SE_CombinedUnit
        Dim strEventTime As String

        Try
            ' Reads the current row of the module-level rsUnits, so the caller must have it
            ' positioned on this unit. The ByRef intUnitStrength returns its quantity, or 0 when
            ' the unit is destroyed.
            intUnitStrength = rsUnits.Fields("Quantity").Value
            'NOTE! fuel consumption changes assuming 1:1 loss of quantity(unit strength) to fuel used will have to be
            'calculated inside the checks further along
            dblThisX = rsUnits.Fields("Start_X_Axis").Value
            dblThisY = rsUnits.Fields("Start_Y_Axis").Value

            If hashCombinedUnit.ContainsKey(rsUnits.Fields("Obj_Group_Name").Value) = False Then
                MessageBox("basMissionBuilder.subAllocateCULosses: cannot find CU in hashtable", vbOKOnly + vbCritical)
            Else
                thisUnit = hashCombinedUnit(rsUnits.Fields("Obj_Group_Name").Value)
                intCurrentStrength = thisUnit.CurrentStrength
                intLostQuantity = 0
            End If

            'find out if this unit has completely lost strength
            strQuery = "SELECT * FROM ActionData WHERE Mission = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                "Obj1Group = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
                "(Event = 'destroyed by' OR Event = 'shot down by' OR Event = 'sunk' OR Event = 'sank' OR Event = 'crashed')"
            ' Each matching ActionData row counts as one item lost. The event, other object, time
            ' and position kept for wrecks are those of the last row read.
            openDBRecordset(item, rsTempLevel1, strQuery)
            Do Until rsTempLevel1.EOF

                intCurrentStrength = intCurrentStrength - 1
                intLostQuantity = intLostQuantity + 1
                strEvent = rsTempLevel1.Fields("Event").Value
                str1Object = rsTempLevel1.Fields("Obj2").Value
                strEventTime = rsTempLevel1.Fields("EventTime").Value
                ' The position of the last loss replaces the start position, so a destroyed unit
                ' is left where it was lost.
                dblThisX = rsTempLevel1.Fields("X_Axis").Value
                dblThisY = rsTempLevel1.Fields("Y_Axis").Value

                rsTempLevel1.MoveNext()

            Loop
            rsTempLevel1.Close()
            ' Strength never goes below 0, and the number lost never exceeds the strength held
            ' before this mission. For example, 6 log rows against a strength of 4 give 0 and 4.
            intCurrentStrength = Math.Max(intCurrentStrength, 0)
            intLostQuantity = Math.Min(intLostQuantity, thisUnit.CurrentStrength)

            ' No recorded loss leaves the unit row untouched.
            If intLostQuantity = 0 Then Exit Sub

            If intCurrentStrength = 0 Then
                intUnitStrength = 0 'to avoid decimal rounding errors with intCurrentStrength and intUnitStrength

                'or detached component has been destroyed
            ElseIf intLostQuantity > 0 And thisUnit.CUClass = COMBINED_TRAIN Then
                ' A train is treated as destroyed after any single loss; the number of cars lost
                ' only sets how much freight goes with it.
                intUnitStrength = 0
            End If

            If intUnitStrength = 0 And thisUnit.CUClass <> COMBINED_TRAIN Then
                'unit has been destroyed; any detached units are not main body, so can be deleted;
                strQuery = "UPDATE ObjMissionData SET Start_X_Axis = " & dblThisX & ", " & _
                   "Start_Y_Axis = " & dblThisY & ", " & _
                   "Quantity = 0, Fuel = 0, Fuel_Freight = 0 " & _
                   "WHERE Obj_Group_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
                   "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                ExecuteDBCommand(item, strQuery, True)

                'create wrecks
                If rsUnits.Fields("Transport_Capacity").Value > 0 Then
                    ' A proportion of 1 passes the whole freight load to subDestroyFreight.
                    dblFuelProportionRemaining = 1
                    subDestroyFreight(item, rsUnits.Fields("Obj_Group_Name").Value, dblThisX, dblThisY, strEvent, str1Object, strLastMissionName, strEventTime, dblFuelProportionRemaining)
                End If

                'delete combined unit in external table
                subDestroyCU(thisUnit)
                hashCombinedUnit(thisUnit.Group) = thisUnit
            ElseIf intUnitStrength = 0 And thisUnit.CUClass = COMBINED_TRAIN Then
                ' This is the fraction of the train's maximum strength lost. For example, 2 of 8
                ' gives 0.25, so Fuel_Freight 400 becomes Floor(400 * 0.75) = 300.
                dblFuelProportionRemaining = intLostQuantity / thisUnit.MaxStrength

                intNewFuelFreightTotal = Math.Floor(rsUnits.Fields("Fuel_Freight").Value * (1 - dblFuelProportionRemaining))

                strQuery = "UPDATE ObjMissionData SET Start_X_Axis = " & dblThisX & ", " & _
                                        "Start_Y_Axis = " & dblThisY & ", " & _
                                        "Quantity = 0, Fuel = 0, " & _
                                        "Fuel_Freight = " & intNewFuelFreightTotal & " " & _
                                        "WHERE Obj_Group_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
                                        "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "';"
                ExecuteDBCommand(item, strQuery, True)

                'create wrecks
                If rsUnits.Fields("Transport_Capacity").Value > 0 Then
                    subDestroyFreight(item, rsUnits.Fields("Obj_Group_Name").Value, dblThisX, dblThisY, strEvent, str1Object, strLastMissionName, strEventTime, dblFuelProportionRemaining)
                    subUnloadFreight(item, thisUnit.Group, strLastMissionName, dblThisX, dblThisY, dblFuelProportionRemaining)
                End If

                'delete combined unit in external table
                subDestroyCU(thisUnit)
                hashCombinedUnit(thisUnit.Group) = thisUnit
                ' Only destroyed trains have their waypoints removed.
                strQuery = "DELETE FROM Waypoints WHERE Unit_Group = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "';"
                ExecuteDBCommand(item, strQuery, True)

            Else 'unit has partial losses...
                ' The new strength is set on the combined unit before subDamageCU runs, so that
                ' call sees the reduced value.
                thisUnit.CurrentStrength = intCurrentStrength
                subDamageCU(item, strLastMissionName, thisUnit) 'updates unit journal, name, morale, etc.
                hashCombinedUnit(thisUnit.Group) = thisUnit

                'update freight - do in separate step after down-loading CU, as this is dependent on individual units
                dblFuelProportionRemaining = (intLostQuantity) / thisUnit.MaxStrength
                If rsUnits.Fields("Transport_Capacity").Value > 0 Then subDestroyFreight(item, rsUnits.Fields("Obj_Group_Name").Value, dblThisX, dblThisY, strEvent, str1Object, strLastMissionName, strEventTime, dblFuelProportionRemaining) 'create wrecks

                'update fuel - do in separate step after down-loading CU as this is dependent on individual units
                intNewFuelTotal = Math.Floor(rsUnits.Fields("Fuel").Value * (1 - dblFuelProportionRemaining))
                intNewFuelFreightTotal = Math.Floor(rsUnits.Fields("Fuel_Freight").Value * (1 - dblFuelProportionRemaining))

                ' Morale drops by one per item lost and stops at 0.
                intNewMorale = Math.Max(0, rsUnits.Fields("Morale").Value - intLostQuantity)
                strQuery = "UPDATE ObjMissionData SET Fuel = " & intNewFuelTotal & ", " & _
                    "Fuel_Freight = " & intNewFuelFreightTotal & ", " & _
                    "Morale = " & intNewMorale & " " & _
                    "WHERE Obj_Group_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
                    "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                ExecuteDBCommand(item, strQuery, True)
            End If

        Catch ex As Exception
            MessageBox("basMissionBuilder.subAllocateCULosses: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try

    End Sub

    Private Sub subToAirbaseCoords(ByRef strX As String, ByRef strY As String, _
                                   ByRef strZ As String, _
                                   ByVal dblLandingXTemplate As Double, ByVal dblLandingYTemplate As Double, _
                                   ByVal dblTakeoffXTemplate As Double, ByVal dblTakeoffYTemplate As Double, _
                                   ByVal dblLandingXAirbase As Double, ByVal dblLandingYAirbase As Double, _
                                   ByVal dblTakeoffXAirbase As Double, ByVal dblTakeoffYAirbase As Double)
        'translate raw template X and Y coordinates to match with those in the CS Airbase

        Dim dblXRaw As Double = strX 'raw X coordinate as stored in ActionData
        Dim dblYRaw As Double = strY 'raw Y coordinate as stored in ActionData
        Dim dblZRaw As Double = strZ 'raw Z coordinate as stored in ActionData
        Dim dblRotationTemplate As Double 'rotation angle of the template airbase
        Dim dblRotationAirbase As Double 'rotation angle of the airbase to be used
        Dim dblTheta As Double 'difference in the above rotation angles
        Dim dblXCentreAirbase As Double 'X coordinate of the centre of the airbase to be used
        Dim dblYCentreAirbase As Double 'Y coordinate of the centre of the airbase to be used

        Try
            'find the standard bearing (in radians) of the template airbase's direction
            dblRotationTemplate = Math.Atan((dblTakeoffYTemplate - dblLandingYTemplate) / (dblTakeoffXTemplate - dblLandingXTemplate))

            'find the standard bearing (in radians) of the airbase to be used's direction
            dblRotationAirbase = Math.Atan((dblTakeoffYAirbase - dblLandingYAirbase) / (dblTakeoffXAirbase - dblLandingXAirbase))

            'fix ranges if landing and takeoff points are reversed
            If dblLandingXAirbase < dblTakeoffXAirbase And dblTakeoffXTemplate < dblLandingXTemplate Or _
                dblLandingXAirbase > dblTakeoffXAirbase And dblTakeoffXTemplate > dblLandingXTemplate Then
                ' When the landing-to-takeoff direction runs toward increasing X on one layout and
                ' toward decreasing X on the other, the two Atan results differ by a half turn.
                ' Subtracting pi from the template angle makes dblTheta turn the template runway
                ' onto the real one instead of backwards.
                dblRotationTemplate = dblRotationTemplate - Math.PI
            End If

            'find the difference between the two directions
            dblTheta = dblRotationAirbase - dblRotationTemplate

            ' Rotation is about the origin, so template coordinates must already be relative to
            ' the template airbase centre; afterwards they are shifted to the midpoint of the real
            ' landing and takeoff points.
            subRotate2D(dblXRaw, dblYRaw, dblZRaw, dblTheta)

            'find the X and Y of the centre of the airbase to be used
            dblXCentreAirbase = (dblLandingXAirbase + dblTakeoffXAirbase) / 2
            dblYCentreAirbase = (dblLandingYAirbase + dblTakeoffYAirbase) / 2

            'Translate the Airbase Centre point to the new X & Y coordinates (+ the rotated template point)
            dblXRaw = dblXRaw + dblXCentreAirbase
            dblYRaw = dblYRaw + dblYCentreAirbase

            'too many significant figures result in changes to X and Y when saving; limit strX to 8 significant figures

            strX = Format(dblXRaw, "########.##")
            strY = Format(dblYRaw, "########.##")
            strZ = Format(dblZRaw, "###.#")

        Catch ex As Exception
            MessageBox("basMissionBuilder.subToAirbaseCoords: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try
    End Sub

    Private Sub subRotate2D(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, _
    ByVal Theta As Double)
        'This method rotates a 2D coordinate by Theta about the origin (0, 0)

        Try
            ' Copies are needed because X is overwritten before Y is computed from the old X.
            Dim dblX As Double = X
            Dim dblY As Double = Y
            ' Anticlockwise rotation: with Theta = pi/2, the point (10, 0) becomes (0, 10) up to
            ' rounding.
            X = dblX * Math.Cos(Theta) - dblY * Math.Sin(Theta)
            Y = dblX * Math.Sin(Theta) + dblY * Math.Cos(Theta)

            Dim dblNewZ As Double = Z - 360

            ' The heading turns by Theta in degrees, but subtracted. For example, with Z = 100 and
            ' Theta = pi/6 the result is 100 - 360 - 30 = -290, which is corrected to 70 below and
            ' becomes 430 after the final +360.
            Z = dblNewZ - Theta * 180 / Math.PI  'rotate heading too

            'within bounds of 0 to 360
            If Z > 360 Then
                Z = Z - 360
            ElseIf Z < 0 Then
                Z = Z + 360
            End If

            'guarantee 360-degree system for Campaign Series
            ' 0 = south
            ' 90 = west
            ' 180 = north
            ' 270 = east

            Z = Z + 360


        Catch ex As Exception
            MessageBox("basMissionBuilder.subRotate2D: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try

    End Sub

    Private Sub subGenerateUnits(ByVal item As Integer)
        'creates all units for the next mission
        'this is the essential part of the process of converting History data to Mission data.
        'it also acts as the campaign scheduler - leaving air units at the airfield where they are assigned, and letting
        'ground units find their own paths

        Dim lngUnitCounter As Integer
        Dim strThisSQL As Object
        Dim strUICEnd As String

        Try

            strThisSQL = "DELETE " & strSQLglob(item) & " FROM OffMap_Parking"
            ' Off-map parking is cleared before any unit is deployed, so entries from an earlier
            ' generation do not carry over.
            ExecuteDBCommand(item, strThisSQL, True)

            subStandardizeRequests(item) 'prepare all user-requests for air ops 
            subLoadRocketParameters(item)

            'retrieve the last ship damage status so that detail can be hidden from players in this mission
            subLoadShipDamageStatus(item)

            'track fuel used by ground units
            If CS_Track_Fuel_Consumption = 1 Then
                ' strThisMap is set to this mission's map before getMovementCosts runs.
                strThisMap = strThisMissionMap
                getMovementCosts(item)
            End If

            ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... deploying forces: trains")
            ProgressBarPerformStep()

            'detached rail units
            strThisSQL = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData " & _
                "WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND " & _
                "ObjMissionData.Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                "ObjMissionData.Theatre = MissionData.Theatre AND " & _
                "ObjMissionData.Dissolved = 0 AND " & _
                "ObjMissionData.Quantity > 0 AND " & _
                "MissionData.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND " & _
                "Left(Object_Specifications.Object_Class,1) = 'R'"
            ' Rail units are deployed first, and the later query excludes classes starting with R,
            ' so each row is deployed once. Both queries read the last mission's rows for this
            ' mission's map with Quantity above 0, which drops units that subAllocateCULosses set
            ' to zero.
            openDBRecordset(item, rsUnits, strThisSQL)

            Do Until rsUnits.EOF
                If isActive(item) Then
                    subMakeMobile(item)
                ElseIf isActiveTF(item) = False Then
                    subMakeStationaryTrain(item)
                End If
                rsUnits.MoveNext()

                'loop through to next record & terminates when zero records remain
            Loop
            rsUnits.Close()

            If CS_Create_Host_Seat = 1 Then subMakeHostSeat(item) 'creates a "host seat" for all player-chosen COMs

            ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... deploying forces: combat units")
            ProgressBarPerformStep()

            'all other units
            strThisSQL = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData " & _
                "WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND " & _
                "ObjMissionData.Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                "ObjMissionData.Theatre = MissionData.Theatre AND " & _
                "ObjMissionData.Dissolved = 0 AND " & _
                "ObjMissionData.Quantity > 0 AND " & _
                "MissionData.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND " & _
                "Left(Object_Specifications.Object_Class,1) <> 'R' AND " & _
                "Object_Specifications.Object_Class <> 'INF'"
            'combat units except rail and infantry units (handled as fortifications)
            openDBRecordset(item, rsUnits, strThisSQL)

            lngUnitCounter = 0
            Do Until rsUnits.EOF

                If isActive(item) Then 'confirmed not rail units; activate air units; move ground units
                    ' A class prefix of P goes to air missions and VP to driveable vehicles; every
                    ' other active class moves as a ground unit.
                    If Microsoft.VisualBasic.Left(rsUnits.Fields("Object_Class").Value, 1) = "P" Then
                        strUICEnd = rsUnits.Fields("Obj_Group_Name").Value
                        subMakeAirMission(item)


                    ElseIf Microsoft.VisualBasic.Left(rsUnits.Fields("Object_Class").Value, 2) = "VP" Then
                        'applies only to CC
                        subMakeDriveableVehicleMission(item)
                    Else
                        subMakeMobile(item)
                    End If
                ElseIf isActiveTF(item) = False Then
                    'park stationary air units
                    If rsUnits.Fields("Object_Class").Value = "ARK" Then
                        ' Inactive ARK units are built as rockets, and all other inactive units as
                        ' stationary objects, with the same 0 and -99 arguments.
                        subMakeRocket(item, 0, -99)
                    Else
                        subMakeStationary(item, 0, -99)
                    End If
                End If
                rsUnits.MoveNext()

                'refresh the main form only every 20 ops
                lngUnitCounter = lngUnitCounter + 1
                ' This is true on every multiple of 20, for example 20, 40 and 60.
                If 20 * Math.Floor(lngUnitCounter / 20) = lngUnitCounter Then
                    Call frmMain.Refresh()
                End If

            Loop
            rsUnits.Close()

            ProgressBarLabel("Generating mission """ & strThisMissionName & """ ... airbase operations")
            ProgressBarPerformStep()

            subUpdateReconRefitAndRepair(item)

            'airbase infrastructure
            subGenerateAirbaseInfrastructure(item)
        Catch ex As Exception
            MessageBox("basMissionBuilder.subGenerateUnits: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try

    End Sub
End Module
