''' <summary>
''' Runs the program as it runs itself: one UI thread, the real frmMain default instance, the
''' settings file beside the exe. Modal dialogs opened by the program are answered by a watchdog
''' timer: message boxes are recorded and closed, other dialogs get the button queued in Answers.
''' </summary>
Public Module Harness
    Private uiThread As Thread
    Private uiContext As Control
    Private watchdog As System.Windows.Forms.Timer
    ''' <summary>Texts of the program's message boxes, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Names of the buttons to click, one per dialog (e.g. "cmdOK", "cmdCancel", "close"), or "file:" and a path for a file dialog.</summary>
    Public ReadOnly Answers As New Queue(Of String)

    ''' <summary>Runs action on the UI thread and waits for it.</summary>
    Public Sub Ui(ByVal action As Action)
        SyncLock Messages
            If uiThread Is Nothing Then
                Dim ready As New ManualResetEvent(False)
                uiThread = New Thread(Sub()
                                          Application.EnableVisualStyles()
                                          uiContext = New Control()
                                          uiContext.CreateControl()
                                          watchdog = New System.Windows.Forms.Timer() With {.Interval = 200}
                                          AddHandler watchdog.Tick, AddressOf AnswerDialogs
                                          watchdog.Start()
                                          ready.Set()
                                          Application.Run()
                                      End Sub)
                uiThread.SetApartmentState(ApartmentState.STA)
                uiThread.IsBackground = True
                uiThread.Start()
                ready.WaitOne()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        uiContext.Invoke(New MethodInvoker(Sub()
                                               Try
                                                   action()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub))
        If failure IsNot Nothing Then Throw New Exception("On the UI thread: " & failure.Message, failure)
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal Then Continue For
            If TypeOf f Is frmPRIBEDOR Then
                Messages.Add(DirectCast(f, frmPRIBEDOR).txtMessage.Text)
                f.Close()
            ElseIf Answers.Count > 0 Then
                Dim answer As String = Answers.Dequeue()
                If answer = "close" Then
                    f.Close()
                ElseIf answer.StartsWith("file:") Then
                    ' A file dialog (Mono's own form): the path goes into the file-name box, then Open.
                    f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer.Substring(5)
                    f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                Else
                    DirectCast(f.Controls(answer), Button).PerformClick()
                End If
            End If
        Next
    End Sub

    ''' <summary>The repository's root (db/, tests/data/).</summary>
    Public Function RepoPath(ByVal relative As String) As String
        Dim dir As String = Environment.GetEnvironmentVariable("SOLVONEX_ROOT")
        If String.IsNullOrEmpty(dir) Then
            dir = IO.Path.GetDirectoryName(GetType(Harness).Assembly.Location)
            While Not IO.File.Exists(IO.Path.Combine(dir, "db/schema.sql"))
                dir = IO.Path.GetDirectoryName(dir)
            End While
        End If
        Return IO.Path.Combine(dir, relative)
    End Function

    ''' <summary>The settings file beside the exe (basCfg.CONFIG_FILE_NAME).</summary>
    Public ReadOnly ConfigFile As String = IO.Path.GetDirectoryName(GetType(frmMain).Assembly.Location) & basCfg.CONFIG_FILE_NAME.Replace("\", "/")
    Private ReadOnly ShippedSettings As Byte() = IO.File.ReadAllBytes(RepoPath("src" & basCfg.CONFIG_FILE_NAME.Replace("\", "/")))

    ''' <summary>A key of the first profile in the settings file beside the exe.</summary>
    Public Function ProfileSetting(ByVal key As String) As String
        Dim doc As New Xml.XmlDocument()
        doc.Load(ConfigFile)
        Return doc.SelectSingleNode("//DB01/" & key).InnerText
    End Function

    ''' <summary>Database named by the settings file's profile.</summary>
    Public Function DatabaseName() As String
        Return ProfileSetting("txtMySQLDatabase")
    End Function

    ''' <summary>Runs SQL files (or text) on the profile's MariaDB database with the mysql client.</summary>
    Public Sub Mysql(ByVal sql As String, ParamArray files As String())
        Dim text As New Text.StringBuilder(sql & vbLf)
        For Each f As String In files
            text.Append(IO.File.ReadAllText(RepoPath(f))).Append(vbLf)
        Next
        Dim info As New ProcessStartInfo("mysql", "-h 127.0.0.1 -u solvonex -psolvonex " & DatabaseName()) With {
            .RedirectStandardInput = True, .RedirectStandardError = True, .UseShellExecute = False}
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(text.ToString())
            p.StandardInput.Close()
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("mysql: " & err)
        End Using
    End Sub

    ''' <summary>Puts back the shipped settings file, empties the database and the profile's folders and loads the schema, then the given data files.</summary>
    Public Sub ResetDatabase(ParamArray dataFiles As String())
        IO.File.WriteAllBytes(ConfigFile, ShippedSettings)
        ' a new campaign also starts with empty mission and log folders
        For Each folder As String In {ProfileSetting("txtMissionFolder"), IO.Path.GetDirectoryName(ProfileSetting("txtLogFileLocation"))}
            If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            IO.Directory.CreateDirectory(folder)
        Next
        Mysql("DROP DATABASE IF EXISTS " & DatabaseName() & "; CREATE DATABASE " & DatabaseName() & "; USE " & DatabaseName() & ";",
              New String() {"db/schema.sql"}.Concat(dataFiles).ToArray())
    End Sub

    ''' <summary>One value of a query on the profile's database, through the program's own connection.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Dim result As Object = Nothing
        Ui(Sub()
               Dim rs As New ADODB.Recordset
               modDB.openDBRecordset(0, rs, sql)
               If Not rs.EOF Then result = rs.Fields(0).Value
               rs.Close()
           End Sub)
        Return result
    End Function

    ''' <summary>Starts the main window as the program does and waits until its Load has run.</summary>
    Public Function StartProgram() As frmMain
        Dim main As frmMain = Nothing
        Ui(Sub()
               Messages.Clear()
               main = Global.SOLVONEX.My.MyProject.Forms.frmMain
               main.Show()
               Application.DoEvents()
           End Sub)
        Return main
    End Function

    ''' <summary>Closes the main window (its Closing saves settings) so the next start is a fresh one.</summary>
    Public Sub QuitProgram()
        Ui(Sub()
               If Global.SOLVONEX.My.MyProject.Forms.frmMain IsNot Nothing Then Global.SOLVONEX.My.MyProject.Forms.frmMain.Close()
               Global.SOLVONEX.My.MyProject.Forms.frmMain = Nothing
               modDB.CloseDBConnection()
               basLog.RunBy = 0   ' as in a new process: no message boxes before the next Load
           End Sub)
    End Sub
End Module
