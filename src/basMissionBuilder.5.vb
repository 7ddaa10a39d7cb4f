' For each captured AI crew member held in hashCapturedAICrew, rolls whether the interrogation
' succeeds, and on success reads the crew's flight from ObjMissionData and posts a campaign notice
' to the opposing side. It then raises Recon_Percent on last-mission rows, capped at 100. The
' database must hold at least one MissionData row, and the crew hashtable must be filled before
' the call. Any exception is reported in a message box, and the Finally block closes the object
' recordset if an error left it open.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module basMissionBuilder

    Public Sub subInterrogateCapturedAIPilots(ByVal item As Integer)
        ' Writes briefings captured info for each captured AI pilot.

        ' Local variables
        Dim rsData As New ADODB.Recordset
        Dim rsObjData As New ADODB.Recordset
        Dim strSQL As String
        Dim strMissionName As String
        Dim strBriefString() As String
        Dim strBriefString2 As String
        Dim strSide As String
        Dim strText As String
        Dim strMissionDate As String
        Dim strCaptor As String
        Dim strPrisoner As String
        Dim intACTypeNum As Integer
        Dim strEventTime As String
        Dim dblXPos As Double
        Dim dblYPos As Double
        Dim intFly As Integer
        Dim intPilot As Integer
        Dim bytRndNum As Integer
        Dim intRchMin As Integer
        Dim intReachMax As Integer
        Dim bytProbThresh As Integer
        Dim sgnReconExp As Integer
        Dim i As Integer
        Dim strTransport As String

        Dim objCrew As AICrewCapture

        Try
            ' Start with error handling.
            If CS_Captured_Pilot_Interrogations = 0 Or Not User(item).IsCampaignInitialized Then Exit Sub ' Interrogations turned off.

            bytProbThresh = 25 ' Percent threshold a random roll must reach for a pilot to reveal a location on interrogation.
            intRchMin = 20 ' Minimum recon percent gain.
            intReachMax = 100 ' Max recon percent gain.
            sgnReconExp = 4 ' Exponent of how fast the gain falls to min.

            strSQL = "SELECT * FROM MissionData ORDER BY Mis_Nbr DESC;"
            Call openDBRecordset(item, rsData, strSQL)
            ' Use second last record, as last record is the data for this mission (mission data is updated at time of briefing).
            i = 0
            ' Reads at most the two newest rows. strMissionName ends as the second row's name, or
            ' the newest one if only one row exists.
            Do While rsData.EOF = False And i < 2
                i = i + 1
                strMissionName = rsData.Fields("Mission_Name").Value
                rsData.MoveNext()
            Loop
            rsData.Close()

            Randomize() ' Randomize probability seed.

            ' Hashtable enumeration has no defined order, so notices for several prisoners may be
            ' posted in any order.
            Dim objEnum As IDictionaryEnumerator = hashCapturedAICrew.GetEnumerator
            Do While objEnum.MoveNext
                objCrew = CType(objEnum.Value, AICrewCapture)

                ' FIRST WORK OUT WHO THE CAPTOR AND PRISONER WERE
                strBriefString = Split(objCrew.CrewMember, "(")
                ' CrewMember is split at "(" and the text after it, minus its final character, is
                ' read as a number; 0 means the pilot and anything else a crew member. For example
                ' "x3(0)" gives "0)", then "0", then pilot.
                intPilot = CInt(Microsoft.VisualBasic.Left(strBriefString(1), Len(strBriefString(1)) - 1))
                If intPilot = 0 Then
                    strPrisoner = " pilot "
                Else
                    strPrisoner = " crew member "
                End If
                ' The last character before "(" is read as a single digit. It is 0-based, so it is
                ' shown one higher as the airframe number: 3 becomes airframe 4.
                intFly = CInt(Microsoft.VisualBasic.Right(strBriefString(0), 1))

                ' 6F - Write to Campaign Notices
                intFly = intFly + 1
                ' CInt(100 * Rnd) yields 0 to 100, so a roll of 25 or more, roughly three times in
                ' four, lets the prisoner talk.
                bytRndNum = CInt(100.0 * VB.Rnd)
                If bytRndNum >= bytProbThresh Then

                    strSQL = "SELECT * FROM ObjMissionData " & "WHERE ObjMissionData.Mission_Name = '" & Replace(strMissionName, "'", "''") & "' AND " & _
                    "ObjMissionData.Obj_Group_Name = '" & Replace(objCrew.Flight, "'", "''") & "';"
                    Call openDBRecordset(item, rsObjData, strSQL)
                    ' Position and transport data come from the first row matching the crew's
                    ' flight group in the mission read above.
                    dblXPos = rsObjData.Fields("Start_X_Axis").Value
                    dblYPos = rsObjData.Fields("Start_Y_Axis").Value
                    strTransport = rsObjData.Fields("Transporting_Group").Value

                    strEventTime = objCrew.EventTime
                    ' The flight's start position is matched to a named airbase. If no base is
                    ' found, the notice below reports raw coordinates instead.
                    strCaptor = strAirbaseName(item, strThisMap, dblXPos, dblYPos, intACTypeNum)

                    strText = " " & LCase(strSkillText(rsObjData.Fields("Skill").Value)) & " "

                    ' Can't use SP to get time due to caching.
                    strMissionDate = DT2SN(dtLastMissionStart)
                    ' Coordinates are rounded to whole units for the notice text.
                    If strCaptor = NOMATCHINGBASE Then
                        strBriefString2 = strAlignment(rsObjData.Fields("Obj_Nationality").Value) & strText & strPrisoner & " of " & _
                        rsObjData.Fields("Unit_Name").Value & " (airframe " & intFly & ")" & _
                        " was captured at time " & strEventTime & " " & _
                        "and yielded intelligence for location (" & Math.Round(dblXPos) & ", " & Math.Round(dblYPos) & ")."
                    Else

                        strBriefString2 = strAlignment(rsObjData.Fields("Obj_Nationality").Value) & strText & strPrisoner & " of " & _
                        rsObjData.Fields("Unit_Name").Value & " (airframe " & intFly & ")" & _
                        " was captured at time " & strEventTime & " " & _
                        "and yielded intelligence " & _
                        "about " & strCaptor & "."
                    End If

                    ' The notice goes to the captor's side, the opposite nationality: "r" units
                    ' inform "g", and all others inform "r".
                    If rsObjData.Fields("Obj_Nationality").Value = "r" Then
                        strSide = "g"
                    Else : strSide = "r"
                    End If

                    ' Notice text is cut to its first 254 characters.
                    Call subCampaignNotice(item, strThisMissionMap, strMissionDate, strSide, Microsoft.VisualBasic.Left(strBriefString2, 254))

                    ' Gain is 20 + 80 * Rnd^4, which skews toward the minimum. Rnd = 0.5 gives 20
                    ' + 80 * 0.0625 = 25, and Rnd = 0.9 gives 20 + 52.488, which rounds to 72.
                    bytRndNum = CInt(intRchMin + (intReachMax - intRchMin) * (VB.Rnd ^ sgnReconExp))

                    ' An independent group raises recon on every same-nationality row within
                    ' CS_Control_Radius * 100 units of the start point. Squared distances are
                    ' compared, so no square root is needed; a radius of 10 gives a limit of
                    ' 1,000,000, or 1000 units. IF and IIF keep the value at no more than 100: a
                    ' current 90 with gain 25 becomes 100, not 115.
                    If strTransport = "Independent" Then
                        If User(item).DatabaseProvider = "mysql" Then
                            ' MySQL
                            strSQL = "UPDATE ObjMissionData SET " & "Recon_Percent = IF(Recon_Percent > 100-" & CStr(bytRndNum) & ", 100," & "Recon_Percent+" & CStr(bytRndNum) & ") " & _
                            "WHERE " & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                            "Obj_Nationality = '" & Replace(CStr(rsObjData.Fields("Obj_Nationality").Value), "'", "''") & "' AND " & _
                            "(" & "Start_X_Axis - " & dblXPos & ")*(Start_X_Axis - " & dblXPos & ") + " & _
                            "(" & "Start_Y_Axis - " & dblYPos & ")*(Start_Y_Axis - " & dblYPos & ") < " & _
                            CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"
                        Else
                            ' Access
                            strSQL = "UPDATE ObjMissionData SET " & "Recon_Percent = IIF(Recon_Percent > 100-" & CStr(bytRndNum) & ", 100," & "Recon_Percent+" & CStr(bytRndNum) & ") " & _
                            "WHERE " & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                            "Obj_Nationality = '" & Replace(CStr(rsObjData.Fields("Obj_Nationality").Value), "'", "''") & "' AND " & _
                            "(" & "Start_X_Axis - " & dblXPos & ")*(Start_X_Axis - " & dblXPos & ") + " & _
                            "(" & "Start_Y_Axis - " & dblYPos & ")*(Start_Y_Axis - " & dblYPos & ") < " & _
                            CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"
                        End If
                    Else

                        ' Halve the gain for the whole transported group.
                        bytRndNum = CInt(bytRndNum / 2)

                        ' A transported group or its transporter gets half the gain, using
                        ' banker's rounding, so 25 becomes CInt(12.5) = 12. The update matches
                        ' rows whose Transporting_Group or Obj_Group_Name equals the transport
                        ' name, so the whole convoy gains together.
                        If User(item).DatabaseProvider = "mysql" Then
                            ' MySQL
                            strSQL = "UPDATE ObjMissionData SET " & "Recon_Percent = IF(Recon_Percent > 100-" & CStr(bytRndNum) & ", 100," & "Recon_Percent+" & CStr(bytRndNum) & ") " & _
                            "WHERE " & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                            "Obj_Nationality = '" & Replace(CStr(rsObjData.Fields("Obj_Nationality").Value), "'", "''") & "' AND " & _
                            "(Transporting_Group = '" & Replace(strTransport, "'", "''") & "' OR " & _
                            "Obj_Group_Name = '" & Replace(strTransport, "'", "''") & "');"
                        Else
                            ' Access
                            strSQL = "UPDATE ObjMissionData SET " & "Recon_Percent = IIF(Recon_Percent > 100-" & CStr(bytRndNum) & ", 100," & "Recon_Percent+" & CStr(bytRndNum) & ") " & _
                            "WHERE " & "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                            "Obj_Nationality = '" & Replace(CStr(rsObjData.Fields("Obj_Nationality").Value), "'", "''") & "' AND " & _
                            "(Transporting_Group = '" & Replace(strTransport, "'", "''") & "' OR " & _
                            "Obj_Group_Name = '" & Replace(strTransport, "'", "''") & "');"
                        End If
                    End If
                    ' The same statement text is run for either provider; only the IF or IIF
                    ' spelling differs between them.
                    Call ExecuteDBCommand(item, strSQL, True)

                    ' Closed inside the success branch because the next prisoner reopens the same
                    ' recordset object.
                    rsObjData.Close()
                End If
            Loop

        Catch excError As Exception

            ' Err.Number and Err.Description reflect the caught exception.
            MessageBox("basMissionBuilder.subInterrogateCapturedAIPilots: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)

        Finally
            ' State above 0 means the recordset is still open, which happens when an exception
            ' struck between opening and closing it.
            If rsObjData.State > 0 Then rsObjData.Close()
        End Try

    End Sub

End Module
