' Reads the header of a mission file through the shared reader srMissionMA, stores the map, time,
' date, weather and respawn settings in module-level variables, and then records the mission and
' builds its environment. subLoadEnvironment drives the sequence. It calls isLoadMissionHeaders
' first, because that scan consumes header lines up to the first [WING], [NSTATIONARY] or
' [BUILDINGS] line and sets strThisMap and MISHOUR, which the later steps read. It then gathers
' combatants, inserts a MissionData row, gathers registered flights, generates weather and closes
' srMissionMA.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Needs srMissionMA already open at the mission file's header. Returns False only when the
    ''' header names an unsupported map or an error is raised while it is read.
    ''' </summary>
    Private Function subLoadEnvironment(ByRef frm As System.Windows.Forms.Form, ByVal item As Integer, ByRef strLine As String) As Boolean

        Dim dtMissionDate As Date
        Dim intMissionDuration As Double
        Dim strSQL As String

        Try

            ' True is set first so that only a failed header scan turns the result False.
            subLoadEnvironment = True
            If isLoadMissionHeaders(item) = False Then
                subLoadEnvironment = False
                Exit Function
            End If

            subGetMissionDate(frm, item, dtMissionDate)

            ' The mission date is kept in dtMissionStartDate and is also passed on to subWeather
            ' below.
            dtMissionStartDate = dtMissionDate

            subGatherCombatants(item)
            modUtilities.subGatherAirForces(item) ' called because the movements of VVS pilots are not recorded in tac log

            ' intMissionDuration holds the header's TIME hour taken from MISHOUR; it is written to
            ' Mis_Time, while Duration is inserted as 0.
            intMissionDuration = MISHOUR

            ' Without an initialized campaign, the sequence number comes from the mission date
            ' moved forward by that hour, so TIME 12 adds 12 hours. Otherwise it comes from the
            ' mission date unchanged.
            If modCfg.User(item).IsCampaignInitialized = False Then
                strLastMissionSequenceNumber = DT2SN(DateAdd(DateInterval.Hour, intMissionDuration, dtMissionDate))
            Else
                strLastMissionSequenceNumber = DT2SN(dtMissionDate)
            End If

            ' Single quotes in text values are doubled so that a name containing an apostrophe
            ' stays inside its SQL string literal. Mis_Date is the sequence number converted back
            ' to a date and formatted with strMissionDateFormat.
            strSQL = "INSERT INTO MissionData " & _
                     "(Mission_Name,Duration,Mis_Time,Host,Theatre,Map,Mis_Date,Mis_Commencement) " & _
                     "VALUES ('" & Replace(StrMissionName, "'", "''") & "',0," & _
                     CStr(intMissionDuration) & ",'" & Replace(modCfg.User(item).TxtHost, "'", "''") & "', '" & _
                     Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMap, "'", "''") & "', '" & _
                     Format(SN2DT(strLastMissionSequenceNumber), strMissionDateFormat) & "', 'not hosted')"
            ExecuteDBCommand(item, strSQL, True)

            ProgressBarLabel("Gathering registered recon, supply drop and assault flights ...")
            ProgressBarPerformStep()

            subGatherReconFlights(item)
            subGatherSupplyDropFlights(item)
            subGatherParatrooperAssaultFlights(item)

            ProgressBarLabel("Generating weather ...")
            ProgressBarPerformStep()

            ' subWeather receives the caller's strLine, the map set by the header scan, and the
            ' same hour and date used above.
            subWeather(item, strLine, strThisMap, intMissionDuration, dtMissionDate)

            ' The reader is closed only on this path; the unsupported-map exit above returns
            ' without reaching this line.
            srMissionMA.Close()
            Exit Function

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subLoadEnvironment: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Function

    ''' <summary>
    ''' Scans lines until a line holding [WING], [NSTATIONARY] or [BUILDINGS] in any letter case, or
    ''' until end of file. The marker line itself is read but not parsed. Returns False for an
    ''' unsupported map or any parse error, and True otherwise.
    ''' </summary>
    Private Function isLoadMissionHeaders(ByVal item As Integer) As Boolean

        Dim strWords() As String
        Dim strKey As String
        Dim strLine As String

        Try

            ' strLine starts as Nothing, which UCase and InStr treat as empty, so the loop is
            ' entered and its first pass only reads the first line.
            isLoadMissionHeaders = True

            ' get prescripted weather

            Do While InStr(UCase(strLine), "[WING]") < 1 And InStr(UCase(strLine), "[NSTATIONARY]") < 1 And InStr(UCase(strLine), "[BUILDINGS]") < 1

                ' Keys are matched case-sensitively anywhere in the line, and a line is handled by
                ' the first branch whose key it contains. The value is the second space-separated
                ' word of the trimmed line, so "  TIME 12" gives MISHOUR 12. If more than one
                ' space separates key and value, the word is empty, CInt raises, and the Catch
                ' returns False.
                If InStr(strLine, "MAP") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    strKey = Trim(strWords(1))

                    strThisMap = strMapFromLoader(item, strKey)
                    ' Stopping here leaves the later header lines unread.
                    If strThisMap = "unsupported map" Then
                        isLoadMissionHeaders = False
                        Exit Function
                    End If
                ElseIf InStr(strLine, "TIME") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISHOUR = CInt(strWords(1))
                ElseIf InStr(strLine, "CloudType") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISCLOUDTYPE = CInt(strWords(1))
                ElseIf InStr(strLine, "CloudHeight") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISCLOUDHEIGHT = CInt(strWords(1))
                ElseIf InStr(strLine, "Year") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISYEAR = CInt(strWords(1))
                ElseIf InStr(strLine, "Month") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISMONTH = CInt(strWords(1))
                ElseIf InStr(strLine, "Day") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISDAY = CInt(strWords(1))
                ElseIf InStr(strLine, "WindDirection") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISWINDDIRECTION = CDbl(strWords(1))
                ElseIf InStr(strLine, "WindSpeed") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISWINDSPEED = CDbl(strWords(1))
                ElseIf InStr(strLine, "Gust") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISWINDGUST = CInt(strWords(1))
                ElseIf InStr(strLine, "Turbulence") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    MISWINDTURBULENCE = CInt(strWords(1))
                ElseIf InStr(strLine, " Bigship ") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    RESPAWNBIGSHIP = CInt(strWords(1))
                ElseIf InStr(strLine, " Ship ") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    RESPAWNSHIP = CInt(strWords(1))
                ElseIf InStr(strLine, " Aeroanchored ") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    RESPAWNAEROANCHORED = CInt(strWords(1))
                ElseIf InStr(strLine, " Artillery ") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    RESPAWNARTILLERY = CInt(strWords(1))
                ElseIf InStr(strLine, " Searchlight ") > 0 Then
                    strWords = Split(Trim(strLine), " ")
                    RESPAWNSEARCHLIGHT = CInt(strWords(1))
                End If

                strLine = srMissionMA.ReadLine()
                ' ReadLine returns Nothing at end of file, which ends the scan even if no marker
                ' was found.
                If strLine Is Nothing Then Exit Do

            Loop

            Exit Function

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.isLoadMissionHeaders: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            ' Returning False here makes subLoadEnvironment stop before any database insert.
            isLoadMissionHeaders = False
        End Try

    End Function

End Module
