''' <summary>
''' The jobs on a profile switched to the MS Access stand-in file (SQLite, made from
''' db/schema.sql), through their Access SQL branches.
''' </summary>
<Collection("program")>
Public Class AccessTests
    ''' <summary>
    ''' The path is fixed in the temp folder. The test deletes it first, hands it to the program
    ''' through the queued folder answer, and expects it back in the connection text.
    ''' </summary>
    Private Shared ReadOnly Mdb As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-access-test.mdb")

    ''' <summary>Runs SQL text, then files, on the stand-in file with the sqlite3 client.</summary>
    Private Shared Sub Sqlite(ByVal sql As String, ParamArray files As String())
        ' The files are read first and sql is appended after them, so the schema and data exist
        ' before the extra statements run. An empty sql runs only the files.
        Dim text As New Text.StringBuilder()
        For Each f As String In files
            text.Append(IO.File.ReadAllText(RepoPath(f))).Append(vbLf)
        Next
        Using p As Process = Process.Start(New ProcessStartInfo("sqlite3", Mdb) With {.RedirectStandardInput = True, .RedirectStandardError = True, .UseShellExecute = False})
            p.StandardInput.Write(text.Append(sql).ToString())
            p.StandardInput.Close()
            ' Standard error is read to its end before WaitForExit, so the client cannot block on
            ' a full pipe. Any error text fails the call, even when the exit code is 0.
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 OrElse err <> "" Then Throw New Exception("sqlite3: " & err)
        End Using
    End Sub

    ''' <summary>
    ''' The campaign cycle on the stand-in file, as the tests on MariaDB run it: Initialize Campaign, the
    ''' orders, Build Next Mission, Analyze Last Mission with the test log, Advance Clock, Flush Database.
    ''' </summary>
    <Fact>
    Public Sub CampaignCycleOnTheAccessStandIn()
        ' The file is deleted first so that sqlite3 builds a new one. IO.File.Delete does not
        ' throw when the file is missing.
        IO.File.Delete(Mdb)
        ' Because of the order in Sqlite, this INSERT runs after db/schema.sql and
        ' tests/data/campaign.sql have been loaded into the new file.
        Sqlite("INSERT INTO Commander_System (Campaign_ID, Informationals, Track_Fuel_Consumption, Allied_AI_Skill, Axis_AI_Skill, " &
               "Initial_Allied_Unit_Fuel_Load, Initial_Axis_Unit_Fuel_Load, Initial_Allied_Infrastructure_Fuel_Load, Initial_Axis_Infrastructure_Fuel_Load, Initial_Allied_Fuel_Reserves, Initial_Axis_Fuel_Reserves, " &
               "Aircraft_Breakdown_Rate_Allied, Aircraft_Breakdown_Rate_Axis, Allied_Vehicle_Breakdown_Rate, Axis_Vehicle_Breakdown_Rate, " &
               "CGM_Armour_Allied) VALUES (1, 1, 1, 6, 6, 50, 75, 500, 750, 100000, 80000, 0, 0, 0, 0, 3);",
               "db/schema.sql", "tests/data/campaign.sql")
        ' ResetDatabase is called without a file here, unlike AnalyzeTests.Built, which loads
        ' campaign.sql through it.
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   main.TabCO.SelectedTab = main.Database
                   ' The Access radio is chosen before the folder button, and the answer for that
                   ' button is queued before its click so that it is waiting when asked for.
                   main.radioMSAccess.PerformClick()
               End Sub)
            Answers.Enqueue("file:" & Mdb)
            Ui(Sub() main.cmdMSAccessDBFolder.PerformClick())
            Ui(Sub()
                   main.cmdDatabaseConnection.PerformClick()
                   Assert.Equal("Testing MSAccess/ADO connection: opening ... reading ... writing ... deleting ... closing ... successful!", main.labelConnectionResult.Text)
                   main.TabCO.SelectedIndex = 0       ' the job buttons' tab
                   main.txtHost.Text = "TestHost"
                   main.txtTheatre.Text = "TestTheatre"
                   Answers.Enqueue("file:" & RepoPath("tests/data/template/TestCampaign.mis"))
                   main.cmdImportLog.PerformClick()
                   ' The map mission is copied into the profile's mission folder, replacing a copy
                   ' left by an earlier run.
                   IO.File.Copy(RepoPath("tests/data/TestMap_HWY.mis"), IO.Path.Combine(User(0).txtMissionFolder, "TestMap_HWY.mis"), True)
               End Sub)
            Assert.Equal({"A new campaign has been created for Sector TestMap, Theatre 'TestTheatre' (with 3 missions in progress). Check the situation map in the MP."}, Messages)
            Messages.Clear()
            Sqlite("", "tests/data/orders.sql")
            Ui(Sub() main.cmdBuildMission.PerformClick())
            Assert.Single(Messages)
            Assert.StartsWith("Mission 'SE-TestTheatre-194206151300' is built and ready to be hosted.", Messages(0))
            Ui(Sub() Assert.Equal("MSAccess (" & Mdb & ")", main.TxtdbConnection.Text))
            Assert.Equal("Built", Scalar("SELECT Campaign_Status FROM Sector_Status WHERE Campaign_Sequence = '194206151300'"))
            Assert.Equal(7, CInt(Scalar("SELECT COUNT(*) FROM ObjMissionData")))
            AnalyzeTests.WriteLog("SE-TestTheatre-194206151300")
            Messages.Clear()
            Ui(Sub() main.cmdAnalyzeLastMission.PerformClick())
            Assert.Equal({"The latest campaign mission for Sector TestMap, Theatre 'TestTheatre' has been analyzed. There are 0 missions in progress. Check the situation map in the MP."}, Messages)
            Assert.Equal("150", CStr(Scalar("SELECT Pilot_Score FROM Pilot_Scores WHERE Pilot_Name = 'TestPilot'")))
            Ui(Sub()
                   main.TabCO.SelectedTab = main.TabCO.TabPages("Clock")
                   ' The clock moves 3 hours: the sequence 194206151300 (13:00) becomes
                   ' 194206151600 (16:00), which is the Campaign_Sequence asserted next.
                   main.trkAdvanceClock.Value = 3
                   main.cmdDoAdvanceClock.PerformClick()
               End Sub)
            Assert.Equal("ClockAdvance", Scalar("SELECT Campaign_Status FROM Sector_Status WHERE Campaign_Sequence = '194206151600'"))
            Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Combined_Unit_Status WHERE Mission = 'SE-TestTheatre-194206151600.mis'")))
            Ui(Sub()
                   ' The cmdOK answer is queued inside the same Ui call, before the click, so the
                   ' flush confirmation finds it.
                   Answers.Enqueue("cmdOK")
                   main.cmdFlushDatabaseOK.PerformClick()
               End Sub)
            ' The flush gives two messages. Only the second, the removal report, is checked.
            Assert.Equal(2, Messages.Count)
            Assert.Equal("All campaign-related data has been removed. ", Messages(1))
            Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM MissionData")))
        Finally
            ' The program is quit in Finally, so a failed assertion does not leave it running for
            ' the next test.
            QuitProgram()
        End Try
    End Sub
End Class
