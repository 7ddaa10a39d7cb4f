' Adds a reinforcement (top-up) flight for the unit at the current row of rsUnits, flying from its
' resupply point to the given landing coordinates. subMakeTopUp reads a committed, unused
' replacement from the database. It appends the wing name to strMissionWing and the wing, fuel,
' weapon and waypoint sections to strMissionWingList, and adds briefing text for human flights.
' Per-supply-point and per-group counters in hashSupplyMission and hashReinforcement cap the
' flights and stagger their altitudes, so they must persist across calls for one mission.
' Afterwards the replacements are marked used, and the in-game name mapping is either stored or
' queued in strSQLUNM.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder
    Private Sub subMakeTopUp(ByVal item As Integer, ByVal dblLandingX As Double, ByVal dblLandingY As Double)

        Dim strSQL As String
        Dim rsTemp As New ADODB.Recordset
        Dim rsAirbase As New ADODB.Recordset
        Dim strRadio As String
        Dim strGroupName As String
        Dim intTempFive As Integer
        Dim MaxFuel As Integer
        Dim maxCapacity As Integer
        Dim X, Y As Double
        Dim intSkinCount As Integer
        Dim strSkinSection As String
        Dim strDescription As String
        Dim strSupplyPoint As String
        Dim strReinforceGroup As String

        Try

            strRadio = ""
            ' Picks replacements for the current unit's type and group on this map that are
            ' committed, not yet used and hold at least one aircraft. Single quotes are doubled so
            ' names with apostrophes stay inside the SQL literals. Only the first row returned is
            ' read below.
            strSQL = "SELECT * FROM Resupply_Replacements, Resupply_Points " & "WHERE Resupply_Points.Supply_Point = Resupply_Replacements.Supply_Point " & "AND Resupply_Replacements.Map = '" & Replace(strThisMissionMap, "'", "''") & "' " & "AND Committed = 1 " & "AND ObjType = '" & Replace(rsUnits.Fields("Obj_Type").Value & "", "'", "''") & "' " & "AND Unit_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' " & "AND Number_Objects > 0 " & "AND Used = 0"
            modDB.openDBRecordset(item, rsTemp, strSQL)

            ' No eligible replacement means no flight, and nothing has been appended to shared
            ' state yet.
            If rsTemp.EOF Then GoTo ExitRoutine

            'Established that there are units ready for sending to the map of the mission
            'Set radio silence

            If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
                ' The radio suffix is computed once and appended to every waypoint and landing
                ' line.
                strRadio = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Allied_Radio_Silence)
            Else
                strRadio = strRadioSilence(rsUnits.Fields("RadioSilence").Value, CS_Axis_Radio_Silence)
            End If

            ''
            '' Build Mission File Content
            ''

            'Wing entry

            Dim editedSupplyPoint As String
            ' MySQL returns the joined column under its bare name and other providers under the
            ' table-qualified name, so the lookup key differs by provider.
            If User(item).DatabaseProvider = "mysql" Then
                editedSupplyPoint = rsTemp.Fields("Supply_Point").Value
            Else
                editedSupplyPoint = rsTemp.Fields("Resupply_Replacements.Supply_Point").Value
            End If

            ' Counts flights already generated from this supply point. The count raises their
            ' waypoint altitudes so flights from one point do not share a height.
            If hashSupplyMission.ContainsKey(editedSupplyPoint) = False Then hashSupplyMission(editedSupplyPoint) = 0
            ' The group name minus its last two characters identifies the parent group, e.g. r0102
            ' gives r01.
            strReinforceGroup = Left(rsUnits.Fields("Obj_Group_Name").Value, Len(rsUnits.Fields("Obj_Group_Name").Value) - 2)
            If hashReinforcement.ContainsKey(strReinforceGroup) = False Then hashReinforcement(strReinforceGroup) = 0
            intTempFive = hashReinforcement(strReinforceGroup)
            strSupplyPoint = Left(rsUnits.Fields("Obj_Group_Name").Value, Len(rsUnits.Fields("Obj_Group_Name").Value) - 2)
            ' Caps top-up flights per parent group. Counts 0 to 3 pass, so at most four flights
            ' are made. When the prefix matches the host alignment's flight-from group, trimmed
            ' the same way, only counts 0 to 2 pass, so at most three.
            If intTempFive > 3 Or (intTempFive > 2 And strSupplyPoint = Left(frmMain.FlightFromAlignment(CS_Host_Alignment), Len(frmMain.FlightFromAlignment(CS_Host_Alignment)) - 2)) Then GoTo ExitRoutine

            ' The in-game wing name is the prefix, the digit 3 and the counter, e.g. r01 with
            ' count 1 gives r0131. The cap above keeps the counter to one digit.
            strGroupName = "3"
            strGroupName = strGroupName & CStr(hashReinforcement(strReinforceGroup))
            strGroupName = strSupplyPoint & strGroupName
            ' Snapshots of both wing strings, so a flight abandoned for lack of fuel can be
            ' removed without leaving a partial section behind.
            Dim strSavedWing As String = strMissionWing
            Dim strSavedWingList As String = strMissionWingList


            ' strMissionWing lists wing names, while strMissionWingList holds each wing's own
            ' bracketed section.
            strLine = "  " & strGroupName & vbNewLine
            strMissionWing = strMissionWing & strLine

            strLine = "[" & strGroupName & "]" & vbNewLine
            strMissionWingList = strMissionWingList & strLine

            strLine = "  Planes " & rsTemp.Fields("Number_Objects").Value & vbNewLine
            strMissionWingList = strMissionWingList & strLine

            'Skill
            strLine = "  Skill 0" & vbNewLine
            strMissionWingList = strMissionWingList & strLine

            'Skins
            If (CS_Use_Skins = 1) And (rsUnits.Fields("Skin").Value <> "default") Then

                strSkinSection = ""
                ' One skin line per aircraft, indexed from 0. Number_Objects is above 0 because of
                ' the query filter.
                For intSkinCount = 0 To CInt(rsTemp.Fields("Number_Objects").Value) - 1
                    strLine = "  skin" & CStr(intSkinCount) & " " & rsUnits.Fields("Skin").Value & vbNewLine
                    strMissionWingList = strMissionWingList & strLine
                    ' Skins whose name starts with $ also get numberOn 0 per aircraft, matching
                    ' the turn markings off hint in the briefing below.
                    If Left(rsUnits.Fields("Skin").Value, 1) = "$" Then
                        strSkinSection = strSkinSection & "  numberOn" & CStr(intSkinCount) & " " & "0" & vbNewLine
                    End If
                Next intSkinCount
                If Len(strSkinSection) > 0 Then strMissionWingList = strMissionWingList & strSkinSection 'Only add these after all other info in the wing section, this is for text-based interrogation
            End If

            'Class
            strLine = "  Class air." & rsTemp.Fields("ObjType").Value & vbNewLine
            ' The class comes from the replacement's ObjType, which the query matched to the
            ' unit's Obj_Type.
            strMissionWingList = strMissionWingList & strLine

            ' Fuel is a percentage: the side's limit setting plus one, times ten, capped by the
            ' replacement's Max_Fuel. E.g. a limit of 5 gives 60, and with Max_Fuel 100 and
            ' Fuel_Capacity 500, maxCapacity is 300. Only a lowercase r selects the allied limit
            ' here, unlike the UCase test used for radio silence.
            If rsUnits.Fields("Obj_Nationality").Value = "r" Then
                MaxFuel = 10 * (CS_Flight_Fuel_Limit_Allied + 1)
                MaxFuel = [Math].Min(MaxFuel, rsTemp.Fields("Max_Fuel").Value)
                ' MaxFuel / 100 is floating division, and the product is rounded when stored in
                ' the Integer. maxCapacity is only used by the reserve check below.
                maxCapacity = (MaxFuel / 100) * rsUnits.Fields("Fuel_Capacity").Value
            Else
                MaxFuel = 10 * (CS_Flight_Fuel_Limit_Axis + 1)
                MaxFuel = [Math].Min(MaxFuel, rsTemp.Fields("Max_Fuel").Value)
                maxCapacity = (MaxFuel / 100) * rsUnits.Fields("Fuel_Capacity").Value
            End If

            If (CS_Track_Fuel_Consumption = 1) Then

                ' When fuel reserves cannot cover the flight, it is abandoned and counted per
                ' side. The wing name and header lines appended so far are removed again. The
                ' replacements stay unused and neither counter advances.
                If Not isDecrementAirbaseReserves(item, rsUnits.Fields("Obj_Nationality").Value, rsTemp.Fields("Number_Objects").Value, maxCapacity, "default", rsTemp.Fields("Point_X").Value, rsTemp.Fields("Point_Y").Value, "Independent") Then
                    If rsUnits.Fields("Obj_Nationality").Value = "r" Then
                        intFlightAbandonedRed = intFlightAbandonedRed + 1
                    Else
                        intFlightAbandonedBlue = intFlightAbandonedBlue + 1
                    End If
                    strMissionWing = strSavedWing
                    strMissionWingList = strSavedWingList
                    GoTo ExitRoutine
                End If

            End If

            'Fuel
            strLine = "  Fuel " & CStr(MaxFuel) & vbNewLine
            strMissionWingList = strMissionWingList & strLine

            'Weapons
            If rsTemp.Fields("No_Loadout").Value = 0 Then
                ' A No_Loadout of zero keeps the default loadout, and any other value flies with
                ' no weapons.
                strLine = "  weapons default" & vbNewLine
            Else
                strLine = "  weapons none" & vbNewLine
            End If
            strMissionWingList = strMissionWingList & strLine

            'Airstart and way section
            'Create takeoff entry

            'Locate a random point within 5km of the takeoff point
            'This will be used as the starting waypoint

            Randomize()
            ' Rnd() - 0.5 lies in [-0.5, 0.5), so each offset is within 2500 on each axis. The
            ' same offset shifts both the start and target waypoints, so the track stays parallel
            ' to the line between the supply point and the landing point.
            X = 5000 * (Rnd() - 0.5)
            Y = 5000 * (Rnd() - 0.5)
            strLine = "[" & strGroupName & "_Way" & "]" & vbNewLine

            strMissionWingList = strMissionWingList & strLine

            ' The start waypoint is at 1000 plus 300 per earlier flight from the same supply
            ' point. For example, the third flight (count 2) starts at 1600 and crosses the target
            ' at 3100. Speed is 0.9 times the unit's Speed field divided by 1000.
            strLine = "  NORMFLY " & _
                strPad(rsTemp.Fields("Point_X").Value + X) & " " & _
                strPad(rsTemp.Fields("Point_Y").Value + Y) & " " & strPad(1000 + (150 * 2 * hashSupplyMission(editedSupplyPoint))) & " " & _
                strPad(0.9 * rsUnits.Fields("Speed").Value / 1000) & strRadio & vbNewLine

            strMissionWingList = strMissionWingList & strLine

            'Create target entry 

            strLine = "  NORMFLY " & _
                strPad(dblLandingX + X) & " " & _
                strPad(dblLandingY + Y) & " " & _
                strPad(2500 + (150 * 2 * hashSupplyMission(editedSupplyPoint))) & " " & _
                strPad(0.9 * rsUnits.Fields("Speed").Value / 1000) & strRadio & vbNewLine

            strMissionWingList = strMissionWingList & strLine

            'Landing entries

            strLine = "  LANDING " & _
                strPad(dblLandingX) & " " & _
                strPad(dblLandingY) & " 0 0" & strRadio & vbNewLine

            ' The plain LANDING line above is the default. A carrier, or a nearby temporary
            ' airbase, replaces it with a line that also names the base.
            If isCarrier(item, rsUnits.Fields("Transporting_Group").Value, strLastMissionName) Then
                strLine = "  LANDING " & _
                    strPad(dblLandingX) & " " & _
                    strPad(dblLandingY) & " 0 0" & " " & rsUnits.Fields("Transporting_Group").Value & strRadio & vbNewLine
                ' The first nationality recorded for a carrier is kept, and later flights landing
                ' on it do not overwrite it.
                If Not hashTarget.ContainsKey(rsUnits.Fields("Transporting_Group").Value) Then
                    hashTarget(rsUnits.Fields("Transporting_Group").Value) = rsUnits.Fields("Obj_Nationality").Value
                End If

            ElseIf CS_Temporary_Airbases = 1 Then

                If User(item).DatabaseProvider = "mysql" Then
                    ' Finds the nearest airbase with Airbase_Type from intTemporaryBaseThreshold
                    ' up to, but not including, intSeaplaneBaseThreshold. Distance is measured
                    ' from the midpoint of its takeoff and landing coordinates to the landing
                    ' point.
                    strSQL = "SELECT Airbase_Name, Sqrt(POWER((Takeoff_X+Landing_X)/2.0 - " & dblLandingX & ",2) + POWER((Takeoff_Y+Landing_Y)/2.0 - " & dblLandingY & ",2)) AS Distance FROM Airbases WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND (Airbase_Type >= " & intTemporaryBaseThreshold & " AND Airbase_Type < " & intSeaplaneBaseThreshold & ") ORDER BY Distance LIMIT 1"

                ElseIf User(item).DatabaseProvider = "msaccess" Then
                    ' Same nearest-base query for Access, computing the distance in a subquery
                    ' with Sqr and ^ and keeping the top row.
                    strSQL = "SELECT TOP 1 A.Name AS Airbase_Name, A.Distance AS Distance FROM (SELECT Airbase_Name As Name, Sqr(((Takeoff_X+Landing_X)/2.0 - " & dblLandingX & ")^2 + ((Takeoff_Y+Landing_Y)/2.0 - " & dblLandingY & ")^2) As Distance FROM Airbases WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND (Airbase_Type >= " & intTemporaryBaseThreshold & " AND Airbase_Type < " & intSeaplaneBaseThreshold & ")) AS A ORDER BY A.Distance"

                End If
                openDBRecordset(item, rsAirbase, strSQL)

                If Not rsAirbase.EOF Then
                    ' Only a base within 1000 of the landing point is named, with a TA_ prefix;
                    ' otherwise the plain LANDING line stays.
                    If rsAirbase.Fields("Distance").Value < 1000 Then
                        strLine = "  LANDING " & _
                          strPad(dblLandingX) & " " & _
                          strPad(dblLandingY) & " 0 0" & " " & "TA_" & rsAirbase.Fields("Airbase_Name").Value & strRadio & vbNewLine
                    End If

                End If

                rsAirbase.Close()
            End If

            strMissionWingList = strMissionWingList & strLine

            ''
            '' Build Properties for Briefing
            ''

            If CS_Use_Skins = 1 Then
                ' VB strings have no escapes, so "\n" is the literal two-character sequence, and
                ' the briefing text carries it as written.
                strDescription = "Skin: " & rsUnits.Fields("Skin").Value
                If Left(rsUnits.Fields("Skin").Value, 1) = "$" Then
                    strDescription = strDescription & " (turn markings off)" & "\n"
                Else
                    strDescription = strDescription & " (turn markings on)" & "\n"
                End If
            Else
                strDescription = ""
            End If

            ' Only human-controlled flights get briefing text and count toward the human flight
            ' totals. AI flights go straight to the bookkeeping below.
            If rsUnits.Fields("Control").Value = "Human" Then

                intHumanFlights = intHumanFlights + 1

                strLine = Affiliation(item, strGroupName, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & " (" & rsTemp.Fields("Number_Objects").Value & " x "

                If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then

                    strLine = strLine & rsUnits.Fields("Verbose_Names_Allies").Value & ")" & "\n"
                    strLine = strLine & strDescription
                    strLine = strLine & "Reinforcement Mission: " & "Transfer your aircraft safely to the front line. Follow your waypoints, be quick and land safely. Your aircraft is needed urgently by " & Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & "." & "\n\n"

                    intHumanFlightsRed = intHumanFlightsRed + 1
                    strPropertiesRed = strPropertiesRed & strLine

                Else

                    strLine = strLine & rsUnits.Fields("Verbose_Names_Axis").Value & ")" & "\n"
                    strLine = strLine & strDescription
                    strLine = strLine & "Reinforcement Mission: " & "Transfer your aircraft safely to the front line. Follow your waypoints, be quick and land safely. Your aircraft is needed urgently by " & Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value) & "." & "\n\n"

                    intHumanFlightsBlue = intHumanFlightsBlue + 1
                    strPropertiesBlue = strPropertiesBlue & strLine

                End If

            End If

            ' Marks the replacement rows used so later calls do not select them again. The filter
            ' has no Used = 0 test, so every matching row is set, including rows already used.
            strSQL = "UPDATE Resupply_Replacements SET Used = 1 " & "WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' " & "AND Committed = 1 " & "AND ObjType = '" & Replace(rsUnits.Fields("Obj_Type").Value & "", "'", "''") & "' " & "AND Unit_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' " & "AND Number_Objects > 0"
            ExecuteDBCommand(item, strSQL, True)
            ' Both counters advance only after the flight is fully written. Capped or abandoned
            ' flights therefore consume neither a name digit nor an altitude step.
            hashSupplyMission(editedSupplyPoint) = hashSupplyMission(editedSupplyPoint) + 1 'Supply Mission
            hashReinforcement(strReinforceGroup) = hashReinforcement(strReinforceGroup) + 1 'Reinforcement

            ''
            '' Add Unit Map Name
            ''

            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                ' With MySQL extended inserts, a value tuple with a trailing comma is appended to
                ' strSQLUNM for a batched insert, and the single-row insert below is skipped.
                strSQLUNM = strSQLUNM & "('" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', '" & Replace(strGroupName, "'", "''") & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(User(item).TxtTheatre & "", "'", "''") & "', '" & Replace(strThisMissionName & "", "'", "''") & ".mis'),"
                GoTo ExitRoutine
            End If

            strSQL = "INSERT INTO Unit_Name_Mapping " & "(Unit_Name,InGame_Name,Nationality,Theatre,Mission) " & "VALUES (" & "'" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', " & "'" & Replace(strGroupName, "'", "''") & "', " & "'" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', " & "'" & Replace(User(item).TxtTheatre & "", "'", "''") & "', " & "'" & Replace(strThisMissionName & "", "'", "''") & ".mis')"
            ExecuteDBCommand(item, strSQL, True)

ExitRoutine:
            ' Every path that reaches this label, including the early exits, closes rsTemp if it
            ' is still open.
            If rsTemp.State > 0 Then rsTemp.Close()

            Exit Sub

        Catch ex As Exception
            ' Errors are shown with the Err number and description in a critical message box and
            ' are not rethrown, so the caller carries on.
            Call basMess.MessageBox("basMissionBuilder.subMakeTopUp: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
End Module
