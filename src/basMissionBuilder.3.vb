' Resolves the outcome of engineer demolition, supply-drop and paratrooper orders from the last
' mission and writes the results into the campaign tables of the database chosen by item. All
' three routines read module-level mission state (current map, last mission name, sequence number
' and start time), so that state must be set before they are called. Supply dumps created here get
' numeric Supply_Name values, with a leading "-" for leaflet drops, and the demolition routine
' parses those same names back out of "SD_" targets. Failures in any routine are reported in a
' message box and end that routine's loop.
Option Explicit On

Imports ADODB

Partial Module basMissionBuilder

    '********************************************************************************************
    '*
    '* Subroutine to carry out the demolition unit's demolition order
    '*
    '* Arg0 = item number of user making call (who's DB to use)
    '*
    '********************************************************************************************
    Public Sub subPerformDemolitions(ByVal item As Object)

        Dim lngXpos As Double
        Dim lngYpos As Double
        Dim lngXpos1 As Double
        Dim lngYpos1 As Double
        Dim lngDistance As Double
        Dim lngDistance1 As Double
        Dim lngQty As Integer
        Dim lngSuccess As Integer
        Dim strUnit As String
        Dim strUnitNation As String
        Dim strSQL As String
        Dim strTarget As String
        Dim pairs() As String
        Dim str814 As String
        Dim str645 As String
        Dim strSupplyNation As String
        Dim strSupplyType As String
        Dim strSupplyName As String
        ' The three recordsets are reused on every loop pass, so each is closed before it is
        ' opened again; the Catch block relies on State to close only those still open.
        Dim rsMissOrd As New ADODB.Recordset
        Dim rsUnitMission As New ADODB.Recordset
        Dim rsTarget As New ADODB.Recordset
        Dim strThisTarget As String
        Dim strDemoCommander As String

        Try
            ' Seeds the random generator from the timer, so the success rolls below differ on each
            ' run.
            Call Randomize()

            ' Orders come from the map named in modMissionAnalyzer.strThisMap, while the target
            ' tables below are filtered on strThisMissionMap. Targets starting with "AB_" are
            ' excluded here.
            strSQL = "SELECT * FROM Demolition_Orders WHERE Map='" & strSQLquote(modMissionAnalyzer.strThisMap) & "' AND SEQUENCE='" & strSQLquote(modMissionAnalyzer.strLastMissionSequenceNumber) & "' AND LEFT(Demolition_Target,3) <> 'AB_';"
            Call openDBRecordset(item, rsMissOrd, strSQL)
            While rsMissOrd.EOF = False
                strUnit = rsMissOrd.Fields("Demolition_Unit").Value
                strUnitNation = rsMissOrd.Fields("Demolition_Unit_Alignment").Value
                strTarget = rsMissOrd.Fields("Demolition_Target").Value
                strDemoCommander = rsMissOrd.Fields("Commander").Value
                ' With a limit of 2, only the first underscore splits, so "FA_North_Plant" gives
                ' "FA" and "North_Plant". A target with no underscore leaves pairs with one
                ' element, and reading pairs(1) then throws into the Catch, which stops processing
                ' of all remaining orders.
                pairs = Split(strTarget, "_", 2)
                lngSuccess = 0
                ' These coordinates keep their starting values only when no unit row is found, and
                ' in that case lngSuccess stays 0, so neither branch below uses them.
                lngXpos = -888888888#
                lngYpos = -888888888#
                ' Finds the demolition unit's own record for the last mission. Its Quantity acts
                ' as the success gate, and its start position is measured against the target.
                strSQL = "SELECT * FROM ObjMissionData WHERE Obj_Group_Name='" & strSQLquote(strUnit) & "' AND Obj_Nationality='" & strSQLquote(strUnitNation) & "' AND Mission_Name='" & strSQLquote(strLastMissionName) & "';"
                Call openDBRecordset(item, rsUnitMission, strSQL)
                If (rsUnitMission.EOF = False) Then
                    lngSuccess = rsUnitMission.Fields("Quantity").Value
                    strThisTarget = rsUnitMission.Fields("Unit_Name").Value
                    lngXpos = rsUnitMission.Fields("Start_X_Axis").Value
                    lngYpos = rsUnitMission.Fields("Start_Y_Axis").Value
                End If
                ' Rnd() is in [0,1), so after CInt rounding the roll is an integer from 0 to 100.
                ' With intDemolitionSuccess = 70, a roll of 70 succeeds and a roll of 71 fails.
                lngQty = CInt(100# * Rnd())
                ' Success needs a surviving unit (Quantity > 0) and a roll no higher than the
                ' threshold. If the unit's Quantity is 0, the order is dropped silently, with no
                ' notice.
                If lngSuccess > 0 And lngQty <= intDemolitionSuccess Then
                    lngXpos1 = -111111111#
                    lngYpos1 = -111111111#
                    ' The distance starts very large, so a target row that cannot be found keeps
                    ' the range test below from passing. It also serves as the starting minimum
                    ' for the supply-drop search.
                    lngDistance = 999999999#
                    lngDistance1 = lngDistance
                    ' Each case only prepares the UPDATE text in strSQL plus the ActionData object
                    ' name (str645) and group (str814). Nothing is written until the range check
                    ' after the Select.
                    Select Case pairs(0)
                        Case "RoadB"
                            ' The bridge number must be numeric, because CLng throws on text and
                            ' sends control to the Catch.
                            strSQL = "SELECT * FROM Bridges WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Obj_Name=" & CStr(CLng(pairs(1))) & " AND Obj_Type='Road Bridge';"
                            Call openDBRecordset(item, rsTarget, strSQL)
                            If rsTarget.EOF = False Then
                                lngXpos1 = rsTarget.Fields("X_Axis").Value
                                lngYpos1 = rsTarget.Fields("Y_Axis").Value
                                lngDistance = dblGetDistance(CStr(lngXpos1), CStr(lngYpos1), CStr(lngXpos), CStr(lngYpos))
                            End If
                            rsTarget.Close()
                            ' Obj_State is set to 100 for the matched road bridge.
                            strSQL = "UPDATE Bridges SET Obj_State = 100 WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Obj_Name=" & CStr(CLng(pairs(1))) & " AND Obj_Type='Road Bridge';"
                            str645 = "Bridge" & pairs(1)
                            str814 = "Bridge"
                        Case "RailB"
                            strSQL = "SELECT * FROM Bridges WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Obj_Name=" & CStr(CLng(pairs(1))) & " AND Obj_Type='Railway Bridge';"
                            Call openDBRecordset(item, rsTarget, strSQL)
                            If rsTarget.EOF = False Then
                                lngXpos1 = rsTarget.Fields("X_Axis").Value
                                lngYpos1 = rsTarget.Fields("Y_Axis").Value
                                lngDistance = dblGetDistance(CStr(lngXpos1), CStr(lngYpos1), CStr(lngXpos), CStr(lngYpos))
                            End If
                            rsTarget.Close()
                            strSQL = "UPDATE Bridges SET Obj_State = 100 WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Obj_Name=" & CStr(CLng(pairs(1))) & " AND Obj_Type='Railway Bridge';"
                            str645 = "Bridge" & pairs(1)
                            str814 = "Bridge"
                        Case "FA"
                            ' Factories and fuel tanks are matched by their Location text rather
                            ' than by a number, so pairs(1) is quoted instead of converted.
                            strSQL = "SELECT * FROM Industrial_Installations WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Location='" & strSQLquote(pairs(1)) & "' AND Installation_Type='Factory';"
                            Call openDBRecordset(item, rsTarget, strSQL)
                            If rsTarget.EOF = False Then
                                lngXpos1 = rsTarget.Fields("IA_X").Value
                                lngYpos1 = rsTarget.Fields("IA_Y").Value
                                lngDistance = dblGetDistance(CStr(lngXpos1), CStr(lngYpos1), CStr(lngXpos), CStr(lngYpos))
                            End If
                            rsTarget.Close()
                            ' The factory is marked Destroyed, emptied and stripped of production
                            ' points, and the event is stamped with the mission start in DT2SN
                            ' form.
                            strSQL = "UPDATE Industrial_Installations SET Capacity = 'Empty', Holding = '', Event_Date = '" & modUtilities.DT2SN(dtLastMissionStart) & "', Production_Points = 0, Status = 'Destroyed' WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Location='" & strSQLquote(pairs(1)) & "' AND Installation_Type='Factory';"
                            str645 = "INF_" & pairs(1)
                            str814 = "Infrastructure"
                        Case "FT"
                            strSQL = "SELECT * FROM Industrial_Installations WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Location='" & strSQLquote(pairs(1)) & "' AND Installation_Type='Fuel';"
                            Call openDBRecordset(item, rsTarget, strSQL)
                            If rsTarget.EOF = False Then
                                lngXpos1 = rsTarget.Fields("IA_X").Value
                                lngYpos1 = rsTarget.Fields("IA_Y").Value
                                lngDistance = dblGetDistance(CStr(lngXpos1), CStr(lngYpos1), CStr(lngXpos), CStr(lngYpos))
                            End If
                            rsTarget.Close()
                            ' Fuel installations get Holding = 0 instead of the Capacity/Holding
                            ' text reset used for factories.
                            strSQL = "UPDATE Industrial_Installations SET Holding = 0, Event_Date = '" & modUtilities.DT2SN(dtLastMissionStart) & "', Production_Points = 0, Status = 'Destroyed' WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Location='" & strSQLquote(pairs(1)) & "' AND Installation_Type='Fuel';"
                            str645 = "INF_" & pairs(1)
                            str814 = "Infrastructure"
                        Case "SD"
                            ' The first character is the nationality, and every occurrence of that
                            ' character is then removed to get the name. For example, "R-4" gives
                            ' nation "R" and name "-4", which matches the names built in
                            ' subEstablishSupplyDumps.
                            strSupplyNation = Left(pairs(1), 1)
                            strSupplyName = Replace(pairs(1), strSupplyNation, "")
                            strSQL = "SELECT * FROM Supply_Drops WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Supply_Name='" & strSQLquote(strSupplyName) & "' AND Holding>0 AND Nationality='" & strSQLquote(strSupplyNation) & "';"
                            Call openDBRecordset(item, rsTarget, strSQL)
                            ' Several dumps can share a name and nation. Only those still holding
                            ' supplies are considered, and the one nearest the unit's start
                            ' position supplies the distance and coordinates.
                            While rsTarget.EOF = False
                                lngDistance1 = dblGetDistance(CStr(CDbl(rsTarget.Fields("Drop_X").Value)), CStr(CDbl(rsTarget.Fields("Drop_Y").Value)), CStr(lngXpos), CStr(lngYpos))
                                If lngDistance1 < lngDistance Then
                                    lngDistance = lngDistance1
                                    lngXpos1 = rsTarget.Fields("Drop_X").Value
                                    lngYpos1 = rsTarget.Fields("Drop_Y").Value
                                    strSupplyType = rsTarget.Fields("Nationality").Value
                                End If
                                rsTarget.MoveNext()
                            End While
                            rsTarget.Close()
                            ' The update clears every row with this name and nation, not just the
                            ' nearest one, and it ignores Holding.
                            strSQL = "UPDATE Supply_Drops SET Holding = 0, Recon = 0 WHERE Map='" & strSQLquote(strThisMissionMap) & "' AND Supply_Name='" & strSQLquote(strSupplyName) & "' AND Nationality='" & strSQLquote(strSupplyNation) & "';"
                            str645 = "INF_SupplyDump_" & pairs(1)
                            str814 = "Infrastructure"
                    End Select
                    ' The unit must have started within CS_Control_Radius × 100 of the target.
                    ' Otherwise the order has no effect and produces no notice.
                    If lngDistance < CS_Control_Radius * 100# Then
                        Call ExecuteDBCommand(item, strSQL, True)
                        ' Logs the event with the unit name plus "0" as the acting object,
                        ' coordinates rounded to integers, and the mission end time.
                        strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, X_Axis, Y_Axis, EventTime) VALUES ('" & strSQLquote(str645) & "', '" & str814 & "', 'demolished by', '" & strSQLquote(strUnit & "0") & "', '" & strSQLquote(strUnit) & "', '" & strSQLquote(StrMissionName) & "', '" & CStr(CInt(lngXpos1)) & "', '" & CStr(CInt(lngYpos1)) & "', '" & Format(dtLastMissionEnd, "HH:mm:ss") & "')"
                        Call ExecuteDBCommand(item, strSQL, True)
                    End If
                ElseIf lngSuccess > 0 And lngQty > intDemolitionSuccess Then
                    ' The failure branch turns the target code into readable text for the campaign
                    ' notice. Unknown prefixes fall back to the remainder with underscores shown
                    ' as spaces.
                    Select Case pairs(0)
                        Case "RoadB"
                            strTarget = "Road Bridge " & pairs(1)
                        Case "RailB"
                            strTarget = "Rail Bridge " & pairs(1)
                        Case "FA"
                            strTarget = Replace(pairs(1), "_", " ")
                        Case "FT"
                            strTarget = Replace(pairs(1), "_", " ")
                        Case "SD"
                            strTarget = "Supply Drop" & pairs(1)
                        Case Else
                            strTarget = Replace(pairs(1), "_", " ")
                    End Select
                    ' strSQL is reused here to hold the notice text, not SQL.
                    strSQL = modUtilities.strAlignment(strUnitNation) & " engineer unit " & strThisTarget & " failed to demolish " & strTarget & " as ordered by " & strDemoCommander & " due to faulty explosives."
                    Call subCampaignNotice(item, strThisMissionMap, DT2SN(dtLastMissionStart), strUnitNation, strSQL)
                End If
                ' The unit recordset is opened on every pass, even when no row is found, so it is
                ' closed unconditionally here.
                rsUnitMission.Close()
                rsMissOrd.MoveNext()
            End While
            rsMissOrd.Close()

        Catch ex As Exception
            ' After reporting the error, any recordsets left open by the interrupted pass are
            ' closed.
            Call MessageBox("basMissionBuilder.subPerformDemolitions: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            If rsTarget.State > 0 Then rsTarget.Close()
            If rsUnitMission.State > 0 Then rsUnitMission.Close()
            If rsMissOrd.State > 0 Then rsMissOrd.Close()
        End Try
    End Sub

    '********************************************************************************************
    '*
    '* Add 1 dump per supply drop order
    '*
    '********************************************************************************************
    Public Sub subEstablishSupplyDumps(ByVal item As Integer)

        Dim rsMissDrop As New ADODB.Recordset
        Dim rsSupplyDump As New ADODB.Recordset
        Dim rsCallSign As New ADODB.Recordset
        Dim strcallsign As String
        Dim strSQL As String
        Dim Nation As String
        Dim PilotName As String
        Dim strType As String
        Dim dblSupply_X As Double
        Dim dblSupply_Y As Double
        Dim lngHolding As Integer
        Dim lngETA As Integer
        Dim strSecondaryTime As String
        Dim strSeq As String
        Dim lngNoInDrop As Integer
        Dim strHolding As String
        Dim strAircraft As String
        Dim strNotice As String

        Try
            ' Only orders flagged Drop_Success = 1 for the last mission create dumps.
            strSQL = "SELECT * FROM Supply_Drop_Orders WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND Drop_Success = 1;"
            Call openDBRecordset(item, rsMissDrop, strSQL)
            While Not rsMissDrop.EOF
                Nation = rsMissDrop.Fields("Nationality").Value
                strAircraft = rsMissDrop.Fields("Transport_Flight").Value
                ' Converts the transport flight's group name into its call sign, passing "P" as
                ' the affiliation category, for storage and display.
                strcallsign = modUtilities.Affiliation(item, strAircraft, "P", Nation)
                dblSupply_X = rsMissDrop.Fields("Drop_X").Value
                dblSupply_Y = rsMissDrop.Fields("Drop_Y").Value
                lngHolding = rsMissDrop.Fields("Supply_Holding").Value
                lngETA = rsMissDrop.Fields("Drop_ETA").Value
                lngNoInDrop = 0
                ' Counting is done per nation and map on every pass, after the previous pass's
                ' insert. So two drops by one nation in the same run get consecutive numbers.
                strSQL = "SELECT COUNT(*) AS NExisting FROM Supply_Drops WHERE Nationality = '" & strSQLquote(Nation) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "';"
                Call openDBRecordset(item, rsSupplyDump, strSQL)
                If rsSupplyDump.EOF = False Then
                    ' The new dump's name is the count plus one. With 3 existing rows it becomes
                    ' "4". The integer is converted implicitly to text.
                    strHolding = rsSupplyDump.Fields("NExisting").Value + 1
                Else
                    strHolding = 1
                End If
                strType = "supply (" & CStr(lngHolding) & " litres)"
                ' A negative holding marks a leaflet drop: the name becomes "-4", and the notice
                ' reports the absolute value as packs.
                If lngHolding < 0 Then
                    strHolding = "-" & strHolding
                    strType = "leaflets (" & CStr(Math.Abs(lngHolding)) & " packs)"
                End If
                rsSupplyDump.Close()
                ' With fog of war on, the dump is stamped with the current mission's sequence
                ' instead of the last mission's.
                If modCfg.User(item).chkFogOfWar Then
                    strSeq = strThisMissionSequenceNumber
                Else
                    strSeq = modMissionAnalyzer.strLastMissionSequenceNumber
                End If
                ' Initial_Holding and Holding both start at the dropped amount. Recon starts at 0
                ' because lngNoInDrop is never changed.
                strSQL = "INSERT INTO Supply_Drops(Map,Sequence,Transport_Unit,Supply_Name,Nationality,Initial_Holding,Holding,Drop_X,Drop_Y,Recon) VALUES ('" & strSQLquote(strThisMissionMap) & "', '" & strSQLquote(strSeq) & "', '" & strEncodeQ(strcallsign) & "', '" & strSQLquote(strHolding) & "', '" & strSQLquote(Nation) & "', " & CStr(lngHolding) & ", " & CStr(lngHolding) & ", " & CStr(dblSupply_X) & ", " & CStr(dblSupply_Y) & ", " & CStr(lngNoInDrop) & ");"
                Call ExecuteDBCommand(item, strSQL, True)

                ' Clears the transport's Fuel_Freight now that its cargo has been delivered.
                strSQL = "UPDATE ObjMissionData SET Fuel_Freight=0 WHERE Mission_Name='" & strSQLquote(strLastMissionName) & "' AND Obj_Group_Name='" & strSQLquote(strAircraft) & "';"
                Call ExecuteDBCommand(item, strSQL, True)
                ' The notice names the pilot when a pilot record exists for the transport group,
                ' and otherwise just says "pilot".
                strSQL = "SELECT * FROM PilotMissionData WHERE Mission='" & strSQLquote(strLastMissionName) & "' AND ObjGroup='" & strSQLquote(strAircraft) & "';"
                Call openDBRecordset(item, rsCallSign, strSQL)
                If rsCallSign.EOF Then
                    PilotName = "pilot"
                Else
                    PilotName = "pilot " & rsCallSign.Fields("Pilot").Value
                End If
                rsCallSign.Close()
                ' The drop time is the mission start plus Drop_ETA seconds. For example, an ETA of
                ' 900 after 12:00:00 gives "12:15:00".
                strSecondaryTime = Format(DateAdd(DateInterval.Second, lngETA, dtLastMissionStart), "HH:mm:ss")
                strNotice = strAlignment(Nation) & " " & PilotName & " (" & strEncodeQ(strcallsign) & ") successfully dropped " & strType & " at time " & strSecondaryTime & " near location (" & System.Math.Round(dblSupply_X) & ", " & System.Math.Round(dblSupply_Y) & ")."
                ' The notice is cut to 254 characters. Unlike the other two routines, it passes
                ' the dump's sequence rather than DT2SN of the mission start.
                Call subCampaignNotice(item, strThisMissionMap, strSeq, Nation, Left(strNotice, 254))
                rsMissDrop.MoveNext()
            End While
            rsMissDrop.Close()

        Catch ex As Exception
            ' Unlike subPerformDemolitions, this handler does not close the recordsets.
            Call MessageBox("basMissionBuilder.subEstablishSupplyDumps: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try
    End Sub

    '********************************************************************************************
    '*
    '* Add 1 dump per successful Paratrooper Assault Order
    '*
    '********************************************************************************************
    Public Sub subEstablishParatrooperAssaults(ByVal item As Integer)

        Dim rsMissAssault As New ADODB.Recordset
        Dim rsCallSign As New ADODB.Recordset
        Dim strObjectCallSign As String
        Dim PilotName As String
        Dim strSQL As String
        Dim dblX As Double
        Dim dblY As Double
        Dim Nation As String
        Dim strObject As String
        Dim strAircraft As String
        Dim strDropTime As String
        Dim strSecondaryTime As String
        Dim lngOrientation As Integer
        Dim lngETA As Integer
        Dim strNotice As String
        Dim strWind, strGust As Double
        Dim strWindOffset As Double
        Dim strGustOffset As Double
        Dim dblSpreadFactor As Double

        Try
            Call Randomize()

            ' No dumps are inserted here. Each successful assault only moves the paratrooper unit
            ' to a scattered landing point and posts a notice.
            strWind = MISWINDSPEED
            strGust = MISWINDGUST
            strWindOffset = Math.Max(0, (strWind - 8) / 8)
            strGustOffset = Math.Max(1, (strGust - 8) / 8)
            ' Wind and gust at or below 8 give a spread of 1. With wind 12 and gust 24, the
            ' offsets are 0.5 and 2, so the spread is 1 + 0.5 × 2 = 2. The gust offset never drops
            ' below 1, so gusts only widen the scatter once the wind is above 8.
            dblSpreadFactor = 1 + strWindOffset * strGustOffset

            strSQL = "SELECT * FROM Paratrooper_Assault_Orders WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND Drop_Success = 1;"
            Call openDBRecordset(item, rsMissAssault, strSQL)

            While Not rsMissAssault.EOF
                ' Each axis is moved by a uniform amount in [-0.5, 0.5) × CS_Control_Radius ×
                ' spread. With a spread of 1, the landing falls in a square of side
                ' CS_Control_Radius centred on the ordered drop point.
                dblX = rsMissAssault.Fields("Drop_X").Value + (Rnd() - 0.5) * CS_Control_Radius * dblSpreadFactor
                dblY = rsMissAssault.Fields("Drop_Y").Value + (Rnd() - 0.5) * CS_Control_Radius * dblSpreadFactor
                strObject = rsMissAssault.Fields("Paratrooper_Unit").Value
                Nation = rsMissAssault.Fields("Nationality").Value
                lngETA = rsMissAssault.Fields("Drop_ETA").Value

                ' Int(361 × Rnd() + 360) gives an integer orientation from 360 to 720.
                lngOrientation = Int(361 * Rnd() + 360)
                ' Setting Transporting_Group to 'Independent' detaches the paratroopers from their
                ' transport, and the scattered position and orientation become their start values.
                strSQL = "UPDATE ObjMissionData SET Transporting_Group='Independent', Start_X_Axis=" & dblX & ", Start_Y_Axis=" & dblY & ", Start_Orientation=" & CStr(lngOrientation) & " WHERE Mission_Name='" & strSQLquote(strLastMissionName) & "' AND Obj_Group_Name='" & strSQLquote(strObject) & "';"
                Call ExecuteDBCommand(item, strSQL, True)
                ' Appending "" turns a null Transport_Flight into an empty string, so the lookup
                ' simply finds nothing and falls back to "pilot".
                strSQL = "SELECT * FROM PilotMissionData WHERE Mission='" & strSQLquote(strLastMissionName) & "' AND ObjGroup='" & strSQLquote(rsMissAssault.Fields("Transport_Flight").Value & "") & "';"
                Call openDBRecordset(item, rsCallSign, strSQL)
                If rsCallSign.EOF Then
                    PilotName = "pilot"
                Else
                    PilotName = "pilot " & rsCallSign.Fields("Pilot").Value
                End If
                rsCallSign.Close()
                ' The transport is resolved with category "P" and the paratrooper unit with "V",
                ' giving the two call signs shown in the notice.
                strAircraft = Affiliation(item, rsMissAssault.Fields("Transport_Flight").Value, "P", Nation)
                strObjectCallSign = Affiliation(item, strObject, "V", Nation)
                strDropTime = DT2SN(dtLastMissionStart)
                strSecondaryTime = Format(DateAdd(DateInterval.Second, lngETA, dtLastMissionStart), "HH:mm:ss")
                strNotice = strAlignment(Nation) & " " & PilotName & " (" & strEncodeQ(strAircraft) & ") successfully dropped " & strEncodeQ(strObjectCallSign) & " at time " & strSecondaryTime & " near location (" & System.Math.Round(dblX) & ", " & System.Math.Round(dblY) & ")."
                ' Like the demolition notices, this uses DT2SN of the mission start as the
                ' notice's sequence argument, and it is truncated to 254 characters.
                Call subCampaignNotice(item, strThisMissionMap, strDropTime, Nation, Left(strNotice, 254))
                rsMissAssault.MoveNext()
            End While
            rsMissAssault.Close()

        Catch ex As Exception
            ' Any error ends the loop, so orders after the failing one are not applied.
            Call MessageBox("basMissionBuilder.subEstablishParatrooperAssaults: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try
    End Sub

End Module
