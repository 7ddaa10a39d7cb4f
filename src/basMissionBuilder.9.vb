' Runs the per-mission industrial economy against the campaign database through ADODB recordsets
' and SQL commands. The grouped production routine credits each side's operational factories with
' damage-scaled production points. It then sums those points per city and produced unit type, buys
' whole units at the unit's purchase cost, and hands them to the nearest suitable resupply point
' through isIssueReinforcements. Points left over are written back across the group's factories.
' It finally refills fuel dumps up to capacity and moves any overflow into off-map reserves. The
' repair routine separately restores damaged factories a step at a time and other installations in
' full once enough time has passed.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module basMissionBuilder

    ''' <summary>
    ''' Runs once per mission build. Each side's factories are credited first, and only then are the
    ''' per-group totals read back. The group query depends on the credits already being in the
    ''' table, so the two steps must stay in this order. Each group's Production_Points is then
    ''' reset to an even share of what it did not spend.
    ''' </summary>
    Public Sub subAllocateGroupedIndustrialProduction(ByVal item As Integer)

        'Allocate industrial production points to non-zero groups of factories
        'All factories in the group produced the same type of unit
        'Group factories into Factory Districts if possible, otherwise Factory Partials
        'Provide supply if any pips to spare after elite units are purchased

        Dim alignmentSelector As Integer
        Dim strSQL As String
        Dim rsProductionUnit As New ADODB.Recordset
        Dim rsSupplyUnit As New ADODB.Recordset
        Dim rsFuel As New ADODB.Recordset
        ' Holds the per-mission point rate during the crediting updates, then is overwritten by
        ' each group's summed bank inside the loop. The Select Case resets it for the next side.
        Dim intPtBank As Integer
        Dim intNFGroup As Integer
        Dim strAlignment As String
        Dim strFactoryControl As String
        Dim intPtsLeftover As Integer
        Dim intUnitsThisFactory As Integer
        Dim intUnitsProduced As Integer
        Dim intCost As Integer
        Dim strCity As String
        Dim strCityHolding As String
        Dim strUnitClass As String
        Dim strUnitDescription As String
        Dim strMessage As String
        Dim x As Double
        Dim y As Double
        Dim intDUCap As Integer
        Dim intDUHold As Integer
        Dim intDUSpace As Integer
        ' Fuel units added to one dump this mission, before they are split between the dump and
        ' off-map reserves.
        Dim intDUToDS As Integer

        Try

            ' Only continue if the user is ready to begin
            With User(item)
                ' Campaign setup must have finished for this user, or nothing is allocated.
                If Not .IsCampaignInitialized Then Exit Sub
            End With

            'Only continue if manual replacements allowed
            If CS_Factory_Production <> 1 Then Exit Sub

            'Only continue if grouped allocation is requested
            If CS_Factory_Production_Groups <> 1 Then Exit Sub

            ' Pass 0 handles the Allied side ('r') and pass 1 the Axis side ('g'). Every query in
            ' the pass filters on that Controlled value.
            For alignmentSelector = 0 To 1

                Select Case alignmentSelector
                    Case 0
                        strAlignment = "r"
                        ' Base points per mission are the side's rate times mission length. The
                        ' updates below scale this by 3, 2 or 1 by factory size and by
                        ' (100-Damage_Level)/100. For example, a bank of 40 at a large district
                        ' with 25 damage adds 3*40*75/100 = 90 points.
                        intPtBank = CS_Factory_Production_Rate_Allied * CS_Mission_Length
                    Case 1
                        strAlignment = "g"
                        intPtBank = CS_Factory_Production_Rate_Axis * CS_Mission_Length
                End Select

                'Give Large Factory Districts 3 * intPtBank points
                strSQL = "UPDATE Industrial_Installations SET Production_Points = Production_Points+3*" & intPtBank & "*(100-Damage_Level)/100 WHERE Installation_Type = 'Factory District Large' AND Controlled='" & strAlignment & "' AND Status = 'Operational' AND Capacity='Production' AND Map='" & strThisMissionMap & "';"
                'This operation assumes the pp rate is the same for all factory types.
                ExecuteDBCommand(item, strSQL, True)

                'Give Medium Factory Districts 2 * intPtBank points
                strSQL = "UPDATE Industrial_Installations SET Production_Points = Production_Points+2*" & intPtBank & "*(100-Damage_Level)/100 WHERE Installation_Type = 'Factory District Medium' AND Controlled='" & strAlignment & "' AND Status = 'Operational' AND Capacity='Production' AND Map='" & strThisMissionMap & "';"
                'This operation assumes the pp rate is the same for all factory types.
                ExecuteDBCommand(item, strSQL, True)

                'Give other Factories 1 * intPtBank points
                strSQL = "UPDATE Industrial_Installations SET Production_Points = Production_Points+" & intPtBank & "*(100-Damage_Level)/100 WHERE Installation_Type LIKE 'Factory%' AND Installation_Type <> 'Factory District Large' AND Installation_Type <> 'Factory District Medium' AND Controlled='" & strAlignment & "' AND Status = 'Operational' AND Capacity='Production' AND Map='" & strThisMissionMap & "';"
                'This operation assumes the pp rate is the same for all factory types.
                ExecuteDBCommand(item, strSQL, True)

                'Get all the production units and cities
                With User(item)
                    ' The two statements differ only in the string-length function, LENGTH for
                    ' MySQL and LEN otherwise. Rows with a blank Holding are excluded, and each
                    ' row is one city/unit-type group with its factory count and summed points.
                    If (.DatabaseProvider = "mysql") Then
                        strSQL = "SELECT City, Holding, Count(*) AS NFGroup, SUM(Production_Points) AS Bank " & _
                                    "FROM Industrial_Installations " & _
                                    "WHERE Map = '" & strThisMissionMap & "' " & _
                                    "AND Installation_Type LIKE 'Factory%' " & _
                                    "AND Status = 'Operational' " & _
                                    "AND LENGTH(Holding) > 0 " & _
                                    "AND Controlled = '" & strAlignment & "' GROUP BY City,Holding ORDER BY Holding;"
                    Else
                        strSQL = "SELECT City, Holding, Count(*) AS NFGroup, SUM(Production_Points) AS Bank " & _
                                    "FROM Industrial_Installations " & _
                                    "WHERE Map = '" & strThisMissionMap & "' " & _
                                    "AND Installation_Type LIKE 'Factory%' " & _
                                    "AND Status = 'Operational' " & _
                                    "AND LEN(Holding) > 0 " & _
                                    "AND Controlled = '" & strAlignment & "' GROUP BY City,Holding ORDER BY Holding;"
                    End If
                End With

                ' The group recordset stays open while the supply lookups and updates below run
                ' against the same table.
                openDBRecordset(item, rsProductionUnit, strSQL)

                'Work out excess ppts (if any) and buy elite replacements
                Do Until rsProductionUnit.EOF
                    'get the city
                    strCity = rsProductionUnit.Fields("City").Value

                    'Find out how many units are allocated to the group
                    intNFGroup = rsProductionUnit.Fields("NFGroup").Value

                    'store alignment
                    strFactoryControl = strAlignment

                    'Get intPtBank
                    intPtBank = rsProductionUnit.Fields("Bank").Value

                    'Find out what unit is bought by the group
                    strCityHolding = rsProductionUnit.Fields("Holding").Value

                    'Work out how many points are needed to buy one unit
                    If strCityHolding = "Empty" Or Len(Trim(strCityHolding)) = 0 Then
                        ' A group holding 'Empty' or nothing costs 0, so it buys no units. Its
                        ' points are left untouched and keep accumulating.
                        intCost = 0
                    Else
                        intCost = getPurchaseCost(item, strCityHolding)
                    End If
                    ' Class and description are looked up even when the cost is 0. Only the first
                    ' letter of the class is used later, to pick the reinforcement route.
                    strUnitClass = getObjectClass(item, strCityHolding)
                    strUnitDescription = strEncodeQ(getObjectVerbose(item, strCityHolding, strAlignment))

                    'Work out how many units this group buys this mission
                    If intCost > 0 Then
                        ' Whole units only. A bank of 250 at cost 60 gives Floor(4.17) = 4 units
                        ' and leaves 250 - 240 = 10 points.
                        intUnitsThisFactory = Math.Floor(intPtBank / intCost)
                    Else
                        intUnitsThisFactory = 0
                    End If
                    'Work out how many Ppts are left for each factory
                    intPtsLeftover = intPtBank - intUnitsThisFactory * intCost

                    ' Groups that cannot afford a single unit are skipped entirely, so their
                    ' summed points stay spread across the factories as they were.
                    If intUnitsThisFactory > 0 And intCost > 0 Then
                        'Determine whether it can provide supply in this district
                        strSQL = "SELECT Location, IA_X, IA_Y" & _
                                  " FROM Industrial_Installations" & _
                                  " WHERE Installation_Type LIKE 'Factory%'" & _
                                  " AND City = '" & strSQLquote(strCity) & "'" & _
                                  " AND Map = '" & strThisMissionMap & "'" & _
                                  " AND Status = 'Operational'" & _
                                  " AND Controlled = '" & strAlignment & "'" & _
                                  " AND Holding = '" & strSQLquote(strCityHolding) & "'" & _
                                  " ORDER BY Location;"

                        ' Lists the group's factories by Location. The first row supplies the
                        ' coordinates used to find the nearest resupply point and receives the
                        ' remainder points below.
                        openDBRecordset(item, rsSupplyUnit, strSQL)

                        If Not rsSupplyUnit.EOF Then
                            'Attempt to provide replacements
                            x = rsSupplyUnit.Fields("IA_X").Value
                            ' These coordinates are compared against Resupply_Points positions to
                            ' rank candidate sites by distance.
                            y = rsSupplyUnit.Fields("IA_Y").Value

                            ' If no resupply point accepts the units, nothing is bought. The whole
                            ' bank is restored as leftover and a campaign notice is posted for
                            ' that side.
                            If Not isIssueReinforcements(item, strCityHolding, intUnitsThisFactory, strUnitClass, x, y, strFactoryControl) Then
                                'report failure
                                intPtsLeftover = intPtBank
                                strMessage = modUtilities.strAlignment(strAlignment) & " factory " & Replace(rsSupplyUnit.Fields("Location").Value, "_", " ") & " (" & strCity & ") was unable to consign produced units of type """ & strUnitDescription & """. " & "No supply locations could accept this kind of reinforcement, so the unspent production points were banked amongst the production group."
                                Call subCampaignNotice(item, strThisMissionMap, strLastMissionSequenceNumber, strAlignment, strMessage)
                            End If

                            'Work out how many units the group will produce
                            intUnitsProduced = Math.Floor(intPtsLeftover / intNFGroup)

                            'Set production points to Units_Produced for all factories in the group that can accept it
                            strSQL = "UPDATE Industrial_Installations" & _
                                    " SET Production_Points = " & intUnitsProduced & _
                                    " WHERE Map = '" & strThisMissionMap & "'" & _
                                    " AND Installation_Type LIKE 'Factory%'" & _
                                    " AND City = '" & strSQLquote(strCity) & "'" & _
                                    " AND Status = 'Operational'" & _
                                    " AND Controlled = '" & strAlignment & "'" & _
                                    " AND Holding = '" & strSQLquote(strCityHolding) & "';"
                            ' Every factory in the group is set, not incremented, to an equal
                            ' share. With 10 leftover points and 3 factories, each gets
                            ' Floor(10/3) = 3.
                            ExecuteDBCommand(item, strSQL, True)
                            'Allocate the city's remaining intPtsLeftover to the district source
                            intPtsLeftover = intPtsLeftover - intNFGroup * intUnitsProduced
                            ' The share remainder goes to the first factory by Location, so no
                            ' points are lost. In the example above, 10 - 3*3 = 1 is added there,
                            ' leaving that factory at 4 and the others at 3.
                            strSQL = "UPDATE Industrial_Installations" & _
                                     " SET Production_Points = Production_Points+" & intPtsLeftover & _
                                     " WHERE Map = '" & strThisMissionMap & "'" & _
                                     " AND Installation_Type LIKE 'Factory%'" & _
                                     " AND Location = '" & strSQLquote(rsSupplyUnit.Fields("Location").Value) & "';"
                            ' This update matches on Location alone within the map and factory
                            ' types.
                            ExecuteDBCommand(item, strSQL, True)
                        Else
                            'Work out how many units the group will produce
                            intUnitsProduced = Math.Floor(intPtBank / intNFGroup)
                            'Set production points to Units_Produced for all factories in the group that can accept it
                            strSQL = "UPDATE Industrial_Installations" & _
                                    " SET Production_Points = " & intUnitsProduced & _
                                    " WHERE Map = '" & strThisMissionMap & "'" & _
                                    " AND Installation_Type LIKE 'Factory%'" & _
                                    " AND City = '" & strSQLquote(strCity) & "'" & _
                                    " AND Controlled = '" & strAlignment & "'" & _
                                    " AND Status = 'Operational'" & _
                                    " AND Holding = '" & strSQLquote(strCityHolding) & "';"
                            ' Runs when no factory row matched the city and holding. Each factory
                            ' is set to Floor(bank/count), with no remainder step in this branch.
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                        ' The supply recordset is reused for the next group, so it is closed here
                        ' in both branches.
                        rsSupplyUnit.Close()
                    End If

                    ' Advances to the next city/unit-type group for the current side.
                    rsProductionUnit.MoveNext()
                Loop

                ' Closed before the next side's pass reopens the same recordset object.
                rsProductionUnit.Close()

            Next alignmentSelector

            'Allocate supply points to all fuel dumps
            If CS_Track_Fuel_Consumption = 1 Then

                ' Fuel refill runs only when fuel consumption is tracked. Dumps with Controlled =
                ' 'n' are excluded. For this installation type, Holding and Capacity are read as
                ' numbers.
                strSQL = "SELECT * FROM Industrial_Installations" & _
                          " WHERE Map = '" & strThisMissionMap & "'" & _
                          " AND Installation_Type = 'Fuel'" & _
                          " AND Status = 'Operational'" & _
                          " AND Controlled <> 'n';"

                openDBRecordset(item, rsFuel, strSQL)

                Do Until rsFuel.EOF
                    'Determine current holding at DUMP
                    intDUHold = rsFuel.Fields("Holding").Value
                    'Determine capacity of DUMP
                    intDUCap = rsFuel.Fields("Capacity").Value
                    'Determine space at DUMP
                    intDUSpace = intDUCap - intDUHold

                    Select Case UCase(rsFuel.Fields("Controlled").Value)
                        Case "R"
                            ' The refill is the side's rate per 1000 units of capacity, rounded by
                            ' CInt, times mission length. For example, capacity 5000 at rate 20
                            ' gives CInt(100) = 100, and over 4 hours that is 400. CInt rounds
                            ' halves to even, so 2.5 becomes 2.
                            intDUToDS = CS_Mission_Length * CInt(CS_Supply_Production_Rate_Allied * intDUCap / 1000)
                        Case "G"
                            intDUToDS = CS_Mission_Length * CInt(CS_Supply_Production_Rate_Axis * intDUCap / 1000)
                    End Select

                    ' A refill that fits in the free space is simply added to Holding.
                    If intDUToDS <= intDUSpace Then

                        strSQL = "UPDATE Industrial_Installations" & _
                                  " SET Holding=Holding+" & intDUToDS & _
                                  " WHERE Map = '" & strThisMissionMap & "'" & _
                                  " AND Installation_Type = 'Fuel'" & _
                                  " AND Location = '" & strSQLquote(rsFuel.Fields("Location").Value) & "';"
                        ExecuteDBCommand(item, strSQL, True)
                    Else
                        ' Otherwise the dump is filled to exactly its capacity and the excess goes
                        ' to that side's off-map reserve. With 400 to add and Holding 4800 of
                        ' 5000, the dump becomes 5000 and 200 goes to reserves.
                        strSQL = "UPDATE Industrial_Installations" & _
                                " SET Holding=" & intDUCap & _
                                " WHERE Map = '" & strThisMissionMap & "'" & _
                                " AND Installation_Type = 'Fuel'" & _
                                " AND Location = '" & strSQLquote(rsFuel.Fields("Location").Value) & "';"
                        ExecuteDBCommand(item, strSQL, True)
                        Select Case UCase(rsFuel.Fields("Controlled").Value)
                            Case "R"
                                strSQL = "UPDATE OffMap_Supply_Reserves" & _
                                        " SET Allied_OffMap_Reserves=Allied_OffMap_Reserves+" & (intDUToDS - intDUSpace) & ";"
                            Case "G"
                                strSQL = "UPDATE OffMap_Supply_Reserves" & _
                                        " SET Axis_OffMap_Reserves=Axis_OffMap_Reserves+" & (intDUToDS - intDUSpace) & ";"
                        End Select
                        ExecuteDBCommand(item, strSQL, True)
                    End If

                    rsFuel.MoveNext()
                Loop

                rsFuel.Close()

            End If

        Catch ex As Exception
            ' Any exception ends the whole allocation, including the fuel step, and is only
            ' reported in a message box. Updates already executed stay in the database.
            basMess.MessageBox("basMissionBuilder.subAllocateGroupedIndustrialProduction: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the units to the nearest resupply point whose transport mode matches the unit class
    ''' and that isSPvalid accepts for this unit type. Returns True only after that point's
    ''' replacement count has been inserted or increased.
    ''' </summary>
    Private Function isIssueReinforcements(ByVal item As Integer, ByVal strProductionUnit As String, ByVal intUnitsProduced As Integer, ByVal strUnitClass As String, ByVal dblFactoryX As Double, ByVal dblFactoryY As Double, ByVal strFactoryControl As String) As Boolean

        'check to see if a supply location is able to reinforce with this unit
        'if so, reinforce with intUnitsProduced and return True
        'else return False

        Dim blnret As Boolean
        Dim strSQL As String
        Dim rsRepSite As New ADODB.Recordset
        Dim rsSupplySite As New ADODB.Recordset
        Dim strRepUnit As String
        Dim blnValidSP As Boolean
        Dim strReinforcementDomain As String

        Try

            blnret = False

            ' An empty unit type, production mode off, or a zero unit count all return False
            ' without touching the database.
            If Len(strProductionUnit) > 0 And CS_Factory_Production = 1 Then
                If intUnitsProduced > 0 Then

                    ' The first letter of the unit class picks the supply route. A, V, T and E go
                    ' by road, R by rail, S by ship and P by air.
                    Select Case Left(strUnitClass, 1)
                        Case "A", "V", "T", "E"
                            strReinforcementDomain = "Road"
                        Case "R"
                            strReinforcementDomain = "Railway"
                        Case "S"
                            strReinforcementDomain = "Ship_Supply"
                        Case "P"
                            strReinforcementDomain = "Air_Supply"
                    End Select

                    'Find supply locations close to this factory under the appropriate supply mode
                    With User(item)
                        ' Candidate sites are ordered by straight-line distance from the factory,
                        ' written in each provider's SQL dialect. Only the side that controls the
                        ' factory is searched.
                        If (.DatabaseProvider = "mysql") Then
                            strSQL = "SELECT * FROM Resupply_Points WHERE Map = '" & strThisMissionMap & "' AND Supply_Control = '" & strFactoryControl & "' AND Supply_Type = '" & strReinforcementDomain & "' ORDER BY Sqrt(POWER(Point_X - " & dblFactoryX & ",2) + POWER(Point_Y - " & dblFactoryY & ",2));"
                        ElseIf (.DatabaseProvider = "msaccess") Then
                            strSQL = "SELECT * FROM Resupply_Points WHERE Map = '" & strThisMissionMap & "' AND Supply_Control = '" & strFactoryControl & "' AND Supply_Type = '" & strReinforcementDomain & "' ORDER BY Sqr((Point_X - " & dblFactoryX & ")^2 + (Point_Y - " & dblFactoryY & ")^2);"
                        End If
                    End With

                    openDBRecordset(item, rsSupplySite, strSQL)

                    ' Sites are tried nearest first, and the first one that passes the validity
                    ' check receives all the units.
                    Do Until rsSupplySite.EOF

                        strRepUnit = rsSupplySite.Fields("Supply_Point").Value
                        ' isSPvalid decides whether this supply point may take this unit type.
                        ' Invalid sites are skipped rather than ending the search.
                        blnValidSP = isSPvalid(item, strThisMissionMap, strRepUnit, strProductionUnit)

                        If blnValidSP Then
                            'look for existing replacements
                            strSQL = "SELECT * FROM Resupply_Replacements WHERE Map = '" & strThisMissionMap & "' AND Supply_Point = '" & strSQLquote(strRepUnit) & "' AND Committed = 0 AND Transit = 0 AND ObjType = '" & strSQLquote(strProductionUnit) & "';"
                            openDBRecordset(item, rsRepSite, strSQL)

                            ' Units are pooled into one uncommitted, not-in-transit row per supply
                            ' point and unit type. A new row is inserted only when no such row
                            ' exists.
                            If rsRepSite.EOF Then
                                'add replacements to RR table
                                strSQL = "INSERT INTO Resupply_Replacements (Supply_Point,Map, Number_Objects,Committed,ObjType,Unit_Name,Used,Transit) VALUES ('" & strSQLquote(strRepUnit) & "', '" & strThisMissionMap & "', " & intUnitsProduced & ", 0, '" & strSQLquote(strProductionUnit) & "', '',0,0);"
                                ExecuteDBCommand(item, strSQL, True)
                            Else
                                'create replacement
                                strSQL = "UPDATE Resupply_Replacements SET Number_Objects = " & rsRepSite.Fields("Number_Objects").Value + intUnitsProduced & " WHERE " & _
                                         "Supply_Point = '" & strSQLquote(strRepUnit) & "' AND " & _
                                         "Map = '" & strThisMissionMap & "' AND " & _
                                         "ObjType = '" & strSQLquote(strProductionUnit) & "' AND " & _
                                         "Committed = 0 AND " & _
                                         "Transit = 0;"
                                ' The new count is computed from the value read in this recordset
                                ' plus the units produced, then written back.
                                ExecuteDBCommand(item, strSQL, True)
                            End If

                            'ensure the Replacements are updated before the next factory issues off of the DB table
                            rsRepSite.Close()
                            ' Both recordsets are closed here because Exit Try jumps past the
                            ' Close after the loop.
                            rsSupplySite.Close()
                            blnret = True
                            Exit Try
                        End If

                        rsSupplySite.MoveNext()

                    Loop

                    ' Reached only when no site was valid, so the function returns False.
                    rsSupplySite.Close()
                End If
            End If

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.isIssueReinforcements: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

        ' Also returns False if an exception occurred before a site was updated.
        Return blnret
    End Function

    ''' <summary>
    ''' Applies one mission's worth of repair to every destroyed or damaged installation on the map,
    ''' when automatic industrial repair is enabled.
    ''' </summary>
    Public Sub subUpdateIndInfDamageFromRepair(ByVal item As Integer)
        'if auto repairs are on repair industrial and infra damage
        'else
        'do nothing

        'Restore factory districts and partials gradually over approx 1/2 mission length
        'Restore fueld dumps gradually over approx 2 mission lengths

        Dim dblRepairTime As Double
        Dim rsWork As New ADODB.Recordset
        Dim strSQL As String
        Dim strInstallationType As String
        Dim dtNextRepair As Date
        Dim intDamage As Integer
        Dim intSplitEvent As Integer
        Dim intSystemDamage As Integer
        Dim strEventDate As String

        Try

            'Only continue if factory repair is on
            If CS_Auto_Industrial_Repair <> 1 Then Exit Sub

            ' This is the repair time in hours, since it is added with DateAdd in hours below.
            dblRepairTime = CS_Industrial_Repair_Time

            'Restore Units from damage
            strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strThisMissionMap & "' AND (Status = 'Destroyed' OR Damage_Level > 0);"
            ' Selects rows that are destroyed or still carry damage, so fully repaired
            ' installations are not touched.
            openDBRecordset(item, rsWork, strSQL)

            Do Until rsWork.EOF
                strInstallationType = rsWork.Fields("Installation_Type").Value
                ' Factory districts and partials are repaired gradually, and they return to
                ' Operational and Production immediately, even if some damage remains.
                If InStr(strInstallationType, "Factory District") > 0 Or InStr(strInstallationType, "Factory Partial") > 0 Then
                    ' Repair per mission is 100*L/(R+L). With a mission length of 4 and repair
                    ' time of 4, that is 50, so a factory at 70 damage drops to 20.
                    intDamage = Math.Min(100, CInt(100 * CS_Mission_Length / (dblRepairTime + CS_Mission_Length)))
                    intDamage = Math.Min(100, intDamage)
                    ' Clamped at 0 so a lightly damaged factory ends fully repaired rather than
                    ' negative.
                    intSystemDamage = Math.Max(0, rsWork.Fields("Damage_Level").Value - intDamage)
                    ' The event time is stamped as the end of the last mission, which is its start
                    ' plus the mission length.
                    strEventDate = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))
                    strSQL = "UPDATE Industrial_Installations" & _
                            " SET Status = 'Operational'," & _
                            " Damage_Level = " & intSystemDamage & "," & _
                            " Event_Date = '" & strEventDate & "'," & _
                            " Capacity = 'Production'" & _
                            " WHERE Map = '" & strThisMissionMap & "'" & _
                            " AND Location = '" & strSQLquote(rsWork.Fields("Location").Value) & "';"
                    ExecuteDBCommand(item, strSQL, True)
                Else
                    ' Other installations are restored all at once when their last event time plus
                    ' repair time plus one mission length has been reached. An event at 10:00 with
                    ' R = 8 and L = 4 becomes due at 22:00.
                    dtNextRepair = DateAdd(DateInterval.Hour, dblRepairTime + CS_Mission_Length, SN2DT(rsWork.Fields("Event_Date").Value))
                    strEventDate = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))
                    intSplitEvent = DateDiff(DateInterval.Minute, dtNextRepair, SN2DT(strEventDate))
                    ' A non-negative minute difference means the due time is at or before this
                    ' mission's end. Continuing the example, a mission starting at 20:00 ends at
                    ' 24:00, 120 minutes past due, so the installation is restored.
                    If intSplitEvent >= 0 Then
                        ' Fuel dumps keep their numeric Capacity, which the refill step uses as a
                        ' size, so only the other types get Capacity reset to 'Production'.
                        If strInstallationType = "Fuel" Then
                            strSQL = "UPDATE Industrial_Installations" & _
                                    " SET Status = 'Operational'," & _
                                    " Damage_Level = 0," & _
                                    " Event_Date = '" & strEventDate & "'" & _
                                    " WHERE Map = '" & strThisMissionMap & "'" & _
                                    " AND Location = '" & strSQLquote(rsWork.Fields("Location").Value) & "';"
                        Else
                            strSQL = "UPDATE Industrial_Installations" & _
                                    " SET Status = 'Operational'," & _
                                    " Damage_Level = 0," & _
                                    " Capacity = 'Production'," & _
                                    " Event_Date = '" & strEventDate & "'" & _
                                    " WHERE Map = '" & strThisMissionMap & "'" & _
                                    " AND Location = '" & strSQLquote(rsWork.Fields("Location").Value) & "';"
                        End If
                        ' Restoration also resets Event_Date, so a later hit starts a new repair
                        ' wait from that time.
                        ExecuteDBCommand(item, strSQL, True)
                    End If
                End If

                rsWork.MoveNext()
            Loop

            rsWork.Close()

        Catch ex As Exception
            ' An error stops repairs partway through. Rows already updated stay repaired.
            basMess.MessageBox("basMissionBuilder.subUpdateIndInfDamageFromRepair: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

End Module
