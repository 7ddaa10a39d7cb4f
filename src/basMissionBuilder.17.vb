' Builds the front-marker section and control-point flag buildings for a new mission file from the
' map objects stored in the database. Results are appended to the module-level strings
' strMissionFrontMarkers, strMissionBuildings and strSQLUNM, while the counters intFrontMarker and
' intBuilding supply the running names. Airbases are read on every call and also registered as
' active airbases. Control points, railway stations, resupply points and industrial installations
' are read only when CS_Front_Lines is nonzero, and units from the last mission are added only
' when it equals 2.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Module basMissionBuilder
	
	' -=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-
	' Mission Type CAS variables
	' -=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-=*=-

	' Mission Front Markers
	
	' Strings for new mission file
	
	'City Sector Control Radius
	
	' Mission Buildings


    Private Sub subGenerateFrontMarkers(ByVal item As Integer)
        Dim makeammount As Integer
        Dim rsAirbase As ADODB.Recordset
        rsAirbase = New ADODB.Recordset
        Dim rsControlPoints As ADODB.Recordset
        rsControlPoints = New ADODB.Recordset
        Dim rsRRCSPCT As ADODB.Recordset
        rsRRCSPCT = New ADODB.Recordset
        Dim rsResupplyPoints As ADODB.Recordset
        rsResupplyPoints = New ADODB.Recordset
        Dim rsIndustrialInstallations As ADODB.Recordset
        rsIndustrialInstallations = New ADODB.Recordset
        Dim rsMissionFriendlies As ADODB.Recordset
        rsMissionFriendlies = New ADODB.Recordset
        Dim strSQL As String
        Dim strBuildingName, strNationality, strAngle As String
        Dim ex As Exception

        Try

            ' The marker counter restarts here, so the first marker written by this call is named
            ' FrontMarker0. The marker string itself is not cleared in this method.
            intFrontMarker = 0

            ' Add airbase front lines
            strSQL = "SELECT Takeoff_X, Takeoff_Y,(Takeoff_X + Landing_X)/2 As X, (Takeoff_Y + Landing_Y)/2 As Y, Control FROM Airbases WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "'"
            ' The query places the marker at the midpoint of the takeoff and landing points. For
            ' example, takeoff (1000, 2000) and landing (3000, 2000) give (2000, 2000). Quotes in
            ' the map name are doubled so the SQL literal stays intact.
            openDBRecordset(item, rsAirbase, strSQL)

            While Not rsAirbase.EOF
                ' Control is upper-cased, so "r" and "R" both count as red. A value other than R
                ' or G produces neither a marker nor an active-airbase entry.
                If VB.UCase(rsAirbase.Fields("Control").Value) = "R" Then
                    ' CS_Front_Lines is treated as a truth value here, so any nonzero setting
                    ' writes markers.
                    If CS_Front_Lines Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsAirbase.Fields("X").Value) & " " & strPad(rsAirbase.Fields("Y").Value) & " " & "1" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    End If
                    ' The airbase is registered at its takeoff point, not at the midpoint used for
                    ' the marker, and with a lowercase side letter.
                    subAddActiveAirbase(item, rsAirbase.Fields("Takeoff_X").Value, rsAirbase.Fields("Takeoff_Y").Value, "r", False)
                ElseIf VB.UCase(rsAirbase.Fields("Control").Value) = "G" Then
                    If CS_Front_Lines Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsAirbase.Fields("X").Value) & " " & strPad(rsAirbase.Fields("Y").Value) & " " & "2" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    End If
                    subAddActiveAirbase(item, rsAirbase.Fields("Takeoff_X").Value, rsAirbase.Fields("Takeoff_Y").Value, "g", False)
                End If
                rsAirbase.MoveNext()
            End While
            rsAirbase.Close()

            ' Every source below this line adds markers only. Apart from the flags and sandbags,
            ' it does not register anything with the airbase list.
            If CS_Front_Lines Then
                ' Add Control Point Front Lines RED
                strSQL = "SELECT Location_X, Location_Y, Control FROM Control_Points WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "'"
                openDBRecordset(item, rsControlPoints, strSQL)

                While Not rsControlPoints.EOF
                    If VB.UCase(rsControlPoints.Fields("Control").Value) = "R" Then
                        ' Side code 1 is written for red and 2 for green. A control value other
                        ' than R or G adds no marker, but the row still goes on to the flag and
                        ' sandbag steps below.
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsControlPoints.Fields("Location_X").Value) & " " & strPad(
                             rsControlPoints.Fields("Location_Y").Value) & " " & "1" & vbNewLine
                        intFrontMarker = intFrontMarker + 1

                    ElseIf VB.UCase(rsControlPoints.Fields("Control").Value) = "G" Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsControlPoints.Fields("Location_X").Value) & " " & strPad(rsControlPoints.Fields("Location_Y").Value) & " " & "2" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    End If

                    ' Add control point
                    strNationality = strFlag(item, intNationality(CStr(rsControlPoints.Fields("Control").Value)))

                    ' A flag building is placed only when strFlag returns something other than
                    ' NOFLAG for the side's nationality.
                    If strNationality <> NOFLAG Then
                        ' Determine which direction the flag is pointing wit a little random rotation
                        Randomize()
                        ' Rnd returns a value in [0, 1), so the angle falls in [360, 720). For
                        ' example, Rnd = 0.25 gives 450, which points the same way as 90 degrees.
                        ' The generator is reseeded for each control point.
                        strAngle = strPad(360 + (360 * Rnd()))

                        ' Names come from the shared building counter; a counter of 7 gives
                        ' "7_bld". The counter is incremented after the line is appended, so later
                        ' buildings get new names.
                        strBuildingName = CStr(intBuilding) & "_bld"
                        strLine = "  " & strBuildingName & " " & strNationality & " " & "1" & " " & strPad(rsControlPoints.Fields("Location_X").Value) & " " & strPad(
                             rsControlPoints.Fields("Location_Y").Value) & " " & strAngle & vbNewLine
                        strMissionBuildings = strMissionBuildings & strLine
                        intBuilding = intBuilding + 1

                        ' With MySQL and extended inserts enabled, only a value tuple ending in a
                        ' comma is collected in strSQLUNM. In every other case, one INSERT per
                        ' flag is executed at once. Both paths record the same five values.
                        If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                            strSQLUNM = strSQLUNM & "('INF_FLAG', '" & strBuildingName & "', 'n', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis'),"
                        Else
                            strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & "INF_FLAG" & "', '" & strBuildingName & "', 'n', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"
                            ExecuteDBCommand(item, strSQL, True)
                        End If
                    End If

                    ' Add Sandbags to cities
                    subPlaceInfObject(item, DT_Sandbags_Round, "INF", CStr(rsControlPoints.Fields("Location_X").Value), CStr(rsControlPoints.Fields("Location_Y").Value), strAngle, "0.0", intNationality(CStr(rsControlPoints.Fields("Control").Value)), -99)

                    rsControlPoints.MoveNext()
                End While
                rsControlPoints.Close()

                ' Add Railway Stations
                strSQL = "SELECT * FROM Railway_Stations WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "';"
                ' Railway station markers use the Target_X/Target_Y columns rather than a location
                ' pair.
                openDBRecordset(item, rsRRCSPCT, strSQL)

                While Not rsRRCSPCT.EOF
                    If VB.UCase(rsRRCSPCT.Fields("Control").Value) = "R" Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsRRCSPCT.Fields("Target_X").Value) & " " & strPad(rsRRCSPCT.Fields("Target_Y").Value) & " " & "1" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    ElseIf VB.UCase(rsRRCSPCT.Fields("Control").Value) = "G" Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsRRCSPCT.Fields("Target_X").Value) & " " & strPad(
                             rsRRCSPCT.Fields("Target_Y").Value) & " " & "2" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    End If
                    rsRRCSPCT.MoveNext()
                End While
                rsRRCSPCT.Close()

                ' Add resupply points
                strSQL = "SELECT * FROM Resupply_Points WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND LEFT(Supply_Type,3) <> 'Air';"
                ' The LEFT(Supply_Type,3) <> 'Air' filter leaves air resupply points out of the
                ' marker list.
                openDBRecordset(item, rsResupplyPoints, strSQL)

                While Not rsResupplyPoints.EOF
                    If VB.UCase(rsResupplyPoints.Fields("Supply_Control").Value) = "R" Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsResupplyPoints.Fields("Point_X").Value) & " " & strPad(rsResupplyPoints.Fields("Point_Y").Value) & " " & "1" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    ElseIf VB.UCase(rsResupplyPoints.Fields("Supply_Control").Value) = "G" Then
                        strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsResupplyPoints.Fields("Point_X").Value) & " " & strPad(rsResupplyPoints.Fields("Point_Y").Value) & " " & "2" & vbNewLine
                        intFrontMarker = intFrontMarker + 1
                    End If
                    rsResupplyPoints.MoveNext()
                End While
                rsResupplyPoints.Close()

                ' Add Industrial Installations
                strSQL = "SELECT City, Sector, Round(Avg(IA_X),2) AS X, Round(Avg(IA_Y),2) AS Y FROM Industrial_Installations WHERE Map = '" & Replace(strThisMap, "'", "''") & "' GROUP BY City, Sector"
                ' Installations are grouped by city and sector, and their coordinates are averaged
                ' and rounded to two decimals. For example, X values 100 and 201 give 150.5.
                openDBRecordset(item, rsIndustrialInstallations, strSQL)

                While Not rsIndustrialInstallations.EOF
                    ' No marker line is written here directly. Each city-sector centre is handed
                    ' to subMarkControlPoint together with the shared control radius.
                    subMarkControlPoint(rsIndustrialInstallations.Fields("X").Value, rsIndustrialInstallations.Fields("Y").Value, dblCitySectorControlRadius, makeammount, True)
                    rsIndustrialInstallations.MoveNext()
                End While
                rsIndustrialInstallations.Close()
            End If

            ' The value 2 adds extra markers on top of those above, because any nonzero value has
            ' already enabled them.
            If CS_Front_Lines = 2 Then
                ' Get ground and air units in last mission frommap objectives
                strSQL = "SELECT ObjMissionData.Start_X_Axis AS X, ObjMissionData.Start_Y_Axis AS Y, Obj_Nationality AS Badge FROM ObjMissionData, Object_Specifications WHERE Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity > 0 AND ObjMissionData.Transporting_Group = 'Independent' AND (Object_Specifications.Object_Class LIKE 'T%' OR Object_Specifications.Object_Class LIKE 'V%' OR Object_Specifications.Object_Class LIKE 'A%')"
                ' The query keeps only last-mission objects with a positive quantity that are not
                ' carried by another group and whose class starts with T, V or A.
                openDBRecordset(item, rsMissionFriendlies, strSQL)

                While Not rsMissionFriendlies.EOF
                    ' The side code comes from intNationality of the unit's badge rather than a
                    ' fixed 1 or 2.
                    strMissionFrontMarkers = strMissionFrontMarkers & "  FrontMarker" & intFrontMarker & " " & strPad(rsMissionFriendlies.Fields("X").Value) & " " & strPad(rsMissionFriendlies.Fields("Y").Value) & " " & intNationality(CStr(rsMissionFriendlies.Fields("Badge").Value)) & vbNewLine
                    intFrontMarker = intFrontMarker + 1
                    rsMissionFriendlies.MoveNext()
                End While
                rsMissionFriendlies.Close()
            End If

        Catch ex
            ' The report uses VB.Err rather than ex. Markers and buildings appended before the
            ' failure remain in the shared strings.
            MessageBox("basMissionBuilder.subGenerateFrontMarkers: " & VB.Err.Number & " " & VB.Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try
    End Sub

End Module
