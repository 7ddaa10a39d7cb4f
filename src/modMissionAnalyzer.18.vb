' Turns mission log lines and database rows into records of which transport, recon and paratrooper
' flights were flown by humans, and trims records left by AI flights. The subGather routines first
' build pipe-separated lists of flights stored with Human_Flight = 0. subAddHumanIntervention then
' tests each log line's flight group against those lists and sends it to the matching recorder,
' which writes rows and updates the shared drop-time dictionaries. The subConfirm routines later
' delete AI rows for flights named in the confirmed lists, but only when
' CS_Human_Recon_Supply_Flights is nonzero. Every routine reports exceptions in a message box
' instead of passing them on.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil; every query in this module passes names through here.
    ''' </summary>
    Private Function strQuoteSQL(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Records a human-flown supply drop for the flight named in the log line, using the existing
    ''' AI order row for that flight as a template.
    ''' </summary>
    Private Sub subAddHumanSupplyDrop(ByVal item As Integer, ByVal strLine As String)
        Dim intTimeSinceMissionStart, intDropTime As Integer
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Dim strSQL As String
        Dim strLineElements() As String
        Dim strNationality, strTransportType As String
        Dim intSupplyHolding As Integer
        Dim strTransportFlight, strTime, strX, strY As String
        Dim intHumanFlightFound As Integer


        Try
            ' Fields are split on single spaces: field 0 is the event time, field 1 is the flight
            ' group with one trailing character, and fields 7 and 8 are the X and Y drop position.
            strLineElements = strLine.Split(" ")
            strTime = strLineElements(0)
            strTransportFlight = strLineElements(1)
            strX = strLineElements(7)
            strY = strLineElements(8)

            ' Seconds between the last mission sequence start and this event; it becomes the drop
            ' time stored in both the table and the dictionary.
            intTimeSinceMissionStart = intMissionIntervalSeconds(strLastMissionSequenceNumber, strTime)
            'check if there are human controlled flights that match this record
            strSQL = "SELECT * FROM Supply_Drop_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Transport_Flight = '" & strQuoteSQL(Left(strTransportFlight, Len(strTransportFlight) - 1)) & "';"
            ' The flight key drops the last character of field 1, so a token like G12x is looked
            ' up as G12; the same trimming is used for every key below.
            Call openDBRecordset(item, rsTemp, strSQL)
            ' With no order row for this flight, nothing is recorded and the recordset is just
            ' closed.
            If Not rsTemp.EOF Then
                ' Nationality, transport type, holding and ETA come from the first row only; the
                ' loop that follows just counts rows already marked as human.
                intHumanFlightFound = 0
                strNationality = rsTemp.Fields("Nationality").Value
                strTransportType = rsTemp.Fields("Transport_Type").Value
                intSupplyHolding = rsTemp.Fields("Supply_Holding").Value
                intDropTime = rsTemp.Fields("Drop_ETA").Value
                Do Until rsTemp.EOF
                    If rsTemp.Fields("Human_Flight").Value = 1 Then
                        intHumanFlightFound = intHumanFlightFound + 1
                    End If
                    rsTemp.MoveNext()
                Loop
                rsTemp.Close()
                ' Inserts at most one human row: when a human row already exists, no second copy
                ' is added. The new row has Human_Flight = 1, Drop_Success = 1 and the event time
                ' as Drop_ETA.
                If intHumanFlightFound < 1 Then
                    'record the supply drop, if not found
                    strSQL = "INSERT INTO Supply_Drop_Orders (Mission_Name, Human_Flight, Transport_Flight, Transport_Type, Nationality, Supply_Holding, Drop_X, Drop_Y, Drop_ETA, Drop_Success) VALUES ('" & strQuoteSQL(StrMissionName) & "' , 1 , '" & strQuoteSQL(Left(strTransportFlight, Len(strTransportFlight) - 1)) & "' , '" & strQuoteSQL(strTransportType) & "' , '" & strQuoteSQL(strNationality) & "', " & CStr(intSupplyHolding) & ", '" & CStr(CDbl(strX)) & "', '" & CStr(CDbl(strY)) & "', " & CStr(intTimeSinceMissionStart) & ",1)"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If

                'update dictionary that contains drop time of human controlled drops
                If hashSupplyDropTime.ContainsKey(Left(strTransportFlight, Len(strTransportFlight) - 1)) Then
                    hashSupplyDropTime(Left(strTransportFlight, Len(strTransportFlight) - 1)) = intTimeSinceMissionStart
                Else
                    hashSupplyDropTime.Add(Left(strTransportFlight, Len(strTransportFlight) - 1), intTimeSinceMissionStart)
                End If
            Else
                rsTemp.Close()

            End If


        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subAddHumanSupplyDrop: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' Marks existing paratrooper assault orders for the log line's flight as human-flown, but only
    ''' for orders whose planned ETA has not yet passed.
    ''' </summary>
    Private Sub subAddHumanParatrooperAssault(ByVal item As Integer, ByVal strLine As String)
        Dim intTimeSinceMissionStart, intDropTime As Integer
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Dim strSQL, strTransportFlight As String
        Dim strLineElements() As String
        Dim strNationality, strTransportType As String
        Dim strParatrooperUnit As String
        Dim strTime, strX, strY As String
        Dim intHumanFlightFound As Integer


        Try
            strLineElements = strLine.Split(" ")
            strTime = strLineElements(0)
            strTransportFlight = strLineElements(1)
            strX = strLineElements(7)
            strY = strLineElements(8)

            ' Elapsed seconds for this event, compared against each order's Drop_ETA below.
            intTimeSinceMissionStart = intMissionIntervalSeconds(strLastMissionSequenceNumber, strTime)
            strSQL = "SELECT * FROM Paratrooper_Assault_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Transport_Flight = '" & strQuoteSQL(Left(strTransportFlight, Len(strTransportFlight) - 1)) & "';"
            Call openDBRecordset(item, rsTemp, strSQL)
            ' One flight can carry several paratrooper units, so every matching row is checked
            ' separately.
            Do While Not rsTemp.EOF
                intHumanFlightFound = 0
                strNationality = rsTemp.Fields("Nationality").Value
                strTransportType = rsTemp.Fields("Transport_Type").Value
                strParatrooperUnit = rsTemp.Fields("Paratrooper_Unit").Value
                intDropTime = rsTemp.Fields("Drop_ETA").Value
                ' Only drops at or before the planned time count, e.g. with Drop_ETA 600 an event
                ' at 540 updates the row, while one at 660 leaves it unchanged.
                If intTimeSinceMissionStart <= intDropTime Then
                    ' Coordinates are parsed and printed with the invariant culture and the
                    ' round-trip format, so the decimal separator is always a point and no digits
                    ' are lost. Paratrooper_Unit in the WHERE clause limits the update to this
                    ' row's unit.
                    strSQL = "UPDATE Paratrooper_Assault_Orders SET Human_Flight=1, Drop_X = " & Double.Parse(strX, System.Globalization.CultureInfo.InvariantCulture).ToString("R", System.Globalization.CultureInfo.InvariantCulture) & ", Drop_Y = " & Double.Parse(strY, System.Globalization.CultureInfo.InvariantCulture).ToString("R", System.Globalization.CultureInfo.InvariantCulture) & ", Drop_ETA = " & CStr(intTimeSinceMissionStart) & ", Drop_Success = 1 WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Transport_Flight = '" & strQuoteSQL(Left(strTransportFlight, Len(strTransportFlight) - 1)) & "' AND Paratrooper_Unit = '" & strQuoteSQL(strParatrooperUnit) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)
                    ' With several qualifying units on one flight, each one writes the same time
                    ' under the same key.
                    If hashParatroooperAssaultTime.ContainsKey(Left(strTransportFlight, Len(strTransportFlight) - 1)) Then
                        hashParatroooperAssaultTime(Left(strTransportFlight, Len(strTransportFlight) - 1)) = intTimeSinceMissionStart
                    Else
                        hashParatroooperAssaultTime.Add(Left(strTransportFlight, Len(strTransportFlight) - 1), intTimeSinceMissionStart)
                    End If
                End If
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subAddHumanParatrooperAssault: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes AI recon rows for recon units named in the confirmed human list, so only the human
    ''' version of each remains.
    ''' </summary>
    Private Sub subConfirmReconPhotos(ByVal item As Integer)
        'delete recon events originating from AI flights
        Dim astrReconFlights() As String
        Dim strSQL As String
        Dim intCounter As Integer

        Try
            ' Does nothing when the list is empty or when the human recon and supply feature flag
            ' is zero.
            If (Len(strConfirmedHumanReconFlights) = 0) Or (CS_Human_Recon_Supply_Flights = 0) Then Exit Sub
            astrReconFlights = strConfirmedHumanReconFlights.Split("|")
            ' The loop ends at Length - 2, so the last split piece is skipped; with a list ending
            ' in a pipe, that piece is the empty text after it. For "A|B|", only A and B are
            ' processed.
            For intCounter = 0 To astrReconFlights.Length - 2
                ' The text from strSQLglob for this item is placed between DELETE and FROM. Only
                ' rows with Human_Flight = 0 are removed.
                strSQL = "DELETE " & strSQLglob(item) & " FROM Mission_Recon WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Recon_Unit = '" & strQuoteSQL(astrReconFlights(intCounter)) & "' AND Human_Flight = 0;"
                Call ExecuteDBCommand(item, strSQL, True)
            Next intCounter
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subConfirmReconPhotos: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes AI supply drop orders for each transport flight in the confirmed human list, using
    ''' the same flag check and trailing-piece skip as the recon version.
    ''' </summary>
    Private Sub subConfirmSupplyDrops(ByVal item As Integer)
        'delete supply drops originating from AI flights
        Dim astrSupplyDropFlights() As String
        Dim strSQL As String
        Dim intCounter As Integer


        Try
            If (Len(strConfirmedHumanSupplyDropFlights) = 0) Or (CS_Human_Recon_Supply_Flights = 0) Then Exit Sub
            astrSupplyDropFlights = strConfirmedHumanSupplyDropFlights.Split("|")
            For intCounter = 0 To astrSupplyDropFlights.Length - 2
                strSQL = "DELETE " & strSQLglob(item) & " FROM Supply_Drop_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Transport_Flight = '" & strQuoteSQL(astrSupplyDropFlights(intCounter)) & "' AND Human_Flight = 0;"
                Call ExecuteDBCommand(item, strSQL, True)
            Next intCounter

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subConfirmSupplyDrops: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes AI paratrooper assault orders for each transport flight in the confirmed human list.
    ''' Human rows set by subAddHumanParatrooperAssault have Human_Flight = 1 and are kept.
    ''' </summary>
    Private Sub subConfirmParatrooperAssaults(ByVal item As Integer)
        'delete paratrooper assaults originating from AI flights
        Dim astrParatrooperAssaultFlights() As String
        Dim strSQL As String
        Dim intCounter As Integer


        Try
            If (Len(strConfirmedHumanParatrooperAssaultFlights) = 0) Or (CS_Human_Recon_Supply_Flights = 0) Then Exit Sub
            astrParatrooperAssaultFlights = strConfirmedHumanParatrooperAssaultFlights.Split("|")
            For intCounter = 0 To astrParatrooperAssaultFlights.Length - 2
                strSQL = "DELETE " & strSQLglob(item) & " FROM Paratrooper_Assault_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Transport_Flight = '" & strQuoteSQL(astrParatrooperAssaultFlights(intCounter)) & "' AND Human_Flight = 0;"
                Call ExecuteDBCommand(item, strSQL, True)
            Next intCounter
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subConfirmParatrooperAssaults: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' Appends every distinct AI recon unit of this mission to strAllReconFlights, separated by
    ''' pipes.
    ''' </summary>
    Private Sub subGatherReconFlights(ByVal item As Integer)
        Dim strSQL As String
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Try
            strSQL = "SELECT DISTINCT Recon_Unit FROM Mission_Recon WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Human_Flight = 0;"
            Call openDBRecordset(item, rsTemp, strSQL)
            Do While Not rsTemp.EOF
                ' The string is not cleared here, so any text already in it stays in front of the
                ' new names.
                strAllReconFlights = strAllReconFlights & rsTemp.Fields("Recon_Unit").Value & "|"
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            ' Removes the final pipe, e.g. "R1|R2|" becomes "R1|R2"; an empty result is left
            ' unchanged.
            If Len(strAllReconFlights) > 0 Then strAllReconFlights = Left(strAllReconFlights, Len(strAllReconFlights) - 1)
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subGatherReconFlights: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the pipe-separated list of AI supply drop transport flights that
    ''' subAddHumanIntervention checks log lines against.
    ''' </summary>
    Private Sub subGatherSupplyDropFlights(ByVal item As Integer)
        Dim strSQL As String
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Try
            strSQL = "SELECT DISTINCT Transport_Flight FROM Supply_Drop_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Human_Flight = 0;"
            Call openDBRecordset(item, rsTemp, strSQL)
            Do While Not rsTemp.EOF
                strAllSupplyDropFlights = strAllSupplyDropFlights & rsTemp.Fields("Transport_Flight").Value & "|"
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            ' Strips the trailing pipe so the list matches the format that subAddHumanIntervention
            ' wraps in pipes.
            If Len(strAllSupplyDropFlights) > 0 Then strAllSupplyDropFlights = Left(strAllSupplyDropFlights, Len(strAllSupplyDropFlights) - 1)
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subGatherSupplyDropFlights: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' For each successfully dropped paratrooper unit, compares its kill and destroyed events with
    ''' the unit's strength and deletes the newest excess events.
    ''' </summary>
    Private Sub subAdjustAssaultEvents(ByVal item As Integer)
        'in some missions big transport flights are depleted, but then assaults continue
        'this inflates the combat records
        'this code should adjust the kill records accordingly
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Dim rsTemp2 As adodb.Recordset = New adodb.Recordset
        Dim rsDelete As adodb.Recordset = New adodb.Recordset
        Dim strSQL As String
        Dim intPUDamage, intAssaultStrength As Integer
        Dim suAssaultUnit As SE_CombinedUnit
        Dim strParatrooperUnit As String

        Try
            ' Counts 'destroyed by' and 'killed' events per paratrooper unit, joining orders to
            ' ActionData on mission name and Obj1Group, for drops with Drop_Success = 1 only.
            strSQL = "SELECT Paratrooper_Assault_Orders.Paratrooper_Unit, Count(ActionData.Event) AS PUDamage " & _
            "FROM Paratrooper_Assault_Orders, ActionData " & _
            "WHERE Paratrooper_Assault_Orders.Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Paratrooper_Assault_Orders.Mission_Name = ActionData.Mission " & _
            "AND Paratrooper_Assault_Orders.Paratrooper_Unit = ActionData.Obj1Group AND Paratrooper_Assault_Orders.Drop_Success = 1 AND " & _
            "(ActionData.Event = 'destroyed by' OR ActionData.Event = 'killed') " & _
            "GROUP BY Paratrooper_Assault_Orders.Paratrooper_Unit " & _
            "ORDER BY Paratrooper_Assault_Orders.Paratrooper_Unit;"


            Call openDBRecordset(item, rsTemp, strSQL)
            Do While Not rsTemp.EOF
                strParatrooperUnit = rsTemp.Fields("Paratrooper_Unit").Value
                intPUDamage = rsTemp.Fields("PUDamage").Value
                ' Strength comes from the combined unit dictionary first, then from ObjMissionData
                ' Quantity, and is 0 when neither has the unit.
                If hashCombinedUnit.ContainsKey(strParatrooperUnit) Then
                    suAssaultUnit = CType(hashCombinedUnit(strParatrooperUnit), SE_CombinedUnit)
                    intAssaultStrength = suAssaultUnit.CurrentStrength
                Else
                    strSQL = "SELECT Quantity FROM ObjMissionData WHERE Obj_Group_Name = '" & strQuoteSQL(strParatrooperUnit) & "' AND Mission_Name = '" & strQuoteSQL(StrMissionName) & "';"
                    Call openDBRecordset(item, rsTemp2, strSQL)
                    If Not rsTemp2.EOF Then
                        intAssaultStrength = rsTemp2.Fields("Quantity").Value
                    Else
                        intAssaultStrength = 0
                    End If
                    rsTemp2.Close()
                End If
                'here we check whether intAssaultStrength is less than the number of killed units in their flight
                'if it is, we disregard the mission timing and we remove the possible kill events that appear to be under-represented in this mission
                'this may happen if the player misses a drop and the unit sticks around for a few missions
                If intPUDamage > intAssaultStrength Then
                    'we need to adjust this assault, some of the transports survived
                    'first deal with mysql
                    If modCfg.User(item).DatabaseProvider = "mysql" Then
                        ' On MySQL, one DELETE with ORDER BY EventTime DESC and LIMIT removes
                        ' exactly the excess count.
                        strSQL = "DELETE FROM ActionData WHERE Obj1Group='" & strQuoteSQL(strParatrooperUnit) & "' AND Mission = '" & strQuoteSQL(StrMissionName) & "' AND (Event='killed' OR Event = 'destroyed by') ORDER BY EventTime DESC LIMIT " & (intPUDamage - intAssaultStrength) & ";"
                        Call ExecuteDBCommand(item, strSQL, True)
                    Else
                        ' Other providers first select the newest excess rows with TOP, then
                        ' delete them one at a time.
                        strSQL = "SELECT TOP " & (intPUDamage - intAssaultStrength) & " * FROM ActionData WHERE Mission = '" & strQuoteSQL(StrMissionName) & "' AND Obj1Group='" & strQuoteSQL(strParatrooperUnit) & "' AND (Event='killed' OR Event = 'destroyed by') ORDER BY EventTime DESC;"
                        Call openDBRecordset(item, rsDelete, strSQL)
                        Do While Not rsDelete.EOF
                            ' Each DELETE matches mission, unit, Event and EventTime, so it
                            ' removes every row of this unit that shares that event type and time.
                            strSQL = "DELETE * FROM ActionData WHERE Mission = '" & strQuoteSQL(StrMissionName) & "' AND " & _
                                "Obj1Group='" & strQuoteSQL(strParatrooperUnit) & "' AND " & _
                                "Event = '" & rsDelete.Fields("Event").Value & "' AND " & _
                                "EventTime = '" & rsDelete.Fields("EventTime").Value & "';"
                            Call ExecuteDBCommand(item, strSQL, True)
                            rsDelete.MoveNext()
                        Loop
                        rsDelete.Close()
                    End If
                End If

                rsTemp.MoveNext()
            Loop
            rsTemp.Close()

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subAdjustAssaultEvents: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Fills strAllParatrooperAssaultFlights with distinct AI assault transport flights,
    ''' pipe-separated, adding to whatever the string already holds.
    ''' </summary>
    Private Sub subGatherParatrooperAssaultFlights(ByVal item As Integer)
        Dim strSQL As String
        Dim rsTemp As adodb.Recordset = New adodb.Recordset
        Try
            strSQL = "SELECT DISTINCT Transport_Flight FROM Paratrooper_Assault_Orders WHERE Mission_Name = '" & strQuoteSQL(StrMissionName) & "' AND Human_Flight = 0;"
            Call openDBRecordset(item, rsTemp, strSQL)
            Do While Not rsTemp.EOF
                strAllParatrooperAssaultFlights = strAllParatrooperAssaultFlights & rsTemp.Fields("Transport_Flight").Value & "|"

                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            If Len(strAllParatrooperAssaultFlights) > 0 Then strAllParatrooperAssaultFlights = Left(strAllParatrooperAssaultFlights, Len(strAllParatrooperAssaultFlights) - 1)
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subGatherParatrooperAssaultFlights: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Routes a log line about a flight group to the first handler that claims it: recon, then
    ''' supply drop, then paratrooper assault, then driveable vehicle. If none claims it, nothing
    ''' happens.
    ''' </summary>
    Private Sub subAddHumanIntervention(ByVal item As Integer, ByVal strLine As String)
        Dim strUnitGroup As String
        Dim strLineElements() As String
        Dim suUnit As SE_Unit
        Dim strMessage, strPlayer, strDriver As String

        Try
            strLineElements = strLine.Split(" ")
            ' The group is field 1 without its last character, the same key used by the recorders
            ' it calls.
            strUnitGroup = Left(strLineElements(1), Len(strLineElements(1)) - 1)
            'this code should add certain key events affected by the human, such as human recon, paradrops and search and rescue events
            If InStr("|" & strAllReconFlights & "|", "|" & strUnitGroup & "|") > 0 Then
                'we are dealing with a human controlled recon flight
                Call subAddHumanReconPhoto(item, strLine)
                Exit Sub
            End If
            If InStr("|" & strAllSupplyDropFlights & "|", "|" & strUnitGroup & "|") > 0 Then
                'we are dealing with a human controlled supply drop
                Call subAddHumanSupplyDrop(item, strLine)
                Exit Sub
            End If

            If InStr("|" & strAllParatrooperAssaultFlights & "|", "|" & strUnitGroup & "|") > 0 Then
                'we are dealing with a human controlled assault
                Call subAddHumanParatrooperAssault(item, strLine)
                Exit Sub
            End If

            'this is another situation, we are dealing with a helicopter that is nearly destroyed and the player chooses to land it namely.
            If hashDriveable.ContainsKey(strUnitGroup) Then
                strPlayer = hashDriveable(strUnitGroup)
                If hashUnit.ContainsKey(strPlayer) Then
                    suUnit = CType(hashUnit(strPlayer), SE_Unit)
                    ' Fields 7 and 8 become the unit's new position and are converted with the
                    ' current culture.
                    suUnit.X = CType(strLineElements(7), Double)
                    suUnit.Y = CType(strLineElements(8), Double)
                    ' The changed unit is written back, so the stored entry matches even if
                    ' SE_Unit is a value type.
                    hashUnit(strPlayer) = suUnit
                    strDriver = strGetPilotByAircraft(suUnit.Object_Group_Name)
                    strMessage = "Time " & strLineElements(0) & " :: " & strAlignment(suUnit.Nationality)
                    strMessage = strMessage & " vehicle belonging to " & suUnit.Unit_Name & ", driven by " & strDriver & ", has marked map location (" & CStr(suUnit.X) & ", " & CStr(suUnit.Y) & ")."
                    Call subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, suUnit.Nationality, strMessage)
                End If
                ' The pilot is marked Landed even when no unit record was found for the player.
                Call subUpdatePilotStatus(item, strPlayer, "Landed", strLine, strPlayer)
                Exit Sub
            End If


        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subAddHumanIntervention: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the named ship unit as destroyed in hashUnit and writes it back. An unknown group name
    ''' raises a message instead of adding an entry.
    ''' </summary>
    Private Sub subRegisterShipDestruction(ByVal strShipGroup As String)
        Dim suShip As SE_Unit
        Try
            If hashUnit.ContainsKey(strShipGroup) Then
                suShip = CType(hashUnit(strShipGroup), SE_Unit)
                suShip.isDestroyed = True
                hashUnit(strShipGroup) = suShip
            Else
                MessageBox("modMissionAnalyzer.subRegisterShipDestruction: cannot register destruction for ship unit " & strShipGroup, vbCritical)
            End If


        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subRegisterShipDestruction: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub


End Module
