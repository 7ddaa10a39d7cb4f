' Post-mission routines that write combat losses back into the campaign database. Ship damage
' recorded during the mission becomes freight destruction. Aircraft group quantities are cut by
' kills, crashes and withdrawals. Captured or lost airframes are logged as new ActionData rows.
' The routines share module-level state: the ship and capture hash tables, StrMissionName,
' strThisMap, strEndOfMission and the strAirframesLost log. subAllocateAirLosses calls
' subCapturedAirframes before it queries losses, so the rows that call inserts are counted in the
' same pass.
Option Strict Off
Option Explicit On

Imports ADODB
Imports JRO

Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Walks every prior ship state in hashShipPriorState and replays that ship's chunk events one
    ''' at a time. Each step whose added damage exceeds PARTIALDAMAGETHRESHOLD destroys freight
    ''' carried by the ship. isValid is True on normal completion, including when the duration or
    ''' campaign test skips all work, and stays False if an exception is caught.
    ''' </summary>
    Private Sub subAllocateShipDamageToFreight(ByVal item As Integer, ByRef isValid As Boolean)

        Dim rscDamage As ADODB.Recordset
        Dim rscTransportData As ADODB.Recordset
        Dim rscFreightData As ADODB.Recordset
        Dim rscSupplyData As ADODB.Recordset
        Dim rscObjectData As ADODB.Recordset
        Dim rscProximityResults As ADODB.Recordset
        Dim rscResupply As ADODB.Recordset
        Dim strProximityResults As String
        Dim strSupplyPointName As String
        Dim intSupplyPoint As Integer
        Dim strDestroyer As String
        Dim sngFuelMax As Double
        Dim sngGunLives As Double
        Dim strXAxis As String
        Dim strYAxis As String
        Dim sngHull1 As Double
        Dim sngHull2 As Double
        Dim sngHull3 As Double
        Dim sngGun As Double
        Dim strShip As String
        Dim strHull1 As String
        Dim strHull2 As String
        Dim sngDamagePrior As Double
        Dim sngDamagePost As Double
        Dim sngDamageDelta As Double
        Dim sngNewShip As Double
        Dim sngNewHull1 As Double
        Dim sngNewHull2 As Double
        Dim sngNewHull3 As Double
        Dim sngNewGun As Double

        Dim strArrivalEvents As String
        Dim varEventElements() As String
        Dim varItem As String
        Dim iLoop As Integer
        Dim arrNewFreight As New ArrayList
        Dim arrAlliedParts As New ArrayList
        Dim arrFreightParts() As String
        Dim arrNewFreightParts As Object
        Dim strAlliedEventId As String
        Dim Obj1 As String
        Dim Obj1Group As String
        Dim strEvent As String
        Dim Obj2 As String
        Dim Obj2Group As String
        Dim strFreightEventId As String
        Dim iterAlliedHash As System.Collections.IDictionaryEnumerator
        Dim ptrShipPriorState As SE_Unit
        Dim ptrShipDamageEvents As SE_Ship_Damage_Events
        Try

            ' This value only becomes True after the whole routine finishes, so any exception
            ' leaves the caller seeing False.
            isValid = False

            ' Missions no longer than MINIMUMDURATION, or users without an initialized campaign,
            ' skip all allocation but still return valid.
            If intMissionDuration > MINIMUMDURATION And User(item).IsCampaignInitialized = True Then

                ' The hash key is the ship's event id, and the same key selects its entry in
                ' hashShipEvents and is passed to subDestroyFreight.
                iterAlliedHash = hashShipPriorState.GetEnumerator
                While iterAlliedHash.MoveNext

                    strAlliedEventId = iterAlliedHash.Key
                    ptrShipPriorState = iterAlliedHash.Value

                    '*** Group damage states
                    sngNewShip = ptrShipPriorState.ShipDamage
                    ' The prior damage values seed the replay, so damage from this mission is
                    ' measured on top of what the ship already had.
                    sngNewHull1 = ptrShipPriorState.Hull1Damage
                    sngNewHull2 = ptrShipPriorState.Hull2Damage
                    sngNewHull3 = ptrShipPriorState.Hull3Damage
                    sngNewGun = ptrShipPriorState.GunDamage

                    ' Only units whose Object_Class starts with "S", that have a positive Quantity
                    ' and have an entry in hashShipEvents are replayed.
                    If Left$(ptrShipPriorState.Object_Class, 1) = "S" And ptrShipPriorState.Quantity > 0 And hashShipEvents.ContainsKey(strAlliedEventId) Then

                        ptrShipDamageEvents = hashShipEvents.Item(strAlliedEventId)
                        strArrivalEvents = ptrShipDamageEvents.ChunkEvents
                        ' sngDamagePrior starts at the ship's pre-mission damage, so the first
                        ' delta is measured from that baseline.
                        sngDamagePrior = sngNewShip

                        ' strFreightEventId grows into the running prefix of events replayed so
                        ' far, and it restarts empty for each ship.
                        strFreightEventId = ""

                        ' Events are separated by "^". Within each event, "|" separates the fields
                        ' that are read below by position.
                        varEventElements = Split(strArrivalEvents, "^")

                        ' The loop stops before the last Split element. When the string ends with
                        ' "^", that element is the empty text after it.
                        For iLoop = 0 To varEventElements.GetUpperBound(0) - 1

                            varItem = varEventElements(iLoop)
                            arrFreightParts = Split(varItem, "|")

                            Obj1 = arrFreightParts(0)
                            Obj1Group = arrFreightParts(1)
                            strEvent = arrFreightParts(2)
                            Obj2 = arrFreightParts(3)
                            Obj2Group = arrFreightParts(4)
                            strDestroyer = arrFreightParts(5)
                            strSupplyPointName = arrFreightParts(6)
                            strXAxis = arrFreightParts(7)
                            strYAxis = arrFreightParts(8)

                            ' The damage calculation gets every event up to and including this
                            ' one, not just the current event, so its result is cumulative.
                            strFreightEventId = strFreightEventId & varItem & "^"
                            Call subCalculateShipDamageFromEvents(sngNewShip, sngNewHull1, sngNewHull2, sngNewHull3, sngNewGun, strFreightEventId, sngDamagePost, sngHull1, sngHull2, sngHull3, sngGun)
                            ' The delta between successive cumulative results is the damage this
                            ' single event added. For example, if a ship goes from 0.20 to 0.55
                            ' damage, the delta is 0.35, and freight is destroyed only if 0.35 is
                            ' above PARTIALDAMAGETHRESHOLD.
                            sngDamageDelta = sngDamagePost - sngDamagePrior

                            If sngDamageDelta > PARTIALDAMAGETHRESHOLD Then
                                ' The event's attacker and coordinates are passed on together with
                                ' the delta, and the time used is the end of the mission.
                                Call subDestroyFreight(item, strAlliedEventId, strXAxis, strYAxis, "destroyed by", strDestroyer, StrMissionName, strEndOfMission, sngDamageDelta)
                            End If
                            ' Moving the baseline forward after every event is what keeps each
                            ' delta limited to one event. A delta below the threshold still
                            ' advances it.
                            sngDamagePrior = sngDamagePost

                        Next iLoop

                    Else
                        ' This branch runs when any of the three tests above fails: a class not
                        ' starting with "S", a quantity of zero or less, or no events entry.
                        MessageBox("modMissionAnalyzer.subAllocateShipDamageToFreight: no ship events structure for ship unit " & strAlliedEventId, MsgBoxStyle.Critical)
                    End If

                End While

            End If

            isValid = True

            Exit Sub

        Catch ex As Exception

            ' The message is built from Err, not from ex, and the routine returns with isValid
            ' still False.
            MessageBox("modMissionAnalyzer.subAllocateShipDamageToFreight: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Reconciles every aircraft group ("P" classes) in this mission and map against its recorded
    ''' losses, then handles withdrawals, deletes spent replacement entries, zeroes sunk or
    ''' destroyed carriers and calls subDemolishAirbases. isValid follows the same rule as in
    ''' subAllocateShipDamageToFreight.
    ''' </summary>
    Private Sub subAllocateAirLosses(ByVal item As Integer, ByRef isValid As Boolean)

        Dim rscDamage As New ADODB.Recordset
        Dim rscFreight As New ADODB.Recordset
        Dim rscObject As New ADODB.Recordset
        Dim rscProximity As New ADODB.Recordset
        Dim rscTransported As New ADODB.Recordset
        Dim rscWithdrawn As New ADODB.Recordset
        Dim rscAirbase As New ADODB.Recordset
        Dim rscResupply As New ADODB.Recordset
        Dim rscSupplyData As ADODB.Recordset
        Dim strProximity As String
        Dim strResupplyPoint As String
        Dim intTransit As Integer
        Dim strFreight As String
        Dim strQuery As String
        Dim dblX As Double
        Dim dblY As Double
        Dim strEvent As String
        Dim strEventTime As String
        Dim intCount As Integer
        Dim intNumberObjects As Integer

        Try

            isValid = False

            If intMissionDuration > 60 And User(item).IsCampaignInitialized = True Then

                ' Captures are logged first because they insert "captured by" and "destroyed by"
                ' ActionData rows, and the first loss query below counts those rows.
                Call subCapturedAirframes(item)

                '*** GET INITIAL AIRCRAFT LOSSES

                strQuery = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData " & _
                                "WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND " & _
                                "ObjMissionData.Mission_Name = '" & strSQLquote(StrMissionName) & "' AND " & _
                                "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                                "MissionData.Map = '" & strSQLquote(strThisMap) & "' AND " & _
                                "Object_Specifications.Object_Class LIKE 'P%'"
                openDBRecordset(item, rscDamage, strQuery)

                While rscDamage.EOF = False ' for each object in campaign group
                    ' intCount starts at the group's current Quantity and goes down by one for
                    ' each loss row found below. The position starts at the group's own start
                    ' point and is replaced by each loss row read.
                    intCount = CInt(rscDamage.Fields("Quantity").Value)
                    dblX = CDbl(rscDamage.Fields("Start_X_Axis").Value)
                    dblY = CDbl(rscDamage.Fields("Start_Y_Axis").Value)

                    strQuery = "SELECT ActionData.Obj1Group AS Reduced_Flight, Event, Obj2, Obj2Group, X_Axis, Y_Axis, EventTime FROM ActionData " & _
                                                    "WHERE ActionData.Mission = '" & strSQLquote(StrMissionName) & "' AND " & _
                                                    "ActionData.Obj1Group = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                                    "(Event = 'destroyed by' OR Event = 'shot down by' OR Event = 'captured by')"
                    openDBRecordset(item, rscFreight, strQuery)


                    ' Every kill, shoot-down or capture row removes one aircraft. Only the last
                    ' row's time, attacker and position survive to be reported.
                    While rscFreight.EOF = False
                        intCount = intCount - 1
                        ' The event text is normalised to "destroyed by" whatever the row's actual
                        ' Event was.
                        strEvent = "destroyed by"
                        strEventTime = rscFreight.Fields("EventTime").Value
                        strFreight = rscFreight.Fields("Obj2").Value
                        dblX = CDbl(rscFreight.Fields("X_Axis").Value)
                        dblY = CDbl(rscFreight.Fields("Y_Axis").Value)
                        rscFreight.MoveNext()
                    End While
                    rscFreight.Close()

                    strQuery = "SELECT Resupply_Replacements.Unit_Name AS Reduced_Flight, Event, Obj2, Obj2Group, X_Axis, Y_Axis, EventTime FROM ActionData, Resupply_Replacements, Unit_Name_Mapping " & _
                                                    "WHERE ActionData.Mission = '" & strSQLquote(StrMissionName) & "' AND " & _
                                                    "ActionData.Mission = Unit_Name_Mapping.Mission AND " & _
                                                    "Unit_Name_Mapping.InGame_Name = ActionData.Obj1Group AND " & _
                                                    "Unit_Name_Mapping.Unit_Name = Resupply_Replacements.Unit_Name AND " & _
                                                    "Unit_Name_Mapping.Unit_Name = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                                    "Resupply_Replacements.Used = 1 AND " & _
                                                    "(Event = 'destroyed by' OR Event = 'shot down by')"
                    ' The second query counts losses suffered under the in-game names of
                    ' replacement units that map to this group and are marked Used = 1.
                    openDBRecordset(item, rscFreight, strQuery)

                    While rscFreight.EOF = False
                        intCount = intCount - 1
                        strEvent = "destroyed by"
                        strEventTime = rscFreight.Fields("EventTime").Value
                        strFreight = rscFreight.Fields("Obj2").Value
                        dblX = CDbl(rscFreight.Fields("X_Axis").Value)
                        dblY = CDbl(rscFreight.Fields("Y_Axis").Value)
                        rscFreight.MoveNext()
                    End While
                    rscFreight.Close()

                    strQuery = "SELECT * FROM ObjMissionDisposition WHERE Mission = '" & strSQLquote(StrMissionName) & "' AND " & _
                                            "ObjGroup = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND "
                    ' For the "PGL" class, Landed rows are also read. They only move the stored
                    ' position, and only Crashed rows reduce the count.
                    If rscDamage.Fields("Object_Class").Value = "PGL" Then
                        strQuery = strQuery & "(Disposition = 'Crashed' OR Disposition = 'Landed') " & _
                                                "ORDER BY EventTime;"
                    Else
                        strQuery = strQuery & "Disposition = 'Crashed' " & _
                                                "ORDER BY EventTime;"
                    End If
                    ' The rows are sorted by EventTime, so the position left after this loop comes
                    ' from the latest disposition.
                    openDBRecordset(item, rscTransported, strQuery)

                    While rscTransported.EOF = False
                        If rscTransported.Fields("Disposition").Value = "Crashed" Then
                            strEvent = "Crashed"
                            strEventTime = rscTransported.Fields("EventTime").Value
                            strFreight = ""
                            intCount = intCount - 1
                        End If
                        dblX = CDbl(rscTransported.Fields("X_Axis").Value)
                        dblY = CDbl(rscTransported.Fields("Y_Axis").Value)
                        rscTransported.MoveNext()
                    End While
                    rscTransported.Close()

                    strQuery = "SELECT * FROM ObjMissionDisposition, Resupply_Replacements, Unit_Name_Mapping " & _
                                        "WHERE Unit_Name_Mapping.Unit_Name = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                        "ObjMissionDisposition.Mission = '" & strSQLquote(StrMissionName) & "' AND " & _
                                        "ObjMissionDisposition.Mission = Unit_Name_Mapping.Mission AND " & _
                                        "Unit_Name_Mapping.InGame_Name = ObjMissionDisposition.ObjGroup AND " & _
                                        "Unit_Name_Mapping.Unit_Name = Resupply_Replacements.Unit_Name AND " & _
                                        "Resupply_Replacements.Used = 1 AND " & _
                                        "Disposition = 'Crashed'"
                    ' Crashes of used replacement units mapped to this group each remove one more
                    ' aircraft.
                    openDBRecordset(item, rscTransported, strQuery)

                    While rscTransported.EOF = False
                        intCount = intCount - 1
                        strEvent = "Crashed"
                        strEventTime = rscTransported.Fields("EventTime").Value
                        strFreight = ""
                        dblX = CDbl(rscTransported.Fields("X_Axis").Value)
                        dblY = CDbl(rscTransported.Fields("Y_Axis").Value)
                        rscTransported.MoveNext()
                    End While
                    rscTransported.Close()

                    ' The count is clamped at zero. For example, Quantity 3 with 2 kills and 2
                    ' crashes gives -1, which becomes 0.
                    intCount = Max(0, intCount)
                    ' A group that had aircraft and lost all of them is emptied and moved to its
                    ' last loss position. It is also detached from any transporter, and its
                    ' freight is destroyed using the last recorded event.
                    If intCount = 0 And CInt(rscDamage.Fields("Quantity").Value) > 0 Then

                        strQuery = "UPDATE ObjMissionData " & _
                                           "SET Start_X_Axis = " & CStr(dblX) & ", " & _
                                           "Start_Y_Axis = " & CStr(dblY) & ", " & _
                                           "Quantity = 0, " & _
                                           "Fuel = 0, Fuel_Freight = 0, " & _
                                           "Transporting_Group = 'Independent' " & _
                                           "WHERE Obj_Group_Name = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                           "Mission_Name = '" & strSQLquote(StrMissionName) & "'"
                        Call ExecuteDBCommand(item, strQuery, True)

                        Call subDestroyFreight(item, rscDamage.Fields("Obj_Group_Name").Value, CStr(dblX), CStr(dblY), strEvent, strFreight, StrMissionName, strEventTime, 1)

                    ElseIf intCount < rscDamage.Fields("Quantity").Value Then

                        ' A partial loss only rewrites Quantity. For example, 4 aircraft with 1
                        ' shoot-down leaves 3, and the position stays unchanged.
                        strQuery = "UPDATE ObjMissionData " & _
                                           "SET Quantity = " & CStr(intCount) & " " & _
                                           "WHERE Obj_Group_Name = '" & strSQLquote(rscDamage.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                           "Mission_Name = '" & strSQLquote(StrMissionName) & "'"
                        Call ExecuteDBCommand(item, strQuery, True)

                    End If

                    rscDamage.MoveNext()

                End While
                rscDamage.Close()

                strQuery = "SELECT * FROM Withdrawals, ActionData, Object_Specifications " & _
                                "WHERE Withdrawals.Map = '" & strSQLquote(strThisMap) & "' AND " & _
                                "ActionData.Mission = '" & strSQLquote(StrMissionName) & "' AND " & _
                                "ActionData.Mission = Withdrawals.Mission AND " & _
                                "Withdrawals.Withdraw_Group = ActionData.Obj1Group AND " & _
                                "Withdrawals.Withdraw_Type = Object_Specifications.Object_Type;"
                ' Each withdrawal that has an ActionData event in this mission takes one aircraft
                ' out of the matching replacement pool.
                openDBRecordset(item, rscWithdrawn, strQuery)

                While rscWithdrawn.EOF = False

                    ' The pool is found from the withdrawal coordinates. The name returned for a
                    ' withdraw point is turned into its supply point name by replacing "Withdraw"
                    ' with "Supply".
                    strResupplyPoint = getSupplyName(item, rscWithdrawn.Fields("Withdraw_X").Value, rscWithdrawn.Fields("Withdraw_Y").Value)
                    strResupplyPoint = Replace(strResupplyPoint, "Withdraw", "Supply")

                    ' Refueling_Time from the specification must equal the pool's Transit value,
                    ' so the same type with a different transit time is a different pool.
                    intTransit = CInt(rscWithdrawn.Fields("Refueling_Time").Value)
                    strQuery = "SELECT * FROM Resupply_Replacements " & _
                                               "WHERE Map = '" & strSQLquote(strThisMap) & "' AND " & _
                                               "Supply_Point = '" & strSQLquote(strResupplyPoint) & "' AND " & _
                                               "Committed = 0 AND " & _
                                               "ObjType = '" & strSQLquote(rscWithdrawn.Fields("Withdraw_Type").Value & "") & "' AND " & _
                                               "Transit = " & CStr(intTransit) & ";"
                    openDBRecordset(item, rscResupply, strQuery)

                    If rscResupply.EOF = False Then
                        intNumberObjects = CInt(rscResupply.Fields("Number_Objects").Value)
                        ' The count is clamped at zero, and the WHERE clause repeats the lookup
                        ' keys, so every uncommitted row with those keys gets this same new value.
                        strQuery = "UPDATE Resupply_Replacements " & _
                                           "SET Number_Objects = " & CStr(Max(0, intNumberObjects - 1)) & " " & _
                                           "WHERE Map = '" & strSQLquote(strThisMap) & "' AND " & _
                                           "Supply_Point = '" & strSQLquote(strResupplyPoint) & "' AND " & _
                                           "Committed = 0 AND " & _
                                           "ObjType = '" & strSQLquote(rscWithdrawn.Fields("Withdraw_Type").Value & "") & "' AND " & _
                                           "Transit = " & CStr(intTransit)
                        Call ExecuteDBCommand(item, strQuery, True)
                        ' Freight is destroyed even when the pool count was already zero, as long
                        ' as a pool row exists.
                        Call subDestroyFreight(item, rscWithdrawn.Fields("Obj1Group").Value, rscWithdrawn.Fields("X_Axis").Value, rscWithdrawn.Fields("Y_Axis").Value, "destroyed by", Trim(rscWithdrawn.Fields("Obj2").Value), StrMissionName, strEndOfMission, 1)
                    Else
                        ' With no matching pool, only a warning is shown, and the withdrawn
                        ' group's freight is left as it is.
                        MessageBox("modMissionAnalyzer.subAllocateAirLosses: No pool of " & rscWithdrawn.Fields("Withdraw_Type").Value & " objects at location " & strResupplyPoint & ". Cannot allocate losses!", MsgBoxStyle.Exclamation)
                    End If
                    rscResupply.Close()

                    rscWithdrawn.MoveNext()
                End While
                rscWithdrawn.Close()

                ' delete the committed and used entries in the Resupply_Replacements
                strQuery = "DELETE " & strSQLglob(item) & " FROM Resupply_Replacements WHERE Committed = 1 AND Used = 1;"
                ' This deletion has to come after the group loop, because the replacement queries
                ' there join on Used = 1 rows that it removes.
                Call ExecuteDBCommand(item, strQuery, True)

                strQuery = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData, ActionData " & _
                                            "WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND " & _
                                            "ObjMissionData.Mission_Name = ActionData.Mission AND " & _
                                            "ObjMissionData.Mission_Name = '" & strSQLquote(StrMissionName) & "' AND " & _
                                            "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                                            "MissionData.Map = '" & strSQLquote(strThisMap) & "' AND " & _
                                            "(Object_Specifications.Object_Class = 'SAC' OR Object_Specifications.Object_Class = 'SACE') AND " & _
                                            "(ActionData.Event = 'sunk' OR ActionData.Event = 'sank' OR " & _
                                            "ActionData.Event = 'crashed' OR ActionData.Event = 'destroyed by') AND " & _
                                            "ObjMissionData.Obj_Group_Name = ActionData.Obj1Group;"
                ' The join gives one row per matching event. A carrier group ("SAC" or "SACE")
                ' with several sunk, crashed or destroyed events is therefore processed several
                ' times.
                openDBRecordset(item, rscObject, strQuery)

                While rscObject.EOF = False
                    strQuery = "UPDATE ObjMissionData " & _
                                "SET Quantity = 0, " & _
                                    "Fuel = 0, Fuel_Freight = 0, " & _
                                    "Start_X_Axis= " & CStr(CDbl(rscObject.Fields("X_Axis").Value)) & ", " & _
                                    "Start_Y_Axis= " & CStr(CDbl(rscObject.Fields("Y_Axis").Value)) & " " & _
                                "WHERE Obj_Group_Name = '" & strSQLquote(rscObject.Fields("Obj_Group_Name").Value & "") & "' AND " & _
                                "Mission_Name = '" & strSQLquote(StrMissionName) & "'"
                    Call ExecuteDBCommand(item, strQuery, True)
                    ' Each carrier row destroys the carrier's freight at the event position, with
                    ' the event text "sunk" and the end of the mission as the time.
                    Call subDestroyFreight(item, rscObject.Fields("Obj_Group_Name").Value, rscObject.Fields("X_Axis").Value, rscObject.Fields("Y_Axis").Value, "sunk", Trim(rscObject.Fields("Obj2").Value), StrMissionName, strEndOfMission, 1)
                    rscObject.MoveNext()
                End While
                rscObject.Close()

                ' Airbase demolition runs last, after all aircraft and carrier quantities have
                ' been updated.
                Call subDemolishAirbases(item)

            End If

            ' This point is also reached when the duration or campaign test skipped all the work.
            isValid = True

            Exit Sub

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subAllocateAirLosses: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' For each entry in hashCaptureEvents, finds the flight or platoon name and its side. It then
    ''' inserts one ActionData loss row per airframe not already in strAirframesLost and, when
    ''' capture is enabled, transfers a driveable capture to the captor's platoon.
    ''' </summary>
    Private Sub subCapturedAirframes(ByVal item As Integer)

        Dim strFlightName As String
        Dim rscTransferFrom As New ADODB.Recordset
        Dim rscTransferTo As New ADODB.Recordset
        Dim side1 As String
        Dim side2 As String
        Dim strEvent As String
        Dim strLossEvent As String
        Dim strPilot As String
        Dim strSide As String
        Dim ptrCapture As SE_AirframeCapture
        Dim iterCapture As System.Collections.IDictionaryEnumerator
        Try

            ' An exception stops the loop, and any rows already inserted and names already logged
            ' stay in place.
            iterCapture = hashCaptureEvents.GetEnumerator()
            While iterCapture.MoveNext
                ptrCapture = iterCapture.Value

                strPilot = ptrCapture.PilotSeat

                ' A driveable airframe name is the platoon name itself. Otherwise the last
                ' character is dropped to get the flight name, so "FlightX3" becomes "FlightX".
                If ptrCapture.isDriveable = True Then
                    strFlightName = ptrCapture.Airframe_Name
                    strSide = strPlatoonAlignment(item, strFlightName)
                Else
                    strFlightName = Left$(ptrCapture.Airframe_Name, Len(ptrCapture.Airframe_Name) - 1)
                    strSide = strFlightAlignment(item, strFlightName)
                End If

                ' strAirframesLost lives at module level, so an airframe already logged in an
                ' earlier call is never inserted twice. The check matches the whole name between
                ' "|" separators.
                If InStr("|" & strAirframesLost, "|" & ptrCapture.Airframe_Name & "|") < 1 Then
                    '*** record that this airframe has been advanced
                    If CS_Aircraft_Capture = 1 Then
                        ' The setting CS_Aircraft_Capture = 1 logs the loss as a capture. Any
                        ' other value logs it as destroyed.
                        strEvent = "captured by"
                    Else
                        strEvent = "destroyed by"
                    End If

                    ' Only side "r" maps to Axis Forces, and any other value maps to Allied
                    ' Forces. Obj2 and Obj2Group both get this same side name.
                    If strSide = "r" Then
                        side1 = "Axis Forces"
                        side2 = "Axis Forces"
                    Else
                        side1 = "Allied Forces"
                        side2 = "Allied Forces"
                    End If
                    ' CInt rounds the coordinates to whole numbers, and Y is listed before X in
                    ' both the column list and the value list.
                    strLossEvent = "INSERT INTO ActionData " & _
                                                            "(Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) " & _
                                                            "VALUES ('" & strSQLquote(ptrCapture.Airframe_Name) & "', '" & strSQLquote(strFlightName) & "', '" & strEvent & "', '" & strSQLquote(side1) & "', '" & strSQLquote(side2) & "', " & _
                                                              "'" & strSQLquote(StrMissionName) & "', " & _
                                                              "'" & CStr(CInt(ptrCapture.Y)) & "', " & _
                                                              "'" & CStr(CInt(ptrCapture.X)) & "', " & _
                                                              "'" & strSQLquote(strEndOfMission) & "')"
                    Call ExecuteDBCommand(item, strLossEvent, True)

                    ' Only driveable airframes are moved to another platoon, and only when capture
                    ' is enabled. A captured flight aircraft is only logged.
                    If CS_Aircraft_Capture = 1 And ptrCapture.isDriveable = True Then
                        Call subCapturePlatoon(item, strFlightName, strSide, strPilot)
                    End If

                    ' The name is added only after its row has been inserted, so a failure during
                    ' the insert leaves it unlogged.
                    strAirframesLost = strAirframesLost & ptrCapture.Airframe_Name & "|"

                End If

            End While

        Catch ex As Exception
            ' Errors are only reported. The routine has no validity flag, so the calling routine
            ' carries on with its loss queries.
            MessageBox("modMissionAnalyzer.subCapturedAirframes: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

End Module
