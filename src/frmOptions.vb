Option Explicit On
Option Strict On
Imports System.IO
Public Class frmOptions
    Private Const TXT_cmdLogFileLocation = "Locate game logfile (where coop information is written during each mission)"
    Private Const TXT_cmdMissionsFolder = "Select a Folder to store all SEOW Missions for hosting etc..."
    Private Const TXT_CmdForCmdLineLogFile = "Select a Folder to store all .log when DCS is running by command line"
   
    ''' <summary>
    ''' Copies every setting from basCfg into the controls. Load fires only the first time an
    ''' instance is shown, so showing a hidden instance again keeps whatever the controls last held.
    ''' </summary>
    Private Sub frmOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Get parameter from variables
        txtMySQLServer.Text = basCfg.OptionMySQLServer
        txtMySQLLogin.Text = basCfg.OptionMySQLLogin
        txtMySQLPassword.Text = basCfg.OptionMySQLPassword
        txtMySQLPort.Text = basCfg.OptionMySQLPort
        chkUseCompression.Checked = basCfg.OptionChkCompression
        chkUseMySQLTransactions.Checked = basCfg.OptionChkMySQLTransactions
        chkUseExtendedInserts.Checked = basCfg.OptionChkExtendedInserts
        txtLogFileLocation.Text = basCfg.OptionLogFileGameLocation
        chkOverWriteLog.Checked = basCfg.OptionChkOverWriteLogFileGame
        chkRUProperties.Checked = basCfg.OptionChkRUProperties

        txtMissionFolder.Text = basCfg.OptionMisGameFolder
        TxtCmdLineFolder.Text = basCfg.OptionFolderLogFileCmdLine
        chkSplashScreen.Checked = basCfg.ViewSplashScreen
    End Sub

    Private Sub cmdOptionsOK_Click(sender As Object, e As EventArgs) Handles cmdOptionsOK.Click
        ApplyOptionToGlobalVar()
        ' tag of the form in used by the showdialog functio in basMain.vb
        Me.Tag = "CMD_OK"
        ' A dialog result ends ShowDialog and keeps the form alive, so the caller can still read
        ' Tag. It also enables again the windows that the dialog disabled.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Does the same as OK apart from the tag value, which is how the caller tells the two apart.
    ''' </summary>
    Private Sub CmdOptionApply_Click(sender As Object, e As EventArgs) Handles CmdOptionApply.Click
        ApplyOptionToGlobalVar()
        ' tag of the form in used by the showdialog functio in basMain.vb
        Me.Tag = "CMD_APPLY"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The only place this dialog writes to basCfg, and Cancel never reaches it.
    ''' </summary>
    Private Sub ApplyOptionToGlobalVar()
        'MySQL Parameters
        basCfg.OptionMySQLServer = txtMySQLServer.Text
        basCfg.OptionMySQLLogin = txtMySQLLogin.Text
        basCfg.OptionMySQLPassword = txtMySQLPassword.Text
        basCfg.OptionMySQLPort = txtMySQLPort.Text
        basCfg.OptionChkCompression = chkUseCompression.Checked
        basCfg.OptionChkMySQLTransactions = chkUseMySQLTransactions.Checked
        basCfg.OptionChkExtendedInserts = chkUseExtendedInserts.Checked
        basCfg.OptionLogFileGameLocation = txtLogFileLocation.Text
        basCfg.OptionChkOverWriteLogFileGame = chkOverWriteLog.Checked
        basCfg.OptionChkRUProperties = chkRUProperties.Checked
        'All Folders
        basCfg.OptionMisGameFolder = txtMissionFolder.Text
        basCfg.OptionFolderLogFileCmdLine = TxtCmdLineFolder.Text
        'Splashscreen
        basCfg.ViewSplashScreen = chkSplashScreen.Checked

    End Sub
    ''' <summary>
    ''' Leaves basCfg untouched, so "CMD_FALSE" tells the caller the edits were dropped.
    ''' </summary>
    Private Sub cmdOptionsCancel_Click(sender As Object, e As EventArgs) Handles cmdOptionsCancel.Click
        ' tag of the form in used by the showdialog functio in basMain.vb
        Me.Tag = "CMD_FALSE"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ' Event handler when clicl on button for file location of log
    Private Sub cmdLogFileLocation_Click(sender As Object, e As EventArgs) Handles cmdLogFileLocation.Click
        Dim strFilename As String

        If basMain.BrowserDialogFile(strFilename, TXT_cmdLogFileLocation, "All files|*.*") = False Then Exit Sub

        ' An empty name keeps the current path, so picking nothing never blanks the box.
        If strFilename <> "" Then
            txtLogFileLocation.Text = strFilename
        End If

    End Sub
    Private Sub cmdMissionsFolder_Click(sender As Object, e As EventArgs) Handles cmdMissionsFolder.Click
        Dim strFolder As String

        If basMain.BrowserDialogFolder(strFolder, TXT_cmdMissionsFolder) = False Then Exit Sub

        ' An empty folder keeps the current path, as for the log file.
        If strFolder <> "" Then
            txtMissionFolder.Text = strFolder
        End If


    End Sub
    ' Event handler when cliked on button for select folder where log of command line will be stored
    Private Sub CmdForCmdLineLogFile_Click(sender As Object, e As EventArgs) Handles CmdForCmdLineLogFile.Click
        Dim strFolder As String

        If basMain.BrowserDialogFolder(strFolder, TXT_CmdForCmdLineLogFile) = False Then Exit Sub

        ' An empty folder keeps the current path, as for the log file.
        If strFolder <> "" Then
            TxtCmdLineFolder.Text = strFolder
        End If

    End Sub

End Class
