Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Double
Imports System.Array
Imports System.IO
Imports System.DateTime
Imports System.Web

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " frmMain toolbar/menubar  "

	Private Function getCampaignTemplateAbsFileNames(ByVal item As Integer) As Boolean

		' ***************************************************************************************************************
		'
		' Description: This procedure lets you select the Campaign template file.
		'
		' Parameters: item #
		' 
		' Return: True/False
		'
		' Created: 11/23/2003
		' ***************************************************************************************************************

		' Local declarations
		Dim dlg As OpenFileDialog = New OpenFileDialog()

		' The result stays False unless a file is picked; cancelling the dialog returns False.
		getCampaignTemplateAbsFileNames = False

		Try

			' v1.1.9 TD10145
			basFiles.strMissionTemplateFileName = "undefined"
			' Both names are reset before the dialog opens, so a cancel or failure leaves them
			' "undefined" rather than holding the previous template.
			basFiles.strPropertiesTemplateFileName = "undefined"

			Dim txtMissionFolder As String
			If modCfg.User(item).txtMissionFolder = "undefined" Then txtMissionFolder = "C:\" Else txtMissionFolder = modCfg.User(item).txtMissionFolder

			dlg.InitialDirectory = txtMissionFolder
			dlg.Title = "Locate the FENDALIA Campaign Template file you wish to import."
			dlg.Filter = "FENDALIA Templates (*.mis)|*.mis|All files|*.*"
			dlg.DefaultExt = "mis"
			dlg.Multiselect = False
			dlg.RestoreDirectory = True

			If dlg.ShowDialog() = DialogResult.OK Then

				' CheckFileExists is the dialog's own setting (True by default), not a test made
				' here. With it on, the dialog has already refused names of files that do not
				' exist.
				If dlg.CheckFileExists Then

					basFiles.strMissionTemplateFileName = dlg.FileName

					Select Case basFiles.strMissionTemplateFileName

						Case Is <> "undefined"
							' The plain .properties file is preferred, and the _ru variant is used
							' only when the plain one is missing. If neither exists, the
							' properties name stays "undefined" but the function still returns
							' True. For example, C:\m\a.mis is tried as C:\m\a.properties, then
							' C:\m\a_ru.properties.
							If IO.File.Exists(Path.ChangeExtension(basFiles.strMissionTemplateFileName, ".properties")) Then
								basFiles.strPropertiesTemplateFileName = Path.ChangeExtension(basFiles.strMissionTemplateFileName, ".properties")

							ElseIf IO.File.Exists(Path.ChangeExtension(basFiles.strMissionTemplateFileName, Nothing) & "_ru.properties") Then
								basFiles.strPropertiesTemplateFileName = Path.ChangeExtension(basFiles.strMissionTemplateFileName, Nothing) & "_ru.properties"

							End If

							getCampaignTemplateAbsFileNames = True

							' Force the GUI refresh to display new total.
							FormRefresh(Me)

					End Select

				End If

			End If

			dlg.Dispose()

		Catch ex As Exception

			MessageBox("frmParser.getCampaignTemplateAbsFileNames: " & Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation)

		End Try

	End Function

	''' <summary>
	''' Moves the event log away so the next session starts a new file. Overwrite mode keeps one
	''' .old copy; otherwise each cycle gets its own theatre-and-sequence-stamped copy.
	''' </summary>
	Private Sub subPurge(ByVal item As Integer)

		' ***************************************************************************************************************
		'
		' Description: This procedure insures the Log file is moved and not 'duplicated'
		'
		' Parameters: item #
		' 
		' Return: None
		'
		' Created: 02/26/2004
		' ***************************************************************************************************************

		' Local declarations
		Dim fso, f1
		Dim strNewLogFileLocation, strExtension, strNewLogFileName As String

		' Any error is swallowed, so the caller gets no signal about whether the move happened.
		Try

			fso = CreateObject("Scripting.FileSystemObject")

			' The extension is swapped for "old", so C:\game\eventlog.lst becomes
			' C:\game\eventlog.old, and strExtension is "lst". With no "." in the path, InStrRev
			' gives 0, the new location is just "old", and strExtension is the whole path.
			strNewLogFileLocation = Strings.Left(modCfg.User(item).txtLogFileLocation, InStrRev(modCfg.User(item).txtLogFileLocation, ".")) & "old"
			strExtension = Mid(modCfg.User(item).txtLogFileLocation, InStrRev(modCfg.User(item).txtLogFileLocation, ".") + 1)

			' Both an empty archive folder and "undefined" count as no archive folder. Only then,
			' with overwrite checked, does the log become the single .old copy, replacing any
			' earlier one.
			If modCfg.User(item).chkOverWriteLog And Len(Replace(CS_Auto_Archive_Folder, "undefined", "")) = 0 Then

				' Check to see if there is already a File with the same name there, if so then delete it.
				If fso.FileExists(strNewLogFileLocation) Then
					' The old target is deleted first because a FileSystemObject move raises an
					' error when the destination already exists.
					f1 = fso.GetFile(strNewLogFileLocation)
					f1.delete()
				End If

				f1 = fso.GetFile(modCfg.User(item).txtLogFileLocation)
				f1.move(strNewLogFileLocation)

			Else

				' Set properties.
				f1 = fso.GetFile(modCfg.User(item).txtLogFileLocation)

				' The archive name is built from the log name, theatre and sequence. For example,
				' eventlog.lst with theatre "Kursk" and sequence "12" becomes
				' eventlog_SE-Kursk-12.lst, in the log's own folder.
				strNewLogFileName = Path.GetFileNameWithoutExtension(modCfg.User(item).txtLogFileLocation) & "_SE" & "-" & modCfg.User(item).TxtTheatre & "-" & strLastMissionSequenceNumber & "." & strExtension & ""
				strNewLogFileName = Path.GetDirectoryName(modCfg.User(item).txtLogFileLocation) & "\" & strNewLogFileName

				' Check to see if there is already a File with the same name there, if so then delete it.
				If fso.FileExists(strNewLogFileName) Then
					f1 = fso.GetFile(strNewLogFileName)
					f1.delete()
				End If

				' Move the file.
				f1 = fso.GetFile(modCfg.User(item).txtLogFileLocation)
				f1.Move(strNewLogFileName)

			End If

		Catch ex As Exception

		End Try

	End Sub

	Private Function isExecuteWebService(ByVal item As Integer) As Boolean

		' ***************************************************************************************************************
		' Purpose: This function connects to a FENDALIA server via a web service to log the results of the Mission 
		'          Builder steps (initialize, build, analyze).
		'
		' Parameters: item #
		'
		' Return: True/False
		'
		' Created: 03/23/2005
		'
		' Modifications: 07/10/2006 - DCS v1.6 - added SE root data variable to know the SE procedure used
		' ***************************************************************************************************************

		' Local declarations
		Dim wc As System.Net.WebClient = New System.Net.WebClient()
		Dim dtmSequence As DateTime
		Dim strDTM As String
		Dim bufferSend(), bufferreceive() As Byte
		Dim str1, str2 As String

		Try

			' An empty or "undefined" URL skips the post entirely and the function still returns
			' True. False comes only from an exception.
			If Len(Replace(CS_Web_Service_URL, "undefined", "")) > 0 Then

				' Must indicate this is a form post.
				wc.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
				' Format the date/time AND replace the default ":" mission sequence number separator into a "." to ease reading in URL text query.
				dtmSequence = DateAdd(DateInterval.Hour, CDbl(Replace(modCfg.User(item).MisTime, ":", ".")), CDate(modCfg.User(item).MisDate))
				' MisTime is read as hours by turning ":" into ".", so the minutes become a
				' decimal fraction of an hour. For example, "06:00" adds 6 hours to MisDate, and
				' "06:30" adds 6.3 hours.
				strDTM = DT2SN(dtmSequence)

				' Every value is URL-encoded for the form post, spaces are stripped from the
				' sector name, and EXCEPTION is always sent empty.
				str1 = "SE_VERSION=" & HttpUtility.UrlEncode(StrSEVersion) & "&HOST=" & HttpUtility.UrlEncode(modCfg.User(item).TxtHost) & _
				"&THEATRE=" & HttpUtility.UrlEncode(modCfg.User(item).TxtTheatre) & "&SECTOR=" & HttpUtility.UrlEncode(Replace(modCfg.User(item).strLoadedSector, " ", "")) & _
				"&CYCLE=" & HttpUtility.UrlEncode(modCfg.User(item).StrCycleStatus) & "&SEQUENCE=" & HttpUtility.UrlEncode(strDTM) & _
				"&DURATION=" & HttpUtility.UrlEncode(intCycleExecutionDuration) & "&MISSIONFOLDER=" & HttpUtility.UrlEncode(modCfg.User(item).txtMissionFolder) & _
				"&EXCEPTION=" & HttpUtility.UrlEncode("")

				bufferSend = System.Text.Encoding.ASCII.GetBytes(str1)
				str2 = wc.UploadString(CS_Web_Service_URL, "POST", str1)
				' Passing the reply through ASCII turns any non-ASCII character into "?" before it
				' is shown.
				bufferreceive = System.Text.Encoding.ASCII.GetBytes(str2)

				If Len(Trim(System.Text.Encoding.ASCII.GetString(bufferreceive))) > 0 Then
					' 64 is the Information icon style; 48 in the Catch is Exclamation.
					MessageBox("Web Service completed with the following response ... " & vbNewLine & System.Text.Encoding.ASCII.GetString(bufferreceive), 64) ' Information only.
				Else
					MessageBox("Web Service completed with no response.", 64) ' Information only.
				End If

			End If

			isExecuteWebService = True

		Catch ex As Exception

			MessageBox("frmMain.isExecuteWebService: " & Err.Number & " " & Err.Description, 48)
			isExecuteWebService = False

		End Try

		wc.Dispose()

	End Function

	Private Sub cmdBuildMission_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuildMission.Click

		' ***************************************************************************************************************
		'
		' Description: This procedure builds a Mission
		'
		' Parameters: None
		' 
		' Return: None
		'
		' Created: 02/21/2003
		' ***************************************************************************************************************

		Try

			' Reset the command button.
			cmdBuildMission.Enabled = False

			' Check for Database connection.
			If User(TreeView.SelectedNode.Index).TxtHost = "" Then
				If User(TreeView.SelectedNode.Index).IsCampaignInitialized Then
					StatusLabelTxt("Enter the Host Name for the current campaign.", False)
				Else
					StatusLabelTxt("Enter a distinctive Host Name.", False)
				End If
				MessageBox("The Host Name box must be filled.  Please enter a distinctive Host Name.", MsgBoxStyle.Exclamation)
				cmdBuildMission.Enabled = True
				TxtEnabled(txtHost, -1)
				txtHost.Focus()
				' These early returns exit before the hourglass cursor is set, so only the button
				' needs re-enabling here.
				Return
			ElseIf User(TreeView.SelectedNode.Index).TxtTheatre = "" Then
				If User(TreeView.SelectedNode.Index).IsCampaignInitialized Then
					StatusLabelTxt("Enter the Theatre Name for the current campaign.", False)
				Else
					StatusLabelTxt("Enter a distinctive Theatre Name.", False)
				End If
				MessageBox("The Theatre Name box must be filled.  Please enter a distinctive Theatre Name.", MsgBoxStyle.Exclamation)
				txtTheatre.Focus()
				cmdBuildMission.Enabled = True
				Return
			End If

			' Change the cursor to hour glass.
			CursorHourGlass()

			' Inform DCS Admin.
			StatusLabelTxt("Building Mission...", True)

			' Truncate the field lengths.
			User(TreeView.SelectedNode.Index).TxtHost = Strings.Left(User(TreeView.SelectedNode.Index).TxtHost, 50)
			' Host and theatre are cut to 50 characters before the build and the web-service post
			' use them.
			User(TreeView.SelectedNode.Index).TxtTheatre = Strings.Left(User(TreeView.SelectedNode.Index).TxtTheatre, 50)

			' Refresh the main form so window elements paint prior to TextBoxMes.txt getting cleared with next function call.
			FormRefresh(Me)

			' We make the message box invisible to prohibit freezing in the case of a large mission build.
			TextBoxMesVisible(False)

			' Build Mission.
			subGenerateMission(TreeView.SelectedNode.Index)

			' Make the message box visible again.
			TextBoxMesVisible(True)

			' Valorize the web service (if not an "undefined" web site).
			isExecuteWebService(TreeView.SelectedNode.Index)

		Catch ex As Exception

			TextBoxMesVisible(True)
			MessageBox(Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation)

		End Try

		' This runs after the Try even when the build threw, so tabs, tree, button and cursor are
		' always restored.
		SearchIfThereAreErrorsAndPostMessage(TreeView.SelectedNode.Index, True, TextBoxMes.Text)
		setEnabledOrDisabledTabs(TreeView.SelectedNode.Index)
		refreshCurrentTab(TreeView.SelectedNode.Index, TabCO.SelectedTab.Name)

		' Update the treeview.
		treeViewModifLibItem(TreeView.SelectedNode.Index)

		' Reset the command buttons and pointer.
		cmdBuildMission.Enabled = True

		' Change the cursor back to default.
		CursorDefault()

	End Sub

	' *************************************************************************************************
	' Campaign Tab sub-procedures.
	' *************************************************************************************************

	Private Sub txtHost_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHost.Enter

		' ***************************************************************************************************************
		'
		' Description: - This procedure displays the message for HOST NAME.
		'
		' Parameters: None
		'
		' Return: None
		'
		' v4b438 created ... overrides the enter event of the host name object
		'
		' ***************************************************************************************************************

		StatusLabelTxt("Enter an identifying (public) name for your DCS server.", False)

	End Sub

	Private Sub txtTheatre_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTheatre.Enter

		' ***************************************************************************************************************
		'
		' Description: - This procedure displays the message for THEATRE NAME.
		'
		' Parameters: None
		'
		' Return: None
		'
		' v4b438 created ... overrides the enter event of the theatre name object
		'
		' ***************************************************************************************************************

		If Not User(TreeView.SelectedNode.Index).IsCampaignInitialized Then StatusLabelTxt("Enter a distinctive Theatre Name for the next campaign.", False)

	End Sub

	Private Sub txtHost_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHost.TextChanged

		' ***************************************************************************************************************
		'
		' Description: - This procedure controls the TextBox attached to the host field.  It's used in the parser.
		'
		' Parameters: None
		' 
		' Return: None
		'
		' Created: 02/21/2003
		' Modifcations
		'  02/22/2004 - DCS v1.2
		'   - Changed code to remove any character which are not allowed in the host and theatre box entry.
		'  03/04/2005 - DCS v1.5
		'   - Changed code to remove any character which are not allowed in a file name (saved for the theatre name).
		' ***************************************************************************************************************

		' locked if value != device remembered value
		If lockAllEvenement Then Exit Sub

		' Display clean host entry without forbidden characters in the host TextBox.
		TxtHostTxt(strCleanUp(txtHost.Text), False)

		' Save the host/theatre info in the Global variable.
		User(TreeView.SelectedNode.Index).TxtHost = txtHost.Text

		' Check to see if the cmd buttons need to be refreshed.
		RefreshCmdButtons(TreeView.SelectedNode.Index)
		' The box is read after the cleaned text is written back, so User keeps the cleaned host;
		' these two steps must stay in this order.
		refreshMenuItems(TreeView.SelectedNode.Index)

	End Sub

	Private Sub txtTheatre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTheatre.TextChanged

		' ***************************************************************************************************************
		'
		' Description: - This procedure controls the TextBox attached to the theatre field.  It's used in the parser.
		'
		' Parameters: None
		' 
		' Return: None
		'
		' Created: 02/21/2003
		' Modifcations
		'  02/22/2004 - DCS v1.2
		'   - Changed code to remove any character which are not allowed in the host and theatre box entry.
		'  03/04/2005 - DCS v1.5
		'   - Changed code to remove any character which are not allowed in a file name (saved for the theatre name).
		' ***************************************************************************************************************

		' locked if value != device remembered value
		If lockAllEvenement Then Exit Sub

		' Display clean theatre entry without forbidden characters in the theatre TextBox.
		TxtTheatreTxt(strCleanUp(txtTheatre.Text), False)

		' Save the host/theatre info in the Global variable.
		User(TreeView.SelectedNode.Index).TxtTheatre = txtTheatre.Text

		' Check to see if the cmd buttons need to be refreshed.
		RefreshCmdButtons(TreeView.SelectedNode.Index)
		' The same order holds here: cleanup first, then the cleaned theatre is saved to User.
		refreshMenuItems(TreeView.SelectedNode.Index)

	End Sub

	Private Sub MenuAdvanceClock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


		' The return value is discarded; the call is made only for its messages and the clock
		' preview it loads.
		Call isPossibleAdvanceClock(TreeView.SelectedNode.Index)

	End Sub

#Region " isPossible* routines "

	' *************************************************************************************************
	' "isPossibleModif" routines which verify if clock MAJ is possible.
	' *************************************************************************************************

	Private Sub isPossibleRemoteFunction(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

	End Sub

	Private Sub isPossibleDatabase(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

	End Sub

	Private Sub isPossibleFileAndMisc(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

	End Sub

	Private Sub isPossibleGenerate(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then Call basMess.TxtBoxMessTab(LIBTXT_isPossibleGenerate_NoDB, False)

	End Sub

	Private Sub isPossibleCampaignParam(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleCampaignParam_NoDB, False)
		ElseIf User(item).IsCampaignInitialized Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleCampaignParam_Campaign, False)
		Else
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Now, False)
		End If

	End Sub

	Private Sub isPossibleTerritorialParam(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

		' These routines only post advice to the message tab and block nothing. While the status
		' is "Built" no message is shown.
		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleCampaignParam_NoDB, False)
		ElseIf User(item).IsCampaignInitialized Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleCampaignParam_Territorial, False)
		ElseIf User(item).StrCycleStatus <> "Built" Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Now, False)
		End If

	End Sub

	Private Sub isPossibleInGameParam(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_NoDB, False)
		ElseIf Not User(item).IsCampaignInitialized Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Init, False)
		ElseIf User(item).StrCycleStatus <> "Built" Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Now, False)
		End If

	End Sub

	Private Sub isPossibleReconParam(ByVal item As Integer)

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_NoDB, False)
		ElseIf Not User(item).IsCampaignInitialized And CS_Dynamic_Reconnaissance = 1 Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Init, False)
		ElseIf User(item).StrCycleStatus <> "Built" Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Now, False)
		End If

	End Sub

	Private Function isPossibleStat(ByVal item As Integer) As Boolean

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleStat_NoDB, False)
		ElseIf User(item).StrCycleStatus <> "Analyzed" Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleInGameParam_Now, False)
		Else
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleStat_Campaign, False)
		End If

	End Function

	''' <summary>
	''' True only with a database connection, status "Analyzed", "ClockAdvance" or "Initialized",
	''' and authorization. The clock preview is loaded only then.
	''' </summary>
	Private Function isPossibleAdvanceClock(ByVal item As Integer) As Boolean

		isPossibleAdvanceClock = False

		Call basMess.TxtBoxMessTab("", False)

		If Not IsDbConnectExist(item) Then
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleAdvanceClock_NoDB, False)
		ElseIf User(item).StrCycleStatus = "Analyzed" Or User(item).StrCycleStatus = "ClockAdvance" Or User(item).StrCycleStatus = "Initialized" Then
			If isAuthorizationAllowed(item) Then
				' v2.0.5 RFE00308 - game master can choose to adjust the clock by X hours.
				advanceClockLoad(item)
				isPossibleAdvanceClock = True
			End If
		Else
			Call basMess.TxtBoxMessTab(LIBTXT_isPossibleAdvanceClock_AfterAnalyzed, False)
		End If

	End Function

	' *************************************************************************************************
	' "isPossibleImportOrAnalyze" routines which verify if the DCS materials needed to import or
	' analyze coop EventLogs are present.
	' *************************************************************************************************

	Private Function isPossibleImportOrAnalyze(ByVal item As Integer) As Boolean

		isPossibleImportOrAnalyze = False

		' "undefined" marks a provider that was never chosen; nothing else is checked until one is
		' set.
		If User(item).DatabaseProvider = "undefined" Then

			StatusLabelTxt(LIBTXT_isPossibleImportOrAnalyze_NotDataProvider, True)

			FormRefresh(Me)

		Else

			If Not User(item).IsCampaignInitialized Then
				StatusLabelTxt(LIBTXT_isPossibleImportOrAnalyze_NotCampaign, False)
			Else
				StatusLabelTxt(LIBTXT_isPossibleImportOrAnalyze_Campaign & strFileName, True)
			End If

			FormRefresh(Me)

			' VB And does not short-circuit, so IsLogFileFolderExist is always called. A missing
			' log folder blocks only a campaign that is not yet initialized.
			If Not IsLogFileFolderExist(item) And Not User(item).IsCampaignInitialized Then
				MessageBox("You need to enable the coop log before you can import log files.  Please follow the instructions for enabling the coop log. Modify your PF/FB/AEP conf.ini file to specify a name for the eventlog.", MsgBoxStyle.Exclamation)
			ElseIf User(item).TxtHost = "" Then
				MessageBox(LIBTXT_isPossibleImportOrAnalyze_NoHost, MsgBoxStyle.Exclamation)
			ElseIf User(item).TxtTheatre = "" Then
				MessageBox(LIBTXT_isPossibleImportOrAnalyze_NoTheatre, MsgBoxStyle.Exclamation)
			Else
				isPossibleImportOrAnalyze = True
			End If

		End If

	End Function

#End Region

	Private Sub advanceClockLoad(ByVal item As Integer)
		Dim AdvanceClockDate As DateTime
		Dim CampaignClockDate As DateTime
		Dim SuffixAdvanceClock As String
		' The plural "s" is added only for values above 1, so 1 reads "hour" and 2 reads "hours".
		If trkAdvanceClock.Value > 1 Then
			SuffixAdvanceClock = "s"
		Else
			SuffixAdvanceClock = ""
		End If
		cmdDoAdvanceClock.Text = "Advance Clock by " & trkAdvanceClock.Value & " hour" & SuffixAdvanceClock
		' The campaign "now" is MisDate plus MisTime hours plus CS_Mission_Length. For example,
		' MisTime "06:00" with a mission length of 2 gives 08:00, and a slider value of 3 then
		' moves it to 11:00.
		CampaignClockDate = DateAdd(DateInterval.Hour, CDbl(Replace(User(item).MisTime, ":", ".")) + CS_Mission_Length, CDate(User(item).MisDate))
		txtCampaignNow.Text = "The current " & User(item).strLoadedSector & " Campaign date is " & Format(CampaignClockDate, "dd MMM yyyy") & " at " & Format(CampaignClockDate, "HH:00") & " hours."
		AdvanceClockDate = DateAdd(DateInterval.Hour, trkAdvanceClock.Value, CampaignClockDate)
		txtStatus.Text = "Advance clock from " & Format(CampaignClockDate, "HH:mm on " & strMissionDateFormat) & " to " & Format(AdvanceClockDate, "HH:mm on " & strMissionDateFormat)
		FormRefresh(Me)
	End Sub

	Private Sub FlushDatabase(ByVal item As Integer)

		If User(item).DatabaseProvider = "undefined" Then
			StatusLabelTxt("No database connection defined.", True)
			FormRefresh(Me)
			MessageBox("No database connection defined.", MsgBoxStyle.Information)
			Return
		End If

		' An unauthorized user returns before the confirmation dialog is shown.
		If Not isAuthorizationAllowed(item) Then Return

		' Any Tag other than "CMD_FALSE" set by this dialog goes ahead with the wipe.
		frmFlushDatabase.ShowDialog()

		If frmFlushDatabase.Tag = "CMD_FALSE" Then Return

		Try
			CursorHourGlass()
			subFlushDB(item)
			FormRefresh(Me)
			MessageBox("All campaign-related data has been removed. ", MsgBoxStyle.Information)
			StatusLabelTxt("Enter a new Host Name.", False)
		Catch ex As Exception
			MessageBox("frmMain.cmdFlushDatabaseOK_Click: " & Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation)
		End Try

		' These refreshes run even if subFlushDB threw, so the tabs and tree reflect whatever data
		' is left.
		SearchIfThereAreErrorsAndPostMessage(item, True, TextBoxMes.Text)
		setEnabledOrDisabledTabs(item)
		refreshCurrentTab(item, TabCO.SelectedTab.Name)

		treeViewModifLibItem(item)

		CursorDefault()

	End Sub

	Private Sub MenuFlushDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

		FlushDatabase(TreeView.SelectedNode.Index)

	End Sub

#End Region

End Class
