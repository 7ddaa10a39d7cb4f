''' <summary>The cycle report to the campaign's web
''' service (the stand-in stubs/WebService/webservice.py), the Help menu's links and credits.</summary>
<Collection("program")>
Public Class WebServiceTests
    ''' <summary>
    ''' The folder is shared by every test in this class; Record is the file the Python service
    ''' appends each post to.
    ''' </summary>
    Private Shared ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "webservice-test")
    Private Shared ReadOnly Record As String = IO.Path.Combine(Dir, "record.txt")
    ''' <summary>
    ''' The names each post must carry, in this exact order.
    ''' </summary>
    Private Shared ReadOnly Fields As String() = {"SE_VERSION", "HOST", "THEATRE", "SECTOR", "CYCLE", "SEQUENCE", "DURATION", "MISSIONFOLDER", "EXCEPTION"}

    ''' <summary>Starts the stand-in on a free port, puts its URL in the campaign settings row and starts the program.</summary>
    Private Shared Function Start(ByVal informationals As Integer, ByRef service As Process) As frmMain
        IO.Directory.CreateDirectory(Dir)
        ' File.Delete does not throw for a missing file, but it needs the folder, which is why the
        ' folder is created first.
        IO.File.Delete(Record)
        ' Port 0 lets the operating system pick a free port; the service prints the port it got as
        ' its first line of output.
        service = Process.Start(New ProcessStartInfo("python3", """" & RepoPath("stubs/WebService/webservice.py") & """ 0 """ & Record & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' ReadLine waits until the service has printed its port, so the URL is never built before
        ' the service is listening.
        Dim url As String = "http://127.0.0.1:" & service.StandardOutput.ReadLine() & "/report"
        ResetDatabase("tests/data/campaign.sql")
        ' Informationals is 1 for popups and 0 for none, and the URL goes into the campaign row
        ' the program reads.
        Mysql("INSERT INTO Commander_System (Campaign_ID, Informationals, Web_Service_URL) VALUES (1, " & informationals & ", '" & url & "');")
        Return StartProgram()
    End Function

    ''' <summary>Initialize Campaign with the given template.</summary>
    Private Shared Sub Import(ByVal main As frmMain, ByVal template As String)
        Ui(Sub()
               main.txtHost.Text = "TestHost"
               main.txtTheatre.Text = "TestTheatre"
               Answers.Enqueue("file:" & template)
               main.cmdImportLog.PerformClick()
           End Sub)
    End Sub

    ''' <summary>The posts the stand-in received, each as its NAME=value lines.</summary>
    Private Shared Function Posts() As String()
        ' Posts are separated by a blank line; RemoveEmptyEntries drops the empty piece after the
        ' last one. If nothing was posted, the record file is missing and ReadAllText throws.
        Return IO.File.ReadAllText(Record).Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' Both Initialize and Build post a report, and each reply is shown as a message right after
    ''' that step's own message.
    ''' </summary>
    <Fact>
    Public Sub InitializeAndBuildReportToTheWebServiceAndShowItsReply()
        Dim service As Process = Nothing
        Dim main As frmMain = Start(1, service)
        Try
            Import(main, RepoPath("tests/data/template/TestCampaign.mis"))
            Mysql("", "tests/data/orders.sql")
            Ui(Sub() main.cmdBuildMission.PerformClick())
            Dim p As String() = Posts()
            Assert.Equal(2, p.Length)
            For Each post As String In p
                ' Each line is cut at its first "=", so only the field names are compared,
                ' checking both that they are present and that they come in order.
                Assert.Equal(Fields, post.Split(CChar(vbLf)).Select(Function(l) l.Split("="c)(0)).ToArray())
            Next
            Assert.Contains("CYCLE=Initialized" & vbLf, p(0))
            Assert.StartsWith("SE_VERSION=" & StrSEVersion & vbLf & "HOST=TestHost" & vbLf & "THEATRE=TestTheatre" & vbLf &
                              "SECTOR=TestMap" & vbLf & "CYCLE=Built" & vbLf & "SEQUENCE=194206151200" & vbLf, p(1))
            ' A successful build sends EXCEPTION with no value as the last line.
            Assert.EndsWith("MISSIONFOLDER=" & User(0).txtMissionFolder & vbLf & "EXCEPTION=", p(1))
            ' Each step's reply (the fields sent) is shown after the step's own message.
            Assert.True(Messages.Count = 4, String.Join(vbLf & "--" & vbLf, Messages))
            Assert.StartsWith("A new campaign has been created", Messages(0))
            ' The reply shown is the post text itself, after a vbNewLine and followed by one vbLf.
            Assert.Equal("Web Service completed with the following response ... " & vbNewLine & p(0) & vbLf, Messages(1))
            Assert.StartsWith("Mission 'SE-TestTheatre-194206151300' is built", Messages(2))
            Assert.Equal("Web Service completed with the following response ... " & vbNewLine & p(1) & vbLf, Messages(3))
        Finally
            QuitProgram()
            service.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' With popups off, the unsupported-sector error shows no message and is posted to the service
    ''' instead.
    ''' </summary>
    <Fact>
    Public Sub WithPopupsOffACriticalMessageGoesToTheWebServiceInstead()
        Dim template As String = IO.Path.Combine(Dir, "Nowhere.mis")
        Dim service As Process = Nothing
        Dim main As frmMain = Start(0, service)
        Try
            ' Changing the MAP line gives the template a sector that the database does not hold.
            IO.File.WriteAllText(template, IO.File.ReadAllText(RepoPath("tests/data/template/TestCampaign.mis")).Replace("MAP TestMap/load.ini", "MAP Nowhere/load.ini"))
            ' ChangeExtension puts Nowhere.properties beside the template, where the import looks
            ' for it.
            IO.File.Copy(RepoPath("tests/data/template/TestCampaign.properties"), IO.Path.ChangeExtension(template, "properties"), True)
            Import(main, template)
            Assert.Empty(Messages)
            ' In this post, EXCEPTION follows THEATRE directly, with no sector or cycle lines
            ' between.
            Assert.Contains("SE_VERSION=" & StrSEVersion & vbLf & "HOST=TestHost" & vbLf & "THEATRE=TestTheatre" & vbLf &
                            "EXCEPTION=Sector Nowhere is not supported in this database. Template initialization ceasing.", Posts()(0))
        Finally
            QuitProgram()
            service.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub HelpLinksOpenTheBrowserAndCreditsOpenAndClose()
        Dim browser As String = IO.Path.Combine(Dir, "xdg-open.txt")
        IO.Directory.CreateDirectory(Dir)
        IO.File.Delete(browser)
        ' Child processes inherit these variables; the PATH entry uses the Unix ":" separator and
        ' comes first, so the xdg-open in stubs/bin is found and writes each URL it gets as a line
        ' of the record file.
        Environment.SetEnvironmentVariable("XDG_OPEN_RECORD", browser)
        Environment.SetEnvironmentVariable("PATH", RepoPath("stubs/bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
        ResetDatabase("tests/data/campaign.sql")
        ' three links the menus can't mix up, in the settings file the program reads at its start
        Dim links As String() = {"http://127.0.0.1/help", "http://127.0.0.1/faq", "http://127.0.0.1/forums"}
        Dim doc As New Xml.XmlDocument()
        doc.Load(ConfigFile)
        ' The "//" path finds the general section at any depth of the settings file.
        doc.SelectSingleNode("//general/StrHelpIP").InnerText = links(0)
        doc.SelectSingleNode("//general/StrFAQIP").InnerText = links(1)
        doc.SelectSingleNode("//general/StrForumsIP").InnerText = links(2)
        doc.Save(ConfigFile)
        Dim main As frmMain = StartProgram()
        Try
            ' one menu at a time: the browser stand-in runs apart from the program
            Dim menus As MenuItem() = {main.MenuHelp, main.MenuFaq, main.MenuForums}
            For i As Integer = 0 To 2
                Dim menu As MenuItem = menus(i)
                Ui(Sub() menu.PerformClick())
                ' Waits up to 50 × 100 ms, that is 5 seconds, for line i + 1 to appear; after that
                ' the assertion below runs anyway and fails if the line is missing.
                For wait As Integer = 1 To 50
                    If IO.File.Exists(browser) AndAlso IO.File.ReadAllLines(browser).Length = i + 1 Then Exit For
                    Thread.Sleep(100)
                Next
                Assert.Equal(links(i), IO.File.ReadAllLines(browser).Last())
            Next
            Ui(Sub()
                   ' The credits dialog must take the queued cmdOK, which the empty queue then
                   ' shows.
                   Answers.Enqueue("cmdOK")
                   main.MenuItem11.PerformClick()
                   Assert.Empty(Answers)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
