' Turns a mission file and its event log into in-memory campaign state. The static-object and
' rocket parsers read the shared reader srMissionMA line by line. Each line becomes an SE_Unit
' stored in hashUnit under its proper name, and the parsers also update hashTransporter and
' hashCombinedUnit. Off-map parked units come from the database, and subLoadEventReports sends
' each line of srLogMA to a handler chosen by substring. The parsers share strLine ByRef, so each
' one starts on the header where the previous one stopped. Each sets isValid to False first and to
' True only after its loop finishes, so any early exit reports failure.
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Fields are split on single spaces: 0 is the unit key, 1 the type string, 2 the alignment
    ''' code, 3 to 5 the coordinates, and 8 the skill for S classes. Two spaces in a row give an
    ''' empty entry and move every later index along by one.
    ''' </summary>
    Private Sub subProcessStationaries(ByVal item As Integer, ByRef strLine As String, ByRef isValid As Boolean)
        Dim unit As SE_Unit
        Dim tranporter As SE_Transporter
        Dim combinedUnit As SE_CombinedUnit

        Dim rsTemp As Recordset
        Dim strSplit() As String

        Dim strName As String
        Dim strUnit As String
        Dim intCount As Integer
        Dim fuelCapacity As Integer

        Try
            rsTemp = New Recordset

            isValid = False

            ' Skip lines until the first of the four headers; if the stream ends, ReadLine returns
            ' Nothing and the sub leaves with isValid still False.
            Do Until InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0 Or InStr(UCase(strLine), "[TARGET]") > 0
                strLine = srMissionMA.ReadLine
                If strLine Is Nothing Then Exit Sub
            Loop

            ' Only the NStationary header is read past; if the scan stopped on Rocket, Buildings
            ' or Target, the main loop runs zero times and leaves that line for the next section's
            ' parser.
            If InStr(UCase(strLine), "[NSTATIONARY]") > 0 Then strLine = srMissionMA.ReadLine

            intCount = 0
            Do Until InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0 Or InStr(UCase(strLine), "[TARGET]") > 0
                ' The unit is reset for each row, so no field from the previous line carries over.
                subSetUnitDefault(unit)

                strSplit = Split(Trim(strLine), " ")
                strUnit = Trim(strSplit(0))

                ' While the campaign is not yet set up, type and class come from the type string,
                ' and an unknown type flushes the database and stops the sub. After setup, only
                ' plane type strings are marked with class "P".
                If User(item).IsCampaignInitialized = False Then
                    Call getStationaryType(item, Trim(strSplit(1)), unit.Object_Type, unit.Object_Class)
                    If unit.Object_Type = "unknown" Then
                        isValid = False
                        subFlushDB(item)
                        Exit Sub
                    ElseIf Left(unit.Object_Class, 1) = "S" Then
                        ' All skill fields start from column 8; subSetSkill further down may then
                        ' adjust them.
                        unit.Skill = Trim(strSplit(8))
                        unit.Skill0 = Trim(strSplit(8))
                        unit.Skill1 = Trim(strSplit(8))
                        unit.Skill2 = Trim(strSplit(8))
                        unit.Skill3 = Trim(strSplit(8))
                    End If
                Else
                    If InStr(Trim(strSplit(1)), "vehicles.planes.Plane") > 0 Then
                        unit.Object_Class = "P"
                    End If
                End If

                unit.Nationality = modUtilities.strNationality(Trim(strSplit(2)))
                ' A neutral alignment "n" is refused for combat classes, but INF and an empty
                ' class are let through; the sub stops with isValid False.
                If unit.Nationality = "n" And unit.Object_Class <> "INF" And unit.Object_Class <> Nothing Then
                    basMess.MessageBox("Campaign Template format error in file '" & StrMissionName & "'. Static combat objects must be listed with Allied (1) or Axis (2) alignment codes in the template file. '" & Trim(strSplit(0)) & "' has invalid alignment code '" & Trim(strSplit(2)) & "'." & vbCrLf & "Please flush the database, correct your template and try again.", 64)
                    Exit Sub
                End If

                strName = modUtilities.strMakeProperName(item, strUnit, unit.Object_Class, unit.Nationality)

                ' strMakeProperName returning "invalid" ends the whole section with isValid False,
                ' not just this line.
                If strName = "invalid" Then Exit Sub

                ' A key already in hashTransporter is reset to defaults under its proper name,
                ' unless the type is a $RwySteelLow or $RwyTransp runway object, in which case the
                ' key is removed.
                If hashTransporter.ContainsKey(strUnit) = True Then
                    If InStr(Trim(strSplit(1)), "$RwySteelLow") <= 0 And InStr(Trim(strSplit(1)), "$RwyTransp") <= 0 Then
                        Call modUtilities.subSetTransporterDefault(tranporter)
                        tranporter.Name = strName
                        hashTransporter(strUnit) = tranporter
                    Else
                        hashTransporter.Remove(strUnit)
                    End If
                End If

                ' Smoke, siren and campfire objects, and RWA-class objects while the campaign is
                ' not set up, go to the scenery list. Since no SE_Unit is stored for them, the
                ' shared unit counter is stepped back by one.
                If (InStr(strSplit(1), "Smoke") > 0 Or InStr(strSplit(1), "SirenCity") > 0 Or InStr(strSplit(1), "Campfire") > 0 Or (User(item).IsCampaignInitialized = False And unit.Object_Class = "RWA")) And InStr(strName, "Infrastructure") <= 0 Then
                    Call modScenery.subAddSceneryStationary(item, strLine)
                    intNext_SE_Unit_Number = intNext_SE_Unit_Number - 1
                ElseIf InStr(strName, "Infrastructure") > 0 Or InStr(strName, "INF_") > 0 Then

                Else
                    ' Only this branch builds a unit; names containing Infrastructure or INF_ fall
                    ' into the empty branch above and are skipped.
                    unit.Object_Group_Name = strName
                    unit.X = strSplit(3)
                    unit.Y = strSplit(4)
                    unit.Z = strSplit(5)

                    ' During setup, aircraft listed as statics are refused with a warning and the
                    ' counter is stepped back, but the parse goes on with the next line.
                    If User(item).IsCampaignInitialized = False And Left(unit.Object_Class, 1) = "P" Then
                        intNext_SE_Unit_Number = intNext_SE_Unit_Number - 1
                        basMess.MessageBox("Campaign Template format error in file " & StrMissionName & vbCrLf & "Aircraft must not be listed as Statics in the template file." & vbCrLf & vbCrLf & Trim(strSplit(0)) & " has invalid type '" & unit.Object_Type & "'." & vbCrLf & "This unit will be ignored.", 48)
                    Else
                        If InStr(unit.Object_Class, "S") = 1 And User(item).IsCampaignInitialized = False Then Call subSetSkill(unit)

                        ' Quantity starts at the type's maximum strength only during setup with
                        ' full-strength loading on; otherwise it is 1.
                        If User(item).IsCampaignInitialized = False And CS_Load_At_Full_Strength = 1 Then
                            unit.Quantity = intMaximumStrength(item, unit.Object_Type)
                        Else
                            unit.Quantity = 1
                        End If

                        If User(item).IsCampaignInitialized = False Then
                            ' Fuel is set only during setup. With tracking at 1, the load is a
                            ' percentage of capacity: capacity 200 with an allied load of 75 gives
                            ' 150. Nationalities other than r and g keep the default fuel. With
                            ' tracking at 0 the tank is full, and any other value keeps the
                            ' default.
                            Call modUtilities.subGetFuelCapacity(item, unit.Object_Type, fuelCapacity)
                            unit.Fuel_Capacity = fuelCapacity

                            If CS_Track_Fuel_Consumption = 1 Then
                                Select Case unit.Nationality
                                    Case "r"
                                        unit.Fuel = CS_Initial_Allied_Unit_Fuel_Load * fuelCapacity / 100
                                    Case "g"
                                        unit.Fuel = CS_Initial_Axis_Unit_Fuel_Load * fuelCapacity / 100
                                End Select
                            ElseIf CS_Track_Fuel_Consumption = 0 Then
                                unit.Fuel = fuelCapacity
                            End If
                            Call subSetMorale(unit)
                            Call subSetRecon(unit)
                        End If

                        unit.Unit_Name = modUtilities.Affiliation(item, strName, unit.Object_Class, unit.Nationality)
                        ' Parent drops the last three characters of the name, so a 10-character
                        ' name keeps its first 7. A name shorter than three characters makes Left
                        ' throw, which the Catch reports.
                        unit.Parent = VB.Left(strName, VB.Len(strName) - 3)
                        ' When two rows give the same name, the first one is kept.
                        If hashUnit.ContainsKey(strName) = False Then
                            hashUnit(strName) = unit
                        End If
                    End If

                    ' A combined unit is made once per group name, using its type's defaults and
                    ' starting at full strength.
                    If isCombinedUnit(unit.Object_Group_Name) And hashCombinedUnit.ContainsKey(unit.Object_Group_Name) = False Then
                        Call modUtilities.setCombinedUnitDefault(combinedUnit)
                        Call modUtilities.loadNewCombinedUnit(combinedUnit, unit.Object_Type)
                        combinedUnit.Group = unit.Object_Group_Name
                        combinedUnit.Nation = unit.Nationality
                        combinedUnit.CurrentStrength = combinedUnit.MaxStrength
                        hashCombinedUnit(unit.Object_Group_Name) = combinedUnit
                    End If

                End If

                strLine = srMissionMA.ReadLine

                intCount = intCount + 1
                ' The test holds only when intCount is a multiple of 20, so the main form is
                ' refreshed every 20 rows.
                If 20 * Math.Floor(intCount / 20) = intCount Then frmMain.Refresh()
            Loop

            isValid = True

        Catch ex As Exception
            ' Err.Number and Err.Description describe the caught exception; isValid stays False.
            basMess.MessageBox("modMissionAnalyzer.subProcessStationaries: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the stationary parser, but the section ends at Buildings, Target
    ''' or Bridge. When a line has more than 10 fields, columns 9 and 10 hold the target
    ''' coordinates.
    ''' </summary>
    Private Sub subProcessRockets(ByVal item As Integer, ByRef strLine As String, ByRef isValid As Boolean)
        Dim unit As SE_Unit
        Dim tranporter As SE_Transporter

        Dim rsTemp As Recordset
        Dim strSplit() As String
        Dim strName As String
        Dim strUnit As String
        Dim fuelCapacity As Integer

        Try
            rsTemp = New Recordset

            isValid = False

            Do Until InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0 Or InStr(UCase(strLine), "[TARGET]") > 0 Or InStr(UCase(strLine), "[BRIDGE]") > 0
                strLine = srMissionMA.ReadLine
            Loop

            ' As in the stationary parser, only this section's own header is read past.
            If InStr(UCase(strLine), "[ROCKET]") > 0 Then strLine = srMissionMA.ReadLine

            Do Until InStr(UCase(strLine), "[BUILDINGS]") > 0 Or InStr(UCase(strLine), "[TARGET]") > 0 Or InStr(UCase(strLine), "[BRIDGE]") > 0
                subSetUnitDefault(unit)

                strSplit = Split(Trim(strLine), " ")
                strUnit = Trim(strSplit(0))

                If User(item).IsCampaignInitialized = False Then
                    ' After setup, Object_Class is never filled here, so the ARK check further
                    ' down applies only during setup.
                    Call getStationaryType(item, Trim(strSplit(1)), unit.Object_Type, unit.Object_Class)
                End If
                unit.Nationality = modUtilities.strNationality(Trim(strSplit(2)))
                If unit.Nationality = "n" And unit.Object_Class <> "INF" And unit.Object_Class <> Nothing Then
                    basMess.MessageBox("Campaign Template format error in file '" & StrMissionName & "'. Static combat objects must be listed with Allied (1) or Axis (2) alignment codes in the template file. '" & Trim(strSplit(0)) & "' has invalid alignment code '" & Trim(strSplit(2)) & "'." & vbCrLf & "Please flush the database, correct your template and try again.", 64)
                    Exit Sub
                End If

                strName = modUtilities.strMakeProperName(item, strUnit, unit.Object_Class, unit.Nationality)

                If hashTransporter.ContainsKey(strUnit) = True Then
                    If InStr(Trim(strSplit(1)), "$RwySteelLow") <= 0 And InStr(Trim(strSplit(1)), "$RwyTransp") <= 0 Then
                        Call modUtilities.subSetTransporterDefault(tranporter)
                        tranporter.Name = strName
                        hashTransporter(strUnit) = tranporter
                    Else
                        hashTransporter.Remove(strUnit)
                    End If
                End If

                unit.Object_Group_Name = strName
                unit.X = strSplit(3)
                unit.Y = strSplit(4)
                unit.Z = strSplit(5)
                ' Index 10 exists only when there are at least 11 fields; otherwise the target is
                ' set to 0,0.
                If strSplit.Length > 10 Then
                    unit.TargetX = strSplit(9)
                    unit.TargetY = strSplit(10)
                Else
                    unit.TargetX = 0
                    unit.TargetY = 0
                End If

                ' During setup, only the ARK class is accepted in this section; other rows are
                ' warned about and the counter is stepped back.
                If User(item).IsCampaignInitialized = False And unit.Object_Class <> "ARK" Then
                    intNext_SE_Unit_Number = intNext_SE_Unit_Number - 1
                    basMess.MessageBox("Campaign Template format error in file " & StrMissionName & vbCrLf & "Invalid unit type listed in the Rockets section of the template file." & vbCrLf & vbCrLf & Trim(strSplit(0)) & " has invalid type '" & unit.Object_Type & "'." & vbCrLf & "This unit will be ignored.", 48)
                Else
                    ' The raw type string from column 1 replaces Object_Type and is used for both
                    ' the fuel-capacity lookup and the maximum-strength lookup.
                    unit.Object_Type = Trim(strSplit(1))

                    ' Unlike the stationary parser, capacity is looked up in both modes, but fuel,
                    ' recon and morale are set only during setup.
                    Call modUtilities.subGetFuelCapacity(item, unit.Object_Type, fuelCapacity)
                    unit.Fuel_Capacity = fuelCapacity

                    ' With tracking at 1, fuel is the side's initial load as a percentage of
                    ' capacity; nationalities other than r and g keep the default fuel.
                    If User(item).IsCampaignInitialized = False And CS_Track_Fuel_Consumption = 1 Then
                        Select Case unit.Nationality
                            Case "r"
                                unit.Fuel = CS_Initial_Allied_Unit_Fuel_Load * fuelCapacity / 100
                            Case "g"
                                unit.Fuel = CS_Initial_Axis_Unit_Fuel_Load * fuelCapacity / 100
                        End Select

                        Call subSetRecon(unit)
                        Call subSetMorale(unit)
                    ElseIf User(item).IsCampaignInitialized = False And CS_Track_Fuel_Consumption = 0 Then
                        unit.Fuel = fuelCapacity

                        Call subSetRecon(unit)
                        Call subSetMorale(unit)
                    End If

                    If User(item).IsCampaignInitialized = False And CS_Load_At_Full_Strength = 1 Then
                        unit.Quantity = intMaximumStrength(item, unit.Object_Type)
                    Else
                        unit.Quantity = 1
                    End If

                    unit.Unit_Name = modUtilities.Affiliation(item, strName, unit.Object_Class, unit.Nationality)
                    ' Parent is the name minus its last three characters, as in the stationary
                    ' parser.
                    unit.Parent = VB.Left(strName, VB.Len(strName) - 3)
                    If hashUnit.ContainsKey(strName) = False Then
                        hashUnit(strName) = unit
                    End If
                End If

                ' Each row is followed by a read; the loop ends on the next section header.
                strLine = srMissionMA.ReadLine

            Loop

            isValid = True

        Catch ex As Exception
            basMess.MessageBox("modMissionAnalyzer.subProcessRockets: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every OffMap_Parking row for the current mission into hashUnit, keyed by group name.
    ''' Fields not stored in the table keep the values from subSetUnitDefault.
    ''' </summary>
    Private Sub subProcessOffMapParked(ByVal item As Integer, ByRef isValid As Boolean)
        Dim rs As Recordset
        Dim strSQL As String
        Dim unit As SE_Unit

        Try
            rs = New Recordset

            isValid = False

            ' Doubling apostrophes keeps the mission name inside the SQL string literal: one
            ' apostrophe becomes two.
            strSQL = "SELECT * FROM OffMap_Parking WHERE Mission_Name = '" & Replace(StrMissionName, "'", "''") & "'"
            Call modDB.openDBRecordset(item, rs, strSQL)

            Do Until rs.EOF
                Call modUtilities.subSetUnitDefault(unit)

                unit.Unit_Name = rs.Fields("Unit_Name").Value
                unit.Object_Group_Name = rs.Fields("Obj_Group_Name").Value
                unit.Object_Type = rs.Fields("Obj_Type").Value
                unit.X = rs.Fields("X").Value
                unit.Y = rs.Fields("Y").Value
                unit.Quantity = rs.Fields("Quantity").Value
                unit.Refueling = rs.Fields("Refueling").Value

                ' Units already loaded under the same group name are kept, so database rows do not
                ' replace them.
                If hashUnit.ContainsKey(unit.Object_Group_Name) = False Then
                    hashUnit(unit.Object_Group_Name) = unit
                End If

                rs.MoveNext()
            Loop

            ' The recordset is closed only when every row has been read; after an exception the
            ' Catch runs instead.
            rs.Close()

            isValid = True
        Catch ex As Exception
            basMess.MessageBox("modMissionAnalyzer.subProcessOffMapParked: " & Err.Number & " " & Err.Description, 16)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the bridge, disconnect-kill and unlanded-aircraft strings, then reads the log until
    ''' it ends or reaches a "] Mission:" line. Tests run in order and the first match wins. For
    ''' example, "_Chief crashed at" reaches subActionEvent before the general "crashed at" test
    ''' below, and the ship-damage constants are checked before the general "damaged by" test.
    ''' </summary>
    Public Sub subLoadEventReports(ByVal item As Integer)
        Dim strEvent As String

        Try
            strDestroyedBridges = ""
            strDiscoKills = ""
            strDestroyedUnlandedAircraft = ""

            ' Peek returns -1 at the end of the stream.
            Do While srLogMA.Peek <> -1
                strEvent = srLogMA.ReadLine
                ' The "] Mission:" line has already been consumed by ReadLine when the sub returns
                ' here.
                If InStr(strEvent, "] Mission:") > 0 Then Exit Sub
                If InStr(strEvent, "(255)") > 0 Or InStr(strEvent, "(-1)") > 0 Then  'One of these codes is assigned to external paratroopers. The second code is used when a saved mission is being run in this version of CS:BOB
                    Call subParatrooperEvent(item, strEvent)
                ElseIf InStr(strEvent, "seat occupied by") > 0 Or InStr(strEvent, "is trying to occupy") > 0 Then
                    ' Seat lines carry no campaign item and are handled from the line alone.
                    Call subSeatOccupied(strEvent)
                ElseIf InStr(strEvent, "_Chief crashed at") > 0 Or InStr(strEvent, "_Static crashed at") > 0 Then
                    Call subActionEvent(item, strEvent)
                    'killed at (x,y) = blank, at (x,y) by (alignement)
                    'crashed at (x,y) = blank, at (x,y) by (enemy alignment)
                ElseIf InStr(strEvent, "destroyed by") > 0 Or InStr(strEvent, "shot down by") > 0 Then
                    '_Chief destroyed by axis
                    'plane shot down by axis
                    Call subActionEvent(item, strEvent)
                ElseIf InStr(strEvent, SHIPDAMAGE_BALLISTIC) > 0 Or InStr(strEvent, SHIPDAMAGE_EXPLOSIVE) > 0 Then
                    Call subActionEventShip(item, strEvent)
                ElseIf InStr(strEvent, SHIPDAMAGE_REDUCTION) > 0 Then
                    Call subReductionEventShip(item, strEvent)
                ElseIf InStr(strEvent, "was killed") > 0 Or InStr(strEvent, "was heavily wounded") > 0 Or InStr(strEvent, "was wounded") > 0 Or InStr(strEvent, "was captured") > 0 Or InStr(strEvent, "bailed out") > 0 Or InStr(strEvent, "crashed at") > 0 Or InStr(strEvent, "in flight at") > 0 Or InStr(strEvent, "emergency landed at") > 0 Or InStr(strEvent, "landed at") > 0 Then
                    'Artillery_Vehicle_Crew_Alld_Chief was killed by artillery at (x,y)
                    'Artillery_Vehicle_Crew_Alld_Chief was captured by RUS at (x,y)
                    Call subDispositionEvent(item, strEvent)

                ElseIf InStr(strEvent, "Mission BEGIN") <> 0 Or InStr(strEvent, "Mission END") <> 0 Then
                    ' Both the BEGIN and END lines go to the same handler.
                    Call subMissionDuration(item, strEvent)
                ElseIf InStr(strEvent, "has disconnected") > 0 And CS_Enforce_Landings = 1 Then
                    ' Disconnections are recorded only while landings are enforced; otherwise the
                    ' line reaches the list of ignored patterns further down.
                    Call subAddDisconnectionEvent(strEvent)
                ElseIf InStr(strEvent, "loaded weapons") > 0 And CS_Track_Fuel_Consumption = 1 And CS_Fixed_Loadouts = 0 Then

                ElseIf InStr(strEvent, "turned wingtip smokes on") > 0 And CS_Human_Recon_Supply_Flights = 1 Then
                    ' Wingtip-smoke-on lines are handled only when human recon supply flights are
                    ' enabled.
                    Call subAddHumanIntervention(item, strEvent)
                ElseIf InStr(strEvent, "damaged by") > 0 Or InStr(strEvent, "damaged on") > 0 Then
                    ' This catches damage lines not matched by the ship tests above.
                    Call subDelayDamagedAirframe(item, strEvent)
                ElseIf strEvent = "" Or InStr(strEvent, "-------") > 0 Or InStr(strEvent, " Target ") > 0 Or InStr(strEvent, "has connected") > 0 Or InStr(strEvent, "turned landing lights") > 0 Or InStr(strEvent, "turned wingtip smokes off") > 0 Or InStr(strEvent, "loaded weapons") > 0 Or InStr(strEvent, "damaged") > 0 Or InStr(strEvent, "has disconnected") > 0 Or InStr(strEvent, "removed at") > 0 Or (CS_Create_Host_Seat = 1 And InStr(strEvent, frmMain.FlightFromAlignment(CS_Host_Alignment)) <> 0) Then

                ElseIf InStr(strEvent, "Name:") > 0 Then
                    ' Score lines are recognised only after every event and ignore pattern has
                    ' been tested.
                    Call subGatherScores(strEvent)
                Else
                    ' Any line left over raises a warning, but reading goes on with the next line.
                    basMess.MessageBox("modMissionAnalyzer.subLoadEventReports: extra lines found in log file '" & strEvent & "'", 48)
                End If
            Loop

        Catch ex As Exception
            basMess.MessageBox("modMissionAnalyzer.subLoadEventReports: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

End Module
