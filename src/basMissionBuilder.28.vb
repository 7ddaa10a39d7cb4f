' Turns the current row of the shared rsUnits recordset into a line of stationary train objects
' for the mission text. It first decides whether the unit counts as broken down, and lets
' isParkActiveTrain handle some working trains. It then loads the members and spacing for the type
' from Convoys_Trains and lays the members out along a local axis. Each member is rotated to the
' start orientation, shifted to the start point, appended to strMissionStationary and recorded in
' Unit_Name_Mapping. intStatic is advanced by the number of objects written, so later calls
' continue the numbering.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module basMissionBuilder

    Private Sub subMakeStationaryTrain(ByVal item As Integer)
        Dim strMission As String = ""
        Dim strTemp As String = ""
        Dim strStationary_Number As String = ""
        Dim strNationality As String = ""
        Dim strSurfaceStart As String = ""
        Dim strSQL As String
        Dim strObjType As String
        Dim sglOriginX_Axis As Double
        Dim sglOriginY_Axis As Double
        Dim sglNewDirection As Double
        Dim sglAngle As Double
        Dim sglOrientation As Double
        Dim intTemp As Integer = 0
        Dim intObjectBreakdownRate As Integer
        Dim blnBreakdown As Boolean
        Dim strTransporting_Group As String
        Dim rs As New ADODB.Recordset
        Dim CSNx As New ArrayList
        Dim CSDx As New ArrayList
        Dim xx As New ArrayList
        Dim yx As New ArrayList
        Dim nx As New ArrayList
        Dim strXpos As String = ""
        Dim strYpos As String = ""
        Dim strOrientation As String = ""

        Try
            strObjType = rsUnits.Fields("Obj_Type").Value
            strTransporting_Group = rsUnits.Fields("Obj_Group_Name").Value
            strNationality = intNationality(rsUnits.Fields("Obj_Nationality").Value)

            ' Nationality code "r" selects the allied breakdown rate and "g" the axis rate; any
            ' other code uses 0.
            If rsUnits.Fields("Obj_Nationality").Value = "r" Then
                intObjectBreakdownRate = CS_Allied_Vehicle_Breakdown_Rate
            ElseIf rsUnits.Fields("Obj_Nationality").Value = "g" Then
                intObjectBreakdownRate = CS_Axis_Vehicle_Breakdown_Rate
            Else
                intObjectBreakdownRate = 0
            End If

            Randomize()

            ' Any one of three conditions marks a breakdown: tracked fuel at or below zero, a
            ' random roll at or under the rate, or a disembarking group while the delay option is
            ' 1. 100 * Rnd() lies in [0, 100), so a rate of 10 gives roughly a 10 percent chance.
            If (((CS_Track_Fuel_Consumption = 1) And (rsUnits.Fields("Fuel").Value <= 0)) Or ((100 * Rnd()) <= intObjectBreakdownRate) Or ((rsUnits.Fields("Transporting_Group").Value = "Disembark") And (CS_Disembarkation_Delay = 1))) Then
                blnBreakdown = True
            Else
                blnBreakdown = False
            End If

            ' Only types containing "/AA" or "MBV2" that did not break down are offered to
            ' isParkActiveTrain; when it returns True, no stationary objects are written.
            If Not blnBreakdown And (InStr(strObjType, "/AA") > 0 Or InStr(strObjType, "MBV2") > 0) Then
                If isParkActiveTrain(item) Then Exit Sub
            End If

            strXpos = rsUnits.Fields("Start_X_Axis").Value
            strYpos = rsUnits.Fields("Start_Y_Axis").Value
            strOrientation = rsUnits.Fields("Start_Orientation").Value

            sglOrientation = dblConvertFBAngle(strOrientation)

            ' Single quotes are doubled so that a type name containing an apostrophe stays inside
            ' the SQL literal.
            strSQL = "SELECT * FROM Convoys_Trains WHERE ObjType='" & Replace(strObjType, "'", "''") & "';"
            Call OpenDBRecordset(item, rs, strSQL)

            ' When there is no configuration row, the message is shown and the sub exits; Finally
            ' still closes rs.
            If rs.EOF Then
                basMess.MessageBox("basMissionBuilder.subMakeStationaryTrain: No train configuration found for type " & strObjType, 16)
                Exit Sub
            End If


            ' Slot 0 of CSNx holds the lead type and slot 0 of CSDx holds 0.0, so member k pairs
            ' with distance slot k-1.
            CSNx.Add(strObjType)
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_1").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_2").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_3").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_4").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_5").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_6").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_7").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_8").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_9").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_10").Value))
            CSNx.Add(strDBValue(rs.Fields("Stationary_Member_11").Value))

            CSDx.Add(0.0)
            CSDx.Add(dblDBValue(rs.Fields("CSU1distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU2distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU3distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU4distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU5distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU6distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU7distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU8distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU9distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU10distance").Value))
            CSDx.Add(dblDBValue(rs.Fields("CSU11distance").Value))

            xx.Add(0)
            yx.Add(0)
            nx.Add(strObjType)

            ' Offsets accumulate only for non-empty members, each adding the distance slot just
            ' before it. For example, members 1 to 3 with CSU1distance 20 and CSU2distance 15 land
            ' at x 0, 20 and 35, all at y 0.
            For intTemp = 1 To CSNx.Count - 1
                If Len(CSNx(intTemp)) > 0 Then
                    xx.Add(xx(xx.Count - 1) + CDbl(CSDx(intTemp - 1)))
                    yx.Add(yx(yx.Count - 1))
                    nx.Add(CSNx(intTemp))
                End If
            Next

            rs.Close()


            strTemp = "0.0"

            strSurfaceStart = strPad(strXpos) & "|" & strPad(strYpos)

            ' The first unit at a padded start point stores 0, and each later unit at the same
            ' point adds 1.
            If Not hashSurfaceStart.ContainsKey(strSurfaceStart) Then
                hashSurfaceStart(strSurfaceStart) = 0
            Else
                hashSurfaceStart(strSurfaceStart) += 1
            End If


            ' Starting at 1 skips the lead entry at slot 0, so only the configured members are
            ' written.
            For intTemp = 1 To xx.Count - 1
                ' Names count up from intStatic; with intStatic at 40 and three members, they are
                ' 40_Static, 41_Static and 42_Static.
                strStationary_Number = (intStatic + intTemp - 1) & "_Static"
                strObjType = "vehicles.stationary.Stationary$" & nx(intTemp)
                sglOriginX_Axis = xx(intTemp)
                sglOriginY_Axis = yx(intTemp)
                sglNewDirection = 360
                sglAngle = dblConvertFBAngle(sglNewDirection)
                ' The rotation angle is the unit orientation minus the converted angle of 360,
                ' converted from degrees to radians.
                subRotate2D(sglOriginX_Axis, sglOriginY_Axis, sglNewDirection, Math.PI * (sglOrientation - sglAngle) / 180)
                ' The direction is turned 180 degrees, subtracting rather than adding once the
                ' value is above 540.
                If sglNewDirection > 540 Then
                    sglNewDirection = sglNewDirection - 180
                Else
                    sglNewDirection = sglNewDirection + 180
                End If
                ' Adjust to line in Start Coordinates
                sglOriginX_Axis = sglOriginX_Axis + strXpos
                ' Under Option Strict Off, the string start coordinate is converted to a number
                ' for this addition.
                sglOriginY_Axis = sglOriginY_Axis + strYpos
                strMission = "  " & strStationary_Number & " " & strObjType & " " & strNationality & " " & strPad(CStr(sglOriginX_Axis)) _
                & " " & strPad(CStr(sglOriginY_Axis)) & " " & strPad(CStr(sglNewDirection)) _
                & " " & strTemp & vbCrLf
                strMissionStationary += strMission

                ' For MySQL with extended inserts, only a value tuple ending in a comma is
                ' appended to strSQLUNM; otherwise each row is inserted at once.
                If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
                    strSQLUNM = strSQLUNM & "('" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', '" & strStationary_Number & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(User(item).TxtTheatre & "", "'", "''") & "', '" & Replace(strThisMissionName & "", "'", "''") & ".mis'),"
                Else
                    strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & Replace(rsUnits.Fields("Obj_Group_Name").Value & "", "'", "''") & "', '" & strStationary_Number & "', '" & Replace(rsUnits.Fields("Obj_Nationality").Value & "", "'", "''") & "', '" & Replace(User(item).TxtTheatre & "", "'", "''") & "', '" & Replace(strThisMissionName & "", "'", "''") & ".mis')"
                    ExecuteDBCommand(item, strSQL, True)
                End If

            Next

            ' After the loop, intTemp is one past the last index, so intTemp - 1 equals the number
            ' of objects written. With no members the loop never runs, intTemp stays 1 and
            ' intStatic is unchanged.
            intStatic += intTemp - 1
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subMakeStationaryTrain: " & Err.Number & " " & Err.Description, 16)
        Finally
            ' This covers the early exit and any exception; on the normal path rs was already
            ' closed, so State is 0.
            If rs.State > 0 Then rs.Close()
        End Try
    End Sub

End Module
