Imports ADODB

Partial Module modUtilities
    '=======================================================================
    '  Helpers shared by the mission builder, the mission analyzer, supply,
    '  weather and the main window: sequence numbers, number and text forms
    '  of the mission files, headings, sides, names, campaign notices, the
    '  campaign status log, the file upload and the wait cursor.
    '=======================================================================

    ' In-game flight names already given out by strGetFlightAlias for the mission being built.
    Private hashFlightAlias As New Hashtable
    Private strFlightAliasMission As String = ""

#Region "Dates and sequence numbers"

    ''' <summary>
    ''' The sequence number of a date: 12 digits yyyyMMddHHmm, seconds dropped. It sorts as text in
    ''' time order, its last 8 characters compare with the season starts and it sits in file names.
    ''' For example 23 Aug 1941 09:00 gives "194108230900".
    ''' </summary>
    Public Function DT2SN(ByVal dtDate As Date) As String
        Try
            DT2SN = dtDate.ToString("yyyyMMddHHmm", Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.DT2SN: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The date of a sequence number made by DT2SN. Text that is not 12 such digits is reported and
    ''' gives the default date.
    ''' </summary>
    Public Function SN2DT(ByVal strSequence As String) As Date
        Try
            SN2DT = Date.ParseExact(strSequence, "yyyyMMddHHmm", Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.SN2DT: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Seconds from the time of day of the sequence number to the time of day of the event. Event
    ''' times carry no date, so a negative difference gets a day added: sequence 23:50 and event
    ''' 00:10:00 give 1200.
    ''' </summary>
    Public Function intMissionIntervalSeconds(ByVal strSequence As String, ByVal dtEvent As Date) As Integer
        Try
            intMissionIntervalSeconds = CInt(dtEvent.TimeOfDay.TotalSeconds - SN2DT(strSequence).TimeOfDay.TotalSeconds)
            If intMissionIntervalSeconds < 0 Then intMissionIntervalSeconds = intMissionIntervalSeconds + 86400
        Catch ex As Exception
            basMess.MessageBox("modUtilities.intMissionIntervalSeconds: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Numbers and text for the mission files"

    ''' <summary>
    ''' A coordinate, altitude or heading as the mission file writes it: two decimals, "." and no
    ''' grouping, e.g. 1234.5 gives "1234.50". Text already padded gives the same text again.
    ''' </summary>
    Public Function strPad(ByVal varValue As Object) As String
        Try
            strPad = CDbl(varValue).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strPad: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The field after the heading of a stationary line, written with one decimal like the
    ''' hand-written "0.0" of the other stationary lines.
    ''' </summary>
    Public Function strPadA(ByVal dblValue As Double) As String
        Try
            strPadA = dblValue.ToString("0.0", Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strPadA: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function Max(ByVal dblA As Double, ByVal dblB As Double) As Double
        Return Math.Max(dblA, dblB)
    End Function

    Public Function Min(ByVal dblA As Double, ByVal dblB As Double) As Double
        Return Math.Min(dblA, dblB)
    End Function

    ''' <summary>
    ''' The 200 m grid line at or below a coordinate, the same as the SQL 200*FLOOR(v/200.0):
    ''' 1350 gives 1200 and -50 gives -200.
    ''' </summary>
    Public Function intTileCoord(ByVal varValue As Object) As Integer
        Try
            intTileCoord = CInt(200 * Math.Floor(CDbl(varValue) / 200))
        Catch ex As Exception
            basMess.MessageBox("modUtilities.intTileCoord: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Text made safe for a quoted SQL literal: each single quote becomes the HTML character
    ''' reference "&amp;#39;", which a web page shows as the quote. Encoded text has no quote left,
    ''' so encoding it again changes nothing; stored values are read back and encoded again.
    ''' </summary>
    Public Function strEncodeQ(ByVal strText As String) As String
        Try
            strEncodeQ = Replace(strText & "", "'", "&#39;")
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strEncodeQ: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The text strEncodeQ was given: "&amp;#39;" becomes the single quote again.
    ''' </summary>
    Public Function strDecodeQ(ByVal strText As String) As String
        Try
            strDecodeQ = Replace(strText & "", "&#39;", "'")
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strDecodeQ: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' A briefing text for the .properties file, which holds ASCII only: each character above 127
    ''' is written as a \uXXXX escape, e.g. "é" gives "\u00e9". A null field gives "".
    ''' </summary>
    Public Function toASCIIString(ByVal varText As Object) As String
        Dim strASCII As String = ""
        Try
            If varText Is Nothing OrElse IsDBNull(varText) Then Return ""
            For Each c As Char In CStr(varText)
                If AscW(c) > 127 Then
                    strASCII = strASCII & "\u" & AscW(c).ToString("x4")
                Else
                    strASCII = strASCII & c
                End If
            Next
            toASCIIString = strASCII
        Catch ex As Exception
            basMess.MessageBox("modUtilities.toASCIIString: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Geometry"

    Public Function dblGetDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double) As Double
        Return Math.Sqrt((dblX2 - dblX1) ^ 2 + (dblY2 - dblY1) ^ 2)
    End Function

    ' Headings follow the campaign system of subRotate2D (basMissionBuilder.20.vb): 0 = south,
    ' 90 = west, 180 = north, 270 = east, turning clockwise, stored plus 360 (360 to 720). Mission
    ' file headings of templates are read as they are, 0 to 360; both give the same direction.

    ' The angle in 0 to 360.
    Private Function dblWrap360(ByVal dblAngle As Double) As Double
        Return dblAngle - 360 * Math.Floor(dblAngle / 360)
    End Function

    ''' <summary>
    ''' The stored heading (360 to 720) of a compass bearing (0 = north, clockwise): north 0 gives
    ''' 540, east 90 gives 630.
    ''' </summary>
    Public Function dblConvertBearing(ByVal dblBearing As Double) As Double
        Return dblWrap360(dblBearing + 180) + 360
    End Function

    ''' <summary>
    ''' The compass bearing (0 to 360, 0 = north, clockwise) of a heading: 180 or 540 (north) gives
    ''' 0, 270 or 630 (east) gives 90.
    ''' </summary>
    Public Function dblConvertFBAngle(ByVal dblHeading As Double) As Double
        Return dblWrap360(dblHeading + 180)
    End Function

    ''' <summary>
    ''' The stored heading (360 to 720) of a direction given by Math.Atan2(dy, dx) in radians:
    ''' east (0) gives 630, north (PI/2) gives 540.
    ''' </summary>
    Public Function dblConvertAtan2Angle(ByVal dblRadians As Double) As Double
        Return dblWrap360(270 - dblRadians * 180 / Math.PI) + 360
    End Function

    ''' <summary>
    ''' The opposite stored heading (360 to 720): 540 (north) gives 360 (south).
    ''' </summary>
    Public Function dblReverseFBAngle(ByVal dblHeading As Double) As Double
        Return dblWrap360(dblHeading + 180) + 360
    End Function

#End Region

#Region "Sides"

    ''' <summary>
    ''' The army number of a side letter as the mission file writes it: "r" 1, "g" 2 (either
    ''' case), anything else 0.
    ''' </summary>
    Public Function intNationality(ByVal strNation As String) As Integer
        Select Case UCase(Trim(strNation & ""))
            Case "R"
                Return 1
            Case "G"
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' The side letter of a mission file army number (Integer or text): 1 "r", 2 "g", anything
    ''' else "n".
    ''' </summary>
    Public Function strNationality(ByVal varArmy As Object) As String
        Select Case Trim(varArmy & "")
            Case "1"
                Return "r"
            Case "2"
                Return "g"
            Case Else
                Return "n"
        End Select
    End Function

    ''' <summary>
    ''' The alignment word of a side letter: "r" Allied, "g" Axis (either case), anything else
    ''' Neutral.
    ''' </summary>
    Public Function strAlignment(ByVal strNation As String) As String
        Select Case UCase(Trim(strNation & ""))
            Case "R"
                Return "Allied"
            Case "G"
                Return "Axis"
            Case Else
                Return "Neutral"
        End Select
    End Function

    ''' <summary>
    ''' The proper name of a unit, as briefings and notices print it and ObjMissionData.Unit_Name
    ''' stores it: the stored name of the group, or the group name itself for a group not stored
    ''' yet. Stored names are already encoded (strEncodeQ), so the result holds no single quote.
    ''' </summary>
    Public Function Affiliation(ByVal item As Integer, ByVal strGroup As String, ByVal strClass As String, ByVal strNation As String) As String
        Dim rs As New ADODB.Recordset
        Try
            Affiliation = strGroup
            modDB.openDBRecordset(item, rs, "SELECT Unit_Name FROM ObjMissionData WHERE Obj_Group_Name = ? AND Unit_Name <> ''", New Object() {strGroup})
            If Not rs.EOF Then Affiliation = strEncodeQ(rs.Fields("Unit_Name").Value & "")
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("modUtilities.Affiliation: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The [Buildings] class of the flag of a side. No table names flag objects, so every side
    ''' gets NOFLAG and the callers place no flag.
    ''' </summary>
    Public Function strFlag(ByVal item As Integer, ByVal intNation As Integer) As String
        Return NOFLAG
    End Function

    ''' <summary>
    ''' The airbase of the map nearest to (X, Y) whose runway midpoint lies within the control
    ''' radius (CS_Control_Radius tenths of a km). intBaseType gets its Airbase_Type, and
    ''' dblLandingX and dblLandingY its landing point. With none, the result is NOMATCHINGBASE and
    ''' intBaseType -99.
    ''' </summary>
    Public Function strAirbaseName(ByVal item As Integer, ByVal strMap As String, ByVal dblX As Double, ByVal dblY As Double, ByRef intBaseType As Integer, _
        Optional ByRef dblLandingX As Double = 0, Optional ByRef dblLandingY As Double = 0) As String
        Dim rs As New ADODB.Recordset
        Dim dblDistance As Double
        Dim dblNearest As Double = CS_Control_Radius * 100
        Try
            strAirbaseName = NOMATCHINGBASE
            intBaseType = -99
            modDB.openDBRecordset(item, rs, "SELECT Airbase_Name, Airbase_Type, Takeoff_X, Takeoff_Y, Landing_X, Landing_Y FROM Airbases WHERE Map = ?", New Object() {strMap})
            Do Until rs.EOF
                dblDistance = dblGetDistance((rs.Fields("Takeoff_X").Value + rs.Fields("Landing_X").Value) / 2, (rs.Fields("Takeoff_Y").Value + rs.Fields("Landing_Y").Value) / 2, dblX, dblY)
                If dblDistance < dblNearest Then
                    dblNearest = dblDistance
                    strAirbaseName = rs.Fields("Airbase_Name").Value
                    intBaseType = rs.Fields("Airbase_Type").Value
                    dblLandingX = rs.Fields("Landing_X").Value
                    dblLandingY = rs.Fields("Landing_Y").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strAirbaseName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Who holds the point (X, Y) after the last mission: "r" or "g" when ground units (classes T,
    ''' A and VMI, quantity above 0) of only that side stand within the control radius; a seaplane
    ''' base (isSeaBase) also counts ships (class S). Otherwise the point keeps strControl.
    ''' </summary>
    Public Function getControlState(ByVal item As Integer, ByVal strX As String, ByVal strY As String, ByVal strControl As String, ByVal isSeaBase As Boolean) As String
        Dim rs As New ADODB.Recordset
        Dim strSQL As String
        Dim intAllied As Integer = 0
        Dim intAxis As Integer = 0
        Try
            getControlState = strControl
            strSQL = "SELECT ObjMissionData.Start_X_Axis AS X, ObjMissionData.Start_Y_Axis AS Y, ObjMissionData.Obj_Nationality AS Nation" & _
                " FROM ObjMissionData, Object_Specifications" & _
                " WHERE ObjMissionData.Mission_Name = ?" & _
                " AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity > 0" & _
                " AND (Object_Specifications.Object_Class LIKE 'T%' OR Object_Specifications.Object_Class LIKE 'A%' OR Object_Specifications.Object_Class = 'VMI'"
            If isSeaBase Then strSQL = strSQL & " OR Object_Specifications.Object_Class LIKE 'S%'"
            modDB.openDBRecordset(item, rs, strSQL & ")", New Object() {strLastMissionName})
            Do Until rs.EOF
                If dblGetDistance(rs.Fields("X").Value, rs.Fields("Y").Value, strX, strY) < CS_Control_Radius * 100 Then
                    Select Case UCase(rs.Fields("Nation").Value & "")
                        Case "R"
                            intAllied = intAllied + 1
                        Case "G"
                            intAxis = intAxis + 1
                    End Select
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            If intAllied > 0 And intAxis = 0 Then getControlState = "r"
            If intAxis > 0 And intAllied = 0 Then getControlState = "g"
        Catch ex As Exception
            basMess.MessageBox("modUtilities.getControlState: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' An in-game flight name for a driveable vehicle group of the mission being built: a wing of
    ''' the side (Airforce_Units of the sector, then the side's "r01"/"g01") plus a human slot 30 to
    ''' 33, which the analyzer needs to find the driveable again. Names given earlier for this
    ''' mission, names already in its Unit_Name_Mapping and the host flight are skipped. "" when
    ''' all are taken.
    ''' </summary>
    Public Function strGetFlightAlias(ByVal item As Integer, ByVal strNation As String) As String
        Dim rs As New ADODB.Recordset
        Dim strWings As String = ""
        Dim strTaken As String = "|"
        Dim strName As String
        Dim k As Integer
        Try
            strGetFlightAlias = ""
            If strFlightAliasMission <> strThisMissionName Then
                hashFlightAlias.Clear()
                strFlightAliasMission = strThisMissionName
            End If

            modDB.openDBRecordset(item, rs, "SELECT Regiment_Code FROM Airforce_Units WHERE Alignment = ? AND HistorySFX <= ? AND Campaign_Sector = ?", New Object() {strAlignment(strNation), CS_HSFX_Mod, strThisMissionMap})
            Do Until rs.EOF
                strWings = strWings & rs.Fields("Regiment_Code").Value & "|"
                rs.MoveNext()
            Loop
            rs.Close()
            strWings = strWings & LCase(Trim(strNation)) & "01"

            modDB.openDBRecordset(item, rs, "SELECT InGame_Name FROM Unit_Name_Mapping WHERE Mission = ?", New Object() {strThisMissionName & ".mis"})
            Do Until rs.EOF
                strTaken = strTaken & rs.Fields("InGame_Name").Value & "|"
                rs.MoveNext()
            Loop
            rs.Close()

            For Each strWing As String In Split(strWings, "|")
                For k = 0 To 3
                    strName = strWing & "3" & CStr(k)
                    If Not hashFlightAlias.ContainsKey(strName) And InStr(strTaken, "|" & strName & "|") = 0 _
                        And strName <> frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                        hashFlightAlias(strName) = strNation
                        Return strName
                    End If
                Next k
            Next
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strGetFlightAlias: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The campaign group name of a template or mission object. In an initialized campaign it is
    ''' the Unit_Name mapped to the in-game name for the mission being analyzed (the in-game name
    ''' when there is none). On import each object gets a new name: side, class and the next unit
    ''' number (e.g. "rVMI007"), advancing intNext_SE_Unit_Number, which the callers step back when
    ''' they drop the name; infrastructure (class INF) becomes "INF_" plus the in-game name.
    ''' </summary>
    Public Function strMakeProperName(ByVal item As Integer, ByVal strInGameName As String, ByVal strClass As String, ByVal strNation As String) As String
        Dim rs As New ADODB.Recordset
        Try
            If User(item).IsCampaignInitialized Then
                strMakeProperName = strInGameName
                modDB.openDBRecordset(item, rs, "SELECT Unit_Name FROM Unit_Name_Mapping WHERE InGame_Name = ? AND Theatre = ? AND Mission = ?", _
                    New Object() {strInGameName, User(item).TxtTheatre, StrMissionName})
                If Not rs.EOF Then strMakeProperName = rs.Fields("Unit_Name").Value
                rs.Close()
            ElseIf UCase(strClass) = "INF" Then
                strMakeProperName = "INF_" & strInGameName
            Else
                strMakeProperName = strNation & strClass & Format(intNext_SE_Unit_Number, "000")
                intNext_SE_Unit_Number = intNext_SE_Unit_Number + 1
            End If
        Catch ex As Exception
            basMess.MessageBox("modUtilities.strMakeProperName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The group of an object name from the event log. An aircraft drops its plane digit
    ''' ("r01330" gives "r0133"); "INF_..." is "Infrastructure"; a chief, static, rocket or SE
    ''' member keeps its name up to that suffix ("12_Chief3" gives "12_Chief"); any other name is
    ''' already a group.
    ''' </summary>
    Public Function getGroupName(ByVal strName As String, ByVal isAircraft As Boolean) As String
        Try
            getGroupName = strName
            If isAircraft Then
                getGroupName = Left(strName, Len(strName) - 1)
            ElseIf Left(strName, 4) = "INF_" Then
                getGroupName = "Infrastructure"
            Else
                For Each strSuffix As String In New String() {"_Chief", "_Static", "_Rocket", "_SE"}
                    If InStr(strName, strSuffix) > 0 Then Return Left(strName, InStr(strName, strSuffix) + Len(strSuffix) - 1)
                Next
            End If
        Catch ex As Exception
            basMess.MessageBox("modUtilities.getGroupName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' One detail of an analyzed group (modMissionAnalyzer.hashUnit): "Class", "Type",
    ''' "Alignment" (Allied/Axis) or "Skill". An unknown group gives "" and skill "0".
    ''' </summary>
    Public Function getUnitDetails(ByVal strGroup As String, ByVal strDetail As String) As String
        Dim udtUnit As SE_Unit
        Try
            If strDetail = "Skill" Then
                getUnitDetails = "0"
            Else
                getUnitDetails = ""
            End If
            If Not hashUnit.ContainsKey(strGroup) Then Exit Function
            udtUnit = hashUnit(strGroup)
            Select Case strDetail
                Case "Class"
                    getUnitDetails = udtUnit.Object_Class
                Case "Type"
                    getUnitDetails = udtUnit.Object_Type
                Case "Alignment"
                    getUnitDetails = strAlignment(udtUnit.Nationality)
                Case "Skill"
                    getUnitDetails = CStr(udtUnit.Skill)
            End Select
        Catch ex As Exception
            basMess.MessageBox("modUtilities.getUnitDetails: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Units"

    ''' <summary>
    ''' The recon percent a unit loses per mission, as the settings tab shows it: global decay rate
    ''' times the class rate (tenths) / 10, kept in 0..100. The class rate is chosen by the first
    ''' letter of the class (A, E, I, P, R, S, T, V); other classes use the global rate alone.
    ''' </summary>
    Public Function intReconDecayRateByClass(ByVal strClass As String) As Integer
        Dim intRate As Integer
        Try
            Select Case UCase(Left(Trim(strClass & ""), 1))
                Case "A" : intRate = CS_Recon_Rate_A
                Case "E" : intRate = CS_Recon_Rate_E
                Case "I" : intRate = CS_Recon_Rate_I
                Case "P" : intRate = CS_Recon_Rate_P
                Case "R" : intRate = CS_Recon_Rate_R
                Case "S" : intRate = CS_Recon_Rate_S
                Case "T" : intRate = CS_Recon_Rate_T
                Case "V" : intRate = CS_Recon_Rate_V
                Case Else : intRate = 10
            End Select
            intReconDecayRateByClass = Math.Min(100, Math.Max(0, CInt(CDbl(CS_Global_Recon_Decay_Rate) * CDbl(intRate) / 10)))
        Catch ex As Exception
            basMess.MessageBox("modUtilities.intReconDecayRateByClass: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Campaign records"

    ''' <summary>
    ''' Adds a line to the campaign log of a side (r/g) in table Campaign_Notices, under the map and
    ''' sequence number it belongs to. An empty notice adds nothing (the analyzer passes all four
    ''' airframe penalty logs of a flight, some of them empty).
    ''' </summary>
    Public Sub subCampaignNotice(ByVal item As Integer, ByVal strMap As String, ByVal strSequence As String, ByVal strNation As String, ByVal strNotice As String)
        Try
            If Len(strNotice) = 0 Then Exit Sub
            modDB.ExecuteDBCommand(item, "INSERT INTO Campaign_Notices (Map, Sequence_Number, Nationality, Notice) VALUES (?, ?, ?, ?)", _
                New Object() {strMap, strSequence, strNation, strNotice})
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subCampaignNotice: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' A notice given once per run: it is written at once (a fog-of-war build has no later step
    ''' that writes notices) and kept in hashCampaignNotices, so the same notice again is dropped.
    ''' </summary>
    Public Sub subTrackCampaignNotice(ByVal item As Integer, ByVal strMap As String, ByVal strSequence As String, ByVal strNation As String, ByVal strNotice As String)
        Dim strKey As String = strMap & "|" & strSequence & "|" & strNation & "|" & strNotice
        Try
            If hashCampaignNotices.ContainsKey(strKey) Then Exit Sub
            hashCampaignNotices(strKey) = strNotice
            subCampaignNotice(item, strMap, strSequence, strNation, strNotice)
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subTrackCampaignNotice: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the notices tracked in this run, which are already written: isGoal tells whether there
    ''' were any, and the list is emptied for the next run.
    ''' </summary>
    Public Sub subWriteStoredCampaignNotices(ByVal item As Integer, ByRef isGoal As Boolean)
        Try
            isGoal = hashCampaignNotices.Count > 0
            hashCampaignNotices.Clear()
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subWriteStoredCampaignNotices: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Logs a step of the campaign cycle (Initialized, Analyzed, Built, ClockAdvance) as a new
    ''' Sector_Status row, the newest of which gives the cycle status, and makes it the profile's
    ''' cycle status. The map and the seconds the step took have no column and are not stored.
    ''' </summary>
    Public Sub subUpdateCampaignStatus(ByVal item As Integer, ByVal strMap As String, ByVal strStatus As String, ByVal strSequence As String, ByVal strFilename As String, ByVal intSeconds As Integer)
        Try
            modDB.ExecuteDBCommand(item, "INSERT INTO Sector_Status (Campaign_Sequence, Campaign_Status, Filename) VALUES (?, ?, ?)", _
                New Object() {strSequence, strStatus, strFilename})
            User(item).StrCycleStatus = strStatus
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subUpdateCampaignStatus: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' With "upload files" on and a MySQL database, stores the file in table SE_File_Buffer under
    ''' strFile, or its own name (one row per name and sequence number), and, when the server
    ''' archive folder is defined, writes it there with a MySQL FILE operation. The folder may hold
    ''' the tokens $HOST, $THEATRE, $SECTOR, $SEDB, $SEDBLOGIN and $SEVERSION, taken without spaces.
    ''' A missing file is skipped.
    ''' </summary>
    Public Sub subUploadFile(ByVal item As Integer, ByVal strPath As String, ByVal strMap As String, ByVal strSequence As String, Optional ByVal strFile As String = "")
        Dim bytFile() As Byte
        Dim strFolder As String
        Try
            If CS_Upload_Files <> 1 Or User(item).DatabaseProvider <> DB_SQL_PROVIDER Then Exit Sub
            If Not IO.File.Exists(strPath) Then Exit Sub

            If Len(strFile) = 0 Then strFile = IO.Path.GetFileName(strPath)
            bytFile = IO.File.ReadAllBytes(strPath)
            modDB.ExecuteDBCommand(item, "DELETE FROM SE_File_Buffer WHERE Filename = ? AND Sequence_Number = ?", New Object() {strFile, strSequence})
            modDB.ExecuteDBCommand(item, "INSERT INTO SE_File_Buffer (Filename, Map, Sequence_Number, File_Data) VALUES (?, ?, ?, ?)", _
                New Object() {strFile, strMap, strSequence, bytFile})

            ' "undefined" or empty: no FILE operation.
            If Len(Trim(Replace(CS_Auto_Archive_Folder, "undefined", ""))) = 0 Then Exit Sub
            strFolder = Trim(CS_Auto_Archive_Folder)
            strFolder = Replace(strFolder, "$HOST", Replace(User(item).TxtHost, " ", ""))
            strFolder = Replace(strFolder, "$THEATRE", Replace(User(item).TxtTheatre, " ", ""))
            strFolder = Replace(strFolder, "$SECTOR", Replace(strMap, " ", ""))
            strFolder = Replace(strFolder, "$SEDBLOGIN", Replace(User(item).txtMySQLLogin, " ", ""))
            strFolder = Replace(strFolder, "$SEDB", Replace(User(item).txtMySQLDatabase, " ", ""))
            strFolder = Replace(strFolder, "$SEVERSION", Replace(StrSEVersion, " ", ""))
            If Right(strFolder, 1) <> "/" Then strFolder = strFolder & "/"
            ' The server takes no parameter for the file it writes, and reads a backslash in the
            ' path as an escape.
            modDB.ExecuteDBCommand(item, "SELECT File_Data FROM SE_File_Buffer WHERE Filename = ? AND Sequence_Number = ? INTO DUMPFILE '" & _
                Replace(modDB.strSQLquote(strFolder & strFile), "\", "\\") & "'", New Object() {strFile, strSequence})
        Catch ex As Exception
            basMess.MessageBox("modUtilities.subUploadFile: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "Cursor"

    Public Sub CursorHourGlass()
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub CursorDefault()
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Module
