' Reads the chief-unit part of the mission file through srMissionMA in two passes and imports it.
' The first pass turns each unit line into an SE_Unit in hashUnit and seeds the transporter, ship
' speed profile and combined-unit tables. The second pass reads each group's road section, takes
' the start position and facing from its waypoints, and builds waypoint INSERT rows. Those rows
' are then run either as one multi-row INSERT IGNORE per table or as one statement per row. The
' sngAngle table links the two passes, so the unit pass must finish before any road section is
' read.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modMissionAnalyzer
	'=======================================================================
	'  This module contains the code to analyze the mission and template
    'data available and to import the data into the database.  The data is
    'validated and modified as necessary for the user to be able to
    'subsequently generate a combat simulation test case in the target
    'combat environment.
	'=======================================================================

    Private Sub subProcessChiefs(ByVal item As Integer, ByRef strLine As String, ByRef isValid As Boolean)
        '------------------------------------------------------------
        ' This subroutine processes chief unit data.  Such data is written
        ' to the mission database on the client.
        '
        ' Revision history
        ' Originated: 1/2/00
        '------------------------------------------------------------
        Dim dblX As Double
        Dim dblY As Double
        Dim dblTerrain As Double
        Dim dblWayF As Double
        Dim dblWayX As Double
        Dim dblWayY As Double
        ' Maps each group name as written in the mission file to the proper name from
        ' strMakeProperName. The route pass can only find a unit in hashUnit through this map.
        Dim sngAngle As New Hashtable
        Dim intClusterSize As Integer
        Dim intFuelCapacity As Integer
        Dim intWayCount As Integer
        Dim intWayNodeCount As Integer
        Dim intWayNode As Integer
        Dim intDelay As Integer
        Dim rc As ADODB.Recordset
        Dim rcUpdate As ADODB.Recordset
        Dim strWayPointLine As String
        Dim strTempLines() As String
        Dim strGroupNameOurs As String
        Dim strObjGroupName As String
        Dim strGroupName As String
        Dim strUnitClause As String
        Dim strUnitHeader As String
        Dim strWaypointHeader As String
        Dim strCommands() As String
        Dim strWaypointClause As String
        Dim CombinedUnit As SE_CombinedUnit
        Dim ShipSpeed As SE_MaxSpeedProfile
        Dim Transporter As SE_Transporter
        Dim Unit As SE_Unit
        Dim Ship As SE_Unit
        Unit = New SE_Unit
        Ship = New SE_Unit
        Transporter = New SE_Transporter
        CombinedUnit = New SE_CombinedUnit
        rcUpdate = New Recordset
        rc = New Recordset

        Try
            ' Stays False until the final step, so every early Return or Exit Sub and any caught
            ' exception reports failure to the caller.
            isValid = False

            ' Ship rows use this header, which has the extra Way_Speed column; all other units use
            ' strUnitHeader. Both strings are also reused later to split a multi-row insert into
            ' single statements.
            strWaypointHeader = "INSERT INTO Waypoints " & "(Mission_Name,Unit_Group,Way_Nbr,Way_Y_Axis,Way_X_Axis,Way_Speed,Terrain,Delay) " & "VALUES "
            strUnitHeader = "INSERT INTO Waypoints " & "(Mission_Name,Unit_Group,Way_Nbr,Way_Y_Axis,Way_X_Axis,Terrain,Delay) " & "VALUES "

            strWaypointClause = strWaypointHeader
            strUnitClause = strUnitHeader

            ' With no [CHIEFS] section, this stops at [NSTATIONARY], [ROCKET] or [BUILDINGS], and
            ' both loops below then end at once.
            Do Until InStr(UCase(strLine), "[CHIEFS]") > 0 Or InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0
                strLine = srMissionMA.ReadLine
            Loop
            ' The header line itself is skipped so the unit loop starts on the first data line;
            ' otherwise strLine is left on the stopping section tag.
            If InStr(UCase(strLine), "[CHIEFS]") > 0 Then
                strLine = srMissionMA.ReadLine
            End If

            intClusterSize = 0
            ' Any line beginning with "[" ends the unit list, normally the first road section
            ' header.
            Do Until InStr(strLine, "[") = 1 Or InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0
                Call subSetUnitDefault(Unit)
                strTempLines = Split(Trim(strLine), " ")

                ' Fields are space-separated: field 0 is the group name, field 1 the dotted type
                ' path, field 2 the alignment code and field 4 the crew skill.
                Unit.Nationality = strNationality(Trim(strTempLines(2)))

                ' Keeps the text after the last "."; when there is no dot, InStrRev returns 0 and
                ' the whole field is kept.
                strGroupNameOurs = Trim(Mid(strTempLines(1), InStrRev(strTempLines(1), ".") + 1))
                Call subParseArmour(strGroupNameOurs, Unit.Object_Type, Unit.Quantity)
                Unit.Object_Class = basMissionBuilder.getObjectClass(item, Unit.Object_Type)
                ' An unresolvable type on a campaign that is not yet initialized flushes the
                ' database and aborts the whole import.
                If Unit.Object_Class = "" And modCfg.User(item).IsCampaignInitialized = False Then
                    isValid = False
                    Call subFlushDB(item)
                    Exit Sub
                End If

                ' Ship classes start with "S"; all skill slots take the mission file's value
                ' instead of the template's.
                If Left(Unit.Object_Class, 1) = "S" And modCfg.User(item).IsCampaignInitialized = False Then
                    ' 02-02-12 the template authority gave the wrong ship skill levels in previous versions of FENDALIA, so we need to use the ME crew skill from the mission file.
                    Unit.Skill = Trim(strTempLines(4))
                    Unit.Skill0 = Trim(strTempLines(4))
                    Unit.Skill1 = Trim(strTempLines(4))
                    Unit.Skill2 = Trim(strTempLines(4))
                    Unit.Skill3 = Trim(strTempLines(4))
                End If
                ' This check aborts without flushing the database, so rows written earlier stay in
                ' place.
                If Unit.Nationality = "n" And Unit.Object_Class <> "INF" And Unit.Object_Class <> vbNullString Then
                    Call basMess.MessageBox("Campaign Template format error in file '" & basFiles.StrMissionName & "'. Combat objects must be listed with Allied (1) or Axis (2) alignment codes in the template file. '" & Trim(strTempLines(0)) & "' has invalid alignment code '" & Trim(strTempLines(2)) & "'." & vbNewLine & "Please flush the database, correct your template and try again.", 16)
                    Return
                End If
                strGroupName = Trim(strTempLines(0))
                strObjGroupName = strMakeProperName(item, strGroupName, Unit.Object_Class, Unit.Nationality)
                If strObjGroupName = "invalid" Then Return
                ' Only group names already keyed in hashTransporter are updated; the entry is
                ' replaced by a fresh default transporter carrying the proper name.
                If hashTransporter.ContainsKey(strGroupName) Then
                    Call subSetTransporterDefault(Transporter)
                    Transporter.Name = strObjGroupName
                    hashTransporter.Item(strGroupName) = Transporter
                End If
                sngAngle(strGroupName) = strObjGroupName
                Unit.Object_Group_Name = strObjGroupName
                Unit.Unit_Name = Affiliation(item, strObjGroupName, Unit.Object_Class, Unit.Nationality)

                If UCase(Left(Unit.Object_Class, 1)) = "S" Or UCase(Left(Unit.Object_Class, 1)) = "R" Then
                    ' Ship and "R" classes drop two trailing characters to form the parent and
                    ' other classes drop three; for example, a 10-character proper name gives an
                    ' 8- or 7-character parent.
                    Unit.Parent = Left(strObjGroupName, Len(strObjGroupName) - 2)
                Else
                    Unit.Parent = Left(strObjGroupName, Len(strObjGroupName) - 3)
                End If

                ' Only the first occurrence of a group creates a speed profile. The speed is the
                ' unit's Speed divided by 3600, scaled by the damage factor and formatted with up
                ' to five decimals; for example, factor 1 and speed 36 give ".01". Groups not yet
                ' in hashUnit get "50.0".
                If Not hashShipSpeedProfile.ContainsKey(strObjGroupName) Then
                    ShipSpeed.Name = strObjGroupName
                    ShipSpeed.TypeCode = Unit.Object_Class
                    ShipSpeed.strElapsedTime = "0"
                    If hashUnit.ContainsKey(strObjGroupName) Then
                        Ship = hashUnit.Item(strObjGroupName)
                        ShipSpeed.strMaxSpeed = Format(dblShipSpeedFactor(Ship.ShipDamage) * Ship.Speed / 3600, "###.#####")
                    Else
                        ShipSpeed.strMaxSpeed = "50.0"
                    End If
                    ShipSpeed.strX = "0"
                    ShipSpeed.strY = "0"
                    hashShipSpeedProfile.Item(strObjGroupName) = ShipSpeed
                End If

                ' Full-strength loading applies only before the campaign is initialized, and it
                ' overrides the quantity parsed from the type field.
                If modCfg.User(item).IsCampaignInitialized = False And modCS.CS_Load_At_Full_Strength = 1 Then
                    Unit.Quantity = intMaximumStrength(item, Unit.Object_Type)
                End If
                Call subGetFuelCapacity(item, strGroupNameOurs, intFuelCapacity)

                Unit.Fuel_Capacity = intFuelCapacity

                If modCfg.User(item).IsCampaignInitialized = False And modCS.CS_Track_Fuel_Consumption = 1 Then
                    ' Fuel is a percentage of capacity; for example, an 80 percent initial load on
                    ' capacity 500 gives 400. Codes other than "r" and "g" leave Fuel as set by
                    ' subSetUnitDefault.
                    Select Case Unit.Nationality
                        Case "r"
                            Unit.Fuel = modCS.CS_Initial_Allied_Unit_Fuel_Load * intFuelCapacity / 100
                        Case "g"
                            Unit.Fuel = modCS.CS_Initial_Axis_Unit_Fuel_Load * intFuelCapacity / 100
                    End Select

                    Call subSetMorale(Unit)
                    Call subSetRecon(Unit)
                ElseIf modCfg.User(item).IsCampaignInitialized = False And modCS.CS_Track_Fuel_Consumption = 0 Then
                    Unit.Fuel = intFuelCapacity
                    Call subSetMorale(Unit)
                    Call subSetRecon(Unit)
                End If

                ' The first unit stored under a proper name is kept; later lines with the same
                ' name do not replace it.
                If Not hashUnit.ContainsKey(strObjGroupName) Then
                    hashUnit.Item(strObjGroupName) = Unit
                End If
                ' Each combined group is created once, at its maximum strength.
                If isCombinedUnit(Unit.Object_Group_Name) And Not hashCombinedUnit.ContainsKey(Unit.Object_Group_Name) Then
                    Call setCombinedUnitDefault(CombinedUnit)
                    Call loadNewCombinedUnit(CombinedUnit, Unit.Object_Type)
                    CombinedUnit.Group = Unit.Object_Group_Name
                    CombinedUnit.Nation = Unit.Nationality
                    CombinedUnit.CurrentStrength = CombinedUnit.MaxStrength
                    hashCombinedUnit.Item(Unit.Object_Group_Name) = CombinedUnit
                End If
                strLine = srMissionMA.ReadLine
                intClusterSize = intClusterSize + 1
                ' True only when the count is a multiple of 20 (for example, 40 gives 20 * 2 =
                ' 40), so the main form repaints every 20 lines.
                If 20 * Math.Floor(intClusterSize / 20) = intClusterSize Then
                    frmMain.Refresh()
                End If
            Loop
            Call basMess.ProgressBarLabel("Processing active ground/sea units ... mobile routes")
            Call basMess.ProgressBarPerformStep()

            intWayCount = 0
            intWayNodeCount = 0
            intClusterSize = 0
            'The outer loop processes unique groups
            Do Until InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0
                ' A header such as "[Name_Road]" becomes "Name", which must match a group name
                ' stored in sngAngle during the unit pass.
                strObjGroupName = Trim(Replace(Replace(strLine, "[", ""), "_Road]", ""))

                ' A road section whose group was not read in the unit pass stops the import with
                ' isValid still False.
                If Not hashUnit.ContainsKey(sngAngle.Item(strObjGroupName)) Then
                    Call basMess.MessageBox("modMissionAnalyzer.subProcessChiefs: cannot reference hashkey for " & strObjGroupName, vbInformation)
                    Return
                End If

                Unit = hashUnit.Item(sngAngle.Item(strObjGroupName))
                strLine = srMissionMA.ReadLine
                intWayNode = 0
                'The inner loop processes each way point for a group
                Do Until InStr(strLine, "[") > 0
                    strTempLines = Nothing
                    strTempLines = Split(Trim(strLine), " ")
                    ' The first waypoint becomes the unit's position, except for groups named in
                    ' strRollingStopTrains, which keep their stored position.
                    If intWayNode = 0 And InStr(strRollingStopTrains, Unit.Object_Group_Name) < 1 Then
                        Unit.X = strTempLines(0)
                        Unit.Y = strTempLines(1)

                    End If

                    ' Atan2 takes the offset from the start position to the second waypoint; for
                    ' example, dx 0 and dy 1 give pi/2 before dblConvertAtan2Angle converts it.
                    If intWayNode = 1 And Left(Unit.Object_Class, 1) = "R" And modCfg.User(item).IsCampaignInitialized = False Then
                        'Set the unit's angle so that it faces the direction of its first move
                        dblX = CDbl(strTempLines(0)) - Unit.X
                        dblY = CDbl(strTempLines(1)) - Unit.Y
                        Unit.Z = dblConvertAtan2Angle(Math.Atan2(dblY, dblX))

                    End If

                    dblWayX = strTempLines(0)
                    dblWayY = strTempLines(1)
                    dblWayF = strTempLines(2)

                    ' For ships the last field is used when there are more than three fields;
                    ' otherwise dblTerrain keeps the value from the previous line.
                    If Left(Unit.Object_Class, 1) = "S" And strTempLines.Length > 3 Then
                        dblTerrain = strTempLines(strTempLines.Length - 1)
                    End If
                    If strTempLines.Length > 3 Then intDelay = strTempLines(3) Else intDelay = 0

                    If InStr(strRollingStopTrains, Unit.Object_Group_Name) >= 1 Then
                        ' Rolling-stop trains get no waypoint rows (their rows were deleted).
                    ElseIf Left(Unit.Object_Class, 1) = "S" And InStr(strWayPointLine, sngAngle.Item(strObjGroupName)) <= 0 Then
                        strWaypointClause = strWaypointClause & "(" & "'" & Replace(basFiles.StrMissionName, "'", "''") & "'" & "," & "'" & Replace(Unit.Object_Group_Name, "'", "''") & "'" & "," & intWayNode & "," & dblWayY & "," & dblWayX & "," & dblTerrain & "," & dblWayF & "," & intDelay & ")" & ","
                        intWayCount = intWayCount + 1
                    ElseIf InStr(strWayPointLine, sngAngle.Item(strObjGroupName)) <= 0 Then
                        strUnitClause = strUnitClause & "(" & "'" & Replace(basFiles.StrMissionName, "'", "''") & "'" & "," & "'" & Replace(Unit.Object_Group_Name, "'", "''") & "'" & "," & intWayNode & "," & dblWayY & "," & dblWayX & "," & dblWayF & "," & intDelay & ")" & ","
                        intWayNodeCount = intWayNodeCount + 1
                    End If
                    intWayNode = intWayNode + 1
                    System.Windows.Forms.Application.DoEvents()
                    strLine = srMissionMA.ReadLine
                Loop

                ' Ship skill is set only after the whole route has been read, and only for a new
                ' campaign.
                If Left(Unit.Object_Class, 1) = "S" And modCfg.User(item).IsCampaignInitialized = False Then
                    Call subSetSkill(Unit)
                End If

                ' Writes back the unit with the position and facing taken from its route.
                hashUnit.Item(sngAngle.Item(strObjGroupName)) = Unit
                System.Windows.Forms.Application.DoEvents()
                ' Records the group with a "|" separator so that later road sections for it are
                ' skipped.
                If InStr(strWayPointLine, sngAngle.Item(strObjGroupName)) <= 0 Then
                    strWayPointLine = strWayPointLine & ("|" & sngAngle.Item(strObjGroupName))
                End If
                intClusterSize = intClusterSize + 1
                If 20 * Math.Floor(intClusterSize / 20) = intClusterSize Then
                    frmMain.Refresh()
                End If
            Loop
            ' Both clauses lose their trailing comma. A clause with no rows is never executed, so
            ' trimming its header does no harm.
            If intWayCount + intWayNodeCount > 0 Then
                strUnitClause = Left(strUnitClause, Len(strUnitClause) - 1)
                strWaypointClause = Left(strWaypointClause, Len(strWaypointClause) - 1)

                If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
                    ' INSERT IGNORE makes MySQL skip rows that would duplicate an existing key
                    ' instead of failing the whole batch.
                    If intWayCount > 0 Then Call ExecuteDBCommand(item, Replace(strWaypointClause, "INSERT INTO", "INSERT IGNORE INTO"), False)
                    If intWayNodeCount > 0 Then Call ExecuteDBCommand(item, Replace(strUnitClause, "INSERT INTO", "INSERT IGNORE INTO"), False)
                Else
                    ' Each "),(" becomes a statement end, a "|" separator and a new header. For
                    ' example, "VALUES (a),(b)" becomes "VALUES (a);|INSERT INTO ... VALUES (b)",
                    ' and the split on "|" then gives one INSERT per row.
                    strUnitClause = Replace(strUnitClause, "),(", ");|" & strUnitHeader & "(")
                    strWaypointClause = Replace(strWaypointClause, "),(", ");|" & strWaypointHeader & "(")
                    If intWayCount > 0 Then
                        strCommands = Split(strWaypointClause, "|")
                        Dim index2 As Integer
                        For index2 = strCommands.GetLowerBound(0) To strCommands.GetUpperBound(0)
                            Call ExecuteDBCommand(item, strCommands(index2), False)
                        Next index2
                    End If
                    If intWayNodeCount > 0 Then
                        strCommands = Split(strUnitClause, "|")
                        Dim index3 As Integer
                        For index3 = strCommands.GetLowerBound(0) To strCommands.GetUpperBound(0)
                            Call ExecuteDBCommand(item, strCommands(index3), False)
                        Next index3
                    End If
                End If
            End If

            isValid = True

        Catch ex As Exception
            ' The error is only reported here; isValid stays False, and any statements already
            ' executed are not undone.
            basMess.MessageBox("modMissionAnalyzer.subProcessChiefs: " & CStr(Err.Number) & " " & Err.Description, vbCritical)
        End Try
    End Sub

End Module
