' Provides the main form's load sequence, the tree of user profile entries, and the handlers that
' copy on-screen settings into shared state. Each tree node's index is used as the index into the
' User array, so the selected node decides which profile a handler reads or writes. Some handlers
' store into the selected User entry and others into the campaign-wide CS_ variables. The
' lockAllEvenement flag gates most User writes, and the load handler clears it only after the tree
' is built and the first node is selected. Changing the selection saves the outgoing entry in
' BeforeSelect, then refreshes and saves the incoming entry in AfterSelect.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Form Handlers"
    ''' <summary>
    ''' Order matters here: preferences must load before anything else reads them, and the tree is
    ''' built and its first node selected before lockAllEvenement is cleared at the end.
    ''' </summary>
    Public Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modUtilities.CursorHourGlass()
        Call InitTypeUserForRun(1) 'CR 3.2

        'Load Preferences
        If Not LoadConfigSettings Then
            ' Exit Sub is needed as well, because Application.Exit does not stop this handler;
            ' without it the rest of the load would run with no loaded settings.
            Application.Exit()
            Exit Sub
        End If

        Me.Text = "SEOW DCS - " & (StrDCSVersion)
        ' Only the word is swapped, so a version string "Version X" is shown as "Code Revision X"
        ' in the text box.
        txtCodeRevision.Text = Replace(StrDCSVersion, "Version ", "Code Revision ")
        Call FormRefresh(Me)

        Call SearchIL2InstallFolder()
        'init de la progressbar de la mainform
        Call ProgressBarShow()
        Call ProgressBarTitle("Check all database connections in progress")
        ' The bar gets one step per User element, matching the one ProgressBarPerformStep per
        ' entry in treeViewInitList; for example, User indexes 0 to 3 give a range of 1 to 4.
        Call ProgressBarInit(1, UBound(User) + 1)

        ' this will close automatically. Simply show the splash screen non-modal and the code continues on
        If ViewSplashScreen Then
            splashscreen.Show()
            splashscreen.Close()
        End If

        ' The form is shown before the tree is filled, so the node list and progress bar are drawn
        ' while each entry is added.
        Me.Show()
        Call FormRefresh(Me)

        'load all 'Users' alias and their Library status
        Call treeViewInitList()

        'Sélection automatique du premier Node
        TreeView.SelectedNode = TreeView.Nodes.Item(0)

        ' Entry 0 is tested again here. The controls are refreshed from CS values only when the
        ' test does not return 1, which is the result the connection button reports as a failure.
        If TestDBconnection(0, BuildConnectionString(0), True) <> 1 Then
            refreshAllControlWithCSValues(0, False)
        End If

        ' From here on, the TextChanged, ValueChanged and CheckedChanged handlers that check this
        ' flag start writing control values into the selected User entry.
        lockAllEvenement = False

        ' The progress bar is reset to zero before hiding it, so the next use starts from an empty
        ' bar.
        Call ProgressBarValue(0)
        Call ProgressBarHide()
        Call CursorDefault()

    End Sub


    ''' <summary>
    ''' Runs while SelectedNode is still the node being left, so its index identifies the outgoing
    ''' User entry. That entry's campaign settings are updated, CGM data is cleared and only its
    ''' section is saved before the new node is loaded. On the very first selection SelectedNode is
    ''' Nothing, and nothing is saved.
    ''' </summary>
    Private Sub TreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView.BeforeSelect

        If Not TreeView.SelectedNode Is Nothing Then
            Call modUtilities.subUpdateCampaignSettings(TreeView.SelectedNode.Index)
            Call subClearCGMData()
            'do not save blindly; save only the user tab section
            Call SaveOneDbSection(TreeView.SelectedNode.Index)
        End If

        If Not TreeView.SelectedNode Is Nothing Then
            ' Removes the SlateGray highlight that AfterSelect put on this node, so only the
            ' current node stays marked.
            TreeView.SelectedNode.BackColor = Color.Empty
        End If


    End Sub

    ''' <summary>
    ''' Loads the newly selected entry. It posts that entry's errors, enables its tabs, tests its
    ''' connection, and refreshes the visible tab and the connection text, all using e.Node.Index as
    ''' the User index.
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        Call CursorHourGlass()
        TreeView.SelectedNode.BackColor = Color.SlateGray
        With TextBoxMes
            Call SearchIfThereAreErrorsAndPostMessage(e.Node.Index, True, .Text)
        End With
        ' Tabs are enabled or disabled per entry, so this runs before the current tab is
        ' refreshed.
        Call setEnabledOrDisabledTabs(e.Node.Index)

        'Reset campaign database if connection fail
        If TestDBconnection(e.Node.Index, BuildConnectionString(e.Node.Index), True) <> 1 Then
            refreshAllControlWithCSValues(e.Node.Index, False)
        End If


        ' Only the tab currently shown is refreshed, looked up by its Name.
        Call refreshCurrentTab(e.Node.Index, TabCO.SelectedTab.Name)
        Call refreshConnectionText(e.Node.Index)

        ' While the lock is still set during load, the incoming entry is not written back.
        ' Afterwards, every selection updates and saves the new entry's section straight away.
        If lockAllEvenement = False Then
            Call subUpdateCampaignSettings(e.Node.Index)
            'do not save blindly; save only the user tab section
            Call SaveOneDbSection(e.Node.Index)
        End If

        Call CursorDefault()

    End Sub

#End Region

#Region "Treeview"
    ''' <summary>
    ''' Adds one node per User element in index order. Every handler indexes User by
    ''' TreeView.SelectedNode.Index, so nodes must be added in this same order. The result becomes
    ''' True once the loop finishes.
    ''' </summary>
    Private Function treeViewInitList() As Boolean
        Dim i As Integer
        treeViewInitList = False
        For i = 0 To User.GetUpperBound(0)
            Call AddAndBuildDatabaseItem(i)
            Call CtrlRefresh(TreeView)
            Call ProgressBarPerformStep()
        Next i
        treeViewInitList = True
    End Function

    Private Sub treeViewModifLibItem(ByVal item As Integer)
        ' The node text is reset to the profile code first, then rebuilt together with the loaded
        ' sector and cycle status. A status of "undefined" is passed as an empty string, so no
        ' placeholder appears in the tree.
        TreeView.Nodes.Item(item).Text = User(item).ProfileCode

        'Profile Code - Theatre Name
        Call treeViewBuildLibItem(item, TreeView.Nodes.Item(item).Text, User(item).strLoadedSector, Replace(User(item).StrCycleStatus, "undefined", ""))
    End Sub

#End Region

    ' ======================================================================================================
    ' ======================================================================================================
    '   Secondary screen updates
    '       menuEnabled
    '       CmdEnabled
    ' ======================================================================================================
    ' ======================================================================================================
    Private Sub menuEnabled(ByRef menuItem As MenuItem, ByVal enabled As Boolean)  ' Determines if a menu is enabled
        menuItem.Enabled = enabled
    End Sub
    ''' <summary>
    ''' TRUEWithOptions is simply True, so for a Boolean argument the ElseIf behaves like Else. A
    ''' disabled button keeps the WindowText color and an enabled one gets the Info color.
    ''' </summary>
    Private Sub CmdEnabled(ByRef cmdButton As Button, ByVal enabled As Boolean)  ' Determines whether command button is active
        Dim TRUEWithOptions As Boolean = True ' construct to make the switch easier to use

        cmdButton.Enabled = enabled
        If enabled = False Then
            'administrator button are visible but not functional
            cmdButton.ForeColor = SystemColors.WindowText
        ElseIf enabled = TRUEWithOptions Then
            cmdButton.ForeColor = SystemColors.Info
        End If

    End Sub
    '------------------------------------------
    '    Screen Handlers
    '------------------------------------------
    Private Sub labelMacroHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelMacroHelp.Click
        ' Hides the help text that cmdMacroHelp_Click fills and toggles.
        labelMacroHelp.Visible = False
    End Sub
    ' ************ Changes to text boxes update variables on screen ************
    ' Updates on click anywhere
    Public Sub txtLogFileLocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogFileLocation.TextChanged
        '   Screen updates
        If lockAllEvenement Then Exit Sub 'CR3.3
        ' Assigning the trimmed text raises TextChanged again when trimming changed it; the second
        ' pass finds nothing left to trim and stores the same value.
        txtLogFileLocation.Text = Trim(txtLogFileLocation.Text)
        If Len(txtLogFileLocation.Text) = 0 Then
            ' An emptied box is replaced by the "undefined" placeholder that the reset buttons
            ' also write, so the User entry never stores an empty path.
            txtLogFileLocation.Text = "undefined"
        End If
        ' 2.39
        '   Update variables
        User(TreeView.SelectedNode.Index).txtLogFileLocation = txtLogFileLocation.Text
    End Sub

    Public Sub txtMissionFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMissionFolder.TextChanged
        '   Screen updates
        If lockAllEvenement Then Exit Sub 'CR3.3
        ' Same trim-and-placeholder rule as the log file box, stored into the selected entry's
        ' mission folder.
        txtMissionFolder.Text = Trim(txtMissionFolder.Text)
        If Len(txtMissionFolder.Text) = 0 Then
            txtMissionFolder.Text = "undefined"
        End If
        ' 2.39
        '   Update variables
        User(TreeView.SelectedNode.Index).txtMissionFolder = txtMissionFolder.Text

    End Sub

    Public Sub txtDBLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDBLoc.TextChanged
        '   Screen updates
        If lockAllEvenement Then Exit Sub 'CR3.3
        ' Same trim-and-placeholder rule, stored into the selected entry's MS Access database
        ' location; cmdResetMSAccess_Click writes the same placeholder.
        txtDBLoc.Text = Trim(txtDBLoc.Text)
        If Len(txtDBLoc.Text) = 0 Then
            txtDBLoc.Text = "undefined"
        End If
        ' 2.39
        '   Update variables
        User(TreeView.SelectedNode.Index).txtDBLoc = txtDBLoc.Text

    End Sub

    ''' <summary>
    ''' intCampaignDefaultSkill is shared with the Axis slider's handler, so it holds whichever
    ''' side's slider changed last. CS_Allied_AI_Skill holds only the Allied value. There is no lock
    ''' check, so this also runs while controls are filled during load.
    ''' </summary>
    Private Sub trackSkillAllied_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackSkillAllied.ValueChanged
        '       Screen update for both AXIS AND ALLIED sides; CS variable is side-specific
        Try
            intCampaignDefaultSkill = trackSkillAllied.Value
            Call setAlliedSkillLabelText(intCampaignDefaultSkill)
            Call CtrlRefresh(labelAlliedSkill)
            CS_Allied_AI_Skill = trackSkillAllied.Value
        Catch ex As Exception
            MessageBox("frmMain.trackSkill_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the Allied handler. It overwrites the shared intCampaignDefaultSkill and sets only
    ''' the Axis CS variable.
    ''' </summary>
    Private Sub trackSkillAxis_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackSkillAxis.ValueChanged
        '       Screen update for both AXIS AND ALLIED sides; CS variable is side-specific
        Try
            intCampaignDefaultSkill = trackSkillAxis.Value
            Call setAxisSkillLabelText(intCampaignDefaultSkill)
            Call CtrlRefresh(labelAxisSkill)
            CS_Axis_AI_Skill = trackSkillAxis.Value
        Catch ex As Exception
            MessageBox("frmMain.trackSkill_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollInitialIntelligenceAxis_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollInitialIntelligenceAxis.ValueChanged
        Dim scrollInitialIntelligenceAxisTemp As Integer
        Try
            ' Clamps to 0 to 100 before the label and the CS value see it. For example, 130
            ' becomes Min(130,100)=100, and -5 becomes Max(-5,0)=0.
            scrollInitialIntelligenceAxisTemp = Max(Min(scrollInitialIntelligenceAxis.Value, 100), 0)
            Call setInitialIntelligenceAxisText(scrollInitialIntelligenceAxisTemp)
            Call CtrlRefresh(txtInitialIntelligenceAxis)
            CS_Initial_Campaign_Intelligence_Axis = scrollInitialIntelligenceAxisTemp
        Catch ex As Exception
            MessageBox("frmMain.scrollInitialIntelligenceAxis_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollInitialIntelligenceAllied_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollInitialIntelligenceAllied.ValueChanged
        Dim scrollInitialIntelligenceAlliedTemp As Integer
        Try
            ' Same 0 to 100 clamp as the Axis intelligence handler, applied to the Allied side.
            scrollInitialIntelligenceAlliedTemp = Max(Min(scrollInitialIntelligenceAllied.Value, 100), 0)
            Call setInitialIntelligenceAlliedText(scrollInitialIntelligenceAlliedTemp)
            Call CtrlRefresh(txtInitialIntelligenceAllied)
            CS_Initial_Campaign_Intelligence_Allied = scrollInitialIntelligenceAlliedTemp
        Catch ex As Exception
            MessageBox("frmMain.scrollInitialIntelligenceAllied_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollBridgeRepairTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollBridgeRepairTime.ValueChanged
        Dim scrollBridgeRepairTimeTemp As Integer
        Try
            ' Unlike the intelligence sliders, the value is not clamped and is not stored in the
            ' User entry, only in the campaign CS variable.
            scrollBridgeRepairTimeTemp = scrollBridgeRepairTime.Value
            Call setBridgeRepairTimeText(scrollBridgeRepairTimeTemp)
            Call CtrlRefresh(txtBridgeRepairTime)
            CS_Bridge_Repair_Time = scrollBridgeRepairTimeTemp
        Catch ex As Exception
            MessageBox("frmMain.scrollBridgeRepairTime_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Private Sub scrollIndustrialRepairTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollIndustrialRepairTime.ValueChanged
        ' The lock check and the User write come before the Try, so during load neither the User
        ' entry, the label nor CS_Industrial_Repair_Time is updated.
        If lockAllEvenement Then Exit Sub 'CR3.3
        User(TreeView.SelectedNode.Index).scrollIndustrialRepairTime = scrollIndustrialRepairTime.Value
        Dim scrollIndustrialRepairTimeTemp As Integer
        Try
            scrollIndustrialRepairTimeTemp = scrollIndustrialRepairTime.Value
            Call setIndustrialRepairTimeText(scrollIndustrialRepairTimeTemp)
            Call CtrlRefresh(txtIndustrialRepairTime)
            CS_Industrial_Repair_Time = scrollIndustrialRepairTimeTemp
        Catch ex As Exception
            MessageBox("frmMain.scrollIndustrialRepairTime_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' There is no lock check, so the CS rate follows the scroll bar even while controls are filled
    ''' during load.
    ''' </summary>
    Private Sub scrollAxisVehicleBreakdown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisVehicleBreakdown.ValueChanged
        Try
            Call setAxisVehicleBreakdownText(scrollAxisVehicleBreakdown.Value)
            Call CtrlRefresh(txtAxisVehicleBreakdown)
            CS_Axis_Vehicle_Breakdown_Rate = scrollAxisVehicleBreakdown.Value
        Catch ex As Exception
            MessageBox("frmMain.scrollAxisVehicleBreakdown_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollAlliedVehicleBreakdown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedVehicleBreakdown.ValueChanged
        Try
            Call setAlliedVehicleBreakdownText(scrollAlliedVehicleBreakdown.Value)
            Call CtrlRefresh(txtAlliedVehicleBreakdown)
            CS_Allied_Vehicle_Breakdown_Rate = scrollAlliedVehicleBreakdown.Value
        Catch ex As Exception
            MessageBox("frmMain.scrollAlliedVehicleBreakdown_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollAircraftParking_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAircraftParking.ValueChanged
        ' As with industrial repair time, the value goes into the selected User entry first, and
        ' the whole handler is skipped while the lock is set.
        If lockAllEvenement Then Exit Sub 'CR3.3
        User(TreeView.SelectedNode.Index).scrollAircraftParking = scrollAircraftParking.Value
        Try
            Call setAircraftParkingText(scrollAircraftParking.Value)
            Call CtrlRefresh(labelAircraftParking)
            CS_Aircraft_Parking_Rate = scrollAircraftParking.Value
        Catch ex As Exception
            MessageBox("frmMain.scrollAircraftParking_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    '
    Private Sub setBridgeRepairModeText(ByVal intBridgeRepairMode As Integer)
        ' Modes 0, 1 and 2 each select a label constant. Any other value leaves the previous label
        ' text in place.
        Try
            If intBridgeRepairMode = 0 Then
                lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_NoRepairTxt
                Call CtrlRefresh(lblBridgeRepairMode)
            ElseIf intBridgeRepairMode = 1 Then
                lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_AutomaticRepairTxt
                Call CtrlRefresh(lblBridgeRepairMode)
            ElseIf intBridgeRepairMode = 2 Then
                lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_OnlyEngineersRepairTxt
                Call CtrlRefresh(lblBridgeRepairMode)
            End If
        Catch ex As Exception
            MessageBox("frmMain.setBridgeRepairModeText: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' The description text is set before the CS value is stored, but no CtrlRefresh is called
    ''' here, unlike the other sliders.
    ''' </summary>
    Private Sub scrollBarrageBalloons_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollBarrageBalloons.ValueChanged
        Try
            Call setBarrageBalloonsText(scrollBarrageBalloons.Value)
            CS_Barrage_Balloons = scrollBarrageBalloons.Value
        Catch ex As Exception
            MessageBox("frmMain.scrollBarrageBalloons_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Only values 0, 1 and 2 have a text. Any other value leaves the box unchanged.
    ''' </summary>
    Private Sub setBarrageBalloonsText(ByVal intBarrageBalloons As Integer)

        If intBarrageBalloons = 0 Then
            txtBarrageBalloons.Text = "No barrage balloons/searchlights deployed automatically: command responsibility!"
        ElseIf intBarrageBalloons = 1 Then
            txtBarrageBalloons.Text = "Barrage balloons deployed at idle occupied airfields; searchlights at all airfields"
        ElseIf intBarrageBalloons = 2 Then
            txtBarrageBalloons.Text = "Barrage balloons and searchlights deployed at ALL occupied airfields"
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and the one being unchecked, so each
    ''' handler keeps its own flag in the User entry. Only the newly checked side refreshes the
    ''' database tab.
    ''' </summary>
    Private Sub radioMySQL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioMySQL.CheckedChanged
        If lockAllEvenement Then Exit Sub 'CR3.3
        If radioMySQL.Checked Then
            User(TreeView.SelectedNode.Index).radioMySQL = True
            Call refreshInfoInTabDatabase(TreeView.SelectedNode.Index)
        Else
            User(TreeView.SelectedNode.Index).radioMySQL = False
        End If
    End Sub
    Private Sub radioMSAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioMSAccess.CheckedChanged
        ' Counterpart of the MySQL radio handler. Together they keep radioMySQL and radioMSAccess
        ' in the User entry matching whichever button is checked.
        If lockAllEvenement Then Exit Sub 'CR3.3
        If radioMSAccess.Checked Then
            User(TreeView.SelectedNode.Index).radioMSAccess = True
            Call refreshInfoInTabDatabase(TreeView.SelectedNode.Index)
        Else
            User(TreeView.SelectedNode.Index).radioMSAccess = False
        End If
    End Sub

    '2.90 new gui control

    Private Sub txtMySQLServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMySQLServer.TextChanged
        ' Same trim-and-placeholder rule as the path boxes. An empty server becomes "undefined",
        ' which matches what cmdResetMySQL_Click writes.
        If lockAllEvenement Then Exit Sub 'CR3.3
        txtMySQLServer.Text = Trim(txtMySQLServer.Text)
        If Len(txtMySQLServer.Text) = 0 Then
            txtMySQLServer.Text = "undefined"
        End If
        User(TreeView.SelectedNode.Index).txtMySQLServer = txtMySQLServer.Text
    End Sub

    ''' <summary>
    ''' There is no lock check and no User write. The URL goes into the campaign-wide
    ''' CS_Web_Service_URL, whichever node is selected.
    ''' </summary>
    Public Sub txtWebService_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebService.TextChanged
        '   Screen updates
        txtWebService.Text = Trim(txtWebService.Text)
        If Len(txtWebService.Text) = 0 Then
            txtWebService.Text = "undefined"
        End If

        '   Update variables
        CS_Web_Service_URL = txtWebService.Text

    End Sub
    ''' <summary>
    ''' The escaped, trimmed text is used only to detect an empty box. The value finally stored is
    ''' the raw box text, which overwrites the escaped form. For example, an empty box writes
    ''' "undefined" back to the box, and CS_Auto_Archive_Folder then ends as "undefined".
    ''' </summary>
    Public Sub txtAutoArchiveFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoArchiveFolder.TextChanged
        Try
            '   Screen updates
            CS_Auto_Archive_Folder = Trim(Regex.Escape(txtAutoArchiveFolder.Text))
            If Len(Trim(CS_Auto_Archive_Folder)) = 0 Then 'CR3.3
                CS_Auto_Archive_Folder = "undefined"
                txtAutoArchiveFolder.Text = CS_Auto_Archive_Folder
            End If

            '   Update variables
            CS_Auto_Archive_Folder = txtAutoArchiveFolder.Text

        Catch ex As Exception
            MessageBox("frmMain.txtAutoArchiveFolder_TextChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try

    End Sub


    ''' <summary>
    ''' An empty connection string means nothing is tested and the no-connection state is shown.
    ''' Otherwise a test result of 1 is reported with a provider-specific message built from
    ''' Err.Description. Campaign settings are reloaded only when the entry's error status is
    ''' exactly "NO ERROR". The node label, icon and connection text are refreshed in every case.
    ''' </summary>
    Private Sub cmdDatabaseConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDatabaseConnection.Click
        Dim MyCaption As String
        Dim PossibleError As Integer
        Call CursorHourGlass()

        MyCaption = BuildConnectionString(TreeView.SelectedNode.Index)     'chaine de connexion

        Select Case MyCaption
            Case Is <> "" 'connexion strings is built
                PossibleError = TestDBconnection(TreeView.SelectedNode.Index, MyCaption, False)
                If PossibleError = 1 Then
                    If User(TreeView.SelectedNode.Index).DatabaseProvider = "mysql" Then
                        LabelConnectionResultTxt("MySQL/ADO Connection failed: " & Err.Description, True, True)
                    End If
                    If User(TreeView.SelectedNode.Index).DatabaseProvider = "msaccess" Then
                        LabelConnectionResultTxt("MSAccess/ADO Connection failed: " & Err.Description, True, True)
                    End If
                    ' After the provider-specific failure line, a generic no-connection line and
                    ' status text are posted as well.
                    LabelConnectionResultTxt("No database connection.", False, True)
                    StatusLabelTxt("No valid database connection.", True)
                End If

            Case "" 'if nothing is built then no connection is allowed and no user failed connection can be returned
                LabelConnectionResultTxt("No database connection.", False, True)
                StatusLabelTxt("No valid database connection.", True)
                TxtdbConnection.ForeColor = Color.Firebrick
                Call FormRefresh(Me)
        End Select

        With TextBoxMes
            Call SearchIfThereAreErrorsAndPostMessage(TreeView.SelectedNode.Index, True, .Text)
        End With

        If User(TreeView.SelectedNode.Index).LibErrorStatus = "NO ERROR" Then
            Call subClearCGMData()
            Call subLoadCampaignSettings(TreeView.SelectedNode.Index)
            refreshAllControlWithCSValues(TreeView.SelectedNode.Index, False)
        End If
        Call treeViewModifLibItem(TreeView.SelectedNode.Index)
        Call getIconTreeView(TreeView.SelectedNode.Index)
        Call refreshConnectionText(TreeView.SelectedNode.Index)

        Call CursorDefault()
    End Sub

    ''' <summary>
    ''' Passing True, where load and selection pass False, makes the refresh restore the defaults
    ''' for the selected entry.
    ''' </summary>
    Private Sub cmdRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreDefaults.Click
        Call CursorHourGlass()
        Call refreshAllControlWithCSValues(TreeView.SelectedNode.Index, True)
        Call CursorDefault()
    End Sub

    ''' <summary>
    ''' Assigning the boxes raises their TextChanged handlers as well. The explicit copies that
    ''' follow still set every field of the User entry, including those whose boxes have no handler
    ''' here. 3306 is the standard MySQL port.
    ''' </summary>
    Private Sub cmdResetMySQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetMySQL.Click
        '   Screen updates
        txtMySQLServer.Text = "undefined"
        txtMySQLPort.Text = "3306"
        txtMySQLLogin.Text = ""
        txtMySQLPassword.Text = ""
        txtMySQLDatabase.Text = ""

        '   Update variables
        User(TreeView.SelectedNode.Index).txtMySQLServer = txtMySQLServer.Text
        User(TreeView.SelectedNode.Index).txtMySQLPort = txtMySQLPort.Text
        User(TreeView.SelectedNode.Index).txtMySQLLogin = txtMySQLLogin.Text
        User(TreeView.SelectedNode.Index).txtMySQLPassword = txtMySQLPassword.Text
        User(TreeView.SelectedNode.Index).txtMySQLDatabase = txtMySQLDatabase.Text

        ' The provider is cleared only if this entry was using MySQL, so an entry set to MS Access
        ' keeps its provider.
        If User(TreeView.SelectedNode.Index).DatabaseProvider = "mysql" Then
            User(TreeView.SelectedNode.Index).DatabaseProvider = "undefined"
        End If
    End Sub

    ''' <summary>
    ''' Clears only the MS Access location. The provider is reset to "undefined" only if the entry
    ''' was using MS Access.
    ''' </summary>
    Private Sub cmdResetMSAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetMSAccess.Click
        '   Screen updates
        txtDBLoc.Text = "undefined"

        '   Update variables
        User(TreeView.SelectedNode.Index).txtDBLoc = txtDBLoc.Text

        If User(TreeView.SelectedNode.Index).DatabaseProvider = "msaccess" Then
            User(TreeView.SelectedNode.Index).DatabaseProvider = "undefined"
        End If

    End Sub
    Private Sub scrollArtilleryRange_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollArtilleryRange.ValueChanged
        Try
            ' Clamped to 0 to 100, like the intelligence sliders. For example, 250 is stored as
            ' 100.
            Dim scrollArtilleryRangeTemp As Integer = Max(Min(scrollArtilleryRange.Value, 100), 0)
            Call setArtilleryRangeText(scrollArtilleryRangeTemp)
            CS_Artillery_Range = scrollArtilleryRangeTemp
        Catch ex As Exception
            MessageBox("frmMain.scrollArtilleryRange_ValueChanged: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmdMacroHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMacroHelp.Click
        Try
            ' Each token's current value is shown with its spaces removed; for example, a theatre
            ' "A B" is listed as "AB". The host, theatre and sector values come from the selected
            ' User entry, and the database and login values come from the boxes as currently
            ' typed.
            labelMacroHelp.Text = "This MySQL server folder path can contain DCS tokens, which are expanded according to current DCS and campaign settings. The possible tokens (and current values) are: " & vbNewLine & "$HOST (" & Replace(User(TreeView.SelectedNode.Index).TxtHost, " ", "") & "), " & "$THEATRE (" & Replace(User(TreeView.SelectedNode.Index).TxtTheatre, " ", "") & "), " & "$SECTOR (" & Replace(User(TreeView.SelectedNode.Index).strLoadedSector, " ", "") & "), " & "$SEDB (" & Replace(txtMySQLDatabase.Text, " ", "") & "), " & "$SEDBLOGIN (" & Replace(txtMySQLLogin.Text, " ", "") & "), " & "$SEVERSION (" & Replace(StrSEVersion, " ", "") & "). " & vbNewLine & vbNewLine & "Uploaded files will be written to the server folder path using a MySQL FILE operation. If left empty or undefined, no MySQL FILE operations will be attempted. Use ""/"" characters to separate folders."
            ' Toggling means a second click hides the text again. Clicking the label also hides
            ' it.
            labelMacroHelp.Visible = Not labelMacroHelp.Visible
        Catch ex As Exception
            MessageBox("frmMain.cmdMacroHelp_Click: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' If the dialog is cancelled or returns an empty path, the box is left unchanged. Otherwise
    ''' setting Text raises txtLogFileLocation_TextChanged, which trims the path and stores it in
    ''' the User entry unless the lock is set.
    ''' </summary>
    Private Sub cmdLogFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogFileLocation.Click
        Dim sFolder As String
        Dim sPrompt As String

        sPrompt = "Locate game logfile (where coop information is written during each mission)"
        If Not BrowserDialogFile(sFolder, sPrompt, "All files|*.*") Then Exit Sub
        If sFolder <> "" Then
            txtLogFileLocation.Text = sFolder
        End If
    End Sub
    ''' <summary>
    ''' The box assignment raises the TextChanged handler, and then the direct assignment overwrites
    ''' the User entry with the dialog path exactly as returned. This also happens while the lock is
    ''' set.
    ''' </summary>
    Private Sub cmdMissionsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMissionsFolder.Click
        Dim sFolder As String
        Dim sPrompt As String

        sPrompt = "Select a Folder to store all SEOW Missions for hosting etc..."
        If Not BrowserDialogFolder(sFolder, sPrompt) Then Exit Sub
        If sFolder <> "" Then
            txtMissionFolder.Text = sFolder
            User(TreeView.SelectedNode.Index).txtMissionFolder = sFolder
        End If
    End Sub

End Class
