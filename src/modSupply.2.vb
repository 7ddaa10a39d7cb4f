Partial Module modSupply
    ' Unit strength, submarine states, loadout supply, ship repair and the removal of missions in
    ' progress, used by the supply process, the analyzer and the Advance Clock tab.

    Dim SHIP_REPAIR_RATE As Integer = 1 ' per cent of full damage repaired per period (hour of the clock, or mission)

    ''' <summary>
    ''' The share (0 to 1) of its full strength a combined unit still has. Any other group counts
    ''' as full strength. Without loaded combined units (the Advance Clock tab), the last mission's
    ''' Combined_Unit_Status row is read.
    ''' </summary>
    Public Function dblCUStrength(ByVal item As Integer, ByVal strGroup As String) As Double
        Dim udtCU As SE_CombinedUnit
        Dim rsCU As New ADODB.Recordset
        Try
            dblCUStrength = 1.0#
            If hashCombinedUnit.ContainsKey(strGroup) Then
                udtCU = hashCombinedUnit(strGroup)
                If udtCU.MaxStrength > 0 Then dblCUStrength = udtCU.CurrentStrength / udtCU.MaxStrength
            ElseIf hashCombinedUnit.Count = 0 Then
                openDBRecordset(item, rsCU, "SELECT Max_Strength, Current_Strength FROM Combined_Unit_Status WHERE Mission = ? AND Unit_Group = ?", New Object() {strLastMissionName, strGroup})
                If Not rsCU.EOF Then
                    If rsCU.Fields("Max_Strength").Value > 0 Then dblCUStrength = rsCU.Fields("Current_Strength").Value / rsCU.Fields("Max_Strength").Value
                End If
                rsCU.Close()
            End If
        Catch ex As Exception
            basMess.MessageBox("modSupply.dblCUStrength: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' A submarine type whose name ends in "_Sub" is submerged; its surfaced twin ends in "_Srf".
    ''' </summary>
    Public Function strSubmarineState(ByVal strObjType As String) As String
        If LCase(Right(strObjType, 4)) = "_sub" Then
            strSubmarineState = "submerged"
        Else
            strSubmarineState = "surfaced"
        End If
    End Function

    ''' <summary>
    ''' The surfaced type of a submarine type; a surfaced type is returned unchanged.
    ''' </summary>
    Public Function strSurfacedSub(ByVal strObjType As String) As String
        If strSubmarineState(strObjType) = "submerged" Then
            strSurfacedSub = Left(strObjType, Len(strObjType) - 4) & "_Srf"
        Else
            strSurfacedSub = strObjType
        End If
    End Function

    ''' <summary>
    ''' The supply each aircraft draws for its weapons load. No table gives the weight of a load,
    ''' so a load draws nothing and a flight takes its internal fuel only.
    ''' </summary>
    Public Function intLoadoutFuel(ByVal strLoadout As String) As Integer
        intLoadoutFuel = 0
    End Function

    ''' <summary>
    ''' Repairs ship damage (shares 0 to 1) by SHIP_REPAIR_RATE per cent for each period, never
    ''' below 0. The fuel is capped at what the repaired ship can hold, as the analyzer caps it.
    ''' </summary>
    Public Sub subRepairShipDamage(ByVal dblPeriods As Double, ByVal dblTotalDamage As Double, ByVal dblHull1Damage As Double, ByVal dblHull2Damage As Double, ByVal dblHull3Damage As Double, ByVal dblGunsDamage As Double, ByVal dblFuel As Double, ByVal dblFuelCapacity As Double, ByRef dblNewTotalDamage As Double, ByRef dblNewHull1Damage As Double, ByRef dblNewHull2Damage As Double, ByRef dblNewHull3Damage As Double, ByRef dblNewGunsDamage As Double, ByRef dblNewFuel As Double)
        Dim dblRepair As Double
        Try
            dblRepair = dblPeriods * SHIP_REPAIR_RATE / 100.0#
            dblNewTotalDamage = Math.Max(0, dblTotalDamage - dblRepair)
            dblNewHull1Damage = Math.Max(0, dblHull1Damage - dblRepair)
            dblNewHull2Damage = Math.Max(0, dblHull2Damage - dblRepair)
            dblNewHull3Damage = Math.Max(0, dblHull3Damage - dblRepair)
            dblNewGunsDamage = Math.Max(0, dblGunsDamage - dblRepair)
            dblNewFuel = Math.Max(0, Math.Min(dblFuel, dblFuelCapacity * (1 - Math.Min(1, dblNewTotalDamage))))
        Catch ex As Exception
            basMess.MessageBox("modSupply.subRepairShipDamage: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the missions in progress: the unreached waypoints of the last analyzed mission.
    ''' </summary>
    Public Sub subFlushIP(ByVal item As Integer)
        Dim strMission As String = ""
        Try
            GetAnalyzedMission(item, strMission)
            ExecuteDBCommand(item, "DELETE " & strSQLglob(item) & " FROM Waypoints WHERE Mission_Name = ? AND Reached = 0;", New Object() {strMission})
        Catch ex As Exception
            basMess.MessageBox("modSupply.subFlushIP: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
