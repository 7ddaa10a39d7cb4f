''' <summary>Analyze Last Mission, and the analyzer rules it rests on.</summary>
<Collection("program")>
Public Class AnalyzeTests
    ''' <summary>
    ''' The first build names its mission "SE-" &amp; theatre &amp; "-" &amp; sequence. The next
    ''' build, one hour later, gives SE-TestTheatre-194206151400.
    ''' </summary>
    Private Const Mission As String = "SE-TestTheatre-194206151300"

    ''' <summary>The campaign of tests/data/README.md with its first mission built, as the program does it.</summary>
    Private Shared Function Built(Optional ByVal settings As String = "", Optional ByVal template As String = "tests/data/template/TestCampaign.mis") As frmMain
        ' The settings string is appended after the Commander_System INSERT, so its UPDATE or
        ' INSERT statements run once that row exists.
        ResetDatabase("tests/data/campaign.sql")
        Mysql("INSERT INTO Commander_System (Campaign_ID, Informationals, Track_Fuel_Consumption, Global_Fuel_Consumption_Multiplier, " &
              "Initial_Allied_Unit_Fuel_Load, Initial_Axis_Unit_Fuel_Load, Initial_Allied_Infrastructure_Fuel_Load, Initial_Axis_Infrastructure_Fuel_Load, " &
              "Initial_Allied_Fuel_Reserves, Initial_Axis_Fuel_Reserves) VALUES (1, 1, 1, 10, 50, 75, 500, 750, 100000, 80000);" & settings)
        Dim main As frmMain = StartProgram()
        Ui(Sub()
               main.txtHost.Text = "TestHost"
               main.txtTheatre.Text = "TestTheatre"
               Answers.Enqueue("file:" & RepoPath(template))
               main.cmdImportLog.PerformClick()
           End Sub)
        ' The orders go in between the import and the build. Messages are cleared afterwards so
        ' each test sees only the messages of its own steps. The returned program is still
        ' running, and the caller must call QuitProgram.
        Mysql("", "tests/data/orders.sql")
        Ui(Sub() main.cmdBuildMission.PerformClick())
        Messages.Clear()
        Return main
    End Function

    ''' <summary>Writes the test log at the profile's log location, tokens replaced and extra lines before its END; returns its path.</summary>
    Friend Shared Function WriteLog(ByVal missionName As String, Optional ByVal extra As String = "") As String
        ' The lookup uses the constant Mission, not missionName. The {TANK} and {SHIP} tokens
        ' therefore always come from the first build's units, even for a log written under another
        ' mission name.
        Dim chief As Func(Of String, String) = Function(t) CStr(Scalar("SELECT InGame_Name FROM Unit_Name_Mapping, ObjMissionData WHERE Mission = '" & Mission & ".mis' AND Unit_Name_Mapping.Unit_Name = Obj_Group_Name AND Obj_Type = '" & t & "'"))
        Dim path As String = Nothing
        Ui(Sub() path = User(0).txtLogFileLocation)
        ' The extra lines go in front of the 13:40:00 Mission END line, so their events fall
        ' inside the mission. Each extra line must end with vbLf.
        Dim text As String = IO.File.ReadAllText(RepoPath("tests/data/eventlog.txt")).Replace("13:40:00 Mission END", extra & "13:40:00 Mission END")
        IO.File.WriteAllText(path, text.Replace("{MISSION}", missionName).Replace("{TANK}", chief("BT7")).Replace("{SHIP}", chief("Niobe")))
        Return path
    End Function

    ''' <summary>
    ''' The caller passes the table name and its WHERE clause, for example Rows("MissionData WHERE
    ''' ...").
    ''' </summary>
    Private Shared Function Rows(ByVal sql As String) As Integer
        Return CInt(Scalar("SELECT COUNT(*) FROM " & sql))
    End Function

    <Fact>
    Public Sub AnalyzeLastMissionCarriesTheLogIntoTheCampaign()
        Dim main As frmMain = Built()
        Try
            Dim log As String = WriteLog(Mission)
            Ui(Sub()
                   ' Upload is switched on here so that the log's bytes can be checked in
                   ' SE_File_Buffer further down.
                   main.chkUploadFiles.Checked = True
                   main.cmdAnalyzeLastMission.PerformClick()
               End Sub)
            Assert.Equal({"The latest campaign mission for Sector TestMap, Theatre 'TestTheatre' has been analyzed. There are 0 missions in progress. Check the situation map in the MP."}, Messages)
            Dim played As String = "Mission = '" & Mission & ".mis'"
            Assert.Equal("2400 13", CStr(Scalar("SELECT CONCAT(Duration, ' ', Mis_Time) FROM MissionData WHERE Mission_Name = '" & Mission & ".mis'")))
            ' Three events are counted on g0100 and r0100: destroyed, shot down or hull-damaged.
            Assert.Equal(3, Rows("ActionData WHERE " & played & " AND Obj2Group IN ('g0100', 'r0100') AND Event IN ('destroyed by', 'shot down by', 'hull1 damaged by')"))
            Assert.Equal(3, Rows("ObjMissionDisposition WHERE " & played & " AND Disposition = 'Landed'"))
            Assert.Equal("150 1 Landed", CStr(Scalar("SELECT CONCAT(Pilot_Score, ' ', Enemy_Aircraft, ' ', Pilot_State) FROM Pilot_Scores WHERE Pilot_Name = 'TestPilot'")))
            Assert.Equal("r0100 Landed", CStr(Scalar("SELECT CONCAT(ObjGroup, ' ', Disposition) FROM PilotMissionData, PilotMissionDisposition WHERE PilotMissionData.Pilot = 'TestPilot' AND PilotMissionDisposition.Pilot = 'TestPilot'")))
            Assert.Equal("Bailed BF_109F4", CStr(Scalar("SELECT CONCAT(Disposition, ' ', Airframe_Type) FROM AI_Crew_Disposition WHERE " & played)))
            ' The next mission's units: a BT-7 and a Bf 109 lost, the chiefs at their routes' ends, fuel used.
            Dim unit As Func(Of String, String) = Function(g) CStr(Scalar("SELECT CONCAT(Quantity, ' ', Start_X_Axis, ' ', Start_Y_Axis, ' ', Fuel) FROM ObjMissionData WHERE Mission_Name = '" & Mission & ".mis' AND Obj_Group_Name = '" & g & "'"))
            ' The unit string is quantity, X, Y and fuel. rT000 is left with 2 BT-7 at 36000 44000
            ' with fuel 190, and this is the row the second build reads.
            Assert.Equal("2 36000 44000 190", unit("rT000"))
            Assert.Equal("1 81000 80000 0", unit("g0100"))
            Assert.Equal("1 78000 26000 746", unit("gSCR002"))
            Assert.Equal(11, Rows("Waypoints WHERE Mission_Name = '" & Mission & ".mis'"))
            Assert.Equal("0.15", CStr(Scalar("SELECT Total_Damage FROM Ship_Damage_Status WHERE Mission_Name = '" & Mission & ".mis'")))
            ' The analyzed Sector_Status row records the log under its new name: eventlog_ &
            ' mission & .lst.
            Assert.Equal("eventlog_SE-TestTheatre-194206151300.lst", Scalar("SELECT Filename FROM Sector_Status WHERE Campaign_Status = 'Analyzed'"))
            ' subPurge: no overwrite, so the log gets the theatre and sequence in its name; it was uploaded first, under that name.
            Dim moved As String = IO.Path.Combine(IO.Path.GetDirectoryName(log), "eventlog_SE-TestTheatre-194206151300.lst")
            Assert.False(IO.File.Exists(log))
            ' The uploaded File_Data must be exactly as long as the moved file, byte for byte in
            ' count.
            Assert.Equal(New IO.FileInfo(moved).Length, CLng(Scalar("SELECT LENGTH(File_Data) FROM SE_File_Buffer WHERE Filename = 'eventlog_SE-TestTheatre-194206151300.lst'")))

            ' The next build starts from these rows: two BT-7 where the first mission's route ended.
            Messages.Clear()
            Ui(Sub() main.cmdBuildMission.PerformClick())
            Assert.Single(Messages)
            Dim mis As String = Nothing
            Ui(Sub() mis = IO.File.ReadAllText(IO.Path.Combine(User(0).txtMissionFolder, "SE-TestTheatre-194206151400.mis")))
            ' In the second mission, 2 stationary BT7 matching "BT7 1 36000" agree with the
            ' quantity 2 and X 36000 asserted for rT000 above.
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(mis, "Stationary\$BT7 1 36000").Count)
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' A truck column parked in the template is stored at the
    ''' import and built as three statics; the log destroys its first one, the GAZ_AA; after a restart
    ''' the next build finds its row one weaker, the loss against that member's slot, and places the
    ''' two ZIS5 only.
    ''' </summary>
    <Fact>
    Public Sub ColumnLossIsCarriedToTheNextMission()
        ' The template goes to a fixed temp folder. WriteAllText and Copy with overwrite replace
        ' any copy left by an earlier run.
        Dim template As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-column-test", "TestCampaign.mis")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(template))
        ' The column line is inserted just before the [Buildings] header, so it ends the preceding
        ' section of the template.
        IO.File.WriteAllText(template, IO.File.ReadAllText(RepoPath("tests/data/template/TestCampaign.mis")).Replace("[Buildings]", "  3_Static vehicles.stationary.Stationary$TruckColumn 1 26000.00 26000.00 90.00 0.0 0" & vbLf & "[Buildings]"))
        ' The .properties file is copied next to the altered template under the same base name,
        ' TestCampaign.properties.
        IO.File.Copy(RepoPath("tests/data/template/TestCampaign.properties"), IO.Path.ChangeExtension(template, "properties"), True)
        Dim main As frmMain = Built(template:=template)
        ' The column's group is read from the import rows, where its Current_Strength is still 3.
        Dim column As String = CStr(Scalar("SELECT Unit_Group FROM Combined_Unit_Status WHERE Mission = 'TestCampaign.mis' AND Object_Type = 'TruckColumn' AND Current_Strength = 3"))
        ' The count covers both intact statics and _Broken ones, so a destroyed vehicle placed as
        ' a wreck would still be counted.
        Dim statics As Func(Of String, String, Integer) = Function(m, t) Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(IO.Path.Combine(User(0).txtMissionFolder, m & ".mis")), "Stationary\$" & t & "(_Broken)? 1 ").Count
        Try
            ' Three statics are expected: one GAZ_AA and two ZIS5.
            Assert.Equal(3, statics(Mission, "(GAZ_AA|ZIS5)"))
            ' Ordering by length and then by name picks the column's first member, the GAZ_AA, by
            ' its in-game name.
            Dim first As String = CStr(Scalar("SELECT InGame_Name FROM Unit_Name_Mapping WHERE Mission = '" & Mission & ".mis' AND Unit_Name = '" & column & "' ORDER BY LENGTH(InGame_Name), InGame_Name LIMIT 1"))
            WriteLog(Mission, "13:11:00 " & first & " destroyed by g01000 at 26000.0 26000.0" & vbLf)
            Ui(Sub() main.cmdAnalyzeLastMission.PerformClick())
            Assert.Single(Messages)
            ' The program restarts between the analysis and the build, so the loss must come from
            ' the database and not from memory.
            QuitProgram()
            main = StartProgram()
            Ui(Sub() main.cmdBuildMission.PerformClick())
            ' Max_Strength stays 3 while Current_Strength drops to 2, and the loss is recorded
            ' against member 1.
            Assert.Equal("3 2", CStr(Scalar("SELECT CONCAT(Max_Strength, ' ', Current_Strength) FROM Combined_Unit_Status WHERE Mission = '" & Mission & ".mis' AND Unit_Group = '" & column & "'")))
            Assert.Equal("1", CStr(Scalar("SELECT Member FROM Combined_Unit_Losses WHERE Mission = '" & Mission & ".mis' AND Unit_Group = '" & column & "'")))
            Assert.Equal(2, statics("SE-TestTheatre-194206151400", "ZIS5"))
            Assert.Equal(0, statics("SE-TestTheatre-194206151400", "GAZ_AA"))
        Finally
            QuitProgram()
        End Try
    End Sub

    <Fact>
    Public Sub LogOfAnotherMissionIsRefused()
        Dim main As frmMain = Built()
        Try
            Dim folder As String = Nothing
            Ui(Sub() folder = User(0).txtMissionFolder)
            ' A copy of the built mission under the 1200 sequence lets the log's mission file
            ' exist while its name differs from the last build's.
            IO.File.Copy(IO.Path.Combine(folder, Mission & ".mis"), IO.Path.Combine(folder, "SE-TestTheatre-194206151200.mis"), True)
            Dim log As String = WriteLog("SE-TestTheatre-194206151200")
            Ui(Sub() main.cmdAnalyzeLastMission.PerformClick())
            Assert.Equal({"Mission filename ""SE-TestTheatre-194206151200.mis"" found in the logfile does not match the filename generated during the last Build."}, Messages)
            ' A refused log writes no SE- mission data and leaves the log file where it was.
            Assert.Equal(0, Rows("MissionData WHERE Mission_Name LIKE 'SE-%'"))
            Assert.True(IO.File.Exists(log))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>A log cut short inside the last score block, before its dashed line, is still analyzed.</summary>
    <Fact>
    Public Sub LogCutShortInAScoreBlockIsAnalyzed()
        Dim main As frmMain = Built()
        Try
            Dim log As String = WriteLog(Mission)
            ' TrimEnd() drops the trailing whitespace, then TrimEnd("-"c) drops the closing dashed
            ' line. The last score block is left unterminated.
            IO.File.WriteAllText(log, IO.File.ReadAllText(log).TrimEnd().TrimEnd("-"c))
            Ui(Sub() main.cmdAnalyzeLastMission.PerformClick())
            Assert.Equal({"The latest campaign mission for Sector TestMap, Theatre 'TestTheatre' has been analyzed. There are 0 missions in progress. Check the situation map in the MP."}, Messages)
            Assert.Equal("150", CStr(Scalar("SELECT Pilot_Score FROM Pilot_Scores WHERE Pilot_Name = 'TestPilot'")))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' The rules the analysis rests on, through extra
    ''' log lines. A second hit sinks the cruiser (isSunk); aircraft 2 of r0100 lands far away, then
    ''' on its field (subAddPenaltyToAirframe, subCancelAirframePenalties) while aircraft 1's penalty
    ''' stays; g0100 drops its supply before its crew bails out, so its drop order (due later) stays
    ''' successful (hasDropMissionOccurred). With overwrite on, the log becomes eventlog.old.
    ''' </summary>
    <Fact>
    Public Sub AnalyzerRulesSunkShipPenaltiesAndSupplyDrop()
        ' The settings turn on landing penalties and human recon supply flights. They also add a
        ' drop order for g0100 that is already marked successful, with its ETA of 600 falling
        ' after the 13:05 drop.
        Dim main As frmMain = Built("UPDATE Commander_System SET Landing_Penalties = 1, Human_Recon_Supply_Flights = '1';" &
            "INSERT INTO Supply_Drop_Orders (Mission_Name, Human_Flight, Transport_Flight, Transport_Type, Nationality, Supply_Holding, Drop_X, Drop_Y, Drop_ETA, Drop_Success) " &
            "VALUES ('" & Mission & ".mis', 0, 'g0100', 'BF_109F4', 'g', 100, 50000, 50000, 600, 1);")
        Try
            ' The drop at 13:05 comes before the bail-out at 13:08. Aircraft r01001 first lands at
            ' 30000 30000, then at 21050 20000. r01000 lands only at 30000 30000.
            Dim log As String = WriteLog(Mission, "13:05:00 g01000 turned wingtip smokes on at 50000.0 50000.0" & vbLf &
                                                  "13:08:00 g01000(0) bailed out at 50000.0 50000.0" & vbLf &
                                                  "13:16:00 BallisticDamage {SHIP}0 Hull2 0.900 hit by r01000 at 71000.0 20500.0" & vbLf &
                                                  "13:35:00 r01000 landed at 30000.0 30000.0" & vbLf &
                                                  "13:36:00 r01001 landed at 30000.0 30000.0" & vbLf &
                                                  "13:37:00 r01001 landed at 21050.0 20000.0" & vbLf)
            Ui(Sub()
                   main.chkOverWriteLog.Checked = True
                   main.cmdAnalyzeLastMission.PerformClick()
               End Sub)
            Assert.Single(Messages)
            Dim played As String = "Mission_Name = '" & Mission & ".mis'"
            ' The sinking is dated 13:40:00, the mission end, not 13:16:00, when the second hit
            ' was logged.
            Assert.Equal("r01000 13:40:00", CStr(Scalar("SELECT CONCAT(Obj2, ' ', EventTime) FROM ActionData WHERE Event = 'sunk' AND Obj1 = 'gSCR002'")))
            ' The sunk cruiser is left with quantity 0 and Total_Damage 1.
            Assert.Equal("0 1", CStr(Scalar("SELECT CONCAT(Quantity, ' ', Total_Damage) FROM ObjMissionData, Ship_Damage_Status WHERE ObjMissionData." & played & " AND Ship_Damage_Status." & played & " AND Obj_Group_Name = 'gSCR002'")))
            ' Only aircraft 1's penalty remains: r0100's Penalty is 1, and one notice names
            ' aircraft 1.
            Assert.Equal(1, CInt(Scalar("SELECT Penalty FROM ObjMissionData WHERE " & played & " AND Obj_Group_Name = 'r0100'")))
            Assert.Equal(1, Rows("Campaign_Notices WHERE Notice LIKE '%aircraft 1 of r0100%penalty%'"))
            Assert.Equal(1, CInt(Scalar("SELECT Drop_Success FROM Supply_Drop_Orders WHERE Human_Flight = 0 AND Transport_Flight = 'g0100'")))
            Assert.Equal(1, Rows("Campaign_Notices WHERE Notice LIKE '%(g0100) successfully dropped supply (100 litres) at time 13:05:00%'"))
            ' With overwrite on, the log is kept as the same name with the extension .old instead
            ' of the eventlog_ name.
            Assert.True(IO.File.Exists(IO.Path.ChangeExtension(log, "old")))
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
