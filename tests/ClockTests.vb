''' <summary>Advance the clock, flush the database, remove missions in progress.</summary>
<Collection("program")>
Public Class ClockTests
    ''' <summary>The test campaign imported with the Initialize button, with fuel tracking, refit delays and recon decay on.</summary>
    Private Shared Function Initialized() As frmMain
        ResetDatabase("tests/data/campaign.sql")
        ' One Commander_System row turns on fuel tracking, dynamic recon, refit delays and fog of
        ' war, with decay rate 10 and idle armour use 100; the UPDATE then sets the initial fuel
        ' loads and reserves.
        Mysql("INSERT INTO Commander_System (Campaign_ID, Track_Fuel_Consumption, Dynamic_Reconnaissance, Plane_Refit_Delays, Fog_Of_War, Global_Recon_Decay_Rate, Recon_Rate_P, Global_Fuel_Consumption_Multiplier, Idle_Armour_Use) VALUES (1, 1, 1, 1, 1, 10, 10, 10, 100);" &
              "UPDATE Commander_System SET Initial_Allied_Unit_Fuel_Load = 50, Initial_Axis_Unit_Fuel_Load = 75, Initial_Allied_Fuel_Reserves = 100000, Initial_Axis_Fuel_Reserves = 80000;")
        Dim main As frmMain = StartProgram()
        Ui(Sub()
               main.txtHost.Text = "TestHost"
               main.txtTheatre.Text = "TestTheatre"
               ' Queued before the click, so the watchdog types this path into the file dialog
               ' that the import opens.
               Answers.Enqueue("file:" & RepoPath("tests/data/template/TestCampaign.mis"))
               main.cmdImportLog.PerformClick()
           End Sub)
        ' Any message box during initialization is recorded in Messages, and it fails the setup
        ' here.
        Assert.Empty(Messages)
        Return main
    End Function

    ''' <summary>
    ''' Both arguments go into the SQL as written, so table can also be a derived table with an
    ''' alias, as the duplicate check below uses.
    ''' </summary>
    Private Shared Function Count(ByVal table As String, ByVal where As String) As Integer
        Return CInt(Scalar("SELECT COUNT(*) FROM " & table & " WHERE " & where))
    End Function

    <Fact>
    Public Sub AdvanceTenThenThreeHoursOverMidnight()
        Dim main As frmMain = Initialized()
        ' 12:00 on 15 Jun plus 10 and then 3 hours gives 01:00 on 16 Jun, hence sequence
        ' 194206160100.
        Const NEXT_MISSION As String = "Mission_Name = 'SE-TestTheatre-194206160100.mis'"
        ' Rows of 16 Jun in which any of the four outlooks is still 'undefined'.
        Const UNDEFINED_16_JUN As String = "Sequence_Number LIKE '19420616%' AND 'undefined' IN (Axis_Outlook_6hr, Axis_Outlook_24hr, Allied_Outlook_6hr, Allied_Outlook_24hr)"
        Try
            ' The initialized mission (12:00) with a refitting flight, a damaged ship, a loss of a combined unit, a task force; the import stored the train.
            Mysql("UPDATE ObjMissionData SET Refueling = 3, Penalty = 12, Recon_Percent = 50 WHERE Obj_Group_Name = 'r0100';" &
                  "UPDATE Ship_Damage_Status SET Total_Damage = 0.5;" &
                  "INSERT INTO Combined_Unit_Losses (Map, Mission, Unit_Group, Object_Type, Nation, Member) VALUES ('TestMap', 'TestCampaign.mis', 'rT000', 'BT7', 'r', 'X');" &
                  "INSERT INTO Task_Forces VALUES ('TestMap', '194206151300', 'TF1', 'gSCR002', '1', 'g');")
            ' Before the advance, every hour of 16 Jun (24 rows) is undefined.
            Assert.Equal(24, Count("Sector_Weather", UNDEFINED_16_JUN))   ' the next day's outlooks come with the 23:00 step
            Ui(Sub()
                   main.chkUseExtendedInserts.Checked = False   ' as the shipped settings file has it
                   main.chkConsumeSupply.Checked = True
                   main.chkAdvanceClockRefit.Checked = True
                   main.chkMaintainRecon.Checked = False
                   ' Two steps make the second one cross midnight: 12:00 to 22:00, then 22:00 to
                   ' 01:00.
                   For Each hours As Integer In {10, 3}
                       ' Reselected on each step; the check on the next line proves the tab opens
                       ' here, which is what the check after the build contrasts with.
                       main.TabCO.SelectedTab = main.TabCO.TabPages("Clock")
                       Assert.Equal("Clock", main.TabCO.SelectedTab.Name)
                       main.trkAdvanceClock.Value = hours
                       main.cmdDoAdvanceClock.PerformClick()
                   Next
               End Sub)
            Assert.Empty(Messages)
            Assert.Equal("16 Jun 1942|1|clock advanced", CStr(Scalar("SELECT CONCAT(Mis_Date, '|', Mis_Time, '|', Mis_Commencement) FROM MissionData WHERE " & NEXT_MISSION)))
            ' Refit 3 h and penalty 12 over 13 h, recon decay 10 per hour; the tank's idle use empties it.
            Assert.Equal("0|2|0", CStr(Scalar("SELECT CONCAT(Refueling, '|', Penalty, '|', Recon_Percent) FROM ObjMissionData WHERE Obj_Group_Name = 'r0100' AND " & NEXT_MISSION)))
            Assert.Equal(0, CInt(Scalar("SELECT Fuel FROM ObjMissionData WHERE Obj_Group_Name = 'rT000' AND " & NEXT_MISSION)))
            Assert.Equal(7, Count("ObjMissionData", NEXT_MISSION))
            ' The expected value is 0.13 below the 0.5 set above, compared to 6 decimal places.
            Assert.Equal(0.37, CDbl(Scalar("SELECT Total_Damage FROM Ship_Damage_Status WHERE " & NEXT_MISSION)), 6)
            ' The train stored at import is carried into the new mission with strength 3.
            Assert.Equal(1, Count("Combined_Unit_Status", "Mission = 'SE-TestTheatre-194206160100.mis' AND Class = 'Train' AND Current_Strength = 3"))
            ' The loss row inserted under TestCampaign.mis is found under the new mission name.
            Assert.Equal(1, Count("Combined_Unit_Losses", "Mission = 'SE-TestTheatre-194206160100.mis' AND Member = 'X'"))
            ' The task force recorded at 13:00 on 15 Jun is moved to 02:00 on 16 Jun, one hour
            ' after the new 01:00 time.
            Assert.Equal(1, Count("Task_Forces", "Mission_Sequence = '194206160200'"))
            ' The newest Sector_Status row records the clock advance.
            Assert.Equal("194206160100 ClockAdvance", CStr(Scalar("SELECT CONCAT(Campaign_Sequence, ' ', Campaign_Status) FROM Sector_Status ORDER BY Campaign_Counter DESC")))
            ' The weather was extended over midnight once, without a sequence number written twice.
            Assert.Equal(0, Count("(SELECT Sequence_Number FROM Sector_Weather GROUP BY Sequence_Number HAVING COUNT(*) > 1) d", "1=1"))
            ' After the advance, the weather runs to 23:00 on 17 Jun.
            Assert.Equal("194206172300", CStr(Scalar("SELECT MAX(Sequence_Number) FROM Sector_Weather")))
            ' Every outlook of 16 Jun is now filled.
            Assert.Equal(0, Count("Sector_Weather", UNDEFINED_16_JUN))

            ' The next build starts one mission length after the new time; then the Clock tab does not open.
            Ui(Sub()
                   main.cmdBuildMission.PerformClick()
                   main.TabCO.SelectedTab = main.TabCO.TabPages("Clock")
                   Assert.NotEqual("Clock", main.TabCO.SelectedTab.Name)
               End Sub)
            ' The build takes the 02:00 sequence, one hour after the advanced time.
            Assert.Equal("194206160200 Built", CStr(Scalar("SELECT CONCAT(Campaign_Sequence, ' ', Campaign_Status) FROM Sector_Status ORDER BY Campaign_Counter DESC")))
        Finally
            QuitProgram()
        End Try
    End Sub

    <Fact>
    Public Sub FlushDatabaseOnlyWhenConfirmed()
        Dim main As frmMain = Initialized()
        Try
            ' A notice row, so that the flush can be seen to empty Campaign_Notices as well.
            Mysql("INSERT INTO Campaign_Notices (Map, Sequence_Number, Nationality, Notice) VALUES ('TestMap', '194206151200', 'r', 'A notice of this campaign.');")
            Ui(Sub()
                   ' Cancelling the confirmation must leave the single MissionData row in place.
                   Answers.Enqueue("cmdCancel")
                   main.cmdFlushDatabaseOK.PerformClick()
               End Sub)
            Assert.Equal(1, Count("MissionData", "1=1"))
            Ui(Sub()
                   Answers.Enqueue("cmdOK")
                   main.cmdFlushDatabaseOK.PerformClick()
                   ' After the confirmed flush, the profile shows no campaign and the Host box is
                   ' ready for a new one.
                   Assert.False(User(0).IsCampaignInitialized)
                   Assert.Equal("DB01", main.TreeView.Nodes(0).Text)
                   Assert.True(main.txtHost.Enabled AndAlso main.txtHost.Focused)
                   Assert.Contains("No current campaign", main.TextBoxMes.Text)
               End Sub)
            Assert.Empty(Messages)
            For Each table As String In {"MissionData", "ObjMissionData", "Waypoints", "Sector_Status", "Sector_Weather", "Control_Points", "Campaign_Notices"}
                Assert.Equal(0, Count(table, "1=1"))
            Next
            ' Reference data such as Object_Specifications survives the flush.
            Assert.NotEqual(0, Count("Object_Specifications", "1=1"))
        Finally
            QuitProgram()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveInProgressOnlyWhenConfirmed()
        Dim main As frmMain = Initialized()
        Try
            ' Marks one waypoint of rT000 as reached, to tell apart what the removal keeps.
            Mysql("UPDATE Waypoints SET Reached = 1 WHERE Way_Nbr = 0 AND Unit_Group = 'rT000'")
            Ui(Sub()
                   Answers.Enqueue("cmdCancel")
                   main.cmdFlushIP.PerformClick()
               End Sub)
            ' Cancel leaves all six waypoints.
            Assert.Equal(6, Count("Waypoints", "1=1"))
            Ui(Sub()
                   Answers.Enqueue("cmdOK")
                   main.cmdFlushIP.PerformClick()
               End Sub)
            Assert.Empty(Messages)
            ' Only the reached waypoint is left.
            Assert.Equal(1, Count("Waypoints", "Reached = 1"))
            ' The confirmed removal deletes every waypoint except the reached one.
            Assert.Equal(1, Count("Waypoints", "1=1"))
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
