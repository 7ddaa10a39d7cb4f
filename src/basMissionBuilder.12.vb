' Adds tile damage entries to the shared mission string strMissionHouse, one entry per map tile.
' Each routine builds tile codes by pairing, row by row, an east-west code query with a
' north-south code query that share the same filter and ordering. It skips tiles already listed in
' strMissionHouse, looks up the tile's destruction variants, and picks one from a 0 to 100 value.
' The industrial routine derives that value from time since destruction, may place wreckage
' objects, then calls subWriteUnitNameMapping. Whichever routine runs first claims a shared tile,
' because the other one skips it.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    Private Sub subGenerateIndustrialInfrastructureDamage(ByVal item As Integer)

        Dim strSQL, strSQL1, strSQL2, strSQL4, strResult As String
        Dim UIAResults, UIAXResults, UIAYResults, InfResults As New ADODB.Recordset
        Dim dtDestructionDate As Date
        Dim lngRepairTime As Integer
        Dim dblRandomRepairNumber As Double
        Dim lngHealthResult As Integer
        Dim strTileCode As String

        Try

            ' Seeds Rnd, which is used for the wreckage roll further down.
            Randomize()
            'note - the Urban_Damage tab in the ini file determines how much infrastructure damage is shown

            strSQL1 = "SELECT DISTINCT Industrial_Installations.Location, Industrial_Installations.IA_X, Industrial_Installations.IA_Y, Tile_Codes.Tile_X_CD AS TC, Event_Date FROM Industrial_Installations, Tile_Codes WHERE Industrial_Installations.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND Industrial_Installations.Status = 'Destroyed' AND Tile_Codes.Grid_Reference = 200*INT(Industrial_Installations.IA_X/200.0) ORDER BY Industrial_Installations.Location, Industrial_Installations.IA_X, Industrial_Installations.IA_Y, Event_Date;"
            ' Both queries use the same WHERE and ORDER BY so that the nth row of each describes
            ' the same installation. Grid_Reference is matched to the coordinate rounded down to a
            ' multiple of 200, so an IA_X of 1450 joins reference 1400.
            strSQL2 = "SELECT DISTINCT Industrial_Installations.Location, Industrial_Installations.IA_X, Industrial_Installations.IA_Y, Tile_Codes.Tile_Y_CD AS TC, Event_Date FROM Industrial_Installations, Tile_Codes WHERE Industrial_Installations.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND Industrial_Installations.Status = 'Destroyed' AND Tile_Codes.Grid_Reference = 200*INT(Industrial_Installations.IA_Y/200.0) ORDER BY Industrial_Installations.Location, Industrial_Installations.IA_X, Industrial_Installations.IA_Y, Event_Date;"
            ' Replace is case-sensitive here, so only the uppercase INT function name becomes
            ' FLOOR for MySQL.
            If User(item).DatabaseProvider = "mysql" Then strSQL1 = Replace(strSQL1, "INT", "FLOOR") : strSQL2 = Replace(strSQL2, "INT", "FLOOR")

            'create a recordset of the industrial places in the map, using the IA_X (easting) value and convert it to the east-west locaton codes
            'By combining the East-West recordset with a North-South recordset joined on the IIDB's grid reference field, Tile codes are built

            openDBRecordset(item, UIAXResults, strSQL1)
            openDBRecordset(item, UIAYResults, strSQL2)

            ' Rows are consumed in pairs, so the loop ends when the shorter recordset runs out.
            Do Until UIAXResults.EOF Or UIAYResults.EOF
                ' The tile code is the east-west code followed by the north-south code.
                strTileCode = UIAXResults.Fields("TC").Value & UIAYResults.Fields("TC").Value
                ' The two leading spaces and one trailing space match the entry format appended
                ' below, so a tile written earlier by either routine is not added a second time.
                If InStr(strMissionHouse, "  " & strTileCode & " ") <= 0 Then      'if map tile does not exist in mission house, then proceed.....

                    If CS_Auto_Industrial_Repair = 1 Then                            'repair attributes
                        dtDestructionDate = SN2DT(UIAXResults.Fields("Event_Date").Value)
                        ' For example, a destruction 30 hours before the mission with
                        ' CS_Mission_Length 2 gives 28.
                        lngRepairTime = DateDiff(Microsoft.VisualBasic.DateInterval.Hour, dtDestructionDate, dtThisMissionDateTime) - CS_Mission_Length  'remaining repair time for full repair
                        ' Continuing the example with CS_Industrial_Repair_Time 100, this gives
                        ' 100 - 28 = 72. Elapsed time beyond the repair time is clamped to 0. A
                        ' negative lngRepairTime gives a value above 100, which falls to Case
                        ' Else.
                        lngHealthResult = Math.Max(0, 100 - CInt(100.0 * lngRepairTime / CS_Industrial_Repair_Time))    'health repair status  of UIA
                    Else
                        lngHealthResult = 100                                       'health status of UIA
                    End If

                    If User(item).DatabaseProvider = "mysql" Then
                        ' BINARY makes the tile and variant matches case-sensitive in MySQL.
                        strSQL = "SELECT * FROM Tile_Map_Codes, Tile_Urban_Dest WHERE Tile_Map_Codes.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND BINARY Tile_Map_Codes.Tile = '" & Replace(strTileCode, "'", "''") & "' AND BINARY Tile_Map_Codes.Max_Destruction = Tile_Urban_Dest.Max_Dest;"
                    Else
                        ' StrComp with compare mode 0 gives the same case-sensitive match for the
                        ' other provider.
                        strSQL = "SELECT * FROM Tile_Map_Codes, Tile_Urban_Dest WHERE Tile_Map_Codes.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND StrComp(Tile_Map_Codes.Tile, '" & Replace(strTileCode, "'", "''") & "',0)=0 AND StrComp(Tile_Map_Codes.Max_Destruction, Tile_Urban_Dest.Max_Dest,0)=0;"
                    End If

                    openDBRecordset(item, InfResults, strSQL)
                    ' If the tile has no variant row, nothing is appended, but the recordset is
                    ' still closed at the label.
                    If InfResults.EOF Then GoTo NexttileCode

                    ' The first matching Case wins, so 35 selects Dest_35 and 50 selects Dest_50.
                    ' Any value outside 0 to 100 uses Max_Dest.
                    Select Case lngHealthResult
                        Case 0 To 20
                            strResult = InfResults.Fields("Dest_20").Value
                        Case 21 To 35
                            strResult = InfResults.Fields("Dest_35").Value
                        Case 35 To 50
                            strResult = InfResults.Fields("Dest_50").Value
                        Case 50 To 65
                            strResult = InfResults.Fields("Dest_65").Value
                        Case 65 To 80
                            strResult = InfResults.Fields("Dest_80").Value
                        Case 80 To 100
                            strResult = InfResults.Fields("Max_Dest").Value
                        Case Else
                            strResult = InfResults.Fields("Max_Dest").Value
                    End Select

                    ' Each entry is written as two spaces, the tile code, a space, the chosen
                    ' variant, and a line break.
                    strSQL4 = "  " & strTileCode & " " & strResult & vbCrLf
                    strMissionHouse = strMissionHouse & strSQL4

NexttileCode:
                    InfResults.Close()

                End If

                ' Both recordsets advance together to keep the row pairing aligned, including for
                ' skipped tiles.
                UIAXResults.MoveNext()
                UIAYResults.MoveNext()
            Loop

            UIAXResults.Close()
            UIAYResults.Close()

            ' Only installations whose Event_Date equals the last mission start are considered for
            ' wreckage.
            If CS_Burning_Wreckage_Infrastructure = 1 Then
                strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND Event_Date = '" & DT2SN(dtLastMissionStart) & "' AND Status = 'Destroyed'"
                openDBRecordset(item, UIAResults, strSQL)
                Do Until UIAResults.EOF
                    ' Rnd returns a value in [0,1). With CS_Mission_Length 2 the roll spans 0 to
                    ' 200, so a CS_Wreckage_Rate of 50 places wreckage about a quarter of the
                    ' time. Longer missions make placement less likely.
                    dblRandomRepairNumber = 100.0 * Rnd() * CS_Mission_Length
                    If dblRandomRepairNumber <= CS_Wreckage_Rate Then
                        ' The object name is DESTROYED followed by the uppercased installation
                        ' type with underscores removed, so oil_tank becomes DESTROYEDOILTANK. The
                        ' installation's own coordinates are used, with zeros for the last three
                        ' arguments.
                        Call subPlaceInfObject(item, "DESTROYED" & Replace(UCase(UIAResults.Fields("Installation_Type").Value), "_", ""), "INDUSTRIAL", UIAResults.Fields("IA_X").Value, UIAResults.Fields("IA_Y").Value, UIAResults.Fields("IA_Z").Value, 0, 0, 0)
                    End If
                    UIAResults.MoveNext()
                Loop
                UIAResults.Close()
            End If

            ' Runs after any wreckage has been placed.
            Call subWriteUnitNameMapping(item)

        Catch ex As Exception
            ' An error aborts the routine. Entries appended so far stay in strMissionHouse, and
            ' open recordsets are left as they are.
            MessageBox("basMissionBuilder.subGenerateIndustrialInfrastructureDamage: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

    '---------------------------------------- Urban Damage

    Private Sub subGenerateUrbanDamage(ByVal item As Integer)

        ' Holds the damage value of the current Urban_Damage row, read from the east-west query.
        Dim intTileDamage As Integer
        Dim rsCoords As New ADODB.Recordset
        Dim rsTileX As New ADODB.Recordset
        Dim rsTileY As New ADODB.Recordset
        Dim RsUrban As New ADODB.Recordset
        Dim strSQL1, strSQL0, strSQL, strResult As String
        Dim strSQL5 As String
        Dim strTileCode As String
        Dim rsTileDamage As New ADODB.Recordset

        Try
            'note - the Urban_Damage tab in the ini file determines how much infrastructure damage is shown

            'Create a recordset from those tiles where urban damage exists
            strSQL = "SELECT Tile_Codes.Tile_X_CD AS TC, Urban_Damage.Damage AS TileDamage" & _
                    " FROM Urban_Damage, Tile_Codes WHERE Urban_Damage.Campaign_Sector = '" & Replace(strThisMissionMap, "'", "''") & "'" & _
                    " AND INT(Tile_Codes.Grid_Reference) = INT(Urban_Damage.Tile_X)" & _
                    " AND Urban_Damage.Damage > 0" & _
                    " ORDER BY Urban_Damage.Tile_X,Urban_Damage.Tile_Y;"

            ' Unlike the east-west query, this query returns only the code. It shares that query's
            ' filter and ordering, so its rows line up with it one for one.
            strSQL0 = "SELECT Tile_Codes.Tile_Y_CD AS TC" & _
                    " FROM Urban_Damage, Tile_Codes WHERE Urban_Damage.Campaign_Sector = '" & Replace(strThisMissionMap, "'", "''") & "'" & _
                    " AND INT(Tile_Codes.Grid_Reference) = INT(Urban_Damage.Tile_Y)" & _
                    " AND Urban_Damage.Damage > 0" & _
                    " ORDER BY Urban_Damage.Tile_X,Urban_Damage.Tile_Y;"
            ' Swaps INT for FLOOR in both queries, for the same reason as in the industrial
            ' routine.
            If User(item).DatabaseProvider = "mysql" Then
                strSQL = Replace(strSQL, "INT", "FLOOR")
                strSQL0 = Replace(strSQL0, "INT", "FLOOR")
            End If

            'Map East-West Coords from here
            openDBRecordset(item, rsTileX, strSQL)
            openDBRecordset(item, rsTileY, strSQL0)

            ' The loop stops at the end of the shorter recordset.
            Do Until rsTileX.EOF Or rsTileY.EOF
                strTileCode = rsTileX.Fields("TC").Value & rsTileY.Fields("TC").Value
                ' The damage value comes only from the east-west row of the pair.
                intTileDamage = CInt(rsTileX.Fields("TileDamage").Value)

                ' Skips tiles already listed, including tiles added by the industrial routine if
                ' it ran first.
                If InStr(strMissionHouse, "  " & strTileCode & " ") <= 0 Then

                    If User(item).DatabaseProvider = "mysql" Then
                        ' Case-sensitive tile and variant match for MySQL.
                        strSQL1 = "SELECT * FROM Tile_Map_Codes, Tile_Urban_Dest WHERE Tile_Map_Codes.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND BINARY Tile_Map_Codes.Tile = '" & Replace(strTileCode, "'", "''") & "' AND BINARY Tile_Map_Codes.Max_Destruction = Tile_Urban_Dest.Max_Dest;"
                    Else
                        ' Case-sensitive match for the other provider, using StrComp binary mode.
                        strSQL1 = "SELECT * FROM Tile_Map_Codes, Tile_Urban_Dest WHERE Tile_Map_Codes.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND StrComp(Tile_Map_Codes.Tile, '" & Replace(strTileCode, "'", "''") & "',0)=0 AND StrComp(Tile_Map_Codes.Max_Destruction, Tile_Urban_Dest.Max_Dest,0)=0;"
                    End If

                    ' Looks up the destruction variants for this map and tile.
                    openDBRecordset(item, rsTileDamage, strSQL1)
                    If rsTileDamage.EOF Then GoTo NextBossTile_pick3

                    ' Uses the same bands as the industrial routine, applied here to the stored
                    ' damage value. For example, 40 selects Dest_50, and a value above 100 uses
                    ' Max_Dest.
                    Select Case intTileDamage
                        Case 0 To 20
                            strResult = rsTileDamage.Fields("Dest_20").Value
                        Case 21 To 35
                            strResult = rsTileDamage.Fields("Dest_35").Value
                        Case 35 To 50
                            strResult = rsTileDamage.Fields("Dest_50").Value
                        Case 50 To 65
                            strResult = rsTileDamage.Fields("Dest_65").Value
                        Case 65 To 80
                            strResult = rsTileDamage.Fields("Dest_80").Value
                        Case 80 To 100
                            strResult = rsTileDamage.Fields("Max_Dest").Value
                        Case Else
                            strResult = rsTileDamage.Fields("Max_Dest").Value
                    End Select

                    ' Uses the same entry format that the duplicate check searches for.
                    strSQL5 = "  " & strTileCode & " " & strResult & vbCrLf
                    strMissionHouse = strMissionHouse & strSQL5

NextBossTile_pick3:
                    ' Reached both after appending and when no variant row exists.
                    rsTileDamage.Close()

                End If

                ' Both recordsets advance together so the X and Y codes stay paired.
                rsTileX.MoveNext()
                rsTileY.MoveNext()
            Loop

            rsTileX.Close()
            rsTileY.Close()

        Catch ex As Exception
            ' An error stops the routine. Entries already appended are kept.
            MessageBox("basMissionBuilder.subGenerateUrbanDamage: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Sub

End Module
