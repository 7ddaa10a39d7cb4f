' Copies values from the form's settings controls into shared CS_ globals and into the User entry
' chosen by the TreeView's selected node, and builds the descriptive label text for several
' sliders. The TextBox and checkbox handlers do nothing while lockAllEvenement is True; the
' numeric and scroll handlers have no such check. The set...Text helpers only format text and are
' called by event code such as the naval rate-of-fire scroll handler.
Option Strict Off
Option Explicit On
Partial Public Class frmMain
Inherits System.Windows.Forms.Form

#Region "Events"


''' <summary>
''' Updates the label text and refreshes the label before storing the slider value in
''' CS_Naval_Rate_Of_Fire. Any exception is caught and shown as a message built from Err.Number and
''' Err.Description, so the handler never rethrows.
''' </summary>
Private Sub scrollNavalROF_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollNavalROF.ValueChanged
   Try

       setNavalROFText(Me.scrollNavalROF.Value)
       CtrlRefresh(Me.labelNavalRateOfFire)
       CS_Naval_Rate_Of_Fire = Me.scrollNavalROF.Value

   Catch ex As Exception
       MessageBox("frmMain.scrollNavalROF_ValueChanged: " & Err.Number & " " & Err.Description, 48)
   End Try
End Sub

''' <summary>
''' Each numeric handler copies the control's Decimal Value straight into its CS_Control_ global.
''' Option Strict Off permits the implicit conversion.
''' </summary>
Private Sub numControlPlatoons_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlPlatoons.ValueChanged
   CS_Control_Platoons = numControlPlatoons.Value
End Sub

Private Sub numControlVehicles_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlVehicles.ValueChanged
   CS_Control_Vehicles = numControlVehicles.Value
End Sub

Private Sub numControlRegInfantry_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlRegInfantry.ValueChanged
   CS_Control_Infantry = numControlRegInfantry.Value
End Sub

Private Sub numControlMechInfantry_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlMechInfantry.ValueChanged
   CS_Control_MechInfantry = numControlMechInfantry.Value
End Sub

Private Sub numControlArmour_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlArmour.ValueChanged
   CS_Control_Armour = numControlArmour.Value
End Sub

Private Sub numControlArtillery_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numControlArtillery.ValueChanged
   CS_Control_Artillery = numControlArtillery.Value
End Sub

''' <summary>
''' The setting is stored in User at the index of the selected TreeView node, so a node must be
''' selected when text changes.
''' </summary>
Private Sub txtMySQLPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMySQLPort.TextChanged
   If lockAllEvenement = True Then Exit Sub
   With txtMySQLPort
       ' Assigning the trimmed text raises TextChanged again. On that second pass the text is
       ' already trimmed, so it does not change and the handler does not recurse further.
       .Text = Trim(.Text)
       ' An empty or all-blank port falls back to 3306, so User never stores an empty port.
       If Len(.Text) = 0 Then .Text = "3306"
       'Set
       User(TreeView.SelectedNode.Index).txtMySQLPort = Me.txtMySQLPort.Text
   End With
End Sub

Private Sub txtMySQLLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMySQLLogin.TextChanged
   If lockAllEvenement = True Then Exit Sub
   With txtMySQLLogin
       .Text = Trim(.Text)
       If Len(.Text) = 0 Then .Text = ""
       'Set
       User(TreeView.SelectedNode.Index).txtMySQLLogin = Me.txtMySQLLogin.Text
   End With
End Sub

Private Sub txtMySQLPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMySQLPassword.TextChanged
   If lockAllEvenement = True Then Exit Sub
   With txtMySQLPassword
       .Text = Trim(.Text)
       If Len(.Text) = 0 Then .Text = ""
       'Set
       User(TreeView.SelectedNode.Index).txtMySQLPassword = Me.txtMySQLPassword.Text
   End With
End Sub

Private Sub txtMySQLDatabase_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMySQLDatabase.TextChanged
   If lockAllEvenement = True Then Exit Sub
   With txtMySQLDatabase
       .Text = Trim(.Text)
       If Len(.Text) = 0 Then .Text = ""
       'Set
       User(TreeView.SelectedNode.Index).txtMySQLDatabase = Me.txtMySQLDatabase.Text
   End With
End Sub

''' <summary>
''' Keeps two forms of the same setting: the Boolean in the selected User entry and a 1/0 integer in
''' CS_Upload_Files.
''' </summary>
Private Sub chkUploadFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUploadFiles.CheckedChanged
   If lockAllEvenement = True Then Exit Sub
   'Set
   User(TreeView.SelectedNode.Index).chkUploadFiles = Me.chkUploadFiles.Checked
   If chkUploadFiles.Checked = True Then
       CS_Upload_Files = 1
   Else
       CS_Upload_Files = 0
   End If
End Sub

#End Region


''' <summary>
''' Shows the slider value as a percentage, e.g. 40 gives "(40%)".
''' </summary>
Private Sub setInitialIntelligenceAlliedText(ByVal intInitialIntel As Integer)
   Me.txtInitialIntelligenceAllied.Text = " ... Initial Axis Campaign Intelligence (" & intInitialIntel & "%)"
End Sub

Private Sub setInitialIntelligenceAxisText(ByVal intInitialIntel As Integer)
   Me.txtInitialIntelligenceAxis.Text = " ... Initial Allied Campaign Intelligence (" & intInitialIntel & "%)"
End Sub

''' <summary>
''' Uses the singular "hour" only for exactly 1. For example, 3 gives "Bridge Repair Time 3 hours".
''' </summary>
Private Sub setBridgeRepairTimeText(ByVal intBridgeRepairTime As Integer)
   If intBridgeRepairTime = 1 Then
       Me.txtBridgeRepairTime.Text = " ... Bridge Repair Time 1 hour"
   Else
       Me.txtBridgeRepairTime.Text = " ... Bridge Repair Time " & intBridgeRepairTime & " hours"
   End If
End Sub

Private Sub setIndustrialRepairTimeText(ByVal intIndustrialRepairTime As Integer)
   If intIndustrialRepairTime = 1 Then
       Me.txtIndustrialRepairTime.Text = " ... Industrial Repair Time 1 hour"
   Else
       Me.txtIndustrialRepairTime.Text = " ... Industrial Repair Time " & intIndustrialRepairTime & " hours"
   End If
End Sub

''' <summary>
''' Maps slider values 0 to 6 to skill names. Any other value leaves the label text unchanged.
''' </summary>
Private Sub setAlliedSkillLabelText(ByVal intTrackSkill As Integer)
   If intTrackSkill = 0 Then ' Rookie
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Rookie"
   ElseIf intTrackSkill = 1 Then ' Average
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Average"
   ElseIf intTrackSkill = 2 Then ' Veteran
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Veteran"
   ElseIf intTrackSkill = 3 Then ' Ace
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Ace"
   ElseIf intTrackSkill = 4 Then ' Balanced/Random
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Balanced/Random (recommended)"
   ElseIf intTrackSkill = 5 Then ' Balanced/Random with Ship Skills from Template
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Balanced/Random with Ship Skills from Template"
   ElseIf intTrackSkill = 6 Then ' Use skills from template
       Me.labelAlliedSkill.Text = "Allied AI Skill Setting: Use skills settings from template"
   End If
End Sub

Private Sub setAxisSkillLabelText(ByVal intTrackSkill As Integer)
   If intTrackSkill = 0 Then ' Rookie
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Rookie"
   ElseIf intTrackSkill = 1 Then ' Average
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Average"
   ElseIf intTrackSkill = 2 Then ' Veteran
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Veteran"
   ElseIf intTrackSkill = 3 Then ' Ace
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Ace"
   ElseIf intTrackSkill = 4 Then ' Balanced/Random
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Balanced/Random (recommended)"
   ElseIf intTrackSkill = 5 Then ' Balanced/Random with Ship Skills from Template
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Balanced/Random with Ship Skills from Template"
   ElseIf intTrackSkill = 6 Then ' Use skills from template
       Me.labelAxisSkill.Text = "Axis AI Skill Setting: Use skills settings from template"
   End If
End Sub

''' <summary>
''' The slider holds tenths of the raw value, and the displayed multiplier is the reciprocal of that
''' raw value. For example, 5 gives a raw value of 0.5 and "Historical Rate x 2.000", while 20 gives
''' a raw value of 2.0 and "x 0.500".
''' </summary>
Private Sub setNavalROFText(ByVal intTrackNROF As Integer)
   ' This is computed before the branch, so it is also evaluated for the value 10, where the text
   ' does not use it.
   Dim dblRealNROF As Double = 1 / (intTrackNROF * 0.1)
   Dim strRealNROF As String
   ' A value of 10 is a raw value of 1.0, which has its own wording instead of "x 1.000".
   If intTrackNROF = 10 Then
       labelNavalRateOfFire.Text = "Naval Rate of Fire: Exact Historical Rate (FMB value 1.0)"
   Else
       strRealNROF = Format(dblRealNROF, "0.000") & "  (FMB value " & Format(intTrackNROF * 0.1, "##0.0") & ")"
       labelNavalRateOfFire.Text = "Naval Rate of Fire: Historical Rate x " & strRealNROF
   End If
End Sub

''' <summary>
''' The value is a percentage of historical range. 100 and 0 have fixed wordings, and any other
''' value is shown as a percentage, e.g. 75 gives "75% of historical ranges".
''' </summary>
Private Sub setArtilleryRangeText(ByVal intRange As Integer)
   If intRange = 100 Then
       txtArtilleryRange.Text = "Maximum Artillery Engagement Ranges: Historical ranges per gun type"
   ElseIf intRange = 0 Then
       txtArtilleryRange.Text = "Maximum Artillery Engagement Ranges: Use Hartley's values optimized for FPS"
   Else
       txtArtilleryRange.Text = "Maximum Artillery Engagement Ranges: " & intRange & "% of historical ranges"
   End If
   ' Unlike the other text helpers, this one refreshes its own control after setting the text.
   CtrlRefresh(Me.txtArtilleryRange)
End Sub

End Class
