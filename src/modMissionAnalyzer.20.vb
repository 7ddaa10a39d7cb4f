Partial Module modMissionAnalyzer
    '=======================================================================
    '  Supporting members of the mission analysis: flushing a campaign,
    '  ship damage from logged events, airframe penalties, combined unit
    '  definitions and the lookups used while the template or the played
    '  mission is read.
    '=======================================================================

    ''' <summary>
    ''' Every table that this program fills while a campaign runs (import, analysis, build and
    ''' clock advance). Reference and map tables (Object_Specifications, Airbases, Sector_Seasons,
    ''' Industrial_Installations, Railway_Stations, Resupply_Points ...) are kept.
    ''' </summary>
    Private ReadOnly CAMPAIGN_TABLES As String() = {"MissionData", "Sector_Status", "ObjMissionData", "Unit_Name_Mapping", _
        "ActionData", "ObjMissionDisposition", "Waypoints", "Task_Forces", "Resupply_Replacements", "Ship_Damage_Status", _
        "Scenery", "Scenery_Stationary", "Cameras", "Control_Points", "Sector_Objectives", "Sector_Weather", _
        "OffMap_Supply_Reserves", "OffMap_Parking", "Withdrawals", "Mission_Recon", "Supply_Drop_Orders", _
        "Paratrooper_Assault_Orders", "Supply_Drops", "Urban_Damage", "Railway_Rolling_Stop", "Combined_Unit_Status", _
        "Combined_Unit_Losses", "Pilot_Scores", "PilotMissionData", "PilotMissionDisposition", "AI_Crew_Disposition", _
        "Skill_Upgrades", "Campaign_Notices"}

    ''' <summary>
    ''' Removes the campaign's rows so a new campaign can start, and marks the campaign as not
    ''' initialized.
    ''' </summary>
    Public Sub subFlushDB(ByVal item As Integer)
        Dim strTable As String

        Try
            For Each strTable In CAMPAIGN_TABLES
                ExecuteDBCommand(item, "DELETE " & strSQLglob(item) & " FROM " & strTable & ";", True)
            Next

            User(item).IsCampaignInitialized = False
            User(item).StrCycleStatus = basMain.CYCLE_NO_INIT

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subFlushDB: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the freight bookkeeping of the analysis: the transporter table is emptied on every
    ''' path, so the next run starts without the transporters of this one.
    ''' </summary>
    Private Sub packFreight(ByVal item As Integer)
        Try
            hashTransporter.Clear()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.packFreight: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' True means no failure: the crew's flight made a human drop (its time is in hashDrop, in
    ''' seconds since the sequence start) no later than this event.
    ''' </summary>
    Private Function hasDropMissionOccurred(ByVal strLine As String, ByVal hashDrop As Hashtable) As Boolean
        Dim strFields() As String
        Dim strFlight As String

        Try
            hasDropMissionOccurred = False
            strFields = strLogFields(strLine)
            ' "r01001(0)" gives airframe "r01001" and flight "r0100".
            strFlight = strFields(1)
            If InStr(strFlight, "(") > 0 Then strFlight = Left(strFlight, InStr(strFlight, "(") - 1)
            strFlight = Left(strFlight, Len(strFlight) - 1)

            If hashDrop.ContainsKey(strFlight) Then
                hasDropMissionOccurred = CInt(hashDrop(strFlight)) <= modUtilities.intMissionIntervalSeconds(strLastMissionSequenceNumber, CDate(strFields(0)))
            End If

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.hasDropMissionOccurred: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Drops control characters (NUL and the like) that a log can carry in names and values.
    ''' </summary>
    Private Function strPack(ByVal strText As String) As String
        Dim chrText As Char

        strPack = ""
        For Each chrText In strText & ""
            If AscW(chrText) >= 32 Then strPack = strPack & chrText
        Next
    End Function

    ' The fields of an event-log line: a tab counts as a space, and a run of spaces parts two fields.
    Private Function strLogFields(ByVal strLine As String) As String()
        Return Trim(Replace(strLine, vbTab, " ")).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Sub setAICrewDefault(ByRef udtCrew As AICrewDisposition)
        With udtCrew
            .Air_Regiment = ""
            .Airframe_Index = ""
            .Airframe_Type = ""
            .Airframe_Class = ""
            .Crew_Index = 0
            .Skill = 0
            .Alignment = ""
            .Disposition = ""
            .EventTime = ""
            .X = 0
            .Y = 0
        End With
    End Sub

    ''' <summary>
    ''' Fills hashCombinedUnitDefinition, keyed by type: vehicle columns from Convoys_Vehicles
    ''' (strength and members through modVehicleColumns), trains from Convoys_Trains. A column
    ''' member is held as the Object_Type whose Stationary class is the member's in-game class, as
    ''' the builder looks members up by type.
    ''' </summary>
    Public Sub loadCombinedUnitDefinitions(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Dim udtDefinition As SE_CombinedUnit
        Dim strType As String
        Dim strMember As String
        Dim strClass As String = ""
        Dim i As Integer

        Try
            hashCombinedUnitDefinition.Clear()

            openDBRecordset(item, rs, "SELECT DISTINCT ObjType FROM Convoys_Vehicles WHERE History_SFX = ?;", New Object() {CS_HSFX_Mod})
            Do While Not rs.EOF
                strType = rs.Fields("ObjType").Value & ""
                setCombinedUnitDefault(udtDefinition)
                udtDefinition.Type = strType
                udtDefinition.CUClass = COMBINED_VEHICLE
                udtDefinition.MaxStrength = Math.Min(16, modVehicleColumns.intColumnStrength(item, strType))
                For i = 1 To udtDefinition.MaxStrength
                    strMember = modVehicleColumns.strParkedColumnMember(item, i - 1, strType)
                    isStationaryRow(item, strMember, strMember, strClass)
                    subSetCUMember(udtDefinition, i, strMember)
                Next i
                hashCombinedUnitDefinition(strType) = udtDefinition
                rs.MoveNext()
            Loop
            rs.Close()

            openDBRecordset(item, rs, "SELECT * FROM Convoys_Trains;")
            Do While Not rs.EOF
                strType = rs.Fields("ObjType").Value & ""
                setCombinedUnitDefault(udtDefinition)
                udtDefinition.Type = strType
                udtDefinition.CUClass = COMBINED_TRAIN
                ' Wagons fill the slots in order; empty member columns are skipped.
                For i = 1 To 11
                    strMember = rs.Fields("Stationary_Member_" & i).Value & ""
                    If Len(strMember) > 0 Then
                        udtDefinition.MaxStrength = udtDefinition.MaxStrength + 1
                        subSetCUMember(udtDefinition, udtDefinition.MaxStrength, strMember)
                    End If
                Next i
                hashCombinedUnitDefinition(strType) = udtDefinition
                rs.MoveNext()
            Loop
            rs.Close()

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.loadCombinedUnitDefinitions: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the combined unit whose in-game member name (UNM1..UNM16, subLoadCombinedUnitNames) is
    ''' strUNM. lngMember gets the slot number, or -1 when no combined unit has that member.
    ''' </summary>
    Private Sub getCUByUNM(ByVal strUNM As String, ByRef udtCombinedUnit As SE_CombinedUnit, ByRef lngMember As Integer)
        Dim udtUnit As SE_CombinedUnit
        Dim i As Integer

        Try
            lngMember = -1
            If Len(strUNM) = 0 Then Exit Sub
            For Each udtUnit In hashCombinedUnit.Values
                For i = 1 To 16
                    If getCUUNM(udtUnit, i) & "" = strUNM Then
                        udtCombinedUnit = udtUnit
                        lngMember = i
                        Exit Sub
                    End If
                Next i
            Next

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.getCUByUNM: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fills UNM1..UNM16 of the loaded combined units with the in-game names that the build of
    ''' strMission gave their members (Unit_Name_Mapping): a parked unit's members are statics
    ''' numbered in slot order, one for each member still present.
    ''' </summary>
    Private Sub subLoadCombinedUnitNames(ByVal item As Integer, ByVal strMission As String)
        Dim rs As New ADODB.Recordset
        Dim udtUnit As SE_CombinedUnit
        Dim astrNames() As String
        Dim adblNumbers() As Double
        Dim astrFields() As String
        Dim i, j As Integer

        Try
            openDBRecordset(item, rs, "SELECT Unit_Name, InGame_Name FROM Unit_Name_Mapping WHERE Mission = ? AND InGame_Name LIKE '%_Static';", New Object() {strMission})
            ReDim astrNames(rs.RecordCount - 1)
            ReDim adblNumbers(rs.RecordCount - 1)
            For j = 0 To rs.RecordCount - 1
                astrNames(j) = rs.Fields("Unit_Name").Value & "|" & rs.Fields("InGame_Name").Value
                adblNumbers(j) = Val(rs.Fields("InGame_Name").Value & "")
                rs.MoveNext()
            Next j
            rs.Close()

            Array.Sort(adblNumbers, astrNames)
            For j = 0 To astrNames.GetUpperBound(0)
                astrFields = Split(astrNames(j), "|")
                If hashCombinedUnit.ContainsKey(astrFields(0)) Then
                    udtUnit = CType(hashCombinedUnit(astrFields(0)), SE_CombinedUnit)
                    For i = 1 To Math.Min(16, udtUnit.MaxStrength)
                        If isCUMemberPresent(getCUMember(udtUnit, i)) And Len(getCUUNM(udtUnit, i)) = 0 Then
                            subSetCUUNM(udtUnit, i, astrFields(1))
                            Exit For
                        End If
                    Next i
                    hashCombinedUnit(astrFields(0)) = udtUnit
                End If
            Next j

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subLoadCombinedUnitNames: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

#Region "Ship damage"

    ''' <summary>
    ''' True when the ship's prior damage plus its logged hits reach total destruction. The unit is
    ''' passed by value, so its damage values are left as they are.
    ''' </summary>
    Private Function isSunk(ByVal udtShip As SE_Unit, ByVal strEvents As String) As Boolean
        Dim dblTotal, dblHull1, dblHull2, dblHull3, dblGun As Double

        subCalculateShipDamageFromEvents(udtShip.ShipDamage, udtShip.Hull1Damage, udtShip.Hull2Damage, udtShip.Hull3Damage, udtShip.GunDamage, _
            strEvents, dblTotal, dblHull1, dblHull2, dblHull3, dblGun)
        isSunk = dblTotal >= 1
    End Function

    ''' <summary>
    ''' Applies the "^"-separated event records (time|ship|group|vital part|damage|antagonist|
    ''' antagonist group|X|Y) to the prior damage. A hull hit raises that hull part and the total by
    ''' the same amount, a gun hit raises the gun damage only, any other part raises the total. In
    ''' the incremental model a hit adds its value; in the cumulative model the logged value is the
    ''' running damage of the part. Every value stays within 0..1.
    ''' </summary>
    Private Sub subCalculateShipDamageFromEvents(ByVal dblTotal As Double, ByVal dblHull1 As Double, ByVal dblHull2 As Double, _
        ByVal dblHull3 As Double, ByVal dblGun As Double, ByVal strEvents As String, ByRef dblTotalOut As Double, _
        ByRef dblHull1Out As Double, ByRef dblHull2Out As Double, ByRef dblHull3Out As Double, ByRef dblGunOut As Double)

        Dim strEvent As String
        Dim strFields() As String
        Dim dblHit As Double
        Dim dblOld As Double

        Try
            For Each strEvent In Split(strEvents & "", "^")
                strFields = Split(strEvent, "|")
                If strFields.Length > 4 Then
                    dblHit = Val(strFields(4))
                    Select Case Trim(strFields(3))
                        Case SHIPVITAL_HULL1
                            dblOld = dblHull1
                            dblHull1 = dblShipPartDamage(dblHull1, dblHit)
                            dblTotal = Math.Min(1, Math.Max(0, dblTotal + dblHull1 - dblOld))
                        Case SHIPVITAL_HULL2
                            dblOld = dblHull2
                            dblHull2 = dblShipPartDamage(dblHull2, dblHit)
                            dblTotal = Math.Min(1, Math.Max(0, dblTotal + dblHull2 - dblOld))
                        Case SHIPVITAL_HULL3
                            dblOld = dblHull3
                            dblHull3 = dblShipPartDamage(dblHull3, dblHit)
                            dblTotal = Math.Min(1, Math.Max(0, dblTotal + dblHull3 - dblOld))
                        Case SHIPVITAL_GUNS
                            dblGun = dblShipPartDamage(dblGun, dblHit)
                        Case Else
                            dblTotal = dblShipPartDamage(dblTotal, dblHit)
                    End Select
                End If
            Next

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subCalculateShipDamageFromEvents: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

        dblTotalOut = dblTotal
        dblHull1Out = dblHull1
        dblHull2Out = dblHull2
        dblHull3Out = dblHull3
        dblGunOut = dblGun
    End Sub

    Private Function dblShipPartDamage(ByVal dblOld As Double, ByVal dblHit As Double) As Double
        If SHIPDAMAGEMODEL = SHIPDAMAGEMODEL_CUMULATIVE Then
            dblShipPartDamage = Math.Max(dblOld, dblHit)
        Else
            dblShipPartDamage = dblOld + dblHit
        End If
        dblShipPartDamage = Math.Min(1, Math.Max(0, dblShipPartDamage))
    End Function

#End Region

#Region "Airframe penalties"

    ''' <summary>
    ''' One more mission of penalty for airframe intAirframe (0..3) of the flight, with its notice.
    ''' </summary>
    Private Sub subAddPenaltyToAirframe(ByRef udtFlight As SE_Unit, ByVal intAirframe As Integer, ByVal strMessage As String)
        Select Case intAirframe
            Case 0
                udtFlight.Penalty0 = udtFlight.Penalty0 + 1
                udtFlight.Penalty0Log = strMessage
            Case 1
                udtFlight.Penalty1 = udtFlight.Penalty1 + 1
                udtFlight.Penalty1Log = strMessage
            Case 2
                udtFlight.Penalty2 = udtFlight.Penalty2 + 1
                udtFlight.Penalty2Log = strMessage
            Case 3
                udtFlight.Penalty3 = udtFlight.Penalty3 + 1
                udtFlight.Penalty3Log = strMessage
        End Select
    End Sub

    Private Sub subCancelAirframePenalties(ByRef udtFlight As SE_Unit, ByVal intAirframe As Integer)
        Select Case intAirframe
            Case 0
                udtFlight.Penalty0 = 0
                udtFlight.Penalty0Log = ""
            Case 1
                udtFlight.Penalty1 = 0
                udtFlight.Penalty1Log = ""
            Case 2
                udtFlight.Penalty2 = 0
                udtFlight.Penalty2Log = ""
            Case 3
                udtFlight.Penalty3 = 0
                udtFlight.Penalty3Log = ""
        End Select
    End Sub

#End Region

#Region "Airbases"

    ''' <summary>
    ''' A seaplane is in transit when its flight ends away from every airbase of the map.
    ''' </summary>
    Private Function isSeaplaneTransit(ByVal item As Integer, ByVal strMap As String, ByVal dblX As Double, ByVal dblY As Double) As Boolean
        Dim intBaseType As Integer

        Try
            isSeaplaneTransit = (modUtilities.strAirbaseName(item, strMap, dblX, dblY, intBaseType) = CStr(NOMATCHINGBASE))
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.isSeaplaneTransit: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Moves (X, Y) onto the landing point of the nearest airbase of the map and returns its name.
    ''' Away from every airbase the position is kept and NOMATCHINGBASE returned.
    ''' </summary>
    Private Function strAirbaseLandingCoord(ByVal item As Integer, ByVal strMap As String, ByRef dblX As Double, ByRef dblY As Double) As String
        Dim dblLandingX, dblLandingY As Double
        Dim intBaseType As Integer

        Try
            strAirbaseLandingCoord = modUtilities.strAirbaseName(item, strMap, dblX, dblY, intBaseType, dblLandingX, dblLandingY)
            If strAirbaseLandingCoord <> CStr(NOMATCHINGBASE) Then
                dblX = dblLandingX
                dblY = dblLandingY
            End If
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.strAirbaseLandingCoord: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Alignment and names"

    ''' <summary>
    ''' Obj_Nationality of the group in this mission's ObjMissionData, or "" when it has no row.
    ''' </summary>
    Private Function strStoredNationality(ByVal item As Integer, ByVal strGroup As String) As String
        Dim rs As New ADODB.Recordset

        Try
            strStoredNationality = ""
            openDBRecordset(item, rs, "SELECT Obj_Nationality FROM ObjMissionData WHERE Mission_Name = ? AND Obj_Group_Name = ?;", New Object() {StrMissionName, strGroup})
            If Not rs.EOF Then strStoredNationality = rs.Fields("Obj_Nationality").Value & ""
            rs.Close()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.strStoredNationality: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' "r" or "g" for a flight: its stored row in this mission, else the alignment of its regiment
    ''' (the flight name less its last two characters) gathered by subGatherAirForces; "n" when
    ''' neither is known.
    ''' </summary>
    Private Function strFlightAlignment(ByVal item As Integer, ByVal strFlight As String) As String
        Dim strRegiment As String
        Dim udtRegiment As Air_Regiment

        Try
            strFlightAlignment = strStoredNationality(item, strFlight)
            If Len(strFlightAlignment) > 0 Then Exit Function

            strFlightAlignment = "n"
            strRegiment = Left(strFlight, Math.Max(0, Len(strFlight) - 2))
            If hashAirRegiment.ContainsKey(strRegiment) Then
                udtRegiment = CType(hashAirRegiment(strRegiment), Air_Regiment)
                If udtRegiment.Alignment = "Allied" Then
                    strFlightAlignment = "r"
                ElseIf udtRegiment.Alignment = "Axis" Then
                    strFlightAlignment = "g"
                End If
            End If

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.strFlightAlignment: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' "r" or "g" for a ground or driveable group from its stored row in this mission; "n" when it
    ''' has none.
    ''' </summary>
    Private Function strPlatoonAlignment(ByVal item As Integer, ByVal strGroup As String) As String
        Try
            strPlatoonAlignment = strStoredNationality(item, strGroup)
            If Len(strPlatoonAlignment) = 0 Then strPlatoonAlignment = "n"
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.strPlatoonAlignment: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' A new platoon name: nation, class and a three-digit number 000..999 not yet in the side's
    ''' platoon list (for example "gVMI000"); "invalid" when all numbers are taken.
    ''' </summary>
    Private Function strPlatoonName(ByVal strClass As String, ByVal strNation As String) As String
        Dim strPlatoons As String
        Dim i As Integer

        strPlatoonName = "invalid"
        If strNation = "r" Then
            strPlatoons = strAlliedPlatoons & ""
        Else
            strPlatoons = strAxisPlatoons & ""
        End If
        For i = 0 To 999
            If InStr(strPlatoons, "|" & strNation & strClass & Format(i, "000") & "|") = 0 Then
                strPlatoonName = strNation & strClass & Format(i, "000")
                Exit Function
            End If
        Next i
    End Function

    ''' <summary>
    ''' "Unit_Name|": the unit's proper name, as Affiliation gives it, before the "|".
    ''' </summary>
    Private Function UnitAffiliationDetails(ByVal item As Integer, ByVal strGroup As String, ByVal strClass As String, ByVal strNation As String) As String
        Try
            UnitAffiliationDetails = modUtilities.Affiliation(item, strGroup, strClass, strNation) & "|"
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.UnitAffiliationDetails: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

#Region "Object lookups"

    ''' <summary>
    ''' Type and class of a template stationary or rocket: the Object_Specifications row whose
    ''' Stationary class (as the builder writes statics) or Object_Type is the in-game type.
    ''' strObjType is "unknown" when no row matches.
    ''' </summary>
    Private Sub getStationaryType(ByVal item As Integer, ByVal strTypePath As String, ByRef strObjType As String, ByRef strObjClass As String)
        Try
            strObjType = "unknown"
            strObjClass = ""
            If Not isStationaryRow(item, strTypePath, strObjType, strObjClass) Then
                MessageBox("modMissionAnalyzer.getStationaryType: Object type " & strTypePath & " not found in Object_Specifications table", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.getStationaryType: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' True when an Object_Specifications row has strTypePath as its Stationary class or its
    ''' Object_Type; its type and class are then returned, otherwise they are left unchanged.
    ''' </summary>
    Private Function isStationaryRow(ByVal item As Integer, ByVal strTypePath As String, ByRef strObjType As String, ByRef strObjClass As String) As Boolean
        Dim rs As New ADODB.Recordset

        Try
            openDBRecordset(item, rs, "SELECT Object_Type, Object_Class FROM Object_Specifications WHERE Stationary = ? OR Object_Type = ?;", New Object() {strTypePath, strTypePath})
            isStationaryRow = Not rs.EOF
            If isStationaryRow Then
                strObjType = rs.Fields("Object_Type").Value & ""
                strObjClass = rs.Fields("Object_Class").Value & ""
            End If
            rs.Close()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.isStationaryRow: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The supply point of this map at exactly (X, Y), as the first query of isWithdrawing finds
    ''' it; "" when there is none.
    ''' </summary>
    Private Function getSupplyName(ByVal item As Integer, ByVal varX As Object, ByVal varY As Object) As String
        Dim rs As New ADODB.Recordset

        Try
            getSupplyName = ""
            openDBRecordset(item, rs, "SELECT Supply_Point FROM Resupply_Points WHERE Map = ? AND Point_X = ? AND Point_Y = ?;", New Object() {strThisMap, Val(varX & ""), Val(varY & "")})
            If Not rs.EOF Then getSupplyName = rs.Fields("Supply_Point").Value & ""
            rs.Close()

        Catch ex As Exception
            MessageBox("modMissionAnalyzer.getSupplyName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

#End Region

End Module
