' Builds the mission-file entries for a seat that only the host may fly. It writes a one-plane
' flight to the wing text, and that flight's class, fuel, weapons and route to the wing list. It
' places a static runway object at the host point, records the runway's name in the database's
' unit name mapping, and adds a seat description to the Axis or Allied briefing text. All output
' is appended to module-level strings shared with the rest of the mission builder.
Imports ADODB
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module basMissionBuilder


    'Holders of mission text

#Region "Airplane Definitions"

    ''' <summary>
    ''' The item argument selects the user configuration that supplies the theatre name, and it is
    ''' also passed to the database call.
    ''' </summary>
    Private Sub subMakeHostSeat(ByVal item As Integer)

        Dim strTemp As String
        Dim strStatic As String

        strTemp = ""

        ' The flight name comes from the host alignment and is used both as the wing entry and as
        ' the section header below, so the two always match.
        strTemp = "  " & frmMain.FlightFromAlignment(CS_Host_Alignment) & vbNewLine
        strMissionWing = strMissionWing & strTemp
        strTemp = "[" & frmMain.FlightFromAlignment(CS_Host_Alignment) & "]" & vbNewLine
        strMissionWingList = strMissionWingList & strTemp
        strTemp = "  Planes 1" & vbNewLine
        strMissionWingList = strMissionWingList & strTemp
        strTemp = "  Skill 0" & vbNewLine
        strMissionWingList = strMissionWingList & strTemp

        ' Safety feature
        If CS_HSFX_Mod = 0 And (CS_Host_Aircraft = "RadarControlChainHome" Or CS_Host_Aircraft = "RadarControlChainHome_Late") Then
            ' The warning does not stop the build. Without the HSFX mod, a radar aircraft still
            ' gets ordinary fuel, ordinary waypoints and a runway reference.
            basMess.MessageBox("Host Seat Error: Radar Control selected but HSFX Mod disabled!!!", vbCritical)
        End If

        ' The radar skin, full fuel and special route all need HSFX on, radar on and one of the
        ' two radar aircraft. If any of these fails, the flight is written like an ordinary one.
        If ((CS_HSFX_Mod = 1) And (CS_Radar = 1) And ((CS_Host_Aircraft = "RadarControlChainHome") Or (CS_Host_Aircraft = "RadarControlChainHome_Late"))) Then
            strTemp = "  skin0 radar.bmp" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
        End If
        strTemp = "  Class air." & CS_Host_Aircraft & vbNewLine
        strMissionWingList = strMissionWingList & strTemp

        ' RCC special fuel
        If ((CS_HSFX_Mod = 1) And (CS_Radar = 1) And ((CS_Host_Aircraft = "RadarControlChainHome") Or (CS_Host_Aircraft = "RadarControlChainHome_Late"))) Then
            strTemp = "  Fuel 100" & vbNewLine
        Else
            strTemp = "  Fuel 0" & vbNewLine
        End If
        strMissionWingList = strMissionWingList & strTemp

        ' RCC weapons
        If ((CS_HSFX_Mod = 1) And ((CS_Host_Aircraft = "RadarControlChainHome") Or (CS_Host_Aircraft = "RadarControlChainHome_Late"))) Then
            ' Both branches write the same line, so every host seat carries no weapons.
            strTemp = "  weapons none" & vbNewLine
        Else
            strTemp = "  weapons none" & vbNewLine
        End If
        strMissionWingList = strMissionWingList & strTemp

        strTemp = "[" & frmMain.FlightFromAlignment(CS_Host_Alignment) & "_Way]" & vbNewLine
        strMissionWingList = strMissionWingList & strTemp


        ' RCC special waypoints
        If ((CS_HSFX_Mod = 1) And (CS_Radar = 1) And ((CS_Host_Aircraft = "RadarControlChainHome") Or (CS_Host_Aircraft = "RadarControlChainHome_Late"))) Then
            ' The radar route has no runway reference. It climbs to 2500 at a point 10000 east,
            ' then makes four legs at 5500 between the point 500000 east and the host point.
            strTemp = "  TAKEOFF " & strPad(CS_Host_X) & " " & strPad(CS_Host_Y) & " 0 0 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X + 10000) & " " & strPad(CS_Host_Y) & " 2500.00 250.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X + 500000) & " " & strPad(CS_Host_Y) & " 5500.00 350.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X) & " " & strPad(CS_Host_Y) & " 5500.00 350.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X + 500000) & " " & strPad(CS_Host_Y) & " 5500.00 350.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X) & " " & strPad(CS_Host_Y) & " 5500.00 350.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
        Else
            ' An ordinary host takes off with the HOSTRUNWAY reference and has one climb-out
            ' waypoint 10000 east.
            strTemp = "  TAKEOFF " & strPad(CS_Host_X) & " " & strPad(CS_Host_Y) & " 0 0 " & HOSTRUNWAY & " &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
            strTemp = "  NORMFLY " & strPad(CS_Host_X + 10000) & " " & strPad(CS_Host_Y) & " 2500.00 250.00 &1" & vbNewLine
            strMissionWingList = strMissionWingList & strTemp
        End If

        ' The counter is used first and then incremented. For example, a value of 3 gives
        ' "3_Static", and the next static object gets 4.
        strStatic = intStatic & "_Static"

        ' The steel runway is placed 480 east of the host point.
        strTemp = "  " & strStatic & " ships.Ship$RwySteelLow" & " 0" & " " & strPad(CS_Host_X + 480) & " " & strPad(CS_Host_Y) & " 360.00 0.0 0 2 1.0" & vbNewLine
        strMissionStationary = strMissionStationary & strTemp
        intStatic = intStatic + 1

        ' When HOSTRUNWAY is already a key, the alignment stored first is kept.
        If hashTarget.ContainsKey(HOSTRUNWAY) = False Then
            hashTarget(HOSTRUNWAY) = CS_Host_Alignment
        End If

        Dim DBCommand As String
        ' Single quotes are doubled so that the names stay valid SQL literals. Nationality is
        ' always 'n', and ".mis" is appended to the mission name.
        DBCommand = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(CStr(HOSTRUNWAY), "'", "''") & "', '" & strStatic & "', 'n', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"
        modDB.ExecuteDBCommand(item, DBCommand, True)

        strTemp = "Host Seat Only: (" & frmMain.VerboseAircraftFromHost(CS_Host_Aircraft) & ")\nOnly the mission host can occupy this seat! All active pilots must choose other seats.\n\n"
        ' Only "AXIS", in any case, goes to the blue text; any other alignment goes to red. The \n
        ' sequences here are literal text, not VB line breaks.
        If UCase(CS_Host_Alignment) = "AXIS" Then
            strPropertiesBlue = strPropertiesBlue & strTemp
        Else
            strPropertiesRed = strPropertiesRed & strTemp
        End If

    End Sub

#End Region

End Module
