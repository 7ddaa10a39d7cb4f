' Loads the in-memory tables used to analyse a played mission. subLoadUnitHashtable fills hashUnit
' with one record per undissolved, non-infantry group of the previous mission. It also registers
' each named transporting group once in hashTransporter, then runs the combined-unit loaders and
' the two damage loaders below. subLoadShipDamageValues writes stored damage onto entries already
' in hashUnit and opens an empty hashShipEvents record per ship, so it depends on hashUnit being
' filled first. subLoadInstallationDamageValues fills hashInstallation for the current map. Every
' query goes through openDBRecordset with the caller's item and doubles single quotes in the names
' it embeds.
Partial Module modMissionAnalyzer


    ''' <summary>
    ''' isValid ends True only if the unit loop and all four follow-up loaders are reached without
    ''' an exception escaping here. subLoadShipDamageValues and subLoadInstallationDamageValues
    ''' catch their own errors, so a failure inside either still leaves isValid True.
    ''' </summary>
    Private Sub subLoadUnitHashtable(ByVal item As Integer, ByRef isValid As Boolean)
        Dim rsMission As New ADODB.Recordset, rs As New ADODB.Recordset, rsReplay As New ADODB.Recordset
        Dim strQuery As String, strGroupName As String

        Dim MyUnit As SE_Unit, MyTransporter As SE_Transporter

        Try
            isValid = False
            ' The join takes the unit type's specification row and the mission's map row. Only
            ' groups whose mission name and map match the previous mission qualify, and the shared
            ' Theatre condition keeps a mission name from matching rows of another theatre.
            ' Ordering by group name puts any duplicate group names next to each other.
            strQuery = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData" &
  " WHERE ObjMissionData.Mission_Name = MissionData.Mission_Name AND ObjMissionData.Mission_Name = '" & Replace(strPreviousMissionFileName, "'", "''") &
  "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Dissolved = 0" &
  " AND MissionData.Map = '" & Replace(strPreviousMap, "'", "''") &
  "' AND ObjMissionData.Theatre = MissionData.Theatre AND Object_Specifications.Object_Class <> 'INF' ORDER BY ObjMissionData.Obj_Group_Name"
            openDBRecordset(item, rsMission, strQuery)
            Do While Not rsMission.EOF
                strGroupName = rsMission.Fields("Obj_Group_Name").Value
                ' MyUnit is reset to defaults on each row, so fields not read below do not carry
                ' over from the previous group.
                subSetUnitDefault(MyUnit)
                With MyUnit
                    .Unit_Name = rsMission.Fields("Unit_Name").Value
                    .Object_Group_Name = rsMission.Fields("Obj_Group_Name").Value
                    .Object_Type = rsMission.Fields("Obj_Type").Value
                    .Nationality = rsMission.Fields("Obj_Nationality").Value
                    ' Only the nationality code "r" takes the allied display name; any other code,
                    ' including an empty one, takes the axis name.
                    If .Nationality = "r" Then
                        .Verbose_Type = rsMission.Fields("Verbose_Names_Allies").Value
                    Else
                        .Verbose_Type = rsMission.Fields("Verbose_Names_Axis").Value
                    End If
                    .Object_Class = rsMission.Fields("Object_Class").Value
                    .Parent = rsMission.Fields("Obj_Parent").Value
                    .Transporting_Group = rsMission.Fields("Transporting_Group").Value
                    .X = rsMission.Fields("Start_X_Axis").Value
                    .Y = rsMission.Fields("Start_Y_Axis").Value
                    .Z = rsMission.Fields("Start_Orientation").Value
                    .Fuel = rsMission.Fields("Fuel").Value
                    .Fuel_Capacity = rsMission.Fields("Fuel_Capacity").Value
                    .Fuel_Freight = rsMission.Fields("Fuel_Freight").Value
                    .Skill = rsMission.Fields("Skill").Value
                    .Skill0 = rsMission.Fields("Skill0").Value
                    .Skill1 = rsMission.Fields("Skill1").Value
                    .Skill2 = rsMission.Fields("Skill2").Value
                    .Skill3 = rsMission.Fields("Skill3").Value
                    .OnlyAI = rsMission.Fields("OnlyAI").Value
                    ' Quantity is clamped to 0..4, so a stored 7 loads as 4 and a stored -2 loads
                    ' as 0.
                    .Quantity = Min(4, Max(0, rsMission.Fields("Quantity").Value))
                    .Morale = rsMission.Fields("Morale").Value
                    ' Refueling, Refueling_Time and Penalty only get a floor of 0, with no upper
                    ' limit.
                    .Refueling = Max(0, rsMission.Fields("Refueling").Value)
                    .RefuelingTime = Max(0, rsMission.Fields("Refueling_Time").Value)
                    .Penalty = Max(0, rsMission.Fields("Penalty").Value)
                    ' Recon is a percentage clamped to 0..100, so 130 becomes 100.
                    .Recon = Min(100, Max(0, rsMission.Fields("Recon_Percent").Value))
                    .Skin = rsMission.Fields("Skin").Value
                    .TargetX = rsMission.Fields("GAttack_X_Axis").Value
                    .TargetY = rsMission.Fields("GAttack_Y_Axis").Value
                    .Speed = rsMission.Fields("Speed").Value
                    .Range = rsMission.Fields("Range").Value
                End With
                ' A repeated group name stops the whole load. The recordset is closed and the sub
                ' leaves with isValid still False, and none of the follow-up loaders run.
                If Not hashUnit.ContainsKey(strGroupName) Then
                    hashUnit(strGroupName) = MyUnit
                Else
                    MessageBox("modMissionAnalyzer.subLoadUnitHashtable: duplicate hashkey for " & strGroupName, MsgBoxStyle.Information)
                    rsMission.Close()
                    Exit Sub
                End If
                ' Independent and Disembark are the two values that mark a unit as not carried.
                ' Any other value names a transporter group, which gets a default entry only the
                ' first time it is seen, so several passengers share one record.
                If MyUnit.Transporting_Group <> "Independent" And MyUnit.Transporting_Group <> "Disembark" Then
                    If Not hashTransporter.ContainsKey(MyUnit.Transporting_Group) Then  'passes if transporter hasn't been stored
                        subSetTransporterDefault(MyTransporter)
                        MyTransporter.Name = MyUnit.Transporting_Group
                        hashTransporter(MyUnit.Transporting_Group) = MyTransporter
                    End If
                End If
                rsMission.MoveNext()
            Loop
            rsMission.Close()
            ' These calls run only after hashUnit is complete. The ship damage loader can update
            ' only groups already stored there.
            subLoadCombinedUnits(item, strPreviousMissionFileName, True)
            ' The members' in-game names in the played mission, so a logged loss finds its slot.
            subLoadCombinedUnitNames(item, StrMissionName)
            subLoadShipDamageValues(item, strPreviousMissionFileName)
            subLoadInstallationDamageValues(item, strPreviousMissionFileName)
            isValid = True
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subLoadUnitHashtable: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The query filters on strThisMap, and the strMissionName argument is not read. Rows come in
    ''' Location order, and each row sets or replaces the entry keyed by its Location.
    ''' </summary>
    Private Sub subLoadInstallationDamageValues(ByVal item As Integer, ByVal strMissionName As String)
        Dim intDamage As Integer
        Dim strInstallationName As String, strInstallationType As String, rs As New ADODB.Recordset
        Dim strQuery As String
        Dim MyInstallation As SE_Installation = Nothing
        Try
            strQuery = "SELECT * FROM Industrial_Installations" &
             " WHERE Map = '" & Replace(strThisMap, "'", "''") & "' ORDER BY Location" &
             ";"
            openDBRecordset(item, rs, strQuery)
            Do Until rs.EOF
                strInstallationName = rs.Fields("Location").Value
                strInstallationType = rs.Fields("Installation_Type").Value
                intDamage = rs.Fields("Damage_Level").Value
                ' An existing entry is read back, so any fields these lines do not set keep their
                ' earlier values. The six listed fields are then overwritten, and the entry is
                ' stored back under the same key.
                If hashInstallation.ContainsKey(strInstallationName) Then
                    MyInstallation = CType(hashInstallation(strInstallationName), SE_Installation)
                    With MyInstallation
                        .Name = strInstallationName
                        .Type = strInstallationType
                        .Damage_Old = intDamage
                        ' Damage_Old holds the damage level stored in the database, while
                        ' Damage_New starts at 0 for this analysis.
                        .Damage_New = 0
                        .Holding = rs.Fields("Holding").Value
                        .Production_Points = rs.Fields("Production_Points").Value
                    End With
                    hashInstallation(strInstallationName) = MyInstallation
                Else
                    With MyInstallation
                        .Name = strInstallationName
                        .Type = strInstallationType
                        .Damage_Old = intDamage
                        .Damage_New = 0
                        .Holding = rs.Fields("Holding").Value
                        .Production_Points = rs.Fields("Production_Points").Value
                    End With
                    hashInstallation(strInstallationName) = MyInstallation
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subLoadInstallationDamageValues: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            ' A State above 0 means the recordset was opened, so only an open recordset is closed
            ' after an error.
            If rs.State > 0 Then rs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Each Ship_Damage_Status row for the mission sets five damage values on the matching hashUnit
    ''' entry. A row whose Ship_Unit is not in hashUnit gets no damage values but still gets an
    ''' event record.
    ''' </summary>
    Private Sub subLoadShipDamageValues(ByVal item As Integer, ByVal strMissionName As String)
        Dim dblGuns As Double, dblHull1 As Double, dblHull2 As Double, dblHull3 As Double, dblTotalDamage As Double
        Dim strUnitGroupName As String, rs As New ADODB.Recordset, strQuery As String
        Dim MyUnit As SE_Unit, MyShipEvents As SE_Ship_Damage_Events
        Try
            strQuery = "SELECT * FROM Ship_Damage_Status WHERE Mission_Name = '" & Replace(strMissionName, "'", "''") & "' ORDER BY Ship_Unit;"
            openDBRecordset(item, rs, strQuery)
            Do Until rs.EOF
                strUnitGroupName = rs.Fields("Ship_Unit").Value
                dblTotalDamage = rs.Fields("Total_Damage").Value
                dblHull1 = rs.Fields("Hull1").Value
                dblHull2 = rs.Fields("Hull2").Value
                dblHull3 = rs.Fields("Hull3").Value
                dblGuns = rs.Fields("Guns").Value
                ' The unit is read out, its damage fields are set from this row, and it is stored
                ' back under the same key so the stored entry holds the new values.
                If hashUnit.ContainsKey(strUnitGroupName) Then
                    MyUnit = CType(hashUnit(strUnitGroupName), SE_Unit)
                    With MyUnit
                        .ShipDamage = dblTotalDamage
                        .Hull1Damage = dblHull1
                        .Hull2Damage = dblHull2
                        .Hull3Damage = dblHull3
                        .GunDamage = dblGuns
                    End With
                    hashUnit(strUnitGroupName) = MyUnit
                End If
                ' Each ship gets one event record with empty antagonist, class, type and chunk
                ' fields. Unlike a duplicate in the unit loader, a duplicate ship row here is only
                ' reported: its damage values have already been applied above, and the loop goes
                ' on.
                If Not hashShipEvents.ContainsKey(strUnitGroupName) Then
                    MyShipEvents.Group_Name = strUnitGroupName
                    MyShipEvents.LastAntagonist = ""
                    MyShipEvents.Ship_Class = ""
                    MyShipEvents.Ship_Type = ""
                    MyShipEvents.ChunkEvents = ""
                    hashShipEvents(strUnitGroupName) = MyShipEvents
                Else    'report error and continue
                    MessageBox("modMissionAnalyzer.subLoadShipDamageValues: trying to load ship status for duplicate unit " & strUnitGroupName, MsgBoxStyle.Information)
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            MessageBox("modMissionAnalyzer.subLoadShipDamageValues: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
            If rs.State > 0 Then rs.Close()
        End Try
    End Sub
End Module
