' Builds and writes the output for one generated mission: it offsets aircraft start positions,
' writes the .mis and .properties files, reads the last flown mission's results, picks the
' seasonal map and records unit withdrawals. The routines share module-level state. Section
' strings such as strMissionMain, strMissionWing and strPropertiesRed, the strThisMission*
' settings and the per-side cancellation counters must all be filled before subWriteMissionFiles
' joins and writes them. getMapLoader sets strThisMissionSeason and isWinterScenery as side
' effects. Database access goes through modDB with quotes escaped by SqlText, so a name like it's
' becomes it''s. Errors are shown in message boxes and not rethrown.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.Win32
Partial Module basMissionBuilder


    '------------------------------------------------
    'Mission generation module
    '------------------------------------------------



    Private Function SqlText(ByVal strValue As String) As String

        'doubles single quotes for use inside an SQL string literal
        Return Replace(strValue, "'", "''")

    End Function

    ''' <summary>
    ''' Moves a take-off position in place according to its index in the group. Classes starting
    ''' with "S" use a step of 600, "ARK" uses 200 and all others use 90.
    ''' </summary>
    Private Sub subDisperseUnit(ByRef strX As String, ByRef strY As String, ByVal strZ As String,
                                ByVal intNumber As Integer, ByVal strClass As String)

        'Creates a slight dispersion for groups of aircraft waiting to take off

        Try

            Dim a As Double
            Dim strPrefix As String

            strPrefix = Left$(strClass, 1)

            If strPrefix = "S" Then
                a = 600
            Else
                a = 90
            End If

            ' Checked after the prefix test, so "ARK" gets 200 even though it does not start with
            ' "S".
            If strClass = "ARK" Then
                a = 200
            End If


            ' The first four indices form a fixed pattern. For example, with a step of 90 at
            ' (1000,2000), index 1 gives (1000,2090), index 2 gives (910,1910) and index 3 gives
            ' (1180,2000).
            Select Case intNumber

                Case 0
                    strX = strX
                    strY = strY

                Case 1
                    strX = strX
                    strY = CStr(CDbl(strY) + a)

                Case 2
                    strX = CStr(CDbl(strX) - a)
                    strY = CStr(CDbl(strY) - a)

                Case 3
                    strX = CStr(CDbl(strX) + 2 * a)
                    strY = strY

                ' From index 4 upward the offset is 2.3*a*Rnd()-a, which runs from -a to just
                ' under 1.3a. For a=90 that is -90 to about 117. Only these random results are
                ' rounded with CInt.
                Case Else
                    Randomize()
                    strX = CStr(CInt(CDbl(strX) + 2.3 * a * Rnd() - a))
                    strY = CStr(CInt(CDbl(strY) + 2.3 * a * Rnd() - a))

            End Select


        Catch exError As Exception

            ' Non-numeric coordinates make CDbl raise an error. In case 2 that can leave X already
            ' moved while Y is unchanged.
            basMess.MessageBox("basMissionBuilder.subDisperseUnit: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Joins the module's section strings into the .mis file and builds the briefing text into the
    ''' .properties file, with an optional _ru copy. It then records the loaded map and uploads the
    ''' files. Binary file numbers 1 and 2 are used.
    ''' </summary>
    Private Sub subWriteMissionFiles(ByVal item As Integer)

        'writes to file

        Dim strMissFile As String
        Dim strPropFile As String
        Dim strRUPropFile As String

        Dim strBaseName As String

        Try

            strBaseName = strThisMissionName
            strMissFile = strBaseName & ".mis"
            strPropFile = strBaseName & ".properties"


            ' strRUPropFile is only set here, and every later use sits behind the same flag.
            If modCfg.User(item).chkRUProperties = True Then
                strRUPropFile = strBaseName & "_ru.properties"
            End If


            ' Delete any old mission files in OUT folder
            Try
                ' Kill raises FileNotFoundException when the wildcard matches nothing. That
                ' exception is swallowed so a first run still continues.
                VB.FileSystem.Kill(modCfg.User(item).txtMissionFolder & "\" & strBaseName & ".*")
                If modCfg.User(item).chkRUProperties = True Then VB.FileSystem.Kill(modCfg.User(item).txtMissionFolder & "\" & strBaseName & "_ru.*")

            Catch exerror As IO.FileNotFoundException

            End Try

            ' The header is written back into strMissionRockets itself, and only when rocket
            ' entries exist.
            If VB.Len(strMissionRockets) > 0 Then strMissionRockets = "[Rocket]" & vbCrLf & strMissionRockets

            'Open the temporary mission file
            VB.FileSystem.FileOpen(1, modCfg.User(item).txtMissionFolder & "\" & strMissFile, OpenMode.Binary)

            ' The section order is fixed. Double spaces before "&" in the wing list are collapsed
            ' to single spaces.
            strMission = strMissionMain & strMissionWing & Replace(strMissionWingList, "  &", " &") & strMissionChiefs & strMissionChiefList & strMissionStationary & strMissionRockets & strMissionTarget &
                             strMissionBuildings & strMissionCamera & strMissionBridge & strMissionHouse & strMissionFrontMarkers

            'INSERT CS MOD COOP FLAGSHIPS
            If CS_Coop_Mod_Slot = 1 Then
                ' Add the coop mod section of unit, waypoints and triggers
                strMissionCoopModSlot = strCoopModSlotSection(item)
                ' The coop section is appended last, after the front markers, and only when
                ' CS_Coop_Mod_Slot is 1.
                strMission = strMission + strMissionCoopModSlot
            End If

            'Write the informataion
            VB.FileSystem.FilePut(1, strMission)

            'Close the mission file
            VB.FileSystem.FileClose(1)

            'Were flights that arrived for take-off cancelled
            Dim strAbandonedRed As String
            Dim strAbandonedBlue As String


            ' Overrun and abandoned flights count as cancelled flights, while malfunctions are
            ' reported separately as aircraft. Any non-zero total selects the detailed message.
            Dim intOverrun As Integer 'decide on overrun...
            intOverrun = intOverrunFlightsRed + intFlightAbandonedRed + intMalfunctionedRed
            If intOverrun = 0 Then
                strAbandonedRed = "No flights have been cancelled due to enemy action, lack of supply or equipment failure./n/n"
            Else
                ' For example, 2 overrun, 1 abandoned and 3 malfunctioned give "A total of 3
                ' flights … a further 3 aircraft".
                strAbandonedRed = "** A total of " & CStr(intOverrunFlightsRed + intFlightAbandonedRed) & " flights have been cancelled and a further " & CStr(intMalfunctionedRed) & " aircraft have failed to prepare for flight due to enemy action, lack of supply or equipment failure./n/n"
            End If
            intOverrun = intOverrunFlightsBlue + intFlightAbandonedBlue + intMalfunctionedBlue 'decide on overrun...
            If intOverrun = 0 Then
                strAbandonedBlue = "No flights have been cancelled due to enemy action, lack of supply or equipment failure./n/n"
            Else
                strAbandonedBlue = "** A total of " & CStr(intOverrunFlightsBlue + intFlightAbandonedBlue) & " flights have been cancelled and a further " & CStr(intMalfunctionedBlue) & " aircraft have failed to prepare for flight due to enemy action, lack of supply or equipment failure./n/n"
            End If


            'Open the temporary properties file (ENGLISH)
            VB.FileSystem.FileOpen(2, modCfg.User(item).txtMissionFolder & "\" & strPropFile, OpenMode.Binary)

            ' The text is appended to whatever strProperties already holds. Both army blocks carry
            ' the same weather placeholders, which are filled in below.
            strProperties = strProperties &
                "<ARMY RED>" &
                "Weather: $VISIBILITY with clouds at $CLOUDHEIGHT m\nWinds: $WSPEED kmh, $WDIRECTION deg, $WGUST, $WTURBULENCE.\n" &
                "_________________________________\n\n" &
                strAbandonedRed &
                strPropertiesRed &
                "</ARMY>" &
                "<ARMY BLUE>" &
                "Weather: $VISIBILITY with clouds at $CLOUDHEIGHT m\nWinds: $WSPEED kmh, $WDIRECTION deg, $WGUST, $WTURBULENCE.\n" &
                "_________________________________\n\n" &
                strAbandonedBlue &
                strPropertiesBlue &
                "</ARMY>"

            ' The cancellation messages use "/n", which is turned here into the "\n" escape used
            ' by the rest of the text. This affects every "/n" in the accumulated string,
            ' including any in strPropertiesRed and strPropertiesBlue.
            strProperties = Replace(strProperties, "/n", "\n")
            strProperties = Replace(strProperties, "Brief:", "Brief:\n")

            strProperties = Replace(strProperties, "$VISIBILITY", VCT(intThisMissionVisibility))
            ' Rounds to the nearest 100. Math.Round rounds halves to even, so 1250 gives 1200 and
            ' 1260 gives 1300.
            strProperties = Replace(strProperties, "$CLOUDHEIGHT", CInt(100 * Math.Round(CDbl(strThisMissionCloudHeight) / 100)))
            ' Multiplying by 3.6 converts metres per second to km/h, so 5 gives 18.
            strProperties = Replace(strProperties, "$WSPEED", CInt(Math.Round(CDbl(strThisMissionWindSpeed) * 3.6)))
            ' Rounds to the nearest 10 degrees, so 237 gives 240.
            strProperties = Replace(strProperties, "$WDIRECTION", 10 * Math.Round(CDbl(strThisMissionWindDirection) / 10))
            strProperties = Replace(strProperties, "$WGUST", WGT(CInt(intThisMissionWindGust)))
            strProperties = Replace(strProperties, "$WTURBULENCE", WTT(CInt(intThisMissionWindTurbulence)))

            'Write the informataion
            VB.FileSystem.FilePut(2, strProperties)

            'Close the properties file 1
            VB.FileSystem.FileClose(2)

            ' The _ru file receives exactly the same text as the English file.
            If modCfg.User(item).chkRUProperties = True Then

                'Open the temporary properties RUS file (ENGLISH) "_ru.properties" file
                VB.FileSystem.FileOpen(2, modCfg.User(item).txtMissionFolder & "\" & strRUPropFile, _
                                       OpenMode.Binary)

                'Write the informataion (ENGLISH is ok, even for RU)
                VB.FileSystem.FilePut(2, strProperties)

                'Close the properties file 2
                VB.FileSystem.FileClose(2)

            End If

            ' Set before uploading, so the map is recorded even if an upload fails.
            modCfg.User(item).strLoadedSector = strThisMissionMap

            'UPLOAD MISSION AND PROPERTIES FILES 
            modUtilities.subUploadFile(item, modCfg.User(item).txtMissionFolder & "\" & strMissFile, strThisMissionMap, strThisMissionSequenceNumber)
            ' Only the .mis file and the English .properties file are passed to the uploader.
            modUtilities.subUploadFile(item, modCfg.User(item).txtMissionFolder & "\" & strPropFile, strThisMissionMap, strThisMissionSequenceNumber)


        Catch exError As Exception
            ' Closes both file numbers, because a failure can happen while either file is open.
            VB.FileSystem.FileClose(1, 2)
            basMess.MessageBox("basMissionBuilder.subWriteMissionFiles: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Starts from the old quantity and subtracts one per ActionData row for the wing in
    ''' strLastMission, so 4 with 3 rows gives 1. With no rows the old quantity is returned. A
    ''' result below 0 or above 4 is reported but still returned.
    ''' </summary>
    Private Function GetQuantity(ByVal item As Integer, ByVal intOldQuantity As Integer, ByVal strWing As String) As Object

        ' Reports the quantity of flights for any given flight type in the most recently flown mission

        Dim rs As Recordset = New Recordset


        Try

            ' The result is set before the query so that the early exit returns it. After an
            ' exception inside the loop, the partly decremented count is returned.
            GetQuantity = intOldQuantity


            'EXTRACT THE LAST PERFORMED MISSION DATA
            Dim strSQL As String = "SELECT * FROM ActionData WHERE Mission = '" & SqlText(strLastMission) & "' and Obj1Group = '" & SqlText(strWing) & "'"
            modDB.openDBRecordset(item, rs, strSQL)
            If rs.EOF Then rs.Close() : Exit Function 'abort if nothing is found

            'PROCESS THIS WING's INFO...
            Do While Not rs.EOF

                GetQuantity -= 1

                rs.MoveNext()

            Loop

            rs.Close()

            If (GetQuantity < 0) Or ((GetQuantity > 4)) Then
                MsgBox("GetQuantity: final unit quantity  = " & GetQuantity & " for unit " & strWing & ".")
            End If


        Catch exError As Exception

            ' Errors are reported with MsgBox rather than basMess.
            MsgBox(Err.Number & " " & Err.Description)

        End Try

    End Function

    ''' <summary>
    ''' Returns True when MissionData holds at least one row for the theatre. The ORDER BY does not
    ''' affect the result.
    ''' </summary>
    Private Function isParsed(ByVal item As Integer, ByVal strTheatre As String) As Boolean

        Dim rs As Recordset = New Recordset

        Try

            Dim strSQL As String = "SELECT * FROM MissionData WHERE Theatre = '" & SqlText(strTheatre) & "' ORDER BY Mis_Nbr"
            modDB.openDBRecordset(item, rs, strSQL)

            isParsed = True

            ' The default False is also returned when an exception is caught.
            If rs.EOF Then
                isParsed = False
            End If

            rs.Close()

        Catch exError As Exception

            basMess.MessageBox("basMissionBuilder.isParsed: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Returns "  MAP &lt;name&gt;" plus CRLF for the summer or winter map of a sector. It also
    ''' sets strThisMissionSeason and isWinterScenery.
    ''' </summary>
    Public Function getMapLoader(ByVal item As Integer, ByVal strMap As String, ByVal strSequenceNumber As String) As String

        ' Builds the MAP line to load the correct sector library
        Dim rs As Recordset = New Recordset

        ' isWinterScenery is cleared first, so a summer result or a failed lookup leaves it False.
        Try
            ' Need to set the map using the dates in Sector_Seasons rec for SEASON variance

            isWinterScenery = False

            Dim strSQL As String = "SELECT * FROM Sector_Seasons WHERE (Campaign_Sector = '" &
                                SqlText(strMap) & "')"
            modDB.openDBRecordset(item, rs, strSQL)

            ' The last eight characters of the sequence number pick the summer map only from
            ' Summer_Map_Start up to, but not including, Winter_Map_Start. Values on either side
            ' of that range get the winter map.
            If Right$(strSequenceNumber, 8) >= rs.Fields("Summer_Map_Start").Value _
                And Right$(strSequenceNumber, 8) < rs.Fields("Winter_Map_Start").Value Then
                getMapLoader = "  MAP " & rs.Fields("Summer_Map").Value & vbCrLf
                strThisMissionSeason = "Summer"

            Else
                getMapLoader = "  MAP " & rs.Fields("Winter_Map").Value & vbCrLf
                strThisMissionSeason = "Winter"

                ' A missing Dominant_Season counts as winter scenery, as does any value other than
                ' "Summer".
                If rs.Fields("Dominant_Season").Value Is System.DBNull.Value Then
                    isWinterScenery = True
                Else
                    If rs.Fields("Dominant_Season").Value <> "Summer" Then isWinterScenery = True
                End If
            End If
            rs.Close()

            rs = Nothing

        Catch exerror As Exception
            ' With no Sector_Seasons row, reading fields at EOF raises an error. It is reported
            ' here, the function returns Nothing and strThisMissionSeason is left as it was.
            basMess.MessageBox("basMissionBuilder.getMapLoader: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Function

        End Try


    End Function

    ''' <summary>
    ''' Adds one Withdrawals row for a unit at a position in this mission, unless an identical row
    ''' already exists.
    ''' </summary>
    Private Sub subRegisterWithdrawal(ByVal item As Integer, ByVal strGroupName As String, ByVal strUnitName As String, ByVal strType As String, _
     ByVal strX As String, ByVal strY As String)

        Dim rs As Recordset = New Recordset


        Dim strSQL As String

        Try
            ' The match covers all five values plus the mission name with ".mis" appended, the
            ' same form the insert stores.
            strSQL = "SELECT * FROM Withdrawals WHERE Withdraw_Group = '" & SqlText(strGroupName) & _
                "' AND Withdraw_Unit = '" & SqlText(strUnitName) & _
                "' AND Withdraw_Type = '" & SqlText(strType) & _
                "' AND Withdraw_X = '" & SqlText(strX) & _
                "' AND Withdraw_Y = '" & SqlText(strY) & _
                "' AND Mission = '" & SqlText(strThisMissionName) & ".mis'"
            modDB.openDBRecordset(item, rs, strSQL)


            'record it if and only if it isn't there
            If rs.EOF Then

                'write the new withdrawal record
                strSQL = "INSERT INTO Withdrawals(Mission,Host,Theatre,Map,Withdraw_Group,Withdraw_Unit,Withdraw_Type,Withdraw_X,Withdraw_Y) " &
                            "VALUES ('" & SqlText(strThisMissionName) & ".mis', '" &
                                           SqlText(modCfg.User(item).TxtHost) & "', '" &
                                           SqlText(modCfg.User(item).TxtTheatre) & "', '" &
                                           SqlText(strThisMissionMap) & "', '" &
                                           SqlText(strGroupName) & "', '" &
                                           SqlText(strUnitName) & "', '" &
                                           SqlText(strType) & "', '" &
                                           SqlText(strX) & "', '" &
                                           SqlText(strY) & "')"

                ' Host and Theatre come from the user's configuration. The coordinates are stored
                ' as the text passed in.
                modDB.ExecuteDBCommand(item, strSQL, True)

            Else

                ' avoid writing withdrawal records for the same unit on successive missions
                basMess.MessageBox("Duplicate withdrawal order for unit " & _
                      strGroupName & "! ... ignoring present request.", MsgBoxStyle.Exclamation)

            End If

            rs.Close()

        Catch exError As Exception

            basMess.MessageBox("basMissionBuilder.subRegisterWithdrawal: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        End Try
    End Sub

End Module
