''' <summary>
''' Issue "Job: start, database profiles, options, connection test, quit" and the Access part of
''' "Database schema, and the MS Access stand-in". Tests that change the settings file beside the
''' exe put it back.
''' </summary>
<Collection("program")>
Public Class ProfilesTests
    Private Shared ReadOnly ConfigFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "SEOW-DCS-V3.3.10.exe.config")
    Private Const SUCCESS As String = "opening ... reading ... writing ... deleting ... closing ... successful!"

    Private Shared Function Section(ByVal name As String) As Xml.XmlNode
        Dim doc As New Xml.XmlDocument()
        doc.Load(ConfigFile)
        Return doc.SelectSingleNode("/configuration/appSettings/" & name)
    End Function

    ''' <summary>Clicks the Test button and returns the texts the result label showed on the way.</summary>
    Private Shared Function TestButton(ByVal main As frmMain) As List(Of String)
        Dim texts As New List(Of String)
        Dim record As EventHandler = Sub() texts.Add(main.labelConnectionResult.Text)
        Ui(Sub()
               AddHandler main.labelConnectionResult.TextChanged, record
               main.cmdDatabaseConnection.PerformClick()
               RemoveHandler main.labelConnectionResult.TextChanged, record
           End Sub)
        Return texts
    End Function

    <Fact>
    Public Sub AddedProfileGetsTheOptionDefaultsAndConnectsToMariaDB()
        Dim shipped As Byte() = IO.File.ReadAllBytes(ConfigFile)
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   Assert.Equal("SEOW DCS - Version 3.3.10", main.Text)
                   Assert.Equal("DB01", main.TreeView.SelectedNode.Text)
                   Assert.EndsWith("No current campaign in database. Set 'Host' and 'Theatre' name before initialization.", main.TextBoxMes.Text.TrimEnd())
                   main.MenuAddDbItem.PerformClick()        ' Tools > Add database
                   Assert.Equal(2, main.TreeView.Nodes.Count)
                   Assert.Equal(0, main.TreeView.Nodes(1).StateImageIndex)
                   Assert.Equal(OptionMySQLServer, User(1).txtMySQLServer)
                   Assert.Equal(OptionMisGameFolder, User(1).txtMissionFolder)
                   Assert.Equal("undefined", User(1).DatabaseProvider)
                   ' the new profile on MariaDB, through the server's other name (one connection per profile)
                   main.TreeView.SelectedNode = main.TreeView.Nodes(1)
                   main.TabCO.SelectedTab = main.Database
                   main.radioMySQL.PerformClick()
                   main.txtMySQLServer.Text = "localhost"
                   main.txtMySQLDatabase.Text = DatabaseName()
               End Sub)
            Dim keys As Func(Of String, String()) = Function(s) Section(s).ChildNodes.Cast(Of Xml.XmlNode)().Select(Function(n) n.Name).ToArray()
            Assert.Equal(keys("DB01"), keys("DB02"))
            Assert.Equal("Testing MySQL/ADO connection: " & SUCCESS, TestButton(main).Last())
            Ui(Sub()
                   Assert.Equal(1, main.TreeView.Nodes(1).StateImageIndex)
                   Assert.Equal("mysql://""solvonex""@localhost:3306/" & DatabaseName(), main.TxtdbConnection.Text)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
            IO.File.WriteAllBytes(ConfigFile, shipped)
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordFailsAndAnEmptyDatabaseNameIsRefusedBeforeConnecting()
        Dim shipped As Byte() = IO.File.ReadAllBytes(ConfigFile)
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   main.TabCO.SelectedTab = main.Database
                   main.txtMySQLPassword.Text = "wrong"
               End Sub)
            Dim texts As List(Of String) = TestButton(main)
            Assert.Contains("Testing MySQL/ADO connection: opening ... ", texts)
            Assert.Equal("No database connection.", texts.Last())
            Ui(Sub()
                   Assert.Equal(0, main.TreeView.Nodes(0).StateImageIndex)
                   Assert.Equal("", main.TxtdbConnection.Text)
                   main.txtMySQLPassword.Text = "solvonex"
                   main.txtMySQLDatabase.Text = ""
               End Sub)
            texts = TestButton(main)
            Assert.DoesNotContain(texts, Function(t) t.StartsWith("Testing"))
            Assert.Equal("No database connection.", texts.Last())
            Assert.DoesNotContain(Messages, Function(m) m.StartsWith("Database operations failed"))
        Finally
            QuitProgram()
            IO.File.WriteAllBytes(ConfigFile, shipped)
        End Try
    End Sub

    ''' <summary>Opens Tools > Options, lets edit change the dialog, and presses button ("close" for the close box).</summary>
    Private Shared Sub Options(ByVal main As frmMain, ByVal edit As Action(Of frmOptions), ByVal button As String)
        Answers.Enqueue(button)
        Ui(Sub()
               Dim dialog As frmOptions = Global.SOLVONEX.My.MyProject.Forms.frmOptions     ' the UI thread's instance
               Dim shown As EventHandler = Sub() If dialog.Visible Then edit(dialog)
               AddHandler dialog.VisibleChanged, shown
               main.MenuOptions.PerformClick()
               RemoveHandler dialog.VisibleChanged, shown
           End Sub)
    End Sub

    <Fact>
    Public Sub OptionsOkSavesApplyCopiesIntoTheProfileCancelAndCloseSaveNothing()
        Dim shipped As Byte() = IO.File.ReadAllBytes(ConfigFile)
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Options(main, Sub(d)
                              d.txtMySQLPort.Text = "3307"
                              d.chkRUProperties.Checked = True
                              d.chkUseExtendedInserts.Checked = True
                          End Sub, "cmdOptionsOK")
            Assert.Equal("3307", Section("options/OptionMySQLPort").InnerText)
            Assert.Equal("True", Section("options/OptionChkRUProperties").InnerText)
            Assert.Equal("3306", Section("DB01/txtMySQLPort").InnerText)
            Dim saved As String = IO.File.ReadAllText(ConfigFile)
            Options(main, Sub(d) d.txtMySQLPort.Text = "3308", "cmdOptionsCancel")
            Assert.Equal(saved, IO.File.ReadAllText(ConfigFile))
            Ui(Sub()
                   Assert.Equal("3306", User(0).txtMySQLPort)
                   Assert.False(User(0).chkUseExtendedInserts)
               End Sub)
            Options(main, Sub(d) d.txtMySQLPort.Text = "3306", "CmdOptionApply")
            Ui(Sub()
                   Assert.True(User(0).chkRUProperties)
                   Assert.True(User(0).chkUseExtendedInserts)
                   main.chkOverWriteLog.Checked = True
               End Sub)
            saved = IO.File.ReadAllText(ConfigFile)
            Options(main, Sub(d) d.txtMySQLPort.Text = "3309", "close")
            Assert.Equal(saved, IO.File.ReadAllText(ConfigFile))
            Ui(Sub()
                   Assert.True(User(0).chkOverWriteLog)
                   Assert.True(main.Enabled)         ' the dialogs gave the window back
               End Sub)
            ' reload: the options as the dialog left them, the profile as Apply made it
            QuitProgram()
            main = StartProgram()
            Ui(Sub()
                   Assert.Equal("3306", OptionMySQLPort)
                   Assert.True(OptionChkRUProperties)
                   Assert.True(OptionChkExtendedInserts)
                   Assert.True(User(0).chkUseExtendedInserts)
                   Assert.True(User(0).chkOverWriteLog)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
            IO.File.WriteAllBytes(ConfigFile, shipped)
        End Try
    End Sub

    <Fact>
    Public Sub QuitSavesProfileOptionsAndCampaignSettings()
        Dim shipped As Byte() = IO.File.ReadAllBytes(ConfigFile)
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   main.numMissionLength.Value = 3
                   main.TabCO.SelectedTab = main.Files
                   main.chkRUProperties.Checked = True
                   main.chkSplashScreen.Checked = True
                   main.MenuQuit.PerformClick()
               End Sub)
            Assert.Equal("True", Section("DB01/chkRUProperties").InnerText)
            Assert.Equal("True", Section("options/chkSplashScreen").InnerText)
            Assert.Equal(3, CInt(Scalar("SELECT Mission_Length FROM Commander_System")))
            QuitProgram()
            main = StartProgram()       ' with the splash screen, which closes itself
            Ui(Sub()
                   Assert.Equal(3, main.numMissionLength.Value)
                   Assert.True(User(0).chkRUProperties)
                   Assert.True(ViewSplashScreen)
                   Assert.False(Application.OpenForms.OfType(Of splashscreen)().Any())
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
            IO.File.WriteAllBytes(ConfigFile, shipped)
        End Try
    End Sub

    ''' <summary>A read and a write of the builder, each through the SQL branch of the profile's provider.</summary>
    Private Shared Sub ReadAndWriteThroughTheProviderBranch(ByVal provider As String)
        Dim builder As Type = GetType(frmMain).Assembly.GetType("SOLVONEX.basMissionBuilder")
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        Ui(Sub()
               Assert.Equal(provider, User(0).DatabaseProvider)
               modDB.ExecuteDBCommand(0, "INSERT INTO ActionData (Mission, Obj1, Obj1Group, Event) VALUES ('M1', 'INF_SupplyDump_RDump1', 'Infrastructure', 'destroyed by')")
               modDB.ExecuteDBCommand(0, "INSERT INTO Supply_Drops (Map, Supply_Name, Nationality, Holding) VALUES ('TestMap', 'Dump1', 'R', 500)")
               modDB.ExecuteDBCommand(0, "INSERT INTO ObjMissionData (Mission_Name, Unit_Name, Obj_Nationality, Start_X_Axis, Start_Y_Axis, Morale) VALUES ('M1', 'u1', 'R', 1000, 1000, 3)")
               basMissionBuilder.strLastMissionName = "M1"
               basMissionBuilder.strThisMissionMap = "TestMap"
               ' read: the destroyed dump is found by the event's 'INF_SupplyDump_' & Nationality & Name
               builder.GetMethod("subUpdateSupplyDropDamageFromEvents", flags).Invoke(Nothing, New Object() {0})
               ' write: a destroyed radio transmitter lowers the morale of its side's units in range
               Dim transmitter As New ADODB.Recordset
               modDB.openDBRecordset(0, transmitter, "SELECT 'R' AS Obj_Nationality, 'AMR1' AS Unit_Name, 'radio' AS Verbose_Names_Allies, 'radio' AS Verbose_Names_Axis")
               Dim units As Object = builder.GetField("rsUnits", flags).GetValue(Nothing)
               builder.GetField("rsUnits", flags).SetValue(Nothing, transmitter)
               builder.GetMethod("subAMRMoraleCheck", flags).Invoke(Nothing, New Object() {0, 0, 1500.0R, 1500.0R})
               transmitter.Close()
               builder.GetField("rsUnits", flags).SetValue(Nothing, units)
           End Sub)
        Assert.Equal(0, CInt(Scalar("SELECT Holding FROM Supply_Drops")))
        Assert.Equal(2, CInt(Scalar("SELECT Morale FROM ObjMissionData")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Campaign_Notices")))
    End Sub

    <Fact>
    Public Sub ProfileSwitchedToTheAccessStandInConnectsAndRunsTheAccessBranches()
        Dim shipped As Byte() = IO.File.ReadAllBytes(ConfigFile)
        Dim mdb As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvonex-profiles-test.mdb")
        IO.File.Delete(mdb)
        Using p As Process = Process.Start(New ProcessStartInfo("sh", RepoPath("db/create.sh") & " sqlite " & mdb) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            ReadAndWriteThroughTheProviderBranch("mysql")
            Ui(Sub()
                   main.TabCO.SelectedTab = main.Database
                   main.radioMSAccess.PerformClick()
               End Sub)
            Answers.Enqueue("file:" & mdb)
            Ui(Sub() main.cmdMSAccessDBFolder.PerformClick())
            Ui(Sub()
                   Assert.Equal(mdb, main.txtDBLoc.Text)
                   Assert.Equal("msaccess", User(0).DatabaseProvider)
               End Sub)
            Assert.Equal("Testing MSAccess/ADO connection: " & SUCCESS, TestButton(main).Last())
            Ui(Sub() Assert.Equal("MSAccess (" & mdb & ")", main.TxtdbConnection.Text))
            ReadAndWriteThroughTheProviderBranch("msaccess")
            Assert.Empty(Messages)
        Finally
            QuitProgram()
            IO.File.WriteAllBytes(ConfigFile, shipped)
        End Try
    End Sub
End Class
