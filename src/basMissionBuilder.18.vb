Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    Private Sub subUpdateReconByProximity(ByVal item As Integer)
        Dim Distance As Double
        Dim intReconPoints As Integer
        Dim dblRange As Double
        Dim sSQL As String
        Dim dblWeatherEffect As Double
        Dim dblVisibilityEffect As Double
        Dim dblReconEffect As Double

        Dim rsGroundTable As New ADODB.Recordset
        Dim rsUnitList As New ADODB.Recordset
        Dim rsInstallations As New ADODB.Recordset
        Dim intProximityEffect As Integer
        Dim dblControlRadius As Double

        Try

            'determine recon points
            sSQL = "SELECT * FROM ObjMissionData WHERE Obj_Group_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "' AND " & _
            "ObjMissionData.Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
            ' rsUnits must already sit on the unit being processed; this sub reads it but never
            ' moves it.
            openDBRecordset((item), rsGroundTable, sSQL)
            ' Recon starts from the group's stored value for the last mission. If no row matches,
            ' reading the field raises an error and the catch ends the sub before anything is
            ' written.
            intReconPoints = rsGroundTable.Fields("Recon_Percent").Value
            rsGroundTable.Close()

            'are there any enemy units in my grid?
            sSQL = "SELECT * FROM ObjMissionData, Object_Specifications, MissionData WHERE ObjMissionData.Mission_Name = " & _
                "MissionData.Mission_Name AND ObjMissionData.Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                "MissionData.Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND " & _
                "MissionData.Theatre = ObjMissionData.Theatre AND " & _
                "Obj_Nationality <> '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "' AND " & _
                "ObjMissionData.Quantity > 0 AND " & _
                "Object_Specifications.Object_Class <> 'INF';"

            ' Only enemy, non-infantry units with quantity above zero in the last mission on this
            ' map are counted.
            openDBRecordset((item), rsUnitList, sSQL)

            'iterate through enemy unit list
            While Not rsUnitList.EOF
                'determine vector between friendly and neutral unit.
                Distance = dblGetDistance(rsUnits.Fields("Start_X_Axis").Value, rsUnits.Fields("Start_Y_Axis").Value, rsUnitList.Fields("Start_X_Axis").Value, rsUnitList.Fields("Start_Y_Axis").Value)

                'xamine relative status of both units:
                'Weather
                'Interaction between weather and enemy unit effectiveness caps out at 30% of target effect
                If isDaylight Then dblWeatherEffect = 1 Else dblWeatherEffect = 0.3
                'Neutral unit's visibility
                dblVisibilityEffect = 1 - (intVisibility / 12)

                Select Case rsUnitList.Fields("Object_Class").Value
                    Case "VMI", "VTR"
                        'recon vehicle
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconMechanizedScale
                    Case "SBA", "SCR", "SDE", "SAC", "SACE"
                        'reference ship Medanita as 'average'
                        If Left(rsUnits.Fields("Object_Class").Value, 1) = "S" Then
                            'is enemy a capital ship?
                            'control radius is usually the artillery control radius
                            dblControlRadius = CS_Control_Radius * 100 * dblReconCapitalShipScale
                        Else
                            'control radius is a tuning factor
                            dblControlRadius = CS_Control_Radius * 100 * dblReconOtherScale
                        End If
                    Case "SPB", "SSU", "STR"
                        If Left(rsUnits.Fields("Object_Class").Value, 1) = "S" Then
                            'aircraft carriers and other surface combatants
                            'control radius is usually the artillery control radius
                            dblControlRadius = CS_Control_Radius * 100 * dblReconOtherShipScale
                        Else
                            'control radius is a tuning factor
                            dblControlRadius = CS_Control_Radius * 100 * dblReconOtherScale
                        End If
                    Case "T", "TSP", "TTD", "TAA"
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconArmourScale
                    Case "ART", "AAT", "AAA"
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconArtilleryScale
                    Case "VSP"
                        'suspicious person
                        'control radius is a tuning factor
                        If Left(rsUnits.Fields("Object_Class").Value, 1) = "S" Then
                            'is enemy a capital ship?
                            'control radius is usually the artillery control radius
                            dblControlRadius = CS_Control_Radius * 100 * dblReconCapitalShipScale
                        Else
                            'control radius is a tuning factor
                            dblControlRadius = CS_Control_Radius * 100 * dblReconSpyScale
                        End If
                    Case Else
                        'control radius is a tuning factor
                        dblControlRadius = CS_Control_Radius * 100 * dblReconOtherScale
                End Select

                'check whether hostile spy makes a difference
                If rsUnits.Fields("Object_Class").Value = "VSP" Then
                    ' When our own unit is a spy, the radius chosen above is replaced by one that
                    ' depends only on whether the enemy type is one of these cars.
                    Select Case rsUnitList.Fields("Object_Type").Value
                        Case "Bicycle",
                             "OpelKadett",
                             "GAZ_M1",
                             "VW82",
                             "VW82t",
                             "WillisMB",
                             "WillisMBt",
                             "WillisMBtc_US",
                             "WillisMBt_US",
                             "WillisMB_US",
                             "Kurogane",
                             "Limosine",
                             "BlueCar",
                             "BeigeCar" 'enemy unit is a car
                            'control radius is usually the artillery control radius
                            dblControlRadius = CS_Control_Radius * 100 * dblReconArmourScale
                        Case Else 'enemy unit is infantry
                            'control radius is a tuning factor
                            dblControlRadius = CS_Control_Radius * 100 * dblReconDetectSpyScale
                    End Select
                End If

                ' Gain falls off exponentially with distance: factor 1 at zero distance, about
                ' 0.37 at one control radius and 0.05 at three.
                dblReconEffect = Math.Exp(-Distance / dblControlRadius)

                ' Assigning the Double product to an Integer rounds it, half to even. Example:
                ' gain 20, distance equal to the radius (0.368), visibility 6 (0.5) and daylight
                ' (1) give 3.68, stored as 4. Visibility 0 gives a factor of 1, 12 gives 0, and
                ' above 12 the factor turns negative and lowers recon.
                intProximityEffect = (intMaximumReconGain * dblReconEffect * dblVisibilityEffect * dblWeatherEffect)
                intReconPoints = intReconPoints + intProximityEffect
                ' The running total is capped at 100 here; the floor at 0 is applied only when the
                ' value is written below.
                intReconPoints = Math.Min(100, intReconPoints)

                rsUnitList.MoveNext()
            End While
            rsUnitList.Close()

            'update control points
            sSQL = "UPDATE ObjMissionData SET Recon_Percent = " & Math.Max(0, intReconPoints) & " WHERE " & _
                   "ObjMissionData.Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND " & _
                   "ObjMissionData.Obj_Group_Name = '" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "'"

            ' The written value is floored at 0, so with the cap above it stays within 0 to 100.
            ExecuteDBCommand((item), sSQL, True)

            'find nearby enemy installations
            'associate recon effect with enemy installations
            sSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND " & _
                   "Controlled <> '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "';"
            ' Takes installations on this map controlled by any nation but this unit's. Each keeps
            ' its own stored Recon as its starting value.
            openDBRecordset((item), rsInstallations, sSQL)
            While Not rsInstallations.EOF

                intReconPoints = rsInstallations.Fields("Recon").Value

                dblRange = dblGetDistance(rsUnits.Fields("Start_X_Axis").Value, rsUnits.Fields("Start_Y_Axis").Value, rsInstallations.Fields("IA_X").Value, rsInstallations.Fields("IA_Y").Value)

                'xamine relative status of both units:
                'Weather
                'Interaction between weather and enemy unit effectiveness caps out at 30% of target effect
                If isDaylight Then dblWeatherEffect = 1 Else dblWeatherEffect = 0.3
                'Neutral unit's visibility
                dblVisibilityEffect = 1 - (intVisibility / 12)

                ' Unlike the unit loop above, the radius here follows the class of our own unit,
                ' not the installation's. Every ship class gets the capital ship scale here.
                Select Case rsUnits.Fields("Object_Class").Value
                    Case "VMI", "VTR"
                        'recon vehicle
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconMechanizedScale
                    Case "SBA", "SCR", "SDE", "SAC", "SACE", "SPB", "SSU", "STR"
                        'is enemy a capital ship?
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconCapitalShipScale
                    Case "T", "TSP", "TTD", "TAA"
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconArmourScale
                    Case "ART", "AAT", "AAA"
                        'control radius is usually the artillery control radius
                        dblControlRadius = CS_Control_Radius * 100 * dblReconArtilleryScale
                    Case "VSP"
                        'control radius is a tuning factor
                        dblControlRadius = CS_Control_Radius * 100 * dblReconSpyScale
                    Case Else
                        'control radius is a tuning factor
                        dblControlRadius = CS_Control_Radius * 100 * dblReconOtherScale
                End Select

                dblReconEffect = Math.Exp(-dblRange / dblControlRadius)

                intProximityEffect = (intMaximumReconGain * dblReconEffect * dblVisibilityEffect * dblWeatherEffect)

                ' An installation is written only when the gain is positive and its recon is below
                ' 100. So a negative gain never lowers an installation's recon, and installations
                ' already at 100 get no update.
                If intReconPoints < 100 And intProximityEffect > 0 Then
                    intReconPoints = intReconPoints + intProximityEffect
                    intReconPoints = Math.Min(100, intReconPoints)

                    'update control points
                    sSQL = "UPDATE Industrial_Installations SET Recon = " & Math.Max(0, intReconPoints) & " WHERE " & _
                           "Location = '" & Replace(rsInstallations.Fields("Location").Value & "", "'", "''") & "' AND " & _
                           "City = '" & Replace(rsInstallations.Fields("City").Value & "", "'", "''") & "' AND " & _
                           "Map = '" & Replace(strThisMissionMap, "'", "''") & "';"
                    ExecuteDBCommand((item), sSQL, True)
                End If
                rsInstallations.MoveNext()
            End While
            rsInstallations.Close()

        Catch ex As Exception
            ' Any error ends the sub here; updates already executed above stay in place.
            MessageBox("basMissionBuilder.subUpdateReconByProximity: " & Err().Number & " " & Err().Description, vbCritical + vbOKOnly)
            If rsGroundTable.State > 0 Then rsGroundTable.Close()
            If rsUnitList.State > 0 Then rsUnitList.Close()
            If rsInstallations.State > 0 Then rsInstallations.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads rsArmyControl from its current position to EOF, so it must be open and on its first
    ''' row. It is rewound before returning so the next point sees every unit. intNationControl
    ''' comes back as 1, 2 or 0.
    ''' </summary>
    Public Sub subMarkControlPoint(dblX As Double, dblY As Double, dblControlRadius As Double, ByRef intNationControl As Integer, isMarkPoint As Boolean)
        Dim dblDistance As Double
        Dim blueFactor As Integer
        Dim redFactor As Integer

        redFactor = 0
        blueFactor = 0

        Try
            'check against all units
            While rsArmyControl.EOF = False
                dblDistance = dblGetDistance(rsArmyControl.Fields("Start_X_Axis").Value, rsArmyControl.Fields("Start_Y_Axis").Value, CStr(dblX), CStr(dblY))

                ' Strictly inside the radius; a unit exactly on the edge does not count.
                If (dblDistance < dblControlRadius) Then
                    'update point's status
                    Select Case UCase(rsArmyControl.Fields("Nationality").Value)
                        ' Rows with nationality R count toward result 1 and rows with G toward
                        ' result 2, whatever the counter names suggest.
                        Case "R"
                            'there are Red units under this point
                            blueFactor = blueFactor + 1
                        Case "G"
                            'there are Red units under this point
                            redFactor = redFactor + 1
                        Case Else
                            ' Any other nationality is reported once per unit per point and adds
                            ' to neither side.
                            MessageBox("basMissionBuilder.subMarkControlPoint: neutral unit " & rsArmyControl.Fields("Obj_Group_Name").Value, vbInformation + vbOKOnly)
                    End Select
                End If
                rsArmyControl.MoveNext()
            End While

            ' On an empty recordset BOF is also true and MoveFirst would raise an error, so the
            ' rewind is skipped.
            If Not rsArmyControl.BOF Then rsArmyControl.MoveFirst()

            ' A point belongs to a side only when units of just that side lie within the radius.
            ' Mixed or empty points return 0 and get no marker.
            If blueFactor > 0 And redFactor = 0 Then
                'blue
                If isMarkPoint Then
                    ' Produces a line like "  FrontMarker3 x y 1". The counter advances only when
                    ' a line is written, so numbers stay consecutive across calls.
                    strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & CStr(intFrontMarker) & " " & strPad(dblX) & " " & strPad(dblY) & " " & "1" & vbNewLine
                    intFrontMarker = intFrontMarker + 1
                End If
                intNationControl = 1
                Exit Sub
            ElseIf blueFactor = 0 And redFactor > 0 Then
                'red
                If isMarkPoint Then
                    strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & CStr(intFrontMarker) & " " & strPad(dblX) & " " & strPad(dblY) & " " & "2" & vbNewLine
                    intFrontMarker = intFrontMarker + 1
                End If
                intNationControl = 2
                Exit Sub
            Else
                'neutral??
                intNationControl = 0
                Exit Sub 'neutral
            End If

        Catch ex As Exception
            MessageBox("basMissionBuilder.subMarkControlPoint: " & Err().Number & " " & Err().Description, vbCritical + vbOKOnly)
        End Try
    End Sub

    Private Sub subMakeTargetIcon(strTarget As String, strNation As String)

    End Sub
End Module
