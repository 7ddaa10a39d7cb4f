' Advances a campaign's game clock by a chosen number of hours without flying a mission, and
' creates a new mission whose data is copied from the last analyzed mission. The click handler
' first resolves the prior mission. It then steps hour by hour through weather, infrastructure
' repair and factory production. After that it copies waypoints, unit data, combined unit status,
' losses, task forces and ship damage under a new mission name built from the advanced time.
' Supply use, refit, reconnaissance decay and ship repair adjust the copied values along the way.
' Module-level state such as CS_Mission_Length, strThisMissionSequenceNumber and
' dtLastMissionStart is set here before the routines that run after it, so the order of the steps
' matters.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copied rows are read by strPriorMissionName and written under strNextMissionSequenceNumber.
    ''' Within this method, only the supply step's UPDATE writes back to the prior mission's rows.
    ''' </summary>
    Private Sub cmdDoAdvanceClock_Click(sender As System.Object, e As System.EventArgs) Handles cmdDoAdvanceClock.Click

        Dim a, b, dblOBArmourTotal As Double
        Dim strCommandSQL, strSQL As String
        Dim dtThisMissionDateTime As Date
        Dim v1 As Double
        Dim x As Integer
        Dim dblObjDamageTotal, dblObjDamageHullTL3, dblObjDamageHullTL2, dblObjDamageHullTL1, dblObjDamageGunsTL As Double
        Dim dblObjFuelAvailable, dblObjFuelMax As Double
        Dim dblODHull1TL, dblODHull2TL, dblODHull3TL, dblODGunsTL, dblOFuel As Double
        Dim dtCurrentMissionTime As Date, x1, x3 As Integer
        Dim dblUnitStrength As Double
        Dim intFuel, intFuelFreight As Integer
        Dim strObjectClass, strOBFrom, strCUNation, strCUX, strCUY As String
        Dim intCurrentFuel As Integer
        Dim intTransfer, intFreight, intDeliveredToResource As Integer
        Dim s1, strCurrentMissionCommenced As String
        Dim t As TimeSpan
        Dim dtTimeStarted As Date
        Dim strCliMis As String
        Dim rs5 As New Recordset
        Dim x4, x5, x6 As Integer
        Dim intOSetupTime As Integer
        Dim rsForces As New Recordset
        Dim strNextMissionSequenceNumber As String
        Dim x7, x8 As Integer
        Dim strPriorMissionName As String
        Dim strCurrentPeriod As String
        Dim rsWaypoint As Recordset = New Recordset
        Dim rsGroundUnit As Recordset = New Recordset
        Dim rsCUSR As Recordset = New Recordset
        Dim rsCUL As Recordset = New Recordset

        CursorHourGlass()

        ' The start time is kept so the elapsed seconds can be reported to the campaign status
        ' near the end.
        dtTimeStarted = Now()

        '************************************************************************************************
        '   Check that it is possible to advance the clock to the end of the next game clock period
        '************************************************************************************************

        If Me.trkAdvanceClock.Value > 30 Then

            MsgBox("This function is not yet operational.")

            Exit Sub

        End If

        ' The button and slider stay disabled until the whole copy has run, so the hour count read
        ' from trkAdvanceClock cannot change between the many steps that read it.
        Me.cmdDoAdvanceClock.Enabled = False
        Me.trkAdvanceClock.Enabled = False

        ' s1 makes "hour" plural in the progress title; a value of 1 gives "hour" and anything
        ' larger gives "hours".
        If Me.trkAdvanceClock.Value > 1 Then

            s1 = "s"

        Else

            s1 = ""

        End If

        ' strPriorMissionName is passed to GetAnalyzedMission, and every later query reads it as
        ' the mission to copy from.
        GetAnalyzedMission(Me.TreeView.SelectedNode.Index, strPriorMissionName)

        ProgressBarShow()
        ProgressBarValue(0)
        ' The progress range grows with the hour count because the weather loop steps the bar once
        ' for each simulated hour.
        ProgressBarInit(1, 4 + Me.trkAdvanceClock.Value)
        ProgressBarTitle("SEOW DCS Advance Clock by " & Me.trkAdvanceClock.Value & " hour" & s1)

        ProgressBarLabel("Updating battlefield status ...")

        ' strLastMissionName holds the same prior mission name; the supply step's UPDATE uses it
        ' to write fuel and freight back to that mission's rows.
        strLastMissionName = strPriorMissionName
        strThisMissionMap = User(Me.TreeView.SelectedNode.Index).strLoadedSector
        ' The debrief and the supply below read these as the build and the analysis set them: the
        ' last mission's start, the next mission's sequence number and the map.
        dtLastMissionStart = DateAdd(DateInterval.Hour, CDbl(Replace(User(Me.TreeView.SelectedNode.Index).MisTime, ":", ".")), CDate(User(Me.TreeView.SelectedNode.Index).MisDate))
        ' For example, a start of 06:00 with a mission length of 2 gives the sequence number for
        ' 08:00. This is the same one-length-ahead keying that the task force lookup uses further
        ' down.
        strThisMissionSequenceNumber = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtLastMissionStart))
        modMissionAnalyzer.strThisMap = strThisMissionMap

        '*****************************
        '   Resolve battlefield status
        '*****************************

        If User(Me.TreeView.SelectedNode.Index).chkFogOfWar Then subResolveLastMission(Me.TreeView.SelectedNode.Index)

        ' x keeps the real mission length so it can be restored after the hourly loop. While
        ' CS_Mission_Length is 1, every routine called in the loop that reads it sees a one-hour
        ' period.
        x = CS_Mission_Length
        CS_Mission_Length = 1

        '*************************************************************************
        '   Work out new mission sequence number as N hours later for each mission
        '***************************************************************************

        dtThisMissionDateTime = DateAdd(DateInterval.Hour, CDbl(Replace(User(Me.TreeView.SelectedNode.Index).MisTime, ":", ".")), CDate(User(Me.TreeView.SelectedNode.Index).MisDate))

        ' Each pass stands for one hour past the start. After the last pass, dtCurrentMissionTime
        ' is the start plus the full advance, and the new mission name, calendar entry and task
        ' force keys are built from it. The loop must therefore run at least once, or that date
        ' keeps its default value.
        For x8 = 1 To Me.trkAdvanceClock.Value

            If x8 > 1 Then

                s1 = "s"

            Else

                s1 = ""

            End If

            ProgressBarPerformStep()

            ProgressBarLabel("Advancing weather +" & x8 & " hour" & s1 & " ...")


            ' The sequence number and the mission builder's date are moved to the simulated hour
            ' before the weather, repair and production routines of this pass run.
            dtCurrentMissionTime = DateAdd(DateInterval.Hour, x8, dtThisMissionDateTime)
            strThisMissionSequenceNumber = DT2SN(dtCurrentMissionTime)
            basMissionBuilder.dtThisMissionDateTime = dtCurrentMissionTime

            ' Format gives "23.00" for 23:00, which CInt turns into 23. So the climate, takeoff
            ' vector and next day's weather are rebuilt on the simulated hour whose clock reads
            ' 23.
            If CInt(Format(dtCurrentMissionTime, "HH.mm")) = 23 Then

                '************************
                '   Change climate region
                '************************

                subLoadClimate(Me.TreeView.SelectedNode.Index, Sector(User(Me.TreeView.SelectedNode.Index).strLoadedSector))
                ' The takeoff vector is recomputed from the climate just loaded, before the
                ' weather is moved forward to the current hour.
                SectorTakeoffVector = intTakeoffVector(TreeView.SelectedNode.Index, Sector(User(Me.TreeView.SelectedNode.Index).strLoadedSector))

                subIncrementWeather(Me.TreeView.SelectedNode.Index, Sector(User(Me.TreeView.SelectedNode.Index).strLoadedSector), dtCurrentMissionTime)

                ProgressBarLabel("Building next day's weather ...")

            End If

            ' dtLastMissionStart follows the simulated hour before the repair and production
            ' routines run; after the loop it holds the final hour.
            dtLastMissionStart = DateAdd(DateInterval.Hour, x8, dtThisMissionDateTime)

            ' When ticked, bridge, industrial and urban repair each run once per simulated hour,
            ' in that order.
            If chkRepairInfrastructure.Checked Then

                '*****************************
                '   Repair infrastructure
                '*****************************

                subUpdateBridgeDamageFromRepair(Me.TreeView.SelectedNode.Index)
                subUpdateIndInfDamageFromRepair(Me.TreeView.SelectedNode.Index)
                subUpdateUrbanDamageFromRepair(Me.TreeView.SelectedNode.Index)

            End If

            ' A production-groups setting of 0 selects ungrouped rebuilding of damaged factories;
            ' any other value selects grouped rebuilding. Either runs once per simulated hour.
            If chkContinueFactoryProduction.Checked Then

                '**********************************
                '   Continue factory reconstitution
                '**********************************

                If CS_Factory_Production_Groups = 0 Then

                    '*****************************
                    '   Rebuild damaged factories
                    '*****************************

                    subAllocateIndustrialProduction(Me.TreeView.SelectedNode.Index)

                Else

                    '*********************************************
                    '   Rebuild damaged factories in groups of 1-X
                    '*********************************************

                    subAllocateGroupedIndustrialProduction(Me.TreeView.SelectedNode.Index)

                End If


            End If

        Next

        ' From here on CS_Mission_Length is the real mission length again. The supply use, penalty
        ' reduction and task force keys below divide or offset by it.
        CS_Mission_Length = x

        '*****************************
        '   Update movement orders
        '*****************************

        ProgressBarPerformStep()
        ProgressBarLabel("Updating movement orders ...")

        ' The new mission name is built from the prefix "SE-", the theatre, the sequence number of
        ' the advanced time and ".mis". Every copied row below is stored under this name.
        strNextMissionSequenceNumber = "SE-" & User(Me.TreeView.SelectedNode.Index).TxtTheatre & "-" & DT2SN(dtCurrentMissionTime) & ".mis"

        ' Every waypoint of the prior mission is copied under the new mission name with its order,
        ' position, type and flags unchanged.
        strSQL = "SELECT * FROM Waypoints WHERE Mission_Name = '" & strPriorMissionName & "'"

        openDBRecordset(Me.TreeView.SelectedNode.Index, rsWaypoint, strSQL)

        strCommandSQL = "INSERT INTO Waypoints (Mission_Name,Unit_Group,Way_Nbr,Way_Type,Way_Y_Axis,Way_X_Axis,Way_Alt,Way_Speed,Terrain,Orientation,Delay,Reached) VALUES "

        ' x5 counts the tuples appended to the multi-row insert, so an empty waypoint set never
        ' runs a bare "VALUES " header.
        x5 = 0

        While Not rsWaypoint.EOF

            ' A null altitude or speed becomes 0 and a null orientation becomes 360, so the value
            ' list never has an empty slot.
            If rsWaypoint.Fields("Way_Alt").Value Is System.DBNull.Value Then a = 0 Else a = rsWaypoint.Fields("Way_Alt").Value
            If rsWaypoint.Fields("Way_Speed").Value Is System.DBNull.Value Then v1 = 0 Else v1 = rsWaypoint.Fields("Way_Speed").Value
            If rsWaypoint.Fields("Orientation").Value Is System.DBNull.Value Then b = 360 Else b = rsWaypoint.Fields("Orientation").Value

            ' With MySQL and extended inserts, each row is appended as "(...)," to one statement.
            ' Otherwise each row is inserted on its own as soon as it is read.
            If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

                strCommandSQL = strCommandSQL & "('" & strNextMissionSequenceNumber & "', '" & strQ(rsWaypoint.Fields("Unit_Group").Value) & "', " & rsWaypoint.Fields("Way_Nbr").Value & ", '" & strQ(rsWaypoint.Fields("Way_Type").Value) & "', " & rsWaypoint.Fields("Way_Y_Axis").Value & ", " & rsWaypoint.Fields("Way_X_Axis").Value & ", " & CStr(a) & ", " & CStr(v1) & ", " & rsWaypoint.Fields("Terrain").Value & ", " & CStr(b) & ", " & CStr(rsWaypoint.Fields("Delay").Value) & ", " & CStr(rsWaypoint.Fields("Reached").Value) & "),"

                x5 = x5 + 1

            Else

                strCommandSQL = "INSERT INTO Waypoints (Mission_Name,Unit_Group,Way_Nbr,Way_Type,Way_Y_Axis,Way_X_Axis,Way_Alt,Way_Speed,Terrain,Orientation,Delay,Reached) VALUES ('" & strNextMissionSequenceNumber & "', '" & strQ(rsWaypoint.Fields("Unit_Group").Value) & "', " & rsWaypoint.Fields("Way_Nbr").Value & ", '" & strQ(rsWaypoint.Fields("Way_Type").Value) & "', " & rsWaypoint.Fields("Way_Y_Axis").Value & ", " & rsWaypoint.Fields("Way_X_Axis").Value & ", " & CStr(a) & ", " & CStr(v1) & ", " & rsWaypoint.Fields("Terrain").Value & ", " & CStr(b) & ", " & CStr(rsWaypoint.Fields("Delay").Value) & ", " & CStr(rsWaypoint.Fields("Reached").Value) & ")"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

            End If

            rsWaypoint.MoveNext()

        End While

        rsWaypoint.Close()

        If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked And x5 > 0 Then

            ' Removes the trailing comma left by the last appended tuple before the single
            ' statement runs.
            strCommandSQL = VB.Left(strCommandSQL, Len(strCommandSQL) - 1)

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        End If

        '*****************************
        '   Update supply levels
        '*****************************

        If CS_Track_Fuel_Consumption = 1 And chkConsumeSupply.Checked Then

            For x4 = 1 To Me.trkAdvanceClock.Value

                subLoadSupplyResources(Me.TreeView.SelectedNode.Index)

                ' Only non-dissolved units with Quantity > 0 use supply. The query is run again
                ' each hour against the prior mission, so fuel written back at the end of one hour
                ' is the starting fuel of the next.
                strSQL = "SELECT * FROM ObjMissionData,Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strPriorMissionName & "' AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND Quantity>0 AND Dissolved = 0;"

                openDBRecordset(Me.TreeView.SelectedNode.Index, rsGroundUnit, strSQL)

                While Not rsGroundUnit.EOF

                    strOBFrom = rsGroundUnit.Fields("Obj_Group_Name").Value
                    strObjectClass = rsGroundUnit.Fields("Object_Class").Value
                    strCUX = rsGroundUnit.Fields("Start_X_Axis").Value
                    strCUY = rsGroundUnit.Fields("Start_Y_Axis").Value
                    x3 = rsGroundUnit.Fields("Quantity").Value
                    strCUNation = rsGroundUnit.Fields("Obj_Nationality").Value

                    dblUnitStrength = dblCUStrength(Me.TreeView.SelectedNode.Index, strOBFrom)

                    intCurrentFuel = rsGroundUnit.Fields(LIB_TAB_FUEL).Value
                    intFuelFreight = rsGroundUnit.Fields("Fuel_Freight").Value

                    x = intIdleSupplyUse(rsGroundUnit.Fields("Object_Class").Value, rsGroundUnit.Fields("Fuel_Capacity").Value)
                    ' Idle use is scaled by unit strength and spread over the mission length. For
                    ' example, strength 0.5, idle use 20 and length 2 give Floor(0.5*20/2) = 5.
                    ' The next line keeps fuel from dropping below 0.
                    x = Math.Floor(dblUnitStrength * x / CS_Mission_Length)

                    intCurrentFuel = Math.Max(0, intCurrentFuel - x)

                    ' Object classes starting with "P" draw from resources rather than from the
                    ' unit record. The airbase is tried first, then a carrier, then off-map, each
                    ' only when the one before returned 0. The amount asked for is Quantity times
                    ' the per-unit use, e.g. 4 aircraft at 5 ask for 20.
                    If VB.Left(strObjectClass, 1) = "P" Then

                        '******************************************************************************
                        '   Aircraft are still on standing patrol and must initiate missions
                        '   Locate their airbase resource from their location and aircraft nationality
                        '******************************************************************************

                        intTransfer = intGetSupplyFromLocalResource(Me.TreeView.SelectedNode.Index, SUPPLY_RESOURCE_AIRBASE, x3 * x, strObjectClass, strCUNation, strCUX, strCUY)

                        If intTransfer = 0 Then intTransfer = intGetSupplyFromLocalResource(Me.TreeView.SelectedNode.Index, SUPPLY_RESOURCE_CARRIER, x3 * x, strObjectClass, strCUNation, strCUX, strCUY)
                        If intTransfer = 0 Then intTransfer = intGetSupplyFromLocalResource(Me.TreeView.SelectedNode.Index, SUPPLY_RESOURCE_OFFMAP, x3 * x, strObjectClass, strCUNation, strCUX, strCUY)

                    Else

                        '*****************************************************
                        '   Get supply for ground units from mission resource
                        '*****************************************************

                        subResupplyUnit(Me.TreeView.SelectedNode.Index, strOBFrom, rsGroundUnit.Fields("Obj_Type").Value, rsGroundUnit.Fields("Unit_Name").Value, rsGroundUnit.Fields("Object_Class").Value, rsGroundUnit.Fields("Morale").Value, rsGroundUnit.Fields("Quantity").Value, rsGroundUnit.Fields("Obj_Nationality").Value, rsGroundUnit.Fields("Start_X_Axis").Value, rsGroundUnit.Fields("Start_Y_Axis").Value, intCurrentFuel, rsGroundUnit.Fields("Fuel_Capacity").Value, intFuelFreight, intDeliveredToResource, intFreight, False)

                        ' Ground units are resupplied from the mission resource. Delivered fuel is
                        ' added but capped at Fuel_Capacity, and delivered freight is subtracted
                        ' but floored at 0. For example, fuel 80 plus 30 delivered with capacity
                        ' 100 gives 100, and freight 10 less 15 gives 0.
                        intCurrentFuel = Math.Min(intCurrentFuel + intDeliveredToResource, rsGroundUnit.Fields("Fuel_Capacity").Value)

                        intFuelFreight = Math.Max(0, intFuelFreight - intFreight)

                        ' The UPDATE matches the prior mission by name and group, which is why the
                        ' next hour's query reads the new fuel and freight.
                        strCliMis = "UPDATE ObjMissionData SET Fuel=" & CStr(intCurrentFuel) & ", Fuel_Freight=" & CStr(intFuelFreight) & " WHERE Mission_Name = '" & strQ(strLastMissionName) & "' AND Obj_Group_Name = '" & strQ(strOBFrom) & "';"

                        ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCliMis, True)

                    End If

                    rsGroundUnit.MoveNext()

                End While

                rsGroundUnit.Close()

                '**********************************************************
                '   Store the mission's remaining resupply freight totals
                '**********************************************************

                subStoreSupplyResources(Me.TreeView.SelectedNode.Index)

            Next

        End If

        ' Unlike the supply query, this one has no Quantity filter. Units with no members left are
        ' still carried into the new mission unless they are dissolved.
        strSQL = "SELECT * FROM ObjMissionData,Object_Specifications WHERE ObjMissionData.Mission_Name = '" & strPriorMissionName & "' AND ObjMissionData.Obj_Type=Object_Specifications.Object_Type AND Dissolved = 0;"

        openDBRecordset(Me.TreeView.SelectedNode.Index, rsGroundUnit, strSQL)

        strCommandSQL = "INSERT INTO ObjMissionData (Mission_Name,Unit_Name,Obj_Group_Name,Obj_Type,Obj_Parent,Obj_Nationality,Transporting_Group,Dissolved,Start_X_Axis,Start_Y_Axis,Start_Orientation,GAttack_X_Axis,GAttack_Y_Axis,Fuel,Fuel_Freight,Skill,Skill0,Skill1,Skill2,Skill3,Quantity,Morale,OnlyAI,Refueling,Penalty,Recon_Percent,Skin,Theatre) VALUES "

        While Not rsGroundUnit.EOF

            ' Refueling is the time still to wait. With both refit options ticked, it is reduced
            ' by the advance and floored at 0; for example, 3 left and a 2-hour advance leave 1.
            x7 = rsGroundUnit.Fields("Refueling").Value

            If x7 > 0 And chkPlaneRefit.Checked And chkAdvanceClockRefit.Checked Then

                '*************************************************
                '   Aircraft were due to land at an airbase reload
                '*************************************************

                x7 = Max(0, x7 - Me.trkAdvanceClock.Value)

            End If

            x6 = rsGroundUnit.Fields("Penalty").Value

            ' Penalty is reduced only once refueling has reached 0, by the number of whole mission
            ' lengths left after the original wait. For example, an advance of 6, Refueling 2 and
            ' length 2 give Floor(4/2) = 2, so a penalty of 3 becomes 1.
            If x6 > 0 And chkPlaneRefit.Checked And chkAdvanceClockRefit.Checked And x7 = 0 Then

                '**********************************************************
                '   Code for replacement of combat losses due to reload
                '**********************************************************

                x5 = Math.Floor((Me.trkAdvanceClock.Value - rsGroundUnit.Fields("Refueling").Value) / CS_Mission_Length)

                x6 = Max(0, x6 - x5)

            End If

            intOSetupTime = rsGroundUnit.Fields("Recon_Percent").Value

            ' With dynamic reconnaissance on and recon not held, the setup time decays by the
            ' advance times a per-class rate, floored at 0. For example, 10 with a 3-hour advance
            ' and a rate of 2 gives 4.
            If intOSetupTime > 0 And CS_Dynamic_Reconnaissance = 1 And Not chkMaintainRecon.Checked Then

                '**********************************************************
                '   Code to reduce the unit's reconnaissance setup time
                '**********************************************************

                intOSetupTime = Max(0, intOSetupTime - Me.trkAdvanceClock.Value * intReconDecayRateByClass(rsGroundUnit.Fields("Object_Class").Value))

            End If

            ' The fuel read here, and Fuel_Freight below, are written as at least 0 in the copied
            ' row. After the supply step, these are the values that step left behind.
            intFuel = rsGroundUnit.Fields(LIB_TAB_FUEL).Value

            If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

                ' Refueling, Penalty and Recon_Percent take the adjusted x7, x6 and intOSetupTime.
                ' The other unit columns are copied as read, and Theatre comes from the user's
                ' settings rather than from the prior row.
                strCommandSQL = strCommandSQL & "('" & strNextMissionSequenceNumber & "', '" & strEncodeQ(rsGroundUnit.Fields("Unit_Name").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Group_Name").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Type").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Parent").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Nationality").Value) & "', '" & strQ(rsGroundUnit.Fields("Transporting_Group").Value) & "', " & rsGroundUnit.Fields("Dissolved").Value & ", " & rsGroundUnit.Fields("Start_X_Axis").Value & ", " & rsGroundUnit.Fields("Start_Y_Axis").Value & ", " & rsGroundUnit.Fields("Start_Orientation").Value & ", " & rsGroundUnit.Fields("GAttack_X_Axis").Value & ", " & rsGroundUnit.Fields("GAttack_Y_Axis").Value & ", " & CStr(Math.Max(intFuel, 0)) & ", " & CStr(Math.Max(rsGroundUnit.Fields("Fuel_Freight").Value, 0)) & ", " & rsGroundUnit.Fields("Skill").Value & ", " & rsGroundUnit.Fields("Skill0").Value & "," & rsGroundUnit.Fields("Skill1").Value & "," & rsGroundUnit.Fields("Skill2").Value & "," & rsGroundUnit.Fields("Skill3").Value & "," & rsGroundUnit.Fields("Quantity").Value & "," & rsGroundUnit.Fields("Morale").Value & "," & rsGroundUnit.Fields("OnlyAI").Value & "," & x7 & "," & x6 & "," & intOSetupTime & ", '" & strQ(rsGroundUnit.Fields("Skin").Value) & "', '" & User(Me.TreeView.SelectedNode.Index).TxtTheatre & "'),"

            Else

                strCommandSQL = "INSERT INTO ObjMissionData (Mission_Name,Unit_Name,Obj_Group_Name,Obj_Type,Obj_Parent,Obj_Nationality,Transporting_Group,Dissolved,Start_X_Axis,Start_Y_Axis,Start_Orientation,GAttack_X_Axis,GAttack_Y_Axis,Fuel,Fuel_Freight,Skill,Skill0,Skill1,Skill2,Skill3,Quantity,Morale,OnlyAI,Refueling,Penalty,Recon_Percent,Skin,Theatre) VALUES ('" & strNextMissionSequenceNumber & "', '" & strEncodeQ(rsGroundUnit.Fields("Unit_Name").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Group_Name").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Type").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Parent").Value) & "', '" & strQ(rsGroundUnit.Fields("Obj_Nationality").Value) & "', '" & strQ(rsGroundUnit.Fields("Transporting_Group").Value) & "', " & rsGroundUnit.Fields("Dissolved").Value & ", " & rsGroundUnit.Fields("Start_X_Axis").Value & ", " & rsGroundUnit.Fields("Start_Y_Axis").Value & ", " & rsGroundUnit.Fields("Start_Orientation").Value & ", " & rsGroundUnit.Fields("GAttack_X_Axis").Value & ", " & rsGroundUnit.Fields("GAttack_Y_Axis").Value & ", " & CStr(Math.Max(intFuel, 0)) & ", " & CStr(Math.Max(rsGroundUnit.Fields("Fuel_Freight").Value, 0)) & ", " & rsGroundUnit.Fields("Skill").Value & ", " & rsGroundUnit.Fields("Skill0").Value & "," & rsGroundUnit.Fields("Skill1").Value & "," & rsGroundUnit.Fields("Skill2").Value & "," & rsGroundUnit.Fields("Skill3").Value & "," & rsGroundUnit.Fields("Quantity").Value & "," & rsGroundUnit.Fields("Morale").Value & "," & rsGroundUnit.Fields("OnlyAI").Value & "," & x7 & "," & x6 & "," & intOSetupTime & ", '" & strQ(rsGroundUnit.Fields("Skin").Value) & "', '" & User(Me.TreeView.SelectedNode.Index).TxtTheatre & "')"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

            End If

            rsGroundUnit.MoveNext()

        End While

        rsGroundUnit.Close()


        If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

            ' Removes the trailing comma of the last tuple so the combined insert is a single
            ' valid statement.
            strCommandSQL = VB.Left(strCommandSQL, Len(strCommandSQL) - 1)

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        End If

        '*****************************
        '   Combined Unit Status table
        '*****************************

        strSQL = "SELECT * FROM Combined_Unit_Status WHERE Mission = '" & strPriorMissionName & "';"

        openDBRecordset(Me.TreeView.SelectedNode.Index, rsCUSR, strSQL)

        ' Combined unit status rows are copied with the current map and the new mission name;
        ' strengths and the twelve member slots keep their prior values.
        strCommandSQL = "INSERT INTO Combined_Unit_Status (Map, Mission, Unit_Group, Object_Type, Class, Nation, Max_Strength, Current_Strength, Member1, Member2, Member3, Member4, Member5, Member6, Member7, Member8, Member9, Member10, Member11, Member12) VALUES "

        ' x1 counts the rows read, so the combined insert runs only when at least one tuple was
        ' appended.
        x1 = 0

        While Not rsCUSR.EOF

            x1 = x1 + 1

            If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

                strCommandSQL = strCommandSQL & "('" & strThisMissionMap & "', '" & strNextMissionSequenceNumber & "', '" & strQ(rsCUSR.Fields("Unit_Group").Value) & "', '" & strQ(rsCUSR.Fields("Object_Type").Value) & "', '" & strQ(rsCUSR.Fields("Class").Value) & "', '" & strQ(rsCUSR.Fields("Nation").Value) & "', " & rsCUSR.Fields("Max_Strength").Value & ", " & rsCUSR.Fields("Current_Strength").Value & ", '" & strQ(rsCUSR.Fields("Member1").Value) & "', '" & strQ(rsCUSR.Fields("Member2").Value) & "', '" & strQ(rsCUSR.Fields("Member3").Value) & "', '" & strQ(rsCUSR.Fields("Member4").Value) & "', '" & strQ(rsCUSR.Fields("Member5").Value) & "', '" & strQ(rsCUSR.Fields("Member6").Value) & "', '" & strQ(rsCUSR.Fields("Member7").Value) & "', '" & strQ(rsCUSR.Fields("Member8").Value) & "', '" & strQ(rsCUSR.Fields("Member9").Value) & "', '" & strQ(rsCUSR.Fields("Member10").Value) & "', '" & strQ(rsCUSR.Fields("Member11").Value) & "', '" & strQ(rsCUSR.Fields("Member12").Value) & "'),"

            Else

                ' Here the row is appended to the header and executed, then the header is restored
                ' for the next row, so each row runs as its own statement.
                strCommandSQL = strCommandSQL & "('" & strThisMissionMap & "', '" & strNextMissionSequenceNumber & "', '" & strQ(rsCUSR.Fields("Unit_Group").Value) & "', '" & strQ(rsCUSR.Fields("Object_Type").Value) & "', '" & strQ(rsCUSR.Fields("Class").Value) & "', '" & strQ(rsCUSR.Fields("Nation").Value) & "', " & rsCUSR.Fields("Max_Strength").Value & ", " & rsCUSR.Fields("Current_Strength").Value & ", '" & strQ(rsCUSR.Fields("Member1").Value) & "', '" & strQ(rsCUSR.Fields("Member2").Value) & "', '" & strQ(rsCUSR.Fields("Member3").Value) & "', '" & strQ(rsCUSR.Fields("Member4").Value) & "', '" & strQ(rsCUSR.Fields("Member5").Value) & "', '" & strQ(rsCUSR.Fields("Member6").Value) & "', '" & strQ(rsCUSR.Fields("Member7").Value) & "', '" & strQ(rsCUSR.Fields("Member8").Value) & "', '" & strQ(rsCUSR.Fields("Member9").Value) & "', '" & strQ(rsCUSR.Fields("Member10").Value) & "', '" & strQ(rsCUSR.Fields("Member11").Value) & "', '" & strQ(rsCUSR.Fields("Member12").Value) & "');"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

                strCommandSQL = "INSERT INTO Combined_Unit_Status (Map, Mission, Unit_Group, Object_Type, Class, Nation, Max_Strength, Current_Strength, Member1, Member2, Member3, Member4, Member5, Member6, Member7, Member8, Member9, Member10, Member11, Member12) VALUES "

            End If

            rsCUSR.MoveNext()

        End While

        rsCUSR.Close()

        If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked And x1 > 0 Then

            strCommandSQL = VB.Left(strCommandSQL, Len(strCommandSQL) - 1)

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        End If

        '*****************************
        '   Combined Unit Losses table
        '*****************************

        strSQL = "SELECT * FROM Combined_Unit_Losses WHERE Mission = '" & strPriorMissionName & "';"

        openDBRecordset(Me.TreeView.SelectedNode.Index, rsCUL, strSQL)

        ' Losses follow the same pattern as the status rows: one combined statement for MySQL with
        ' extended inserts, otherwise one statement per row.
        strCommandSQL = "INSERT INTO Combined_Unit_Losses (Map, Mission, Unit_Group, Object_Type, Member, Nation) VALUES "

        x1 = 0

        While Not rsCUL.EOF

            x1 = x1 + 1

            If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

                strCommandSQL = strCommandSQL & "('" & strThisMissionMap & "', '" & strNextMissionSequenceNumber & "', '" & strQ(rsCUL.Fields("Unit_Group").Value) & "', '" & strQ(rsCUL.Fields("Object_Type").Value) & "', '" & strQ(rsCUL.Fields("Member").Value) & "', '" & strQ(rsCUL.Fields("Nation").Value) & "'),"

            Else

                strCommandSQL = strCommandSQL & "('" & strThisMissionMap & "', '" & strNextMissionSequenceNumber & "', '" & strQ(rsCUL.Fields("Unit_Group").Value) & "', '" & strQ(rsCUL.Fields("Object_Type").Value) & "', '" & strQ(rsCUL.Fields("Member").Value) & "', '" & strQ(rsCUL.Fields("Nation").Value) & "');"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

                strCommandSQL = "INSERT INTO Combined_Unit_Losses (Map, Mission, Unit_Group, Object_Type, Member, Nation) VALUES "

            End If

            rsCUL.MoveNext()

        End While

        rsCUL.Close()

        If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked And x1 > 0 Then

            ' Removes the trailing comma before the combined losses insert runs.
            strCommandSQL = VB.Left(strCommandSQL, Len(strCommandSQL) - 1)

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        End If

        ProgressBarPerformStep()
        ProgressBarLabel("Updating calendar ...")

        ' The calendar entry stores Mis_Time as the advanced time formatted "HH.mm" and read as a
        ' number, so 14:00 is stored as 14. Duration is written as 0 and Mis_Commencement as
        ' "clock advanced".
        strCommandSQL = "INSERT INTO MissionData (Mission_Name,Duration,Mis_Time,Host,Theatre,Map,Mis_Date,Mis_Commencement) " & "VALUES ('" & strNextMissionSequenceNumber & "',0," & CDbl(Format(dtCurrentMissionTime, "HH.mm")) & ",'" & User(Me.TreeView.SelectedNode.Index).TxtHost & "', '" & User(Me.TreeView.SelectedNode.Index).TxtTheatre & "', '" & User(Me.TreeView.SelectedNode.Index).strLoadedSector & "', '" & Format(dtCurrentMissionTime, strMissionDateFormat) & "', 'clock advanced')"

        ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        Dim dtTimeEnded As Date = Now()
        ' Elapsed time is passed to the campaign status in whole seconds, with CInt rounding
        ' TotalSeconds.
        t = dtTimeEnded.Subtract(dtTimeStarted)
        subUpdateCampaignStatus(Me.TreeView.SelectedNode.Index, User(Me.TreeView.SelectedNode.Index).strLoadedSector, "ClockAdvance", DT2SN(dtCurrentMissionTime), "ClockAdvance", CInt(t.TotalSeconds))

        ' Task forces are keyed one mission length ahead of their mission's start. For example,
        ' start 06:00, length 2 and an advance of 3 read the rows for 08:00 and copy them under
        ' 11:00.
        strCurrentPeriod = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtThisMissionDateTime))
        strCurrentMissionCommenced = DT2SN(DateAdd(DateInterval.Hour, CS_Mission_Length, dtCurrentMissionTime))

        '***********************
        '   Update task forces
        '***********************

        strSQL = "SELECT * FROM Task_Forces WHERE Mission_Sequence = '" & strCurrentPeriod & "';"

        openDBRecordset(Me.TreeView.SelectedNode.Index, rsForces, strSQL)

        strCommandSQL = "INSERT INTO Task_Forces (Map, Mission_Sequence, Task_Force_Name, Unit_Group_Name, Task_Force_Rank, Nationality) VALUES "

        x1 = 0

        While Not rsForces.EOF

            x1 = x1 + 1

            If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And chkUseExtendedInserts.Checked Then

                ' Map is taken from each stored row rather than from strThisMissionMap; only
                ' Mission_Sequence changes in the copy.
                strCommandSQL = strCommandSQL & "('" & strQ(rsForces.Fields("Map").Value) & "', '" & strCurrentMissionCommenced & "', '" & strQ(rsForces.Fields("Task_Force_Name").Value) & "', '" & strQ(rsForces.Fields("Unit_Group_Name").Value) & "', '" & strQ(rsForces.Fields("Task_Force_Rank").Value) & "', '" & strQ(rsForces.Fields("Nationality").Value) & "'),"

            Else

                strCommandSQL = "INSERT INTO Task_Forces (Map, Mission_Sequence, Task_Force_Name, Unit_Group_Name, Task_Force_Rank, Nationality) VALUES ('" & strQ(rsForces.Fields("Map").Value) & "', '" & strCurrentMissionCommenced & "', '" & strQ(rsForces.Fields("Task_Force_Name").Value) & "', '" & strQ(rsForces.Fields("Unit_Group_Name").Value) & "', '" & strQ(rsForces.Fields("Task_Force_Rank").Value) & "', '" & strQ(rsForces.Fields("Nationality").Value) & "')"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

            End If

            rsForces.MoveNext()

        End While

        rsForces.Close()

        If User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql" And x1 > 0 And chkUseExtendedInserts.Checked Then

            strCommandSQL = VB.Left(strCommandSQL, Len(strCommandSQL) - 1)

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCommandSQL, True)

        End If

        '**************************************************************
        '   Add ship damage status if required
        '**************************************************************

        strSQL = "SELECT * FROM ObjMissionData, Object_Specifications, Ship_Damage_Status WHERE ObjMissionData.Mission_Name = '" & strPriorMissionName & "' AND ObjMissionData.Mission_Name = Ship_Damage_Status.Mission_Name AND ObjMissionData.Obj_Group_Name = Ship_Damage_Status.Ship_Unit AND ObjMissionData.Obj_Nationality = Ship_Damage_Status.Ship_Nation AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND LEFT(Object_Specifications.Object_Class,1) = 'S';"

        ' Only ships, meaning object classes starting with "S", that have a damage record in the
        ' prior mission are read.
        openDBRecordset(Me.TreeView.SelectedNode.Index, rs5, strSQL)

        While Not rs5.EOF

            strOBFrom = rs5.Fields("Obj_Group_Name").Value
            strCUNation = rs5.Fields("Ship_Nation").Value

            dblObjDamageTotal = rs5.Fields("Total_Damage").Value

            dblObjDamageHullTL1 = rs5.Fields("Hull1").Value
            dblObjDamageHullTL2 = rs5.Fields("Hull2").Value
            dblObjDamageHullTL3 = rs5.Fields("Hull3").Value
            dblObjDamageGunsTL = rs5.Fields("Guns").Value

            dblObjFuelAvailable = rs5.Fields(LIB_TAB_FUEL).Value
            dblObjFuelMax = rs5.Fields("Fuel_Capacity").Value
            ' dblOFuel starts at the current fuel. If the repair call leaves it unchanged, it
            ' equals dblObjFuelAvailable and no fuel update is made.
            dblOFuel = dblObjFuelAvailable

            ' The repair is given the advance in hours along with the current damage and fuel. Its
            ' results are read afterward from dblOBArmourTotal, the dblOD values and dblOFuel.
            subRepairShipDamage(Me.trkAdvanceClock.Value, dblObjDamageTotal, dblObjDamageHullTL1, dblObjDamageHullTL2, dblObjDamageHullTL3, dblObjDamageGunsTL, dblObjFuelAvailable, dblObjFuelMax, dblOBArmourTotal, dblODHull1TL, dblODHull2TL, dblODHull3TL, dblODGunsTL, dblOFuel)

            '******************************
            '   Update fuel levels
            '******************************

            If CS_Track_Fuel_Consumption = 1 And dblOFuel < dblObjFuelAvailable Then

                ' This UPDATE targets the new mission's row, which exists only because
                ' ObjMissionData was copied earlier in this method. Fuel is floored at 0.
                strCliMis = "UPDATE ObjMissionData SET Fuel = " & CStr(Math.Max(0, CInt(dblOFuel))) & " WHERE Obj_Group_Name = '" & strQ(strOBFrom) & "' AND Mission_Name = '" & strNextMissionSequenceNumber & "' AND Obj_Nationality = '" & strQ(strCUNation) & "';"

                ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCliMis, True)

            End If

            ' The repaired values from subRepairShipDamage, not the prior damage, are stored for
            ' the new mission.
            strCliMis = "INSERT INTO Ship_Damage_Status (Mission_Name,Ship_Unit,Ship_Type,Ship_Nation,Total_Damage,Hull1,Hull2,Hull3,Guns) VALUES ('" & strNextMissionSequenceNumber & "', " & "'" & strQ(rs5.Fields("Ship_Unit").Value) & "', " & "'" & strQ(rs5.Fields("Ship_Type").Value) & "', " & "'" & strQ(rs5.Fields("Ship_Nation").Value) & "', " & CStr(dblOBArmourTotal) & ", " & CStr(dblODHull1TL) & ", " & CStr(dblODHull2TL) & ", " & CStr(dblODHull3TL) & ", " & CStr(dblODGunsTL) & ");"

            ExecuteDBCommand(Me.TreeView.SelectedNode.Index, strCliMis, True)

            rs5.MoveNext()

        End While

        rs5.Close()

        ProgressBarValue(1)
        ProgressBarHide()

        '***************************************************************************************
        '   Call the Web Service if one exists
        '***************************************************************************************

        isExecuteWebService(Me.TreeView.SelectedNode.Index)


        Me.cmdDoAdvanceClock.Enabled = True
        Me.trkAdvanceClock.Enabled = True

        ' After the advance, the status text previews the next advance of the same size, from the
        ' newly reached time to that many hours later.
        dtThisMissionDateTime = dtCurrentMissionTime
        dtCurrentMissionTime = DateAdd(DateInterval.Hour, Me.trkAdvanceClock.Value, dtThisMissionDateTime)

        txtStatus.Text = "Advance clock from " & Format(dtThisMissionDateTime, "HH:mm on d MMM yyyy") & " to " & Format(dtCurrentMissionTime, "HH:mm on d MMM yyyy")
        ' The status bar shows the sector and the newly reached campaign time and date.
        StatusLabel.Text = User(Me.TreeView.SelectedNode.Index).strLoadedSector & " Campaign, Date " & Format(dtThisMissionDateTime, "HH:mm") & " hours " & Format(dtThisMissionDateTime, strMissionDateFormat)

        CursorDefault()

        TabCO.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Nothing and DBNull both become an empty string, so a null column is written as ''. Any other
    ''' value is passed to strEncodeQ. For example, a null Member5 is inserted as ''.
    ''' </summary>
    Private Function strQ(ByVal v As Object) As String

        If v Is Nothing OrElse v Is System.DBNull.Value Then Return ""

        Return strEncodeQ(v)

    End Function

End Class
