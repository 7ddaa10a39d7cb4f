Public Class splashscreen

    ' variable section
    '---------------------
    Dim objTimer As New System.Windows.Forms.Timer
    Dim Shared alarmCounter As Integer = 1
    Dim Shared exitFlag As Boolean = False
    ''' <summary>
    ''' Shared, so once set to 1 it stays 1 for any later instance; nothing here resets it.
    ''' </summary>
    Dim Shared intKillFlag As Integer
    ' ================================================================================================================================================
    ' set Method
    '------------------------------------------------------------------------------------------------------------------------------------------------
    ' called at to initialize the form instance
    '------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub splashscreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler objTimer.Tick, AddressOf TimerEventProcessor

        LbVersion.Text = basCfg.StrDCSVersion
        'Call to force Visual Change
        CtrlRefresh(Me)

        ' Adjust the Interval property to 8000 milliseconds. *
        objTimer.Interval = 8000
        ' The first Tick comes 8000 ms (8 s) after this start.
        objTimer.Start()
        '===Display Form
        ' Mono maps a window shown inside its own Load only when Load returns; hiding it first
        ' makes this Show map it now, for the wait below.
        Me.Hide()
        Me.Show()
        ' Loop until the alarm is dismissed. *
        Do Until exitFlag
            ' Load does not return during this loop, so messages must be pumped here or the Tick
            ' and Click handlers could never set the flag.
            Application.DoEvents()
            If intKillFlag = 1 Then
                objTimer.Stop()
                objTimer.Dispose()
                Exit Sub
            End If
        Loop
    End Sub

    Private Shared Sub TimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        intKillFlag = 1

    End Sub

    ''' <summary>
    ''' A banner click ends the wait before the 8 s timer.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        intKillFlag = 1
        Exit Sub

    End Sub

    ''' <summary>
    ''' ErrorLEVEL 0
    ''' Shell to the project URL if the link is clicked
    ''' </summary>
    Private Sub linkFENDALIA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles linkFENDALIA.Click
        OpenURL("http://campaign-project.example/")
    End Sub


    ''' <summary>
    ''' ErrorLEVEL 1
    ''' Save the option to avoid Splashscreen if Checked
    ''' </summary>
    Private Sub chkKillSplashScreen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKillSplashScreen.CheckedChanged

        ' Checked means hide: the box is the inverse of ViewSplashScreen.
        If chkKillSplashScreen.Checked = True Then
            basCfg.ViewSplashScreen = False
        Else
            basCfg.ViewSplashScreen = True
        End If

        Try
            ' Saved on every toggle; if the save fails, the in-memory value keeps its new state.
            basCfg.SaveOptionSectionWithOpenFile()

        Catch ex As Exception
            basMess.MessageBox("splashscreen_Click: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub
End Class
