Partial Module modUtilities
    '=======================================================================
    '  Unit, transporter and combined unit records shared by the mission
    '  analyzer and the mission builder: their defaults, the combined units
    '  of a mission, fuel capacities and the air forces of the campaign.
    '=======================================================================

    ''' <summary>
    ''' Resets every field of a unit record, which the callers reuse from one unit to the next. A
    ''' unit is Independent (carried by nobody) and flies the default skin until told otherwise.
    ''' </summary>
    Public Sub subSetUnitDefault(ByRef udtUnit As SE_Unit)
        udtUnit = New SE_Unit
        With udtUnit
            .Nationality = ""
            .Object_Group_Name = ""
            .Object_Type = ""
            .Verbose_Type = ""
            .Object_Class = ""
            .Parent = ""
            .Transporting_Group = "Independent"
            .Penalty0Log = ""
            .Penalty1Log = ""
            .Penalty2Log = ""
            .Penalty3Log = ""
            .Skin = "default"
            .Unit_Name = ""
        End With
    End Sub

    ''' <summary>
    ''' A transporter that no unit of the mission turns out to be carries its freight as
    ''' Independent (subUpdateTransporters copies Name into the carried units).
    ''' </summary>
    Public Sub subSetTransporterDefault(ByRef udtTransporter As SE_Transporter)
        With udtTransporter
            .Name = "Independent"
            .X = 0
            .Y = 0
            .Z = 0
            .Capacity = 0
        End With
    End Sub

    Public Sub setCombinedUnitDefault(ByRef udtCombinedUnit As SE_CombinedUnit)
        Dim i As Integer

        udtCombinedUnit = New SE_CombinedUnit
        With udtCombinedUnit
            .Group = ""
            .Type = ""
            .CUClass = ""
            .Nation = ""
            .MaxStrength = 0
            .CurrentStrength = 0
        End With
        For i = 1 To 16
            subSetCUMember(udtCombinedUnit, i, COMBINED_NO_MEMBER)
            subSetCUUNM(udtCombinedUnit, i, "")
        Next i
    End Sub

    ''' <summary>
    ''' Takes type, class, strength and members from the definition of strObjType
    ''' (loadCombinedUnitDefinitions). Without a definition only the type and its class (Train or
    ''' Column, by name) are set. The callers set group, nation and current strength.
    ''' </summary>
    Public Sub loadNewCombinedUnit(ByRef udtCombinedUnit As SE_CombinedUnit, ByVal strObjType As String)
        Try
            If hashCombinedUnitDefinition.ContainsKey(strObjType) Then
                udtCombinedUnit = CType(hashCombinedUnitDefinition(strObjType), SE_CombinedUnit)
            Else
                udtCombinedUnit.Type = strObjType
                If InStr(strObjType, COMBINED_TRAIN) > 0 Then
                    udtCombinedUnit.CUClass = COMBINED_TRAIN
                Else
                    udtCombinedUnit.CUClass = COMBINED_VEHICLE
                End If
            End If
        Catch ex As Exception
            basMess.MessageBox("modUtilities.loadNewCombinedUnit: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the Combined_Unit_Status rows of a mission into hashCombinedUnit. With isNewLoad the
    ''' table is emptied first (the analyzer starts each run afresh); otherwise groups already held
    ''' keep their entries and only the missing ones are added.
    ''' </summary>
    Public Sub subLoadCombinedUnits(ByVal item As Integer, ByVal strMission As String, ByVal isNewLoad As Boolean)
        Dim rs As New ADODB.Recordset
        Dim udtCombinedUnit As SE_CombinedUnit
        Dim strGroup As String
        Dim i As Integer

        Try
            If isNewLoad Then hashCombinedUnit.Clear()

            modDB.openDBRecordset(item, rs, "SELECT * FROM Combined_Unit_Status WHERE Mission = ?;", New Object() {strMission})
            Do While Not rs.EOF
                strGroup = rs.Fields("Unit_Group").Value & ""
                If Not hashCombinedUnit.ContainsKey(strGroup) Then
                    setCombinedUnitDefault(udtCombinedUnit)
                    With udtCombinedUnit
                        .Group = strGroup
                        .Type = rs.Fields("Object_Type").Value & ""
                        .CUClass = rs.Fields("Class").Value & ""
                        .Nation = rs.Fields("Nation").Value & ""
                        .MaxStrength = rs.Fields("Max_Strength").Value
                        .CurrentStrength = rs.Fields("Current_Strength").Value
                    End With
                    For i = 1 To 12
                        subSetCUMember(udtCombinedUnit, i, rs.Fields("Member" & i).Value & "")
                    Next i
                    hashCombinedUnit(strGroup) = udtCombinedUnit
                End If
                rs.MoveNext()
            Loop
            rs.Close()

        Catch ex As Exception
            basMess.MessageBox("modUtilities.subLoadCombinedUnits: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fuel_Capacity of an object type, 0 when the type is unknown. A chief's type key may carry
    ''' its group count ("3-BT7"), which is not part of the type.
    ''' </summary>
    Public Sub subGetFuelCapacity(ByVal item As Integer, ByVal strObjType As String, ByRef intFuelCapacity As Integer)
        Dim rs As New ADODB.Recordset
        Dim intHyphen As Integer

        Try
            intFuelCapacity = 0
            intHyphen = InStr(strObjType, "-")
            If intHyphen > 1 AndAlso IsNumeric(Left(strObjType, intHyphen - 1)) Then strObjType = Mid(strObjType, intHyphen + 1)

            modDB.openDBRecordset(item, rs, "SELECT Fuel_Capacity FROM Object_Specifications WHERE Object_Type = ?;", New Object() {strObjType})
            If Not rs.EOF Then intFuelCapacity = Val(rs.Fields("Fuel_Capacity").Value & "")
            rs.Close()

        Catch ex As Exception
            basMess.MessageBox("modUtilities.subGetFuelCapacity: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the air regiments of the campaign (Airforce_Units of the HistorySFX setting) into
    ''' hashAirRegiment, keyed by regiment code, with their alignment.
    ''' </summary>
    Public Sub subGatherAirForces(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Dim udtRegiment As Air_Regiment

        Try
            hashAirRegiment.Clear()
            modDB.openDBRecordset(item, rs, "SELECT Regiment_Code, Alignment FROM Airforce_Units WHERE HistorySFX <= ?;", New Object() {CS_HSFX_Mod})
            Do While Not rs.EOF
                udtRegiment = New Air_Regiment
                udtRegiment.Name = rs.Fields("Regiment_Code").Value & ""
                udtRegiment.Alignment = rs.Fields("Alignment").Value & ""
                hashAirRegiment(udtRegiment.Name) = udtRegiment
                rs.MoveNext()
            Loop
            rs.Close()

        Catch ex As Exception
            basMess.MessageBox("modUtilities.subGatherAirForces: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
