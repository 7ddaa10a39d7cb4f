' Converts tile coordinates into map tile codes and checks them against the database, and rebuilds
' infrastructure state for the next mission from the results of the last one. Successful
' reconnaissance photos from the last mission raise the Recon value of enemy-held, undestroyed
' industrial installations on the current map, and campaign notices are posted when a threshold
' event reports an affiliation. Bridge destruction is read from the Bridges table or from the
' timing of the last mission's ActionData events. Damaged bridges are appended to a shared mission
' text with a library mask chosen by damage level. Every routine reports errors in a message box
' and returns instead of raising.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module basMissionBuilder
    Function strCoordsToTileCode(ByVal intTileX As Integer, ByVal intTileY As Integer) As String
        Dim intCounter As Integer
        Dim strTileX As String, strTileY As String
        On Error GoTo ErrorHandler
        
        strTileX = "invalid"
        strTileY = "invalid"
        strCoordsToTileCode = "invalid"
        intCounter = 0
        ' arrTileCodes is scanned along its second dimension: row 0 holds a coordinate value, row
        ' 1 the X code for it and row 2 the Y code, so for X=3 and Y=5 the X part comes from the
        ' column whose row 0 is 3 and the Y part from the column whose row 0 is 5.
        While intCounter <= arrTileCodes.GetUpperBound(1)
            ' DBNull entries are skipped so the "invalid" placeholder survives; if several columns
            ' match, the last one scanned wins.
            If (arrTileCodes(0, intCounter) = intTileX) And (arrTileCodes(1, intCounter) IsNot DBNull.Value) Then
                strTileX = arrTileCodes(1, intCounter)
            End If
            If (arrTileCodes(0, intCounter) = intTileY) And (arrTileCodes(2, intCounter) IsNot DBNull.Value) Then
                strTileY = arrTileCodes(2, intCounter)
            End If
            intCounter = intCounter + 1
        End While
        ' Both halves must be found; otherwise the caller receives "invalid", which isValidTile
        ' treats as an invalid tile without querying.
        If (strTileX <> "invalid") And (strTileY <> "invalid") Then
            strCoordsToTileCode = strTileX & strTileY
        End If
        
ExitHandler:
        Exit Function
        
ErrorHandler:
        MessageBox("basMissionBuilder.strCoordsToTileCode: " & CStr(Err.Number) & " " & Err.Description, vbCritical + vbOKOnly)
        Resume ExitHandler
    End Function
    Function isValidTile(ByVal item As Integer, ByVal strTileCode As String, ByVal strMap As String) As Boolean
        Dim rsLocal As Recordset
        Dim strSQL As String
        On Error GoTo ErrorHandler

        rsLocal = New Recordset 'This is necessary!

        ' The "invalid" result of strCoordsToTileCode is rejected here without touching the
        ' database.
        If strTileCode = "invalid" Then
            isValidTile = False
            Exit Function
        End If

        strSQL = "SELECT * FROM Tile_Map_Codes WHERE Map = '" & strSQLquote(strMap) & "' AND Tile = '" & strSQLquote(strTileCode) & "';"
        openDBRecordset(item, rsLocal, strSQL)
        ' Any matching row in Tile_Map_Codes for this map makes the tile valid; on error the
        ' function returns the Boolean default, False.
        If rsLocal.EOF Then
            isValidTile = False
        Else
            isValidTile = True
        End If

        rsLocal.Close()
        
ExitHandler:
        Exit Function
        
ErrorHandler:
        MessageBox("basMissionBuilder.isValidTile: " & CStr(Err.Number) & " " & Err.Description, vbCritical + vbOKOnly)
        Resume ExitHandler
    End Function

    Private Sub subUpdateIndustrialInfrastructureRecon(ByVal item As Integer)
        Dim strSQL As String, rsLastMissionRecon As Recordset, rsIndustries As Recordset, rsTempIndustries As Recordset, strUnitID As String, strPilotCivilianName As String, strMsg As String, dblDistance As Double, _
        intIARecon As Integer, intIsFL As Integer, intIncrement As Integer, strReconSuccess As String, strGameTime As String, strPilotName As String, strSS As String, intSSLength As Integer, strMsg2 As String
        On Error GoTo ErrorHandler
        
        rsLastMissionRecon = New Recordset
        rsIndustries = New Recordset
        rsTempIndustries = New Recordset

        strSQL = "SELECT * FROM Mission_Recon WHERE Recon_Success = 1 AND Mission_Name = '" & strSQLquote(strLastMissionName) & "'"
        openDBRecordset(item, rsLastMissionRecon, strSQL)
        ' With dynamic reconnaissance off, the recon recordset is only opened and closed and no
        ' installation changes.
        If CS_Dynamic_Reconnaissance = 1 Then
            strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Controlled <> 'n' AND Status <> 'Destroyed'"
            openDBRecordset(item, rsIndustries, strSQL)
            While Not rsIndustries.EOF
                'Initialize the variables dependent on the command so they do not repeat.
                intIARecon = rsIndustries.Fields("Recon").Value
                ' The recon recordset is rewound for each installation; the RecordCount check
                ' avoids MoveFirst on an empty set.
                If rsLastMissionRecon.RecordCount > 0 Then rsLastMissionRecon.MoveFirst()
                While Not rsLastMissionRecon.EOF
                    ' Reset per photo so the threshold check sees a zero increment for photos that
                    ' are out of range or of the controlling side.
                    intIncrement = 0
                    intIsFL = rsLastMissionRecon.Fields("Human_Flight").Value
                    dblDistance = dblGetDistance(rsLastMissionRecon.Fields("Recon_X").Value, rsLastMissionRecon.Fields("Recon_Y").Value, rsIndustries.Fields("IA_X").Value, rsIndustries.Fields("IA_Y").Value)
                    ' A photo counts only within dblMaxReconRadius and only when its nationality
                    ' differs from the controlling side, compared case-insensitively.
                    If dblDistance <= dblMaxReconRadius And UCase(rsLastMissionRecon.Fields("Nationality").Value) <> UCase(rsIndustries.Fields("Controlled").Value) Then
                        intIncrement = getReconIncrementFromAir(dblDistance, rsLastMissionRecon.Fields("Recon_Alt").Value)
                        intIARecon = intIARecon + intIncrement
                    End If
                    ' The threshold test gets the value before this photo plus this photo's
                    ' increment, so a notice is tied to the photo that crossed the threshold.
                    strReconSuccess = strReconThresholdEvent(intIARecon - intIncrement, intIncrement)
                    If strReconSuccess = RECONAFFILIATION Then
                        If rsIndustries.Fields("Installation_Type").Value = "Fuel" Then
                            strSS = "storage data"
                        Else
                            strSS = "production data"
                        End If
                        If intIsFL = 1 Then
                            ' The pilot is looked up by the recon unit name with "0" appended; an
                            ' "AI" result is reported as a plain flight.
                            strPilotName = strGetPilotByAircraft(rsLastMissionRecon.Fields("Recon_Unit").Value & "0")
                            If strPilotName = "AI" Then
                                strPilotCivilianName = " flight "
                            Else
                                strPilotCivilianName = " pilot " & strPilotName & " of "
                            End If
                        Else
                            strPilotCivilianName = " flight "
                        End If
                        ' The notice is filed under the mission start time, while the message text
                        ' shows the photo time, the mission start plus Recon_ETA seconds.
                        strGameTime = DT2SN(dtLastMissionStart)
                        strMsg = Format(DateAdd(DateInterval.Second, rsLastMissionRecon.Fields("Recon_ETA").Value, dtLastMissionStart), "dd MMM yyyy HH:mm:ss")
                        strMsg2 = "Photo at " & strMsg & " :: " & strAlignment(rsLastMissionRecon.Fields("Nationality").Value) & strPilotCivilianName & Affiliation(item, rsLastMissionRecon.Fields("Recon_Unit").Value, "P", rsLastMissionRecon.Fields("Nationality").Value) & " gained " & strSS & " on installation " & Replace(strSQLquote(rsIndustries.Fields("Location").Value), "_", " ") & "."
                        ' The notice text is cut to its first 254 characters.
                        subTrackCampaignNotice(item, strThisMissionMap, strGameTime, rsLastMissionRecon.Fields("Nationality").Value, Left(strMsg2, 254))
                    End If
                    rsLastMissionRecon.MoveNext()
                End While
                ' Clamped to 0–100; for example a stored 90 plus increments of 8 and 7 gives 105,
                ' saved as 100.
                intIARecon = Math.Max(Math.Min(100, intIARecon), 0)
                ' The database is written only when the clamped value differs from the stored one.
                If intIARecon <> rsIndustries.Fields("Recon").Value Then
                    strSQL = "UPDATE Industrial_Installations SET Recon = " & intIARecon & " WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Location = '" & strSQLquote(rsIndustries.Fields("Location").Value) & "'"
                    ExecuteDBCommand(item, strSQL, True)
                End If
                rsIndustries.MoveNext()
                frmMain.Refresh()
            End While
            rsIndustries.Close()
        End If
        rsLastMissionRecon.Close()
        Exit Sub
ErrorHandler:
        MessageBox("basMissionBuilder.subUpdateIndustrialInfrastructureRecon: " & CStr(Err.Number) & " " & Err.Description, vbCritical + vbOKOnly)
        Exit Sub
    End Sub
    ''' <summary>
    ''' The return type is undeclared, so the result is an Object holding a Boolean.
    ''' </summary>
    Private Function isBridgeDestroyed(ByVal item As Integer, ByVal intBridge As Integer, ByVal intMissionTime As Integer)
        Dim strSQL As String, rsActionData As Recordset, rsLocal As Recordset, intBridgeObjectStatus As Integer, intBridgeDestroyed As Integer, intCurrentMissionTime As Integer, arrTokens() As String, _
        intShift As Integer, intShiftH As Integer, intDestroyedMissionTime As Integer, intDestroyedH As Integer, dtShiftDate As Date

        isBridgeDestroyed = False
        On Error GoTo ErrorHandler
        rsActionData = New Recordset
        rsLocal = New Recordset

        ' These bridge numbers are never checked and always report not destroyed.
        If intBridge = -99 Or intBridge = -21 Or intBridge = -121 Then Exit Function

        strSQL = "SELECT * FROM Bridges WHERE Map = '" + strSQLquote(strThisMissionMap) + "' AND Obj_Name = " & intBridge & ""
        openDBRecordset(item, rsLocal, strSQL)
        ' A positive Obj_State in Bridges means the bridge is already damaged, so ActionData is
        ' not consulted.
        If rsLocal.Fields("Obj_State").Value > 0 Then
            isBridgeDestroyed = True
        End If
        rsLocal.Close()
        If isBridgeDestroyed = False Then
            ' Only the first row by EventTime is used: the bridge's earliest recorded event in the
            ' last mission.
            strSQL = "SELECT * FROM ActionData WHERE Mission = '" + strSQLquote(strLastMissionName) + "' AND Obj1 = 'Bridge" & intBridge & "' ORDER BY EventTime"
            openDBRecordset(item, rsActionData, strSQL)
            If Not rsActionData.EOF Then
                ' Despite its name, intDestroyedMissionTime holds the mission start as seconds
                ' since midnight, and intDestroyedH holds the start hour.
                arrTokens = Split(Format(dtLastMissionStart, "H:mm:ss"), ":")
                intDestroyedMissionTime = 3600 * CInt(arrTokens(0)) + 60 * CInt(arrTokens(1)) + CInt(arrTokens(2))
                intDestroyedH = CInt(arrTokens(0))
                arrTokens = Split(rsActionData.Fields("EventTime").Value, ":")
                intCurrentMissionTime = 3600 * CInt(arrTokens(0)) + 60 * CInt(arrTokens(1)) + CInt(arrTokens(2))
                intShiftH = CInt(arrTokens(0))
                ' An event hour earlier than the start hour means the event came after midnight;
                ' for example a 23:30:00 start is 84600, and a 00:10:00 event becomes 600 + 86400
                ' = 87000, giving a shift of 2400 seconds.
                If intShiftH < intDestroyedH Then intCurrentMissionTime = intCurrentMissionTime + 86400 '##1.10
                intShift = intCurrentMissionTime - intDestroyedMissionTime
                ' The bridge counts as destroyed when its event falls within intMissionTime
                ' seconds of the mission start.
                If intShift <= intMissionTime Then
                    isBridgeDestroyed = True
                End If
            End If
            rsActionData.Close()
        End If
        Exit Function
ErrorHandler:
        MessageBox("basMissionBuilder.isBridgeDestroyed: " & CStr(Err.Number) & " " & Err.Description & " :: " & strSQL, vbCritical + vbOKOnly)
        Exit Function
    End Function

    Private Sub subGenerateInfrastructure(ByVal item As Integer)
        Dim rsStuff As Recordset
        On Error GoTo ErrorHandler
        rsStuff = New Recordset

        ' Bridge, industrial and urban damage are generated before any targets are placed.
        subGenerateBridgeDamage(item)

        subGenerateIndustrialInfrastructureDamage(item)

        subGenerateUrbanDamage(item)

        ' CS_All_Targets_Live selects between the all-targets generator and the normal one.
        If CS_All_Targets_Live = 0 Then
            subGenerateInfrastructureTargets(item)
        Else
            subGenerateAllInfrastructureTargets(item)
        End If
        Exit Sub
ErrorHandler:
        MessageBox("basMissionBuilder.subGenerateInfrastructure: " & CStr(Err.Number) & " " & Err.Description, vbCritical + vbOKOnly)
        Exit Sub
    End Sub
    Private Sub subGenerateBridgeDamage(ByVal item As Integer)
        Dim strSQL As String, rsBridges As Recordset, rsLocal As Recordset, strLibraryMask As String

        On Error GoTo ErrorHandler
        rsBridges = New Recordset
        rsLocal = New Recordset

        ' Only damaged bridges are read, joined to Bridge_Destruction by bridge length so each row
        ' carries the mask columns for its length.
        strSQL = "SELECT * FROM Bridges, Bridge_Destruction WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Bridges.Obj_State > 0 AND Bridges.Length = Bridge_Destruction.Bridge_Length" 'Map stuff added 101123
        openDBRecordset(item, rsBridges, strSQL)
        While Not rsBridges.EOF
            ' The mask comes from the column named for the upper bound of the damage band; for
            ' example Obj_State 30 falls in 26–40 and reads column "40".
            Select Case rsBridges.Fields("Obj_State").Value
                Case 1 To 25 : strLibraryMask = rsBridges.Fields("25").Value
                Case 26 To 40 : strLibraryMask = rsBridges.Fields("40").Value
                Case 41 To 55 : strLibraryMask = rsBridges.Fields("55").Value
                Case 56 To 70 : strLibraryMask = rsBridges.Fields("70").Value
                Case 71 To 85 : strLibraryMask = rsBridges.Fields("85").Value
                Case 86 To 100 : strLibraryMask = rsBridges.Fields("100").Value
            End Select
            ' Each damaged bridge adds one indented line to the module-level strMissionBridge: the
            ' damage name followed by the chosen mask.
            strMissionBridge = strMissionBridge & "  " & rsBridges.Fields("Damage_Name").Value & " " & strLibraryMask & vbNewLine
            rsBridges.MoveNext()
        End While
        rsBridges.Close()
        ' Wreckage is placed only when burning infrastructure wreckage is enabled and
        ' CS_Bridge_Repair_Time is greater than 1.
        If CS_Burning_Wreckage_Infrastructure = 1 And CS_Bridge_Repair_Time > 1 Then
            strSQL = "SELECT * FROM ActionData WHERE ((Mission = '" + strSQLquote(strLastMissionName) + "')) AND ((Obj1 LIKE 'Bridge%'))"
            openDBRecordset(item, rsLocal, strSQL)
            While Not rsLocal.EOF
                ' One destroyed-bridge object is placed at the X/Y position of each bridge event
                ' from the last mission, with heading "360.00".
                subPlaceInfObject(item, "DESTROYEDBRIDGE", "BRIDGE", rsLocal.Fields("X_Axis").Value, rsLocal.Fields("Y_Axis").Value, "360.00", 0, 0, 0)
                rsLocal.MoveNext()
            End While
            rsLocal.Close()
        End If
        Exit Sub
ErrorHandler:
        MessageBox("basMissionBuilder.subGenerateBridgeDamage: " & CStr(Err.Number) & " " & Err.Description, vbCritical + vbOKOnly)
        Exit Sub
    End Sub
End Module
