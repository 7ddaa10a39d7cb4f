Option Strict Off
Option Explicit On
Module modComplexGround
    ' Complex ground missions (CGM): the route of a ground unit or train follows the road or rail
    ' network of the map through the points the commander ordered in NewWaypoints.
    ' - ROAD: the chief roads of the mission file <map>_HWY.mis in the mission folder; the points of
    '   one [n_Chief_Road] are joined in order, and roads meet where points share a position.
    ' - RAIL: Railway_Waypoints (the points of each route by Waypoint_Number), with the routes
    '   joined at Railway_Intersections.
    ' A bridge n is a network point whose Z is -(n+1), as in the chief roads; a destroyed bridge is
    ' not passed. Road text rows: "  X Y Z delay npoints speed" starts a segment, "  X Y Z" is any
    ' other point, the last row is bare and npoints counts the segment up to the next start.

    Public Structure StructGMOWaypoint
        Public Nbr As Double
        Public X As Double
        Public Y As Double
        Public Delay As Integer
    End Structure

    Public CGM_Mode_Requested As String = ""    ' "ROAD" or "RAIL"
    Public CURRENT_CGM_VALUE As Integer = 0     ' 0 Simple, 1 Relaxed, 2 Normal, 3 Strict
    Public CommanderGMO(-1) As StructGMOWaypoint ' the commander's ordered points, by Way_Nbr
    Public intMaxGMOWP As Integer = 0           ' most points of one chief road; 0 or less: no cap

    ' The network: nodes 0 to intNodes - 1 (the arrays grow in steps), each with its position, Z
    ' (20 on a road or rail point, -(n+1) on bridge n) and the nodes it links to, in linking order.
    Private intNodes As Integer = 0
    Private adblNodeX(-1), adblNodeY(-1), adblNodeZ(-1) As Double
    Private aintNodeLinks(-1)() As Integer
    Private hashNodeKey As New Hashtable        ' "X|Y" in whole metres -> node
    Private strNetworkKey As String = ""        ' map|mode of the loaded network
    Private strBridgeNetworkKey As String = ""  ' the network the bridges were placed on
    ' Bridges by Z code, loaded per map|mode|last mission: destroyed or not, position, and the
    ' codes in the order read (the order they are placed in).
    Private strBridgeKey As String = ""
    Private hashBridgeDestroyed As New Hashtable
    Private hashBridgeXY As New Hashtable
    Private aintBridgeCode(-1) As Integer

    ''' <summary>
    ''' The CGM value (0 Simple .. 3 Strict) set for the unit's category and side: Column (type
    ''' contains "Column"), Armour (class T* or VMI), Infantry (VRI) or Other; "r" is Allied.
    ''' </summary>
    Public Function allocateCGMValue(ByVal strObjType As String, ByVal strObjClass As String, ByVal strNationality As String) As Integer
        Dim blnAllied As Boolean
        Try
            blnAllied = (UCase(strNationality) = "R")
            If InStr(strObjType, COMBINED_VEHICLE) > 0 Then
                If blnAllied Then allocateCGMValue = CS_CGM_Column_Allied Else allocateCGMValue = CS_CGM_Column_Axis
            ElseIf UCase(Left(strObjClass, 1)) = "T" Or UCase(strObjClass) = "VMI" Then
                If blnAllied Then allocateCGMValue = CS_CGM_Armour_Allied Else allocateCGMValue = CS_CGM_Armour_Axis
            ElseIf UCase(strObjClass) = "VRI" Then
                If blnAllied Then allocateCGMValue = CS_CGM_Infantry_Allied Else allocateCGMValue = CS_CGM_Infantry_Axis
            Else
                If blnAllied Then allocateCGMValue = CS_CGM_Other_Allied Else allocateCGMValue = CS_CGM_Other_Axis
            End If
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.allocateCGMValue: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Loads the network of CGM_Mode_Requested for the map, kept until the map or mode changes.
    ''' False when the map has none.
    ''' </summary>
    Public Function loadHighways(ByVal item As Integer) As Boolean
        Dim rs As New ADODB.Recordset
        Dim hashJunction As New Hashtable
        Dim strKey As String, strRoute As String, strFile As String, strLine As String, strField() As String
        Dim intNode As Integer, intLast As Integer
        Dim blnRoad As Boolean
        Dim dblZ As Double
        Try
            If strNetworkKey <> strThisMissionMap & "|" & CGM_Mode_Requested Then
                subClearNetwork()
                strNetworkKey = strThisMissionMap & "|" & CGM_Mode_Requested
                If CGM_Mode_Requested = "RAIL" Then
                    ' The route points listed at an intersection all become the intersection's node.
                    modDB.openDBRecordset(item, rs, "SELECT * FROM Railway_Intersections WHERE Map = ?", New Object() {strThisMissionMap})
                    Do While Not rs.EOF
                        hashJunction(rs.Fields("Route").Value & "|" & rs.Fields("Waypoint_Number").Value) = intAddNode(CDbl(rs.Fields("Intersection_X_Axis").Value), CDbl(rs.Fields("Intersection_Y_Axis").Value), 20)
                        rs.MoveNext()
                    Loop
                    rs.Close()
                    modDB.openDBRecordset(item, rs, "SELECT * FROM Railway_Waypoints WHERE Map = ? ORDER BY Route, Waypoint_Number", New Object() {strThisMissionMap})
                    strRoute = ""
                    Do While Not rs.EOF
                        strKey = rs.Fields("Route").Value & "|" & rs.Fields("Waypoint_Number").Value
                        If hashJunction.ContainsKey(strKey) Then
                            intNode = hashJunction(strKey)
                        Else
                            intNode = intAddNode(CDbl(rs.Fields("X_Axis").Value), CDbl(rs.Fields("Y_Axis").Value), 20)
                        End If
                        If CStr(rs.Fields("Route").Value) = strRoute Then subLinkNodes(intLast, intNode)
                        strRoute = CStr(rs.Fields("Route").Value)
                        intLast = intNode
                        rs.MoveNext()
                    Loop
                    rs.Close()
                Else
                    strFile = System.IO.Path.Combine(modCfg.User(item).txtMissionFolder, strThisMissionMap & "_HWY.mis")
                    If System.IO.File.Exists(strFile) Then
                        For Each strLine In System.IO.File.ReadAllLines(strFile)
                            strLine = Trim(strLine)
                            If Left(strLine, 1) = "[" Then
                                blnRoad = (Right(strLine, 12) = "_Chief_Road]")
                                intLast = -1
                            ElseIf blnRoad And strLine <> "" Then
                                strField = Split(Replace(Replace(strLine, vbTab, " "), "  ", " "), " ")
                                dblZ = Val(strField(2))
                                If dblZ >= 0 Then dblZ = 20
                                intNode = intAddNode(Val(strField(0)), Val(strField(1)), dblZ)
                                If intLast >= 0 Then subLinkNodes(intLast, intNode)
                                intLast = intNode
                            End If
                        Next
                    End If
                End If
            End If
            loadHighways = intNodes > 1
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.loadHighways: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Loads the map's road or railway bridges and their state, and places on the network each
    ''' bridge its points do not carry yet (on the nearest link within dblMinWaypointSeparation).
    ''' Destroyed as in isBridgeDestroyed (basMissionBuilder.11.vb): Obj_State > 0, or a "Bridge
    ''' n" event of the last mission no later than its start.
    ''' </summary>
    Public Function loadBridges(ByVal item As Integer) As Boolean
        Dim rs As New ADODB.Recordset
        Dim strKey As String, strType As String, arrTokens() As String
        Dim intCode As Integer, intStart As Integer, intStartH As Integer, intEvent As Integer
        Try
            strKey = strThisMissionMap & "|" & CGM_Mode_Requested & "|" & strLastMissionName
            If strBridgeKey <> strKey Then
                hashBridgeDestroyed.Clear()
                hashBridgeXY.Clear()
                ReDim aintBridgeCode(-1)
                If CGM_Mode_Requested = "RAIL" Then strType = "Railway Bridge" Else strType = "Road Bridge"
                modDB.openDBRecordset(item, rs, "SELECT * FROM Bridges WHERE Map = ? AND Obj_Type = ?", New Object() {strThisMissionMap, strType})
                Do While Not rs.EOF
                    intCode = -CInt(rs.Fields("Obj_Name").Value) - 1
                    If Not hashBridgeXY.ContainsKey(intCode) Then
                        ReDim Preserve aintBridgeCode(aintBridgeCode.Length)
                        aintBridgeCode(UBound(aintBridgeCode)) = intCode
                    End If
                    hashBridgeDestroyed(intCode) = (rs.Fields("Obj_State").Value > 0)
                    hashBridgeXY(intCode) = New Double() {CDbl(rs.Fields("X_Axis").Value), CDbl(rs.Fields("Y_Axis").Value)}
                    rs.MoveNext()
                Loop
                rs.Close()
                arrTokens = Split(Format(dtLastMissionStart, "H:mm:ss"), ":")
                intStart = 3600 * CInt(arrTokens(0)) + 60 * CInt(arrTokens(1)) + CInt(arrTokens(2))
                intStartH = CInt(arrTokens(0))
                modDB.openDBRecordset(item, rs, "SELECT Obj1, EventTime FROM ActionData WHERE Mission = ? AND Obj1 LIKE ? ORDER BY EventTime", New Object() {strLastMissionName, "Bridge%"})
                Do While Not rs.EOF
                    intCode = -CInt(Val(Mid(rs.Fields("Obj1").Value, 7))) - 1
                    arrTokens = Split(rs.Fields("EventTime").Value, ":")
                    intEvent = 3600 * CInt(arrTokens(0)) + 60 * CInt(arrTokens(1)) + CInt(arrTokens(2))
                    If CInt(arrTokens(0)) < intStartH Then intEvent = intEvent + 86400
                    If hashBridgeDestroyed.ContainsKey(intCode) And intEvent - intStart <= 0 Then hashBridgeDestroyed(intCode) = True
                    rs.MoveNext()
                Loop
                rs.Close()
                strBridgeKey = strKey
                strBridgeNetworkKey = ""
            End If
            If strBridgeNetworkKey <> strNetworkKey Then
                For Each intCode In aintBridgeCode
                    If Array.IndexOf(adblNodeZ, CDbl(intCode), 0, intNodes) < 0 Then subPlaceBridge(intCode, hashBridgeXY(intCode)(0), hashBridgeXY(intCode)(1))
                Next
                strBridgeNetworkKey = strNetworkKey
            End If
            loadBridges = True
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.loadBridges: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Copies the unit's NewWaypoints rows into gmo, sorted by Way_Nbr, and leaves the recordset on
    ''' its first row. False when there is no leg to route.
    ''' </summary>
    Public Function loadGMO(ByRef gmo() As StructGMOWaypoint, ByVal rs As ADODB.Recordset) As Boolean
        Dim adblNbr(-1) As Double
        Dim i As Integer
        Try
            ReDim gmo(-1)
            rs.MoveFirst()
            Do While Not rs.EOF
                ReDim Preserve gmo(i)
                ReDim Preserve adblNbr(i)
                gmo(i).Nbr = CDbl(rs.Fields("Way_Nbr").Value)
                gmo(i).X = CDbl(rs.Fields("Way_X_Axis").Value)
                gmo(i).Y = CDbl(rs.Fields("Way_Y_Axis").Value)
                gmo(i).Delay = CInt(Val(rs.Fields("Delay").Value & ""))
                adblNbr(i) = gmo(i).Nbr
                i = i + 1
                rs.MoveNext()
            Loop
            rs.MoveFirst()
            Array.Sort(adblNbr, gmo)
            loadGMO = i > 1
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.loadGMO: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The road text through CommanderGMO along the network: each ordered point starts a segment
    ''' (Z 120.00, the first with its Delay, later ones 0, strNumberName in the speed slot), the
    ''' network points between them follow (Z 20.00 or the bridge code). Strict (3) keeps the unit
    ''' on the network: the ordered points after the start are replaced by their nearest network
    ''' points. Where the next point cannot be reached (destroyed bridge), the route ends at the
    ''' reached network point nearest to it. At most intMaxGMOWP points (set per side here).
    ''' </summary>
    Public Function isInitiateComplexGroundMission(ByVal strNumberName As String, ByRef strRoute As String, ByVal strNationality As String) As Boolean
        Dim astrRows(-1)() As String
        Dim aintPath() As Integer
        Dim i As Integer, intNode As Integer, intFrom As Integer, intTo As Integer
        Dim blnStrict As Boolean
        Try
            If UCase(strNationality) = "R" Then
                intMaxGMOWP = CS_CGM_Maximum_Waypoints_Allied
            Else
                intMaxGMOWP = CS_CGM_Maximum_Waypoints_Axis
            End If
            blnStrict = (CURRENT_CGM_VALUE >= 3)
            intFrom = intNearestNode(CommanderGMO(0).X, CommanderGMO(0).Y)
            If intFrom < 0 Then Exit Function
            subAddRow(astrRows, intFrom, 0, False, CStr(CommanderGMO(0).Delay), strNumberName)
            For i = 1 To UBound(CommanderGMO)
                intTo = intNearestNode(CommanderGMO(i).X, CommanderGMO(i).Y)
                aintPath = aintShortestPath(intFrom, intTo)
                For Each intNode In aintPath
                    subAddRow(astrRows, intNode, -1, False, "", "")
                Next
                If aintPath(UBound(aintPath)) <> intTo Then Exit For
                subAddRow(astrRows, intTo, i, blnStrict, "0", strNumberName)
                intFrom = intTo
            Next i
            If intMaxGMOWP > 0 AndAlso astrRows.Length > intMaxGMOWP Then ReDim Preserve astrRows(intMaxGMOWP - 1)
            strRoute = strJoinRoad(astrRows)
            isInitiateComplexGroundMission = astrRows.Length > 1
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.isInitiateComplexGroundMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' The road body of one chief: the route with its first point moved to the chief's start.
    ''' </summary>
    Public Function strMakeWP(ByVal strRoute As String, ByVal strStartX As String, ByVal strStartY As String) As String
        Dim astrRows()() As String
        Try
            astrRows = astrSplitRoad(strRoute)
            If astrRows.Length > 0 Then
                astrRows(0)(0) = strPad(strStartX)
                astrRows(0)(1) = strPad(strStartY)
            End If
            strMakeWP = strJoinRoad(astrRows)
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.strMakeWP: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Puts strNew in the speed slot of every segment start that holds strOld.
    ''' </summary>
    Public Function strWPChangeNumberName(ByVal strWP As String, ByVal strOld As String, ByVal strNew As String) As String
        Dim astrRows()() As String
        Dim strRow() As String
        Try
            astrRows = astrSplitRoad(strWP)
            For Each strRow In astrRows
                If strRow.Length >= 6 AndAlso strRow(5) = strOld Then strRow(5) = strNew
            Next
            strWPChangeNumberName = strJoinRoad(astrRows)
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.strWPChangeNumberName: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Ends the route where the unit's range (metres) runs out, on a point placed on that leg,
    ''' then keeps at most intMaxGMOWP points.
    ''' </summary>
    Public Sub subTruncateWaypointsByRange(ByRef strWP As String, ByVal dblRange As Double)
        Dim astrRows()() As String
        Dim i As Integer
        Dim dblX As Double, dblY As Double, dblLeg As Double, dblDone As Double, dblK As Double
        Try
            astrRows = astrSplitRoad(strWP)
            For i = 1 To UBound(astrRows)
                dblX = Val(astrRows(i - 1)(0))
                dblY = Val(astrRows(i - 1)(1))
                dblLeg = dblGetDistance(dblX, dblY, Val(astrRows(i)(0)), Val(astrRows(i)(1)))
                If dblDone + dblLeg > dblRange Then
                    dblK = (dblRange - dblDone) / dblLeg
                    astrRows(i) = New String() {strPad(dblX + dblK * (Val(astrRows(i)(0)) - dblX)), strPad(dblY + dblK * (Val(astrRows(i)(1)) - dblY)), "120.00"}
                    If dblK > 0 Then ReDim Preserve astrRows(i) Else ReDim Preserve astrRows(i - 1)
                    Exit For
                End If
                dblDone = dblDone + dblLeg
            Next i
            If intMaxGMOWP > 0 AndAlso astrRows.Length > intMaxGMOWP Then ReDim Preserve astrRows(intMaxGMOWP - 1)
            strWP = strJoinRoad(astrRows)
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.subTruncateWaypointsByRange: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Drops a point that repeats the position of the point before it; a segment start is kept.
    ''' </summary>
    Public Function strRemoveDuplicateWP(ByRef strWP As String) As String
        Dim astrRows()() As String
        Dim i As Integer, intKept As Integer
        Try
            astrRows = astrSplitRoad(strWP)
            For i = 1 To UBound(astrRows)
                If Val(astrRows(i)(0)) = Val(astrRows(intKept)(0)) And Val(astrRows(i)(1)) = Val(astrRows(intKept)(1)) Then
                    If astrRows(intKept).Length < 6 Then astrRows(intKept) = astrRows(i)
                Else
                    intKept = intKept + 1
                    astrRows(intKept) = astrRows(i)
                End If
            Next i
            If astrRows.Length > 0 Then ReDim Preserve astrRows(intKept)
            strWP = strJoinRoad(astrRows)
            strRemoveDuplicateWP = strWP
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.strRemoveDuplicateWP: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Makes the road well formed again: npoints of each segment recounted, the last point bare,
    ''' every row ending in vbCrLf.
    ''' </summary>
    Public Sub subConnectCGWay(ByRef strWP As String)
        Try
            strWP = strJoinRoad(astrSplitRoad(strWP))
        Catch ex As Exception
            basMess.MessageBox("modComplexGround.subConnectCGWay: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the cached network, bridges and orders (the campaign profile changed).
    ''' </summary>
    Public Sub subClearCGMData()
        subClearNetwork()
        strNetworkKey = ""
        strBridgeKey = ""
        hashBridgeDestroyed.Clear()
        hashBridgeXY.Clear()
        ReDim aintBridgeCode(-1)
        ReDim CommanderGMO(-1)
        CGM_Mode_Requested = ""
        CURRENT_CGM_VALUE = 0
    End Sub

    Private Sub subClearNetwork()
        intNodes = 0
        hashNodeKey.Clear()
        strBridgeNetworkKey = ""
    End Sub

    ' The node at this position (whole metres), added if new; a bridge code marks it.
    Private Function intAddNode(ByVal dblX As Double, ByVal dblY As Double, ByVal dblZ As Double) As Integer
        Dim strKey As String = Math.Round(dblX) & "|" & Math.Round(dblY)
        If hashNodeKey.ContainsKey(strKey) Then
            intAddNode = hashNodeKey(strKey)
            If dblZ < 0 Then adblNodeZ(intAddNode) = dblZ
        Else
            intAddNode = intNewNode(dblX, dblY, dblZ)
            hashNodeKey(strKey) = intAddNode
        End If
    End Function

    Private Function intNewNode(ByVal dblX As Double, ByVal dblY As Double, ByVal dblZ As Double) As Integer
        If intNodes > UBound(adblNodeX) Then
            ReDim Preserve adblNodeX(2 * intNodes + 99)
            ReDim Preserve adblNodeY(2 * intNodes + 99)
            ReDim Preserve adblNodeZ(2 * intNodes + 99)
            ReDim Preserve aintNodeLinks(2 * intNodes + 99)
        End If
        adblNodeX(intNodes) = dblX
        adblNodeY(intNodes) = dblY
        adblNodeZ(intNodes) = dblZ
        aintNodeLinks(intNodes) = New Integer() {}
        intNodes = intNodes + 1
        Return intNodes - 1
    End Function

    Private Sub subLinkNodes(ByVal intA As Integer, ByVal intB As Integer)
        If intA <> intB And Array.IndexOf(aintNodeLinks(intA), intB) < 0 Then
            ReDim Preserve aintNodeLinks(intA)(aintNodeLinks(intA).Length)
            aintNodeLinks(intA)(UBound(aintNodeLinks(intA))) = intB
            ReDim Preserve aintNodeLinks(intB)(aintNodeLinks(intB).Length)
            aintNodeLinks(intB)(UBound(aintNodeLinks(intB))) = intA
        End If
    End Sub

    ' In the links of intA, intOld goes (the later links move up) and intNew comes last.
    Private Sub subRelinkNode(ByVal intA As Integer, ByVal intOld As Integer, ByVal intNew As Integer)
        Dim i As Integer = Array.IndexOf(aintNodeLinks(intA), intOld)
        Array.Copy(aintNodeLinks(intA), i + 1, aintNodeLinks(intA), i, UBound(aintNodeLinks(intA)) - i)
        aintNodeLinks(intA)(UBound(aintNodeLinks(intA))) = intNew
    End Sub

    ' Puts bridge intCode on the nearest link: on its end node, or on a new node splitting the link.
    Private Sub subPlaceBridge(ByVal intCode As Integer, ByVal dblX As Double, ByVal dblY As Double)
        Dim a As Integer, b As Integer, intA As Integer = -1, intB As Integer
        Dim dblDX As Double, dblDY As Double, dblT As Double, dblBestT As Double, dblD As Double
        Dim dblBest As Double = dblMinWaypointSeparation
        For a = 0 To intNodes - 1
            For Each b In aintNodeLinks(a)
                dblDX = adblNodeX(b) - adblNodeX(a)
                dblDY = adblNodeY(b) - adblNodeY(a)
                dblT = 0
                If dblDX <> 0 Or dblDY <> 0 Then dblT = Math.Max(0, Math.Min(1, ((dblX - adblNodeX(a)) * dblDX + (dblY - adblNodeY(a)) * dblDY) / (dblDX * dblDX + dblDY * dblDY)))
                dblD = dblGetDistance(adblNodeX(a) + dblT * dblDX, adblNodeY(a) + dblT * dblDY, dblX, dblY)
                If dblD <= dblBest Then
                    dblBest = dblD
                    intA = a
                    intB = b
                    dblBestT = dblT
                End If
            Next
        Next a
        If intA < 0 Then Exit Sub
        If dblBestT <= 0 Then
            adblNodeZ(intA) = intCode
        ElseIf dblBestT >= 1 Then
            adblNodeZ(intB) = intCode
        Else
            b = intNewNode(adblNodeX(intA) + dblBestT * (adblNodeX(intB) - adblNodeX(intA)), adblNodeY(intA) + dblBestT * (adblNodeY(intB) - adblNodeY(intA)), intCode)
            subRelinkNode(intA, intB, b)
            subRelinkNode(intB, intA, b)
            aintNodeLinks(b) = New Integer() {intA, intB}
        End If
    End Sub

    Private Function isBlocked(ByVal intNode As Integer) As Boolean
        Dim intCode As Integer = CInt(adblNodeZ(intNode))
        Return intCode < 0 AndAlso hashBridgeDestroyed.ContainsKey(intCode) AndAlso hashBridgeDestroyed(intCode)
    End Function

    ' The linked road or rail point (not a bridge) nearest to a position; -1 without a network.
    Private Function intNearestNode(ByVal dblX As Double, ByVal dblY As Double) As Integer
        Dim n As Integer, dblD As Double, dblBest As Double = Double.MaxValue
        intNearestNode = -1
        For n = 0 To intNodes - 1
            If adblNodeZ(n) >= 0 And aintNodeLinks(n).Length > 0 Then
                dblD = dblGetDistance(adblNodeX(n), adblNodeY(n), dblX, dblY)
                If dblD < dblBest Then
                    dblBest = dblD
                    intNearestNode = n
                End If
            End If
        Next n
    End Function

    ' Dijkstra from intFrom to intTo, not through a destroyed bridge; the open node nearest to
    ' intFrom (of equals the lowest) is taken next. Without a way to intTo the path ends at the
    ' reached node nearest to it.
    Private Function aintShortestPath(ByVal intFrom As Integer, ByVal intTo As Integer) As Integer()
        Dim dblDist(intNodes - 1) As Double
        Dim intPrev(intNodes - 1) As Integer
        Dim aintPath(-1) As Integer
        Dim hashOpen As New Hashtable
        Dim n As Integer, m As Integer, intEnd As Integer
        Dim dblD As Double
        For n = 0 To intNodes - 1
            dblDist(n) = Double.MaxValue
            intPrev(n) = -1
        Next n
        dblDist(intFrom) = 0
        hashOpen(intFrom) = True
        intEnd = intFrom
        Do While hashOpen.Count > 0
            n = -1
            For Each m In hashOpen.Keys
                If n < 0 OrElse (dblDist(m) < dblDist(n) Or (dblDist(m) = dblDist(n) And m < n)) Then n = m
            Next
            hashOpen.Remove(n)
            If n = intTo Then
                intEnd = n
                Exit Do
            End If
            If dblGetDistance(adblNodeX(n), adblNodeY(n), adblNodeX(intTo), adblNodeY(intTo)) < dblGetDistance(adblNodeX(intEnd), adblNodeY(intEnd), adblNodeX(intTo), adblNodeY(intTo)) Then intEnd = n
            For Each m In aintNodeLinks(n)
                If Not isBlocked(m) Then
                    dblD = dblDist(n) + dblGetDistance(adblNodeX(n), adblNodeY(n), adblNodeX(m), adblNodeY(m))
                    If dblD < dblDist(m) Then
                        dblDist(m) = dblD
                        intPrev(m) = n
                        hashOpen(m) = True
                    End If
                End If
            Next
        Loop
        Do While intEnd >= 0
            ReDim Preserve aintPath(aintPath.Length)
            aintPath(UBound(aintPath)) = intEnd
            intEnd = intPrev(intEnd)
        Loop
        Array.Reverse(aintPath)
        Return aintPath
    End Function

    ' Adds a route row: a network point (intOrder -1: Z 20.00 or bridge code), or a segment start
    ' at ordered point intOrder (blnSnap: at the network node instead). A row on the position of
    ' the row before replaces it when it starts a segment, otherwise it is left out.
    Private Sub subAddRow(ByRef astrRows()() As String, ByVal intNode As Integer, ByVal intOrder As Integer, ByVal blnSnap As Boolean, ByVal strDelay As String, ByVal strNumberName As String)
        Dim strRow() As String
        Dim intLast As Integer = UBound(astrRows)
        If intOrder < 0 And adblNodeZ(intNode) < 0 Then
            strRow = New String() {strPad(adblNodeX(intNode)), strPad(adblNodeY(intNode)), strPad(adblNodeZ(intNode))}
        ElseIf intOrder < 0 Then
            strRow = New String() {strPad(adblNodeX(intNode)), strPad(adblNodeY(intNode)), "20.00"}
        ElseIf blnSnap Then
            strRow = New String() {strPad(adblNodeX(intNode)), strPad(adblNodeY(intNode)), "120.00", strDelay, "2", strNumberName}
        Else
            strRow = New String() {strPad(CommanderGMO(intOrder).X), strPad(CommanderGMO(intOrder).Y), "120.00", strDelay, "2", strNumberName}
        End If
        If intLast >= 0 AndAlso astrRows(intLast)(0) = strRow(0) AndAlso astrRows(intLast)(1) = strRow(1) Then
            If intOrder < 0 Then Exit Sub
        Else
            intLast = intLast + 1
            ReDim Preserve astrRows(intLast)
        End If
        astrRows(intLast) = strRow
    End Sub

    ' The rows of a road text, each split into its fields.
    Private Function astrSplitRoad(ByVal strWP As String) As String()()
        Dim astrRows(-1)() As String
        Dim strLine As String
        For Each strLine In Split(strWP & "", vbLf)
            strLine = Trim(Replace(strLine, vbCr, ""))
            If strLine <> "" Then
                ReDim Preserve astrRows(astrRows.Length)
                astrRows(UBound(astrRows)) = Split(Replace(strLine, "  ", " "), " ")
            End If
        Next
        Return astrRows
    End Function

    ' Writes rows as road text: a segment start (6 fields) gets npoints up to the next segment
    ' start or the last row; the last row is bare.
    Private Function strJoinRoad(ByVal astrRows()() As String) As String
        Dim i As Integer, j As Integer
        strJoinRoad = ""
        For i = 0 To UBound(astrRows)
            strJoinRoad = strJoinRoad & "  " & astrRows(i)(0) & " " & astrRows(i)(1) & " " & astrRows(i)(2)
            If i < UBound(astrRows) And astrRows(i).Length >= 6 Then
                j = i + 1
                Do While j < UBound(astrRows) AndAlso astrRows(j).Length < 6
                    j = j + 1
                Loop
                strJoinRoad = strJoinRoad & " " & astrRows(i)(3) & " " & (j - i + 1) & " " & astrRows(i)(5)
            End If
            strJoinRoad = strJoinRoad & vbCrLf
        Next i
    End Function

End Module
