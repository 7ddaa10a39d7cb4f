''' <summary>Initialize a campaign from a template mission: the Initialize Campaign button.</summary>
<Collection("program")>
Public Class InitializeTests
    ''' <summary>Starts the program, types host and theatre, presses the button and picks the template in its file dialog.</summary>
    Private Shared Function Import(ByVal template As String) As frmMain
        ' StartProgram hands back the running main form; every later read or change of that form
        ' in these tests is done inside a Ui callback.
        Dim main As frmMain = StartProgram()
        Ui(Sub()
               main.txtHost.Text = "TestHost"
               main.txtTheatre.Text = "TestTheatre"
               ' Clearing first keeps a leftover answer from an earlier test from being handed to
               ' this dialog; the queued "file:" entry is what the file dialog opened by the
               ' button receives as the chosen template.
               Answers.Clear()
               Answers.Enqueue("file:" & template)
               ' The tests query the database as soon as Import returns, so they rely on the whole
               ' import finishing inside this click.
               main.cmdImportLog.PerformClick()
           End Sub)
        ' The program is left running; each caller closes it with QuitProgram in a Finally block.
        Return main
    End Function

    ''' <summary>
    ''' Imports the sample template on top of a campaign settings row, then checks each table the
    ''' import fills, the profile's tree label and the build button.
    ''' </summary>
    <Fact>
    Public Sub ImportTemplateWritesTheCampaign()
        ' Loading campaign.sql first means every row and count checked below comes from this
        ' import alone.
        ResetDatabase("tests/data/campaign.sql")
        ' Every message shown, fuel tracked (unit loads in %, infrastructure in per mille), AI skill from the template.
        Mysql("INSERT INTO Commander_System (Campaign_ID, Informationals, Track_Fuel_Consumption, Allied_AI_Skill, Axis_AI_Skill, " &
              "Initial_Allied_Unit_Fuel_Load, Initial_Axis_Unit_Fuel_Load, Initial_Allied_Infrastructure_Fuel_Load, " &
              "Initial_Axis_Infrastructure_Fuel_Load, Initial_Allied_Fuel_Reserves, Initial_Axis_Fuel_Reserves) " &
              "VALUES (1, 1, 1, 6, 6, 50, 75, 500, 750, 100000, 80000);")
        Dim main As frmMain = Import(RepoPath("tests/data/template/TestCampaign.mis"))
        Try
            ' Exactly one message is expected, and it names the sector and theatre and counts the
            ' missions in progress.
            Assert.Equal({"A new campaign has been created for Sector TestMap, Theatre 'TestTheatre' (with 3 missions in progress). Check the situation map in the MP."}, Messages)
            ' Each key is a query that yields one string: CONCAT_WS joins columns with "|", and
            ' GROUP_CONCAT with ORDER BY gives a fixed row order, so the comparison does not
            ' depend on storage order. For example, the off-map reserves 100000|80000 repeat the
            ' Initial_Allied_Fuel_Reserves and Initial_Axis_Fuel_Reserves values inserted above.
            Dim expected As New Dictionary(Of String, String) From {
                {"SELECT CONCAT_WS('|', Mission_Name, Mis_Time, Host, Theatre, Map, Mis_Date) FROM MissionData", "TestCampaign.mis|12|TestHost|TestTheatre|TestMap|15 Jun 1942"},
                {"SELECT GROUP_CONCAT(Obj_Group_Name ORDER BY Obj_Group_Name) FROM ObjMissionData", "g0100,gAAA004,gR001,gSCR002,r0100,rAAA003,rT000"},
                {"SELECT CONCAT_WS('|', Obj_Type, Obj_Nationality, Quantity, Fuel, Morale) FROM ObjMissionData WHERE Obj_Group_Name = 'rT000'", "BT7|r|3|200|4"},
                {"SELECT CONCAT_WS('|', Obj_Type, Obj_Nationality, Quantity, Fuel, Skill) FROM ObjMissionData WHERE Obj_Group_Name = 'g0100'", "BF_109F4|g|2|0|2"},
                {"SELECT CONCAT_WS('|', Obj_Type, Fuel, Skill) FROM ObjMissionData WHERE Obj_Group_Name = 'gSCR002'", "Niobe|750|2"},
                {"SELECT GROUP_CONCAT(DISTINCT Unit_Group ORDER BY Unit_Group) FROM Waypoints", "gR001,gSCR002,rT000"},
                {"SELECT GROUP_CONCAT(Control_Point_Name, Control ORDER BY Control_Point_Name) FROM Control_Points", "CP1r,CP2g"},
                {"SELECT CONCAT_WS('|', (SELECT COUNT(*) FROM Waypoints), (SELECT COUNT(*) FROM Scenery), (SELECT COUNT(*) FROM Scenery_Stationary), (SELECT COUNT(*) FROM Cameras), (SELECT COUNT(*) FROM Sector_Weather))", "6|1|1|1|36"},
                {"SELECT Allied_Objectives FROM Sector_Objectives WHERE Campaign_Sector = 'TestMap'", "Allied objectives:<br>Hold Krasnograd and its works.<br>Cut the railway at Gorki Station."},
                {"SELECT CONCAT_WS('|', Controlled, Holding) FROM Industrial_Installations WHERE Installation_Type = 'Fuel'", "r|25000"},
                {"SELECT CONCAT_WS('|', Control, Supply_Holding) FROM Railway_Stations", "g|15000"},
                {"SELECT CONCAT_WS('|', Allied_OffMap_Reserves, Axis_OffMap_Reserves) FROM OffMap_Supply_Reserves", "100000|80000"},
                {"SELECT GROUP_CONCAT(Fuel_Holding ORDER BY Airbase_Name) FROM Airbases", "10000,15000"},
                {"SELECT CONCAT_WS('|', Campaign_Status, Campaign_Sequence, Filename) FROM Sector_Status", "Initialized|194206151200|TestCampaign.mis"}}
            For Each row In expected
                Assert.Equal(row.Value, CStr(Scalar(row.Key)))
            Next
            ' A successful import adds the sector and "(Initialized)" to the profile label and
            ' enables Build Mission, which the failing import in the last test leaves off.
            Ui(Sub()
                   Assert.Equal("DB01 - TestMap - (Initialized)", main.TreeView.Nodes(0).Text)
                   Assert.True(main.cmdBuildMission.Enabled)
               End Sub)
        Finally
            ' Quitting in Finally keeps a failed assertion from leaving the program running into
            ' the next test; the shared "program" collection makes xUnit run these classes one at
            ' a time.
            QuitProgram()
        End Try
    End Sub

    ''' <summary>File > Change Host Name: the host box, locked once the campaign is initialized, opens again.</summary>
    <Fact>
    Public Sub ChangeHostNameUnlocksTheHostBox()
        ResetDatabase("tests/data/campaign.sql")
        ' The import is what makes the host box read-only, so it has to run before the menu is
        ' tested.
        Dim main As frmMain = Import(RepoPath("tests/data/template/TestCampaign.mis"))
        Try
            Ui(Sub()
                   Assert.True(main.txtHost.ReadOnly)
                   main.MenuHostName.PerformClick()
                   Assert.False(main.txtHost.ReadOnly)
                   ' The menu also moves focus into the host box so the name can be typed straight
                   ' away.
                   Assert.True(main.txtHost.Focused)
               End Sub)
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>A template named with an upper-case extension takes the properties file beside it.</summary>
    <Fact>
    Public Sub UpperCaseTemplateExtensionFindsItsProperties()
        ResetDatabase("tests/data/campaign.sql")
        ' The template gets a folder of its own, and the copies overwrite, so a rerun does not
        ' fail on files left behind.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-init-upper")
        IO.Directory.CreateDirectory(dir)
        IO.File.Copy(RepoPath("tests/data/template/TestCampaign.mis"), IO.Path.Combine(dir, "Upper.MIS"), True)
        IO.File.Copy(RepoPath("tests/data/template/TestCampaign.properties"), IO.Path.Combine(dir, "Upper.properties"), True)
        Dim main As frmMain = Import(IO.Path.Combine(dir, "Upper.MIS"))
        Try
            ' The objectives text is the check here, showing that the lower-case .properties file
            ' was paired with the upper-case .MIS name.
            Assert.Equal("Allied objectives:<br>Hold Krasnograd and its works.<br>Cut the railway at Gorki Station.", CStr(Scalar("SELECT Allied_Objectives FROM Sector_Objectives WHERE Campaign_Sector = 'TestMap'")))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>A template with no [Chiefs] and no [NStationary] section: its flights are imported.</summary>
    <Fact>
    Public Sub TemplateWithoutGroundUnitsIsImported()
        ResetDatabase("tests/data/campaign.sql")
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-init-tests")
        IO.Directory.CreateDirectory(dir)
        Dim lines As String() = IO.File.ReadAllLines(RepoPath("tests/data/template/TestCampaign.mis"))
        ' Keeps the lines before "[Chiefs]" and those from "[Buildings]" on, dropping every
        ' section between them. If a header were missing, IndexOf would give -1: Take(-1) keeps
        ' nothing and Skip(-1) keeps everything.
        IO.File.WriteAllLines(IO.Path.Combine(dir, "Air.mis"), lines.Take(Array.IndexOf(lines, "[Chiefs]")).Concat(lines.Skip(Array.IndexOf(lines, "[Buildings]"))))
        IO.File.Copy(RepoPath("tests/data/template/TestCampaign.properties"), IO.Path.Combine(dir, "Air.properties"), True)
        Dim main As frmMain = Import(IO.Path.Combine(dir, "Air.mis"))
        Try
            ' Only the two flight groups remain; the ground and ship groups of the full import are
            ' gone, yet the status still reads Initialized.
            Assert.Equal("Initialized g0100,r0100", CStr(Scalar("SELECT CONCAT(Campaign_Status, ' ', (SELECT GROUP_CONCAT(Obj_Group_Name ORDER BY Obj_Group_Name) FROM ObjMissionData)) FROM Sector_Status")))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' Renaming one aircraft type makes the import stop with a single message, empty the tables it
    ''' had written, and leave the tree label plain and Build Mission disabled.
    ''' </summary>
    <Fact>
    Public Sub UnknownAircraftTypeFlushesTheDatabase()
        ResetDatabase("tests/data/campaign.sql")
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-init-tests")
        IO.Directory.CreateDirectory(dir)
        ' Replace changes every occurrence of the type, so no group in the copy keeps the known
        ' name.
        IO.File.WriteAllText(IO.Path.Combine(dir, "Unknown.mis"), IO.File.ReadAllText(RepoPath("tests/data/template/TestCampaign.mis")).Replace("air.I_16TYPE24", "air.NO_SUCH_PLANE"))
        Dim main As frmMain = Import(IO.Path.Combine(dir, "Unknown.mis"))
        Try
            Assert.Single(Messages)
            Assert.StartsWith("Unknown Aircraft type: NO_SUCH_PLANE.", Messages(0))
            ' All four counts must be zero, including Sector_Weather, which the full import fills
            ' with 36 rows.
            Assert.Equal("0|0|0|0", CStr(Scalar("SELECT CONCAT_WS('|', (SELECT COUNT(*) FROM MissionData), (SELECT COUNT(*) FROM ObjMissionData), (SELECT COUNT(*) FROM Sector_Status), (SELECT COUNT(*) FROM Sector_Weather))")))
            Ui(Sub()
                   Assert.Equal("DB01", main.TreeView.Nodes(0).Text)
                   Assert.False(main.cmdBuildMission.Enabled)
               End Sub)
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
