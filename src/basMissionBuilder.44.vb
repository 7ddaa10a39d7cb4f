''' <summary>
''' Lookups and unit updates used by the mission builder and its debrief (subResolveLastMission):
''' object specifications and costs, task force ranks, freight and combined units, ship damage and
''' speed, and the last mission's duration. Several members are also called by the analyzer.
''' </summary>
Partial Module basMissionBuilder

#Region "Object specifications"

    ''' <summary>
    ''' Returns the Object_Specifications fields named in strFields ("Mobile|Number_Name") of one
    ''' object type joined by "|", or "" when the type has no row. A null field gives an empty entry.
    ''' </summary>
    Private Function strSpecificationFields(ByVal item As Integer, ByVal strObjectType As String, ByVal strFields As String) As String
        Dim rs As New ADODB.Recordset
        Dim astrFields() As String = Split(strFields, "|")
        Dim strResult As String = ""
        Dim i As Integer
        Try
            modDB.openDBRecordset(item, rs, "SELECT * FROM Object_Specifications WHERE Object_Type = ?;", New Object() {strObjectType})
            If Not rs.EOF Then
                For i = 0 To astrFields.GetUpperBound(0)
                    If i > 0 Then strResult = strResult & "|"
                    strResult = strResult & rs.Fields(astrFields(i)).Value & ""
                Next
            End If
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.strSpecificationFields: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return strResult
    End Function

    Public Function getObjectClass(ByVal item As Integer, ByVal strObjectType As String) As String
        Return strSpecificationFields(item, strObjectType, "Object_Class")
    End Function

    ''' <summary>
    ''' The verbose name of an object type as the given side calls it: the Axis name for "g",
    ''' the Allied name otherwise.
    ''' </summary>
    Public Function getObjectVerbose(ByVal item As Integer, ByVal strObjectType As String, ByVal strNation As String) As String
        If strNation = "g" Then
            Return strSpecificationFields(item, strObjectType, "Verbose_Names_Axis")
        Else
            Return strSpecificationFields(item, strObjectType, "Verbose_Names_Allies")
        End If
    End Function

    Public Function strMobileData(ByVal item As Integer, ByVal strMember As String) As String
        Return strSpecificationFields(item, strMember, "Mobile|Number_Name|Object_Class")
    End Function

    Public Function strStationaryData(ByVal item As Integer, ByVal strMember As String) As String
        Return strSpecificationFields(item, strMember, "Stationary|Inactive|Object_Class")
    End Function

    ''' <summary>
    ''' Object_Costs.Purchase_Cost of an object type; 0 when the type has no cost row.
    ''' </summary>
    Public Function getPurchaseCost(ByVal item As Integer, ByVal strObjectType As String) As Integer
        Dim rs As New ADODB.Recordset
        Dim intCost As Integer = 0
        Try
            modDB.openDBRecordset(item, rs, "SELECT Purchase_Cost FROM Object_Costs WHERE Object_Type = ?;", New Object() {strObjectType})
            If Not rs.EOF Then intCost = CInt(rs.Fields("Purchase_Cost").Value)
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.getPurchaseCost: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return intCost
    End Function

    ''' <summary>
    ''' Production multiplier of a factory type, the same factors the grouped model credits:
    ''' large districts 3, medium districts 2, every other factory 1.
    ''' </summary>
    Public Function intInstallationMultiplier(ByVal strInstallationType As String) As Integer
        Select Case strInstallationType
            Case "Factory District Large"
                Return 3
            Case "Factory District Medium"
                Return 2
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' True when the supply point exists on the map. The caller has already chosen the point by
    ''' control and supply domain, so no further rule applies to the object type.
    ''' </summary>
    Public Function isSPvalid(ByVal item As Integer, ByVal strMap As String, ByVal strSupplyPoint As String, ByVal strObjectType As String) As Boolean
        Dim rs As New ADODB.Recordset
        Dim blnValid As Boolean = False
        Try
            modDB.openDBRecordset(item, rs, "SELECT Supply_Point FROM Resupply_Points WHERE Map = ? AND Supply_Point = ?;", New Object() {strMap, strSupplyPoint})
            blnValid = Not rs.EOF
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.isSPvalid: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return blnValid
    End Function

    Public Function isConcreteRunway(ByVal intAirbaseType As Integer) As Boolean
        Return intAirbaseType >= intNormalBaseThreshold And intAirbaseType < intTemporaryBaseThreshold
    End Function

    ' Sector_Weather rows are read under the map name itself.
    Public Function Sector(ByVal strMap As String) As String
        Return strMap
    End Function

    ' No table holds a base's altitude.
    Public Function dblBaseAltitude(ByVal item As Integer, ByVal strAirbase As String) As Double
        Return dblDefaultSpawnAltitude
    End Function

#End Region

#Region "Units, freight and task forces"

    ''' <summary>
    ''' The groups carried by a transport in the last mission, each followed by "|".
    ''' </summary>
    Public Function strFreightParatroopers(ByVal item As Integer, ByVal strTransportGroup As String) As String
        Dim rs As New ADODB.Recordset
        Dim strFreight As String = ""
        Try
            modDB.openDBRecordset(item, rs, "SELECT Obj_Group_Name FROM ObjMissionData WHERE Mission_Name = ? AND Transporting_Group = ? AND Quantity > 0;", New Object() {strLastMissionName, strTransportGroup})
            Do Until rs.EOF
                strFreight = strFreight & rs.Fields("Obj_Group_Name").Value & "|"
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.strFreightParatroopers: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return strFreight
    End Function

    ''' <summary>
    ''' The group's Task_Force_Rank ("Leader" or "Subordinate") for the sequence on this map, with
    ''' the task force name returned in strTaskForce. A group in no task force gives "" for both.
    ''' </summary>
    Public Function strUnitRelationship(ByVal item As Integer, ByVal strGroup As String, ByVal strSequence As String, ByRef strTaskForce As String) As String
        Dim rs As New ADODB.Recordset
        Dim strRank As String = ""
        Try
            strTaskForce = ""
            modDB.openDBRecordset(item, rs, "SELECT Task_Force_Name, Task_Force_Rank FROM Task_Forces WHERE Unit_Group_Name = ? AND Mission_Sequence = ? AND Map = ?;", New Object() {strGroup, strSequence, strThisMissionMap})
            If Not rs.EOF Then
                strTaskForce = rs.Fields("Task_Force_Name").Value & ""
                strRank = rs.Fields("Task_Force_Rank").Value & ""
            End If
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.strUnitRelationship: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return strRank
    End Function

    ''' <summary>
    ''' X and Y default to "0" because the dispersal adjustment does arithmetic on them.
    ''' </summary>
    Public Sub subSetTaskForceMemberDefault(ByRef udtMember As SE_TaskForceMember)
        udtMember.X = "0"
        udtMember.Y = "0"
        udtMember.Rank = ""
        udtMember.TaskForce = ""
    End Sub

    ''' <summary>
    ''' Skill 0 to 3 as text: Rookie, Average, Veteran, Ace. Other values give "".
    ''' </summary>
    Public Function strSkillText(ByVal intSkill As Integer) As String
        Select Case intSkill
            Case 0
                Return "Rookie"
            Case 1
                Return "Average"
            Case 2
                Return "Veteran"
            Case 3
                Return "Ace"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The last field of a parked aircraft static. The campaign data holds no national code for a
    ''' group, so the field is left empty.
    ''' </summary>
    Public Function strNationalCode(ByVal item As Integer, ByVal strGroup As String, ByVal strObjectClass As String, ByVal strArmy As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' True when the group is an aircraft carrier (class SAC...) in the given mission.
    ''' </summary>
    Public Function isCarrier(ByVal item As Integer, ByVal strGroup As String, ByVal strMissionName As String) As Boolean
        Dim rs As New ADODB.Recordset
        Dim blnCarrier As Boolean = False
        Try
            modDB.openDBRecordset(item, rs, "SELECT Obj_Group_Name FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = ? AND ObjMissionData.Obj_Group_Name = ? AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND Object_Specifications.Object_Class LIKE 'SAC%';", New Object() {strMissionName, strGroup})
            blnCarrier = Not rs.EOF
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.isCarrier: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Return blnCarrier
    End Function

    ''' <summary>
    ''' Destroys the given fraction (1 = all) of every group the transporter carries in the
    ''' mission. Each group keeps Floor(Quantity * (1 - fraction)); each lost member is logged in
    ''' ActionData at X, Y (member names are the group plus a 0-based index), which also leaves
    ''' its wreck. A group wiped out is left at X, Y with no fuel and no transporter.
    ''' </summary>
    Public Sub subDestroyFreight(ByVal item As Integer, ByVal strTransporter As String, ByVal dblX As Double, ByVal dblY As Double, ByVal strEvent As String, ByVal strAttacker As String, ByVal strMissionName As String, ByVal strEventTime As String, ByVal dblFraction As Double)
        Dim rs As New ADODB.Recordset
        Dim strGroup As String
        Dim intQuantity As Integer
        Dim intRemaining As Integer
        Dim i As Integer
        Try
            modDB.openDBRecordset(item, rs, "SELECT * FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = ? AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Transporting_Group = ? AND ObjMissionData.Quantity > 0 AND Object_Specifications.Object_Class <> 'SAC' AND Object_Specifications.Object_Class <> 'SACE';", _
                New Object() {strMissionName, strTransporter})
            Do Until rs.EOF
                strGroup = rs.Fields("Obj_Group_Name").Value & ""
                intQuantity = CInt(rs.Fields("Quantity").Value)
                intRemaining = CInt(Math.Floor(intQuantity * (1 - Math.Min(1, Math.Max(0, dblFraction))) + 0.000001))
                For i = intRemaining To intQuantity - 1
                    modDB.ExecuteDBCommand(item, "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, X_Axis, Y_Axis, EventTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                        New Object() {strGroup & i, strGroup, strEvent, strAttacker, strAttacker, strMissionName, CInt(dblX), CInt(dblY), strEventTime})
                Next
                If intRemaining = 0 Then
                    modDB.ExecuteDBCommand(item, "UPDATE ObjMissionData SET Quantity = 0, Fuel = 0, Fuel_Freight = 0, Start_X_Axis = ?, Start_Y_Axis = ?, Transporting_Group = 'Independent' WHERE Mission_Name = ? AND Obj_Group_Name = ?;", _
                        New Object() {dblX, dblY, strMissionName, strGroup})
                ElseIf intRemaining < intQuantity Then
                    modDB.ExecuteDBCommand(item, "UPDATE ObjMissionData SET Quantity = ? WHERE Mission_Name = ? AND Obj_Group_Name = ?;", New Object() {intRemaining, strMissionName, strGroup})
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subDestroyFreight: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Puts down at X, Y what the stopped transporter still carries after subDestroyFreight took
    ''' its share. The groups are marked 'Disembark', which the debrief turns into 'Independent'.
    ''' </summary>
    Public Sub subUnloadFreight(ByVal item As Integer, ByVal strTransporter As String, ByVal strMissionName As String, ByVal dblX As Double, ByVal dblY As Double, ByVal dblFraction As Double)
        Try
            modDB.ExecuteDBCommand(item, "UPDATE ObjMissionData SET Transporting_Group = 'Disembark', Start_X_Axis = ?, Start_Y_Axis = ? WHERE Mission_Name = ? AND Transporting_Group = ? AND Quantity > 0;", _
                New Object() {dblX, dblY, strMissionName, strTransporter})
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subUnloadFreight: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Loads onto each vehicle unit (class V) that moved out last mission (has Waypoints of it)
    ''' the groups it transports (Transporting_Group, Quantity > 0): they take its position and
    ''' heading, as the analyzer puts carried units on their transporters, so the debrief's
    ''' transport steps (subAdvanceUnit, subDestroyFreight) move and destroy them with it.
    ''' </summary>
    Public Sub loadVehicleConvoys(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Try
            modDB.openDBRecordset(item, rs, "SELECT DISTINCT ObjMissionData.Obj_Group_Name, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, ObjMissionData.Start_Orientation FROM ObjMissionData, Object_Specifications, Waypoints WHERE ObjMissionData.Mission_Name = ? AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND Object_Specifications.Object_Class LIKE 'V%' AND ObjMissionData.Quantity > 0 AND Waypoints.Mission_Name = ObjMissionData.Mission_Name AND Waypoints.Unit_Group = ObjMissionData.Obj_Group_Name;", _
                New Object() {strLastMissionName})
            Do Until rs.EOF
                modDB.ExecuteDBCommand(item, "UPDATE ObjMissionData SET Start_X_Axis = ?, Start_Y_Axis = ?, Start_Orientation = ? WHERE Mission_Name = ? AND Transporting_Group = ? AND Quantity > 0;", _
                    New Object() {rs.Fields("Start_X_Axis").Value, rs.Fields("Start_Y_Axis").Value, rs.Fields("Start_Orientation").Value, strLastMissionName, rs.Fields("Obj_Group_Name").Value & ""})
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.loadVehicleConvoys: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "Combined units"

    Friend Function getCUMember(ByVal cu As SE_CombinedUnit, ByVal intSlot As Integer) As String
        Select Case intSlot
            Case 1 : Return cu.Member1
            Case 2 : Return cu.Member2
            Case 3 : Return cu.Member3
            Case 4 : Return cu.Member4
            Case 5 : Return cu.Member5
            Case 6 : Return cu.Member6
            Case 7 : Return cu.Member7
            Case 8 : Return cu.Member8
            Case 9 : Return cu.Member9
            Case 10 : Return cu.Member10
            Case 11 : Return cu.Member11
            Case 12 : Return cu.Member12
            Case 13 : Return cu.Member13
            Case 14 : Return cu.Member14
            Case 15 : Return cu.Member15
            Case Else : Return cu.Member16
        End Select
    End Function

    ''' <summary>
    ''' A slot holds a member unless it is destroyed, empty ("no member") or never set.
    ''' </summary>
    Friend Function isCUMemberPresent(ByVal strMember As String) As Boolean
        Return strMember <> COMBINED_MEMBER_DESTROYED And strMember <> COMBINED_NO_MEMBER And strMember <> COMBINED_MEMBER_NOT_SET
    End Function

    Friend Sub subSetCUMember(ByRef cu As SE_CombinedUnit, ByVal intSlot As Integer, ByVal strMember As String)
        Select Case intSlot
            Case 1 : cu.Member1 = strMember
            Case 2 : cu.Member2 = strMember
            Case 3 : cu.Member3 = strMember
            Case 4 : cu.Member4 = strMember
            Case 5 : cu.Member5 = strMember
            Case 6 : cu.Member6 = strMember
            Case 7 : cu.Member7 = strMember
            Case 8 : cu.Member8 = strMember
            Case 9 : cu.Member9 = strMember
            Case 10 : cu.Member10 = strMember
            Case 11 : cu.Member11 = strMember
            Case 12 : cu.Member12 = strMember
            Case 13 : cu.Member13 = strMember
            Case 14 : cu.Member14 = strMember
            Case 15 : cu.Member15 = strMember
            Case Else : cu.Member16 = strMember
        End Select
    End Sub

    ''' <summary>
    ''' The in-game name that the last build gave the member in a slot (UNM1..UNM16).
    ''' </summary>
    Friend Function getCUUNM(ByVal cu As SE_CombinedUnit, ByVal intSlot As Integer) As String
        Select Case intSlot
            Case 1 : Return cu.UNM1
            Case 2 : Return cu.UNM2
            Case 3 : Return cu.UNM3
            Case 4 : Return cu.UNM4
            Case 5 : Return cu.UNM5
            Case 6 : Return cu.UNM6
            Case 7 : Return cu.UNM7
            Case 8 : Return cu.UNM8
            Case 9 : Return cu.UNM9
            Case 10 : Return cu.UNM10
            Case 11 : Return cu.UNM11
            Case 12 : Return cu.UNM12
            Case 13 : Return cu.UNM13
            Case 14 : Return cu.UNM14
            Case 15 : Return cu.UNM15
            Case Else : Return cu.UNM16
        End Select
    End Function

    Friend Sub subSetCUUNM(ByRef cu As SE_CombinedUnit, ByVal intSlot As Integer, ByVal strName As String)
        Select Case intSlot
            Case 1 : cu.UNM1 = strName
            Case 2 : cu.UNM2 = strName
            Case 3 : cu.UNM3 = strName
            Case 4 : cu.UNM4 = strName
            Case 5 : cu.UNM5 = strName
            Case 6 : cu.UNM6 = strName
            Case 7 : cu.UNM7 = strName
            Case 8 : cu.UNM8 = strName
            Case 9 : cu.UNM9 = strName
            Case 10 : cu.UNM10 = strName
            Case 11 : cu.UNM11 = strName
            Case 12 : cu.UNM12 = strName
            Case 13 : cu.UNM13 = strName
            Case 14 : cu.UNM14 = strName
            Case 15 : cu.UNM15 = strName
            Case Else : cu.UNM16 = strName
        End Select
    End Sub

    ''' <summary>
    ''' Marks every member slot of the combined unit destroyed and its strength 0.
    ''' subStoreCombinedUnits then removes it from Combined_Unit_Status.
    ''' </summary>
    Public Sub subDestroyCU(ByRef cu As SE_CombinedUnit)
        Dim i As Integer
        cu.CurrentStrength = 0
        For i = 1 To Math.Min(16, cu.MaxStrength)
            subSetCUMember(cu, i, COMBINED_MEMBER_DESTROYED)
        Next
    End Sub

    ''' <summary>
    ''' Brings the member slots in line with the strength the caller has set: surviving members are
    ''' marked destroyed from the last slot down until CurrentStrength remain.
    ''' </summary>
    Public Sub subDamageCU(ByVal item As Integer, ByVal strMissionName As String, ByRef cu As SE_CombinedUnit)
        Dim i As Integer
        Dim intSurvivors As Integer = 0
        For i = 1 To Math.Min(16, cu.MaxStrength)
            If isCUMemberPresent(getCUMember(cu, i)) Then intSurvivors = intSurvivors + 1
        Next
        For i = Math.Min(16, cu.MaxStrength) To 1 Step -1
            If intSurvivors <= cu.CurrentStrength Then Exit For
            If isCUMemberPresent(getCUMember(cu, i)) Then
                subSetCUMember(cu, i, COMBINED_MEMBER_DESTROYED)
                intSurvivors = intSurvivors - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes hashCombinedUnit to the mission's Combined_Unit_Status rows, under the map of the
    ''' mission's MissionData row: each unit's row is replaced by its type, class, nation,
    ''' strengths and twelve member columns. A destroyed unit (strength 0) keeps no row.
    ''' </summary>
    Public Sub subStoreCombinedUnits(ByVal item As Integer, ByVal strMissionName As String)
        Dim cu As SE_CombinedUnit
        Dim avarValues(19) As Object
        Dim i As Integer
        Try
            For Each de As DictionaryEntry In hashCombinedUnit
                cu = CType(de.Value, SE_CombinedUnit)
                modDB.ExecuteDBCommand(item, "DELETE " & modDB.strSQLglob(item) & " FROM Combined_Unit_Status WHERE Mission = ? AND Unit_Group = ?;", New Object() {strMissionName, de.Key & ""})
                If cu.CurrentStrength > 0 Then
                    avarValues(0) = strMissionName
                    avarValues(1) = de.Key & ""
                    avarValues(2) = cu.Type & ""
                    avarValues(3) = cu.CUClass & ""
                    avarValues(4) = cu.Nation & ""
                    avarValues(5) = cu.MaxStrength
                    avarValues(6) = cu.CurrentStrength
                    For i = 1 To 12
                        avarValues(6 + i) = getCUMember(cu, i) & ""
                    Next
                    avarValues(19) = strMissionName
                    modDB.ExecuteDBCommand(item, "INSERT INTO Combined_Unit_Status (Map, Mission, Unit_Group, Object_Type, Class, Nation, Max_Strength, Current_Strength, " & _
                        "Member1, Member2, Member3, Member4, Member5, Member6, Member7, Member8, Member9, Member10, Member11, Member12) " & _
                        "SELECT Map, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ? FROM MissionData WHERE Mission_Name = ?;", avarValues)
                End If
            Next
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subStoreCombinedUnits: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "Ships, movement and readiness"

    ''' <summary>
    ''' The ship group's Total_Damage (a 0 to 1 fraction) and gun damage from the loaded
    ''' Ship_Damage_Status; 0 and 0 for a ship with no status row.
    ''' </summary>
    Public Sub getShipDamageValues(ByVal strGroup As String, ByRef dblDamage As Double, ByRef dblGunDamage As Double)
        Dim udtShip As SE_Ship_Damage
        dblDamage = 0
        dblGunDamage = 0
        If hashShipStatus.ContainsKey(strGroup) Then
            udtShip = CType(hashShipStatus(strGroup), SE_Ship_Damage)
            dblDamage = udtShip.Total_Damage
            dblGunDamage = udtShip.Guns
        End If
    End Sub

    ''' <summary>
    ''' The naval rate-of-fire field of ship chiefs and statics: the campaign setting as the FMB
    ''' value (setting x 0.1, so 10 gives "1.0"), the same figure the options page shows.
    ''' </summary>
    Public Function strNROF(ByVal dblDamage As Double, ByVal dblGunDamage As Double, ByVal varFuel As Object) As String
        Return Format(CS_Naval_Rate_Of_Fire * 0.1, "0.0")
    End Function

    Public Function strShipSpeed(ByVal dblSpeed As Double) As String
        Return Format(dblSpeed, "0.0####")
    End Function

    Public Function dblShipSpeedFactor(ByVal dblDamage As Double) As Double
        Return Math.Max(0, 1 - dblDamage)
    End Function

    ''' <summary>
    ''' The maximum speed the profile allows intSeconds after the last sequence start: the speed of
    ''' the last entry whose elapsed time is not later. With no profile the speed is unlimited.
    ''' </summary>
    Public Function dblMaxSpeedFromProfile(ByVal intSeconds As Integer, ByVal udtProfile As SE_MaxSpeedProfile) As Double
        Dim astrTimes() As String
        Dim astrSpeeds() As String
        Dim i As Integer
        Dim dblSpeed As Double = Double.MaxValue
        If Len(udtProfile.strElapsedTime) = 0 Then Return dblSpeed
        astrTimes = Split(udtProfile.strElapsedTime, "|")
        astrSpeeds = Split(udtProfile.strMaxSpeed & "", "|")
        For i = 0 To Math.Min(astrTimes.GetUpperBound(0), astrSpeeds.GetUpperBound(0))
            If Val(astrTimes(i)) <= intSeconds Then dblSpeed = Val(astrSpeeds(i))
        Next
        Return dblSpeed
    End Function

    ''' <summary>
    ''' Scales artillery range by morale: MORALE_EXCELLENT keeps the full range and each step
    ''' down loses an equal share, so MORALE_DESPERATE keeps 1 / (MORALE_EXCELLENT + 1).
    ''' </summary>
    Public Function dblMoraleMultiplier(ByVal intMorale As Integer) As Double
        intMorale = Math.Min(MORALE_EXCELLENT, Math.Max(MORALE_DESPERATE, intMorale))
        Return (intMorale + 1) / (MORALE_EXCELLENT + 1)
    End Function

    ''' <summary>
    ''' How many of the requested aircraft (at most the group's quantity) are serviceable: each
    ''' fails a roll against its side's aircraft breakdown rate. At least one aircraft flies.
    ''' </summary>
    Public Function intFlightworthy(ByVal intQuantity As Integer, ByVal intStrength As Integer, ByVal strNation As String) As Integer
        Dim intRate As Integer = 0
        Dim intRoll As Integer
        Dim intPlanes As Integer
        Dim i As Integer
        Select Case strNation
            Case "r"
                intRate = CS_Aircraft_Breakdown_Rate_Allied
            Case "g"
                intRate = CS_Aircraft_Breakdown_Rate_Axis
        End Select
        intPlanes = Math.Min(intQuantity, intStrength)
        For i = 1 To intPlanes
            intRoll = 100 * Rnd()
            If intRoll < intRate And intPlanes > 1 Then intPlanes = intPlanes - 1
        Next
        Return intPlanes
    End Function

    ''' <summary>
    ''' Returns in intDuration the last mission's MissionData.Duration in seconds and sets
    ''' dtLastMissionStart to its Mis_Date + Mis_Time hours (the analysis reaches here without a
    ''' build having set it) and dtLastMissionEnd to that + Duration.
    ''' </summary>
    Public Sub subMissionTimes(ByVal item As Integer, ByRef intDuration As Integer)
        Dim rs As New ADODB.Recordset
        Try
            intDuration = 0
            modDB.openDBRecordset(item, rs, "SELECT * FROM MissionData WHERE Mission_Name = ?;", New Object() {strLastMissionName})
            If rs.EOF Then
                basMess.MessageBox("basMissionBuilder.subMissionTimes: no previous mission?", MsgBoxStyle.Information)
            Else
                dtLastMissionStart = DateAdd(DateInterval.Hour, CDbl(rs.Fields("Mis_Time").Value), CDate(rs.Fields("Mis_Date").Value))
                intDuration = CInt(rs.Fields("Duration").Value)
                dtLastMissionEnd = DateAdd(DateInterval.Second, intDuration, dtLastMissionStart)
            End If
            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subMissionTimes: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A field value as text, "" for a null.
    ''' </summary>
    Private Function strDBValue(ByVal varValue As Object) As String
        Return varValue & ""
    End Function

    ''' <summary>
    ''' A field value as a number, 0 for a null.
    ''' </summary>
    Private Function dblDBValue(ByVal varValue As Object) As Double
        If IsDBNull(varValue) OrElse varValue Is Nothing Then Return 0
        Return CDbl(varValue)
    End Function

End Module
