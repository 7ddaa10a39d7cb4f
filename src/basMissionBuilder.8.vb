' Applies end-of-mission campaign updates: it reduces damage on bridges through repair, measures
' engineer presence near a bridge, turns factory production points into reinforcements, and adds
' fuel to depots or to off-map reserves. In mode 2, subUpdateBridgeDamageFromRepair calls
' isEngineerPresent once per damaged bridge, and that function's result scales the repair. All
' reads and writes go through modDB recordsets and commands keyed by item. The module-level CS_*
' settings and the current map and last mission names decide what is touched. Errors are caught
' and shown in a message box, not rethrown.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module basMissionBuilder

    ''' <summary>
    ''' Lowers Obj_State on each damaged bridge of the current map that was not logged as hit in the
    ''' last mission. Mode 1 repairs unconditionally; mode 2 repairs only when one side's engineers
    ''' are within control range.
    ''' </summary>
    Public Sub subUpdateBridgeDamageFromRepair(ByVal item As Integer)
        Dim dblAllRepairPoints As Double
        Dim intBridgePoints As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim rstBridge As ADODB.Recordset
        Dim rstBridgeLog As ADODB.Recordset
        Dim intHits As Integer
        Dim blnFirstBridge As Boolean
        Dim blnNoRedundantBridge As Boolean
        Dim dblN As Double
        Dim strSQL As String
        'subUpdateBridgeDamageFromRepair
        rstBridge = New ADODB.Recordset
        rstBridgeLog = New ADODB.Recordset
        Try
            If CS_Auto_Bridge_Repair >= 1 Then
                ' Gives the points each bridge repairs per unit of mission length, clamped to
                ' 1..100. For example, a repair time of 3 gives Ceiling(33.3) = 34, a time of 0 or
                ' 1 gives 100, and a time of 200 gives Ceiling(0.5) = 1.
                intBridgePoints = Min(100, Max(1, Math.Ceiling(100 / Max(1, CS_Bridge_Repair_Time))))
                ' intBridgePoints = How many bridge repair points are each allocated to each bridge?
                strSQL = "SELECT * FROM Bridges" & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "'" & " AND Obj_State > 0"
                ' Only bridges with Obj_State above zero are read, so intact bridges are never
                ' updated.
                modDB.openDBRecordset((item), rstBridge, strSQL)
                blnFirstBridge = False
                Do While Not rstBridge.EOF
                    dblX = CDbl(rstBridge.Fields("X_Axis").Value)
                    dblY = CDbl(rstBridge.Fields("Y_Axis").Value)
                    If CS_Auto_Bridge_Repair = 2 Then
                        ' In mode 2 this is the engineer strength of a single side, or 0 when
                        ' there are no engineers or both sides are present. A 0 here blocks repair
                        ' at the condition below.
                        dblAllRepairPoints = isEngineerPresent((item), dblX, dblY) ' dblAllRepairPoints = Control points of independent units with engineers within control
                    Else 'range of this bridge.
                        dblAllRepairPoints = 1
                    End If
                    'Using the GUI, the mission designer may
                    'change the meanings of true and false during
                    'individual mission planning situations.
                    '
                    'Therefore: don't change which bridges
                    'were really hit.
                    '
                    'Only analyze the effects of the repair action.
                    strSQL = "SELECT * FROM ActionData WHERE Obj1='Bridge" & strSQLquote(rstBridge.Fields("Obj_Name").Value) & "' AND " & "Mission='" & strSQLquote(strLastMissionName) & "';"
                    ' Any ActionData row naming this bridge in the last mission means it was hit
                    ' then, so blnNoRedundantBridge stays False and the bridge gets no repair this
                    ' pass.
                    modDB.openDBRecordset(item, rstBridgeLog, strSQL)
                    If Not rstBridgeLog.EOF Then
                        blnNoRedundantBridge = False
                    Else
                        blnNoRedundantBridge = True
                    End If
                    ' The log recordset is closed each iteration so it can be reopened for the
                    ' next bridge.
                    rstBridgeLog.Close()
                    If blnNoRedundantBridge And _
                 (CS_Auto_Bridge_Repair = 1 Or (CS_Auto_Bridge_Repair = 2 And dblAllRepairPoints > 0)) Then
                        dblN = 1
                        ' With dblN at 1, this leaves intBridgePoints unchanged, because the value
                        ' is already at most 100.
                        If rstBridge.Fields("Obj_Construction").Value = "Wooden" Then _
                                 intBridgePoints = Math.Min(100, CInt(dblN * intBridgePoints))
                        ' Subtracts repair points × bridge points × mission length and floors the
                        ' result at 0. For example, state 80 with 1 × 34 × 2 gives 12, while a
                        ' mission length of 3 would give 80 − 102, which is floored to 0.
                        intHits = Max(0, rstBridge.Fields("Obj_State").Value - (dblAllRepairPoints * (intBridgePoints * CS_Mission_Length)))
                        strSQL = "UPDATE Bridges" & " SET Obj_State = " & intHits & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "'" & " AND Obj_Name = " & rstBridge.Fields("Obj_Name").Value
                        modDB.ExecuteDBCommand((item), strSQL, True)
                    End If
                    rstBridge.MoveNext()
                Loop
                rstBridge.Close()
            End If
        Catch ex As Exception
            ' Any error ends the whole loop, so bridges after the failing one are left unrepaired
            ' for this call.
            Call MessageBox("basMissionBuilder.subUpdateBridgeDamageFromRepair: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the summed strength of independent VEN units of a single nationality whose start
    ''' point lies within the control radius of (dblX, dblY). It returns 0 when there are none, when
    ''' both R and G units are present, when the mode is not 2, or when an error occurs.
    ''' </summary>
    Public Function isEngineerPresent(ByVal item As Integer, ByVal dblX As Double, ByVal dblY As Double) As Double
        Dim dblSumR As Double
        Dim dblSumG As Double
        Dim rstVENUnit As ADODB.Recordset
        Dim dblUnitStrength As Double
        Dim intCurrentFactorUnit As Integer
        Dim intMaxFactorUnit As Integer
        Dim objCombinedUnit As SE_CombinedUnit
        Dim blnFound As Boolean
        Dim dblReturnValue As Double
        Dim strSQL As String
        'isEngineerPresent
        rstVENUnit = New ADODB.Recordset
        Try
            dblSumR = 0
            dblSumG = 0
            dblReturnValue = 0
            If CS_Auto_Bridge_Repair = 2 Then
                ' The squared distance is compared with (CS_Control_Radius × 100)², so a radius of
                ' 5 admits start points less than 500 coordinate units away. Only units not
                ' carried by another group count.
                strSQL = "SELECT ObjMissionData.Obj_Nationality, Obj_Group_Name, Quantity FROM " & "ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND " & "ObjMissionData.Quantity > 0 AND " & "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & "Object_Specifications.Object_Class = 'VEN' AND " & "(Start_X_Axis - " & dblX & ")*(Start_X_Axis - " & dblX & ") + " & _
                "(Start_Y_Axis - " & dblY & ")*(Start_Y_Axis - " & dblY & ") < " & CS_Control_Radius * CS_Control_Radius * 10000.0 & " AND " & "ObjMissionData.Transporting_Group = 'Independent';"

                modDB.openDBRecordset((item), rstVENUnit, strSQL)
                Do While Not rstVENUnit.EOF
                    ' A group known in hashCombinedUnit contributes the fraction current/max (3 of
                    ' 4 gives 0.75). Otherwise the raw Quantity column is used.
                    blnFound = hashCombinedUnit.ContainsKey(rstVENUnit.Fields("Obj_Group_Name").Value)
                    If blnFound Then
                        objCombinedUnit = hashCombinedUnit(rstVENUnit.Fields("Obj_Group_Name").Value)
                        intCurrentFactorUnit = objCombinedUnit.CurrentStrength
                        intMaxFactorUnit = objCombinedUnit.MaxStrength
                        dblUnitStrength = intCurrentFactorUnit / intMaxFactorUnit
                    Else
                        dblUnitStrength = rstVENUnit.Fields("Quantity").Value
                    End If
                    ' Nationality is matched case-insensitively; values other than R or G add
                    ' nothing to either sum.
                    Select Case UCase(rstVENUnit.Fields("Obj_Nationality").Value)
                        Case "R"
                            dblSumR = dblSumR + dblUnitStrength
                        Case "G"
                            dblSumG = dblSumG + dblUnitStrength
                    End Select
                    rstVENUnit.MoveNext()
                Loop
                rstVENUnit.Close()
                ' Engineers from both sides near the same bridge cancel out. For example, R = 2
                ' and G = 0.5 gives 0, while R = 2 and G = 0 gives 2.
                If dblSumR = 0 And dblSumG = 0 Then
                    dblReturnValue = 0
                ElseIf dblSumR > 0 And dblSumG = 0 Then
                    dblReturnValue = dblSumR
                ElseIf dblSumR = 0 And dblSumG > 0 Then
                    dblReturnValue = dblSumG
                Else
                    dblReturnValue = 0
                End If
            End If
        Catch ex As Exception
            Call MessageBox("basMissionBuilder.isEngineerPresent: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        ' dblReturnValue is set to 0 before any work, so an exception still yields 0 to the
        ' caller.
        Return dblReturnValue
    End Function

    ''' <summary>
    ''' Runs two phases. First, each operational controlled production factory adds points, converts
    ''' whole multiples of its product's purchase cost into reinforcements, and stores the
    ''' remainder. Second, when fuel tracking is on, each fuel depot fills toward capacity and any
    ''' surplus goes to the owning side's off-map reserve.
    ''' </summary>
    Public Sub subAllocateIndustrialProduction(ByVal item As Integer)
        Dim rstFactory As ADODB.Recordset
        Dim intLeftovers As Integer
        Dim intFactoryProduction As Integer
        Dim intCapacity As Integer
        Dim intHolding As Integer
        Dim intSpace As Integer
        Dim intSupplyProduction As Integer
        Dim intPurchaseCost As Integer
        Dim intNewPoints As Integer
        Dim intNewUnits As Integer
        Dim strInstallationType As String
        Dim strProductType As String
        Dim strAllied As String
        Dim intDamageLevel As Integer
        Dim strClass As String
        Dim dblX As Double
        Dim dblY As Double
        Dim strLocationVerbose As String
        Dim strConsign As String
        Dim strSQL As String
        rstFactory = New ADODB.Recordset
        Try
            ' Both guards use Exit Sub inside the Try, so nothing is read unless the campaign is
            ' initialized and factory production is set to 1.
            If Not User(item).IsCampaignInitialized Then Exit Sub
            If CS_Factory_Production <> 1 Then Exit Sub
            '*** Allocate production to factories
            strSQL = "SELECT * FROM Industrial_Installations,Object_Costs,Object_Specifications WHERE " & "Industrial_Installations.Map = '" & strSQLquote(strThisMissionMap) & "' AND " & "Industrial_Installations.Installation_Type = 'Factory' AND " & "Industrial_Installations.Status = 'Operational' AND " & "Industrial_Installations.Capacity = 'Production' AND " & _
                "Industrial_Installations.Controlled <> 'n' AND " & "Industrial_Installations.Holding = Object_Costs.Object_Type AND " & "Object_Specifications.Object_Type = Object_Costs.Object_Type;"
            ' The join on Holding = Object_Type ties each factory to exactly the cost and
            ' specification rows of the product it holds.
            modDB.openDBRecordset((item), rstFactory, strSQL)

            Do While Not rstFactory.EOF
                strInstallationType = rstFactory.Fields("Installation_Type").Value
                dblX = CDbl(rstFactory.Fields("IA_X").Value)
                dblY = CDbl(rstFactory.Fields("IA_Y").Value)
                strAllied = rstFactory.Fields("Controlled").Value
                intDamageLevel = CInt(rstFactory.Fields("Damage_Level").Value)
                'Calculate the number of available production points.
                Select Case strAllied
                    Case "r"
                        ' Per-side rate times mission length gives the raw points before the
                        ' installation multiplier and damage are applied.
                        intFactoryProduction = CS_Factory_Production_Rate_Allied * CS_Mission_Length
                    Case "g"
                        intFactoryProduction = CS_Factory_Production_Rate_Axis * CS_Mission_Length
                End Select
                intFactoryProduction = intFactoryProduction * intInstallationMultiplier(strInstallationType)
                ' Damage scales output down by percent. For example, a rate of 10 over length 2
                ' gives 20, and 25% damage gives Floor(20 × 75 / 100) = 15.
                intFactoryProduction = Math.Floor(intFactoryProduction * (100 - intDamageLevel) / 100)
                intNewPoints = rstFactory.Fields("Production_Points").Value + intFactoryProduction
                strProductType = rstFactory.Fields("Holding").Value
                strLocationVerbose = strEncodeQ(getObjectVerbose((item), strProductType, strAllied))
                intPurchaseCost = rstFactory.Fields("Purchase_Cost").Value
                strClass = rstFactory.Fields("Object_Class").Value
                ' Whole units bought from the new total; the remainder carries over. For example,
                ' 40 banked + 15 new = 55 at cost 20 gives 2 units and 15 leftover.
                intNewUnits = Math.Floor(intNewPoints / intPurchaseCost)
                intLeftovers = intNewPoints - (intNewUnits * intPurchaseCost)
                If intNewUnits > 0 Then 'sufficient production has accumulated... create a new reinforcement
                    ' If no supply location accepts the units, the full total is kept as points
                    ' and a campaign notice is posted for that side.
                    If Not isIssueReinforcements((item), strProductType, intNewUnits, strClass, dblX, dblY, strAllied) Then
                        intLeftovers = intNewPoints
                        strConsign = strAlignment(strAllied) & " factory " & Replace(rstFactory.Fields("Location").Value, "_", " ") & _
                        " (" & rstFactory.Fields("City").Value & ") " & "was unable to consign produced units of type """ & strLocationVerbose & """. No supply locations could accept this kind of reinforcement, so " & "the unspent production points were banked."
                        Call subCampaignNotice((item), strThisMissionMap, strLastMissionSequenceNumber, strAllied, strConsign)
                    End If
                End If
                ' The row is written only when the stored points actually change, which avoids a
                ' redundant update.
                If intLeftovers <> rstFactory.Fields("Production_Points").Value Then
                    strSQL = "UPDATE Industrial_Installations SET Production_Points = " & intLeftovers & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "'" & " AND Installation_Type = 'Factory' AND " & "Location = '" & strSQLquote(rstFactory.Fields("Location").Value) & "';"
                    modDB.ExecuteDBCommand((item), strSQL, True)

                End If
                rstFactory.MoveNext()
            Loop
            rstFactory.Close()
            '*** Allocate supplies at installations with a surplus
            If CS_Track_Fuel_Consumption = 1 Then
                'Note: for now, fuel is the only supply that needs to be tracked and rationed
                'in the DB.
                strSQL = "SELECT * FROM Industrial_Installations WHERE " & "Map = '" & strSQLquote(strThisMissionMap) & "' AND " & "Installation_Type = 'Fuel' AND " & "Status = 'Operational' AND " & "Controlled <> 'n';"
                modDB.openDBRecordset((item), rstFactory, strSQL)
                Do While Not rstFactory.EOF
                    intHolding = rstFactory.Fields("Holding").Value
                    intCapacity = rstFactory.Fields("Capacity").Value
                    intSpace = intCapacity - intHolding
                    ' A null Damage_Level is treated as undamaged.
                    If IsDBNull(rstFactory.Fields("Damage_Level").Value) Then
                        intDamageLevel = 0
                    Else
                        intDamageLevel = CInt(rstFactory.Fields("Damage_Level").Value)
                    End If
                    Select Case UCase(rstFactory.Fields("Controlled").Value)
                        Case "R"
                            ' Output is per thousand of capacity. For example, a rate of 50 at
                            ' capacity 2000 gives Round(100) = 100 before damage.
                            intSupplyProduction = Math.Round(CS_Supply_Production_Rate_Allied * intCapacity / 1000)
                        Case "G"
                            intSupplyProduction = Math.Round(CS_Supply_Production_Rate_Axis * intCapacity / 1000)
                    End Select
                    intSupplyProduction = Math.Floor(intSupplyProduction * (100 - intDamageLevel) / 100)
                    ' Production that fits in the free space is added to Holding in full.
                    If intSupplyProduction <= intSpace Then
                        strSQL = "UPDATE Industrial_Installations SET Holding=Holding+" & intSupplyProduction & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "'" & " AND Installation_Type = 'Fuel' AND " & "Location = '" & strSQLquote(rstFactory.Fields("Location").Value) & "';"
                        modDB.ExecuteDBCommand((item), strSQL, True)
                    Else
                        'overflow production storage to the OffMap_Supply_Reserves table.
                        strSQL = "UPDATE Industrial_Installations SET Holding=" & intCapacity & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "'" & " AND Installation_Type = 'Fuel' AND " & "Location = '" & strSQLquote(rstFactory.Fields("Location").Value) & "';"
                        modDB.ExecuteDBCommand((item), strSQL, True)
                        Select Case UCase(rstFactory.Fields("Controlled").Value)
                            Case "R"
                                ' This update has no WHERE clause, so it adds to the reserve
                                ' column on every OffMap_Supply_Reserves row.
                                strSQL = "UPDATE OffMap_Supply_Reserves SET Allied_OffMap_Reserves=Allied_OffMap_Reserves+" & intSupplyProduction - intSpace & ";"

                            Case "G"
                                strSQL = "UPDATE OffMap_Supply_Reserves SET Axis_OffMap_Reserves=Axis_OffMap_Reserves+" & intSupplyProduction - intSpace & ";"
                        End Select
                        modDB.ExecuteDBCommand((item), strSQL, True)
                    End If
                    rstFactory.MoveNext()
                Loop
                rstFactory.Close()
            End If
        Catch ex As Exception
            ' An error stops both phases at that point; updates already executed stay in the
            ' database.
            Call MessageBox("basMissionBuilder.subAllocateIndustrialProduction: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
End Module
