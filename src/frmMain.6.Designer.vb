Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'cmdRestoreDefaults
        '
        Me.cmdRestoreDefaults.Text = "Restore ""Factory Default"" Campaign Settings"
        '
        'scrollBridgeRepairTime
        '
        Me.scrollBridgeRepairTime.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.scrollBridgeRepairTime.Location = New System.Drawing.Point(412, 272)
        Me.scrollBridgeRepairTime.Maximum = 109
        Me.scrollBridgeRepairTime.Name = "scrollBridgeRepairTime"
        Me.scrollBridgeRepairTime.Size = New System.Drawing.Size(156, 17)
        Me.scrollBridgeRepairTime.TabIndex = 93
        Me.scrollBridgeRepairTime.Value = 5
        '
        'txtBridgeRepairTime
        '
        Me.txtBridgeRepairTime.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtBridgeRepairTime.Location = New System.Drawing.Point(240, 270)
        Me.txtBridgeRepairTime.Name = "txtBridgeRepairTime"
        Me.txtBridgeRepairTime.Size = New System.Drawing.Size(171, 20)
        Me.txtBridgeRepairTime.TabIndex = 92
        Me.txtBridgeRepairTime.Text = "... Bridge Repair Time (2 hours)"
        Me.txtBridgeRepairTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollIndustrialRepairTime
        '
        Me.scrollIndustrialRepairTime.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.scrollIndustrialRepairTime.Location = New System.Drawing.Point(413, 247)
        Me.scrollIndustrialRepairTime.Maximum = 109
        Me.scrollIndustrialRepairTime.Name = "scrollIndustrialRepairTime"
        Me.scrollIndustrialRepairTime.Size = New System.Drawing.Size(155, 17)
        Me.scrollIndustrialRepairTime.TabIndex = 91
        Me.scrollIndustrialRepairTime.Value = 5
        '
        'chkAutoIndustrialRepair
        '
        Me.chkAutoIndustrialRepair.Checked = True
        Me.chkAutoIndustrialRepair.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoIndustrialRepair.Location = New System.Drawing.Point(24, 245)
        Me.chkAutoIndustrialRepair.Name = "chkAutoIndustrialRepair"
        Me.chkAutoIndustrialRepair.Size = New System.Drawing.Size(160, 20)
        Me.chkAutoIndustrialRepair.TabIndex = 89
        Me.chkAutoIndustrialRepair.Text = "Automatic Industrial Repair"
        '
        'scrollInitialIntelligenceAxis
        '
        Me.scrollInitialIntelligenceAxis.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.scrollInitialIntelligenceAxis.Location = New System.Drawing.Point(412, 222)
        Me.scrollInitialIntelligenceAxis.Maximum = 110
        Me.scrollInitialIntelligenceAxis.Name = "scrollInitialIntelligenceAxis"
        Me.scrollInitialIntelligenceAxis.Size = New System.Drawing.Size(156, 17)
        Me.scrollInitialIntelligenceAxis.TabIndex = 86
        Me.scrollInitialIntelligenceAxis.Value = 50
        '
        'trackSkillAllied
        '
        Me.trackSkillAllied.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.trackSkillAllied.LargeChange = 1
        Me.trackSkillAllied.Location = New System.Drawing.Point(20, 15)
        Me.trackSkillAllied.Maximum = 6
        Me.trackSkillAllied.Name = "trackSkillAllied"
        Me.trackSkillAllied.Size = New System.Drawing.Size(80, 45)
        Me.trackSkillAllied.TabIndex = 83
        Me.trackSkillAllied.Value = 4
        '
        'labelAlliedSkill
        '
        Me.labelAlliedSkill.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.labelAlliedSkill.ForeColor = System.Drawing.SystemColors.Info
        Me.labelAlliedSkill.Location = New System.Drawing.Point(100, 15)
        Me.labelAlliedSkill.Name = "labelAlliedSkill"
        Me.labelAlliedSkill.Size = New System.Drawing.Size(347, 23)
        Me.labelAlliedSkill.TabIndex = 84
        Me.labelAlliedSkill.Text = "Allied AI Skill Setting:"
        Me.labelAlliedSkill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkDynamicRecon
        '
        Me.chkDynamicRecon.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkDynamicRecon.Checked = True
        Me.chkDynamicRecon.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDynamicRecon.ForeColor = System.Drawing.SystemColors.Info
        Me.chkDynamicRecon.Location = New System.Drawing.Point(24, 210)
        Me.chkDynamicRecon.Name = "chkDynamicRecon"
        Me.chkDynamicRecon.Size = New System.Drawing.Size(159, 20)
        Me.chkDynamicRecon.TabIndex = 82
        Me.chkDynamicRecon.Text = "Dynamic Reconnaissance"
        Me.chkDynamicRecon.UseVisualStyleBackColor = False
        '
        'chkPlaneRefit
        '
        Me.chkPlaneRefit.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkPlaneRefit.Checked = True
        Me.chkPlaneRefit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlaneRefit.ForeColor = System.Drawing.SystemColors.Info
        Me.chkPlaneRefit.Location = New System.Drawing.Point(24, 138)
        Me.chkPlaneRefit.Name = "chkPlaneRefit"
        Me.chkPlaneRefit.Size = New System.Drawing.Size(256, 20)
        Me.chkPlaneRefit.TabIndex = 81
        Me.chkPlaneRefit.Text = "Enable Aircraft Refit Delays"
        Me.chkPlaneRefit.UseVisualStyleBackColor = False
        '
        'txtInitialIntelligenceAxis
        '
        Me.txtInitialIntelligenceAxis.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtInitialIntelligenceAxis.Location = New System.Drawing.Point(189, 221)
        Me.txtInitialIntelligenceAxis.Name = "txtInitialIntelligenceAxis"
        Me.txtInitialIntelligenceAxis.Size = New System.Drawing.Size(222, 20)
        Me.txtInitialIntelligenceAxis.TabIndex = 85
        Me.txtInitialIntelligenceAxis.Text = "... Initial Axis Campaign Intelligence (50%)"
        Me.txtInitialIntelligenceAxis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIndustrialRepairTime
        '
        Me.txtIndustrialRepairTime.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtIndustrialRepairTime.Location = New System.Drawing.Point(221, 245)
        Me.txtIndustrialRepairTime.Name = "txtIndustrialRepairTime"
        Me.txtIndustrialRepairTime.Size = New System.Drawing.Size(190, 20)
        Me.txtIndustrialRepairTime.TabIndex = 90
        Me.txtIndustrialRepairTime.Text = "... Industrial Repair Time (2 hours)"
        Me.txtIndustrialRepairTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'trackBridgeRepair
        '
        Me.trackBridgeRepair.LargeChange = 1
        Me.trackBridgeRepair.Location = New System.Drawing.Point(20, 267)
        Me.trackBridgeRepair.Maximum = 2
        Me.trackBridgeRepair.Name = "trackBridgeRepair"
        Me.trackBridgeRepair.Size = New System.Drawing.Size(50, 45)
        Me.trackBridgeRepair.TabIndex = 111
        Me.trackBridgeRepair.Value = 2
        '
        'PanelCampaignMode
        '
        Me.PanelCampaignMode.Controls.Add(Me.Label22)
        Me.PanelCampaignMode.Location = New System.Drawing.Point(0, 3)
        Me.PanelCampaignMode.Name = "PanelCampaignMode"
        Me.PanelCampaignMode.Size = New System.Drawing.Size(593, 372)
        Me.PanelCampaignMode.TabIndex = 115
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.Info
        Me.Label22.Location = New System.Drawing.Point(73, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(413, 39)
        Me.Label22.TabIndex = 113
        Me.Label22.Text = "Set these options before starting each new campaign and leave them unchanged for t" & _
            "he duration."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Recon
        '
        Me.Recon.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Recon.Controls.Add(Me.Panel4)
        Me.Recon.Location = New System.Drawing.Point(4, 40)
        Me.Recon.Name = LIB_TAB_RECON
        Me.Recon.Size = New System.Drawing.Size(593, 357)
        Me.Recon.TabIndex = 11
        Me.Recon.Text = "Recon Decay"
        Me.Recon.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.GroupBox26)
        Me.Panel4.Location = New System.Drawing.Point(0, 1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(598, 351)
        Me.Panel4.TabIndex = 0
        '
        'GroupBox26
        '
        Me.GroupBox26.Controls.Add(Me.lblReconI)
        Me.GroupBox26.Controls.Add(Me.scrollReconI)
        Me.GroupBox26.Controls.Add(Me.Label29)
        Me.GroupBox26.Controls.Add(Me.Label28)
        Me.GroupBox26.Controls.Add(Me.lblGlobalReconDecay)
        Me.GroupBox26.Controls.Add(Me.scrollGlobalReconDecay)
        Me.GroupBox26.Controls.Add(Me.lblReconV)
        Me.GroupBox26.Controls.Add(Me.lblReconT)
        Me.GroupBox26.Controls.Add(Me.lblReconS)
        Me.GroupBox26.Controls.Add(Me.lblReconR)
        Me.GroupBox26.Controls.Add(Me.lblReconP)
        Me.GroupBox26.Controls.Add(Me.scrollReconV)
        Me.GroupBox26.Controls.Add(Me.scrollReconT)
        Me.GroupBox26.Controls.Add(Me.scrollReconS)
        Me.GroupBox26.Controls.Add(Me.scrollReconR)
        Me.GroupBox26.Controls.Add(Me.scrollReconP)
        Me.GroupBox26.Controls.Add(Me.lblReconE)
        Me.GroupBox26.Controls.Add(Me.scrollReconE)
        Me.GroupBox26.Controls.Add(Me.lblReconA)
        Me.GroupBox26.Controls.Add(Me.scrollReconA)
        Me.GroupBox26.Location = New System.Drawing.Point(20, 23)
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.Size = New System.Drawing.Size(554, 313)
        Me.GroupBox26.TabIndex = 0
        Me.GroupBox26.TabStop = False
        '
        'lblReconI
        '
        Me.lblReconI.Location = New System.Drawing.Point(165, 200)
        Me.lblReconI.Name = "lblReconI"
        Me.lblReconI.Size = New System.Drawing.Size(368, 23)
        Me.lblReconI.TabIndex = 19
        Me.lblReconI.Text = "Industrial Class Recon Decay = 1.0 times the global rate"
        Me.lblReconI.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollReconI
        '
        Me.scrollReconI.Location = New System.Drawing.Point(18, 203)
        Me.scrollReconI.Maximum = 110
        Me.scrollReconI.Name = "scrollReconI"
        Me.scrollReconI.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconI.TabIndex = 18
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(15, -6)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(147, 23)
        Me.Label29.TabIndex = 17
        Me.Label29.Text = "Recon Decay Modes"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(15, 24)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(457, 23)
        Me.Label28.TabIndex = 16
        Me.Label28.Text = "Use these sliders to determine how quickly recon decays on each object class."
        '
        'lblGlobalReconDecay
        '
        Me.lblGlobalReconDecay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGlobalReconDecay.Location = New System.Drawing.Point(165, 51)
        Me.lblGlobalReconDecay.Name = "lblGlobalReconDecay"
        Me.lblGlobalReconDecay.Size = New System.Drawing.Size(368, 23)
        Me.lblGlobalReconDecay.TabIndex = 15
        Me.lblGlobalReconDecay.Text = "Global Recon Decay Rate = 10% per mission"
        Me.lblGlobalReconDecay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollGlobalReconDecay
        '
        Me.scrollGlobalReconDecay.Location = New System.Drawing.Point(18, 54)
        Me.scrollGlobalReconDecay.Maximum = 110
        Me.scrollGlobalReconDecay.Name = "scrollGlobalReconDecay"
        Me.scrollGlobalReconDecay.Size = New System.Drawing.Size(135, 17)
        Me.scrollGlobalReconDecay.TabIndex = 14
        '
        'lblReconV
        '
        Me.lblReconV.Location = New System.Drawing.Point(165, 275)
        Me.lblReconV.Name = "lblReconV"
        Me.lblReconV.Size = New System.Drawing.Size(383, 23)
        Me.lblReconV.TabIndex = 13
        Me.lblReconV.Text = "Vehicle Class Recon Decay = 1.0 times global rate"
        Me.lblReconV.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReconT
        '
        Me.lblReconT.Location = New System.Drawing.Point(165, 125)
        Me.lblReconT.Name = "lblReconT"
        Me.lblReconT.Size = New System.Drawing.Size(383, 23)
        Me.lblReconT.TabIndex = 12
        Me.lblReconT.Text = "Armour Class Recon Decay = 1.0 times global rate"
        Me.lblReconT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReconS
        '
        Me.lblReconS.Location = New System.Drawing.Point(165, 250)
        Me.lblReconS.Name = "lblReconS"
        Me.lblReconS.Size = New System.Drawing.Size(383, 23)
        Me.lblReconS.TabIndex = 11
        Me.lblReconS.Text = "Ship Class Recon Decay = 1.0 times global rate"
        Me.lblReconS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReconR
        '
        Me.lblReconR.Location = New System.Drawing.Point(165, 225)
        Me.lblReconR.Name = "lblReconR"
        Me.lblReconR.Size = New System.Drawing.Size(383, 23)
        Me.lblReconR.TabIndex = 10
        Me.lblReconR.Text = "Railway Class Recon Decay = 1.0 times global rate"
        Me.lblReconR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReconP
        '
        Me.lblReconP.Location = New System.Drawing.Point(165, 100)
        Me.lblReconP.Name = "lblReconP"
        Me.lblReconP.Size = New System.Drawing.Size(383, 23)
        Me.lblReconP.TabIndex = 9
        Me.lblReconP.Text = "Aircraft Class Recon Decay = 1.0 times global rate"
        Me.lblReconP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollReconV
        '
        Me.scrollReconV.Location = New System.Drawing.Point(18, 278)
        Me.scrollReconV.Maximum = 110
        Me.scrollReconV.Name = "scrollReconV"
        Me.scrollReconV.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconV.TabIndex = 8
        '
        'scrollReconT
        '
        Me.scrollReconT.Location = New System.Drawing.Point(18, 128)
        Me.scrollReconT.Maximum = 110
        Me.scrollReconT.Name = "scrollReconT"
        Me.scrollReconT.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconT.TabIndex = 7
        '
        'scrollReconS
        '
        Me.scrollReconS.Location = New System.Drawing.Point(18, 253)
        Me.scrollReconS.Maximum = 110
        Me.scrollReconS.Name = "scrollReconS"
        Me.scrollReconS.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconS.TabIndex = 6
        '
        'scrollReconR
        '
        Me.scrollReconR.Location = New System.Drawing.Point(18, 228)
        Me.scrollReconR.Maximum = 110
        Me.scrollReconR.Name = "scrollReconR"
        Me.scrollReconR.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconR.TabIndex = 5
        '
        'scrollReconP
        '
        Me.scrollReconP.Location = New System.Drawing.Point(18, 103)
        Me.scrollReconP.Maximum = 110
        Me.scrollReconP.Name = "scrollReconP"
        Me.scrollReconP.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconP.TabIndex = 4
        '
        'lblReconE
        '
        Me.lblReconE.Location = New System.Drawing.Point(165, 175)
        Me.lblReconE.Name = "lblReconE"
        Me.lblReconE.Size = New System.Drawing.Size(383, 23)
        Me.lblReconE.TabIndex = 3
        Me.lblReconE.Text = "Engineer Class Recon Decay = 1.0 times global rate"
        Me.lblReconE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollReconE
        '
        Me.scrollReconE.Location = New System.Drawing.Point(18, 178)
        Me.scrollReconE.Maximum = 110
        Me.scrollReconE.Name = "scrollReconE"
        Me.scrollReconE.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconE.TabIndex = 2
        '
        'lblReconA
        '
        Me.lblReconA.Location = New System.Drawing.Point(165, 150)
        Me.lblReconA.Name = "lblReconA"
        Me.lblReconA.Size = New System.Drawing.Size(383, 23)
        Me.lblReconA.TabIndex = 1
        Me.lblReconA.Text = "Artillery Class Recon Decay = 1.0 times global rate"
        Me.lblReconA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollReconA
        '
        Me.scrollReconA.Location = New System.Drawing.Point(18, 153)
        Me.scrollReconA.Maximum = 110
        Me.scrollReconA.Name = "scrollReconA"
        Me.scrollReconA.Size = New System.Drawing.Size(135, 17)
        Me.scrollReconA.TabIndex = 0
        '
        'Fuel
        '
        Me.Fuel.Controls.Add(Me.Panel5)
        Me.Fuel.Location = New System.Drawing.Point(4, 40)
        Me.Fuel.Name = LIB_TAB_FUEL
        Me.Fuel.Size = New System.Drawing.Size(593, 357)
        Me.Fuel.TabIndex = 12
        Me.Fuel.Text = "Supply"
        Me.Fuel.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel5.Controls.Add(Me.groupFuelMultiplier)
        Me.Panel5.Controls.Add(Me.chkFuelConsumption)
        Me.Panel5.Controls.Add(Me.groupFuelInitials)
        Me.Panel5.Location = New System.Drawing.Point(0, 1)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(590, 354)
        Me.Panel5.TabIndex = 0
        '
        'groupFuelMultiplier
        '
        Me.groupFuelMultiplier.Controls.Add(Me.lblAxisMorale)
        Me.groupFuelMultiplier.Controls.Add(Me.lblAlliedMorale)
        Me.groupFuelMultiplier.Controls.Add(Me.lblGlobalFuelConsumptionMultiplier)
        Me.groupFuelMultiplier.Controls.Add(Me.scrollAxisMorale)
        Me.groupFuelMultiplier.Controls.Add(Me.scrollAlliedMorale)
        Me.groupFuelMultiplier.Controls.Add(Me.lblSupplyUnitWeight)
        Me.groupFuelMultiplier.Controls.Add(Me.scrollSupplyUnitWeight)
        Me.groupFuelMultiplier.Controls.Add(Me.lblGlobalFuelMultiplier)
        Me.groupFuelMultiplier.Controls.Add(Me.scrollGlobalFuelConsumptionMultiplier)
        Me.groupFuelMultiplier.Location = New System.Drawing.Point(3, 29)
        Me.groupFuelMultiplier.Name = "groupFuelMultiplier"
        Me.groupFuelMultiplier.Size = New System.Drawing.Size(584, 110)
        Me.groupFuelMultiplier.TabIndex = 90
        Me.groupFuelMultiplier.TabStop = False
        '
        'lblAxisMorale
        '
        Me.lblAxisMorale.Location = New System.Drawing.Point(172, 83)
        Me.lblAxisMorale.Name = "lblAxisMorale"
        Me.lblAxisMorale.Size = New System.Drawing.Size(352, 23)
        Me.lblAxisMorale.TabIndex = 8
        Me.lblAxisMorale.Text = "Initial Axis Morale: Excellent"
        Me.lblAxisMorale.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAlliedMorale
        '
        Me.lblAlliedMorale.Location = New System.Drawing.Point(172, 60)
        Me.lblAlliedMorale.Name = "lblAlliedMorale"
        Me.lblAlliedMorale.Size = New System.Drawing.Size(316, 23)
        Me.lblAlliedMorale.TabIndex = 7
        Me.lblAlliedMorale.Text = "Initial Allied Morale: Excellent"
        Me.lblAlliedMorale.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGlobalFuelConsumptionMultiplier
        '
        Me.lblGlobalFuelConsumptionMultiplier.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGlobalFuelConsumptionMultiplier.Location = New System.Drawing.Point(10, -8)
        Me.lblGlobalFuelConsumptionMultiplier.Name = "lblGlobalFuelConsumptionMultiplier"
        Me.lblGlobalFuelConsumptionMultiplier.Size = New System.Drawing.Size(229, 23)
        Me.lblGlobalFuelConsumptionMultiplier.TabIndex = 0
        Me.lblGlobalFuelConsumptionMultiplier.Text = "Global Supply and Morale Factors"
        Me.lblGlobalFuelConsumptionMultiplier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisMorale
        '
        Me.scrollAxisMorale.LargeChange = 1
        Me.scrollAxisMorale.Location = New System.Drawing.Point(20, 86)
        Me.scrollAxisMorale.Maximum = 4
        Me.scrollAxisMorale.Name = "scrollAxisMorale"
        Me.scrollAxisMorale.Size = New System.Drawing.Size(142, 17)
        Me.scrollAxisMorale.TabIndex = 6
        Me.scrollAxisMorale.Value = 4
        '
        'scrollAlliedMorale
        '
        Me.scrollAlliedMorale.LargeChange = 1
        Me.scrollAlliedMorale.Location = New System.Drawing.Point(20, 63)
        Me.scrollAlliedMorale.Maximum = 4
        Me.scrollAlliedMorale.Name = "scrollAlliedMorale"
        Me.scrollAlliedMorale.Size = New System.Drawing.Size(142, 17)
        Me.scrollAlliedMorale.TabIndex = 5
        Me.scrollAlliedMorale.Value = 4
        '
        'lblSupplyUnitWeight
        '
        Me.lblSupplyUnitWeight.Location = New System.Drawing.Point(172, 37)
        Me.lblSupplyUnitWeight.Name = "lblSupplyUnitWeight"
        Me.lblSupplyUnitWeight.Size = New System.Drawing.Size(349, 23)
        Me.lblSupplyUnitWeight.TabIndex = 4
        Me.lblSupplyUnitWeight.Text = "Supply Conversion Factor: XXX litres transported per Freight Point"
        Me.lblSupplyUnitWeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollSupplyUnitWeight
        '
        Me.scrollSupplyUnitWeight.LargeChange = 500
        Me.scrollSupplyUnitWeight.Location = New System.Drawing.Point(20, 40)
        Me.scrollSupplyUnitWeight.Maximum = 100000
        Me.scrollSupplyUnitWeight.Minimum = 1
        Me.scrollSupplyUnitWeight.Name = "scrollSupplyUnitWeight"
        Me.scrollSupplyUnitWeight.Size = New System.Drawing.Size(142, 17)
        Me.scrollSupplyUnitWeight.TabIndex = 3
        Me.scrollSupplyUnitWeight.Value = 10000
        '
        'lblGlobalFuelMultiplier
        '
        Me.lblGlobalFuelMultiplier.Location = New System.Drawing.Point(172, 14)
        Me.lblGlobalFuelMultiplier.Name = "lblGlobalFuelMultiplier"
        Me.lblGlobalFuelMultiplier.Size = New System.Drawing.Size(352, 23)
        Me.lblGlobalFuelMultiplier.TabIndex = 2
        Me.lblGlobalFuelMultiplier.Text = "Global Fuel Consumption at XXX times the historical rate"
        Me.lblGlobalFuelMultiplier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollGlobalFuelConsumptionMultiplier
        '
        Me.scrollGlobalFuelConsumptionMultiplier.Location = New System.Drawing.Point(20, 17)
        Me.scrollGlobalFuelConsumptionMultiplier.Maximum = 110
        Me.scrollGlobalFuelConsumptionMultiplier.Name = "scrollGlobalFuelConsumptionMultiplier"
        Me.scrollGlobalFuelConsumptionMultiplier.Size = New System.Drawing.Size(142, 17)
        Me.scrollGlobalFuelConsumptionMultiplier.TabIndex = 1
        '
        'chkFuelConsumption
        '
        Me.chkFuelConsumption.BackColor = System.Drawing.Color.Transparent
        Me.chkFuelConsumption.ForeColor = System.Drawing.SystemColors.Info
        Me.chkFuelConsumption.Location = New System.Drawing.Point(33, 4)
        Me.chkFuelConsumption.Name = "chkFuelConsumption"
        Me.chkFuelConsumption.Size = New System.Drawing.Size(507, 20)
        Me.chkFuelConsumption.TabIndex = 88
        Me.chkFuelConsumption.Text = "Enable Fuel Supply Tracking"
        Me.chkFuelConsumption.UseVisualStyleBackColor = False
        '
        'groupFuelInitials
        '
        Me.groupFuelInitials.Controls.Add(Me.lblNeutralInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.scrollNeutralInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.Label30)
        Me.groupFuelInitials.Controls.Add(Me.lblAlliedInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.scrollAlliedInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.lblAxisInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.scrollAxisInfrastructureLoad)
        Me.groupFuelInitials.Controls.Add(Me.Label33)
        Me.groupFuelInitials.Controls.Add(Me.Label32)
        Me.groupFuelInitials.Controls.Add(Me.Label31)
        Me.groupFuelInitials.Controls.Add(Me.lblAlliedFuelLoad)
        Me.groupFuelInitials.Controls.Add(Me.scrollAlliedUnitFuelLoad)
        Me.groupFuelInitials.Controls.Add(Me.lblAlliedFuelReserves)
        Me.groupFuelInitials.Controls.Add(Me.scrollAlliedFuelReserves)
        Me.groupFuelInitials.Controls.Add(Me.lblAxisFuelLoad)
        Me.groupFuelInitials.Controls.Add(Me.scrollAxisUnitFuelLoad)
        Me.groupFuelInitials.Controls.Add(Me.lblAxisFuelReserves)
        Me.groupFuelInitials.Controls.Add(Me.scrollAxisFuelReserves)
        Me.groupFuelInitials.Location = New System.Drawing.Point(3, 145)
        Me.groupFuelInitials.Name = "groupFuelInitials"
        Me.groupFuelInitials.Size = New System.Drawing.Size(584, 197)
        Me.groupFuelInitials.TabIndex = 0
        Me.groupFuelInitials.TabStop = False
        '
        'lblNeutralInfrastructureLoad
        '
        Me.lblNeutralInfrastructureLoad.Location = New System.Drawing.Point(207, 170)
        Me.lblNeutralInfrastructureLoad.Name = "lblNeutralInfrastructureLoad"
        Me.lblNeutralInfrastructureLoad.Size = New System.Drawing.Size(371, 23)
        Me.lblNeutralInfrastructureLoad.TabIndex = 17
        Me.lblNeutralInfrastructureLoad.Text = "Initial Neutral Infrastructure Fuel Load"
        Me.lblNeutralInfrastructureLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollNeutralInfrastructureLoad
        '
        Me.scrollNeutralInfrastructureLoad.LargeChange = 100
        Me.scrollNeutralInfrastructureLoad.Location = New System.Drawing.Point(59, 173)
        Me.scrollNeutralInfrastructureLoad.Maximum = 1100
        Me.scrollNeutralInfrastructureLoad.Name = "scrollNeutralInfrastructureLoad"
        Me.scrollNeutralInfrastructureLoad.Size = New System.Drawing.Size(142, 17)
        Me.scrollNeutralInfrastructureLoad.TabIndex = 16
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(1, 169)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(57, 23)
        Me.Label30.TabIndex = 15
        Me.Label30.Text = "Neutral"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAlliedInfrastructureLoad
        '
        Me.lblAlliedInfrastructureLoad.Location = New System.Drawing.Point(207, 143)
        Me.lblAlliedInfrastructureLoad.Name = "lblAlliedInfrastructureLoad"
        Me.lblAlliedInfrastructureLoad.Size = New System.Drawing.Size(371, 23)
        Me.lblAlliedInfrastructureLoad.TabIndex = 14
        Me.lblAlliedInfrastructureLoad.Text = "Initial Allied Infrastructure Fuel Load"
        Me.lblAlliedInfrastructureLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAlliedInfrastructureLoad
        '
        Me.scrollAlliedInfrastructureLoad.LargeChange = 100
        Me.scrollAlliedInfrastructureLoad.Location = New System.Drawing.Point(59, 146)
        Me.scrollAlliedInfrastructureLoad.Maximum = 1100
        Me.scrollAlliedInfrastructureLoad.Name = "scrollAlliedInfrastructureLoad"
        Me.scrollAlliedInfrastructureLoad.Size = New System.Drawing.Size(142, 17)
        Me.scrollAlliedInfrastructureLoad.TabIndex = 13
        '
        'lblAxisInfrastructureLoad
        '
        Me.lblAxisInfrastructureLoad.Location = New System.Drawing.Point(207, 68)
        Me.lblAxisInfrastructureLoad.Name = "lblAxisInfrastructureLoad"
        Me.lblAxisInfrastructureLoad.Size = New System.Drawing.Size(371, 23)
        Me.lblAxisInfrastructureLoad.TabIndex = 12
        Me.lblAxisInfrastructureLoad.Text = "Initial Axis Infrastructure Fuel Load"
        Me.lblAxisInfrastructureLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisInfrastructureLoad
        '
        Me.scrollAxisInfrastructureLoad.LargeChange = 100
        Me.scrollAxisInfrastructureLoad.Location = New System.Drawing.Point(59, 71)
        Me.scrollAxisInfrastructureLoad.Maximum = 1100
        Me.scrollAxisInfrastructureLoad.Name = "scrollAxisInfrastructureLoad"
        Me.scrollAxisInfrastructureLoad.Size = New System.Drawing.Size(142, 17)
        Me.scrollAxisInfrastructureLoad.TabIndex = 11
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(10, -7)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(133, 23)
        Me.Label33.TabIndex = 10
        Me.Label33.Text = "Fuel Supply Initials"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(1, 95)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(57, 23)
        Me.Label32.TabIndex = 9
        Me.Label32.Text = HOST_ALIGNMENT_Allied
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(1, 19)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(57, 23)
        Me.Label31.TabIndex = 8
        Me.Label31.Text = HOST_ALIGNMENT_Axis
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAlliedFuelLoad
        '
        Me.lblAlliedFuelLoad.Location = New System.Drawing.Point(207, 119)
        Me.lblAlliedFuelLoad.Name = "lblAlliedFuelLoad"
        Me.lblAlliedFuelLoad.Size = New System.Drawing.Size(341, 23)
        Me.lblAlliedFuelLoad.TabIndex = 7
        Me.lblAlliedFuelLoad.Text = "Initial Allied Unit Fuel Load"
        Me.lblAlliedFuelLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAlliedUnitFuelLoad
        '
        Me.scrollAlliedUnitFuelLoad.Location = New System.Drawing.Point(59, 122)
        Me.scrollAlliedUnitFuelLoad.Maximum = 110
        Me.scrollAlliedUnitFuelLoad.Name = "scrollAlliedUnitFuelLoad"
        Me.scrollAlliedUnitFuelLoad.Size = New System.Drawing.Size(142, 17)
        Me.scrollAlliedUnitFuelLoad.TabIndex = 6
        '
        'lblAlliedFuelReserves
        '
        Me.lblAlliedFuelReserves.Location = New System.Drawing.Point(207, 95)
        Me.lblAlliedFuelReserves.Name = "lblAlliedFuelReserves"
        Me.lblAlliedFuelReserves.Size = New System.Drawing.Size(341, 23)
        Me.lblAlliedFuelReserves.TabIndex = 5
        Me.lblAlliedFuelReserves.Text = "Initial Allied Fuel Reserves"
        Me.lblAlliedFuelReserves.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAlliedFuelReserves
        '
        Me.scrollAlliedFuelReserves.LargeChange = 500000
        Me.scrollAlliedFuelReserves.Location = New System.Drawing.Point(59, 98)
        Me.scrollAlliedFuelReserves.Maximum = 10500000
        Me.scrollAlliedFuelReserves.Name = "scrollAlliedFuelReserves"
        Me.scrollAlliedFuelReserves.Size = New System.Drawing.Size(142, 17)
        Me.scrollAlliedFuelReserves.SmallChange = 10000
        Me.scrollAlliedFuelReserves.TabIndex = 4
        '
        'lblAxisFuelLoad
        '
        Me.lblAxisFuelLoad.Location = New System.Drawing.Point(207, 44)
        Me.lblAxisFuelLoad.Name = "lblAxisFuelLoad"
        Me.lblAxisFuelLoad.Size = New System.Drawing.Size(341, 23)
        Me.lblAxisFuelLoad.TabIndex = 3
        Me.lblAxisFuelLoad.Text = "Initial Axis Gound/Sea Unit Fuel Load"
        Me.lblAxisFuelLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisUnitFuelLoad
        '
        Me.scrollAxisUnitFuelLoad.Location = New System.Drawing.Point(59, 47)
        Me.scrollAxisUnitFuelLoad.Maximum = 110
        Me.scrollAxisUnitFuelLoad.Name = "scrollAxisUnitFuelLoad"
        Me.scrollAxisUnitFuelLoad.Size = New System.Drawing.Size(142, 17)
        Me.scrollAxisUnitFuelLoad.TabIndex = 2
        '
        'lblAxisFuelReserves
        '
        Me.lblAxisFuelReserves.Location = New System.Drawing.Point(207, 20)
        Me.lblAxisFuelReserves.Name = "lblAxisFuelReserves"
        Me.lblAxisFuelReserves.Size = New System.Drawing.Size(341, 23)
        Me.lblAxisFuelReserves.TabIndex = 1
        Me.lblAxisFuelReserves.Text = "Initial Axis Off-Map Fuel Reserves"
        Me.lblAxisFuelReserves.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisFuelReserves
        '
        Me.scrollAxisFuelReserves.LargeChange = 500000
        Me.scrollAxisFuelReserves.Location = New System.Drawing.Point(59, 23)
        Me.scrollAxisFuelReserves.Maximum = 10500000
        Me.scrollAxisFuelReserves.Name = "scrollAxisFuelReserves"
        Me.scrollAxisFuelReserves.Size = New System.Drawing.Size(142, 17)
        Me.scrollAxisFuelReserves.SmallChange = 10000
        Me.scrollAxisFuelReserves.TabIndex = 0
        '
        'IdleUse
        '
        Me.IdleUse.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.IdleUse.Controls.Add(Me.Panel7)
        Me.IdleUse.Location = New System.Drawing.Point(4, 40)
        Me.IdleUse.Name = "IdleUse"
        Me.IdleUse.Size = New System.Drawing.Size(593, 357)
        Me.IdleUse.TabIndex = 14
        Me.IdleUse.Text = "Idle Use"
        Me.IdleUse.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label42)
        Me.Panel7.Controls.Add(Me.groupIdleUsage)
        Me.Panel7.Controls.Add(Me.txtIdleUseTitle)
        Me.Panel7.Location = New System.Drawing.Point(4, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(586, 354)
        Me.Panel7.TabIndex = 0
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(46, 36)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(483, 23)
        Me.Label42.TabIndex = 17
        Me.Label42.Text = "Supply usage settings are only available if supply tracking is enabled."
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'groupIdleUsage
        '
        Me.groupIdleUsage.Controls.Add(Me.txtIdleDefault)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleArmour)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleUse)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleVehicle)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleAircraft)
        Me.groupIdleUsage.Controls.Add(Me.scrollDefaultIdleUse)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleArmourUse)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleEngineer)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleAircraftUse)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleShipping)
        Me.groupIdleUsage.Controls.Add(Me.txtIdleArtillery)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleShipUse)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleVehicleUse)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleArtilleryUse)
        Me.groupIdleUsage.Controls.Add(Me.scrollIdleEngineerUse)
        Me.groupIdleUsage.Location = New System.Drawing.Point(3, 61)
        Me.groupIdleUsage.Name = "groupIdleUsage"
        Me.groupIdleUsage.Size = New System.Drawing.Size(580, 290)
        Me.groupIdleUsage.TabIndex = 16
        Me.groupIdleUsage.TabStop = False
        '
        'txtIdleDefault
        '
        Me.txtIdleDefault.Location = New System.Drawing.Point(227, 238)
        Me.txtIdleDefault.Name = "txtIdleDefault"
        Me.txtIdleDefault.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleDefault.TabIndex = 15
        Me.txtIdleDefault.Text = "Default Idle Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleDefault.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIdleArmour
        '
        Me.txtIdleArmour.Location = New System.Drawing.Point(227, 87)
        Me.txtIdleArmour.Name = "txtIdleArmour"
        Me.txtIdleArmour.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleArmour.TabIndex = 13
        Me.txtIdleArmour.Text = "Idle Armour Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleArmour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIdleUse
        '
        Me.txtIdleUse.Location = New System.Drawing.Point(29, 19)
        Me.txtIdleUse.Name = "txtIdleUse"
        Me.txtIdleUse.Size = New System.Drawing.Size(514, 23)
        Me.txtIdleUse.TabIndex = 0
        Me.txtIdleUse.Text = "These sliders can be used to set the rates of supply consumption by idle units of " & _
            "different classes."
        Me.txtIdleUse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtIdleVehicle
        '
        Me.txtIdleVehicle.Location = New System.Drawing.Point(227, 207)
        Me.txtIdleVehicle.Name = "txtIdleVehicle"
        Me.txtIdleVehicle.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleVehicle.TabIndex = 14
        Me.txtIdleVehicle.Text = "Idle Vehicle Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleVehicle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIdleAircraft
        '
        Me.txtIdleAircraft.Location = New System.Drawing.Point(227, 57)
        Me.txtIdleAircraft.Name = "txtIdleAircraft"
        Me.txtIdleAircraft.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleAircraft.TabIndex = 11
        Me.txtIdleAircraft.Text = "Idle Aircraft Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleAircraft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollDefaultIdleUse
        '
        Me.scrollDefaultIdleUse.Location = New System.Drawing.Point(68, 240)
        Me.scrollDefaultIdleUse.Maximum = 1010
        Me.scrollDefaultIdleUse.Name = "scrollDefaultIdleUse"
        Me.scrollDefaultIdleUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollDefaultIdleUse.TabIndex = 7
        Me.scrollDefaultIdleUse.Value = 3
        '
        'scrollIdleArmourUse
        '
        Me.scrollIdleArmourUse.Location = New System.Drawing.Point(68, 90)
        Me.scrollIdleArmourUse.Maximum = 1010
        Me.scrollIdleArmourUse.Name = "scrollIdleArmourUse"
        Me.scrollIdleArmourUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleArmourUse.TabIndex = 5
        Me.scrollIdleArmourUse.Value = 15
        '
        'txtIdleEngineer
        '
        Me.txtIdleEngineer.Location = New System.Drawing.Point(227, 147)
        Me.txtIdleEngineer.Name = "txtIdleEngineer"
        Me.txtIdleEngineer.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleEngineer.TabIndex = 10
        Me.txtIdleEngineer.Text = "Idle Engineer Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleEngineer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollIdleAircraftUse
        '
        Me.scrollIdleAircraftUse.Location = New System.Drawing.Point(68, 60)
        Me.scrollIdleAircraftUse.Maximum = 1010
        Me.scrollIdleAircraftUse.Name = "scrollIdleAircraftUse"
        Me.scrollIdleAircraftUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleAircraftUse.TabIndex = 3
        Me.scrollIdleAircraftUse.Value = 5
        '
        'txtIdleShipping
        '
        Me.txtIdleShipping.Location = New System.Drawing.Point(227, 177)
        Me.txtIdleShipping.Name = "txtIdleShipping"
        Me.txtIdleShipping.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleShipping.TabIndex = 12
        Me.txtIdleShipping.Text = "Idle Shipping Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleShipping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIdleArtillery
        '
        Me.txtIdleArtillery.Location = New System.Drawing.Point(227, 117)
        Me.txtIdleArtillery.Name = "txtIdleArtillery"
        Me.txtIdleArtillery.Size = New System.Drawing.Size(327, 23)
        Me.txtIdleArtillery.TabIndex = 9
        Me.txtIdleArtillery.Text = "Idle Artillery Consumption Rate: xx% of fuel capacity per hour."
        Me.txtIdleArtillery.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollIdleShipUse
        '
        Me.scrollIdleShipUse.Location = New System.Drawing.Point(68, 180)
        Me.scrollIdleShipUse.Maximum = 1010
        Me.scrollIdleShipUse.Name = "scrollIdleShipUse"
        Me.scrollIdleShipUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleShipUse.TabIndex = 4
        Me.scrollIdleShipUse.Value = 3
        '
        'scrollIdleVehicleUse
        '
        Me.scrollIdleVehicleUse.Location = New System.Drawing.Point(68, 210)
        Me.scrollIdleVehicleUse.Maximum = 1010
        Me.scrollIdleVehicleUse.Name = "scrollIdleVehicleUse"
        Me.scrollIdleVehicleUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleVehicleUse.TabIndex = 6
        Me.scrollIdleVehicleUse.Value = 10
        '
        'scrollIdleArtilleryUse
        '
        Me.scrollIdleArtilleryUse.Location = New System.Drawing.Point(68, 120)
        Me.scrollIdleArtilleryUse.Maximum = 1010
        Me.scrollIdleArtilleryUse.Name = "scrollIdleArtilleryUse"
        Me.scrollIdleArtilleryUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleArtilleryUse.TabIndex = 1
        Me.scrollIdleArtilleryUse.Value = 10
        '
        'scrollIdleEngineerUse
        '
        Me.scrollIdleEngineerUse.Location = New System.Drawing.Point(68, 150)
        Me.scrollIdleEngineerUse.Maximum = 1010
        Me.scrollIdleEngineerUse.Name = "scrollIdleEngineerUse"
        Me.scrollIdleEngineerUse.Size = New System.Drawing.Size(150, 17)
        Me.scrollIdleEngineerUse.TabIndex = 2
        Me.scrollIdleEngineerUse.Value = 10
        '
        'txtIdleUseTitle
        '
        Me.txtIdleUseTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIdleUseTitle.Location = New System.Drawing.Point(182, 9)
        Me.txtIdleUseTitle.Name = "txtIdleUseTitle"
        Me.txtIdleUseTitle.Size = New System.Drawing.Size(178, 23)
        Me.txtIdleUseTitle.TabIndex = 8
        Me.txtIdleUseTitle.Text = "Idle Supply Usage"
        Me.txtIdleUseTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlightMode
        '
        Me.FlightMode.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.FlightMode.Controls.Add(Me.Label13)
        Me.FlightMode.Controls.Add(Me.PanelMissionMode)
        Me.FlightMode.Location = New System.Drawing.Point(4, 40)
        Me.FlightMode.Margin = New System.Windows.Forms.Padding(0)
        Me.FlightMode.Name = LIB_TAB_FLIGHTMODE
        Me.FlightMode.Size = New System.Drawing.Size(593, 357)
        Me.FlightMode.TabIndex = 3
        Me.FlightMode.Text = "Flight Modes"
        Me.FlightMode.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.Info
        Me.Label13.Location = New System.Drawing.Point(8, 7)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(557, 26)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "These flight mode settings can be changed for each new mission - they have no pers" & _
            "istent effects on campaign progress"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelMissionMode
        '
        Me.PanelMissionMode.Controls.Add(Me.GroupBox25)
        Me.PanelMissionMode.Controls.Add(Me.GroupBox24)
        Me.PanelMissionMode.Controls.Add(Me.GroupBox23)
        Me.PanelMissionMode.Location = New System.Drawing.Point(0, 1)
        Me.PanelMissionMode.Name = "PanelMissionMode"
        Me.PanelMissionMode.Size = New System.Drawing.Size(607, 353)
        Me.PanelMissionMode.TabIndex = 92
        '
        'GroupBox25
        '
        Me.GroupBox25.Controls.Add(Me.lblAircraftBreakdownRateAxis)
        Me.GroupBox25.Controls.Add(Me.lblAircraftBreakdownRateAllied)
        Me.GroupBox25.Controls.Add(Me.scrollAircraftBreakdownAxis)
        Me.GroupBox25.Controls.Add(Me.scrollAircraftBreakdownAllied)
        Me.GroupBox25.Controls.Add(Me.Label36)
        Me.GroupBox25.Controls.Add(Me.lblAlliedFlightFuelLimit)
        Me.GroupBox25.Controls.Add(Me.lblAxisFlightFuelLimit)
        Me.GroupBox25.Controls.Add(Me.scrollAxisFlightFuelLimit)
        Me.GroupBox25.Controls.Add(Me.scrollAlliedFlightFuelLimit)
        Me.GroupBox25.Location = New System.Drawing.Point(9, 176)
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.Size = New System.Drawing.Size(576, 113)
        Me.GroupBox25.TabIndex = 95
        Me.GroupBox25.TabStop = False
        '
        'lblAircraftBreakdownRateAxis
        '
        Me.lblAircraftBreakdownRateAxis.Location = New System.Drawing.Point(211, 38)
        Me.lblAircraftBreakdownRateAxis.Name = "lblAircraftBreakdownRateAxis"
        Me.lblAircraftBreakdownRateAxis.Size = New System.Drawing.Size(342, 23)
        Me.lblAircraftBreakdownRateAxis.TabIndex = 82
        Me.lblAircraftBreakdownRateAxis.Text = "Axis Aircraft Breakdown Rate"
        Me.lblAircraftBreakdownRateAxis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAircraftBreakdownRateAllied
        '
        Me.lblAircraftBreakdownRateAllied.Location = New System.Drawing.Point(211, 15)
        Me.lblAircraftBreakdownRateAllied.Name = "lblAircraftBreakdownRateAllied"
        Me.lblAircraftBreakdownRateAllied.Size = New System.Drawing.Size(342, 23)
        Me.lblAircraftBreakdownRateAllied.TabIndex = 81
        Me.lblAircraftBreakdownRateAllied.Text = "Allied Aircraft Breakdown Rate"
        Me.lblAircraftBreakdownRateAllied.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAircraftBreakdownAxis
        '
        Me.scrollAircraftBreakdownAxis.Location = New System.Drawing.Point(23, 40)
        Me.scrollAircraftBreakdownAxis.Maximum = 110
        Me.scrollAircraftBreakdownAxis.Name = "scrollAircraftBreakdownAxis"
        Me.scrollAircraftBreakdownAxis.Size = New System.Drawing.Size(182, 18)
        Me.scrollAircraftBreakdownAxis.TabIndex = 80
        Me.scrollAircraftBreakdownAxis.Value = 10
        '
        'scrollAircraftBreakdownAllied
        '
        Me.scrollAircraftBreakdownAllied.Location = New System.Drawing.Point(23, 17)
        Me.scrollAircraftBreakdownAllied.Maximum = 110
        Me.scrollAircraftBreakdownAllied.Name = "scrollAircraftBreakdownAllied"
        Me.scrollAircraftBreakdownAllied.Size = New System.Drawing.Size(182, 18)
        Me.scrollAircraftBreakdownAllied.TabIndex = 79
        Me.scrollAircraftBreakdownAllied.Value = 10
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(13, -7)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(123, 23)
        Me.Label36.TabIndex = 78
        Me.Label36.Text = "Flight Constraints"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAlliedFlightFuelLimit
        '
        Me.lblAlliedFlightFuelLimit.Location = New System.Drawing.Point(211, 66)
        Me.lblAlliedFlightFuelLimit.Name = "lblAlliedFlightFuelLimit"
        Me.lblAlliedFlightFuelLimit.Size = New System.Drawing.Size(321, 19)
        Me.lblAlliedFlightFuelLimit.TabIndex = 3
        Me.lblAlliedFlightFuelLimit.Text = "Allied Flight Fuel Limit"
        Me.lblAlliedFlightFuelLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAxisFlightFuelLimit
        '
        Me.lblAxisFlightFuelLimit.Location = New System.Drawing.Point(211, 89)
        Me.lblAxisFlightFuelLimit.Name = "lblAxisFlightFuelLimit"
        Me.lblAxisFlightFuelLimit.Size = New System.Drawing.Size(324, 19)
        Me.lblAxisFlightFuelLimit.TabIndex = 2
        Me.lblAxisFlightFuelLimit.Text = "Axis Flight Fuel Limit"
        Me.lblAxisFlightFuelLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisFlightFuelLimit
        '
        Me.scrollAxisFlightFuelLimit.LargeChange = 1
        Me.scrollAxisFlightFuelLimit.Location = New System.Drawing.Point(23, 89)
        Me.scrollAxisFlightFuelLimit.Maximum = 9
        Me.scrollAxisFlightFuelLimit.Name = "scrollAxisFlightFuelLimit"
        Me.scrollAxisFlightFuelLimit.Size = New System.Drawing.Size(182, 18)
        Me.scrollAxisFlightFuelLimit.TabIndex = 1
        Me.scrollAxisFlightFuelLimit.Value = 3
        '
        'scrollAlliedFlightFuelLimit
        '
        Me.scrollAlliedFlightFuelLimit.LargeChange = 1
        Me.scrollAlliedFlightFuelLimit.Location = New System.Drawing.Point(23, 66)
        Me.scrollAlliedFlightFuelLimit.Maximum = 9
        Me.scrollAlliedFlightFuelLimit.Name = "scrollAlliedFlightFuelLimit"
        Me.scrollAlliedFlightFuelLimit.Size = New System.Drawing.Size(182, 18)
        Me.scrollAlliedFlightFuelLimit.TabIndex = 0
        Me.scrollAlliedFlightFuelLimit.Value = 3
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.lblHostLocation)
        Me.GroupBox24.Controls.Add(Me.numHostY)
        Me.GroupBox24.Controls.Add(Me.numHostX)
        Me.GroupBox24.Controls.Add(Me.Label35)
        Me.GroupBox24.Controls.Add(Me.lblHostAlignment)
        Me.GroupBox24.Controls.Add(Me.domainHostAlignment)
        Me.GroupBox24.Controls.Add(Me.lblHostAircraft)
        Me.GroupBox24.Controls.Add(Me.domainHostAircraft)
        Me.GroupBox24.Controls.Add(Me.chkHostSeat)
        Me.GroupBox24.Location = New System.Drawing.Point(11, 291)
    End Sub

End Class
