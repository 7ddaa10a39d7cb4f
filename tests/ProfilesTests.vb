''' <summary>
''' Start, database profiles, options, connection test, quit.
''' </summary>
<Collection("program")>
Public Class ProfilesTests
    ''' <summary>
    ''' The text the connection test ends on when every step passes; tests put "Testing MySQL/ADO
    ''' connection: " in front of it.
    ''' </summary>
    Private Const SUCCESS As String = "opening ... reading ... writing ... deleting ... closing ... successful!"

    ''' <summary>
    ''' Reloads ConfigFile from disk on each call, so it sees what the program last saved. The name
    ''' is a path under appSettings, such as "DB01/txtMySQLPort", and a missing node gives Nothing,
    ''' on which the callers' InnerText would throw.
    ''' </summary>
    Private Shared Function Section(ByVal name As String) As Xml.XmlNode
        Dim doc As New Xml.XmlDocument()
        doc.Load(ConfigFile)
        Return doc.SelectSingleNode("/configuration/appSettings/" & name)
    End Function

    ''' <summary>Clicks the Test button and returns the texts the result label showed on the way.</summary>
    Private Shared Function TestButton(ByVal main As frmMain) As List(Of String)
        Dim texts As New List(Of String)
        ' The label text is recorded at every change, so the steps shown on the way are kept and
        ' not only the final text.
        Dim record As EventHandler = Sub() texts.Add(main.labelConnectionResult.Text)
        Ui(Sub()
               ' The handler is added and removed within one Ui call, so it hears only this click.
               AddHandler main.labelConnectionResult.TextChanged, record
               main.cmdDatabaseConnection.PerformClick()
               RemoveHandler main.labelConnectionResult.TextChanged, record
           End Sub)
        Return texts
    End Function

    ''' <summary>
    ''' A new profile takes the option defaults and the same settings keys as DB01, passes the
    ''' connection test, and a second profile on the same database is refused.
    ''' </summary>
    <Fact>
    Public Sub AddedProfileGetsTheOptionDefaultsAndConnectsToMariaDB()
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   Assert.Equal("DB01", main.TreeView.SelectedNode.Text)
                   Assert.EndsWith("No current campaign in database. Set 'Host' and 'Theatre' name before initialization.", main.TextBoxMes.Text.TrimEnd())
                   main.MenuAddDbItem.PerformClick()        ' Tools > Add database
                   Assert.Equal(2, main.TreeView.Nodes.Count)
                   ' State icon 0 marks a profile not yet tested; it becomes 1 after the
                   ' successful test further down.
                   Assert.Equal(0, main.TreeView.Nodes(1).StateImageIndex)
                   ' User(1) is the added profile; its server and mission folder start from the
                   ' option values, and no provider is chosen until a radio button is clicked.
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
            ' keys lists a profile section's child element names in file order, so equality means
            ' DB02 was saved with the same keys in the same order as DB01.
            Dim keys As Func(Of String, String()) = Function(s) Section(s).ChildNodes.Cast(Of Xml.XmlNode)().Select(Function(n) n.Name).ToArray()
            Assert.Equal(keys("DB01"), keys("DB02"))
            Assert.Equal("Testing MySQL/ADO connection: " & SUCCESS, TestButton(main).Last())
            Ui(Sub()
                   Assert.Equal(1, main.TreeView.Nodes(1).StateImageIndex)
                   ' The connection box shows user, host, port 3306 and database in URL form once
                   ' the test has passed.
                   Assert.Equal("mysql://""solvonex""@localhost:3306/" & DatabaseName(), main.TxtdbConnection.Text)
                   main.MenuAddDbItem.PerformClick()        ' a third profile on DB01's database
                   main.TreeView.SelectedNode = main.TreeView.Nodes(2)
                   main.radioMySQL.PerformClick()
                   main.txtMySQLDatabase.Text = DatabaseName()
                   ' Going back to DB01 and pressing Test is refused because DB03 now points at
                   ' the same database, and the message names DB03.
                   main.TreeView.SelectedNode = main.TreeView.Nodes(0)
               End Sub)
            Assert.StartsWith("This database connection is already defined for DB03.", TestButton(main).Last())   ' the last profile is checked too
            ' The refusal shows in the label only, with no popup.
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>A settings file with no profile section: the added profile is DB01, takes the empty node, and is there at the next start.</summary>
    <Fact>
    Public Sub ProfileAddedToAFileWithNoneIsLoadedAtTheNextStart()
        ResetDatabase()
        Dim doc As New Xml.XmlDocument()
        doc.Load(ConfigFile)
        Dim settings As Xml.XmlNode = doc.SelectSingleNode("/configuration/appSettings")
        ' Item returns the first child element named DB01, so removing it leaves appSettings with
        ' no profile section.
        settings.RemoveChild(settings.Item("DB01"))
        doc.Save(ConfigFile)
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   main.MenuAddDbItem.PerformClick()
                   ' The new profile is coded DB01 and takes the node that was there, so the tree
                   ' holds one node and not two.
                   Assert.Equal({"DB01"}, main.TreeView.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
               End Sub)
            ' Quitting inside the Try and starting again shows the profile was saved; the Finally
            ' then closes the second run.
            QuitProgram()
            main = StartProgram()
            Ui(Sub() Assert.Equal("DB01", User(0).ProfileCode))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' A wrong password fails after the opening step is shown, and an empty database name is
    ''' refused without any connection attempt.
    ''' </summary>
    <Fact>
    Public Sub WrongPasswordFailsAndAnEmptyDatabaseNameIsRefusedBeforeConnecting()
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
                   ' After the failure, the state icon stays at 0 and the connection box stays
                   ' empty.
                   Assert.Equal(0, main.TreeView.Nodes(0).StateImageIndex)
                   Assert.Equal("", main.TxtdbConnection.Text)
                   main.txtMySQLPassword.Text = "solvonex"
                   main.txtMySQLDatabase.Text = ""
               End Sub)
            texts = TestButton(main)
            ' With no database name, no "Testing" text ever appears, which shows the refusal comes
            ' before any connection is opened.
            Assert.DoesNotContain(texts, Function(t) t.StartsWith("Testing"))
            Assert.Equal("No database connection.", texts.Last())
            Assert.DoesNotContain(Messages, Function(m) m.StartsWith("Database operations failed"))
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>Opens Tools > Options, lets edit change the dialog, and presses button ("close" for the close box).</summary>
    Private Shared Sub Options(ByVal main As frmMain, ByVal edit As Action(Of frmOptions), ByVal button As String)
        ' The answer has to be queued before the click, because the click returns only once the
        ' dialog has closed.
        Answers.Enqueue(button)
        Ui(Sub()
               Dim dialog As frmOptions = Global.SOLVONEX.My.MyProject.Forms.frmOptions     ' the UI thread's instance
               ' VisibleChanged also fires when the dialog hides on closing, so edit runs only
               ' while it is shown, before the queued button is pressed.
               Dim shown As EventHandler = Sub() If dialog.Visible Then edit(dialog)
               AddHandler dialog.VisibleChanged, shown
               main.MenuOptions.PerformClick()
               RemoveHandler dialog.VisibleChanged, shown
           End Sub)
    End Sub

    ''' <summary>
    ''' OK saves the options but leaves the profile alone, Cancel and the close box change nothing
    ''' in the file, and Apply copies the options into the current profile.
    ''' </summary>
    <Fact>
    Public Sub OptionsOkSavesApplyCopiesIntoTheProfileCancelAndCloseSaveNothing()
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
            ' OK wrote 3307 to the options section while DB01 kept 3306.
            Assert.Equal("3306", Section("DB01/txtMySQLPort").InnerText)
            Dim saved As String = IO.File.ReadAllText(ConfigFile)
            Options(main, Sub(d) d.txtMySQLPort.Text = "3308", "cmdOptionsCancel")
            ' After Cancel the file is identical text, even though the port box was changed to
            ' 3308.
            Assert.Equal(saved, IO.File.ReadAllText(ConfigFile))
            Ui(Sub()
                   Assert.Equal("3306", User(0).txtMySQLPort)
                   Assert.False(User(0).chkUseExtendedInserts)
               End Sub)
            ' Apply runs with the port set back to 3306, so the profile keeps its port but takes
            ' the two check boxes saved by OK.
            Options(main, Sub(d) d.txtMySQLPort.Text = "3306", "CmdOptionApply")
            Ui(Sub()
                   Assert.True(User(0).chkRUProperties)
                   Assert.True(User(0).chkUseExtendedInserts)
                   ' This box is on the main form; the later checks show it in User(0) after the
                   ' close box and again after the restart.
                   main.chkOverWriteLog.Checked = True
               End Sub)
            saved = IO.File.ReadAllText(ConfigFile)
            Options(main, Sub(d) d.txtMySQLPort.Text = "3309", "close")
            ' The close box leaves the file as it was, despite the port change to 3309.
            Assert.Equal(saved, IO.File.ReadAllText(ConfigFile))
            Ui(Sub()
                   Assert.True(User(0).chkOverWriteLog)
                   Assert.True(main.Enabled)         ' the dialogs gave the window back
               End Sub)
            ' reload: the options as the dialog left them, the profile as Apply made it
            QuitProgram()
            main = StartProgram()
            Ui(Sub()
                   ' After reloading, the port is still 3306, the value OK and Apply left, because
                   ' the 3309 change was never saved.
                   Assert.Equal("3306", OptionMySQLPort)
                   Assert.True(OptionChkRUProperties)
                   Assert.True(OptionChkExtendedInserts)
                   Assert.True(User(0).chkUseExtendedInserts)
                   Assert.True(User(0).chkOverWriteLog)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' The Quit menu saves a profile field and an option to the settings file and the mission
    ''' length to the campaign row.
    ''' </summary>
    <Fact>
    Public Sub QuitSavesProfileOptionsAndCampaignSettings()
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
            ' Mission_Length is read from the Commander_System row, so Quit wrote to the database
            ' as well as the file.
            Assert.Equal(3, CInt(Scalar("SELECT Mission_Length FROM Commander_System")))
            QuitProgram()
            main = StartProgram()       ' with the splash screen, which closes itself
            Ui(Sub()
                   Assert.Equal(3, main.numMissionLength.Value)
                   Assert.True(User(0).chkRUProperties)
                   Assert.True(ViewSplashScreen)
                   ' The splash screen was shown at start and has closed by itself by the time the
                   ' form is ready.
                   Assert.False(Application.OpenForms.OfType(Of splashscreen)().Any())
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
