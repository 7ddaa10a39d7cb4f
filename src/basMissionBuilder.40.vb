' Applies campaign updates after a mission: charisma-driven pilot skill upgrades, removal of
' destroyed task-force members, moving surviving subordinates to keep their offset from their
' leader, caching rocket and ship-damage rows in shared hash tables, and reading the map sector's
' dominant nations. The routines share module-level state such as strLastMissionName,
' strThisMissionMap, dtLastMissionStart, CS_Mission_Length and the hash tables. The three
' task-force routines all rebuild the same Task_Forces key, DT2SN of the last start plus the
' mission length in hours. Each routine builds SQL text by concatenation and runs it through
' openDBRecordset or ExecuteDBCommand for the connection picked by item. Exceptions are shown in a
' message box, not rethrown.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder

    ' subroutine to determine if a Squadron Leader can improve the skill of ANY of his
    ' unit
    Public Sub subUpgradeSkillFromCharisma(ByVal item As Integer, ByVal strLastMission As String)

        ' Gets one fresh Rnd draw for each candidate unit, so every subordinate row gets its own
        ' independent roll.
        Dim SkillUpgradeProb As Double
        ' The three recordsets are reused across loop passes; each is closed before it is opened
        ' again with the next query.
        Dim SkillUpgradeRS1 As New ADODB.Recordset
        Dim SkillUpgradeRS2 As ADODB.Recordset
        Dim SkillUpgradeRS3 As ADODB.Recordset
        Dim SequenceRS As New ADODB.Recordset
        SkillUpgradeRS2 = New ADODB.Recordset
        SkillUpgradeRS3 = New ADODB.Recordset
        ' Up to three Campaign_Sequence values of the newest built or initialized missions, used
        ' below to test whether a leader's group took part recently.
        Dim strThisMissionSeq1 As String
        Dim strThisMissionSeq2 As String
        Dim strThisMissionSeq3 As String
        Dim strPlayerNation As String
        Dim strInput1 As String
        Dim i As Integer
        Dim strSubordinateGroupName As String
        Dim strSubordinateUnitName As String
        Dim strPlayerUnitName As String
        Dim TempSQL As String
        Dim CurSkill As Integer
        Dim NewSkill As Integer
        Dim strPlayerX As String
        Dim strPlayerY As String

        Try
            ' Start with a new random number
            Randomize()

            ' need the three most recent campaign missions
            ' need the campaign sequence name (i.e. A1-1-2-3)

            TempSQL = "SELECT Sector_Status.Campaign_Sequence" & " FROM MissionData, Sector_Status" & " WHERE Sector_Status.Filename=MissionData.Mission_Name" & " AND (Sector_Status.Campaign_Status='Built' OR Sector_Status.Campaign_Status='Initialized')" & " ORDER BY Mis_Nbr DESC;"

            ' Descending Mis_Nbr puts the newest mission first, so the loop below fills
            ' strThisMissionSeq1 with the latest sequence.
            openDBRecordset(item, SequenceRS, TempSQL)

            i = 1
            ' Stops after three rows or at end of data; with fewer rows the later sequence
            ' variables are never assigned.
            While ((Not SequenceRS.EOF) And i <= 3)
                ' This would then be the most recent "built" mission
                If (i = 1) Then
                    strThisMissionSeq1 = SequenceRS.Fields("Campaign_Sequence").Value
                ElseIf (i = 2) Then
                    strThisMissionSeq2 = SequenceRS.Fields("Campaign_Sequence").Value
                ElseIf (i = 3) Then
                    strThisMissionSeq3 = SequenceRS.Fields("Campaign_Sequence").Value
                End If
                i += 1
                SequenceRS.MoveNext()
            End While

            SequenceRS.Close()

            ' consider the Squadron HQ units and any Squadron Member units
            ' in each unit's own squadron that are Piloted classes

            TempSQL = "SELECT * FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strEscapeSQLText(strLastMission) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity = 1 AND LEFT(Object_Specifications.Object_Class,1) = 'P' AND Object_Specifications.Morale_Influence = 1;"

            ' Leader candidates are single-object (Quantity = 1) piloted classes (class code
            ' starting with P) flagged Morale_Influence = 1 in the last mission.
            openDBRecordset(item, SkillUpgradeRS1, TempSQL)

            While Not SkillUpgradeRS1.EOF
                ' strPlayerNation actually holds the leader's Obj_Group_Name, and strInput1 its
                ' nationality; the coordinates stay as strings because they are spliced straight
                ' into the distance SQL.
                strPlayerNation = SkillUpgradeRS1.Fields("Obj_Group_Name").Value
                strPlayerUnitName = SkillUpgradeRS1.Fields("Unit_Name").Value
                strInput1 = SkillUpgradeRS1.Fields("Obj_Nationality").Value
                strPlayerX = SkillUpgradeRS1.Fields("Start_X_Axis").Value
                strPlayerY = SkillUpgradeRS1.Fields("Start_Y_Axis").Value

                ' was this unit group part of one of the recent missions?

                TempSQL = "SELECT * FROM GroupMissionData WHERE Obj_Group = '" & strEscapeSQLText(strPlayerNation) & "' AND (Mission_Nbr='" & strThisMissionSeq1 & "' OR Mission_Nbr='" & strThisMissionSeq2 & "' OR Mission_Nbr='" & strThisMissionSeq3 & "');"

                ' Any GroupMissionData row for this group under one of the three recent sequences
                ' lets the leader act; no row means the leader is skipped.
                openDBRecordset(item, SkillUpgradeRS2, TempSQL)

                If Not SkillUpgradeRS2.EOF Then

                    ' Both branches test squared distance against CS_Control_Radius squared times
                    ' 10000, only the power syntax differs; for a radius of 5 the bound is 250000,
                    ' so units closer than 500 coordinate units qualify.
                    If (User(item).DatabaseProvider = "mysql") Then

                        ' an adequate distance in this database implies
                        ' POWER(square_X - m.square_X,2) + POWER(square_Y - m.square_Y,2) <radius_control^2 * 10000

                        TempSQL = "SELECT * FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strEscapeSQLText(strLastMission) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity > 0 AND ObjMissionData.Obj_Nationality = '" & strEscapeSQLText(strInput1) & "' AND LEFT(Object_Specifications.Object_Class,1) = 'P' AND (POWER(Start_X_Axis - " & strPlayerX & ",2) + POWER(Start_Y_Axis - " & strPlayerY & ",2)) < " & ((CS_Control_Radius * CS_Control_Radius) * 10000.0) & ";"

                    ElseIf (User(item).DatabaseProvider = "msaccess") Then

                        ' an adequate distance in this database implies
                        ' ((square_X - m.square_X)^2 + (square_Y - m.square_Y)^2) <radius_control^2 * 10000

                        TempSQL = "SELECT * FROM ObjMissionData, Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strEscapeSQLText(strLastMission) & "' AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND ObjMissionData.Quantity > 0 AND ObjMissionData.Obj_Nationality = '" & strEscapeSQLText(strInput1) & "' AND LEFT(Object_Specifications.Object_Class,1) = 'P' AND ((Start_X_Axis - " & strPlayerX & ")^2 + (Start_Y_Axis - " & strPlayerY & ")^2) < " & ((CS_Control_Radius * CS_Control_Radius) * 10000.0) & ";"

                    End If

                    ' The leader's own row also meets these filters when the radius is nonzero
                    ' (same nationality, class P, distance 0), so it can roll for itself.
                    openDBRecordset(item, SkillUpgradeRS3, TempSQL)

                    While Not SkillUpgradeRS3.EOF
                        SkillUpgradeProb = Rnd() ' [0, 1.0]
                        ' compare the probability of a Squadron Leader upgrading the skill rank of a Pilot in his unit

                        strSubordinateGroupName = SkillUpgradeRS3.Fields("Obj_Group_Name").Value
                        strSubordinateUnitName = SkillUpgradeRS3.Fields("Unit_Name").Value
                        CurSkill = SkillUpgradeRS3.Fields("Skill").Value
                        ' NewSkill starts equal to CurSkill, so no update happens unless one of
                        ' the branches below raises it.
                        NewSkill = CurSkill

                        ' At most one step per roll: 0 to 1, 1 to 2 or 2 to 3, each with its own
                        ' threshold; skill 3 or any other value never changes. If
                        ' SKILLUPGRADE_AVERAGE were 0.3, a skill-1 pilot rolling 0.2 becomes 2
                        ' while a roll of 0.4 leaves it at 1.
                        If CurSkill = 0 And SkillUpgradeProb < SKILLUPGRADE_ROOKIE Then
                            NewSkill = 1
                        ElseIf CurSkill = 1 And SkillUpgradeProb < SKILLUPGRADE_AVERAGE Then
                            NewSkill = 2
                        ElseIf CurSkill = 2 And SkillUpgradeProb < SKILLUPGRADE_VETERAN Then
                            NewSkill = 3
                        End If

                        ' Because each later leader reopens SkillUpgradeRS3 after this update, a
                        ' unit in range of two leaders can rise two steps in one run.
                        If NewSkill > CurSkill Then
                            ' update the ObjMissDataRS skill to the result
                            TempSQL = "UPDATE ObjMissionData SET Skill=" & CStr(NewSkill) & ", Skill0=" & CStr(NewSkill) & ", Skill1=" & CStr(NewSkill) & ", Skill2=" & CStr(NewSkill) & ", Skill3=" & CStr(NewSkill) & " WHERE Mission_Name = '" & strEscapeSQLText(strLastMission) & "' AND Obj_Group_Name='" & strEscapeSQLText(strSubordinateGroupName) & "' AND Obj_Nationality = '" & strEscapeSQLText(strInput1) & "';"

                            ' Writes the same value to Skill and Skill0 to Skill3 for every row of
                            ' that group and nationality in the last mission.
                            ExecuteDBCommand(item, TempSQL, True)

                            ' Logs the change, with the leader's group and unit names stored as
                            ' the Charisma columns.
                            TempSQL = "INSERT INTO Skill_Upgrades(Mission_Name,Upgrade_Unit,Upgrade_Unit_Full,Nationality,Prior_Skill,New_Skill,Charisma_Unit,Charisma_Unit_Full) VALUES ('" & strEscapeSQLText(strLastMission) & "','" & strEscapeSQLText(strSubordinateGroupName) & "','" & strEscapeSQLText(strSubordinateUnitName) & "','" & strEscapeSQLText(strInput1) & "'," & CurSkill & "," & NewSkill & ",'" & strEscapeSQLText(strPlayerNation) & "','" & strEscapeSQLText(strPlayerUnitName) & "');"

                            ExecuteDBCommand(item, TempSQL, True)

                        End If

                        SkillUpgradeRS3.MoveNext()
                    End While

                    SkillUpgradeRS3.Close()

                End If

                ' Closed on every pass, whether or not the recent-mission check matched, so the
                ' next leader can reopen it.
                SkillUpgradeRS2.Close()

                SkillUpgradeRS1.MoveNext()

            End While

            SkillUpgradeRS1.Close()

        Catch ex As Exception
            ' Reports the failure through the legacy Err object; any recordset still open at the
            ' time of the error stays open.
            basMess.MessageBox("basMissionBuilder.subUpgradeSkillFromCharisma: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Walks every task-force row for the current map and Task_Forces key, and removes members
    ''' whose group ended the last mission with zero quantity.
    ''' </summary>
    Public Sub subUpdateTaskForces(ByVal item As Integer)
        Dim oTaskForceRS As New ADODB.Recordset
        Dim strSavedTask As String
        Dim strTaskForce As String
        Dim strThisMissionSeq As String
        Dim TempSQL As String
        Dim UnitName As String
        Dim Nation As String
        Dim strRank As String

        Try
            ' Given the date-time of the last mission start time,
            ' the mission length interval is added to produce
            ' the key time stamp for the Task_Force database table

            strThisMissionSeq = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))

            ' Given the time stamp of the current operation,
            ' recover all task forces.

            TempSQL = "SELECT * FROM Task_Forces WHERE Mission_Sequence = '" & strThisMissionSeq & "' AND Map = '" & strEscapeSQLText(strThisMissionMap) & "' ORDER BY Task_Force_Name, Nationality, Task_Force_Rank;"

            openDBRecordset(item, oTaskForceRS, TempSQL)

            ' save the Task Force Name in strSavedTask as a way to track the recordset records

            strSavedTask = "|"

            ' strSavedTask holds each wiped task force as name^nation between bars, for example
            ' "|Alpha^Germany|", so later rows of that force are skipped.
            While Not oTaskForceRS.EOF
                strTaskForce = oTaskForceRS.Fields("Task_Force_Name").Value
                Nation = oTaskForceRS.Fields("Nationality").Value

                ' The bars around the searched text keep one force name from matching inside a
                ' longer one.
                If InStr(strSavedTask, "|" & strTaskForce & "^" & Nation & "|") <= 0 Then
                    UnitName = oTaskForceRS.Fields("Unit_Group_Name").Value
                    strRank = oTaskForceRS.Fields("Task_Force_Rank").Value
                    ' Destroyed means Quantity = 0 in ObjMissionData for the last mission;
                    ' surviving groups are left in place.
                    If isGroupDestroyed(item, UnitName) Then
                        subRemoveTaskForceMember(item, strTaskForce, Nation, UnitName, strRank)
                        ' Only a leader marks the force as done: its removal deletes every row of
                        ' the force, and the sort on Task_Force_Rank places "Leader" before
                        ' "Subordinate", so the subordinate rows still in the open recordset are
                        ' then skipped.
                        If strRank = "Leader" Then
                            strSavedTask = strSavedTask & strTaskForce & "^" & Nation & "|"
                        End If
                    End If
                End If

                oTaskForceRS.MoveNext()
            End While

            oTaskForceRS.Close()

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subUpdateTaskForces: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the group's row in the last mission has Quantity 0; a missing row
    ''' shows a warning and returns False.
    ''' </summary>
    Public Function isGroupDestroyed(ByVal item As Integer, ByVal strUnitGroup As String) As Boolean
        Dim Quant As Integer
        Dim oObjMissDataRS As New ADODB.Recordset
        Dim TempSQL As String

        Try
            ' Set first so that a missing row or an exception also yields False.
            isGroupDestroyed = False

            TempSQL = "SELECT Quantity FROM ObjMissionData WHERE Mission_Name = '" & strEscapeSQLText(strLastMissionName) & "' AND Obj_Group_Name = '" & strEscapeSQLText(strUnitGroup) & "';"

            openDBRecordset(item, oObjMissDataRS, TempSQL)

            If Not oObjMissDataRS.EOF Then
                ' Only the first matching row is read if the group appears more than once.
                Quant = oObjMissDataRS.Fields("Quantity").Value
                If Quant = 0 Then
                    isGroupDestroyed = True
                End If
            Else
                basMess.MessageBox("basMissionBuilder.isGroupDestroyed: Unit " & strUnitGroup & " is not present in ObjMissionData!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            End If

            oObjMissDataRS.Close()

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.isGroupDestroyed: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Function

    ''' <summary>
    ''' Deletes Task_Forces rows for the current map and key: the whole force when the rank is
    ''' Leader, one member when it is Subordinate, and nothing for any other rank text.
    ''' </summary>
    Public Sub subRemoveTaskForceMember(ByVal item As Integer, ByVal strTFName As String, ByVal strTFNation As String, ByVal strTFMember As String, ByVal strTFRank As String)
        Dim strThisMissionSeq As String
        Dim TempSQL As String

        Try
            ' Must match the key used by subUpdateTaskForces, or the delete finds no rows.
            strThisMissionSeq = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))

            ' what role within the task force did this unit play?
            Select Case strTFRank
                ' Filters on force name, nationality, sequence and map only, so every member row
                ' of the force, the leader included, is removed.
                Case "Leader"
                    ' kill the entire task force
                    TempSQL = "DELETE " & modDB.strSQLglob(item) & " FROM Task_Forces WHERE Task_Force_Name = '" & strEscapeSQLText(strTFName) & "' AND Mission_Sequence = '" & strThisMissionSeq & "' AND Nationality = '" & strEscapeSQLText(strTFNation) & "' AND Map = '" & strEscapeSQLText(strThisMissionMap) & "';"
                    ExecuteDBCommand(item, TempSQL, True)
                ' Adds Unit_Group_Name to the filter so only this member's row goes.
                Case "Subordinate"
                    ' kill this member of the TF
                    TempSQL = "DELETE " & modDB.strSQLglob(item) & " FROM Task_Forces WHERE Task_Force_Name = '" & strEscapeSQLText(strTFName) & "' AND Mission_Sequence = '" & strThisMissionSeq & "' AND Nationality = '" & strEscapeSQLText(strTFNation) & "' AND Unit_Group_Name = '" & strEscapeSQLText(strTFMember) & "' AND Map = '" & strEscapeSQLText(strThisMissionMap) & "';"
                    ExecuteDBCommand(item, TempSQL, True)
            End Select

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subRemoveTaskForceMember: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Moves surviving subordinates so they keep the offset from their leader stored in
    ''' hashTaskForceMember, following the leader's position in the last mission.
    ''' </summary>
    Public Sub subAdjustTaskForceDispersal(ByVal item As Integer)
        Dim lngLeaderQuant As Integer
        Dim oAdjDispRS As New ADODB.Recordset
        Dim TFNationLeader As String
        Dim TFNationSubordinate As String
        Dim Key As String
        Dim TFRank As String
        Dim TFLeaderX As String
        Dim TFLeaderY As String
        Dim TFLeaderOri As String
        Dim lngSubordinateQuant As Integer
        Dim TFNewSubordinateX As String
        Dim TFNewSubordinateY As String
        Dim TFSubordinateOri As String
        Dim TempSQL As String
        Dim strNextMissionSeq As String
        Dim SubordinateUnitName As String
        Dim LeaderUnitName As String
        Dim pLeader As SE_TaskForceMember
        Dim pSubordinate As SE_TaskForceMember

        Try
            ' Gives both structures starting values so the comparison below can run before any
            ' leader or subordinate row has been seen.
            subSetTaskForceMemberDefault(pLeader)
            subSetTaskForceMemberDefault(pSubordinate)
            ' why would anyone bother with a subordinate element if the
            ' leader didn't survive to the next action?

            strNextMissionSeq = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))

            ' need to read in sequentially by task force in unit group sorted by stated task force rank
            ' sort by nation and subsorted by task force name

            TempSQL = "SELECT Task_Forces.Nationality, Task_Forces.Unit_Group_Name, Task_Forces.Task_Force_Rank, ObjMissionData.Start_X_Axis, ObjMissionData.Start_Y_Axis, ObjMissionData.Start_Orientation, ObjMissionData.Quantity FROM Task_Forces, ObjMissionData WHERE ObjMissionData.Mission_Name='" & strEscapeSQLText(strLastMissionName) & "' AND Task_Forces.Mission_Sequence = '" & strNextMissionSeq & "' AND Task_Forces.Map = '" & strEscapeSQLText(strThisMissionMap) & "' AND Task_Forces.Unit_Group_Name=ObjMissionData.Obj_Group_Name ORDER BY Task_Forces.Nationality, Task_Forces.Task_Force_Name, Task_Forces.Task_Force_Rank;"

            ' The Task_Forces key here is the last start plus the mission length, the same key
            ' subUpdateTaskForces uses. Rows stored under any other time stamp are not read.
            openDBRecordset(item, oAdjDispRS, TempSQL)

            ' pLeader, pSubordinate, the coordinates and the quantities carry over from earlier
            ' rows, because the sort groups rows by nationality, then force name, then rank.
            While Not oAdjDispRS.EOF
                SubordinateUnitName = oAdjDispRS.Fields("Unit_Group_Name").Value
                TFRank = oAdjDispRS.Fields("Task_Force_Rank").Value
                ' Despite its name, LeaderUnitName holds the row's Nationality.
                LeaderUnitName = oAdjDispRS.Fields("Nationality").Value

                ' Key is group^nation, for example "Bravo^Germany", which must match how
                ' hashTaskForceMember was filled; rows without an entry change no state.
                Key = SubordinateUnitName & "^" & LeaderUnitName

                ' "Leader" sorts before "Subordinate", so the leader's position is normally
                ' captured before its subordinates are read.
                If hashTaskForceMember.ContainsKey(Key) And TFRank = "Leader" Then
                    pLeader = hashTaskForceMember(Key)
                    TFLeaderX = oAdjDispRS.Fields("Start_X_Axis").Value
                    TFLeaderY = oAdjDispRS.Fields("Start_Y_Axis").Value
                    TFLeaderOri = oAdjDispRS.Fields("Start_Orientation").Value
                    ' need the nationality of the leader to retrieve a subordinate element
                    TFNationLeader = LeaderUnitName
                    lngLeaderQuant = oAdjDispRS.Fields("Quantity").Value
                    ' initial leader location
                    TFNewSubordinateX = TFLeaderX
                    TFNewSubordinateY = TFLeaderY
                ElseIf hashTaskForceMember.ContainsKey(Key) And TFRank = "Subordinate" Then
                    pSubordinate = hashTaskForceMember(Key)
                    ' update for each subordinate element
                    TFNewSubordinateX = oAdjDispRS.Fields("Start_X_Axis").Value
                    TFNewSubordinateY = oAdjDispRS.Fields("Start_Y_Axis").Value
                    TFSubordinateOri = oAdjDispRS.Fields("Start_Orientation").Value
                    TFNationSubordinate = LeaderUnitName
                    lngSubordinateQuant = oAdjDispRS.Fields("Quantity").Value
                End If

                ' Moves only when both stored members belong to the same task force, both groups
                ' survived, nations match and the subordinate sits more than 1.0 from its stored
                ' position. Example: leader stored at (1000,2000), subordinate at (1100,2050),
                ' leader now at (3000,4000): the subordinate goes to (3100,4050).
                If pSubordinate.TaskForce = pLeader.TaskForce And lngSubordinateQuant > 0 And lngLeaderQuant > 0 And TFNationSubordinate = TFNationLeader And dblGetDistance(TFNewSubordinateX, TFNewSubordinateY, pSubordinate.X, pSubordinate.Y) > 1.0 Then
                    TFNewSubordinateX = strPad(CDbl(TFLeaderX) + pSubordinate.X - pLeader.X)
                    TFNewSubordinateY = strPad(CDbl(TFLeaderY) + pSubordinate.Y - pLeader.Y)
                    ' Also moves groups carried by the subordinate (Transporting_Group) that still
                    ' have Quantity > 0, and turns all of them to the leader's orientation.
                    TempSQL = "UPDATE ObjMissionData SET Start_X_Axis = '" & TFNewSubordinateX & "', Start_Y_Axis = '" & TFNewSubordinateY & "', Start_Orientation = '" & TFLeaderOri & "' WHERE Mission_Name = '" & strEscapeSQLText(strLastMissionName) & "' AND (Obj_Group_Name = '" & strEscapeSQLText(SubordinateUnitName) & "' OR (Transporting_Group = '" & strEscapeSQLText(SubordinateUnitName) & "' AND Quantity > 0))"
                    ExecuteDBCommand(item, TempSQL, True)
                End If

                ' move the recordset pointer
                oAdjDispRS.MoveNext()
            End While

            oAdjDispRS.Close()

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subAdjustTaskForceDispersal: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' One row of Rocket_Parameters held in memory, keyed by rocket object type in hashRocketPar.
    ''' </summary>
    Structure SE_Rocket
        Dim Rocket_Type As String
        Dim Min_Range As Double
        Dim Max_Range As Double
        Dim Load_Period As Integer ' in mission cycles
        Dim Uncertainty As Integer ' amount of fudge factor in target location
        Dim Capacity As Integer
    End Structure

    ''' <summary>
    ''' Fills hashRocketPar from every Rocket_Parameters row so later lookups avoid a query per
    ''' rocket.
    ''' </summary>
    Private Sub subLoadRocketParameters(ByVal item As Integer)
        Dim Rocket As SE_Rocket
        Dim RocketParRS As New ADODB.Recordset

        Try
            Dim TempSQL As String

            TempSQL = "SELECT * FROM Rocket_Parameters;"

            openDBRecordset(item, RocketParRS, TempSQL)

            Dim RocketType As String

            While Not RocketParRS.EOF
                ' store the data into a variable to conserve database queries
                RocketType = RocketParRS.Fields("Rocket_Object").Value
                ' The first row for a type wins; later duplicates and entries already present are
                ' left alone.
                If Not hashRocketPar.ContainsKey(RocketType) Then
                    Rocket.Rocket_Type = RocketType
                    Rocket.Min_Range = RocketParRS.Fields("Min_Range").Value
                    Rocket.Max_Range = RocketParRS.Fields("Max_Range").Value
                    Rocket.Load_Period = RocketParRS.Fields("Load_Period").Value
                    Rocket.Uncertainty = RocketParRS.Fields("Uncertainty").Value
                    Rocket.Capacity = RocketParRS.Fields("Capacity").Value
                    ' SE_Rocket is a structure, so the stored entry is a copy and reusing Rocket
                    ' on the next row does not change it.
                    hashRocketPar(RocketType) = Rocket
                End If
                RocketParRS.MoveNext()
            End While

            RocketParRS.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subLoadRocketParameters: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Damage figures for one ship unit from Ship_Damage_Status, keyed by unit in hashShipStatus.
    ''' </summary>
    Structure SE_Ship_Damage
        Dim Unit As String
        Dim Type As String
        Dim Total_Damage As Double
        Dim Hull1 As Double
        Dim Hull2 As Double
        Dim Hull3 As Double
        Dim Guns As Double
    End Structure

    ''' <summary>
    ''' Caches the last mission's Ship_Damage_Status rows in hashShipStatus, keeping the first row
    ''' seen for each Ship_Unit.
    ''' </summary>
    Private Sub subLoadShipDamageStatus(ByVal item As Integer)
        Dim Ship As SE_Ship_Damage
        Dim sUnit As String
        Dim ShipStatusRS As New ADODB.Recordset

        Try
            Dim TempSQL As String

            TempSQL = "SELECT * FROM Ship_Damage_Status WHERE Mission_Name='" & strEscapeSQLText(strLastMissionName) & "';"

            openDBRecordset(item, ShipStatusRS, TempSQL)

            While Not ShipStatusRS.EOF
                ' store the data into a variable to conserve database queries
                sUnit = ShipStatusRS.Fields("Ship_Unit").Value
                ' Skips units already cached, so the earliest row read for a unit is the one kept.
                If Not hashShipStatus.ContainsKey(sUnit) Then
                    Ship.Unit = sUnit
                    Ship.Type = ShipStatusRS.Fields("Ship_Type").Value
                    Ship.Total_Damage = ShipStatusRS.Fields("Total_Damage").Value
                    Ship.Hull1 = ShipStatusRS.Fields("Hull1").Value
                    Ship.Hull2 = ShipStatusRS.Fields("Hull2").Value
                    Ship.Hull3 = ShipStatusRS.Fields("Hull3").Value
                    Ship.Guns = ShipStatusRS.Fields("Guns").Value
                    ' Stores a copy of the structure, so the next row's assignments to Ship do not
                    ' alter this entry.
                    hashShipStatus(sUnit) = Ship
                End If
                ShipStatusRS.MoveNext()
            End While

            ShipStatusRS.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subLoadShipDamageStatus: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Sets strDominantAllied and strDominantAxis from the Sector_Dominance row for the current
    ''' map.
    ''' </summary>
    Private Sub subGatherDominants(ByVal item As Integer)
        Dim rs As New ADODB.Recordset
        Dim TempSQL As String

        Try
            ' which nation controls the sector colors of the map display?
            TempSQL = "SELECT * FROM Sector_Dominance WHERE Campaign_Sector = '" & strEscapeSQLText(strThisMissionMap) & "';"

            openDBRecordset(item, rs, TempSQL)

            ' With no row, a warning is shown and the globals fall back to the fixed pair below,
            ' so later code still has values; with several rows only the first is used.
            If rs.EOF Then
                ' there may be a glitch in the system
                basMess.MessageBox("basMissionBuilder.subGatherDominants: No record found in Sector_Dominance for sector " & strThisMissionMap, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                strDominantAllied = "Russia"
                strDominantAxis = "Germany"
            Else
                ' set up the globals that are referred to by the generator
                strDominantAllied = rs.Fields("Allied").Value
                strDominantAxis = rs.Fields("Axis").Value
            End If

            rs.Close()
        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subGatherDominants: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try
    End Sub

    ' doubles single quotes so that a text value can stand inside a quoted SQL literal
    Private Function strEscapeSQLText(ByVal strValue As String) As String
        ' Doubling quotes keeps a value inside its SQL literal, for example "Bravo's" becomes
        ' "Bravo''s".
        Return Replace(strValue, "'", "''")
    End Function

End Module
