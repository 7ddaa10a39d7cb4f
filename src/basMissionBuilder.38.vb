' Works out which side holds each airbase on the current map after a mission, and when a base
' changes hands it removes or takes over the opposing aircraft groups parked near it.
' subUpdateAirbaseControl drives the work. When aircraft capture is on, it first fills four shared
' pipe-separated strings with each side's active flight names and wing codes. It then walks the
' Airbases table and calls subCaptureAirbase for each base whose owner changed. subCaptureAirbase
' writes an ActionData row for each lost aircraft, asks strGetNextAirDesignation for a free flight
' name for the captor, and zeroes the original group. strGetNextAirDesignation reads and extends
' those same shared strings, so they must be built before any capture runs.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module basMissionBuilder
    '
    '*************
    ' modMissionBuilder
    '*************
    '
    ' This module handles individual event actions.
    '
    ' 1. subUpdateAirbaseControl()
    ' 2. subBuildAirforceDesignations()
    ' 3. subCaptureAirbase()
    ' 4. strGetNextAirDesignation()
    '
    '   Last update 06/08/2003
    '


  Public Sub subUpdateAirbaseControl(ByVal item As Integer)

        Dim dblAirbaseX As Double
        Dim dblAirbaseY As Double
        Dim rs1 As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        Dim strAirbaseName As String
        Dim strSQL As String
        Dim strEvent As String

        ' Any error stops the airbase loop at that point and is reported in a message box, so
        ' bases later in the recordset keep their old owner for this run.
        Try

            ' The flight and wing lists are only built when aircraft capture is on, because
            ' strGetNextAirDesignation is only called in that mode.
            If CS_Aircraft_Capture = 1 Then

                ' Get air forces
                strSQL = "SELECT Obj_Group_Name FROM ObjMissionData, Object_Specifications " _
                    & "WHERE ObjMissionData.Obj_Nationality = 'r' " _
                    & "AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type " _
                    & "AND ObjMissionData.Mission_Name = '" & strSQLquote(strLastMissionName) & "' " _
                    & "AND LEFT(Object_Specifications.Object_Class,1) = 'P';"
                ' GetString with an empty column delimiter and "|" as the row delimiter gives each
                ' group name followed by a pipe, for example "A1|B2|". Every later InStr lookup in
                ' this file relies on that trailing pipe.
                openDBRecordset(item, rs2, strSQL)
                If Not rs2.EOF Then
                    strActiveFlightsAllied = rs2.GetString(ADODB.StringFormatEnum.adClipString, -1, "", "|", "")
                Else
                    strActiveFlightsAllied = ""
                End If
                rs2.Close()
                ' The wing codes come from Airforce_Units rows for this map whose HistorySFX does
                ' not exceed CS_HSFX_Mod. They form the base list that
                ' subBuildAirforceDesignations then extends.
                strSQL = "SELECT Regiment_Code FROM Airforce_Units " _
                    & "WHERE Alignment = 'Allied' AND HistorySFX <= " & CStr(CS_HSFX_Mod) _
                    & " AND Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "';"
                openDBRecordset(item, rs2, strSQL)
                If Not rs2.EOF Then
                    strAlliedAirForce = rs2.GetString(ADODB.StringFormatEnum.adClipString, -1, "", "|", "")
                Else
                    strAlliedAirForce = ""
                End If
                rs2.Close()
                ' Passing the shared string ByRef lets subBuildAirforceDesignations append the
                ' wings of the flights that actually flew, so strGetNextAirDesignation can also
                ' pick designations under those wings.
                subBuildAirforceDesignations(strAlliedAirForce, strActiveFlightsAllied)

                ' This repeats the Allied steps with nationality 'g' and the 'Axis' alignment. The
                ' code pairs 'r' with Allied and 'g' with Axis throughout.
                strSQL = "SELECT Obj_Group_Name FROM ObjMissionData, Object_Specifications " _
                    & "WHERE ObjMissionData.Obj_Nationality = 'g' " _
                    & "AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type " _
                    & "AND ObjMissionData.Mission_Name = '" & strSQLquote(strLastMissionName) & "' " _
                    & "AND LEFT(Object_Specifications.Object_Class,1) = 'P';"
                openDBRecordset(item, rs2, strSQL)
                If Not rs2.EOF Then
                    strActiveFlightsAxis = rs2.GetString(ADODB.StringFormatEnum.adClipString, -1, "", "|", "")
                Else
                    strActiveFlightsAxis = ""
                End If
                rs2.Close()
                strSQL = "SELECT Regiment_Code FROM Airforce_Units " _
                    & "WHERE Alignment = 'Axis' AND HistorySFX <= " & CStr(CS_HSFX_Mod) _
                    & " AND Campaign_Sector = '" & strSQLquote(strThisMissionMap) & "';"
                openDBRecordset(item, rs2, strSQL)
                If Not rs2.EOF Then
                    strAxisAirForce = rs2.GetString(ADODB.StringFormatEnum.adClipString, -1, "", "|", "")
                Else
                    strAxisAirForce = ""
                End If
                rs2.Close()
                subBuildAirforceDesignations(strAxisAirForce, strActiveFlightsAxis)

            End If
            ' Get control of airbases
            strSQL = "SELECT * FROM Airbases WHERE Map = '" & strSQLquote(strThisMissionMap) & "';"
            openDBRecordset(item, rs1, strSQL)
            Do While rs1.EOF = False
                strAirbaseName = rs1.Fields("Airbase_Name").Value
                ' The base position is the midpoint of the takeoff and landing points. For
                ' example, takeoff (1000, 2000) and landing (3000, 2000) give (2000, 2000).
                dblAirbaseX = (rs1.Fields("Takeoff_X").Value + rs1.Fields("Landing_X").Value) / 2
                dblAirbaseY = (rs1.Fields("Takeoff_Y").Value + rs1.Fields("Landing_Y").Value) / 2
                ' Airbase types at or above intSeaplaneBaseThreshold are passed to getControlState
                ' as seaplane bases.
                If rs1.Fields("Airbase_Type").Value >= intSeaplaneBaseThreshold Then
                    strEvent = getControlState(item, CStr(dblAirbaseX), CStr(dblAirbaseY), rs1.Fields("Control").Value, True)
                Else
                    strEvent = getControlState(item, CStr(dblAirbaseX), CStr(dblAirbaseY), rs1.Fields("Control").Value, False)
                End If

                ' A base is only updated when getControlState returns "r" or "g" and that value
                ' differs from the stored Control. Any other result, or the same owner, leaves the
                ' base untouched.
                If strEvent = "r" And strEvent <> rs1.Fields("Control").Value Then
                    strSQL = "UPDATE Airbases Set Control = 'r' WHERE Map = '" & strSQLquote(strThisMissionMap) & "' " _
                        & "AND Airbase_Name = '" & strSQLquote(rs1.Fields("Airbase_Name").Value) & "';"
                    ' The new owner is written before subCaptureAirbase runs. The log call
                    ' receives the Control field as the previous owner and the coordinates rounded
                    ' by CInt.
                    ExecuteDBCommand(item, strSQL, True)
                    subCaptureAirbase(item, "r", rs1.Fields("Airbase_Name").Value, dblAirbaseX, dblAirbaseY)
                    subLogCaptureEvent(item, "Airbase", rs1.Fields("Airbase_Name").Value, "r", rs1.Fields("Control").Value, CInt(dblAirbaseX), CInt(dblAirbaseY))
                ElseIf strEvent = "g" And strEvent <> rs1.Fields("Control").Value Then
                    strSQL = "UPDATE Airbases Set Control = 'g' WHERE Map = '" & strSQLquote(strThisMissionMap) & "' " _
                        & "AND Airbase_Name = '" & strSQLquote(rs1.Fields("Airbase_Name").Value) & "';"
                    ExecuteDBCommand(item, strSQL, True)
                    subCaptureAirbase(item, "g", rs1.Fields("Airbase_Name").Value, dblAirbaseX, dblAirbaseY)
                    subLogCaptureEvent(item, "Airbase", rs1.Fields("Airbase_Name").Value, "g", rs1.Fields("Control").Value, CInt(dblAirbaseX), CInt(dblAirbaseY))
                End If
                rs1.MoveNext()


            Loop
            rs1.Close()

        Catch ex As Exception

            MessageBox("basMissionBuilder.subUpdateAirbaseControl: " & VB.Err.Number & " " & VB.Err.Description, MsgBoxStyle.Critical)

        End Try

    End Sub

    Public Sub subBuildAirforceDesignations(ByRef strAirforceWings As String, _
        ByVal strActiveFlights As String)

        '
        '*************
        ' subBuildAirforceDesignations
        '*************
        '
        ' This subroutine adds the wings of the active flights to the air force list.
        '
        ' Called from subUpdateAirbaseControl
        '
        '*************
        '
        '   Last modified 8/26/02
        '
        Dim strActiveFlightArray() As String
        Dim strWing As String
        Dim i As Integer


        Try


            ' Because the list ends with a pipe, Split yields a trailing empty element. The loop
            ' stops one short of the upper bound to skip it. An empty input gives an upper bound
            ' of 0, so no pass is made.
            strActiveFlightArray = VB.Split(strActiveFlights, "|")

            For i = 0 To strActiveFlightArray.GetUpperBound(0) - 1

                ' The last two characters are dropped to get the wing. For example, "XY12" becomes
                ' "XY", which matches how strGetNextAirDesignation adds two digits to a wing code.
                strWing = VB.Left(strActiveFlightArray(i), VB.Len(strActiveFlightArray(i)) - 2)

                ' A wing already present as "wing|" is not added again, so the list keeps its
                ' pipe-terminated format without duplicates.
                If VB.InStr(strAirforceWings, strWing & "|") = 0 Then
                    strAirforceWings = strAirforceWings & strWing & "|"
                End If
            Next i

        Catch ex As Exception

            MessageBox("basMissionBuilder.subBuildAirforceDesignations: " & VB.Err.Number & " " & VB.Err.Description, MsgBoxStyle.Critical)

        End Try

    End Sub

    Public Sub subCaptureAirbase(ByVal item As Integer, ByVal strCaptureNation As String, _
        ByVal strAirbase As String, ByVal dblAirbaseX As Double, ByVal dblAirbaseY As Double)

        '
        '*************
        ' subCaptureAirbase
        '*************
        '
        ' This subroutine conquers all aircraft/seaplanes within the radius
        ' of the CS_Control_Radius specified by the admin
        ' Called from subUpdateAirbaseControl
        '
        '*************
        '
        '   Last modified 07/02/2003
        '

        Dim rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset
        Dim strUnitsConquered As String
        Dim strEvent As String
        Dim intUnits As Integer
        Dim strSQL As String
        Dim strAffiliation As String
        Dim strNewDesignation As String
        Dim strAllied As String
        Dim dteMissionDate As Date


        Try

            ' strEvent becomes the nationality of the side that loses its aircraft, and strAllied
            ' holds the label for the capturing side. For example, "r" selects the 'g' groups and
            ' labels the captor "Allied Forces".
            If UCase(strCaptureNation) = "R" Then
                strEvent = "g"
                strAllied = "Allied Forces"
            Else
                strEvent = "r"
                strAllied = "Axis Forces"
            End If
            ' Update conquered flights
            ' Update group owner of objects destroyed/captured
            strSQL = "SELECT * FROM MissionData WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "';"
            openDBRecordset(item, rs1, strSQL)
            If rs1.EOF = True Then
                MessageBox("basMissionBuilder.subCaptureAirbase: no previous mission?", MsgBoxStyle.Information)
            Else
                ' The event time is the mission date plus Mis_Time in hours plus Duration in
                ' seconds. For example, Mis_Time 14.5 and Duration 3600 give 15:30:00. If no
                ' mission row exists, the date keeps its default value and every event is stamped
                ' 00:00:00.
                dteMissionDate = CDate(rs1.Fields("Mis_Date").Value)
                dteMissionDate = DateAdd(DateInterval.Hour, CDbl(rs1.Fields("Mis_Time").Value), dteMissionDate)
                dteMissionDate = DateAdd(DateInterval.Second, CDbl(rs1.Fields("Duration").Value), dteMissionDate)
            End If
            rs1.Close()
            ' Groups are selected by squared distance, which avoids a square root. The limit is
            ' (CS_Control_Radius × 100)², so a radius of 5 gives 250000, meaning within 500 map
            ' units of the base. Quantity > 0 skips groups that earlier captures have already
            ' emptied.
            strSQL = "SELECT * FROM ObjMissionData, Object_Specifications " _
                & "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " _
                & "AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type " _
                & "AND LEFT(Object_Specifications.Object_Class,1)='P' " _
                & "AND ObjMissionData.Obj_Nationality = '" & strEvent & "' " _
                & "AND ObjMissionData.Quantity > 0 " _
                & "AND (Start_X_Axis-" & CStr(dblAirbaseX) & ")*(Start_X_Axis-" & CStr(dblAirbaseX) & ") + " _
                & "(Start_Y_Axis-" & CStr(dblAirbaseY) & ")*(Start_Y_Axis-" & CStr(dblAirbaseY) & ") < " & CStr(CS_Control_Radius * CS_Control_Radius * 10000.0) & ";"
            openDBRecordset(item, rs, strSQL)
            Do While rs.EOF = False
                If CS_Aircraft_Capture = 1 Then
                    strUnitsConquered = "captured by"
                Else
                    strUnitsConquered = "destroyed by"
                End If

                ' One ActionData row is written per aircraft. Obj1 is the group name plus the unit
                ' index, so a group "G" with Quantity 3 logs G0, G1 and G2. The values are listed
                ' Y before X to match the column order.
                For intUnits = 0 To rs.Fields("Quantity").Value - 1

                    strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, " _
                        & "Mission, Y_Axis, X_Axis, EventTime) " _
                        & "VALUES ('" & strSQLquote(rs.Fields("Obj_Group_Name").Value) & CStr(intUnits) & "', '" & strSQLquote(rs.Fields("Obj_Group_Name").Value) _
                        & "', '" & strUnitsConquered _
                        & "', '" & strAllied _
                        & "', '" & strAllied _
                        & "', '" & strSQLquote(strLastMissionName) _
                        & "', '" & CInt(rs.Fields("Start_Y_Axis").Value) _
                        & "', '" & CInt(rs.Fields("Start_X_Axis").Value) _
                        & "', '" & VB.Format(dteMissionDate, "HH:mm:ss") & "')"
                    ExecuteDBCommand(item, strSQL, True)

                Next intUnits

                If CS_Aircraft_Capture = 1 Then

                    ' Get next available designator for new group captured
                    If strGetNextAirDesignation(strNewDesignation, strCaptureNation) = True Then


                        ' The new group copies the loser's type, position, fuel, skills, quantity,
                        ' skin and theatre. Its parent is the designation without its last two
                        ' characters, and it gets fixed values: Morale 4, Recon_Percent 100, no
                        ' ground-attack point and no penalty.
                        strAffiliation = Affiliation(item, strNewDesignation, rs.Fields("Object_Class").Value, strCaptureNation)

                        ' Create new flight for conqueror
                        strSQL = "INSERT INTO ObjMissionData " _
                            & "(Mission_Name, Unit_Name, Obj_Group_Name, Obj_Type, Obj_Parent, " _
                            & "Obj_Nationality, Transporting_Group, Dissolved, " _
                            & "Start_X_Axis, Start_Y_Axis, Start_Orientation, " _
                            & "GAttack_X_Axis, GAttack_Y_Axis, " _
                            & "Fuel, Fuel_Freight, " _
                            & "Skill, Skill0, Skill1, Skill2, Skill3, " _
                            & "Quantity, Morale, OnlyAI, Refueling, Penalty, Recon_Percent, " _
                            & "Skin, Theatre) " _
                            & "VALUES ('" & strSQLquote(strLastMissionName) _
                            & "', '" & strAffiliation _
                            & "', '" & strNewDesignation _
                            & "', '" & rs.Fields("Obj_Type").Value _
                            & "', '" & VB.Left(strNewDesignation, VB.Len(strNewDesignation) - 2) _
                            & "', '" & strCaptureNation _
                            & "', " & "'Independent" _
                            & "', '" & rs.Fields("Dissolved").Value _
                            & "', '" & rs.Fields("Start_X_Axis").Value _
                            & "', '" & rs.Fields("Start_Y_Axis").Value _
                            & "', '" & rs.Fields("Start_Orientation").Value _
                            & "', '" & 0 _
                            & "', '" & 0 _
                            & "', '" & rs.Fields("Fuel").Value _
                            & "', '" & rs.Fields("Fuel_Freight").Value _
                            & "', '" & rs.Fields("Skill").Value _
                            & "', '" & rs.Fields("Skill0").Value _
                            & "', '" & rs.Fields("Skill1").Value _
                            & "', '" & rs.Fields("Skill2").Value _
                            & "', '" & rs.Fields("Skill3").Value _
                            & "', '" & rs.Fields("Quantity").Value _
                            & "', '" & 4 _
                            & "', '" & rs.Fields("OnlyAI").Value _
                            & "', '" & rs.Fields("Refueling_Time").Value _
                            & "', '" & 0 _
                            & "', '" & 100 _
                            & "', '" & rs.Fields("Skin").Value _
                            & "', '" & rs.Fields("Theatre").Value & "');"
                        ExecuteDBCommand(item, strSQL, True)
                    End If

                End If

                ' Eliminate original aircraft group
                strSQL = "UPDATE ObjMissionData " _
                    & "SET Quantity = 0, Fuel = 0, Fuel_Freight = 0 " _
                    & "WHERE Obj_Group_Name = '" & strSQLquote(rs.Fields("Obj_Group_Name").Value) & "' AND " _
                    & "Mission_Name = '" & strSQLquote(strLastMissionName) & "'"
                ExecuteDBCommand(item, strSQL, True)

                rs.MoveNext()
            Loop
            rs.Close()

        Catch ex As Exception

            MessageBox("basMissionBuilder.subCaptureAirbase: " & VB.Err.Number & " " & VB.Err.Description, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' Builds candidate flight names as wing code + j (0 to 2) + k (0 to 3), giving twelve per
    ''' wing: for a wing "W", these are W00 to W03, W10 to W13 and W20 to W23. It returns the first
    ''' candidate not already followed by a pipe in the side's active flight list. The chosen name
    ''' is appended to that shared list so the next call cannot hand it out again. Wings are tried
    ''' in list order, skipping the trailing empty element. When every candidate is taken it returns
    ''' False and sets the output to "no flight available". After an exception it returns False and
    ''' leaves the output unchanged.
    ''' </summary>
    Public Function strGetNextAirDesignation(ByRef strNewDesignation As String, ByVal strNation As String) As Boolean

        '
        '*************
        ' strGetNextAirDesignation
        '*************
        '
        ' This subroutine returns a new (available) flight designation
        ' Called from subCaptureAirbase
        '
        '*************
        '
        '   Last modified 03/12/02
        '

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim strDesignation As String
        Dim strActiveFlights As String
        Dim strArray() As String

        Try

            If UCase(strNation) = "R" Then
                strArray = VB.Split(strAlliedAirForce, "|")
                strActiveFlights = strActiveFlightsAllied
            Else
                strArray = VB.Split(strAxisAirForce, "|")
                strActiveFlights = strActiveFlightsAxis
            End If

            For i = 0 To strArray.GetUpperBound(0) - 1

                For j = 0 To 2

                    For k = 0 To 3

                        strDesignation = strArray(i) & CStr(j) & CStr(k)

                        ' Return available flight designation
                        If VB.InStr(strActiveFlights, strDesignation & "|") = 0 Then
                            If UCase(strNation) = "R" Then
                                strActiveFlightsAllied = strActiveFlightsAllied _
                                    & strDesignation & "|"
                            Else
                                strActiveFlightsAxis = strActiveFlightsAxis _
                                    & strDesignation & "|"
                            End If
                            strGetNextAirDesignation = True
                            strNewDesignation = strDesignation
                            Exit Function
                        End If

                    Next k

                Next j

            Next i

            strGetNextAirDesignation = False
            strNewDesignation = "no flight available"

        Catch ex As Exception

            MessageBox("basMissionBuilder.strGetNextAirDesignation: " & VB.Err.Number & " " & VB.Err.Description, MsgBoxStyle.Critical)

        End Try

    End Function

End Module
