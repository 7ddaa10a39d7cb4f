' Re-evaluates who owns each map feature on the current mission map, and prunes request records
' that have no waypoints. Control points, road resupply points, industrial installations and
' railway stations are each read into an ADODB recordset filtered by strThisMissionMap. Each row's
' coordinates and stored control code go to modUtilities.getControlState, and when the returned
' code differs from the stored one, an UPDATE goes through modDB.ExecuteDBCommand and
' subLogCaptureEvent records the change. strThisMissionMap, dtLastMissionStart and
' strThisMissionSequenceNumber are module-level values that must hold the current mission before
' these routines run. Errors are reported through basMess.MessageBox and the recordset is closed
' if it is still open, so failures are not rethrown to the caller.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    ''' <summary>
    ''' The item argument is passed unchanged to every modDB and modUtilities call here and selects
    ''' which connection or user those calls act on; nothing else in this routine uses it.
    ''' </summary>
    Public Sub subUpdateControlPoints(ByVal item As Integer)
        '************************************************************************************
        '   subUpdateControlPoints                      Updated:10/28/06
        '
        '   This subroutine checks the status of each control point listed in the Control_Point
        '   table.  If any points change control as the result of AT actions, the new control
        '   is reflected in the database (and broadcast to other players).
        '************************************************************************************
        Dim rsControls As ADODB.Recordset
        Dim strSQL As String
        ' In VB.NET both dblX and dblY are Double; the coordinates are later turned into strings
        ' for getControlState and into Integers for the event log.
        Dim dblX, dblY As Double
        Dim strPointControl As String

        ' The recordset is created before the Try block so the Catch handler can always test its
        ' State, even when the failure happens while opening it.
        rsControls = New ADODB.Recordset
        Try
            '-- Get all control points for this map
            '
            strSQL = "SELECT * FROM Control_Points WHERE Map = '" & strThisMissionMap & "'"
            modDB.openDBRecordset(item, rsControls, strSQL)
            Do While rsControls.EOF = False
                dblX = rsControls.Fields("Location_X").Value
                dblY = rsControls.Fields("Location_Y").Value
                ' The stored Control value is passed along with the coordinates, and the final
                ' False is a fixed flag; the returned code is compared only against "r", "g" and
                ' "n" below.
                strPointControl = modUtilities.getControlState(item, CStr(dblX), CStr(dblY), CStr(rsControls.Fields("Control").Value), False)
                ' A row is written only when the new code is one of r, g or n and differs from the
                ' stored code; an unchanged code or any other returned value leaves the row alone.
                ' With Option Strict Off, the comparison with the field's Object value is resolved
                ' at run time.
                If strPointControl = "r" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Control_Points Set Control = 'r' WHERE Map = '" & strThisMissionMap & "' AND "
                    ' Rows are keyed by map plus Control_Point_Name, and the name goes through
                    ' strSQLquote before being embedded in the SQL text.
                    strSQL = strSQL & "Control_Point_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Control_Point_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    ' The recordset is not requeried after the UPDATE, so the Control field still
                    ' holds the old code and is logged as the previous owner. CInt rounds the
                    ' coordinates to the nearest integer, with halves going to the even number, so
                    ' 1234.6 becomes 1235 and 12.5 becomes 12.
                    Call subLogCaptureEvent(item, "Control Point", CStr(rsControls.Fields("Control_Point_Name").Value), "r", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "g" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Control_Points Set Control = 'g' WHERE Map = '" & strThisMissionMap & "' AND "
                    strSQL = strSQL & "Control_Point_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Control_Point_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Control Point", CStr(rsControls.Fields("Control_Point_Name").Value), "g", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "n" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Control_Points Set Control = 'n' WHERE Map = '" & strThisMissionMap & "' AND "
                    strSQL = strSQL & "Control_Point_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Control_Point_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Control Point", CStr(rsControls.Fields("Control_Point_Name").Value), "n", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                End If
                ' MoveNext has to run for every row, including rows that are skipped; otherwise
                ' EOF would never become True and the loop would not end.
                rsControls.MoveNext()
            Loop
            rsControls.Close()
        Catch ex As Exception
            Call basMess.MessageBox("basMissionBuilder.subUpdateControlPoints: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            ' A State of 0 means closed, so Close is called only on a recordset that actually
            ' opened before the error.
            If rsControls.State > 0 Then rsControls.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Works like subUpdateControlPoints but only handles r and g results. If a road point stored
    ''' as 'g' comes back as 'n', it keeps 'g' and no event is logged.
    ''' </summary>
    Public Sub subUpdateSupplyPoints(ByVal item As Integer)
        '************************************************************************************
        '   subUpdateSupplyPoints                   Updated:10/28/06
        '
        '   This subroutine checks the status of each Resupply Point along roads.  If any points
        '   change control as the result of AT actions, the new control is reflected in the database
        '   (and broadcast to other players).
        '
        '************************************************************************************

        Dim rsControls As ADODB.Recordset
        Dim dblX, dblY As Double
        Dim strSQL As String
        Dim strPointControl As String
        Dim ex As Exception

        rsControls = New ADODB.Recordset
        Try
            '-- Get all resupply points along roads
            '
            strSQL = "SELECT * FROM Resupply_Points WHERE "
            ' Only rows with Supply_Type 'Road' are checked; resupply points of any other type on
            ' the map keep their stored control.
            strSQL = strSQL & "Map = '" & strThisMissionMap & "' AND Supply_Type ='Road';"
            modDB.openDBRecordset(item, rsControls, strSQL)
            Do While rsControls.EOF = False
                dblX = rsControls.Fields("Point_X").Value
                dblY = rsControls.Fields("Point_Y").Value
                strPointControl = modUtilities.getControlState(item, CStr(dblX), CStr(dblY), CStr(rsControls.Fields("Supply_Control").Value), False)
                If strPointControl = "r" And strPointControl <> rsControls.Fields("Supply_Control").Value Then
                    ' Rows are keyed by map plus Supply_Point, with the point name quoted through
                    ' strSQLquote.
                    strSQL = "UPDATE Resupply_Points SET Supply_Control = 'r' WHERE Map = '" & strThisMissionMap & "' AND Supply_Point = '" & modDB.strSQLquote(CStr(rsControls.Fields("Supply_Point").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Supply Point", CStr(rsControls.Fields("Supply_Point").Value), "r", CStr(rsControls.Fields("Supply_Control").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "g" And strPointControl <> rsControls.Fields("Supply_Control").Value Then
                    strSQL = "UPDATE Resupply_Points SET Supply_Control = 'g' WHERE Map = '" & strThisMissionMap & "' AND Supply_Point = '" & modDB.strSQLquote(CStr(rsControls.Fields("Supply_Point").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Supply Point", CStr(rsControls.Fields("Supply_Point").Value), "g", CStr(rsControls.Fields("Supply_Control").Value), CInt(dblX), CInt(dblY))
                End If
                rsControls.MoveNext()
            Loop
            rsControls.Close()
        Catch ex
            Call basMess.MessageBox("basMissionBuilder.subUpdateSupplyPoints: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            If rsControls.State > 0 Then rsControls.Close()
        End Try
    End Sub

    ''' <summary>
    ''' An installation's control change also clears its production. Fuel sites keep their Capacity
    ''' and Holding values, while the other types are emptied.
    ''' </summary>
    Public Sub subUpdateIndustrials(ByVal item As Integer)
        '************************************************************************************
        '   subUpdateIndustrials                    Updated:10/28/06
        '
        '   This subroutine checks the status of each Industrial point.  If any points
        '   change control as the result of AT actions, the new control is reflected in
        '   the database (and broadcast to other players).
        '
        '************************************************************************************

        Dim rsControls As ADODB.Recordset
        Dim dblX, dblY As Double
        Dim strControlled, strPointControl, strSQL As String
        Dim strLocation As String
        Dim strEventDate As String
        Dim ex As Exception

        rsControls = New ADODB.Recordset
        Try
            '-- Get the factories and fuel facilities (or all installations) for the map
            '
            If modCS.CS_HSFX_Mod = 0 Then
                strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strThisMissionMap & "' AND (Installation_Type = 'Factory' OR Installation_Type='Fuel');"
            Else
                strSQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strThisMissionMap & "';"
            End If
            modDB.openDBRecordset(item, rsControls, strSQL)
            Do While rsControls.EOF = False
                strLocation = rsControls.Fields("Location").Value
                dblX = rsControls.Fields("IA_X").Value
                dblY = rsControls.Fields("IA_Y").Value
                ' strControlled keeps the stored owner so it can be compared with the computed
                ' owner and passed to getControlState.
                strControlled = rsControls.Fields("Controlled").Value
                strPointControl = modUtilities.getControlState(item, CStr(dblX), CStr(dblY), strControlled, False)
                ' The event date comes from the last mission start, not the current time, so every
                ' installation changed in one pass gets the same Event_Date.
                strEventDate = modUtilities.DT2SN(dtLastMissionStart)
                ' The UPDATE is built for every row but only executed when control changes. A
                ' non-Fuel row also resets Capacity to 'Empty' and Holding to an empty string; a
                ' Fuel row only zeroes Production_Points.
                If rsControls.Fields("Installation_Type").Value <> "Fuel" Then
                    strSQL = "UPDATE Industrial_Installations SET Controlled = '" & strPointControl & "', Production_Points = 0, Capacity='Empty', Holding='', " & "Event_Date = '" & strEventDate & "' WHERE Map = '" & strThisMissionMap & "' AND Location = '" & modDB.strSQLquote(strLocation) & "';"
                Else
                    strSQL = "UPDATE Industrial_Installations SET Controlled = '" & strPointControl & "', Production_Points = 0, " & "Event_Date = '" & strEventDate & "' WHERE Map = '" & strThisMissionMap & "' AND Location = '" & modDB.strSQLquote(strLocation) & "';"
                End If
                ' The r and g branches run the statement built above, so the non-Fuel reset of
                ' Capacity and Holding applies only when the new owner is r or g.
                If strPointControl = "r" And strControlled <> strPointControl Then
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Industrial Facility", strLocation, "r", CStr(rsControls.Fields("Controlled").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "g" And strControlled <> strPointControl Then
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Industrial Facility", strLocation, "g", CStr(rsControls.Fields("Controlled").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "n" And strPointControl <> strControlled Then
                    ' The n branch replaces the statement with one that never touches Capacity or
                    ' Holding, whatever the installation type. For example, a Factory stored as
                    ' 'r' that comes back 'n' gets Controlled='n' and Production_Points=0, but
                    ' keeps its Capacity and Holding.
                    strSQL = "UPDATE Industrial_Installations SET Controlled = '" & strPointControl & "', Production_Points = 0, Event_Date = '" & strEventDate & "' WHERE Map = '" & strThisMissionMap & "' AND Location = '" & modDB.strSQLquote(strLocation) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Industrial Facility", strLocation, "n", CStr(rsControls.Fields("Controlled").Value), CInt(dblX), CInt(dblY))
                End If
                rsControls.MoveNext()
            Loop
            rsControls.Close()
        Catch ex
            Call basMess.MessageBox("basMissionBuilder.subUpdateIndustrials: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            If rsControls.State > 0 Then rsControls.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same comparison as the control points, using Target_X and Target_Y as the position. Stations
    ''' are keyed by map plus Station_Name, and r, g and n changes are all written.
    ''' </summary>
    Public Sub subUpdateRailwayStations(ByVal item As Integer)
        '************************************************************************************
        '   subUpdateRailwayStations                Created:10/07/04
        '
        '   This subroutine checks the status of each railway station.  If any stations
        '   change control, the new control is reflected in the database.
        '************************************************************************************

        Dim rsControls As ADODB.Recordset
        Dim dblX, dblY As Double
        Dim strPointControl As String
        Dim strSQL As String
        Dim ex As Exception

        rsControls = New ADODB.Recordset
        Try
            '-- Get all railway stations
            '
            strSQL = "SELECT * FROM Railway_Stations WHERE "
            strSQL = strSQL & "Map = '" & strThisMissionMap & "';"
            modDB.openDBRecordset(item, rsControls, strSQL)
            Do While rsControls.EOF = False
                dblX = rsControls.Fields("Target_X").Value
                dblY = rsControls.Fields("Target_Y").Value
                strPointControl = modUtilities.getControlState(item, CStr(dblX), CStr(dblY), CStr(rsControls.Fields("Control").Value), False)
                ' Each branch writes the literal code, updates one station by quoted name, and
                ' logs the still-unrequeried old Control value as the previous owner.
                If strPointControl = "r" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Railway_Stations SET Control = 'r' WHERE Map = '" & strThisMissionMap & "' AND Station_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Station_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Railway Station", CStr(rsControls.Fields("Station_Name").Value), "r", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "g" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Railway_Stations SET Control = 'g' WHERE Map = '" & strThisMissionMap & "' AND Station_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Station_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Railway Station", CStr(rsControls.Fields("Station_Name").Value), "g", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                ElseIf strPointControl = "n" And strPointControl <> rsControls.Fields("Control").Value Then
                    strSQL = "UPDATE Railway_Stations SET Control = 'n' WHERE Map = '" & strThisMissionMap & "' AND Station_Name = '" & modDB.strSQLquote(CStr(rsControls.Fields("Station_Name").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                    Call subLogCaptureEvent(item, "Railway Station", CStr(rsControls.Fields("Station_Name").Value), "n", CStr(rsControls.Fields("Control").Value), CInt(dblX), CInt(dblY))
                End If
                ' MoveNext has to run for every station, whether or not it changed, so the loop
                ' reaches EOF.
                rsControls.MoveNext()
            Loop
            rsControls.Close()
        Catch ex
            Call basMess.MessageBox("basMissionBuilder.subUpdateRailwayStations: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            If rsControls.State > 0 Then rsControls.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Private cleanup that runs in two stages. First it drops waypoint and group-mission records
    ''' for unit groups of the current mission whose waypoints never go past number 0. Then it
    ''' deletes Task_Forces rows whose Unit_Group_Name is empty.
    ''' </summary>
    Private Sub subStandardizeRequests(ByVal item As Integer)
        '************************************************************************************
        '   subStandardizeRequests                              Created:03/24/05
        '
        '   This subroutine deletes the requests of any unit groups that have no waypoints,
        '   and any Task_Forces records that name no member groups.
        '************************************************************************************
        Dim rsCheck As Recordset
        Dim strSQL As String

        rsCheck = New Recordset
        Try
            ' Each row gives one unit group of this mission and its highest Way_Nbr. A group whose
            ' only rows have Way_Nbr 0 gets LastWP 0 and is removed; a group with waypoints 0, 1
            ' and 2 gets LastWP 2 and is kept.
            strSQL = "SELECT Unit_Group,Max(Way_Nbr) AS LastWP FROM NewWaypoints WHERE Mission_Nbr='" & strThisMissionSequenceNumber & "' GROUP BY Unit_Group;"
            modDB.openDBRecordset(item, rsCheck, strSQL)
            Do While rsCheck.EOF = False
                If rsCheck.Fields("LastWP").Value = 0 Then
                    '-- This unit group has no waypoints.  Delete all request records for this mission for this unit group
                    '
                    strSQL = "DELETE " & modDB.strSQLglob(item) & " FROM NewWaypoints WHERE " & "Mission_Nbr = '" & strThisMissionSequenceNumber & "' AND " & _
                      "Unit_Group = '" & modDB.strSQLquote(CStr(rsCheck.Fields("Unit_Group").Value)) & "';"
                    ' The DELETE text puts modDB.strSQLglob(item) between DELETE and FROM, and
                    ' limits the delete to this mission and the quoted unit group name.
                    modDB.ExecuteDBCommand(item, strSQL, True)

                    ' GroupMissionData names the group in its Obj_Group column; the same unit
                    ' group name is used to remove that group's mission data.
                    strSQL = "DELETE " & modDB.strSQLglob(item) & " FROM GroupMissionData WHERE " & "Mission_Nbr = '" & strThisMissionSequenceNumber & "' AND " & _
                    "Obj_Group = '" & modDB.strSQLquote(CStr(rsCheck.Fields("Unit_Group").Value)) & "';"
                    modDB.ExecuteDBCommand(item, strSQL, True)
                End If
                rsCheck.MoveNext()
            Loop
            ' The grouped recordset is closed before the Task_Forces delete. The Catch handler
            ' still checks State, in case the failure happened while it was open.
            rsCheck.Close()

            '-- Delete any existing unit group records where no member groups are specified
            '
            If modCfg.User(item).DatabaseProvider = "mysql" Then
                strSQL = "DELETE FROM Task_Forces WHERE LENGTH(Unit_Group_Name) = 0;"
            Else
                strSQL = "DELETE * FROM Task_Forces WHERE LEN(Unit_Group_Name) = 0;"
            End If
            ' This delete has no mission or map filter, so it removes empty-named Task_Forces rows
            ' from every mission, not just the current one.
            modDB.ExecuteDBCommand(item, strSQL, True)
        Catch ex As Exception
            ' Any failure in either stage stops the rest of the routine, reports the error, and
            ' closes the recordset if it is open.
            Call basMess.MessageBox("basMissionBuilder.subStandardizeRequests: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            If rsCheck.State > 0 Then rsCheck.Close()
        End Try

    End Sub

End Module
