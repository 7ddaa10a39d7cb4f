' Moves scenery between mission files and the database, in two directions. During mission
' analysis, subPurgeScenery clears the host/theatre/map rows. subGetBuildings then reads the
' [Buildings] section from modMissionAnalyzer.srMissionMA, turns marker objects into
' Control_Points rows and inserts the remaining buildings into Scenery, while
' subAddSceneryStationary stores static object lines. During mission building, subLoadDamagedTiles
' fills hashUrbanDamage, which subAddBuildings queries through isDamagedTileLocation while
' appending building lines to basMissionBuilder.strMissionBuildings. subAddSceneryStationaries
' appends static lines and registers each one in Unit_Name_Mapping. subLoadDamagedTiles must run
' before subAddBuildings, and nothing in this module clears hashUrbanDamage, so entries from
' earlier loads remain.
Option Strict Off
Option Explicit On
Module modScenery
    'Formatting buildings based on urban damage isn't currently in AH, but as soon as variability
    'in urban damage is added, this code is in place to ensure we only load buildings on
    'non-damaged tiles.
    '
    Public hashUrbanDamage As New Hashtable 'urban damage markers by location
    ''' <summary>
    ''' One damaged tile, stored in hashUrbanDamage under the key "X|Y", for example "12|7".
    ''' </summary>
    Structure SE_UrbanDamage
        Dim X As Integer 'x tile number (current mission grid)
        Dim Y As Integer 'y tile number (current mission grid)
        Dim Damage As Integer 'Damage to tile (0-99)
    End Structure

    'MARKER - CONTROL POINTS

    'Allied-owned control point marker
    Public Const MARKER_CONTROL_POINT_ALLIED As String = "House$RacingPoleRed"

    'Axis-owned control point marker
    Public Const MARKER_CONTROL_POINT_AXIS As String = "House$RacingPoleBlue"

    'Neutral control point marker
    Public Const MARKER_CONTROL_POINT_NEUTRAL1 As String = "House$RacingPoleStart"
    ''' <summary>
    ''' Both neutral markers produce the same neutral ('n') control point in subGetBuildings.
    ''' </summary>
    Public Const MARKER_CONTROL_POINT_NEUTRAL2 As String = "House$RacingPoleFinish"

    'double single quotes so a value can be placed inside a SQL string literal
    Private Function strSQLText(ByVal strValue As String) As String
        ' Doubling apostrophes lets the value sit inside a quoted SQL literal, so O'Hare becomes
        ' O''Hare; no other character is altered.
        strSQLText = Replace(strValue, "'", "''")
    End Function

    'purge scenery objects (including static objects) for this map
    Public Sub subPurgeScenery(item As Integer)

        Dim strSQL As String
        Try

            ' Rows are matched on host, theatre and map together, so other hosts or theatres that
            ' use the same map keep their scenery.
            strSQL = "DELETE " & modDB.strSQLglob(item) & " FROM Scenery WHERE Host = '" & strSQLText(modCfg.User(item).TxtHost) & "' AND Theatre = '" & strSQLText(modCfg.User(item).TxtTheatre) & "' AND Map = '" & strSQLText(modMissionAnalyzer.strThisMap) & "'"
            modDB.ExecuteDBCommand(item, strSQL, True)

            'Remove stationaries also
            strSQL = "DELETE " & modDB.strSQLglob(item) & " FROM Scenery_Stationary WHERE Host = '" & strSQLText(modCfg.User(item).TxtHost) & "' AND Theatre = '" & strSQLText(modCfg.User(item).TxtTheatre) & "' AND Map = '" & strSQLText(modMissionAnalyzer.strThisMap) & "'"
            ' An exception in the first delete jumps to the Catch, so the static rows are then
            ' left in place.
            modDB.ExecuteDBCommand(item, strSQL, True)

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller carries on as if the
            ' purge had succeeded.
            basMess.MessageBox("modScenery.subPurgeScenery: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    'add a static scenery object to a map
    Public Sub subAddSceneryStationary(item As Integer, strLine As String)

        Dim strSplit() As String : Dim strSQL As String
        Try

            ' Token 0 is not stored, and tokens 1 to 6 fill Object_Name through strAltitude. A
            ' line with fewer than seven tokens raises an index error, which is reported at 63.
            ' Repeated spaces yield empty tokens, which shift later values into the wrong columns.
            strSplit = Split(Trim(strLine), " ")
            strSQL = "INSERT INTO Scenery_Stationary (Host,Theatre,Map,Object_Name,Nation,strX,strY,strOrientation,strAltitude) VALUES ('" & strSQLText(modCfg.User(item).TxtHost) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(modMissionAnalyzer.strThisMap) & "', '" & strSQLText(strSplit(1)) & "', '" & strSQLText(strSplit(2)) & "', '" & strSQLText(strSplit(3)) & "', '" & strSQLText(strSplit(4)) & "', '" & strSQLText(strSplit(5)) & "', '" & strSQLText(strSplit(6)) & "')"
            modDB.ExecuteDBCommand(item, strSQL, True)

        Catch ex As Exception
            basMess.MessageBox("modScenery.subAddSceneryStationary: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    'analyze/add buildings from mission file
    'Process structure one line at a time
    Public Sub subGetBuildings(item As Integer, ByRef strLine As String)
        Dim BuildingsRS As New ADODB.Recordset
        Dim stringOfBuildings As String = "" 'Buildings listed in the unit name mapping, which are not inserted as scenery.
        Dim intMult As Integer  'Batch sql inserts support
        Dim boolControlPointDetected As Boolean
        Dim stringControlPointsSQL As String
        Try

            'skip to "[Buildings]" section of mission file
            Do Until strLine Is Nothing OrElse InStr(UCase(strLine), "[BUILDINGS]") > 0
                ' strLine is ByRef, so scanning starts from whatever line the caller last read.
                strLine = modMissionAnalyzer.srMissionMA.ReadLine
            Loop
            ' With no [Buildings] section, the sub returns with strLine set to Nothing.
            If strLine Is Nothing Then Exit Sub
            ' After the header, strLine holds the first building line. When the sub returns,
            ' strLine holds the next section header, so the caller can keep parsing from there.
            strLine = modMissionAnalyzer.srMissionMA.ReadLine

            'load in bridge names from mission file
            Dim stringBuildingsSQL As String = "SELECT InGame_Name,Unit_Name FROM Unit_Name_Mapping " &
                                "WHERE Mission = '" & strSQLText(basFiles.StrMissionName) & "' AND (LEFT(Unit_Name,4) = 'INF_' OR Unit_Name = 'SCENERY_SupplyDump') " &
                                    "AND RIGHT(InGame_Name,4) = '_bld';"
            ' The query returns mission buildings that are already mapped to units, such as
            ' infantry or a supply dump; these must not also be stored as scenery.
            modDB.openDBRecordset(item, BuildingsRS, stringBuildingsSQL)

            If BuildingsRS.EOF <> True Then
                ' Column and row delimiters are both "|", and the result is wrapped in pipes, so
                ' rows (12_bld, INF_A) become "|12_bld|INF_A|". The lookup at 106 can then match
                ' "|name|" exactly without hitting partial names. At most 100000 rows are read.
                stringOfBuildings = "|" & BuildingsRS.GetString(ADODB.StringFormatEnum.adClipString, 100000, "|", "|", "null") & "|"
            End If
            BuildingsRS.Close()


            stringBuildingsSQL = "INSERT INTO Scenery (Host,Theatre,Map,Object_Name,Object_Type,Quantity,X,Y,Orientation) VALUES "

            intMult = 0
            ' Reading stops at the first line that starts with "[" or that contains one of the
            ' listed section headers.
            Do Until (InStr(strLine, "[") = 1) Or (InStr(UCase(strLine), "[STATICCAMERA]") > 0) Or (InStr(UCase(strLine), "[BRIDGE]") > 0) Or (InStr(UCase(strLine), "[HOUSE]") > 0)
                Dim tokensBuildings() As String = Split(Trim(strLine), " ")

                ' The flag is reset for every line, so only a marker on this line keeps it out of
                ' the Scenery insert.
                boolControlPointDetected = False

                'Executing INSERT dtb operations only for buildings that are not listed in the unit name mapping
                If InStr(stringOfBuildings, "|" & Trim(tokensBuildings(0)) & "|") <= 0 Then

                    ' Control points are only created before the campaign is initialized.
                    ' intControlPoints is reset when each analysis starts, so names count CP1,
                    ' CP2, ... per template.
                    If Not modCfg.User(item).IsCampaignInitialized Then
                        stringControlPointsSQL = "INSERT INTO Control_Points (Map,Control_Point_Name,Location_X,Location_Y,Control,Point_Value) VALUES "

                        ' Token 1 is the object type. Each marker adds a Control_Points row named
                        ' from the running counter (for example, the third marker becomes "CP3"),
                        ' with X and Y taken from tokens 3 and 4 and a value of 500. After
                        ' campaign initialisation this Select is skipped, so marker objects are
                        ' then stored as ordinary scenery.
                        Select Case Trim(tokensBuildings(1))

                            Case modScenery.MARKER_CONTROL_POINT_ALLIED
                                boolControlPointDetected = True
                                intControlPoints = intControlPoints + 1
                                stringControlPointsSQL = stringControlPointsSQL & "('" & strSQLText(modMissionAnalyzer.strThisMap) & "','CP" & intControlPoints & "'," & CDbl(tokensBuildings(3)) & "," & CDbl(tokensBuildings(4)) & ",'r',500);"
                                ExecuteDBCommand(item, stringControlPointsSQL, True)

                            Case modScenery.MARKER_CONTROL_POINT_AXIS
                                boolControlPointDetected = True
                                intControlPoints = intControlPoints + 1
                                stringControlPointsSQL = stringControlPointsSQL & "('" & strSQLText(modMissionAnalyzer.strThisMap) & "','CP" & intControlPoints & "'," & CDbl(tokensBuildings(3)) & "," & CDbl(tokensBuildings(4)) & ",'g',500);"
                                ExecuteDBCommand(item, stringControlPointsSQL, True)

                            Case modScenery.MARKER_CONTROL_POINT_NEUTRAL1, modScenery.MARKER_CONTROL_POINT_NEUTRAL2
                                boolControlPointDetected = True
                                intControlPoints = intControlPoints + 1
                                stringControlPointsSQL = stringControlPointsSQL & "('" & strSQLText(modMissionAnalyzer.strThisMap) & "','CP" & intControlPoints & "'," & CDbl(tokensBuildings(3)) & "," & CDbl(tokensBuildings(4)) & ",'n',500);"
                                ExecuteDBCommand(item, stringControlPointsSQL, True)

                        End Select
                    End If

                    ' With MySQL extended inserts, each building adds a "(...)," tuple to one
                    ' shared statement. Tokens 2 to 5 fill Quantity, X, Y and Orientation.
                    If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts And Not boolControlPointDetected Then
                        stringBuildingsSQL = stringBuildingsSQL & "('" & strSQLText(modCfg.User(item).TxtHost) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(modMissionAnalyzer.strThisMap) & "', '" & strSQLText(tokensBuildings(0)) & "', '" & strSQLText(tokensBuildings(1)) & "', '" & strSQLText(tokensBuildings(2)) & "', '" & strSQLText(tokensBuildings(3)) & "', '" & strSQLText(tokensBuildings(4)) & "', '" & strSQLText(tokensBuildings(5)) & "'),"
                        intMult = intMult + 1
                    Else
                        If Not boolControlPointDetected Then
                            ' Without extended inserts, stringBuildingsSQL is rebuilt as a
                            ' single-row statement for each building and executed at once.
                            stringBuildingsSQL = "INSERT INTO Scenery (Host,Theatre,Map,Object_Name,Object_Type,Quantity,X,Y,Orientation) VALUES ('" & strSQLText(modCfg.User(item).TxtHost) & "', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(modMissionAnalyzer.strThisMap) & "', '" & strSQLText(tokensBuildings(0)) & "', '" & strSQLText(tokensBuildings(1)) & "', '" & strSQLText(tokensBuildings(2)) & "', '" & strSQLText(tokensBuildings(3)) & "', '" & strSQLText(tokensBuildings(4)) & "', '" & strSQLText(tokensBuildings(5)) & "')"
                            ExecuteDBCommand(item, stringBuildingsSQL, True)
                        End If
                    End If
                End If
                strLine = modMissionAnalyzer.srMissionMA.ReadLine
            Loop

            ' If no tuples were added, the bare "INSERT ... VALUES " header is never executed.
            ' Otherwise the trailing comma is cut, so three buildings become one statement with
            ' three tuples.
            If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts And intMult > 0 Then
                stringBuildingsSQL = Left(stringBuildingsSQL, Len(stringBuildingsSQL) - 1)
                modDB.ExecuteDBCommand(item, stringBuildingsSQL, True)
            End If
        Catch ex As Exception
            basMess.MessageBox("modScenery.subGetBuildings: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    'load damaged tiles for current mission map
    Public Sub subLoadDamagedTiles(item As Integer)
        Dim X As Integer : Dim DamagedTilesRS As New ADODB.Recordset : Dim strSQL As String : Dim strLocKey As String
        Try

            ' This query uses the mission builder's map name, not the analyzer's, and only loads
            ' tiles with positive damage.
            strSQL = "SELECT * FROM Urban_Damage WHERE Campaign_Sector='" & strSQLText(basMissionBuilder.strThisMissionMap) & "' AND Damage>0;"
            modDB.openDBRecordset(item, DamagedTilesRS, strSQL)
            X = 0
            Do Until DamagedTilesRS.EOF
                'populate hash with x and y tile locations
                Dim tmpSEDamage As New SE_UrbanDamage
                tmpSEDamage.X = DamagedTilesRS.Fields("Tile_X").Value
                tmpSEDamage.Y = DamagedTilesRS.Fields("Tile_Y").Value
                tmpSEDamage.Damage = DamagedTilesRS.Fields("Damage").Value
                strLocKey = tmpSEDamage.X & "|" & tmpSEDamage.Y
                ' Only the first row for a tile is kept. Duplicates, and tiles already loaded by
                ' an earlier call, are not overwritten.
                If Not hashUrbanDamage.ContainsKey(strLocKey) Then hashUrbanDamage(strLocKey) = (tmpSEDamage)
                DamagedTilesRS.MoveNext()
                X = X + 1
            Loop
            DamagedTilesRS.Close()

        Catch ex As Exception
            basMess.MessageBox("modScenery.subLoadDamagedTiles: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    'is the specified tile location in the hash of damaged tiles?
    Private Function isDamagedTileLocation(ByVal intX As Integer, ByVal intY As Integer) As Boolean

        Dim intTileX, intTileY As Integer : Dim strLocKey As String
        Try
            ' The result defaults to False, so an error during the lookup also reports the tile as
            ' undamaged.
            isDamagedTileLocation = False
            'get corresponding x and y location based on the current mission grid coordinates
            intTileX = modUtilities.intTileCoord(intX)
            ' Both coordinates go through modUtilities.intTileCoord, so the key matches the tile
            ' numbers stored by subLoadDamagedTiles.
            intTileY = modUtilities.intTileCoord(intY)

            'look up this location in the collection of urban damage locations
            strLocKey = intTileX & "|" & intTileY
            If hashUrbanDamage.ContainsKey(strLocKey) Then
                Dim tmpSEDamage As SE_UrbanDamage = CType(hashUrbanDamage(strLocKey), SE_UrbanDamage)
                ' A stored damage of zero counts as undamaged.
                If tmpSEDamage.Damage > 0 Then isDamagedTileLocation = True
            End If

        Catch ex As Exception
            basMess.MessageBox("modScenery.isDamagedTileLocation: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Function

    'add buildings for current map from database
    Public Sub subAddBuildings(item As Integer)

        Dim I As Integer : Dim BuildingsRS As New ADODB.Recordset : Dim strMissionBuilding As String : Dim boolDamagedBuilding As Boolean : Dim X As Integer : Dim strSQL As String
        Try

            X = 0
            strSQL = "SELECT * FROM Scenery WHERE Host = '" & strSQLText(modCfg.User(item).TxtHost) & "' AND Theatre = '" & strSQLText(modCfg.User(item).TxtTheatre) & "' AND Map = '" & strSQLText(basMissionBuilder.strThisMissionMap) & "'"
            modDB.openDBRecordset(item, BuildingsRS, strSQL)
            Do Until BuildingsRS.EOF

                ' Building IDs continue from basMissionBuilder.intBuilding and are incremented at
                ' 234, so IDs stay unique across calls; for example, 40 gives "40_bld".
                strMissionBuilding = basMissionBuilder.intBuilding & "_bld"

                boolDamagedBuilding = isDamagedTileLocation(BuildingsRS.Fields("X").Value, BuildingsRS.Fields("Y").Value)

                ' The third field of the output line is written as 0 for a damaged tile and 1
                ' otherwise. The stored Quantity value is not used here.
                If boolDamagedBuilding Then
                    I = 0
                Else
                    I = 1
                End If

                ' Each line has the form "  40_bld <type> 1 <X> <Y> <orientation>", using the same
                ' token order that subGetBuildings parses.
                basMissionBuilder.strMissionBuildings = basMissionBuilder.strMissionBuildings & "  " & strMissionBuilding & " " & BuildingsRS.Fields("Object_Type").Value & " " & I & " " & BuildingsRS.Fields("X").Value & " " & BuildingsRS.Fields("Y").Value & " " & BuildingsRS.Fields("Orientation").Value & vbCrLf


                basMissionBuilder.intBuilding = basMissionBuilder.intBuilding + 1
                BuildingsRS.MoveNext()
                X = X + 1
                ' The main form is repainted every 20 rows (20, 40, ...) so the interface does not
                ' appear frozen during long loads.
                If Int(X / 20) * 20 = X Then frmMain.Refresh()
            Loop
            BuildingsRS.Close()

        Catch ex As Exception
            basMess.MessageBox("modScenery.subAddBuildings: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        Finally
            ' If an exception skipped the Close at 239, the recordset is closed here when its
            ' State shows it is still open.
            If BuildingsRS.State > 0 Then BuildingsRS.Close()
        End Try

    End Sub

    'add any static scenery
    Public Sub subAddSceneryStationaries(item As Integer)
        Dim SceneryStationaryRS As New ADODB.Recordset : Dim strMissionStationaryPrefix As String : Dim strMissionStationaryID As String : Dim strSQL As String
        Try


            strSQL = "SELECT * FROM Scenery_Stationary WHERE Host = '" & strSQLText(modCfg.User(item).TxtHost) & "' AND Theatre = '" & strSQLText(modCfg.User(item).TxtTheatre) & "' AND Map = '" & strSQLText(basMissionBuilder.strThisMissionMap) & "'"
            modDB.openDBRecordset(item, SceneryStationaryRS, strSQL)
            Do Until SceneryStationaryRS.EOF

                ' The counter is raised before use, so IDs start at one above its previous value.
                basMissionBuilder.intStatic = basMissionBuilder.intStatic + 1
                strMissionStationaryID = basMissionBuilder.intStatic & "_Static"
                ' The prefix is the text after the first "$", so Stationary$Tank gives Tank. A
                ' name without "$" is used whole, because InStr returns 0 and Mid then starts at
                ' 1.
                strMissionStationaryPrefix = Mid(SceneryStationaryRS.Fields("Object_Name").Value, InStr(SceneryStationaryRS.Fields("Object_Name").Value, "$") + 1)

                basMissionBuilder.strMissionStationary = basMissionBuilder.strMissionStationary & "  " & strMissionStationaryID & " " & SceneryStationaryRS.Fields("Object_Name").Value & " " & SceneryStationaryRS.Fields("Nation").Value & " " & SceneryStationaryRS.Fields("strX").Value & " " & SceneryStationaryRS.Fields("strY").Value & " " & SceneryStationaryRS.Fields("strOrientation").Value & " " & SceneryStationaryRS.Fields("strAltitude").Value & vbCrLf

                ' Each static is registered as SCENERY_<prefix> with neutral nationality under
                ' this mission's .mis name. A row is inserted on every call without checking for
                ' an existing one.
                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('SCENERY_" & strSQLText(strMissionStationaryPrefix) & "', '" & strMissionStationaryID & "', 'n', '" & strSQLText(modCfg.User(item).TxtTheatre) & "', '" & strSQLText(basMissionBuilder.strThisMissionName) & ".mis')"
                modDB.ExecuteDBCommand(item, strSQL, True)

                SceneryStationaryRS.MoveNext()
            Loop
            SceneryStationaryRS.Close()

        Catch ex As Exception
            basMess.MessageBox("modScenery.subAddSceneryStationaries: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub
End Module
