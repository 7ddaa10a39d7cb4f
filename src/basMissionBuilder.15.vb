' Builds placement entries for mission objects and appends them to shared text buffers. The
' objects include lights, fires and smoke, barrage balloons, flags, windsocks, houses and ships.
' Each object type, combined with random draws, isDaylight and intVisibility, decides what to
' place, or whether to place anything. Stationary entries go to strMissionStationary and are named
' from intStatic. Building entries go to strMissionBuildings and are named from intBuilding; each
' counter is advanced only after its name is used. Every placed entry is also recorded in
' Unit_Name_Mapping. Destroyed-type objects call subPlaceDestroyedDummy, and flags call
' subPlaceInfObject again to add sandbags.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    'Default house types for mission file

    'Mission file buffers

    Public Sub subPlaceInfObject(ByVal item As Integer, ByVal strObjectType As String, ByVal strObjectClass As String, ByVal strX As String, ByVal strY As String, ByVal strZ As String, ByVal strA As String, ByVal intNation As Integer, ByVal intAirbaseType As Integer)

        ' Holds a single Rnd draw, so a multi-way choice compares one value against cumulative
        ' thresholds.
        Dim intRnd As Double
        Dim tmpNation As String
        Dim rsTemp As Recordset = New Recordset
        Dim strSQL As String
        Dim strinfObjectName As String
        Dim strBuildingName As String
        Dim strAmsName As String
        Dim strLine As String
        Dim dblWindDir As Double
        Dim strWindDir As String
        Dim s1 As Single
        Dim s2 As Single

        Try

            ' tmpNation is the army field written to the stationary line and is also the key
            ' passed to strNationality; fire and smoke cases force it to 0.
            tmpNation = CStr(intNation)

            ' Taken from intStatic before any increment, so the name matches the entry appended at
            ' the end; intStatic is bumped only after that line is written.
            strAmsName = CStr(intStatic) & "_Static"

            'Now decide which object to place and set the name for the buffers
            Select Case strObjectType
                Case "SEARCHLIGHT"  'For Searchlight Objects (unless daylight)
                    ' VB And does not short-circuit, so Rnd() is drawn even in daylight;
                    ' searchlights appear only at night, in about 90% of calls.
                    If Rnd() < 0.9 And isDaylight = False Then
                        strinfObjectName = DT_Searchlight
                    Else
                        Exit Sub
                    End If
                Case "FLAG" 'For Flag Objects 
                    'First add in the flagpole house
                    strinfObjectName = CStr(modUtilities.strFlag(item, intNation))
                    ' When strFlag returns NOFLAG no flagpole is added, but the sandbag ring below
                    ' is still placed.
                    If strinfObjectName <> NOFLAG Then
                        strBuildingName = CStr(intBuilding) & "_bld"
                        ' Worked example: a wind of 300 gives 390, which wraps to 30; the result
                        ' goes through dblConvertBearing and strPad, then back through CDbl when
                        ' the line is built.
                        dblWindDir = CDbl(strThisMissionWindDirection) + 90 'Make it at right angles to the wind direction
                        If dblWindDir > 360 Then
                            dblWindDir = dblWindDir - 360
                        End If
                        strWindDir = modUtilities.strPad(modUtilities.dblConvertBearing(dblWindDir))
                        ' Building lines carry name, type, a 1, X, Y and an orientation; here the
                        ' orientation slot gets the wind-based bearing rather than strA or strZ.
                        strLine = "  " + strBuildingName & " " & strinfObjectName & " 1" & " " & modUtilities.strPad(CDbl(strX)) & " " & modUtilities.strPad(CDbl(strY)) & " " & modUtilities.strPad(CDbl(strWindDir)) & vbCrLf
                        strMissionBuildings = strMissionBuildings & strLine
                        intBuilding = intBuilding + 1

                        ' With MySQL and extended inserts, mapping rows accumulate in strSQLUNM as
                        ' comma-terminated value tuples; otherwise each row is inserted at once
                        ' through ExecuteDBCommand.
                        If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                            strSQLUNM = strSQLUNM & "('INF_FLAG', '" & strBuildingName & "', 'n', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & "INF_FLAG" & "', '" & strBuildingName & "', '" & "n" & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                    End If
                    'Then a sandbag around it
                    subPlaceInfObject(item, DT_Sandbags_Round, "INF", strX, strY, strZ, strA, intNation, intAirbaseType)
                    ' Exit Sub keeps the flag from also reaching the generic stationary line at
                    ' the end.
                    Exit Sub
                Case "BALLOON"  'For Balloon Objects
                    ' Overall odds: 70% placed, then a second draw against cumulative cuts 0.25,
                    ' 0.55 and 0.8; for example, intRnd 0.6 falls between 0.55 and 0.8 and gives
                    ' the 1800m balloon.
                    If Rnd() < 0.7 Then
                        intRnd = Rnd()
                        If intRnd < 0.25 Then
                            strinfObjectName = "vehicles.aeronautics.Aeronautics$BarrageBalloon_600m" '25% chance of the 600m
                        ElseIf intRnd < 0.55 Then
                            strinfObjectName = "vehicles.aeronautics.Aeronautics$BarrageBalloon_1200m" '30% chance of the 1200m
                        ElseIf intRnd < 0.8 Then
                            strinfObjectName = "vehicles.aeronautics.Aeronautics$BarrageBalloon_1800m" '25% chance of the 1800m
                        Else
                            strinfObjectName = "vehicles.aeronautics.Aeronautics$BarrageBalloon_2400m" '20% chance of the 2400m
                        End If
                    Else
                        Exit Sub
                    End If
                Case "RUNWAYLIGHT"  'For Runway lights (unless daylight or based on average no of lights setting)
                    ' s1 lies in [0,100), so CS_Runway_Lights acts as a percentage: a setting of
                    ' 40 places about 40% of lights, and 0 places none.
                    s1 = 100 * Rnd()
                    ' Lights show at night, or in daytime when intVisibility is at or above
                    ' RAINSNOW.
                    If s1 < CS_Runway_Lights And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        ' The concrete light is used only when the airbase type is concrete and
                        ' CS_HSFX_Mod is 0; any other value uses the grass light even on concrete.
                        If isConcreteRunway(intAirbaseType) And CS_HSFX_Mod = 0 Then
                            strinfObjectName = DT_Concrete_Runway_Light
                        Else
                            strinfObjectName = DT_Grass_Runway_Light
                        End If
                        tmpNation = CStr(intNation)
                    Else
                        Exit Sub
                    End If
                Case "BRIGHTLIGHT"
                    If Rnd() < 0.9 And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        strinfObjectName = DT_Bright_Light
                    Else
                        Exit Sub
                    End If
                    tmpNation = CStr(intNation)
                Case "DIMLIGHT"
                    If Rnd() < 0.9 And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        strinfObjectName = DT_Dim_Light
                    Else
                        Exit Sub
                    End If
                    tmpNation = CStr(intNation)
                Case "CAMPFIRE"
                    ' Campfires reuse the CS_Runway_Lights percentage instead of fixed odds and
                    ' are written with army 0.
                    s2 = 100 * Rnd()
                    If s2 < CS_Runway_Lights And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        strinfObjectName = DT_Campfire
                    Else
                        Exit Sub
                    End If
                    tmpNation = CStr(0)
                Case "GREENLIGHT"
                    If Rnd() < 0.9 And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        strinfObjectName = DT_Green_Light
                    Else
                        Exit Sub
                    End If
                    tmpNation = CStr(intNation)
                Case "REDLIGHT"
                    If Rnd() < 0.9 And (isDaylight = False Or intVisibility >= RAINSNOW) Then
                        strinfObjectName = DT_Red_Light
                    Else
                        Exit Sub
                    End If
                    tmpNation = CStr(intNation)
                Case "DESTROYEDBRIDGE", "DESTROYEDFACTORY", "DESTROYEDFUEL", "SUPPLYDUMPSMOKE", "DESTROYEDFACTORYDISTRICTLARGE", "DESTROYEDFACTORYDISTRICTMEDIUM", "DESTROYEDFACTORYDISTRICTSMALL"
                    ' At night or in low visibility this picks fire 50/50; otherwise smoke with
                    ' cuts at 0.13 and 0.47, which gives about 13%, 34% and 53% for smoke 1, 2 and
                    ' 3.
                    If isDaylight = False Or intVisibility >= RAINSNOW Then
                        If Rnd() < 0.5 Then
                            strinfObjectName = DT_Infrastructure_Fire_1
                        Else
                            strinfObjectName = DT_Infrastructure_Fire_2
                        End If
                    Else
                        intRnd = Rnd()
                        If intRnd < 0.13 Then
                            strinfObjectName = DT_Infrastructure_Smoke_1 'Was flames, now smoke
                        ElseIf intRnd < 0.47 Then
                            strinfObjectName = DT_Infrastructure_Smoke_2 'Was flames, now smoke
                        Else
                            strinfObjectName = DT_Infrastructure_Smoke_3 'Was flames, now smoke
                        End If
                    End If
                    tmpNation = CStr(0)
                ' Uses the same fire-or-smoke rule, but with four equal 25% smoke bands; a wreck
                ' dummy building is added on top of the effect.
                Case "SHOTDOWN", "DESTROYED", "SUNK"
                    If isDaylight = False Or intVisibility >= RAINSNOW Then
                        If Rnd() < 0.5 Then
                            strinfObjectName = DT_Combat_Fire_1
                        Else
                            strinfObjectName = DT_Combat_Fire_2
                        End If
                    Else
                        intRnd = Rnd()
                        If intRnd < 0.25 Then
                            strinfObjectName = DT_Combat_Smoke_1 'Was flames, now smoke
                        ElseIf intRnd < 0.5 Then
                            strinfObjectName = DT_Combat_Smoke_2 'Was flames, now smoke
                        ElseIf intRnd < 0.75 Then
                            strinfObjectName = DT_Combat_Smoke_3 'Was flames, now smoke
                        Else
                            strinfObjectName = DT_Combat_Smoke_4 'Was flames, now smoke
                        End If
                    End If
                    tmpNation = CStr(0)
                    ' Passes the caller's intNation rather than the zeroed tmpNation, because
                    ' subPlaceDestroyedDummy picks some train cars by nation 1 or 2.
                    subPlaceDestroyedDummy(item, strObjectClass, strX, strY, strZ, intNation)
                Case "DEMOLISHED" 'Combat burn site plus a dummy object
                    If isDaylight = False Or intVisibility >= RAINSNOW Then
                        If Rnd() < 0.5 Then
                            strinfObjectName = DT_Combat_Fire_1
                        Else
                            strinfObjectName = DT_Combat_Fire_2
                        End If
                    Else
                        intRnd = Rnd()
                        If intRnd < 0.25 Then
                            strinfObjectName = DT_Combat_Smoke_1 'Was flames, now smoke
                        ElseIf intRnd < 0.5 Then
                            strinfObjectName = DT_Combat_Smoke_2 'Was flames, now smoke
                        ElseIf intRnd < 0.75 Then
                            strinfObjectName = DT_Combat_Smoke_3 'Was flames, now smoke
                        Else
                            strinfObjectName = DT_Combat_Smoke_4 'Was flames, now smoke
                        End If
                    End If
                    tmpNation = CStr(0)
                    subPlaceDestroyedDummy(item, strObjectClass, strX, strY, strZ, intNation)
                    ' The dummy is always attempted, but the fire or smoke is kept only when this
                    ' draw is 0.75 or more, about one call in four.
                    If Rnd() < 0.75 Then Exit Sub
                Case "SIREN"
                    ' Sirens and windsocks have no random or lighting gate and are always placed
                    ' with the caller's nation and angle.
                    strinfObjectName = DT_Siren
                    'Windsocks
                Case "WINDSOCKSTRONG"
                    strinfObjectName = DT_Windsock_Strong
                Case "WINDSOCKMEDIUM"
                    strinfObjectName = DT_Windsock_Medium
                Case "WINDSOCKLIGHT"
                    strinfObjectName = DT_Windsock_Light
                Case Else 'Direct reference format
                    ' InStr matches anywhere in the string, so any type containing House$ is
                    ' written as a literal building class.
                    If InStr(strObjectType, "House$") > 0 Then
                        strBuildingName = CStr(intBuilding) & "_bld"
                        ' Unlike the flag, this fills the orientation slot from strZ, and the
                        ' mapping records the entry as INF_HOUSE.
                        strLine = "  " + strBuildingName & " " & strObjectType & " 1" & " " & modUtilities.strPad(CDbl(strX)) & " " & modUtilities.strPad(CDbl(strY)) & " " & modUtilities.strPad(CDbl(strZ)) & vbCrLf
                        strMissionBuildings = strMissionBuildings & strLine
                        intBuilding = intBuilding + 1
                        If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                            strSQLUNM = strSQLUNM & "('INF_HOUSE', '" & strBuildingName & "', 'n', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & "INF_HOUSE" & "', '" & strBuildingName & "', '" & "n" & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                        Exit Sub
                    ElseIf InStr(strObjectType, "ships.Ship$") > 0 Then
                        strinfObjectName = strObjectType
                        ' Ships go to the stationary buffer under the intStatic-based name, and
                        ' the mapping uses strObjectClass as the unit name instead of an INF_
                        ' prefix.
                        strLine = "  " + strAmsName & " " & strinfObjectName & " " & tmpNation & " " & modUtilities.strPad(CDbl(strX)) & " " & modUtilities.strPad(CDbl(strY)) & " " & modUtilities.strPad(CDbl(strZ)) & " 0.0 0 2 1.0" & vbCrLf 'Ships don't do rotation around the Z-axis so everything is 0.0 Angle8 0 = neutral 2=ship
                        strMissionStationary = strMissionStationary & strLine
                        intStatic = intStatic + 1
                        If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                            strSQLUNM = strSQLUNM & "('" & strObjectClass & "', '" & strAmsName & "', '" & strNationality(tmpNation) & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strObjectClass & "', '" & strAmsName & "', '" & strNationality(tmpNation) & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                        Exit Sub
                    Else
                        ' Any other unrecognised type writes nothing and records no mapping.
                        Exit Sub
                    End If
            End Select
            'At this point the strings have been set for the diferent objects. Now just finish the buffers
            strLine = "  " + strAmsName & " " & strinfObjectName & " " & tmpNation & " " & modUtilities.strPad(CDbl(strX)) & " " & modUtilities.strPad(CDbl(strY)) & " " & modUtilities.strPad(CDbl(strZ)) & " " & modUtilities.strPadA(CDbl(strA)) & " " & vbCrLf
            strMissionStationary = strMissionStationary & strLine
            intStatic = intStatic + 1

            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                strSQLUNM = strSQLUNM & "('INF_" & strObjectType & "', '" & strAmsName & "', '" & strNationality(tmpNation) & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
            Else
                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & "INF_" & strObjectType & "', '" & strAmsName & "', '" & strNationality(tmpNation) & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                ExecuteDBCommand(item, strSQL, True)
            End If

        Catch ex As Exception
            ' Errors are reported and swallowed; anything appended before the failure stays in the
            ' buffers and counters.
            MessageBox("basMissionBuilder.subPlaceInfObject: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one wreck-style building, chosen by class code and a random draw, to
    ''' strMissionBuildings and records it as INF_HOUSE; an unknown code adds nothing.
    ''' </summary>
    Public Sub subPlaceDestroyedDummy(ByVal item As Integer, ByVal strClass As String, ByVal strX As String, ByVal strY As String, ByVal strZ As String, ByVal intNation As Integer)

        Dim dblRnd As Double
        Dim strBuildingName As String
        Dim dblZ As Double
        Dim strObjectName As String
        Dim strSQL As String
        Dim strWinter As String
        Dim strSummer As String

        Try

            ' strWinter is a name suffix for three of the fuel and barrel variants; strSummer
            ' supplies the season word in two of the truck names.
            If isWinterScenery = True Then
                strWinter = "W"
                strSummer = "winter"
            Else
                strWinter = ""
                strSummer = "summer"
            End If

            ' One draw drives the choice for every class, and each branch tests cumulative
            ' thresholds against it.
            dblRnd = Rnd()

            ' dblZ fills the building line's orientation slot; only the R code replaces it.
            dblZ = CDbl(strZ)

            'Decide which dummy to use: Returns in the style: House$TankerO
            Select Case strClass
                Case "A"
                    ' Four equal 25% bands that mix plain and _W variants whatever isWinterScenery
                    ' is.
                    If dblRnd < 0.25 Then
                        strObjectName = "House$DummyGun"
                    ElseIf dblRnd < 0.5 Then
                        strObjectName = "House$RussiaDummyflak"
                    ElseIf dblRnd < 0.75 Then
                        strObjectName = "House$RussiaDummyflak_W"
                    Else
                        strObjectName = "House$RussiaDummygun2_W"
                    End If
                Case "P"
                    If dblRnd < 0.1 Then
                        strObjectName = "House$DummyPlane1"
                    ElseIf dblRnd < 0.2 Then
                        strObjectName = "House$DummyPlane2"
                    ElseIf dblRnd < 0.3 Then
                        strObjectName = "House$DummyPlane3"
                    ElseIf dblRnd < 0.4 Then
                        strObjectName = "House$DummyPlane4"
                    ElseIf dblRnd < 0.5 Then
                        strObjectName = "House$DummyPlane5"
                    ElseIf dblRnd < 0.6 Then
                        strObjectName = "House$RussiaDummyplaneG"
                    ElseIf dblRnd < 0.7 Then
                        strObjectName = "House$RussiaDummyplaneR"
                    ElseIf dblRnd < 0.8 Then
                        strObjectName = "House$RussiaDummyplaneG_W"
                    Else
                        strObjectName = "House$RussiaDummyplaneR_W"
                    End If
                Case "T"
                    If dblRnd < 0.45 Then
                        strObjectName = "House$RussiaDummytank1"
                    ElseIf dblRnd < 0.75 Then
                        strObjectName = "House$RussiaDummyflak"
                    Else
                        strObjectName = "House$RussiaDummygun2_W"
                    End If
                Case "E", "V"
                    If dblRnd < 0.25 Then
                        strObjectName = "House$VehicleOpelBlitz6700A_radio"
                    ElseIf dblRnd < 0.45 Then
                        strObjectName = "House$VehicleOpelBlitz6700A_" & strSummer
                    ElseIf dblRnd < 0.75 Then
                        strObjectName = "House$VehicleOpelBlitz6700A_medic_" & strSummer
                    Else
                        strObjectName = "House$VehicleM1Black"
                    End If
                Case "R"
                    ' Uses a separate draw from dblRnd, so the value lies between 360 and 720; for
                    ' example, Rnd 0.5 gives 540.
                    dblZ = Math.Round((1 + Rnd()) * 360)
                    If dblRnd < 0.1 Then
                        strObjectName = "House$TrainCargo"
                    ElseIf dblRnd < 0.2 Then
                        strObjectName = "House$TrainOilTank"
                    ElseIf dblRnd < 0.3 Then
                        strObjectName = "House$TrainPlatform1"
                    ElseIf dblRnd < 0.4 Then
                        strObjectName = "House$TrainPlatform2"
                    ElseIf dblRnd < 0.5 Then
                        strObjectName = "House$TrainPlatform3"
                    ElseIf dblRnd < 0.6 And intNation = 1 Then
                        strObjectName = "House$TrainPRVZ"
                    ElseIf dblRnd < 0.6 And intNation = 2 Then
                        strObjectName = "House$TrainPRVZ_B"
                    ElseIf dblRnd < 0.7 And intNation = 1 Then
                        strObjectName = "House$TrainPRVZb"
                    ElseIf dblRnd < 0.7 And intNation = 2 Then
                        strObjectName = "House$TrainPRVZb_B"
                    Else
                        strObjectName = "House$TrainWagon"
                    End If
                Case "SD"
                    ' The odds are 10%, 20%, 20%, 20% and 30%; the winter suffix changes only the
                    ' last three names.
                    If dblRnd < 0.1 Then
                        strObjectName = "House$AirdromeFuelTank"
                    ElseIf dblRnd < 0.3 Then
                        strObjectName = "House$AirdromeFuelTankW"
                    ElseIf dblRnd < 0.5 Then
                        strObjectName = "House$AirdromeTank1" & strWinter
                    ElseIf dblRnd < 0.7 Then
                        strObjectName = "House$AirdromeBarrelBlock1" & strWinter
                    Else
                        strObjectName = "House$AirdromeBarrelBlock2" & strWinter
                    End If
                Case Else
                    Exit Sub
            End Select
            strBuildingName = CStr(intBuilding) & "_bld"
            ' The flag field here is 0, where the direct House$ and flag lines write 1.
            strLine = "  " + strBuildingName & " " & strObjectName & " 0" & " " & modUtilities.strPad(CDbl(strX)) & " " & modUtilities.strPad(CDbl(strY)) & " " & modUtilities.strPad(dblZ) & vbCrLf
            strMissionBuildings = strMissionBuildings & strLine
            ' Advanced after the name is used, so the next building gets the following number and
            ' names stay unique within the mission.
            intBuilding = intBuilding + 1
            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts Then
                strSQLUNM = strSQLUNM & "('INF_HOUSE', '" & strBuildingName & "', 'n', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')" & ","
            Else
                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & "INF_HOUSE" & "', '" & strBuildingName & "', '" & "n" & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                ExecuteDBCommand(item, strSQL, True)
            End If

        Catch ex As Exception
            MessageBox("basMissionBuilder.subPlaceDestroyedDummy: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
