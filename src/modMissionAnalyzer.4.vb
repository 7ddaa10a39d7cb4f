' Applies the consequences of a finished mission and picks the date for the next one, all through
' ADO recordsets and SQL built with strSQLquote and scoped to StrMissionName. A captured ground
' group is copied to the opposing nation under a newly allocated name, and the original is
' emptied. Demolition orders against airbases are settled by distance, control and a random roll,
' and they can also wipe out parked objects near the base. The mission date comes from the mission
' globals, a calendar dialog or the last recorded mission. That last step also sets
' strPreviousMap, which the capture notice is sent with. Every routine reports its errors in a
' message box and then returns normally instead of passing the exception on.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Does nothing unless isNewPlatoonName can allocate a name. If the old group has no row,
    ''' nothing is inserted and no notice is sent, but the zeroing update still runs.
    ''' </summary>
    Private Sub subCapturePlatoon( _
        ByVal item As Integer, _
        ByVal strOldGroup As String, _
        ByVal strOldNation As String, _
        ByVal strPilotSeat As String)
        'this subroutine creates a new object being handled and captured from an actual object originally assigned to the player
        Dim rsData As Recordset
        rsData = New Recordset
        Dim strQuery As String
        Dim strPilotName As String
        Dim strAlignment As String
        Dim strPlatoon As String
        Dim strNewUnitName As String
        Dim strNewGroupName As String
        Dim strNewParent As String
        Dim strNewNation As String

        Try
            ' Passed as the class to isNewPlatoonName, which hands it on to strPlatoonName and
            ' UnitAffiliationDetails.
            strPlatoon = "VMI"

            ' "r" becomes "g", and any other value, including an empty one, becomes "r".
            If strOldNation = "r" Then
                strNewNation = "g"
            Else
                strNewNation = "r"
            End If

            If isNewPlatoonName(item, strPlatoon, strNewNation, strNewUnitName, strNewGroupName, strNewParent) Then
                strQuery = "SELECT * FROM ObjMissionData WHERE Obj_Group_Name = '" & strSQLquote(strOldGroup) & "'" & " AND Mission_Name = '" & strSQLquote(StrMissionName) & "';"
                Call openDBRecordset(item, rsData, strQuery)

                If Not rsData.EOF Then
                    ' The copy keeps the original's type, position, fuel, skills, quantity, skin
                    ' and theatre. It takes the new unit, group and parent names, becomes
                    ' Independent of any transport, and has its ground attack point reset to 0,0,
                    ' morale set to 4, penalty set to 0 and recon set to 100.
                    strQuery = "INSERT INTO ObjMissionData" & " (Mission_Name, Unit_Name, Obj_Group_Name, Obj_Type, Obj_Parent, Obj_Nationality, Transporting_Group," & " Dissolved, Start_X_Axis, Start_Y_Axis, Start_Orientation, GAttack_X_Axis, GAttack_Y_Axis," & " Fuel, Fuel_Freight, Skill, Skill0, Skill1, Skill2, Skill3, Quantity, Morale, OnlyAI, Refueling," & " Penalty, Recon_Percent, Skin, Theatre)" & " VALUES ('" & strSQLquote(StrMissionName) & "', '" & strSQLquote(strNewUnitName) & "', '" & strSQLquote(strNewGroupName) & "', '" & rsData.Fields("Obj_Type").Value & "', '" & strSQLquote(strNewParent) & "', '" & strNewNation & "', " & "'Independent', '" & rsData.Fields("Dissolved").Value & "', '" & rsData.Fields("Start_X_Axis").Value & "', '" & rsData.Fields("Start_Y_Axis").Value & "', '" & rsData.Fields("Start_Orientation").Value & "', " & "'" & 0 & "', '" & 0 & "', '" & rsData.Fields("Fuel").Value & "', '" & rsData.Fields("Fuel_Freight").Value & "', " & "'" & rsData.Fields("Skill").Value & "', '" & rsData.Fields("Skill0").Value & "', '" & rsData.Fields("Skill1").Value & "', '" & rsData.Fields("Skill2").Value & "', '" & rsData.Fields("Skill3").Value & "', " & "'" & rsData.Fields("Quantity").Value & "', '" & 4 & "', '" & rsData.Fields("OnlyAI").Value & "', '" & rsData.Fields("Refueling").Value & "', " & "'" & 0 & "', '" & 100 & "', '" & rsData.Fields("Skin").Value & "', '" & rsData.Fields("Theatre").Value & "');"
                    Call ExecuteDBCommand(item, strQuery, True)

                    'now inform the side where the vehicle was captured
                    strPilotName = strGetPilotByAircraft(strPilotSeat)
                    ' The notice goes to the side that lost the vehicle, and its text starts with
                    ' that side's alignment name.
                    strAlignment = modUtilities.strAlignment(strOldNation)
                    strAlignment = strAlignment & " vehicle belonging to " & rsData.Fields("Unit_Name").Value & " driven by " & strPilotName & " was captured by the enemy."
                    Call subCampaignNotice(item, strPreviousMap, strLastMissionSequenceNumber, strOldNation, strAlignment)
                End If
                ' Closed inside the allocation branch, so it runs whether or not the old group was
                ' found.
                rsData.Close()

                ' This must come after the insert, because the copy reads Quantity from the
                ' original row. Zeroing it first would create an empty captured group.
                strQuery = "UPDATE ObjMissionData SET Quantity = 0 WHERE Obj_Group_Name = '" & strSQLquote(strOldGroup) & "'" & " AND Mission_Name = '" & strSQLquote(StrMissionName) & "';"
                Call ExecuteDBCommand(item, strQuery, True)
            End If
        Catch ex As Exception
            Call MessageBox("modMissionAnalyzer.subCapturePlatoon: " & VB.Err.Number & " " & VB.Err.Description, vbCritical + vbOKOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a group name was allocated and a unit name could be taken from
    ''' UnitAffiliationDetails. On False the ByRef outputs are left as the caller passed them.
    ''' </summary>
    Private Function isNewPlatoonName( _
        ByVal item As Integer, _
        ByVal strClass As String, _
        ByVal strNation As String, _
        ByRef strNewUnitName As String, _
        ByRef strNewGroupName As String, _
        ByRef strNewParent As String) _
        As Boolean
        Dim rsGroup As Recordset
        Dim strAlignment As String
        Dim strQuery As String
        Dim strData As String
        rsGroup = New Recordset

        Try
            isNewPlatoonName = False
            strAlignment = modUtilities.strAlignment(strNation)
            ' Both module-level lists are rebuilt from scratch before strPlatoonName is called.
            ' Starting with "|" means each name ends up between two pipes, for example "|G1|G2|".
            strAlliedPlatoons = "|"
            strAxisPlatoons = "|"
            ' Gets distinct group and nationality pairs in the current mission whose object class
            ' starts with A, V or T.
            strQuery = "SELECT DISTINCT Obj_Group_Name, Obj_Nationality" & " FROM ObjMissionData, Object_Specifications" & " WHERE ObjMissionData.Mission_Name='" & strSQLquote(StrMissionName) & "'" & " AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type" & " AND (LEFT(Object_Specifications.Object_Class,1)='A'" & " OR LEFT(Object_Specifications.Object_Class,1)='V'" & " OR LEFT(Object_Specifications.Object_Class,1)='T');"
            Call openDBRecordset(item, rsGroup, strQuery)
            While Not rsGroup.EOF
                ' Only "r" goes to the allied list, and every other nationality goes to the axis
                ' list.
                If rsGroup.Fields("Obj_Nationality").Value = "r" Then
                    strAlliedPlatoons = strAlliedPlatoons & rsGroup.Fields("Obj_Group_Name").Value & "|"
                Else
                    strAxisPlatoons = strAxisPlatoons & rsGroup.Fields("Obj_Group_Name").Value & "|"
                End If

                rsGroup.MoveNext()
            End While
            rsGroup.Close()
            'platoons use 000 to 999, e.g. 000, 007, 123, 999 all are acceptable
            strNewGroupName = strPlatoonName(strClass, strNation)
            ' "invalid" is the refusal value from strPlatoonName, and the result stays False.
            If strNewGroupName = "invalid" Then
                Exit Function
            Else
                strData = UnitAffiliationDetails(item, strNewGroupName, strClass, strNation)
                ' The unit name is the text before the first pipe, so "Name|Rest" gives "Name".
                ' Without a pipe, Left receives -1 and throws, and the Catch leaves the result
                ' False.
                strNewUnitName = VB.Left(strData, InStr(strData, "|") - 1)
                ' The parent is the group name minus its last three characters, so "ABC123" gives
                ' "ABC".
                strNewParent = VB.Left(strNewGroupName, Len(strNewGroupName) - 3)
                isNewPlatoonName = True
            End If
        Catch ex As Exception
            Call MessageBox("modMissionAnalyzer.isNewPlatoonName: " & VB.Err.Number & " " & VB.Err.Description, vbCritical + vbOKOnly)
        End Try
    End Function

    ''' <summary>
    ''' For each airbase demolition order from the last sequence on this map, works out how many of
    ''' the demolishing unit survived the mission. If any survived, the unit is close enough, the
    ''' roll succeeds and the base is neutral or friendly, it records the base as demolished and
    ''' destroys parked objects nearby.
    ''' </summary>
    Private Sub subDemolishAirbases(ByVal item As Integer)
        Dim dblAirbaseX As Double
        Dim dblAirbaseY As Double
        Dim dblDistance As Double
        Dim dblScatterX As Double
        Dim dblScatterY As Double
        Dim dblObjectX As Double
        Dim dblObjectY As Double
        Dim intCount As Integer
        Dim intObjectNumber As Integer
        Dim intQuantity As Integer
        Dim intProbability As Integer
        Dim intOldQuantity As Integer
        Dim rsData As Recordset
        rsData = New Recordset
        Dim rsData2 As Recordset
        rsData2 = New Recordset
        Dim rsData3 As Recordset
        rsData3 = New Recordset
        Dim rsAirbases As Recordset
        rsAirbases = New Recordset
        Dim rsData4 As Recordset
        rsData4 = New Recordset
        Dim strAirbase As String
        Dim strAirbaseNation As String
        Dim strDemolitionUnit As String
        Dim strObjectGroup As String
        Dim strQuery As String

        Try
            ' Seeds Rnd so that the success rolls and scatter positions change from run to run.
            Call VB.Randomize()
            strQuery = "SELECT * FROM Demolition_Orders" & " WHERE Map='" & strSQLquote(strThisMap) & "'" & " AND SEQUENCE='" & strSQLquote(strLastMissionSequenceNumber) & "'" & " AND Demolition_Target LIKE 'AB_%';"
            Call openDBRecordset(item, rsData, strQuery)
            While Not rsData.EOF
                strDemolitionUnit = rsData.Fields("Demolition_Unit").Value
                strAirbaseNation = rsData.Fields("Demolition_Unit_Alignment").Value
                ' Replace removes every "AB_" occurrence, so "AB_Foo" gives "Foo".
                strAirbase = Replace(rsData.Fields("Demolition_Target").Value, "AB_", "")
                strQuery = "SELECT * FROM ObjMissionData" & " WHERE Obj_Group_Name='" & strSQLquote(strDemolitionUnit) & "'" & " AND Obj_Nationality='" & strSQLquote(strAirbaseNation) & "'" & " AND Mission_Name='" & strSQLquote(StrMissionName) & "';"
                Call openDBRecordset(item, rsData2, strQuery)
                ' If the unit is missing, its quantity stays 0, which skips the demolition and the
                ' final update.
                intQuantity = 0
                intOldQuantity = intQuantity
                If Not rsData2.EOF Then
                    intQuantity = CInt(rsData2.Fields("Quantity").Value)
                    intOldQuantity = intQuantity
                    dblObjectX = CDbl(rsData2.Fields("Start_X_Axis").Value)
                    dblObjectY = CDbl(rsData2.Fields("Start_Y_Axis").Value)
                End If
                rsData2.Close()
                strQuery = "SELECT * FROM ActionData" & " WHERE Obj1Group='" & strSQLquote(strDemolitionUnit) & "'" & " AND Mission='" & strSQLquote(StrMissionName) & "';"
                Call openDBRecordset(item, rsData3, strQuery)
                ' Each destroyed, crashed or sank event for the group removes one member, and the
                ' loop stops at zero. With quantity 3 and two such events, one member survives.
                Do While Not rsData3.EOF And intQuantity > 0
                    If rsData3.Fields("Event").Value = "destroyed by" Or rsData3.Fields("Event").Value = "crashed" Or rsData3.Fields("Event").Value = "sank" Then
                        intQuantity = intQuantity - 1
                    End If
                    rsData3.MoveNext()
                Loop
                rsData3.Close()
                intQuantity = Math.Max(intQuantity, 0)
                If intQuantity > 0 Then
                    strQuery = "SELECT * FROM Airbases" & " WHERE Map='" & strSQLquote(strThisMap) & "'" & " AND Airbase_Name='" & strSQLquote(strAirbase) & "';"
                    Call openDBRecordset(item, rsAirbases, strQuery)
                    If Not rsAirbases.EOF Then
                        ' The base centre is the midpoint of the takeoff and landing points. For
                        ' takeoff (1000,2000) and landing (3000,2000) it is (2000,2000).
                        dblAirbaseX = (rsAirbases.Fields("Takeoff_X").Value + rsAirbases.Fields("Landing_X").Value) / 2
                        dblAirbaseY = (rsAirbases.Fields("Takeoff_Y").Value + rsAirbases.Fields("Landing_Y").Value) / 2
                        dblDistance = dblGetDistance(CStr(dblObjectX), CStr(dblObjectY), CStr(dblAirbaseX), CStr(dblAirbaseY))
                        ' 100*Rnd lies in [0,100), and CInt rounds that to 0..100. With
                        ' intDemolitionSuccess at 30, rolls 0 to 30 pass, which is about 30.5% of
                        ' the time.
                        intProbability = CInt(100 * VB.Rnd())
                        ' All three conditions must hold: the unit's start point is within
                        ' CS_Control_Radius*100 of the centre, the roll passes, and the base's
                        ' Control is "n" or the unit's own alignment.
                        If dblDistance <= CS_Control_Radius * 100 And intProbability <= intDemolitionSuccess And (rsAirbases.Fields("Control").Value = "n" Or rsAirbases.Fields("Control").Value = strAirbaseNation) Then
                            If CS_Track_Fuel_Consumption = 1 Then
                                strQuery = "UPDATE Airbases Set Fuel_Holding = 0" & " WHERE Airbase_Name='" & strSQLquote(strAirbase) & "'" & " AND Map='" & strSQLquote(strThisMap) & "';"
                                Call ExecuteDBCommand(item, strQuery, True)
                            End If
                            ' The base is logged as an Infrastructure object named "INF_" plus the
                            ' airbase at the centre point. The attacker is the unit name plus "0",
                            ' and the time is the end of the mission.
                            strQuery = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime)" & " VALUES ('INF_" & strSQLquote(strAirbase) & "', 'Infrastructure', 'demolished by', '" & strSQLquote(strDemolitionUnit & "0") & "', '" & strSQLquote(strDemolitionUnit) & "', '" & strSQLquote(StrMissionName) & "', " & "'" & CInt(dblAirbaseY) & "', '" & CInt(dblAirbaseX) & "', '" & strSQLquote(strEndOfMission) & "')"
                            Call ExecuteDBCommand(item, strQuery, True)
                            'see if airbase is used as parking lot and destroy objects located there as well
                            strQuery = "SELECT * FROM ObjMissionData,Object_Specifications" & " WHERE ObjMissionData.Obj_Type=Object_Specifications.Object_Type" & " AND ObjMissionData.Mission_Name='" & strSQLquote(StrMissionName) & "'" & " AND LEFT(Object_Specifications.Object_Class,1)='" & "P'" & " AND ObjMissionData.Quantity > 0" & " AND (ObjMissionData.Start_X_Axis-" & dblAirbaseX & ")*(ObjMissionData.Start_X_Axis" & "-" & dblAirbaseX & ") + (ObjMissionData.Start_Y_Axis" & "-" & dblAirbaseY & ")*(ObjMissionData.Start_Y_Axis" & "-" & dblAirbaseY & ") < " & CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"
                            Call openDBRecordset(item, rsData4, strQuery)
                            While Not rsData4.EOF
                                intObjectNumber = CInt(rsData4.Fields("Quantity").Value)
                                strObjectGroup = rsData4.Fields("Obj_Group_Name").Value
                                ' Writes one event per member, named by group plus index, so group
                                ' "X" with quantity 2 gives "X0" and "X1".
                                For intCount = 0 To intObjectNumber - 1
                                    ' Scatters each wreck by up to 500 units either way around the
                                    ' centre on each axis.
                                    dblScatterX = dblAirbaseX + 1000 * (VB.Rnd - 0.5)
                                    dblScatterY = dblAirbaseY + 1000 * (VB.Rnd - 0.5)
                                    strQuery = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime)" & " VALUES ('" & strSQLquote(strObjectGroup & intCount) & "', '" & strSQLquote(strObjectGroup) & "', 'demolished by', '" & strSQLquote(strDemolitionUnit & "0") & "', '" & strSQLquote(strDemolitionUnit) & "', '" & strSQLquote(StrMissionName) & "', " & "'" & CInt(dblScatterY) & "', '" & CInt(dblScatterX) & "', '" & strSQLquote(strEndOfMission) & "')"
                                    Call ExecuteDBCommand(item, strQuery, True)
                                Next
                                ' The parked group keeps its row but loses all its members, fuel
                                ' and freight.
                                strQuery = "UPDATE ObjMissionData SET Quantity = 0, Fuel = 0, Fuel_Freight = 0 WHERE Obj_Group_Name = '" & strSQLquote(rsData4.Fields("Obj_Group_Name").Value) & "' AND " & "Mission_Name = '" & strSQLquote(StrMissionName) & "';"
                                Call ExecuteDBCommand(item, strQuery, True)
                                ' Any groups being carried by the destroyed group become
                                ' Independent instead of pointing to an empty carrier.
                                strQuery = "UPDATE ObjMissionData SET Transporting_Group = 'Independent' WHERE Transporting_Group = '" & strSQLquote(rsData4.Fields("Obj_Group_Name").Value) & "' AND " & "Mission_Name = '" & strSQLquote(StrMissionName) & "';"
                                Call ExecuteDBCommand(item, strQuery, True)
                                rsData4.MoveNext()
                            End While
                            rsData4.Close()
                        End If
                    End If
                    rsAirbases.Close()
                End If
                ' intOldQuantity holds the quantity read before losses, so the surviving count is
                ' written back only when losses changed it.
                If intQuantity <> intOldQuantity Then
                    strQuery = "UPDATE ObjMissionData SET Quantity = " & intQuantity & " WHERE Obj_Group_Name = '" & strSQLquote(strDemolitionUnit) & "' AND Mission_Name = '" & strSQLquote(StrMissionName) & "';"
                    Call ExecuteDBCommand(item, strQuery, True)
                End If
                rsData.MoveNext()
            End While
            rsData.Close()
        Catch ex As Exception
            Call MessageBox("modMissionAnalyzer.subDemolishAirbases: " & VB.Err.Number & " " & VB.Err.Description, vbCritical + vbOKOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Sets dtMissionDate ByRef. A cancelled calendar dialog leaves the caller's value unchanged.
    ''' </summary>
    Private Sub subGetMissionDate( _
        ByRef frm As System.Windows.Forms.Form, _
        ByVal item As Integer, _
        ByRef dtMissionDate As Date)
        Dim strQuery As String
        Dim rsData As Recordset
        rsData = New Recordset

        Try
            If Not User(item).IsCampaignInitialized Then
                'campaign run started
                If MISYEAR >= 1930 And MISYEAR <= 1960 And MISMONTH <= 12 And MISDAY <= 31 Then
                    dtMissionDate = DateSerial(MISYEAR, MISMONTH, MISDAY)
                Else
                    frmSECalendar.ShowDialog()

                    If frmSECalendar.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        dtMissionDate = frmSECalendar.contMonthCalendar.SelectionStart
                    End If
                End If
            Else
                'campaign date already set
                strQuery = "SELECT * FROM MissionData" & " WHERE Theatre = '" & strSQLquote(User(item).TxtTheatre) & "' ORDER BY Mis_Nbr"
                Call openDBRecordset(item, rsData, strQuery)
                If rsData.EOF Then
                    ' The theatre has no recorded missions yet, so the campaign is treated as not
                    ' started.
                    User(item).IsCampaignInitialized = False
                    'campaign first run, no mission flown yet
                    If MISYEAR >= 1930 And MISYEAR <= 1960 And MISMONTH <= 12 And MISDAY <= 31 Then
                        dtMissionDate = DateSerial(MISYEAR, MISMONTH, MISDAY)
                    Else
                        frmSECalendar.ShowDialog()

                        If frmSECalendar.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            dtMissionDate = frmSECalendar.contMonthCalendar.SelectionStart
                        End If
                    End If
                Else
                    ' Rows are ordered by Mis_Nbr, so the last row is the most recent mission.
                    rsData.MoveLast()
                    dtMissionDate = rsData.Fields("Mis_Date").Value
                    ' The next date is the last mission's date plus its Mis_Time and
                    ' CS_Mission_Length in hours. For 6 Jun 1944 00:00 with Mis_Time 6 and length
                    ' 2, that gives 08:00.
                    dtMissionDate = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, CDbl(rsData.Fields("Mis_Time").Value) + CS_Mission_Length, dtMissionDate)
                    StatusLabelTxt(CStr(rsData.Fields("Map").Value & " Campaign, date " & Format(dtMissionDate, "dd MMM yyyy") & ", at " & Format(dtMissionDate, "HH:00") & " hours "), True)
                    ' These are set only on this branch. strPreviousMap is what subCapturePlatoon
                    ' passes along with its capture notice.
                    strPreviousMissionFileName = rsData.Fields("Mission_Name").Value
                    strPreviousMap = rsData.Fields("Map").Value
                End If
                rsData.Close()
            End If
            ' Runs on every path, whether or not the dialog was shown.
            frmSECalendar.Hide()
            Call FormRefresh(frm)
        Catch ex As Exception
            Call MessageBox("modMissionAnalyzer.subGetMissionDate: " & VB.Err.Number & " " & VB.Err.Description, vbCritical + vbOKOnly)
        End Try
    End Sub

End Module
