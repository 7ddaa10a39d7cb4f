' Persists the units of an analysed mission and records which of them withdraw into resupply.
' subStoreUnitHashtable first syncs positions between hashTransporter and hashUnit, so that
' carried units end where their carrier ended. It then writes one ObjMissionData row for each unit
' that is not withdrawing, either one statement per unit or as a single multi-row insert on mysql.
' For each unit it calls isWithdrawing, which checks for a withdrawal point or airbase near the
' unit and, if one matches, adds the unit to Resupply_Replacements and optionally to off-map fuel
' reserves. Ship units also get a Ship_Damage_Status row through subStoreShipDamageStatus.
Imports ADODB
Partial Module modMissionAnalyzer

    ''' <summary>
    ''' The item argument indexes User for database settings and is passed to every database helper.
    ''' isValid reports success: it is True only when the unit table was empty or every step
    ''' finished and hashUnit was cleared.
    ''' </summary>
    Private Sub subStoreUnitHashtable(ByVal item As Integer, ByRef isValid As Boolean)

        Dim strSql As String
        Dim UnitItem As String
        Dim rs As ADODB.Recordset
        Dim rC1 As Integer
        Dim TransporterItem As String
        Dim UnitName As String
        Dim UnitEnumerator As IDictionaryEnumerator
        Dim TransporterName As String
        Dim ThisTransporter As SE_Transporter = Nothing
        Dim thisUnit As SE_Unit = Nothing
        Dim alTransporterKeys As ArrayList
        Dim alUnitKeys As ArrayList
        Dim strInsert As String
        Dim strExtendedInsert As String

        Try

            ' isValid is set False first, so any exception caught below leaves it False and leaves
            ' hashUnit unchanged.
            isValid = False

            'create and assign values to two ArrayLists so we can iterate through one and remove/add entries in the other
            If hashUnit.Count = 0 Then
                ' An empty unit table counts as success, and nothing is written or cleared.
                isValid = True
                Exit Sub
            End If
            ' Assigning through a Hashtable indexer while enumerating its own Keys would make the
            ' enumerator throw, so these loops run over copied key lists instead.
            alTransporterKeys = New ArrayList(hashTransporter.Keys)
            alUnitKeys = New ArrayList(hashUnit.Keys)

            For Each TransporterItem In alTransporterKeys
                ' The trimmed key is used both to read the transporter and to write it back.
                TransporterItem = Trim(TransporterItem)
                ThisTransporter = hashTransporter(TransporterItem)
                ' A transporter is matched to the unit whose hashUnit key equals its Name, and it
                ' takes that unit's final position. An unmatched transporter only raises an
                ' informational message (64), keeps its old coordinates and does not stop the
                ' loop.
                If hashUnit.ContainsKey(ThisTransporter.Name) Then
                    thisUnit = hashUnit(ThisTransporter.Name)
                    ThisTransporter.X = thisUnit.X
                    ThisTransporter.Y = thisUnit.Y
                    ThisTransporter.Z = thisUnit.Z
                    hashTransporter(TransporterItem) = ThisTransporter
                Else
                    MessageBox("modMissionAnalyzer.subStoreUnitHashtable: unregistered Transporter " & ThisTransporter.Name, 64)
                End If
            Next

            ' This pass must follow the first one so that transporter coordinates are already
            ' current. A unit whose Transporting_Group names a transporter is moved to that
            ' transporter's position. Every transporter is checked, so if several carry the same
            ' Name, the last one in key order decides the position.
            For Each UnitItem In alUnitKeys

                thisUnit = hashUnit(UnitItem)
                For Each TransporterItem In alTransporterKeys
                    ThisTransporter = hashTransporter(TransporterItem)
                    ' Units with Quantity 0 or less keep their own coordinates even when they name
                    ' a transporter.
                    If ThisTransporter.Name = thisUnit.Transporting_Group And thisUnit.Quantity > 0 Then
                        thisUnit.X = ThisTransporter.X
                        thisUnit.Y = ThisTransporter.Y
                        thisUnit.Z = ThisTransporter.Z
                        hashUnit(UnitItem) = thisUnit
                    End If
                Next

            Next

            ' The values below follow this column order exactly; Dissolved is always written as 0.
            strInsert = "INSERT INTO ObjMissionData (Mission_Name, Unit_Name, Obj_Group_Name, Obj_Type, Obj_Nationality, Transporting_Group, Dissolved, Obj_Parent, Start_X_Axis, Start_Y_Axis, Start_Orientation, GAttack_X_Axis, GAttack_Y_Axis, Fuel, Fuel_Freight, Skill, Skill0, Skill1, Skill2, Skill3, OnlyAI, Quantity, Morale, Refueling, Penalty, Recon_Percent, Skin, Theatre) VALUES "
            ' On mysql the accumulator starts as the bare header, so the check after the loop can
            ' tell whether any row was appended.
            If User(item).DatabaseProvider = "mysql" Then
                strExtendedInsert = strInsert
            End If

            ' The loop assigns only to the local thisUnit and never into hashUnit, so hashUnit can
            ' be enumerated directly here.
            UnitEnumerator = hashUnit.GetEnumerator()
            While UnitEnumerator.MoveNext()

                UnitName = UnitEnumerator.Key
                thisUnit = UnitEnumerator.Value

                ' Units still marked "Disembark" are written with "Independent" as their
                ' transporting group.
                If thisUnit.Transporting_Group = "Disembark" Then
                    thisUnit.Transporting_Group = "Independent"
                End If

                ' Any Object_Class starting with "S" gets a damage row, whether or not the unit
                ' later withdraws.
                If Left(thisUnit.Object_Class, 1) = "S" Then
                    'Store ship Damage
                    subStoreShipDamageStatus(item, thisUnit, StrMissionName)
                End If

                'Is there a need to reset the Ammo levels
                If InStr(strAirframesLost, thisUnit.Object_Group_Name & "0|") > 0 Then
                    ' strAirframesLost holds group name plus slot digit plus "|". For example,
                    ' "JG52" with slot 2 gives "JG522|", which clears Penalty2 and its log. Each
                    ' of the four slots is checked on its own.
                    thisUnit.Penalty0 = 0
                    thisUnit.Penalty0Log = ""
                End If

                If InStr(strAirframesLost, thisUnit.Object_Group_Name & "1|") > 0 Then
                    thisUnit.Penalty1 = 0
                    thisUnit.Penalty1Log = ""
                End If

                If InStr(strAirframesLost, thisUnit.Object_Group_Name & "2|") > 0 Then
                    thisUnit.Penalty2 = 0
                    thisUnit.Penalty2Log = ""
                End If

                If InStr(strAirframesLost, thisUnit.Object_Group_Name & "3|") > 0 Then
                    thisUnit.Penalty3 = 0
                    thisUnit.Penalty3Log = ""
                End If

                ' Notices are sent only when landing penalties are enabled (value 1) and at least
                ' one log is non-empty. All four logs are then sent in slot order, including any
                ' empty ones.
                If CS_Landing_Penalties = 1 And _
                   (Len(thisUnit.Penalty0Log) > 0 Or _
                    Len(thisUnit.Penalty1Log) > 0 Or _
                    Len(thisUnit.Penalty2Log) > 0 Or _
                    Len(thisUnit.Penalty3Log) > 0) Then

                    subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, thisUnit.Nationality, thisUnit.Penalty0Log)
                    subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, thisUnit.Nationality, thisUnit.Penalty1Log)
                    subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, thisUnit.Nationality, thisUnit.Penalty2Log)
                    subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, thisUnit.Nationality, thisUnit.Penalty3Log)

                End If

                'Log its withdraw status
                If isWithdrawing(item, thisUnit) = False Or User(item).IsCampaignInitialized = False Then

                    ' A row is written when the unit is not withdrawing or the campaign is not
                    ' initialized. Because Or evaluates both operands, isWithdrawing and its
                    ' resupply bookkeeping run for every unit. Withdrawing units in an initialized
                    ' campaign get no row. On mysql with extended inserts, each row is appended
                    ' with a trailing comma and sent after the loop.
                    If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then

                        ' Fuel, Fuel_Freight and Refueling are floored at 0. The five penalties
                        ' are summed and then floored, so Penalty 2 plus Penalty0 -5 gives -3,
                        ' stored as 0. Recon is clamped to 0..100, so 130 is stored as 100.
                        ' Unit_Name passes through strEncodeQ, while the other text fields pass
                        ' through strSQLquote.
                        strExtendedInsert = strExtendedInsert & _
                                    "('" & _
                                    strSQLquote(StrMissionName) & "', '" & _
                                    strEncodeQ(thisUnit.Unit_Name) & "', '" & _
                                    strSQLquote(thisUnit.Object_Group_Name) & "', '" & _
                                    strSQLquote(thisUnit.Object_Type) & "', '" & _
                                    strSQLquote(thisUnit.Nationality) & "', '" & _
                                    strSQLquote(thisUnit.Transporting_Group) & "', " & _
                                    "0, '" & _
                                    strSQLquote(thisUnit.Parent) & "', " & _
                                    thisUnit.X & ", " & _
                                    thisUnit.Y & ", " & _
                                    thisUnit.Z & ", " & _
                                    thisUnit.TargetX & ", " & _
                                    thisUnit.TargetY & ", " & _
                                    Max(0, thisUnit.Fuel) & ", " & _
                                    Max(0, thisUnit.Fuel_Freight) & ", " & _
                                    thisUnit.Skill & ", " & _
                                    thisUnit.Skill0 & ", " & _
                                    thisUnit.Skill1 & ", " & _
                                    thisUnit.Skill2 & ", " & _
                                    thisUnit.Skill3 & ", " & _
                                    thisUnit.OnlyAI & ", " & _
                                    thisUnit.Quantity & ", " & _
                                    thisUnit.Morale & ", " & _
                                    Max(0, thisUnit.Refueling) & ", " & _
                                    Max(0, (thisUnit.Penalty + thisUnit.Penalty0 + thisUnit.Penalty1 + thisUnit.Penalty2 + thisUnit.Penalty3)) & ", " & _
                                    Min(100, CInt(Max(0, thisUnit.Recon))) & ", '" & _
                                    strSQLquote(thisUnit.Skin) & "', '" & _
                                    strSQLquote(User(item).TxtTheatre) & "'),"

                    Else

                        ' In every other case a complete single-row statement is built from the
                        ' header with the same value rules and executed at once, replacing the
                        ' previous one.
                        strExtendedInsert = strInsert & _
                                    "('" & _
                                    strSQLquote(StrMissionName) & "', '" & _
                                    strEncodeQ(thisUnit.Unit_Name) & "', '" & _
                                    strSQLquote(thisUnit.Object_Group_Name) & "', '" & _
                                    strSQLquote(thisUnit.Object_Type) & "', '" & _
                                    strSQLquote(thisUnit.Nationality) & "', '" & _
                                    strSQLquote(thisUnit.Transporting_Group) & "', " & _
                                    "0, '" & _
                                    strSQLquote(thisUnit.Parent) & "', " & _
                                    thisUnit.X & ", " & _
                                    thisUnit.Y & ", " & _
                                    thisUnit.Z & ", " & _
                                    thisUnit.TargetX & ", " & _
                                    thisUnit.TargetY & ", " & _
                                    Max(0, thisUnit.Fuel) & ", " & _
                                    Max(0, thisUnit.Fuel_Freight) & ", " & _
                                    thisUnit.Skill & ", " & _
                                    thisUnit.Skill0 & ", " & _
                                    thisUnit.Skill1 & ", " & _
                                    thisUnit.Skill2 & ", " & _
                                    thisUnit.Skill3 & ", " & _
                                    thisUnit.OnlyAI & ", " & _
                                    thisUnit.Quantity & ", " & _
                                    thisUnit.Morale & ", " & _
                                    Max(0, thisUnit.Refueling) & ", " & _
                                    Max(0, (thisUnit.Penalty + thisUnit.Penalty0 + thisUnit.Penalty1 + thisUnit.Penalty2 + thisUnit.Penalty3)) & ", " & _
                                    Min(100, CInt(Max(0, thisUnit.Recon))) & ", '" & _
                                    strSQLquote(thisUnit.Skin) & "', '" & _
                                    strSQLquote(User(item).TxtTheatre) & "');"

                        ExecuteDBCommand(item, strExtendedInsert, True)

                    End If

                End If

            End While

            ' The accumulator differs from the header only if a row was appended; Left then
            ' removes the trailing comma. For example, "VALUES (a),(b)," becomes "VALUES (a),(b)".
            ' If no unit qualified, nothing is sent.
            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True And strExtendedInsert <> strInsert Then
                strExtendedInsert = Left(strExtendedInsert, Len(strExtendedInsert) - 1)
                ExecuteDBCommand(item, strExtendedInsert, True)
            End If

            ' The unit table is cleared only after every write has been issued, which is what
            ' marks the store as complete.
            hashUnit.Clear()
            isValid = True

        Catch ex As Exception
            ' Message style 16 reports the error; the sub then returns with isValid False and
            ' hashUnit still filled.
            MessageBox("modMissionAnalyzer.subStoreUnitHashtable: " & Err.Number & " " & Err.Description, 16)

        End Try

    End Sub

    ''' <summary>
    ''' Writes one Ship_Damage_Status row per call: total damage, three hull values and gun damage
    ''' for the given mission. Errors are shown and swallowed, so the calling loop continues with
    ''' the next unit.
    ''' </summary>
    Private Sub subStoreShipDamageStatus(ByVal item As Integer, ByVal thisUnit As SE_Unit, ByVal strMissionName As String)

        Dim strSql As String

        Try

            strSql = "INSERT INTO Ship_Damage_Status (Mission_Name,Ship_Unit,Ship_Type,Ship_Nation,Total_Damage,Hull1,Hull2,Hull3,Guns) VALUES ('" & strSQLquote(strMissionName) & "', '" & _
                        strSQLquote(thisUnit.Object_Group_Name) & "', '" & strSQLquote(thisUnit.Object_Type) & "', '" & strSQLquote(thisUnit.Nationality) & "', " & thisUnit.ShipDamage & ", " & _
                        thisUnit.Hull1Damage & ", " & thisUnit.Hull2Damage & ", " & thisUnit.Hull3Damage & ", " & thisUnit.GunDamage & ");"

            ExecuteDBCommand(item, strSql, True)

        Catch ex As Exception

            MessageBox("modMissionAnalyzer.subStoreShipDamageStatus: " & Err.Number & " " & Err.Description, 16)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the unit is taken off the map into resupply, and it records that move
    ''' as a side effect. No return type is declared. On an exception no value is assigned before
    ''' the function returns.
    ''' </summary>
    Private Function isWithdrawing(ByVal item As Integer, ByVal thisUnit As SE_Unit)

        Dim strSql As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim rs1 As ADODB.Recordset = New ADODB.Recordset
        Dim X As String
        Dim Y As String
        Dim strSupplyPoint As String
        Dim TotalObjects As Integer

        Try
            ' Only initialized campaigns are handled, and only units whose Object_Class starts
            ' with "P".
            If User(item).IsCampaignInitialized = False Or Left(thisUnit.Object_Class, 1) <> "P" Then
                isWithdrawing = False
                Exit Function
            End If

            'If there is an supply withdrawal here then do not record it it as withdrawn
            'incase this was set as a routed convoy or advanced recceAttack
            'this unit will also be picked up as the transporter

            If User(item).DatabaseProvider = "mysql" Then
                ' An AIR_WITHDRAW point matches only at exactly the unit's X and Y, for the unit's
                ' own nationality; the type comparison ignores case. The two branches express the
                ' same query in each provider's function names.
                strSql = "SELECT Supply_Point, Point_X AS X, Point_Y AS Y FROM Resupply_Points WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Control = '" & strSQLquote(thisUnit.Nationality) & "' AND UPPER(Supply_Type) = 'AIR_WITHDRAW' AND Point_X=" & thisUnit.X & " AND Point_Y=" & thisUnit.Y & ";"
            Else
                strSql = "SELECT Supply_Point, Point_X AS X, Point_Y AS Y FROM Resupply_Points WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Control = '" & strSQLquote(thisUnit.Nationality) & "' AND UCase(Supply_Type) = 'AIR_WITHDRAW' AND Point_X=" & thisUnit.X & " AND Point_Y=" & thisUnit.Y & ";"
            End If

            openDBRecordset(item, rs1, strSql)
            ' With no withdrawal point at the unit's position, the fallback is a withdrawal
            ' airbase close enough to the unit.
            If rs1.EOF = True Then

                rs1.Close()

                If User(item).DatabaseProvider = "mysql" Then
                    ' Distance is measured from the runway midpoint. For example, Takeoff_X 1000
                    ' and Landing_X 3000 give 2000. The limit is CS_Control_Radius times 100, so a
                    ' radius of 50 allows 5000. The airbase name must contain "WITHDRAW" in any
                    ' case.
                    strSql = "SELECT Landing_X AS X, Landing_Y AS Y FROM Airbases WHERE Map = '" & strSQLquote(strThisMap) & "' AND SQRT(POWER((Takeoff_X+Landing_X)/2-" & thisUnit.X & ",2) + POWER((Takeoff_Y+Landing_Y)/2-" & thisUnit.Y & ",2))<" & CS_Control_Radius * 100 & " AND InStr(UPPER(Airbase_Name),'WITHDRAW')>=1;"
                Else
                    strSql = "SELECT Landing_X AS X, Landing_Y AS Y FROM Airbases WHERE Map = '" & strSQLquote(strThisMap) & "' AND SQR(((Takeoff_X+Landing_X)/2-" & thisUnit.X & ")^2 + ((Takeoff_Y+Landing_Y)/2-" & thisUnit.Y & ")^2)<" & CS_Control_Radius * 100 & " AND InStr(UCase(Airbase_Name),'WITHDRAW')>=1;"
                End If

                openDBRecordset(item, rs1, strSql)
                If rs1.EOF = True Then
                    isWithdrawing = False
                    rs1.Close()
                    Exit Function
                End If

                ' The first returned airbase is used; without an ORDER BY, the database decides
                ' which one that is when several match.
                X = rs1.Fields("X").Value
                Y = rs1.Fields("Y").Value

                If User(item).DatabaseProvider = "mysql" Then
                    ' Ordering by distance from the airbase's landing point makes the first row
                    ' the nearest Air_Supply point of the unit's nationality.
                    strSql = "SELECT * FROM Resupply_Points WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Control = '" & strSQLquote(thisUnit.Nationality) & "' AND Supply_Type = 'Air_Supply' ORDER BY SQRT(POWER(Point_X-" & X & ",2) + POWER(Point_Y-" & Y & ",2));"
                Else
                    strSql = "SELECT * FROM Resupply_Points WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Control = '" & strSQLquote(thisUnit.Nationality) & "' AND Supply_Type = 'Air_Supply' ORDER BY SQR((Point_X-" & X & ")^2 + (Point_Y-" & Y & ")^2);"
                End If

                openDBRecordset(item, rs, strSql)
                ' Without a supply point there is nowhere to book the unit, so it is not
                ' withdrawing.
                If rs.EOF = True Then
                    isWithdrawing = False
                    rs1.Close()
                    rs.Close()
                    Exit Function
                End If

                strSupplyPoint = rs.Fields("Supply_Point").Value

                rs1.Close()
                rs.Close()

            Else

                'Use withdrawal point as Resupply_Replacements key, this way generations of aerodrome withdrawal points will not be possible.
                strSupplyPoint = Replace(rs1.Fields("Supply_Point").Value, "Withdraw", "Supply")
                rs1.Close()

            End If

            ' Only an open entry matches: not used, not committed, and with a Transit equal to the
            ' unit's RefuelingTime.
            strSql = "SELECT * FROM Resupply_Replacements WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Point = '" & strSQLquote(strSupplyPoint) & "' AND ObjType = '" & strSQLquote(thisUnit.Object_Type) & "' AND Used = 0 AND Committed = 0 AND Transit = " & thisUnit.RefuelingTime & ";"
            openDBRecordset(item, rs, strSql)

            ' With no open entry, a new one is created that holds the unit's Quantity.
            If rs.EOF = True Then

                'Create a Resupply record as an offmap dynamic supply reserve
                strSql = "INSERT INTO Resupply_Replacements (Supply_Point, Map, Number_Objects, Committed, ObjType, Used, Transit) VALUES ('" & strSQLquote(strSupplyPoint) & "', '" & strSQLquote(strThisMap) & "', " & thisUnit.Quantity & ", 0, '" & strSQLquote(thisUnit.Object_Type) & "', 0," & thisUnit.RefuelingTime & ")"
                ExecuteDBCommand(item, strSql, True)

            Else

                'update the forces this unit represents
                TotalObjects = rs.Fields("Number_Objects").Value + thisUnit.Quantity
                ' The existing count is increased by the unit's Quantity, for example 4 existing
                ' plus 3 gives 7. The WHERE clause repeats the lookup's criteria.
                strSql = "UPDATE Resupply_Replacements SET Number_Objects = " & TotalObjects & " WHERE Map = '" & strSQLquote(strThisMap) & "' AND Supply_Point = '" & strSQLquote(strSupplyPoint) & "' AND ObjType = '" & strSQLquote(thisUnit.Object_Type) & "' AND Used = 0 AND Committed = 0 AND Transit = " & thisUnit.RefuelingTime & ";"
                ExecuteDBCommand(item, strSql, True)

            End If

            ' When fuel tracking is on (value 1), Fuel_Freight times Quantity is added to the
            ' reserves, for example 200 times 3 gives 600. Nationality "R" in any case goes to the
            ' Allied reserves; every other nationality goes to Axis.
            If CS_Track_Fuel_Consumption = 1 Then

                'Assumes (Quantity Gas X (contenance / 3.78))/5633 offmap
                strSql = "UPDATE OffMap_Supply_Reserves SET Allied_OffMap_Reserves = Allied_OffMap_Reserves + " & thisUnit.Fuel_Freight * thisUnit.Quantity & ";"
                If UCase(thisUnit.Nationality) = "R" Then
                    strSql = "UPDATE OffMap_Supply_Reserves SET Allied_OffMap_Reserves = Allied_OffMap_Reserves + " & thisUnit.Fuel_Freight * thisUnit.Quantity & ";"
                Else
                    strSql = "UPDATE OffMap_Supply_Reserves SET Axis_OffMap_Reserves = Axis_OffMap_Reserves + " & thisUnit.Fuel_Freight * thisUnit.Quantity & ";"
                End If
                ExecuteDBCommand(item, strSql, True)

            End If

            ' This point is reached only after the replacement entry was inserted or updated.
            rs.Close()
            isWithdrawing = True

        Catch ex As Exception

            ' Message style 16 reports the error, and the function returns without assigning a
            ' result.
            MessageBox("modMissionAnalyzer.isWithdrawing: " & Err.Number & " " & Err.Description, 16)

        End Try

    End Function

End Module
