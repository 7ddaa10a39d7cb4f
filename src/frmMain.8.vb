' Connects menu, context-menu, tab and closing events of the main form to campaign operations, and
' refreshes controls from the settings entry User(item). That entry is picked by the index of the
' selected TreeView node, which most handlers read directly. The refresh routines set enabled and
' visible state from IsDbConnectExist, IsCampaignInitialized and StrCycleStatus. Build is offered
' in the Initialized, Analyzed and ClockAdvance states, and Analyze only in Built. FlushIP checks
' its guards, asks for confirmation, runs the flush and then refreshes error messages, tabs, the
' current tab and the tree item, in that order. Every close path writes campaign settings and
' option sections back through the save helpers.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ADODB
Imports System.Data.Odbc

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled only when the item's cycle status is "Built"; RefreshCmdButtons disables it in every
    ''' other state it sets.
    ''' </summary>
    Public WithEvents cmdAnalyzeLastMission As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled whenever the item has a database connection, whatever its cycle status.
    ''' </summary>
    Public WithEvents cmdFlushDatabaseOK As System.Windows.Forms.Button
    ''' <summary>
    ''' Filled from User(item).txtFolderLogFileCommandLine when the Settings tab is refreshed.
    ''' </summary>
    Public WithEvents TxtCmdLineFolder As System.Windows.Forms.TextBox

#Region "1. Constant declaration"



    ' constants related to tab page names
#End Region


#Region "4. Generate File menu subprocesses"

#Region "File.1. FlushIP"
    ''' <summary>
    ''' item indexes both User and the TreeView nodes. The method stops early on an undefined
    ''' provider, on a refused authorization, or when the confirmation dialog leaves its Tag as
    ''' "CMD_FALSE".
    ''' </summary>
    Private Sub FlushIP(ByVal item As Integer)

        ' "undefined" is the provider value refreshInfoInTabDatabase stores when neither storage
        ' radio is set, or when both are.
        If User(item).DatabaseProvider = "undefined" Then
            StatusLabelTxt("No database connection defined.", True)
            FormRefresh(Me)
            MessageBox("No database connection defined.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' On False the method returns without any status text or message box of its own.
        If isAuthorizationAllowed(item) = False Then
            Exit Sub
        End If

        ' Loading the frmFlushInProgress form
        frmFlushInProgress.ShowDialog()
        ' does the user validate the operation
        If frmFlushInProgress.Tag = "CMD_FALSE" Then Exit Sub

        ' A failure inside subFlushIP is reported here but does not stop the refresh steps below,
        ' so they run whether or not the flush finished.
        Try
            CursorHourGlass()
            subFlushIP(item)
            FormRefresh(Me)
        Catch e As Exception
            ' Err.Number and Err.Description come from the VB Err object, which is filled from the
            ' exception caught here.
            MessageBox("frmMain.FlushIP: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try

        ' Error messages are posted before the tabs are re-enabled, so the tab states below
        ' reflect the cycle status left by the flush.
        SearchIfThereAreErrorsAndPostMessage(item, True, TextBoxMes.Text)
        setEnabledOrDisabledTabs(item)
        ' The tab currently shown is redrawn by name, so its content matches the new state without
        ' switching tabs.
        refreshCurrentTab(item, TabCO.SelectedTab.Name)
        treeViewModifLibItem(item)
        ' Restores the cursor set before the flush; it also runs after a caught error, because the
        ' Catch does not exit.
        CursorDefault()

    End Sub
#End Region

#End Region


#Region "5. Generate ContextMenuStrip sub-processes"

    ''' <summary>
    ''' Uses the selected node's index as the item, so a node must be selected when the context menu
    ''' is used.
    ''' </summary>
    Private Sub MenuFlushIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FlushIP(Me.TreeView.SelectedNode.Index)
    End Sub

#End Region


#Region "6. Generate Menu sub-process"

#Region "Menu.About"
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        ' A new dialog instance is created on each click and shown modally.
        Dim NewAboutBox As New frmTabCredits
        NewAboutBox.ShowDialog()
    End Sub
#End Region

#Region "Menu.Configure.hostname"
    Private Sub MenuHostName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHostName.Click
        ' Unlocks the host box for editing. refreshInfoInTabGenerate locks it again on the next
        ' refresh once the campaign is initialized.
        TxtEnabled(Me.txtHost, True)
        Me.txtHost.Focus()
    End Sub
#End Region

#Region "Menu.Help"
    Private Sub MenuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelp.Click
        ' StrHelpIP, StrFAQIP and StrForumsIP are passed straight to OpenURL and are not checked
        ' here.
        OpenURL(StrHelpIP)
    End Sub
#End Region

#Region "Menu.FAQ"
    Private Sub MenuFaq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFaq.Click
        OpenURL(StrFAQIP)
    End Sub
#End Region

#Region "Menu.Forums"
    Private Sub MenuForums_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuForums.Click
        OpenURL(StrForumsIP)
    End Sub
#End Region

#Region "Menu.Quit"
    ''' <summary>
    ''' Handles the older Closing event, which fires on every close, including the Me.Close call in
    ''' MenuQuit_Click. The Quit menu therefore saves the option section twice.
    ''' </summary>
    Private Sub ControlBox_Click(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SaveOptionSectionWithOpenFile()
    End Sub
    Private Sub MenuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuQuit.Click
        ' Campaign settings for the selected item are written before closing; frmMain_FormClosing
        ' then repeats this step.
        subUpdateCampaignSettings(Me.TreeView.SelectedNode.Index)
        SaveOptionSectionWithOpenFile()
        Me.Close()
    End Sub
#End Region


    ''' <summary>
    ''' Runs on every close path: it posts outstanding errors, updates campaign settings and saves
    ''' the database section of the selected item. It needs a selected node.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SearchIfThereAreErrorsAndPostMessage(Me.TreeView.SelectedNode.Index, True, Me.TextBoxMes.Text)
        subUpdateCampaignSettings(Me.TreeView.SelectedNode.Index)
        SaveOneDbSection(Me.TreeView.SelectedNode.Index)
    End Sub
#End Region


#Region "7. Generate Tab subprocess"

#Region "Tab.1. Generate"

#Region "2006-02-02"

    ''' <summary>
    ''' Lets the user pick an Access .mdb file, starting in the folder of the current txtDBLoc
    ''' value.
    ''' </summary>
    Private Sub cmdMSAccessDBFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMSAccessDBFolder.Click
        Dim dlg As New OpenFileDialog
        Try
            dlg.InitialDirectory = Me.txtDBLoc.Text
            dlg.Title = "Locate the SEOW database (.mdb) file"
            dlg.Filter = "Access Databases (*.mdb)|*.mdb"
            dlg.RestoreDirectory = True
            ' CheckFileExists is a dialog setting (True by default), not a test of the chosen
            ' path, so in practice only the OK result decides this branch.
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK AndAlso dlg.CheckFileExists Then
                Me.txtDBLoc.Text = dlg.FileName
                ' The provider becomes "msaccess" only when a file is accepted; a cancelled dialog
                ' leaves both the provider and txtDBLoc unchanged.
                User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "msaccess"
            End If
        Catch ex As Exception
            MessageBox("frmMain.cmdDatabaseFolder_Click: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub radioMySQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioMySQL.Click
        Try
            ' Unchecking only hides the MySQL panel and leaves the stored provider as it was;
            ' checking switches it to "mysql".
            If Me.radioMySQL.Checked = True Then
                User(Me.TreeView.SelectedNode.Index).DatabaseProvider = "mysql"
                Me.panelMySQL.Visible = True
            Else
                Me.panelMySQL.Visible = False
            End If
            ' Any earlier connection-test result is cleared, because it referred to the previous
            ' provider choice.
            labelConnectionResult.Text = ""
            FormRefresh(Me)
        Catch ex As Exception
            MessageBox("frmMain.radioMySQL_Check: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub

#End Region

#Region "2006-02-03"

    Private Sub scrollPilotLossAllied_valueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollPilotLossAllied.ValueChanged
        Try
            ' The scroll value is stored unscaled as the Allied penalty, and the label shows the
            ' same number of points.
            CS_Pilot_Loss_Penalty_Allied = scrollPilotLossAllied.Value
            lblPilotLossAllied.Text = "... Allied Pilot Loss = " & CS_Pilot_Loss_Penalty_Allied & " points"
        Catch ex As Exception
            MessageBox("frmMain.scrollPilotLossAllied_Changed: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub scrollPilotLossAxis_valueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollPilotLossAxis.ValueChanged
        Try
            ' Same rule as the Allied bar: the raw scroll value becomes the Axis penalty in
            ' points.
            CS_Pilot_Loss_Penalty_Axis = scrollPilotLossAxis.Value
            Me.lblPilotLossAxis.Text = "... Axis Pilot Loss = " & CS_Pilot_Loss_Penalty_Axis & " points"
        Catch ex As Exception
            MessageBox("frmMain.scrollPilotLossAxis_Changed: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub setAxisVehicleBreakdownText(ByVal intBreakdownRate As Integer)
        ' Only the displayed percentage is capped at 100; for example 130 shows "100%", while the
        ' caller's value is not changed.
        txtAxisVehicleBreakdown.Text = "Axis Vehicle Breakdown: " & Min(100, intBreakdownRate) & "% of stationary vehicles are out of service"
    End Sub

    Private Sub setAlliedVehicleBreakdownText(ByVal intBreakdownRate As Integer)
        txtAlliedVehicleBreakdown.Text = "Allied Vehicle Breakdown: " & Min(100, intBreakdownRate) & "% of stationary vehicles are out of service"
    End Sub

    Private Sub setAircraftParkingText(ByVal intParkingRate As Integer)
        ' Same display cap as the breakdown labels: a rate of 150 is shown as 100%.
        labelAircraftParking.Text = "Aircraft Parking: " & Min(100, intParkingRate) & "% of idle aircraft will be parked at airfields"
    End Sub


    Private Sub scrollControlRadius_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollControlRadius.ValueChanged
        Try
            ' The label is updated and repainted at once, so it follows the scroll bar while it is
            ' dragged; then the value is stored.
            setControlRadiusText(scrollControlRadius.Value)
            CtrlRefresh(labelControlRadius)
            ' CS_Control_Radius keeps the raw scroll units, which are tenths of a kilometre.
            CS_Control_Radius = scrollControlRadius.Value
        Catch ex As Exception
            MessageBox("frmMain.scrollControlRadius_ValueChanged: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub


    Private Sub setControlRadiusText(ByVal intControlRadius As Integer)
        ' Divides by 10 for kilometres with one decimal: 25 shows "2.5 km", and 5 shows "0.5 km"
        ' because of the "#0.0" format.
        labelControlRadius.Text = "Airbase/Bridge/Control Point Radius (" & Format(intControlRadius / 10, "#0.0") & " km)"
    End Sub

#End Region

    Private Sub refreshMenuItems(ByVal item As Integer)
        ' The host-name menu is offered only while a connection exists and the campaign is not yet
        ' initialized, the same period in which txtHost may be edited.
        If IsDbConnectExist(item) = True Then
            If User(item).IsCampaignInitialized = False Then
                menuEnabled(MenuHostName, True)
            Else
                menuEnabled(MenuHostName, False)
            End If

        Else
            menuEnabled(MenuHostName, False)
        End If
    End Sub
#Region "Button générer"
    ''' <summary>
    ''' Sets the cycle buttons from the item's state. Before initialization only the import button
    ''' can be enabled; after it, the cycle status decides between Build and Analyze.
    ''' </summary>
    Private Sub RefreshCmdButtons(ByVal item As Integer)
        Dim hostname As Boolean
        Dim theatre As Boolean


        ' Control data button state (populate, init, ...)
        If User(item).IsCampaignInitialized = False Then ' if the campaign is not initialized in Common
            ' Removing "undefined" treats a box that holds only that word as empty: "undefined"
            ' gives length 0 and False, while "host1" gives True.
            hostname = (Len(Replace(txtHost.Text, "undefined", "")) <> 0)
            theatre = (Len(Replace(txtTheatre.Text, "undefined", "")) <> 0)
            ' Starting a campaign needs three things at once: a connection, a host name and a
            ' theatre.
            CmdEnabled(cmdImportLog, ((IsDbConnectExist(item) = True) And hostname And theatre))
            CmdEnabled(cmdBuildMission, False)
            CmdEnabled(cmdAnalyzeLastMission, False)
            If cmdImportLog.Enabled = True Then
                StatusLabelTxt("You can now initialize a campaign.", False)
            End If
        Else
            ' A status outside the four listed values leaves these buttons as they were. In the
            ' uninitialized branch cmdFlushIP is not changed at all.
            Select Case User(item).StrCycleStatus

                Case "Initialized", "Analyzed", "ClockAdvance"
                    CmdEnabled(cmdImportLog, False)
                    CmdEnabled(cmdBuildMission, True)
                    CmdEnabled(cmdAnalyzeLastMission, False)
                    CmdEnabled(cmdFlushIP, True)

                Case "Built"
                    CmdEnabled(cmdImportLog, False)
                    CmdEnabled(cmdBuildMission, False)
                    CmdEnabled(cmdAnalyzeLastMission, True)
                    CmdEnabled(cmdFlushIP, False)
            End Select
        End If

        ' flush command
        CmdEnabled(cmdFlushDatabaseOK, IsDbConnectExist(item))
        FormRefresh(Me)
    End Sub

#End Region


#Region "Button connexion"

    ''' <summary>
    ''' Builds the connection summary from the stored User(item) values, not from the text boxes.
    ''' For any other provider the text is left unchanged, but the colour is still set.
    ''' </summary>
    Private Sub refreshConnectionText(ByVal item As Integer)
        If IsDbConnectExist(item) = True Then
            Select Case User(item).DatabaseProvider
                Case "msaccess"
                    ' The prefix and path together are cut to 150 characters, so a long .mdb path
                    ' loses its tail.
                    TxtDBConnectionTxt(Strings.Left("MSAccess (" & User(item).txtDBLoc & ")", 150), False)
                Case "mysql"
                    TxtDBConnectionTxt("mysql://""" & User(item).txtMySQLLogin & """@" & User(item).txtMySQLServer & ":" & User(item).txtMySQLPort & "/" & User(item).txtMySQLDatabase, False)
            End Select
            TxtdbConnection.ForeColor = System.Drawing.SystemColors.Info
        Else
            TxtDBConnectionTxt("", False)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the Generate tab: host and theatre fields, status text and whether the mission
    ''' length may change. Clock changes start allowed, and the branches below turn them off.
    ''' </summary>
    Private Sub refreshInfoInTabGenerate(ByVal item As Integer)
        Dim blnClockChangeEnabled As Boolean = True
        Dim strDur As String
        Dim datEndTime As Date
        Dim strStatus As String

        ' Control data button state (populate, init, ...)
        '-----------------------------------------------
        If Not IsDbConnectExist(item) = True Then
            ' If no connexion
            TxtEnabled(txtHost, False)
            ' Without a connection the stored host and theatre in User(item) are also cleared, not
            ' only the text boxes.
            TxtHostTxt("", False)
            User(item).TxtHost = ""
            TxtEnabled(txtTheatre, False)
            TxtTheatreTxt("", False)
            User(item).TxtTheatre = ""
            blnClockChangeEnabled = False
            StatusLabelTxt("No valid database connection.", True)
            LabelConnectionResultTxt("No database connection.", False, True)
        Else ' If connexion
            TxtHostTxt(User(item).TxtHost, False)
            TxtTheatreTxt(User(item).TxtTheatre, False)
            'connexion is OK

            ' if the campaign is not initialized
            If User(item).IsCampaignInitialized = False Then

                ' enable txtHost and txtTheatre globals
                TxtEnabled(txtHost, True)
                TxtEnabled(txtTheatre, True)
                ' Before initialization the mission length can always be edited, whatever the Fog
                ' of War setting.
                blnClockChangeEnabled = True

                LabelConnectionResultTxt("", False, False)

            ElseIf User(item).IsCampaignInitialized = True Then ' if the campaign is initialized

                ' disable txtHost and txtTheatre globals
                TxtEnabled(txtHost, False)
                TxtEnabled(txtTheatre, False)

                ' status text
                If intCycleExecutionDuration > 0 Then
                    ' The duration is shown only when positive; zero or less gives no "(n sec)"
                    ' suffix.
                    strDur = "(" & intCycleExecutionDuration & " sec)"
                Else
                    strDur = ""
                End If
                Select Case User(item).StrCycleStatus

                    Case "NoInit"
                        strStatus = "No campaign initialized - ready to load new campaign"

                    Case "Initialized"
                        ' With Fog of War on, the mission length is locked in every state that
                        ' awaits a Build; in the Built state it is always locked.
                        If CS_Fog_Of_War = 1 Then ' Fog of War on (new rule)
                            blnClockChangeEnabled = False
                        End If
                        strStatus = "Campaign initialized " & strDur & " - awaiting next Build"

                    Case "Analyzed"
                        If CS_Fog_Of_War = 1 Then ' Fog of War on (new rule)
                            blnClockChangeEnabled = False
                        End If
                        strStatus = "Mission just analyzed " & strDur & " - awaiting next Build"


                    Case "ClockAdvance"
                        If CS_Fog_Of_War = 1 Then ' Fog of War on (new rule)
                            blnClockChangeEnabled = False
                        End If
                        strStatus = "Mission clock just advanced " & strDur & " - awaiting next Build"


                    Case "Built"
                        blnClockChangeEnabled = False
                        strStatus = "Mission just built " & strDur & " - awaiting Analysis after hosting"

                End Select

                ' The end time is MisDate plus (MisTime + CS_Mission_Length) hours; for example
                ' MisTime 6 with length 3 gives 09:00 on MisDate.
                datEndTime = DateAdd(DateInterval.Hour, CDbl(User(item).MisTime) + CS_Mission_Length, CDate(User(item).MisDate))
                ' "HH:00" always shows whole hours, so any minutes in datEndTime are not
                ' displayed.
                StatusLabelTxt(User(item).strLoadedSector & " Campaign, date " & Format(datEndTime, "dd MMM yyyy") & ", at " & Format(datEndTime, "HH:00") & " hours " & vbNewLine & vbNewLine & "Campaign Status: " & strStatus, True)
                LabelConnectionResultTxt("", False, False)

            End If
        End If


        ' enable/disable clock controls
        If blnClockChangeEnabled = True Then
            numMissionLength.Enabled = True
        Else
            numMissionLength.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the provider choice from the stored radio flags in User(item). The blocks run in
    ''' order, so the checks for both flags false and both flags true override whatever the first
    ''' two blocks set.
    ''' </summary>
    Private Sub refreshInfoInTabDatabase(ByVal item As Integer)
        Try
            labelConnectionResult.Text = ""
            ' First, we need to reinject what has been saved by user in common (User(.)), coming from DcsDB
            ' then, this tab should be updated thanks to refreshCurrentTab
            If User(item).radioMSAccess = True Then
                User(item).DatabaseProvider = "msaccess"
                radioMSAccess.Checked = True
                txtDBLoc.Text = User(item).txtDBLoc
                panelMSAccess.Visible = True
                panelMySQL.Visible = False
            End If
            If User(item).radioMySQL = True Then
                User(item).DatabaseProvider = "mysql"
                radioMySQL.Checked = True
                txtMySQLServer.Text = User(item).txtMySQLServer
                txtMySQLLogin.Text = User(item).txtMySQLLogin
                txtMySQLPassword.Text = User(item).txtMySQLPassword
                txtMySQLDatabase.Text = User(item).txtMySQLDatabase
                txtMySQLPort.Text = User(item).txtMySQLPort
                chkUseCompression.Checked = User(item).chkUseCompression
                chkUseMySQLTransactions.Checked = User(item).chkUseMySQLTransactions
                chkUseExtendedInserts.Checked = User(item).chkUseExtendedInserts
                panelMySQL.Visible = True
                panelMSAccess.Visible = False
            End If
            If User(item).radioMSAccess = False And User(item).radioMySQL = False Then
                panelMSAccess.Visible = False
                panelMySQL.Visible = False
                radioMSAccess.Checked = False
                radioMySQL.Checked = False
                User(item).DatabaseProvider = "undefined"
            End If
            ' When both flags are set, the first two blocks have already run; this block undoes
            ' them, clears both stored flags and marks the provider "undefined".
            If User(item).radioMSAccess = True And User(item).radioMySQL = True Then
                panelMSAccess.Visible = False
                panelMySQL.Visible = False
                User(item).radioMSAccess = False
                User(item).radioMySQL = False
                radioMSAccess.Checked = False
                radioMySQL.Checked = False
                User(item).DatabaseProvider = "undefined"
            End If
            FormRefresh(Me)
        Catch e As Exception
            MessageBox("frmMain.refreshInfoInTabDatabase: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End Try
    End Sub

#Region "Tab.5. 'Settings'"
    ''' <summary>
    ''' Copies the stored settings into the Settings tab controls; the splash-screen box follows the
    ''' global ViewSplashScreen rather than User(item).
    ''' </summary>
    Private Sub refreshInfoInTabFileAndMisc(ByVal item As Integer)
        chkOverWriteLog.Checked = User(item).chkOverWriteLog
        chkSplashScreen.Checked = ViewSplashScreen
        chkRUProperties.Checked = User(item).chkRUProperties
        txtLogFileLocation.Text = User(item).txtLogFileLocation
        txtMissionFolder.Text = User(item).txtMissionFolder
        TxtCmdLineFolder.Text = User(item).txtFolderLogFileCommandLine
    End Sub
#End Region

#End Region

#End Region

#Region "10. Functions which act on enable/disable or on visible"


#Region "varxx"
    ''' <summary>
    ''' strCycleStatus is set to "NoInit" only for a status outside the four known ones; otherwise
    ''' it stays Nothing, so the comparisons with "NoInit" below are False.
    ''' </summary>
    Private Sub setEnabledOrDisabledTabs(ByVal item As Integer)
        Dim strCycleStatus As String
        If (User(item).StrCycleStatus <> "Initialized" And User(item).StrCycleStatus <> "Built" And User(item).StrCycleStatus <> "ClockAdvance" And User(item).StrCycleStatus <> "Analyzed") Then
            strCycleStatus = "NoInit"
        End If
        TabCO.Controls(LIB_TAB_GENERATE).Enabled = IsDbConnectExist(item) ' manage tab selection
        ' The campaign-mode, recon and fuel tabs are editable only when connected and no known
        ' cycle status is set.
        TabCO.Controls(LIB_TAB_CAMPAIGNMODE).Enabled = IsDbConnectExist(item) And (strCycleStatus = "NoInit")
        TabCO.Controls(LIB_TAB_RECON).Enabled = IsDbConnectExist(item) And (strCycleStatus = "NoInit")
        TabCO.Controls(LIB_TAB_FUEL).Enabled = IsDbConnectExist(item) And (strCycleStatus = "NoInit")
        ' "<> Built Or = Initialized" is true exactly when the status is not "Built", since
        ' "Initialized" already differs from "Built".
        TabCO.Controls(LIB_TAB_TERRITORIALCONTROL).Enabled = IsDbConnectExist(item) And ((User(item).StrCycleStatus <> "Built") Or (User(item).StrCycleStatus = "Initialized"))
        TabCO.Controls(LIB_TAB_FLIGHTMODE).Enabled = (IsDbConnectExist(item) And ((User(item).StrCycleStatus <> "Built") Or (User(item).StrCycleStatus = "Initialized")))
        TabCO.Controls(LIB_TAB_PLAYABILITY).Enabled = IsDbConnectExist(item) And ((User(item).StrCycleStatus <> "Built") Or (User(item).StrCycleStatus = "Initialized"))
        TabCO.Controls(LIB_TAB_STAT).Enabled = (IsDbConnectExist(item) And ((User(item).StrCycleStatus <> "Built") Or (User(item).StrCycleStatus = "Initialized")))
        ' The clock tab opens only in Analyzed, ClockAdvance or Initialized, the states in which a
        ' Build is next.
        TabCO.Controls(LIB_TAB_CLOCK).Enabled = (IsDbConnectExist(item) And ((User(item).StrCycleStatus = "Analyzed") Or (User(item).StrCycleStatus = "ClockAdvance") Or (User(item).StrCycleStatus = "Initialized")))
        CtrlRefresh(TabCO)
    End Sub
#End Region

    ''' <summary>
    ''' isSelected is fixed at True, so the ElseIf branch covers every connected item: image 0 marks
    ''' no connection and image 1 marks a connection.
    ''' </summary>
    Private Sub getIconTreeView(ByVal item As Integer)
        Dim isSelected As Boolean = True
        Dim initAndConnected As Boolean
        initAndConnected = IsDbConnectExist(item)
        If initAndConnected = False Then
            TreeView.Nodes(item).StateImageIndex = 0
        ElseIf initAndConnected = isSelected Then
            TreeView.Nodes(item).StateImageIndex = 1
        End If
    End Sub
#End Region

End Class
