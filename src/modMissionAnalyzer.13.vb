' Reads pilot data from the mission log into hashPilotRecord, which is keyed by pilot name.
' subSeatOccupied handles seat-occupation lines. It works out the pilot, aircraft, seat and group,
' creates or refreshes that pilot's record, may set or clear strHostPilot, and adds the group to
' the confirmed human recon or supply-drop lists. subGatherScores handles a score block that
' starts at a line holding "Name:". It reads the following lines from srLogMA up to a dashed
' separator and copies each recognised tally into the record stored for that pilot. A non-host
' name with no record is rejected there, so its record must be created earlier, for example by
' subSeatOccupied. Both methods report exceptions through basMess.MessageBox and do not rethrow.
Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Expects strLine to be the header line with "Name:" and srLogMA to be positioned just after
    ''' it. Because strLine is ByRef, on return it holds the separator line, Nothing, or the line
    ''' that raised an error, and the caller's loop resumes from there.
    ''' </summary>
    Private Sub subGatherScores(ByRef strLine As String)
        Dim strLineParts() As String
        Dim strPilot As String = ""
        Dim strStatus As String = ""

        Dim FB_Score As Integer = 0
        Dim Aircraft As Integer = 0
        Dim StaticAircraft As Integer = 0
        Dim Tank As Integer = 0
        Dim Car As Integer = 0
        Dim Artillery As Integer = 0
        Dim AAA As Integer = 0
        Dim Wagon As Integer = 0
        Dim Ship As Integer = 0
        Dim F_Aircraft As Integer = 0
        Dim F_StaticAircraft As Integer = 0
        Dim F_Tank As Integer = 0
        Dim F_Car As Integer = 0
        Dim F_Artillery As Integer = 0
        Dim F_AAA As Integer = 0
        Dim F_Wagon As Integer = 0
        Dim F_Ship As Integer = 0
        Dim Bullets As Integer = 0
        Dim BulletsHit As Integer = 0
        Dim BulletsHitAir As Integer = 0
        Dim Rockets As Integer = 0
        Dim RocketsHit As Integer = 0
        Dim Bombs As Integer = 0
        Dim BombsHit As Integer = 0

        Dim strPilotTag As String
        Dim strUnitInsert As String

        Dim iCountStartPosition As Integer

        Dim prPilotRecord As Pilot_Record

        Try
            strLineParts = Nothing

            strLineParts = strLogFields(strLine)

            ' The pilot name is everything after the five characters of "Name:". If the header has
            ' no "Name:", InStr returns 0 and the name is taken from character 5 onward.
            iCountStartPosition = InStr(strLine, "Name:") + 5

            strPilot = Mid(strLine, iCountStartPosition)

            ' "\t" here is the two-character text backslash-t, not a tab. It and apostrophes are
            ' removed so the name matches the keys stored by subSeatOccupied.
            strPilot = Replace(Replace(strPilot, "\t", ""), "'", "")

            strPilot = Trim(strPack(strPilot))

            ' The host pilot's record is loaded only when it is present, so an unknown host name
            ' never triggers the message below.
            If strPilot <> strHostPilot Then
                ' A non-host pilot must already have a record. Otherwise the method returns with
                ' strLine unchanged, and the tally lines are left for the caller to read.
                If hashPilotRecord.ContainsKey(strPilot) Then
                    prPilotRecord = hashPilotRecord(strPilot)
                Else
                    basMess.MessageBox("modMissionAnalyzer.subGatherScores: unknown pilot " & strPilot, MsgBoxStyle.Information)
                    Exit Sub
                End If
            ElseIf hashPilotRecord.ContainsKey(strPilot) Then
                prPilotRecord = hashPilotRecord(strPilot)
            End If

            strLine = srLogMA.ReadLine()

            ' The loop stops at a line containing the dashed separator or at the end of the log.
            Do Until strLine Is Nothing OrElse InStr(strLine, "---------------") > 0
                strLineParts = Nothing
                ' Each tally line is split on ":". The trimmed first part is the tag and part 1 is
                ' the value. A matched tag on a line with no ":" puts index 1 out of range and
                ' ends the block through the Catch.
                strLineParts = Split(Trim(strLine), ":")
                strPilotTag = Trim(strLineParts(0))
                ' Tags are tested by substring in this order, and the first match wins, so any tag
                ' containing "Score" is taken as the score. Tags that match no branch are skipped
                ' without error.
                If InStr(strPilotTag, "Score") Then
                    prPilotRecord.FBScore = Trim(strPack(strLineParts(1)))

                ElseIf InStr(strPilotTag, "State") Then ' do nothing

                ElseIf InStr(strPilotTag, "Enemy Aircraft") Then
                    prPilotRecord.E_Air = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Static Aircraft") Then
                    prPilotRecord.E_StaticAir = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Tank") Then
                    prPilotRecord.E_Tank = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Car") Then
                    prPilotRecord.E_Car = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Artillery") Then
                    prPilotRecord.E_Artillery = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy AAA") Then
                    prPilotRecord.E_AAA = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Wagon") Then
                    prPilotRecord.E_Wagon = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Enemy Ship") Then
                    prPilotRecord.E_Ship = Trim(strPack(strLineParts(1)))

                ElseIf InStr(strPilotTag, "Friend Aircraft") Then
                    prPilotRecord.F_Air = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Static Aircraft") Then
                    prPilotRecord.F_StaticAir = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Tank") Then
                    prPilotRecord.F_Tank = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Car") Then
                    prPilotRecord.F_Car = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Artillery") Then
                    prPilotRecord.F_Artillery = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend AAA") Then
                    prPilotRecord.F_AAA = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Wagon") Then
                    prPilotRecord.F_Wagon = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Friend Ship") Then
                    prPilotRecord.F_Ship = Trim(strPack(strLineParts(1)))

                ElseIf InStr(strPilotTag, "Fire Bullets") Then
                    prPilotRecord.Bullets = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Hit Bullets") Then
                    ' "Hit Bullets" and "Hit Air Bullets" are not substrings of each other, so
                    ' each reaches its own branch whatever their order.
                    prPilotRecord.BulletsHit = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Hit Air Bullets") Then
                    prPilotRecord.BulletsHitAir = Trim(strPack(strLineParts(1)))

                ElseIf InStr(strPilotTag, "Fire Roskets") Then
                    ' The tag must contain "Fire Roskets" exactly as spelled here to match;
                    ' likewise "Hit Roskets" below.
                    prPilotRecord.Rockets = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Hit Roskets") Then
                    prPilotRecord.RocketsHit = Trim(strPack(strLineParts(1)))


                ElseIf InStr(strPilotTag, "Fire Bombs") Then
                    prPilotRecord.Bombs = Trim(strPack(strLineParts(1)))
                ElseIf InStr(strPilotTag, "Hit Bombs") Then
                    prPilotRecord.BombsHit = Trim(strPack(strLineParts(1)))

                End If
                ' The record is written back after every line, so the hash keeps the values read
                ' so far even if a later line fails.
                hashPilotRecord(strPilot) = prPilotRecord

                strLine = srLogMA.ReadLine()
            Loop
            If strPilot <> strHostPilot Then
                strUnitInsert = "INSERT INTO Pilot_Scores (Mission, Pilot_Name, Pilot_State, Pilot_Score, Enemy_Aircraft, Enemy_Static_Aircraft, Enemy_Tank, Enemy_Car, Enemy_Artillery, Enemy_AAA, Enemy_Wagon, Enemy_Ship, Friend_Aircraft, Friend_Static_Aircraft, Friend_Tank, Friend_Car, Friend_Artillery, Friend_AAA, Friend_Wagon, Friend_Ship, Fire_Bullets, Hit_Bullets, Hit_Air_Bullets, Fire_Rockets, Hit_Rockets, Fire_Bombs, Hit_Bombs) VALUES ('" & StrMissionName & "', '" & strPilot & "', '" & strStatus & "'," & FB_Score & ", " & Aircraft & "," & StaticAircraft & "," & Tank & "," & Car & "," & Artillery & "," & AAA & "," & Wagon & "," & Ship & "," & F_Aircraft & "," & F_StaticAircraft & "," & F_Tank & "," & F_Car & "," & F_Artillery & "," & F_AAA & "," & F_Wagon & "," & F_Ship & "," & Bullets & "," & BulletsHit & "," & BulletsHitAir & "," & Rockets & "," & RocketsHit & "," & Bombs & "," & BombsHit & ")"
            End If
        Catch ex As Exception
            ' The error is shown and not rethrown. strLine then holds the line being processed
            ' when the failure happened.
            basMess.MessageBox("modMissionAnalyzer.subGatherScores: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Handles two line forms: one containing "trying to occupy" and one containing "seat occupied
    ''' by". Each takes the aircraft from the seat token, lets hashDriveable replace it, extracts
    ''' the pilot name, and then updates hashPilotRecord.
    ''' </summary>
    Private Sub subSeatOccupied(ByVal strLine As String)
        Dim iPosition As Integer
        Dim rsAnalysis As New ADODB.Recordset

        Dim strGroup As String

        Dim iCurrentPosition As Integer
        Dim strLineParts() As String
        Dim strAircraft, strPilot, strSeat As String
        Dim puprPilotRecord As Pilot_Record

        Try
            strLineParts = strLogFields(strLine)

            If InStr(strLine, "trying to occupy") > 0 Then
                ' In this form the seat token, which carries a "(n)" suffix, is the last field.
                strAircraft = strLineParts(UBound(strLineParts))
                ' In this form the seat is the last token; keep it where the code below reads it.
                strLineParts(1) = strAircraft
                strSeat = strAircraft
                ' The aircraft is the token text before "(". A token without "(" gives Left a
                ' length of -1, which raises and ends in the Catch.
                strAircraft = Left(strAircraft, InStr(strAircraft, "(") - 1)
                strGroup = getGroupName(strAircraft, True)
                ' hashDriveable is keyed on the aircraft name minus its last character. When a key
                ' is found, the mapped value replaces both aircraft and seat, and the group is
                ' looked up again with False.
                If hashDriveable.ContainsKey(Left(strAircraft, Len(strAircraft) - 1)) = True Then
                    strAircraft = hashDriveable(Left(strAircraft, Len(strAircraft) - 1))
                    strSeat = strAircraft
                    strGroup = getGroupName(strAircraft, False)
                End If
                ' The name runs from character 10 to just before the last " is trying to occupy
                ' seat ". For example, if that phrase starts at 25, iPosition is 24 and Mid takes
                ' 15 characters.
                iCurrentPosition = 10
                iPosition = InStrRev(strLine, " is trying to occupy seat ") - 1
                strPilot = Mid(strLine, iCurrentPosition, iPosition - iCurrentPosition + 1)
                strPilot = Trim(Replace(strPilot, "'", ""))
                ' In this form only seats in the host alignment's flight are recorded. Any other
                ' group returns before a record is touched.
                If strGroup <> frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                    Exit Sub
                End If
            Else
                strAircraft = Trim(strLineParts(1))
                strSeat = strAircraft
                strAircraft = Left(strAircraft, InStr(strAircraft, "(") - 1)
                strGroup = getGroupName(strAircraft, True)
                If hashDriveable.ContainsKey(Left(strAircraft, Len(strAircraft) - 1)) = True Then
                    strAircraft = hashDriveable(Left(strAircraft, Len(strAircraft) - 1))
                    strSeat = strAircraft
                    strGroup = getGroupName(strAircraft, False)
                End If
                ' For example, a keyword at 12 gives a start of 29. The name ends before the last
                ' " at ", so " at " at 40 gives iPosition 39 and an 11-character name.
                iCurrentPosition = InStr(strLine, "seat occupied by") + 17  ' After keyword
                iPosition = InStrRev(strLine, " at ") - 1
                strPilot = Mid(strLine, iCurrentPosition, iPosition - iCurrentPosition + 1)
                strPilot = Trim(Replace(strPilot, "'", ""))
            End If

            ' On a pilot's first sighting a fresh record is built. inControl is set only when the
            ' raw seat contains "(0)".
            If hashPilotRecord.ContainsKey(strPilot) = False Then
                subInitializePilotRecord(puprPilotRecord)
                puprPilotRecord.Pilot_Status = "In Cockpit"
                puprPilotRecord.EventTime = strLineParts(0)
                puprPilotRecord.Pilot_Name = strPilot
                puprPilotRecord.Pilot_Aircraft = strAircraft
                puprPilotRecord.Pilot_Seat = strSeat
                puprPilotRecord.Raw_Seat = strLineParts(1)
                If InStr(strLineParts(1), "(0)") > 0 Then
                    puprPilotRecord.inControl = True
                End If
                hashPilotRecord(strPilot) = puprPilotRecord
                ' When CS_Create_Host_Seat is 1, a new pilot whose aircraft, minus its last
                ' character, equals the host alignment's flight becomes strHostPilot.
                If CS_Create_Host_Seat = 1 And Left(strAircraft, Len(strAircraft) - 1) = frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                    strHostPilot = strPilot
                End If
            Else
                ' This lookup runs on the name that may already be mapped, so a mapped value that
                ' is itself a key is mapped once more.
                If hashDriveable.ContainsKey(Left(strAircraft, Len(strAircraft) - 1)) = True Then
                    strAircraft = hashDriveable(Left(strAircraft, Len(strAircraft) - 1))
                    strSeat = strAircraft
                    strGroup = getGroupName(strAircraft, False)
                End If
                puprPilotRecord = hashPilotRecord(strPilot)
                ' A change of aircraft rebuilds the record through subInitializePilotRecord, as
                ' for a new pilot, and recomputes inControl from the seat.
                If puprPilotRecord.Pilot_Aircraft <> strAircraft Then
                    subInitializePilotRecord(puprPilotRecord)
                    puprPilotRecord.Pilot_Status = "In Cockpit"
                    puprPilotRecord.EventTime = strLineParts(0)
                    puprPilotRecord.Pilot_Name = strPilot
                    puprPilotRecord.Pilot_Aircraft = strAircraft
                    puprPilotRecord.Pilot_Seat = strSeat
                    puprPilotRecord.Raw_Seat = strLineParts(1)
                    If InStr(strLineParts(1), "(0)") > 0 Then
                        puprPilotRecord.inControl = True
                    End If
                Else
                    ' For the same aircraft, a "Landed" status is kept. inControl keeps its stored
                    ' value because it is not recomputed in this branch.
                    If puprPilotRecord.Pilot_Status <> "Landed" Then
                        puprPilotRecord.Pilot_Status = "In Cockpit"
                    End If
                    puprPilotRecord.EventTime = strLineParts(0)
                    puprPilotRecord.Pilot_Name = strPilot
                    puprPilotRecord.Pilot_Aircraft = strAircraft
                    puprPilotRecord.Pilot_Seat = strSeat
                    puprPilotRecord.Raw_Seat = strLineParts(1)
                End If
                hashPilotRecord(strPilot) = puprPilotRecord
                ' A host pilot who moves to a different flight stops being the host, so
                ' subGatherScores then requires a stored record for that name.
                If strPilot = strHostPilot And Left(strAircraft, Len(strAircraft) - 1) <> frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                    strHostPilot = ""
                End If
            End If

            ' Each group is added once to a "|"-joined list. Membership matches whole entries, and
            ' it only counts when the human holds seat 0 and CS_Human_Recon_Supply_Flights is 1.
            If puprPilotRecord.inControl And InStr("|" & strAllReconFlights & "|", "|" & strGroup & "|") > 0 And InStr("|" & strConfirmedHumanReconFlights, "|" & strGroup & "|") = 0 And CS_Human_Recon_Supply_Flights = 1 Then
                ' Each confirmed entry is written with a trailing "|", so the membership test
                ' needs only the leading "|" added before the list.
                strConfirmedHumanReconFlights = strConfirmedHumanReconFlights & strGroup & "|"
            End If
            If puprPilotRecord.inControl And InStr("|" & strAllSupplyDropFlights & "|", "|" & strGroup & "|") > 0 And InStr("|" & strConfirmedHumanSupplyDropFlights, "|" & strGroup & "|") = 0 And CS_Human_Recon_Supply_Flights = 1 Then
                strConfirmedHumanSupplyDropFlights = strConfirmedHumanSupplyDropFlights & strGroup & "|"
            End If

        Catch ex As Exception
            ' The exception is shown and swallowed. A record may already be stored in
            ' hashPilotRecord if a later step, such as a Left call, raised.
            basMess.MessageBox("modMissionAnalyzer.subSeatOccupied: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
