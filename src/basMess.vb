Option Explicit On
Module basMess

'**********************************************
'* DESCRIPTION
'* common error messages boxes functions
'**********************************************

'**********************************************
'* FUNCTION: MessageBox
'* DESCRIPTION: Displays a message box
'* PARAMETERS:
'* str    : String to display
'* msgtype:
'*           - MsgBoxStyle.Critical for an error message
'*           - MsgBoxStyle.Exclamation for a warning message
'*           - MsgBoxStyle.Information for an info message
'**********************************************
Public Sub MessageBox(ByVal str As String, ByVal msgtype As Integer)
    'Used to reset the cursor, the next time the cursor is used
    Cursor.Current = Cursor.Current
    Dim savedCursor As Cursor = Cursor.Current
    Call CursorDefault() 'Shows the default cursor

    Dim strTmp As String
    ' RunBy 1 reports in the window and RunBy 2 only writes to the log file. Any other value shows
    ' and logs nothing here.
    Select Case RunBy
        Case 1
            Select Case msgtype
                Case MsgBoxStyle.Information
                    strTmp = str
                Case MsgBoxStyle.Exclamation
                    ' Err still holds the last run-time error, so a message reported from an error
                    ' handler gets its number and description appended. Information messages never
                    ' do.
                    If Err.Number = 0 Then
                        strTmp = str
                    Else
                        strTmp = str & vbNewLine & "Description : " & Err.Description
                    End If
                Case MsgBoxStyle.Critical
                    If Err.Number = 0 Then
                        strTmp = str
                    Else
                        strTmp = str & vbNewLine & "Error : " & Err.Number & vbNewLine & "Description : " & Err.Description
                    End If
            End Select
            ' With cs_Informationals = 1 every message type is shown. Otherwise only Critical
            ' messages go anywhere, and Information and Exclamation are dropped.
            If cs_Informationals = 1 Then
                frmPRIBEDOR.PRIBEDOR(strTmp)
            Else
                ' This reads as (cs_Web_Service_URL = "undefined") = False, meaning a URL is set.
                ' Critical messages then go only to the web service and are not shown.
                If cs_Informationals = 0 And (cs_Web_Service_URL = "undefined" = False) And msgtype = MsgBoxStyle.Critical Then
                    isMessageToWebService(strTmp)
                Else
                    ' This is reached by Critical messages when the web service URL is
                    ' "undefined", or when cs_Informationals is below 0.
                    If cs_Informationals <= 0 And msgtype = MsgBoxStyle.Critical Then
                        frmPRIBEDOR.PRIBEDOR(strTmp)
                    End If
                End If
            End If
    End Select

    Select Case RunBy
        Case 1
            'If mouse was a sablier before the message
            If savedCursor = Cursors.WaitCursor Then
                'Set mouse to sablier
                Call CursorHourGlass()
            End If
        Case 2
            ' In mode 2, Information is passed with insert False, so only Exclamation and Critical
            ' reach the log file.
            Select Case msgtype
                Case MsgBoxStyle.Critical
                    Call writeInLogFile(str, True)
                Case MsgBoxStyle.Exclamation
                    Call writeInLogFile(str, True)
                Case MsgBoxStyle.Information
                    Call writeInLogFile(str, False)
            End Select
    End Select
End Sub

'**********************************************
'* Function: Build message error and
'* display it in messageBox
'*
'* PARAMETERS:
'*        item  : Identifies the current user
'*        str  : String error who is constructing
'*
'* Notice :
'*       For control database : control no match for file
'*                              with name beginning by
'*                              the host name specified by user
'*
'**********************************************
Public Sub BuildMessageError(ByVal item As Integer, ByRef str As String)

    Dim noerr As Boolean
    Dim strtmp As String
    Dim strstatus As String
    Dim numerr As Integer

    ' In mode 2 no check runs and str keeps the caller's value.
    Select Case RunBy
        Case 1
            numerr = -1
            strtmp = ""
            ' str is the output and is cleared first, so each failed check adds one entry through
            ' BuildErrorStr.
            str = ""
            ' noerr is set True whenever a check fails. The READY line is added only if it is
            ' still False.
            noerr = False
            'Status database / campagne
            strstatus = ""

            If IsLogFileFolderExist(item) = False Then
                strstatus = strstatus & "No match for Log File. Set your Log File location and name. "
                noerr = True
                Call BuildErrorStr(strstatus, str, numerr)
            End If

            strstatus = ""
            If IsMisFolderExist(item) = False Then
                strstatus = strstatus & "No match for Missions Folder. Set your Missions Folder location. "
                noerr = True
                Call BuildErrorStr(strstatus, str, numerr)
            End If

            strstatus = ""
            If IsDbConnectExist(item) = False Then
                If User(item).radioMySQL = True Then
                    strstatus = "You have tried to change from MS Access to MySQL. Restart DCS and go directly to MySQL. "
                Else
                    If User(item).radioMSAccess = True Then
                        If IsDbFileExist(item) = False Then
                            strstatus = "database not found. "
                        Else
                            strstatus = "Unable to connect to MSAccess database. "
                        End If
                    Else
                        strstatus = "No connection settings have been entered."
                    End If
                End If
                noerr = True
                Call BuildErrorStr(strstatus, str, numerr)
            End If

            ' The campaign is looked up only when the connection check passes, so a missing
            ' connection never also reports a missing campaign.
            If IsDbConnectExist(item) = True Then
                strstatus = ""
                If IsDbCampaignExist(item) = False Then
                    strstatus = "No current campaign in database. Set 'Host' and 'Theatre' name before initialization. "
                    noerr = True
                    Call BuildErrorStr(strstatus, str, numerr)
                End If
            End If

            If noerr = False Then
                strstatus = ""
                strstatus = strstatus & "Database Status: READY FOR USE"
                ' -2 is passed instead of numerr only for the success line.
                Call BuildErrorStr(strstatus, str, -2)
            End If

        Case 2

    End Select

End Sub

'**********************************************
'* Progress bar initialization
'* PARAMETERS:
'*        increment  : progress bar step increment
'*        max  : progress bar maximum value
'**********************************************
Public Sub ProgressBarInit(ByVal increment As Integer, ByVal max As Integer)
    ' Unlike the other progress routines, this also touches frmMain in mode 2.
    Select Case RunBy
        Case 1
            frmMain.ProgressBar.Step = increment
            ' Maximum must be 0 or more or the ProgressBar throws. If it is lowered below the
            ' current Value, Value is clamped to it.
            frmMain.ProgressBar.Maximum = max
            ' Value is reset after Maximum so the bar restarts empty whatever the previous run
            ' left.
            frmMain.ProgressBar.Value = 0
        Case 2
            frmMain.ProgressBar.Step = increment
            frmMain.ProgressBar.Maximum = max
            frmMain.ProgressBar.Value = 0
    End Select

End Sub

'**********************************************
'* DESCRIPTION
'* Help function to put into your code to keep
'* the messages format
'**********************************************
'**********************************************
'* Progress bar text display
'* PARAMETERS:
'*        str 	string to display
'**********************************************
Public Sub ProgressBarLabel(ByVal str As String)
    Select Case RunBy
        Case 1
            frmMain.lblStatus.Text = str
            'Refresh the control
            Call CtrlRefresh(frmMain.lblStatus)
            'Increment the progress bar counter
            intProgressBarCount = intProgressBarCount + 1
        Case 2
    End Select
End Sub


'**********************************************
'* Progress bar title
'* PARAMETERS:
'*        str	string to display
'**********************************************
Public Sub ProgressBarTitle(ByVal str As String)
    Select Case RunBy
        Case 1
            frmMain.LblGen.Text = str
            'Refresh the control
            Call CtrlRefresh(frmMain.LblGen)
        Case 2

    End Select
End Sub

'**********************************************
'* Update progress bar
'**********************************************
Public Sub ProgressBarPerformStep()
    Select Case RunBy
        Case 1
            ' This advances by Step, set in ProgressBarInit, and stops at Maximum.
            frmMain.ProgressBar.PerformStep()
        Case 2

    End Select
End Sub


'**********************************************
'* Set progress bar value
'* PARAMETERS:
'*        value	Value of progress bar count
'**********************************************
Public Sub ProgressBarValue(ByVal value As Integer)
    Select Case RunBy
        Case 1
            ' value must lie between the bar's Minimum and Maximum or the ProgressBar throws.
            frmMain.ProgressBar.Value = value
        Case 2

    End Select
End Sub

'**********************************************
'* Progress bar and label label are visibles
'**********************************************
Public Sub ProgressBarShow()
    ' This is the reverse of ProgressBarHide. The progress bar and status label show while the two
    ' message boxes are hidden.
    Select Case RunBy
        Case 1
            frmMain.ProgressBar.Visible = True
            frmMain.lblStatus.Visible = True
            frmMain.TextBoxMes.Visible = False
            frmMain.TxtBoxMessTab.Visible = False
            'Refresh the control
            Call CtrlRefresh(frmMain.ProgressBar)
            Call CtrlRefresh(frmMain.lblStatus)
            Call CtrlRefresh(frmMain.TextBoxMes)
            Call CtrlRefresh(frmMain.TxtBoxMessTab)
        Case 2

    End Select
End Sub

'**********************************************
'* Progress bar and label label are invisibles
'**********************************************
Public Sub ProgressBarHide()
    Select Case RunBy
        Case 1
            frmMain.ProgressBar.Visible = False
            frmMain.lblStatus.Visible = False
            frmMain.TextBoxMes.Visible = True
            frmMain.TxtBoxMessTab.Visible = True
            'Refresh the control
            Call CtrlRefresh(frmMain.TextBoxMes)
            Call CtrlRefresh(frmMain.TxtBoxMessTab)
            Call CtrlRefresh(frmMain.ProgressBar)
            Call CtrlRefresh(frmMain.lblStatus)
        Case 2

    End Select
End Sub
'**********************************************
'* DESCRIPTION :
'*           Text display in Label. Use when the connection is made
'**********************************************
Public Sub LabelConnectionResultTxt(ByVal str As String, ByVal concat As Boolean, ByVal insertInLogFile As Boolean)

    Select Case RunBy
        Case 1
            ' With concat True the text is appended with no separator, so callers supply their own
            ' spacing.
            If concat = False Then
                frmMain.labelConnectionResult.Text = str
            Else
                'Add message to frmMain.labelConnectionResult.text
                If concat = True Then
                    frmMain.labelConnectionResult.Text &= str
                End If
            End If
            'Refresh control
            Call CtrlRefresh(frmMain.labelConnectionResult)
        ' insertInLogFile matters only in mode 2. In mode 1 the text is always shown.
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub

'**********************************************
'* DESCRIPTION :
'*           Text display in Label
'**********************************************
Public Sub StatusLabelTxt(ByVal str As String, ByVal insertInLogFile As Boolean)
    Select Case RunBy
        Case 1
            frmMain.StatusLabel.Text = str
            'Refresh control
            Call CtrlRefresh(frmMain.StatusLabel)
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub

'**********************************************
'* DESCRIPTION :
'*           Text display in txtHost
'**********************************************
Public Sub TxtHostTxt(ByVal str As String, ByVal insertInLogFile As Boolean)
    Select Case RunBy
        Case 1
            frmMain.txtHost.Text = str
            'Refresh control
            Call CtrlRefresh(frmMain.txtHost)
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub

'**********************************************
'* DESCRIPTION :
'*           Text display in txtTheatre
'**********************************************
Public Sub TxtTheatreTxt(ByVal str As String, ByVal insertInLogFile As Boolean)
    Select Case RunBy
        Case 1
            frmMain.txtTheatre.Text = str
            'Refresh control
            Call CtrlRefresh(frmMain.txtTheatre)
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub

'**********************************************
'* DESCRIPTION :
'*           Text display in Label
'**********************************************
Public Sub TxtDBConnectionTxt(ByVal str As String, ByVal insertInLogFile As Boolean)
    Select Case RunBy
        Case 1
            ' Position and alignment are reapplied on every call, before the text is set.
            frmMain.TxtdbConnection.Location = New System.Drawing.Point(131, 15)
            frmMain.TxtdbConnection.TextAlign = ContentAlignment.MiddleLeft
            frmMain.TxtdbConnection.Text = str
            'Refresh control
            Call CtrlRefresh(frmMain.TxtdbConnection)
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub

'**********************************************
'* DESCRIPTION :
'*           Text display in Label
'**********************************************
Public Sub TxtBoxMessTab(ByVal str As String, ByVal insertInLogFile As Boolean)
    Select Case RunBy
        Case 1
            frmMain.TxtBoxMessTab.Text = str
            'Refresh control
            Call CtrlRefresh(frmMain.TxtBoxMessTab)
        Case 2
            Call writeInLogFile(str, insertInLogFile)
    End Select
End Sub


'**********************************************
'* Description: Form refresh
'*
'* PARAMETERS:
'*        frm  : form to refresh
'**********************************************
Public Sub FormRefresh(ByRef frm As Form)
    Select Case RunBy
        Case 2

        ' Case Else means any RunBy other than 2 refreshes, not only 1.
        Case Else
            frm.Refresh()
    End Select
End Sub

'**********************************************
'* Description: Enabled or disabled the object (control, menu,...)
'*
'* PARAMETERS:
'*        ctrl  : control to refresh
'*        enabled  : control status.
'*                   True enables the control
'*                   False disabes the control
'**********************************************
Public Sub TxtEnabled(ByRef ctrl As TextBox, ByVal enabled As Integer)
    Select Case RunBy
        Case 2

        Case Else
            ' enabled is an Integer, so Not is bitwise. Callers must pass True (-1) or False (0).
            ' For example, 1 gives ReadOnly = True (Not 1 = -2), and neither colour branch
            ' matches.
            ctrl.ReadOnly = Not enabled
            Select Case enabled
                ' The True branch styles an editable box and the False branch a read-only one.
                Case True
                    ctrl.BackColor = SystemColors.Menu
                    ctrl.ForeColor = Color.Black
                Case False
                    ctrl.BackColor = Color.Gainsboro
                    ctrl.ForeColor = Color.Navy
            End Select
    End Select
End Sub

'**********************************************
'* Description: Refresh control
'*
'* PARAMETERS:
'*        ctrl  : control to refresh
'**********************************************
Public Sub CtrlRefresh(ByRef ctrl As Control)
    Select Case RunBy
        Case 2

        Case Else
            ctrl.Refresh()
    End Select
End Sub

'**********************************************
'* Description: refresh visible messages in clear zone
'* PARAMETERS:
'*        visible  : True TextBoxMes is visible
'*                   False TextBoxMes is not visible
'*
'* CALLED BY: Main::Initialization()
'*            Main::ConnectDB()
'*            Main::DisconnectDB()
'**********************************************
Public Sub TextBoxMesVisible(ByVal visible As Boolean)
    Select Case RunBy
        Case 2

        Case Else
            frmMain.TextBoxMes.Visible = visible
    End Select
End Sub

''' <summary>
''' With insert False the text is discarded, since mode 2 has no window to show it in.
''' </summary>
Private Sub writeInLogFile(ByVal str As String, ByVal insert As Boolean)
    If insert = True Then
        Call LogFileAddLine(str)
    End If
End Sub


End Module
