' Turns single mission-log lines about ship or installation damage, ship speed reductions and
' combined-unit losses into updates of the module's shared hashtables and rows in the campaign
' database. Each handler splits the line with strLogFields, cuts any "(...)" suffix from object
' names, renames them through subGetProperName and resolves their group with getGroupName before
' touching hashUnit, hashShipEvents, hashInstallation, hashShipSpeedProfile or hashCombinedUnit.
' The item argument is only passed on to the database and naming helpers. The supporting functions
' scan hashUnit for a key and return one property of the matching unit, or a fixed fallback value
' when no key matches.
Partial Module modMissionAnalyzer

#Region "sub events"
    Private Sub subActionEventShip(ByVal item As Integer, ByVal strLine As String)
        Dim X As Double
        Dim Y As Double
        Dim dtEventTime As Date
        Dim bIsInstallation As Boolean
        Dim bSpecial As Boolean
        Dim strEvent As String
        Dim strProtagonist As String
        Dim strEventType As String
        Dim strObj1Group As String
        Dim strAntagonist As String
        Dim strAntagonistGroup As String
        Dim strEventRecord As String
        Dim strActionEventData As String
        Dim strSQL As String
        Dim strFields() As String
        Dim oInst As SE_Installation
        Dim oUnit As SE_Unit
        Dim objShipEvents As SE_Ship_Damage_Events

        strFields = strLogFields(strLine) 'remove all tabs and double spaces
        ' Field 0 carries the event clock time; only its HH:mm:ss part is written to the database
        ' at the end.
        dtEventTime = CDate(Trim(Replace(strFields(0), "\t", "")))

        strProtagonist = Trim(Replace(strFields(2), "\t", ""))
        ' Anything from the first "(" onward is dropped, so "Name(2)" becomes "Name" before the
        ' name and group lookups.
        If InStr(strProtagonist, "(") > 0 Then strProtagonist = Left(strProtagonist, InStr(strProtagonist, "(") - 1)
        subGetProperName(item, strProtagonist, bIsInstallation) 'change aircraft names from SPAD to something that works with the DB

        If strProtagonist = HOSTRUNWAY Then Exit Sub 'don't care if ship/base collides with runway

        strObj1Group = getGroupName(strProtagonist, bIsInstallation)
        bSpecial = False
        ' Field 3 is the event type; when the protagonist is a known unit, its lowercase form is
        ' used in the logged event text, for example "hit damaged by".
        strEventType = Trim(strFields(3))

        If hashUnit.ContainsKey(strProtagonist) Then
            oUnit = CType(hashUnit.Item(strProtagonist), SE_Unit)
            strEvent = LCase(strEventType) & " damaged by"
        ElseIf strObj1Group = "Infrastructure" Then
            bSpecial = True
            strEvent = "damaged by"
        Else
            ' In this case strEvent is never set and the method still goes on to parse the
            ' antagonist and insert the ActionData row.
            Call MessageBox("modMissionAnalyzer.subActionEventShip: trying to gather damage status for unknown ship.", vbOKOnly + vbCritical)
        End If

        ' Coordinates are always the last two fields whatever the line length, so X is the
        ' next-to-last field and Y the last.
        X = CDbl(strFields(UBound(strFields) - 1))
        Y = CDbl(strFields(UBound(strFields)))

        strAntagonist = Trim(Replace(strFields(7), "\t", ""))
        If InStr(strAntagonist, "(") > 0 Then strAntagonist = Left(strAntagonist, InStr(strAntagonist, "(") - 1)
        ' bIsInstallation is overwritten here, so from this point on it describes the antagonist
        ' rather than the protagonist.
        subGetProperName(item, strAntagonist, bIsInstallation) 'change aircraft names from SPAD to something that works with the DB

        strAntagonistGroup = getGroupName(strAntagonist, bIsInstallation)

        If hashShipEvents.ContainsKey(strProtagonist) Then
            objShipEvents = CType(hashShipEvents.Item(strProtagonist), SE_Ship_Damage_Events)
            strActionEventData = objShipEvents.ChunkEvents
            ' Builds one record of nine "|"-separated fields: time, ship, ship group, event type,
            ' the field 4 value, antagonist, antagonist group, X and Y. Each record ends with "^",
            ' so ChunkEvents holds every hit recorded so far for this ship.
            strEventRecord = Trim(strFields(0)) & "|"
            strEventRecord = strEventRecord & strProtagonist & "|"
            strEventRecord = strEventRecord & strObj1Group & "|"
            strEventRecord = strEventRecord & Trim(strFields(3)) & "|"
            strEventRecord = strEventRecord & Trim(strFields(4)) & "|"
            strEventRecord = strEventRecord & strAntagonist & "|"
            strEventRecord = strEventRecord & strAntagonistGroup & "|"
            strEventRecord = strEventRecord & CStr(X) & "|"
            strEventRecord = strEventRecord & CStr(Y)

            strActionEventData = strActionEventData & strEventRecord & "^"
            ' isSunk judges the accumulated data including the new record. When it reports the
            ' ship as sunk, the Last* fields keep the values from the previous hit, while the new
            ' record is still stored in ChunkEvents below.
            If Not isSunk(oUnit, strActionEventData) Then
                'it's not sunk yet, so we can keep the ship events
                With objShipEvents
                    .LastAntagonist = strAntagonist
                    .LastAntagonistGroup = strAntagonistGroup
                    ' Hit coordinates are stored as rounded integers; Math.Round rounds halves to
                    ' even, so 10.5 becomes 10 and 11.5 becomes 12.
                    .LastHitX = CInt(Math.Round(X))
                    .LastHitY = CInt(Math.Round(Y))
                End With
            End If
            objShipEvents.ChunkEvents = strActionEventData
            hashShipEvents.Item(strProtagonist) = objShipEvents

        ElseIf hashInstallation.ContainsKey(Replace(strProtagonist, "INF_", "")) Then
            oInst = CType(hashInstallation.Item(Replace(strProtagonist, "INF_", "")), SE_Installation)
            ' Once an installation is marked destroyed, further hits leave its damage and its
            ' last-hit data unchanged.
            If Not oInst.isDestroyed Then
                If SHIPDAMAGEMODEL = SHIPDAMAGEMODEL_CUMULATIVE Then
                    ' In the cumulative model field 4 already holds the total damage fraction, so
                    ' 0.35 sets Damage_New to 35. In the other model the fraction is added to the
                    ' existing value, so 20 plus 0.15 gives 35.
                    oInst.Damage_New = CInt(100 * CDbl(Trim(strFields(4))))
                Else
                    oInst.Damage_New = oInst.Damage_New + CInt(100 * CDbl(Trim(strFields(4))))
                End If
                oInst.Antagonist = strAntagonist
                oInst.AntagonistGroup = strAntagonistGroup
                oInst.X = CInt(Math.Round(X))
                oInst.Y = CInt(Math.Round(Y))
                oInst.Clock = Trim(strFields(0))
                oInst.isDestroyed = False
                hashInstallation.Item(Replace(strProtagonist, "INF_", "")) = oInst
            End If
        End If

        ' The ActionData row is written for every line that gets past the runway check, whether or
        ' not one of the hashtables was updated above. Both coordinates are truncated to integers
        ' through CInt and written as quoted values.
        strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) " & _
                    "VALUES ('" & strSQLquote(strProtagonist) & "', " & _
                               "'" & strSQLquote(strObj1Group) & "', " & _
                               "'" & strSQLquote(Trim(strEvent)) & "', " & _
                               "'" & strSQLquote(strAntagonist) & "', " & _
                               "'" & strSQLquote(strAntagonistGroup) & "', " & _
                               "'" & strSQLquote(StrMissionName) & "', " & _
                               "'" & CInt(Y) & "', " & _
                               "'" & CInt(X) & "', " & _
                               "'" & Format(dtEventTime, "HH:mm:ss") & "')"
        ' From here on any error raised by the insert is ignored, so a failed write loses the row
        ' without any message.
        On Error Resume Next
        Call ExecuteDBCommand(item, strSQL, False)
    End Sub

    Private Sub subReductionEventShip(ByVal item As Integer, ByVal strLine As String)
        Dim strFields() As String
        Dim lngTimeFromLastSeqnum As Integer 'Seconds elapsed from last seqnum
        Dim strMaxSpeedEventtime As String 'current
        Dim strNextSeqnum As String 'last mission evaluated in this campaign (current mission)
        Dim strNextMissionWPTsFilter As String 'waypoints from later mission in this campaign
        Dim bDummyBool As Boolean
        Dim strMaxSpeedUnit As String
        Dim dblSpeed As Double 'max speed
        Dim X As Double
        Dim Y As Double
        Dim strPresent As String
        Dim rs As ADODB.Recordset
        Dim rs2 As ADODB.Recordset
        Dim strSQL As String
        Dim objShipSpeedProfile As New SE_MaxSpeedProfile
        Dim dtCurrent As Date 'Date value for current seqnum
        Dim dtDeltaHoursFromLastSeqnum As Date
        Dim strLeader As String
        Dim onit As SE_Unit

        rs = New ADODB.Recordset
        rs2 = New ADODB.Recordset

        Try 'strings for date/time, speed value, X, Y

            strFields = strLogFields(strLine) '\t and  multiple spaces removed
            strMaxSpeedEventtime = Trim(Replace(strFields(0), "\t", ""))
            ' Seconds from the last mission sequence to this event form the time axis of the speed
            ' profile.
            lngTimeFromLastSeqnum = intMissionIntervalSeconds(strLastMissionSequenceNumber, CDate(strMaxSpeedEventtime))

            strMaxSpeedUnit = Trim(Replace(strFields(2), "\t", ""))
            If InStr(strMaxSpeedUnit, "(") > 0 Then strMaxSpeedUnit = Left(strMaxSpeedUnit, InStr(strMaxSpeedUnit, "(") - 1)
            subGetProperName(item, strMaxSpeedUnit, bDummyBool)
            ' Exit Sub inside the Try still runs the Finally block; neither recordset has been
            ' opened at this point, so nothing is closed.
            If strMaxSpeedUnit = HOSTRUNWAY Then Exit Sub 'don't care if ship/base collides with runway

            ' The group name stands for the task force leader, because task forces are keyed by
            ' their first member.
            strLeader = getGroupName(strMaxSpeedUnit, bDummyBool) 'In this hash, TF key is 1st member of TF

            dblSpeed = CDbl(Trim(strFields(5)))
            X = CDbl(strFields(UBound(strFields) - 1))
            Y = CDbl(strFields(UBound(strFields)))

            'replace strings in maxspeed hash
            If hashShipSpeedProfile.ContainsKey(strMaxSpeedUnit) Then
                objShipSpeedProfile = CType(hashShipSpeedProfile.Item(strMaxSpeedUnit), SE_MaxSpeedProfile)

                With objShipSpeedProfile
                    ' The four profile strings grow in step, so the n-th "|"-separated entry of
                    ' each belongs to the same event. Format "###.#####" keeps up to five decimals
                    ' without padding: 12.5 gives "12.5" and 0.5 gives ".5".
                    .strElapsedTime = .strElapsedTime & "|" & CStr(lngTimeFromLastSeqnum)
                    .strMaxSpeed = .strMaxSpeed & "|" & Format(dblSpeed, "###.#####")
                    .strX = .strX & "|" & Format(X, "###.#####")
                    .strY = .strY & "|" & Format(Y, "###.#####")
                End With
                hashShipSpeedProfile.Item(strMaxSpeedUnit) = objShipSpeedProfile

                dtCurrent = SN2DT(strLastMissionSequenceNumber)
                ' The next sequence number is the last one moved forward by CS_Mission_Length
                ' hours and converted back to sequence form, and it selects the task-force rows of
                ' the mission that follows.
                dtDeltaHoursFromLastSeqnum = DateAdd(DateInterval.Hour, CS_Mission_Length, dtCurrent)
                strNextSeqnum = DT2SN(dtDeltaHoursFromLastSeqnum)

                strSQL = "SELECT * FROM Task_Forces WHERE Mission_Sequence = '" & strSQLquote(strNextSeqnum) & "' " & _
                         "AND Unit_Group_Name = '" & strSQLquote(strLeader) & "' AND Map = '" & strSQLquote(strThisMap) & "';"
                Call openDBRecordset(item, rs, strSQL)

                ' If this group has no task-force row in the next mission, no waypoints or
                ' task-force rows are deleted and no notice is written.
                If Not rs.EOF Then

                    ' A leader's own group is used to select waypoints. Otherwise the leader of
                    ' the same task force is looked up, and the unit's own group serves as the
                    ' fallback when no leader row exists.
                    If rs.Fields("Task_Force_Rank").Value = "Leader" Then
                        strNextMissionWPTsFilter = strLeader
                    Else
                        'this unit is left behind by a larger TF. Need to delete all TF remnants
                        strSQL = "SELECT * FROM Task_Forces WHERE Mission_Sequence = '" & strSQLquote(strNextSeqnum) & "' " & _
                                     "AND Task_Force_Name = '" & strSQLquote(CStr(rs.Fields("Task_Force_Name").Value)) & "' " & _
                                     "AND Task_Force_Rank = 'Leader' " & _
                                     "AND Map = '" & strSQLquote(strThisMap) & "';"
                        Call openDBRecordset(item, rs2, strSQL)

                        If Not rs2.EOF Then
                            strNextMissionWPTsFilter = rs2.Fields("Unit_Group_Name").Value
                        Else
                            strNextMissionWPTsFilter = strLeader
                        End If
                        rs2.Close()
                    End If

                    ' Removes the waypoints stored under the current mission name for the chosen
                    ' group, which cuts short the planned movement.
                    strSQL = "DELETE " & strSQLglob(item) & " FROM Waypoints " & _
                                "WHERE Mission_Name = '" & strSQLquote(StrMissionName) & "' " & _
                                    "AND Unit_Group = '" & strSQLquote(strNextMissionWPTsFilter) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)

                    ' Removes every row of this task force for the next sequence, map and
                    ' nationality, which breaks the whole task force up and not only this ship.
                    strSQL = "DELETE " & strSQLglob(item) & " FROM Task_Forces WHERE Task_Force_Name = '" & strSQLquote(CStr(rs.Fields("Task_Force_Name").Value)) & "' " & _
                                "AND Mission_Sequence = '" & strSQLquote(strNextSeqnum) & "' " & _
                                "AND Nationality = '" & strSQLquote(CStr(rs.Fields("Nationality").Value)) & "' " & _
                                "AND Map = '" & strSQLquote(strThisMap) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)

                    If hashUnit.ContainsKey(strLeader) Then
                        onit = CType(hashUnit.Item(strLeader), SE_Unit)
                        strPresent = strAlignment(rs.Fields("Nationality").Value) & " ship " & strEncodeQ(onit.Unit_Name) & _
                        " (" & strEncodeQ(onit.Verbose_Type) & ") " & _
                        "has suffered combat damage, causing " & strAlignment(rs.Fields("Nationality").Value) & " Task Force " & _
                        rs.Fields("Task_Force_Name").Value & " to be dissolved and movement truncated."
                        ' The notice is filed only when the leader group is a key of hashUnit; the
                        ' deletes above happen either way.
                        Call subTrackCampaignNotice(item, strThisMap, strLastMissionSequenceNumber, onit.Nationality, strPresent)
                    End If
                End If
                ' rs is closed here on the normal path; the Finally block checks State so that it
                ' does not close it a second time.
                rs.Close()
            Else
                Call MessageBox("modMissionAnalyzer.subReductionEventShip: trying to register speed reduction for unknown ship.", vbOKOnly + vbCritical)
            End If

        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.subReductionEventShip: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        Finally
            ' A State above zero means the recordset is still open, which happens after an
            ' exception or when the inner query was never closed.
            If rs2.State > 0 Then rs2.Close()
            If rs.State > 0 Then rs.Close()
        End Try

    End Sub

    Private Sub registerCULoss(ByVal item As Integer, ByVal strLine As String)
        Dim bIsInstallation As Boolean
        Dim lngMember As Integer
        Dim strFields() As String
        Dim strGroup As String
        Dim strMember As String
        Dim strMemberSuffix As String
        Dim strSQL As String
        Dim strNation As String
        Dim strType As String
        Dim strUNM As String
        Dim oCombinedUnit As SE_CombinedUnit

        Try
            strFields = strLogFields(strLine) 'remove all tabs and double spaces
            ' Field 1 carries the lost unit's name, which may name one member of a combined unit.
            strUNM = Trim(Replace(strFields(1), "\t", ""))

            ' lngMember is set to a member index of zero or above when the name belongs to a known
            ' combined unit, and oCombinedUnit is set with it.
            getCUByUNM(strUNM, oCombinedUnit, lngMember)


            If lngMember >= 0 Then
                'this is a combined unit
                'Can get: group name, combined type, member #, and nationality
                strGroup = oCombinedUnit.Group
                strType = oCombinedUnit.Type
                strNation = oCombinedUnit.Nation
                strMember = CStr(lngMember)
                ' Its own slot is marked lost, so the next build places only the survivors.
                subSetCUMember(oCombinedUnit, lngMember, COMBINED_MEMBER_DESTROYED)
                ' The changed combined unit is stored back under its group name, so later readers
                ' of hashCombinedUnit see the lost member.
                hashCombinedUnit(strGroup) = oCombinedUnit
            Else
                'need to get: group name, combined type, member #, and nationality
                'get group name
                strGroup = getGroupName(strUNM, bIsInstallation)
                ' The member suffix is what remains after every occurrence of the group name is
                ' removed: "Convoy3" in group "Convoy" gives "3". The group name is taken before
                ' subGetProperName renames it, so the suffix matches the name as it appears in the
                ' log.
                strMemberSuffix = Replace(strUNM, strGroup, "")
                subGetProperName(item, strGroup, bIsInstallation)
                ' Unknown groups get type "VMI" and nation "n" from the lookup fallbacks.
                strType = getObjectType(strGroup)
                strNation = strUnitNation(strGroup)
                If Len(strMemberSuffix) > 0 Then
                    strMember = strMemberSuffix
                Else
                    ' When the name has no suffix, the destroyed marker is stored in the Member
                    ' column instead of a member number.
                    strMember = COMBINED_MEMBER_DESTROYED
                End If
            End If

            ' One loss row is written per log line; duplicate lines for the same member produce
            ' duplicate rows.
            strSQL = "INSERT INTO Combined_Unit_Losses (Map,Mission,Unit_Group,Object_Type,Member,Nation) " & _
                            "VALUES ('" & strSQLquote(strThisMap) & "', " & _
                            "'" & strSQLquote(StrMissionName) & "', " & _
                            "'" & strSQLquote(strGroup) & "', " & _
                            "'" & strSQLquote(strType) & "', " & _
                            "'" & strSQLquote(strMember) & "', " & _
                            "'" & strSQLquote(strNation) & "');"
            Call ExecuteDBCommand(item, strSQL, True)

        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.registerCULoss: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Sub

#End Region

#Region "supporting functions"

    Private Function getObjectClass(ByVal strProtagonist As String) As String

        Dim strKey As String
        Dim oUnit As SE_Unit

        'Function to get SE object class from hashtable

        Try
            ' A full scan of hashUnit that compares each key with the name, so it finds the same
            ' entry as a direct key lookup would. It stops at the first match.
            Dim de As IDictionaryEnumerator = hashUnit.GetEnumerator()
            While de.MoveNext()
                strKey = de.Key
                If strKey = strProtagonist Then
                    oUnit = CType(de.Value, SE_Unit)

                    getObjectClass = oUnit.Object_Class
                    Exit Function
                End If
            End While
            ' "VMI" is returned when no key matches. After an exception the function returns
            ' Nothing, because the result was never assigned.
            getObjectClass = "VMI"


        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.getObjectClass: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Function

    Private Function getObjectType(ByVal strProtagonist As String) As String
        Dim de As IDictionaryEnumerator
        Dim strKey As String
        Dim oUnit As SE_Unit

        'Function to get SE object type from hashtable
        Try

            ' Same scan as getObjectClass, returning Object_Type instead.
            de = hashUnit.GetEnumerator()

            While de.MoveNext()
                strKey = de.Key
                If strKey = strProtagonist Then
                    oUnit = CType(de.Value, SE_Unit)
                    getObjectType = oUnit.Object_Type
                    Exit Function
                End If
            End While

            ' Unknown names give "VMI", the same fallback that registerCULoss then stores as
            ' Object_Type.
            getObjectType = "VMI"

        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.getObjectType: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Function

    Private Function isCombinedUnit(ByVal strProtagonist As String) As Boolean
        Dim de As IDictionaryEnumerator
        Dim strKey As String
        Dim onit As SE_Unit

        Try

            ' Each value is cast to SE_Unit before the key is compared, so a value of another type
            ' raises an exception even when its key does not match.
            de = hashUnit.GetEnumerator()

            While de.MoveNext()
                strKey = de.Key
                onit = CType(de.Value, SE_Unit)

                ' The unit counts as combined only when its key matches and its Object_Type
                ' contains the vehicle or train marker. "And" evaluates both sides, but the result
                ' is the same as a short-circuit test.
                If strKey = strProtagonist And (InStr(onit.Object_Type, COMBINED_VEHICLE) > 0 Or _
                        InStr(onit.Object_Type, COMBINED_TRAIN) > 0) Then
                    isCombinedUnit = True
                    Exit Function
                End If
            End While

            ' The result is also False after an exception, because that is the default value of a
            ' Boolean function.
            isCombinedUnit = False

        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.isCombinedUnit: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try

    End Function

    'Function to get nationality from Unit Group via UnitInfo hash
    Private Function strUnitNation(ByVal strGroup As String) As String
        ' Looks up the group's Nationality by scanning hashUnit and returns "n" for a group that
        ' is not found.
        Dim strKey As String
        Dim de As IDictionaryEnumerator
        Dim onit As SE_Unit

        Try

            de = hashUnit.GetEnumerator()
            While de.MoveNext()
                strKey = de.Key
                onit = CType(de.Value, SE_Unit)
                If strKey = strGroup Then
                    strUnitNation = onit.Nationality
                    Exit Function
                End If
            End While
            ' "n" is the fallback that registerCULoss writes as the Nation of an unknown group.
            strUnitNation = "n"

        Catch exc As Exception
            Call MessageBox("modMissionAnalyzer.strUnitNation: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Function
#End Region

End Module
