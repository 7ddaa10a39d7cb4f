''' <summary>
''' Build Next Mission, with the rules the build rests on: routes along the networks
''' (modComplexGround), freight, combined units and ship speed.
''' </summary>
<Collection("program")>
Public Class BuildTests
    Private Const Mission As String = "SE-TestTheatre-194206151300"

    ''' <summary>
    ''' Test campaign imported with the Initialize button, the orders of tests/data/orders.sql and
    ''' the map's road network file in the mission folder; breakdowns off, armour routed strictly
    ''' along the network (CGM 3), a host seat. Extra SQL runs after the orders.
    ''' </summary>
    Private Shared Function Prepare(Optional ByVal sql As String = "") As frmMain
        ResetDatabase("tests/data/campaign.sql")
        Mysql("INSERT INTO Commander_System (Campaign_ID, Informationals, Track_Fuel_Consumption, Allied_AI_Skill, Axis_AI_Skill, " &
              "Initial_Allied_Unit_Fuel_Load, Initial_Axis_Unit_Fuel_Load, Initial_Allied_Infrastructure_Fuel_Load, Initial_Axis_Infrastructure_Fuel_Load, Initial_Allied_Fuel_Reserves, Initial_Axis_Fuel_Reserves, " &
              "Aircraft_Breakdown_Rate_Allied, Aircraft_Breakdown_Rate_Axis, Allied_Vehicle_Breakdown_Rate, Axis_Vehicle_Breakdown_Rate, " &
              "CGM_Armour_Allied) VALUES (1, 1, 1, 6, 6, 50, 75, 500, 750, 100000, 80000, 0, 0, 0, 0, 3);")
        Dim main As frmMain = StartProgram()
        Ui(Sub()
               main.txtHost.Text = "TestHost"
               main.txtTheatre.Text = "TestTheatre"
               Answers.Enqueue("file:" & RepoPath("tests/data/template/TestCampaign.mis"))
               main.cmdImportLog.PerformClick()
               For Each f As String In IO.Directory.GetFiles(User(0).txtMissionFolder, Mission & "*")
                   IO.File.Delete(f)
               Next
               IO.File.Copy(RepoPath("tests/data/TestMap_HWY.mis"), IO.Path.Combine(User(0).txtMissionFolder, "TestMap_HWY.mis"), True)
           End Sub)
        Messages.Clear()
        Mysql(sql, "tests/data/orders.sql")
        Return main
    End Function

    ''' <summary>Presses Build Next Mission; the written .mis text ("" when none).</summary>
    Private Shared Function Build(ByVal main As frmMain) As String
        Dim mis As String = ""
        Ui(Sub()
               main.cmdBuildMission.PerformClick()
               Dim path As String = IO.Path.Combine(User(0).txtMissionFolder, Mission & ".mis")
               If IO.File.Exists(path) Then mis = IO.File.ReadAllText(path).Replace(vbCrLf, vbLf)
           End Sub)
        Return mis
    End Function

    ''' <summary>The lines of a section of the mission text, without its header.</summary>
    Private Shared Function Section(ByVal mis As String, ByVal name As String) As String
        Dim start As Integer = mis.IndexOf("[" & name & "]" & vbLf)
        If start < 0 Then Return Nothing
        start = mis.IndexOf(vbLf, start) + 1
        Dim finish As Integer = mis.IndexOf(vbLf & "[", start - 1)
        Return If(finish < 0, mis.Substring(start), mis.Substring(start, finish - start + 1))
    End Function

    Private Shared Function Chief(ByVal objType As String) As String
        Return CStr(Scalar("SELECT InGame_Name FROM Unit_Name_Mapping, ObjMissionData WHERE Mission = '" & Mission & ".mis' AND Unit_Name_Mapping.Unit_Name = Obj_Group_Name AND Obj_Type = '" & objType & "'"))
    End Function

    Private Shared Sub AssertBuilt()
        Assert.Equal(1, Messages.Count)
        Assert.StartsWith("Mission '" & Mission & "' is built and ready to be hosted.", Messages(0))
    End Sub

    ''' <summary>
    ''' The job: a build from the program's start, fog of war off, with the Russian properties copy
    ''' and the upload to a server folder. Routes of the ordered ground units follow the road file
    ''' and the railway tables: network points in order, the bridge with its code, the train turning
    ''' at the intersection.
    ''' </summary>
    <Fact>
    Public Sub BuildWritesTheNextMission()
        Dim server As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-server-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(server)
        Process.Start("chmod", "777 " & server).WaitForExit() ' the database server writes there
        Dim main As frmMain = Prepare()
        Try
            Ui(Sub()
                   main.chkFogOfWar.Checked = False
                   main.chkRUProperties.Checked = True
                   main.chkUploadFiles.Checked = True
                   main.txtAutoArchiveFolder.Text = server
               End Sub)
            Dim mis As String = Build(main)
            AssertBuilt()
            Dim weather As String = CStr(Scalar("SELECT CONCAT(Actual_Visibility, '|', Actual_CloudBase) FROM Sector_Weather WHERE Sequence_Number = '194206151300'"))
            Assert.Equal("  MAP TestMap/load.ini" & vbLf & "  TIME 13.0" & vbLf & "  CloudType " & weather.Split("|"c)(0) & vbLf & "  CloudHeight " & weather.Split("|"c)(1) & vbLf, Section(mis, "MAIN"))
            Assert.Equal("  Year 1942" & vbLf & "  Month 6" & vbLf & "  Day 15" & vbLf, Section(mis, "SEASON"))
            Assert.Contains("  WindDirection ", Section(mis, "WEATHER"))
            Assert.Equal("  r0133" & vbLf & "  r0100" & vbLf & "  g0100" & vbLf, Section(mis, "WING"))
            Assert.Contains("  Class air." & frmMain.HOST_AIRCRAFT_109Z & vbLf, Section(mis, "r0133"))   ' the factory default host seat
            Assert.Contains("  Planes 2" & vbLf & "  Skill 1" & vbLf & "  Class air.I_16TYPE24" & vbLf, Section(mis, "r0100"))
            Assert.Equal("  TAKEOFF 20000.00 20000.00 0.00 0 &0" & vbLf & "  NORMFLY 40000.00 30000.00 1500.00 350.00 &0" & vbLf &
                         "  NORMFLY 68000.00 22000.00 1500.00 350.00 &0" & vbLf & "  NORMFLY 40000.00 25000.00 1000.00 350.00 &0" & vbLf &
                         "  LANDING 21000.00 20000.00 0.00 0 &0" & vbLf, Section(mis, "r0100_Way"))
            Assert.Contains("  " & Chief("BT7") & " Armor.3-BT7 1" & vbLf, Section(mis, "Chiefs"))
            Assert.Equal("  30000.00 40000.00 120.00 0 3 5.55" & vbLf & "  31000.00 40000.00 20.00" & vbLf &
                         "  32000.00 41000.00 120.00 0 2 5.55" & vbLf & "  33000.00 42000.00 120.00 0 4 5.55" & vbLf &
                         "  34000.00 42000.00 -1.00" & vbLf & "  35000.00 42500.00 20.00" & vbLf & "  36000.00 44000.00 120.00" & vbLf,
                         Section(mis, Chief("BT7") & "_Road"))
            Assert.Equal("  60200.00 50000.00 120.00 0 2 5.55" & vbLf & "  61000.00 50000.00 120.00 0 3 5.55" & vbLf &
                         "  61000.00 52000.00 20.00" & vbLf & "  61000.00 54000.00 120.00" & vbLf, Section(mis, Chief("GermanyCargoTrain") & "_Road"))
            Assert.Equal("  70000.00 20000.00 120.00 0 2 5.0", Section(mis, Chief("Niobe") & "_Road").Split(CChar(vbLf))(0))
            Assert.Contains("vehicles.artillery.Artillery$61K 1 24000.00 24000.00 90.00 ", Section(mis, "NStationary"))   ' as the template faces it
            Assert.Contains("House$Hangar", Section(mis, "Buildings"))
            Assert.Equal("", Section(mis, "Bridge"))
            Assert.Equal("", Section(mis, "House"))
            Assert.StartsWith("  FrontMarker0 ", Section(mis, "FrontMarker"))
            Dim props As String = ""
            Ui(Sub() props = IO.File.ReadAllText(IO.Path.Combine(User(0).txtMissionFolder, Mission & ".properties")))
            Assert.StartsWith("Name " & Mission, props)
            Assert.Contains("Sweep towards the cruiser and return.", props)
            Assert.DoesNotContain("$", props)
            Ui(Sub() Assert.Equal(props, IO.File.ReadAllText(IO.Path.Combine(User(0).txtMissionFolder, Mission & "_ru.properties"))))
            Assert.Equal("Built", Scalar("SELECT Campaign_Status FROM Sector_Status WHERE Campaign_Sequence = '194206151300'"))
            Assert.Equal(mis, IO.File.ReadAllText(IO.Path.Combine(server, Mission & ".mis")).Replace(vbCrLf, vbLf))
            Assert.Equal(props, IO.File.ReadAllText(IO.Path.Combine(server, Mission & ".properties")))
        Finally
            QuitProgram()
            IO.Directory.Delete(server, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fog of war on after a hosted mission (40 min): the debrief inside the build finds the BT-7
    ''' platoon destroyed, and the AAA gun it carried (Transporting_Group) is destroyed with it
    ''' (subAllocateLosses -> subDestroyFreight); neither is in the new mission. Another sector's
    ''' urban damage stays through this sector's debrief.
    ''' </summary>
    <Fact>
    Public Sub FogOfWarBuildDestroysFreightWithItsTransporter()
        Dim main As frmMain = Prepare("UPDATE Object_Specifications SET Transport_Capacity = 4 WHERE Object_Type = 'BT7';" &
                                      "INSERT INTO Urban_Damage (Campaign_Sector, Tile_X, Tile_Y, Damage) VALUES ('OtherMap', 5, 5, 30);")
        Try
            Dim tank As String = CStr(Scalar("SELECT Obj_Group_Name FROM ObjMissionData WHERE Obj_Type = 'BT7'"))
            Dim gun As String = CStr(Scalar("SELECT Obj_Group_Name FROM ObjMissionData WHERE Obj_Type = '61K'"))
            Mysql("UPDATE MissionData SET Duration = 2400; UPDATE ObjMissionData SET Transporting_Group = '" & tank & "' WHERE Obj_Group_Name = '" & gun & "';" &
                  "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, X_Axis, Y_Axis, EventTime) VALUES " &
                  String.Join(",", {0, 1, 2}.Select(Function(i) "('" & tank & i & "', '" & tank & "', 'destroyed by', 'g01000', 'g0100', 'TestCampaign.mis', '30500', '40500', '12:20:00')")) & ";")
            Ui(Sub() main.chkFogOfWar.Checked = True)
            Dim mis As String = Build(main)
            AssertBuilt()
            Assert.NotNull(Section(mis, "MAIN"))
            Assert.Equal(0, CInt(Scalar("SELECT Quantity FROM ObjMissionData WHERE Obj_Group_Name = '" & gun & "'")))
            Assert.Equal("destroyed by", Scalar("SELECT Event FROM ActionData WHERE Obj1Group = '" & gun & "'"))
            Assert.DoesNotContain("BT7", mis)
            Assert.DoesNotContain("61K", mis)
            Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Urban_Damage WHERE Campaign_Sector = 'OtherMap'")))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' A destroyed road bridge (Obj_State) is not crossed: the BT-7 route ends on the network point
    ''' before it, and the bridge is listed in [Bridge].
    ''' </summary>
    <Fact>
    Public Sub DestroyedBridgeIsNotCrossed()
        Dim main As frmMain = Prepare("UPDATE Bridges SET Obj_State = 100;")
        Try
            Dim mis As String = Build(main)
            AssertBuilt()
            Assert.Equal("  30000.00 40000.00 120.00 0 3 5.55" & vbLf & "  31000.00 40000.00 20.00" & vbLf &
                         "  32000.00 41000.00 120.00 0 2 5.55" & vbLf & "  33000.00 42000.00 120.00" & vbLf, Section(mis, Chief("BT7") & "_Road"))
            Assert.Equal("  Bridge40 d100" & vbLf, Section(mis, "Bridge"))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' A ship half damaged that continues its route keeps half its speed (Speed 30 km/h: 4.16667
    ''' m/s below the route's 8 m/s).
    ''' </summary>
    <Fact>
    Public Sub DamagedShipKeepsItsShareOfSpeed()
        Dim main As frmMain = Prepare()
        Try
            Dim ship As String = CStr(Scalar("SELECT Obj_Group_Name FROM ObjMissionData WHERE Obj_Type = 'Niobe'"))
            Mysql("DELETE FROM NewWaypoints WHERE Unit_Group = '" & ship & "'; DELETE FROM GroupMissionData WHERE Obj_Group = '" & ship & "';" &
                  "UPDATE Waypoints SET Reached = 0, Way_Speed = 8 WHERE Unit_Group = '" & ship & "'; UPDATE Ship_Damage_Status SET Total_Damage = 0.5;")
            Dim mis As String = Build(main)
            AssertBuilt()
            Assert.Equal("  70000.00 20000.00 120.00 0 2 4.16667" & vbLf & "  71000.00 20000.00 120.00" & vbLf, Section(mis, Chief("Niobe") & "_Road"))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>Error path: an empty host name: its message, nothing built.</summary>
    <Fact>
    Public Sub EmptyHostBuildsNothing()
        Dim main As frmMain = Prepare()
        Try
            Ui(Sub() main.txtHost.Text = "")
            Assert.Equal("", Build(main))
            Assert.Equal({"The Host Name box must be filled.  Please enter a distinctive Host Name."}, Messages.ToArray())
            Assert.Null(Scalar("SELECT Campaign_Status FROM Sector_Status WHERE Campaign_Status = 'Built'"))
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
