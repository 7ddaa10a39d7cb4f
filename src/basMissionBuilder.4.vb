' Turns the pilots captured in the last mission into reconnaissance gains for their own side's
' objectives. It first reads MissionData to find the mission before the newest one. It then joins
' the captured pilots of strLastMissionName with objective rows of that earlier mission. For each
' pilot a random roll marks the capture as Captured/Resisted or Captured/Yielded. A pilot who
' yields gets a campaign log notice and raises Recon_Percent on matching ObjMissionData rows.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module basMissionBuilder

    ''' <summary>
    ''' item indexes User() for the settings and database provider, and is passed to every database
    ''' and notice call.
    ''' </summary>
    Public Sub subInterrogateCapturedPilots(ByVal item As Integer)

        Dim FromX As Double
        Dim fromY As Double
        Dim AirbaseID As Integer
        Dim Bonus1 As Integer
        Dim HQProbabilityResist As Integer
        Dim HqProbIntel As Integer
        Dim ProbabilityResist As Integer
        Dim ProbabilityIntel As Integer
        Dim InterrogateYieldsRecon As Integer
        Dim PrevDateTime As String
        'UPGRADE_WARNING: Dim has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F66D47"'
        Dim rsLastMissionData As New Recordset
        Dim rsLastPilotsCaptured As New Recordset
        Dim SQLQuery As String
        Dim PrevMission As String
        Dim PilotID As String
        Dim LogNation As String
        Dim LocationName As String
        Dim DateTimeString As String
        Dim GroupLabel As String
        Dim TransportGroup As String

        Try
            ' A CS_Captured_Pilot_Interrogations value of 0 turns the feature off, and an
            ' uninitialized campaign has nothing to interrogate.
            If CS_Captured_Pilot_Interrogations = 0 Or Not User(item).IsCampaignInitialized Then
                Exit Sub
            End If
            ' These are fixed tuning values: a 25 cutoff for resisting, and intel gains from 20 up
            ' to 100 skewed by an exponent of 4.
            HqProbIntel = 25
            HQProbabilityResist = 20
            Bonus1 = 100
            InterrogateYieldsRecon = 4

            ' Get the name of the previous mission.
            SQLQuery = "SELECT * FROM MissionData ORDER BY Mis_Nbr DESC;"
            Call openDBRecordset(item, rsLastMissionData, SQLQuery)
            Dim i As Integer = 0
            ' This reads at most two rows in descending Mis_Nbr order, so PrevMission ends on the
            ' second-newest mission. With one row it stays on the newest, and with none it is
            ' never assigned.
            Do While Not rsLastMissionData.EOF And i < 2
                i += 1
                PrevMission = rsLastMissionData.Fields("Mission_Name").Value
                rsLastMissionData.MoveNext()
            Loop
            rsLastMissionData.Close()


            ' Captured dispositions come from strLastMissionName, but objective positions, groups
            ' and nationality are matched from the PrevMission rows of ObjMissionData.
            SQLQuery = "SELECT * FROM PilotMissionDisposition, PilotMissionData, ObjMissionData " _
            & "WHERE PilotMissionDisposition.Mission = '" & Replace(strLastMissionName, "'", "''") & "' " _
            & "AND PilotMissionDisposition.Disposition = 'Captured' " _
            & "AND PilotMissionDisposition.Mission = PilotMissionData.Mission " _
            & "AND ObjMissionData.Mission_Name = '" & Replace(PrevMission, "'", "''") & "' " _
            & "AND PilotMissionDisposition.Pilot = PilotMissionData.Pilot " _
            & "AND PilotMissionData.ObjGroup = ObjMissionData.Obj_Group_Name;"
            Call openDBRecordset(item, rsLastPilotsCaptured, SQLQuery)
            ' Randomize seeds Rnd from the system timer, so the rolls differ on each run.
            Randomize()

            ' cycle through all the record
            Do While Not rsLastPilotsCaptured.EOF
                ' Under the non-MySQL provider the joined tables share a Pilot column, so the
                ' field has to be named with its table.
                If User(item).DatabaseProvider = "mysql" Then
                    PilotID = rsLastPilotsCaptured.Fields("Pilot").Value
                Else
                    PilotID = rsLastPilotsCaptured.Fields("PilotMissionData.Pilot").Value
                End If
                ' Determine if the captured pilot resists giving intelligence
                ProbabilityResist = CInt(100 * Rnd())

                ' Rnd() is in [0,1), so the roll is 0 to 100. Rolls below 25 (about one in four)
                ' mean the pilot resists and nothing else happens for that pilot.
                If ProbabilityResist < HqProbIntel Then
                    ' captured pilots resist and yield no information.
                    SQLQuery = "UPDATE PilotMissionDisposition SET Disposition = 'Captured/Resisted' WHERE " _
                    & "Mission = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                    & "Pilot = '" & Replace(PilotID, "'", "''") & "';"
                    Call ExecuteDBCommand(item, SQLQuery, True)
                Else
                    ' captured pilots yield information.
                    SQLQuery = "UPDATE PilotMissionDisposition SET Disposition = 'Captured/Yielded' WHERE " _
                    & "Mission = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                    & "Pilot = '" & Replace(PilotID, "'", "''") & "';"
                    Call ExecuteDBCommand(item, SQLQuery, True)

                    ' set the last X/Y to the flight's last capture location
                    FromX = rsLastPilotsCaptured.Fields("Start_X_Axis").Value
                    fromY = rsLastPilotsCaptured.Fields("Start_Y_Axis").Value
                    TransportGroup = rsLastPilotsCaptured.Fields("Transporting_Group").Value

                    ' Write this to the campaign log
                    PrevDateTime = rsLastPilotsCaptured.Fields("EventTime").Value
                    LocationName = strAirbaseName(item, modMissionAnalyzer.strThisMap, FromX, fromY, AirbaseID)
                    DateTimeString = DT2SN(dtLastMissionStart)
                    ' When no airbase matches the capture point, the log gives rounded coordinates
                    ' instead of a base name.
                    If LocationName = NOMATCHINGBASE Then
                        LogNation = strAlignment(rsLastPilotsCaptured.Fields("Obj_Nationality").Value) & " pilot " & PilotID & " of " & rsLastPilotsCaptured.Fields("Unit_Name").Value & " was captured at time " & PrevDateTime & " " & "and yielded intelligence for location (" & Math.Round(FromX) & ", " & Math.Round(fromY) & ")."
                    Else
                        LogNation = strAlignment(rsLastPilotsCaptured.Fields("Obj_Nationality").Value) & " pilot " & PilotID & " of " & rsLastPilotsCaptured.Fields("Unit_Name").Value & " was captured at time " & PrevDateTime & " " & "and yielded intelligence about " & LocationName & "."
                    End If

                    ' The notice is labelled with the other side's letter: "r" pilots give "g",
                    ' and every other nationality gives "r".
                    If rsLastPilotsCaptured.Fields("Obj_Nationality").Value = "r" Then
                        GroupLabel = "g"
                    Else
                        GroupLabel = "r"
                    End If
                    ' Left caps the text at 254 characters, so a long unit name can cut off the
                    ' end of the sentence.
                    Call subCampaignNotice(item, strThisMissionMap, DateTimeString, GroupLabel, Left(LogNation, 254)) 'campaign log messages are limited to 254 characters

                    ' The gain is 20 + 80·r⁴. For example, r = 0.5 gives 20 + 80·0.0625 = 25, and
                    ' r = 0.9 gives 20 + 52.49 ≈ 72. Most rolls land near 20.
                    ProbabilityIntel = CInt(HQProbabilityResist + (Bonus1 - HQProbabilityResist) * ((Rnd()) ^ InterrogateYieldsRecon))
                    ' An Independent pilot raises recon on every same-nationality objective within
                    ' a circle around the capture point. The squared distance is compared with
                    ' (CS_Control_Radius·100)², so the radius is CS_Control_Radius×100 map units.
                    If TransportGroup = "Independent" Then
                        If User(item).DatabaseProvider = "mysql" Then
                            ' The IF caps the result at 100. With Recon_Percent 90 and a gain of
                            ' 25, 90 > 75, so it becomes 100 instead of 115.
                            SQLQuery = "UPDATE ObjMissionData SET Recon_Percent = IF(Recon_Percent > 100-" & ProbabilityIntel & ", 100,Recon_Percent+" & ProbabilityIntel & ") WHERE " _
                            & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                            & "Obj_Nationality = '" & rsLastPilotsCaptured.Fields("Obj_Nationality").Value & "' AND " _
                            & "(Start_X_Axis - " & FromX & ")*(Start_X_Axis - " & FromX & ") + " _
                            & "(Start_Y_Axis - " & fromY & ")*(Start_Y_Axis - " & fromY & ") < " _
                            & CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"
                        Else
                            SQLQuery = "UPDATE ObjMissionData SET Recon_Percent = IIF(Recon_Percent > 100-" & ProbabilityIntel & ", 100,Recon_Percent+" & ProbabilityIntel & ") WHERE " _
                            & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                            & "Obj_Nationality = '" & rsLastPilotsCaptured.Fields("Obj_Nationality").Value & "' AND " _
                            & "(Start_X_Axis - " & FromX & ")*(Start_X_Axis - " & FromX & ") + " _
                            & "(Start_Y_Axis - " & fromY & ")*(Start_Y_Axis - " & fromY & ") < " _
                            & CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"
                        End If
                    Else
                        ' Pilots flying in a group give half the gain, and CInt rounds halves to
                        ' even, so 25 becomes 12. Only rows carried by that group, or the group's
                        ' own row, are raised.
                        ProbabilityIntel = CInt(ProbabilityIntel / 2) ' smaller probability for intel for flight members
                        If User(item).DatabaseProvider = "mysql" Then
                            SQLQuery = "UPDATE ObjMissionData SET Recon_Percent = IF(Recon_Percent > 100-" & ProbabilityIntel & ", 100,Recon_Percent+" & ProbabilityIntel & ") WHERE " _
                            & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                            & "Obj_Nationality = '" & rsLastPilotsCaptured.Fields("Obj_Nationality").Value & "' AND " _
                            & "(Transporting_Group = '" & Replace(TransportGroup, "'", "''") & "' OR " _
                            & "Obj_Group_Name = '" & Replace(TransportGroup, "'", "''") & "');"
                        Else
                            SQLQuery = "UPDATE ObjMissionData SET Recon_Percent = IIF(Recon_Percent > 100-" & ProbabilityIntel & ", 100,Recon_Percent+" & ProbabilityIntel & ") WHERE " _
                            & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " _
                            & "Obj_Nationality = '" & rsLastPilotsCaptured.Fields("Obj_Nationality").Value & "' AND " _
                            & "(Transporting_Group = '" & Replace(TransportGroup, "'", "''") & "' OR " _
                            & "Obj_Group_Name = '" & Replace(TransportGroup, "'", "''") & "');"
                        End If
                    End If
                    ' Both branches build SQLQuery, so one execution serves either update.
                    Call ExecuteDBCommand(item, SQLQuery, True)
                End If

                rsLastPilotsCaptured.MoveNext()

            Loop
            rsLastPilotsCaptured.Close()
            ' Return leaves before the Catch block, once the recordset has been closed normally.
            Return

        Catch ex As Exception
            ' Errors are shown to the user instead of being rethrown. The captured-pilot recordset
            ' is closed only when its State shows it is still open.
            MessageBox("basMissionBuilder.subInterrogateCapturedPilots: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            If rsLastPilotsCaptured.State > 0 Then
                rsLastPilotsCaptured.Close()
            End If
        End Try
    End Sub

End Module
