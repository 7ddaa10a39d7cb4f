Option Strict Off
Option Explicit On

Imports ADODB

Partial Module basMissionBuilder

    Public Sub subUpdateUrbanDamageFromRepair(ByVal item As Integer)
        '------------------------------------------------------------------
        'PURPOSE: Remove urban damage gradually based on industrial repair
        '         time: If Commander_System.Auto_Industrial_Repair is set to 1
        '               then city damage from enemy air-strikes (logged in
        '               Damage field of Urban_Damage table) will be
        '               gradually removed based on this formula:
        '                   Damage - (Mission_Length * (100 / Maximum(1, Commander_System.Industrial_Repair_Time)))
        '               In other words, urban areas will be fully repaired
        '               over Maximum(1, Commander_System.Industrial_Repair_Time) days of campaign.
        '               Same as industries, except city repair times
        '               are not affected by production

        Dim intDamageRemoved As Integer, intRepairPercent As Integer
        Dim rsTemp As New Recordset
        Dim strSQL As String

        ' Errors show in a message box and are not rethrown, so the caller carries on with the
        ' next update.
        Try
            'if automated industrial repair is turned on
            If modCS.CS_Auto_Industrial_Repair = 1 Then
                'cache number of percent per day that industries will repair
                intRepairPercent = 100 / Max(1, modCS.CS_Industrial_Repair_Time)

                'get damaged urban tiles for this mission
                strSQL = "SELECT * FROM Urban_Damage WHERE Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "' AND Damage > 0;"
                openDBRecordset(item, rsTemp, strSQL)
                Do While Not rsTemp.EOF
                    'get intDamageRemoved
                    intDamageRemoved = Max(0, rsTemp.Fields("Damage").Value - (modCS.CS_Mission_Length * intRepairPercent))

                    strSQL = "UPDATE Urban_Damage SET Damage = " & intDamageRemoved & " WHERE " & _
                        "Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                        "Tile_X = '" & rsTemp.Fields("Tile_X").Value & "' AND " & _
                        "Tile_Y = '" & rsTemp.Fields("Tile_Y").Value & "';"

                    ExecuteDBCommand(item, strSQL, True)

                    rsTemp.MoveNext()
                Loop

                rsTemp.Close()
            End If
        Catch exc As Exception
            MessageBox("basMissionBuilder.subUpdateUrbanDamageFromRepair: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub subUpdateIndustrialInfrastructureDamageFromEvents(ByVal item As Integer)
        Dim strSQL As String, strStatus As String
        Dim rsEvents As New Recordset, rsTemp As New Recordset
        Dim intP As Integer, intH As Integer
        Dim strDestroyedInstallations As String, strLocation As String
        Dim intNewDamageLevel As Integer, intOldDamageLevel As Integer
        Dim sngP As Double
        Dim udtInstallation As SE_Installation

        Try
            ' MySQL strips the INF_ prefix with Replace, while Access builds 'INF_' & Location.
            ' Both join an Infrastructure event to the installation at that Location.
            If modCfg.User(item).DatabaseProvider = "mysql" Then
                strSQL = "SELECT * FROM ActionData, Industrial_Installations " & _
                    "WHERE ActionData.Mission = '" & strSQLquote(strLastMissionName) & "' AND " & _
                    "ActionData.Obj1Group = 'Infrastructure' AND " & _
                    "Industrial_Installations.Map = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                    "Replace(ActionData.Obj1,'INF_','') = Industrial_Installations.Location;"
            Else
                strSQL = "SELECT * FROM ActionData, Industrial_Installations " & _
                    "WHERE ActionData.Mission = '" & strSQLquote(strLastMissionName) & "' AND " & _
                    "Industrial_Installations.Map = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                    "ActionData.Obj1Group = 'Infrastructure' AND " & _
                    "ActionData.Obj1 = 'INF_'&Location;"
            End If

            openDBRecordset(item, rsEvents, strSQL)

            'build list of destroyed installations, and update others that should be
            strDestroyedInstallations = ""
            Do While Not rsEvents.EOF
                strLocation = rsEvents.Fields("Location").Value

                'get old and new damage values from installation hash
                If hashInstallation.ContainsKey(strLocation) Then
                    udtInstallation = hashInstallation(strLocation)
                    With udtInstallation
                        intOldDamageLevel = .Damage_Old
                        intNewDamageLevel = .Damage_New
                    End With
                Else
                    intOldDamageLevel = 0
                    intNewDamageLevel = 0
                End If

                ' An installation is destroyed by an explicit "destroyed by" event or when old
                ' plus new damage reaches 100.
                If rsEvents.Fields("Event").Value = "destroyed by" _
                        Or (intOldDamageLevel + intNewDamageLevel) >= 100 Then 'destroyed
                    ' A location is stored with a trailing "|" so the collateral pass can check it
                    ' with InStr on Location & "|".
                    strDestroyedInstallations = strDestroyedInstallations & rsEvents.Fields("Location").Value & "|"

                    ' A destroyed fuel site has its Holding zeroed. Any other type has its
                    ' Capacity set to 'Empty'.
                    If rsEvents.Fields("Installation_Type").Value <> "Fuel" Then
                        strStatus = "Capacity = 'Empty', " 'zero the capacity
                    Else
                        strStatus = "Holding = '0', " 'zero the holding
                    End If

                    strSQL = "UPDATE Industrial_Installations SET " & _
                        "Status = '" & "Destroyed" & "', " & _
                        strStatus & _
                        "Event_Date = '" & DT2SN(dtLastMissionStart) & "', " & _
                        "Production_Points = 0, " & _
                        "Damage_Level = 100 " & _
                        "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Location = '" & strSQLquote(rsEvents.Fields("Location").Value) & "';"

                    'send the update command to database
                    ExecuteDBCommand(item, strSQL, True)
                ElseIf (intOldDamageLevel + intNewDamageLevel) > 0 Then
                    'determine percent of damaged area
                    sngP = 1 - intNewDamageLevel / (100 - intOldDamageLevel)

                    'installation damaged
                    If rsEvents.Fields("Installation_Type").Value = "Fuel" Then 'its a fuel bunker
                        'subtract damage from remaining holding
                        intH = sngP * udtInstallation.Holding
                        strStatus = "Holding = '" & intH & "', "
                    Else 'other industry
                        intP = sngP * udtInstallation.Production_Points

                        strStatus = "Production_Points = '" & intP & "', "
                    End If

                    strSQL = "UPDATE Industrial_Installations SET " & _
                        strStatus & _
                        "Event_Date = '" & DT2SN(dtLastMissionStart) & "', " & _
                        "Damage_Level = " & Math.Min(100, intNewDamageLevel + intOldDamageLevel) & " " & _
                        "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Location = '" & strSQLquote(rsEvents.Fields("Location").Value) & "';"

                    'send the update command to database
                    ExecuteDBCommand(item, strSQL, True)

                End If

                rsEvents.MoveNext()
            Loop

            'extract industries in target cities
            If Len(strDestroyedInstallations) > 0 Then rsEvents.MoveFirst()
            Do While Not rsEvents.EOF
                If modCfg.User(item).DatabaseProvider = "mysql" Then
                    ' Finds every installation whose 200 m cell matches the event's cell. On the
                    ' SQL side, an IA_X of 1350 maps to 200*FLOOR(6.75) = 1200. A row matches only
                    ' when intTileCoord gives that same multiple of 200.
                    strSQL = "SELECT * FROM Industrial_Installations " & _
                        "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                        "200*FLOOR(IA_X/200.0) = " & intTileCoord(rsEvents.Fields("IA_X").Value) & " AND " & _
                        "200*FLOOR(IA_Y/200.0) = " & intTileCoord(rsEvents.Fields("IA_Y").Value) & ";"
                Else
                    strSQL = "SELECT * FROM Industrial_Installations " & _
                        "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                        "200*INT(IA_X/200.0) = " & intTileCoord(rsEvents.Fields("IA_X").Value) & " AND " & _
                        "200*INT(IA_Y/200.0) = " & intTileCoord(rsEvents.Fields("IA_Y").Value) & ";"
                End If

                openDBRecordset(item, rsTemp, strSQL)
                Do While Not rsTemp.EOF
                    'only update those that have not already been logged
                    If InStr(strDestroyedInstallations, rsTemp.Fields("Location").Value & "|") = 0 Then
                        If rsTemp.Fields("Installation_Type").Value <> "Fuel" Then
                            strStatus = "Capacity = 'Empty',  " 'zero the capacity
                        Else
                            strStatus = "Holding = '0', " 'zero the holding
                        End If

                        strSQL = "UPDATE Industrial_Installations SET " & _
                            "Status = '" & "Destroyed" & "', " & _
                            strStatus & _
                            "Event_Date = '" & DT2SN(dtLastMissionStart) & "', " & _
                            "Production_Points = 0, " & _
                            "Damage_Level = 100 " & _
                            "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Location = '" & strSQLquote(rsTemp.Fields("Location").Value) & "';"

                        'send the update command to database
                        ExecuteDBCommand(item, strSQL, True)

                        'insert event 'collateral damage', but only if the installation is different
                        If rsTemp.Fields("Location").Value <> rsEvents.Fields("Location").Value Then
                            strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) " & _
                                "VALUES ('" & strSQLquote("INF_" & rsTemp.Fields("Location").Value) & "', '" & _
                                "Infrastructure" & "', '" & _
                                "destroyed by" & "', '" & _
                                strSQLquote(rsEvents.Fields("Obj2").Value) & "', '" & _
                                strSQLquote(rsEvents.Fields("Obj2Group").Value) & "', '" & _
                                strSQLquote(rsEvents.Fields("Mission").Value) & "', '" & _
                                CInt(rsEvents.Fields("IA_Y").Value) & "', '" & _
                                CInt(rsEvents.Fields("IA_X").Value) & "', '" & _
                                rsEvents.Fields("EventTime").Value & "')"

                            'send the insert command to database
                            ExecuteDBCommand(item, strSQL, True)
                        End If

                        ' Listing the site here stops a later event in the same cell from
                        ' destroying it again or logging a second collateral event.
                        strDestroyedInstallations = strDestroyedInstallations & rsTemp.Fields("Location").Value & "|"
                    End If

                    rsTemp.MoveNext()
                Loop
                rsTemp.Close()

                rsEvents.MoveNext()
            Loop

            rsEvents.Close()
        Catch exc As Exception
            MessageBox("basMissionBuilder.subUpdateIndustrialInfrastructureDamageFromEvents: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub subUpdateSupplyDropDamageFromEvents(ByVal item As Integer)
        'get airstrikes on supply dumps, set holding to zero if destroyed
        Dim rsEvents As New Recordset
        Dim strSQL As String

        Try
            'get destroyed supply dump entries
            If modCfg.User(item).DatabaseProvider = "mysql" Then
                ' An event's Obj1 must equal INF_SupplyDump_ followed by Nationality and
                ' Supply_Name. MySQL needs CONCAT for this, while Access uses &.
                strSQL = "SELECT * FROM ActionData, Supply_Drops WHERE ActionData.Mission = '" & strSQLquote(strLastMissionName) & "' AND " & _
                    "Obj1Group = 'Infrastructure' AND " & _
                    "ActionData.Obj1 = CONCAT('INF_SupplyDump_',Supply_Drops.Nationality,Supply_Drops.Supply_Name);"
            Else
                strSQL = "SELECT * FROM ActionData, Supply_Drops WHERE ActionData.Mission = '" & strSQLquote(strLastMissionName) & "' AND " & _
                    "Obj1Group = 'Infrastructure' AND " & _
                    "Obj1 = 'INF_SupplyDump_'&Supply_Drops.Nationality&Supply_Drops.Supply_Name;"
            End If

            openDBRecordset(item, rsEvents, strSQL)

            Do While Not rsEvents.EOF
                'zero the holding of the dump
                strSQL = "UPDATE Supply_Drops SET " & _
                    "Holding = 0 " & "WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND " & _
                    "Nationality = '" & strSQLquote(rsEvents.Fields("Nationality").Value) & "' AND " & _
                    "Supply_Name = '" & strSQLquote(rsEvents.Fields("Supply_Name").Value) & "';"

                'send the update command to database
                ExecuteDBCommand(item, strSQL, True)

                rsEvents.MoveNext()
            Loop
            rsEvents.Close()
        Catch exc As Exception
            MessageBox("basMissionBuilder.subUpdateSupplyDropDamageFromEvents: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub subUpdateUrbanDamageFromEvents(ByVal item As Integer)
        ' calculate urban damage generated during mission events
        Dim rsTemp As New Recordset
        Dim rsTileCodes As New Recordset
        Dim rsEvents As New Recordset
        Dim strSQL As String
        Dim objUrbanDamage As Object
        Dim colUrbanDamage As New Hashtable
        Dim intColDamage As Integer
        Dim strKey As String, objTemp(3) As Object
        Dim strTileCode As String
        Dim intTileX As Integer, intTileY As Integer
        Dim udtUrbanTile As SE_UrbanTile, intDamageAddition As Integer
        Dim strInsert As String
        Dim varEnum As System.Collections.IDictionaryEnumerator
        Dim udtThisUrbanTile As SE_UrbanTile

        Try
            'REASONING: divide map into 200m x 200m square cells
            '           each enemy ground unit loss in these cells adds 30 points of urban damage
            '           each aircraft shot down over the cell adds 10 points of damage

            'start by identifying existing damage
            strSQL = "SELECT * FROM Urban_Damage WHERE Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "';"
            openDBRecordset(item, rsTemp, strSQL)

            'capture the records
            If Not rsTemp.EOF Then objUrbanDamage = rsTemp.GetRows
            rsTemp.Close()

            'get list of urban tile codes
            strSQL = "SELECT * FROM Tile_Codes " & _
                "ORDER BY Grid_Reference;"
            openDBRecordset(item, rsTileCodes, strSQL)

            'capture urban tile codes
            If Not rsTileCodes.EOF Then arrTileCodes = rsTileCodes.GetRows
            rsTileCodes.Close()

            'update existing damage records; add to active collection
            If objUrbanDamage Is Nothing = False Then
                'convert existing entries to UrbanDamage structures and add to collection
                For intColDamage = 0 To objUrbanDamage.getUpperBound(1)
                    'get the tile X and Y coordinates
                    udtUrbanTile.Tile_X = objUrbanDamage(1, intColDamage)
                    udtUrbanTile.Tile_Y = objUrbanDamage(2, intColDamage)

                    'get existing damage
                    udtUrbanTile.Damage = objUrbanDamage(3, intColDamage)

                    ' Stored rows and event rows build the key the same way. A cell that is
                    ' already damaged is then updated, not added twice.
                    strKey = strPad(udtUrbanTile.Tile_X) & "|" & strPad(udtUrbanTile.Tile_Y)
                    colUrbanDamage(strKey) = udtUrbanTile
                Next
            End If

            'get urban damage events raised by missions
            If modCfg.User(item).DatabaseProvider = "mysql" Then
                strSQL = "SELECT 200*FLOOR(X_Axis / 200.0) AS Tile_X, " & _
                            "200 * FLOOR(Y_Axis / 200.0) AS Tile_Y, " & _
                            "Event " & "FROM ActionData " & _
                            "WHERE Mission = '" & strSQLquote(strLastMissionName) & "'" & " AND (" & _
                            "Event = 'destroyed by' OR " & _
                            "Event = 'shot down by');"
            Else
                'use Access syntax
                strSQL = "SELECT 200*INT(X_Axis / 200.0) AS Tile_X, " & _
                            "200 * INT(Y_Axis / 200.0) AS Tile_Y, " & _
                            "Event " & "FROM ActionData " & _
                            "WHERE Mission = '" & strSQLquote(strLastMissionName) & "'" & " AND (" & _
                            "Event = 'destroyed by' OR " & _
                            "Event = 'shot down by');"
            End If
            openDBRecordset(item, rsEvents, strSQL)

            'add or update records for event-based damage
            Do While Not rsEvents.EOF
                ' The query returns only these two events, so intDamageAddition is always set for
                ' each row.
                Select Case rsEvents.Fields("Event").Value
                    Case "shot down by"
                        intDamageAddition = 10
                    Case "destroyed by"
                        intDamageAddition = 30
                End Select

                'construct the key
                strKey = strPad(rsEvents.Fields("Tile_X").Value) & "|" & strPad(rsEvents.Fields("Tile_Y").Value)

                If colUrbanDamage.ContainsKey(strKey) Then
                    'update existing instance
                    udtThisUrbanTile = colUrbanDamage(strKey)
                    With udtThisUrbanTile
                        'add damage
                        .Damage = Min(100, .Damage + intDamageAddition)
                    End With
                    colUrbanDamage(strKey) = udtThisUrbanTile
                Else
                    ' A tile not yet stored starts at exactly the event's damage, 10 or 30.
                    intTileX = intTileCoord(rsEvents.Fields("Tile_X").Value)
                    intTileY = intTileCoord(rsEvents.Fields("Tile_Y").Value)
                    strTileCode = strCoordsToTileCode(intTileX, intTileY)

                    'create new instance
                    With udtThisUrbanTile
                        .Tile_X = rsEvents.Fields("Tile_X").Value
                        .Tile_Y = rsEvents.Fields("Tile_Y").Value
                        .Damage = intDamageAddition
                    End With
                    colUrbanDamage(strKey) = udtThisUrbanTile
                End If

                rsEvents.MoveNext()
            Loop

            rsEvents.Close()

            'flush this sector's rows before writing
            strSQL = "DELETE " & strSQLglob(item) & " FROM Urban_Damage WHERE Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "';"
            ExecuteDBCommand(item, strSQL, True)

            'store urban damage, including new additions
            strInsert = "INSERT INTO Urban_Damage (Campaign_Sector, Tile_X, Tile_Y, Damage) VALUES " 'define the insert statement once
            ' Only MySQL seeds strSQL with the INSERT prefix. With extended inserts, each tile
            ' appends "(...)," to one statement. Otherwise each tile is inserted with its own
            ' statement.
            If modCfg.User(item).DatabaseProvider = "mysql" Then
                strSQL = strInsert
            End If

            varEnum = colUrbanDamage.GetEnumerator
            While varEnum.MoveNext()
                udtThisUrbanTile = varEnum.Value
                With udtThisUrbanTile
                    'if your DB can handle extended inserts then append to string
                    If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
                        strSQL = strSQL & "(" & "'" & strSQLquote(strThisMissionMap) & "'" & ", '" & _
                            .Tile_X & "', '" & .Tile_Y & "', " & .Damage & "),"
                    Else
                        strSQL = strInsert & "(" & "'" & strSQLquote(strThisMissionMap) & "'" & ", '" & _
                                .Tile_X & "', '" & .Tile_Y & "', " & .Damage & ");"

                        ExecuteDBCommand(item, strSQL, True)
                    End If
                End With
            End While
            'by the end of the loop might have a lot of records to insert; strSQL grows by 45 charaters per record
            If modCfg.User(item).DatabaseProvider = "mysql" And (Len(strSQL) > (Len(strInsert) + 5)) And modCfg.User(item).chkUseExtendedInserts = True Then
                'strip last comma and execute
                strSQL = Left(strSQL, Len(strSQL) - 1)
                ExecuteDBCommand(item, strSQL, True)
            End If

            colUrbanDamage.Clear()
        Catch exc As Exception
            MessageBox("basMissionBuilder.subUpdateUrbanDamageFromEvents: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

End Module
