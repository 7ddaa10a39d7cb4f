Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.panelMySQL.Controls.Add(Me.txtMySQLServer)
        Me.panelMySQL.Location = New System.Drawing.Point(13, 16)
        Me.panelMySQL.Name = "panelMySQL"
        Me.panelMySQL.Size = New System.Drawing.Size(552, 176)
        Me.panelMySQL.TabIndex = 46
        Me.panelMySQL.Visible = False
        '
        'chkUseExtendedInserts
        '
        Me.chkUseExtendedInserts.Checked = True
        Me.chkUseExtendedInserts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseExtendedInserts.Location = New System.Drawing.Point(394, 88)
        Me.chkUseExtendedInserts.Name = "chkUseExtendedInserts"
        Me.chkUseExtendedInserts.Size = New System.Drawing.Size(142, 24)
        Me.chkUseExtendedInserts.TabIndex = 13
        Me.chkUseExtendedInserts.Text = "Use Extended Inserts"
        '
        'chkUseMySQLTransactions
        '
        Me.chkUseMySQLTransactions.Checked = True
        Me.chkUseMySQLTransactions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseMySQLTransactions.Location = New System.Drawing.Point(394, 64)
        Me.chkUseMySQLTransactions.Name = "chkUseMySQLTransactions"
        Me.chkUseMySQLTransactions.Size = New System.Drawing.Size(110, 24)
        Me.chkUseMySQLTransactions.TabIndex = 12
        Me.chkUseMySQLTransactions.Text = "Use Transactions"
        '
        'chkUseCompression
        '
        Me.chkUseCompression.Checked = True
        Me.chkUseCompression.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseCompression.Location = New System.Drawing.Point(394, 40)
        Me.chkUseCompression.Name = "chkUseCompression"
        Me.chkUseCompression.Size = New System.Drawing.Size(136, 24)
        Me.chkUseCompression.TabIndex = 11
        Me.chkUseCompression.Text = "Use Compression"
        '
        'cmdResetMySQL
        '
        Me.cmdResetMySQL.BackgroundImage = CType(resources.GetObject("cmdResetMySQL.BackgroundImage"), System.Drawing.Image)
        Me.cmdResetMySQL.ForeColor = System.Drawing.Color.Firebrick
        Me.cmdResetMySQL.Location = New System.Drawing.Point(424, 120)
        Me.cmdResetMySQL.Name = "cmdResetMySQL"
        Me.cmdResetMySQL.Size = New System.Drawing.Size(88, 40)
        Me.cmdResetMySQL.TabIndex = 10
        Me.cmdResetMySQL.Text = "Clear MySQL Connection"
        '
        'lblMySQL4
        '
        Me.lblMySQL4.Location = New System.Drawing.Point(23, 135)
        Me.lblMySQL4.Name = "lblMySQL4"
        Me.lblMySQL4.Size = New System.Drawing.Size(109, 21)
        Me.lblMySQL4.TabIndex = 9
        Me.lblMySQL4.Text = "Database Name"
        Me.lblMySQL4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL3
        '
        Me.lblMySQL3.Location = New System.Drawing.Point(22, 96)
        Me.lblMySQL3.Name = "lblMySQL3"
        Me.lblMySQL3.Size = New System.Drawing.Size(129, 20)
        Me.lblMySQL3.TabIndex = 8
        Me.lblMySQL3.Text = "Server Login Password"
        Me.lblMySQL3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL2
        '
        Me.lblMySQL2.Location = New System.Drawing.Point(23, 57)
        Me.lblMySQL2.Name = "lblMySQL2"
        Me.lblMySQL2.Size = New System.Drawing.Size(135, 20)
        Me.lblMySQL2.TabIndex = 7
        Me.lblMySQL2.Text = "Server Login Name"
        Me.lblMySQL2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL1
        '
        Me.lblMySQL1.Location = New System.Drawing.Point(21, 11)
        Me.lblMySQL1.Name = "lblMySQL1"
        Me.lblMySQL1.Size = New System.Drawing.Size(128, 35)
        Me.lblMySQL1.TabIndex = 6
        Me.lblMySQL1.Text = "Server Address                (Domain Name or IP)"
        Me.lblMySQL1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL5
        '
        Me.lblMySQL5.Location = New System.Drawing.Point(384, 16)
        Me.lblMySQL5.Name = "lblMySQL5"
        Me.lblMySQL5.Size = New System.Drawing.Size(32, 23)
        Me.lblMySQL5.TabIndex = 5
        Me.lblMySQL5.Text = "Port"
        Me.lblMySQL5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMySQLPassword
        '
        Me.txtMySQLPassword.Location = New System.Drawing.Point(160, 96)
        Me.txtMySQLPassword.MaxLength = 256
        Me.txtMySQLPassword.Name = "txtMySQLPassword"
        Me.txtMySQLPassword.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLPassword.TabIndex = 3
        '
        'txtMySQLLogin
        '
        Me.txtMySQLLogin.Location = New System.Drawing.Point(160, 56)
        Me.txtMySQLLogin.MaxLength = 256
        Me.txtMySQLLogin.Name = "txtMySQLLogin"
        Me.txtMySQLLogin.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLLogin.TabIndex = 2
        '
        'txtMySQLDatabase
        '
        Me.txtMySQLDatabase.Location = New System.Drawing.Point(160, 136)
        Me.txtMySQLDatabase.MaxLength = 256
        Me.txtMySQLDatabase.Name = "txtMySQLDatabase"
        Me.txtMySQLDatabase.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLDatabase.TabIndex = 4
        '
        'txtMySQLPort
        '
        Me.txtMySQLPort.Location = New System.Drawing.Point(424, 16)
        Me.txtMySQLPort.MaxLength = 6
        Me.txtMySQLPort.Name = "txtMySQLPort"
        Me.txtMySQLPort.Size = New System.Drawing.Size(48, 20)
        Me.txtMySQLPort.TabIndex = 1
        Me.txtMySQLPort.Text = "3306"
        '
        'txtMySQLServer
        '
        Me.txtMySQLServer.Location = New System.Drawing.Point(160, 16)
        Me.txtMySQLServer.MaxLength = 256
        Me.txtMySQLServer.Name = "txtMySQLServer"
        Me.txtMySQLServer.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLServer.TabIndex = 0
        '
        'panelMSAccess
        '
        Me.panelMSAccess.Controls.Add(Me.cmdResetMSAccess)
        Me.panelMSAccess.Controls.Add(Me.lblMSAccess1)
        Me.panelMSAccess.Controls.Add(Me.cmdMSAccessDBFolder)
        Me.panelMSAccess.Controls.Add(Me.lblMSAccess2)
        Me.panelMSAccess.Controls.Add(Me.txtDBLoc)
        Me.panelMSAccess.Location = New System.Drawing.Point(13, 20)
        Me.panelMSAccess.Name = "panelMSAccess"
        Me.panelMSAccess.Size = New System.Drawing.Size(552, 168)
        Me.panelMSAccess.TabIndex = 45
        '
        'cmdResetMSAccess
        '
        Me.cmdResetMSAccess.ForeColor = System.Drawing.Color.Firebrick
        Me.cmdResetMSAccess.Location = New System.Drawing.Point(432, 96)
        Me.cmdResetMSAccess.Name = "cmdResetMSAccess"
        Me.cmdResetMSAccess.Size = New System.Drawing.Size(104, 40)
        Me.cmdResetMSAccess.TabIndex = 39
        Me.cmdResetMSAccess.Text = "Clear MS Access Connection"
        '
        'lblMSAccess1
        '
        Me.lblMSAccess1.Location = New System.Drawing.Point(96, 20)
        Me.lblMSAccess1.Name = "lblMSAccess1"
        Me.lblMSAccess1.Size = New System.Drawing.Size(424, 23)
        Me.lblMSAccess1.TabIndex = 38
        Me.lblMSAccess1.Text = "Enter the location of the MS Access SE Database (file system path or UNC)"
        Me.lblMSAccess1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdMSAccessDBFolder
        '
        Me.cmdMSAccessDBFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMSAccessDBFolder.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdMSAccessDBFolder.Location = New System.Drawing.Point(512, 49)
        Me.cmdMSAccessDBFolder.Name = "cmdMSAccessDBFolder"
        Me.cmdMSAccessDBFolder.Size = New System.Drawing.Size(24, 24)
        Me.cmdMSAccessDBFolder.TabIndex = 37
        Me.cmdMSAccessDBFolder.Text = "..."
        '
        'lblMSAccess2
        '
        Me.lblMSAccess2.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblMSAccess2.ForeColor = System.Drawing.SystemColors.Info
        Me.lblMSAccess2.Location = New System.Drawing.Point(4, 43)
        Me.lblMSAccess2.Name = "lblMSAccess2"
        Me.lblMSAccess2.Size = New System.Drawing.Size(58, 37)
        Me.lblMSAccess2.TabIndex = 36
        Me.lblMSAccess2.Text = "MSAccess Database Location"
        Me.lblMSAccess2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDBLoc
        '
        Me.txtDBLoc.Location = New System.Drawing.Point(64, 52)
        Me.txtDBLoc.Name = "txtDBLoc"
        Me.txtDBLoc.Size = New System.Drawing.Size(440, 20)
        Me.txtDBLoc.TabIndex = 35
        Me.txtDBLoc.Text = "undefined"
        '
        'PanelDatabase
        '
        Me.PanelDatabase.Location = New System.Drawing.Point(0, 1)
        Me.PanelDatabase.Name = "PanelDatabase"
        Me.PanelDatabase.Size = New System.Drawing.Size(590, 370)
        Me.PanelDatabase.TabIndex = 14
        '
        'Environments
        '
        Me.Environments.Controls.Add(Me.Panel1)
        Me.Environments.Location = New System.Drawing.Point(4, 40)
        Me.Environments.Name = LIB_TAB_ENVIRONMENTS
        Me.Environments.Size = New System.Drawing.Size(593, 357)
        Me.Environments.TabIndex = 8
        Me.Environments.Text = LIB_TAB_ENVIRONMENTS
        Me.Environments.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel1.Controls.Add(Me.GroupBox27)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.GroupBox19)
        Me.Panel1.Controls.Add(Me.GroupBox18)
        Me.Panel1.Location = New System.Drawing.Point(0, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(590, 357)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox27
        '
        Me.GroupBox27.Controls.Add(Me.chkCCCIRestriction)
        Me.GroupBox27.Controls.Add(Me.chkFurniture)
        Me.GroupBox27.Controls.Add(Me.chkHeavyRailFreight)
        Me.GroupBox27.Controls.Add(Me.chkAllTargets)
        Me.GroupBox27.Controls.Add(Me.Label34)
        Me.GroupBox27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox27.Location = New System.Drawing.Point(297, 43)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Size = New System.Drawing.Size(284, 104)
        Me.GroupBox27.TabIndex = 98
        Me.GroupBox27.TabStop = False
        '
        'chkCCCIRestriction
        '
        Me.chkCCCIRestriction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCCCIRestriction.Location = New System.Drawing.Point(10, 76)
        Me.chkCCCIRestriction.Name = "chkCCCIRestriction"
        Me.chkCCCIRestriction.Size = New System.Drawing.Size(264, 24)
        Me.chkCCCIRestriction.TabIndex = 4
        Me.chkCCCIRestriction.Text = "Enable CCCI Movement Restrictions"
        Me.chkCCCIRestriction.UseVisualStyleBackColor = True
        '
        'chkFurniture
        '
        Me.chkFurniture.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFurniture.Location = New System.Drawing.Point(10, 56)
        Me.chkFurniture.Name = "chkFurniture"
        Me.chkFurniture.Size = New System.Drawing.Size(268, 24)
        Me.chkFurniture.TabIndex = 3
        Me.chkFurniture.Text = "Enable Automatic Artillery Emplacements"
        Me.chkFurniture.UseVisualStyleBackColor = True
        '
        'chkHeavyRailFreight
        '
        Me.chkHeavyRailFreight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHeavyRailFreight.Location = New System.Drawing.Point(10, 37)
        Me.chkHeavyRailFreight.Name = "chkHeavyRailFreight"
        Me.chkHeavyRailFreight.Size = New System.Drawing.Size(264, 24)
        Me.chkHeavyRailFreight.TabIndex = 2
        Me.chkHeavyRailFreight.Text = "Heavy Rail Freight Only at Train Stations"
        Me.chkHeavyRailFreight.UseVisualStyleBackColor = True
        '
        'chkAllTargets
        '
        Me.chkAllTargets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllTargets.Location = New System.Drawing.Point(10, 16)
        Me.chkAllTargets.Name = "chkAllTargets"
        Me.chkAllTargets.Size = New System.Drawing.Size(268, 24)
        Me.chkAllTargets.TabIndex = 1
        Me.chkAllTargets.Text = "All Industrials Permanently Targetable"
        Me.chkAllTargets.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(10, -2)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(153, 15)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Miscellaneous Options"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.Info
        Me.Label17.Location = New System.Drawing.Point(6, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(557, 26)
        Me.Label17.TabIndex = 97
        Me.Label17.Text = "These combat environmental settings can be changed for each new mission - they ha" & _
            "ve no persistent effects on campaign progress"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.lblRunwayLights)
        Me.GroupBox19.Controls.Add(Me.scrollRunwayLights)
        Me.GroupBox19.Controls.Add(Me.txtAlliedVehicleBreakdown)
        Me.GroupBox19.Controls.Add(Me.scrollAlliedVehicleBreakdown)
        Me.GroupBox19.Controls.Add(Me.txtWreckageRate)
        Me.GroupBox19.Controls.Add(Me.scrollWreckageRate)
        Me.GroupBox19.Controls.Add(Me.Label20)
        Me.GroupBox19.Controls.Add(Me.txtArtilleryRange)
        Me.GroupBox19.Controls.Add(Me.scrollArtilleryRange)
        Me.GroupBox19.Controls.Add(Me.labelAircraftParking)
        Me.GroupBox19.Controls.Add(Me.scrollAircraftParking)
        Me.GroupBox19.Controls.Add(Me.txtBarrageBalloons)
        Me.GroupBox19.Controls.Add(Me.scrollBarrageBalloons)
        Me.GroupBox19.Controls.Add(Me.scrollAxisVehicleBreakdown)
        Me.GroupBox19.Controls.Add(Me.txtAxisVehicleBreakdown)
        Me.GroupBox19.Controls.Add(Me.scrollNavalROF)
        Me.GroupBox19.Controls.Add(Me.labelNavalRateOfFire)
        Me.GroupBox19.Location = New System.Drawing.Point(5, 152)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(576, 197)
        Me.GroupBox19.TabIndex = 96
        Me.GroupBox19.TabStop = False
        '
        'lblRunwayLights
        '
        Me.lblRunwayLights.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRunwayLights.Location = New System.Drawing.Point(158, 59)
        Me.lblRunwayLights.Name = "lblRunwayLights"
        Me.lblRunwayLights.Size = New System.Drawing.Size(405, 23)
        Me.lblRunwayLights.TabIndex = 97
        Me.lblRunwayLights.Text = "Airbase Reduction Factor 1: Deploy every runway light."
        Me.lblRunwayLights.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollRunwayLights
        '
        Me.scrollRunwayLights.Location = New System.Drawing.Point(14, 62)
        Me.scrollRunwayLights.Maximum = 110
        Me.scrollRunwayLights.Minimum = 1
        Me.scrollRunwayLights.Name = "scrollRunwayLights"
        Me.scrollRunwayLights.Size = New System.Drawing.Size(136, 17)
        Me.scrollRunwayLights.TabIndex = 96
        Me.scrollRunwayLights.Value = 1
        '
        'txtAlliedVehicleBreakdown
        '
        Me.txtAlliedVehicleBreakdown.Location = New System.Drawing.Point(158, 82)
        Me.txtAlliedVehicleBreakdown.Name = "txtAlliedVehicleBreakdown"
        Me.txtAlliedVehicleBreakdown.Size = New System.Drawing.Size(397, 23)
        Me.txtAlliedVehicleBreakdown.TabIndex = 95
        Me.txtAlliedVehicleBreakdown.Text = "Allied Vehicle Breakdown: 10% of stationary vehicles will be out of service"
        Me.txtAlliedVehicleBreakdown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAlliedVehicleBreakdown
        '
        Me.scrollAlliedVehicleBreakdown.Location = New System.Drawing.Point(14, 84)
        Me.scrollAlliedVehicleBreakdown.Maximum = 109
        Me.scrollAlliedVehicleBreakdown.Name = "scrollAlliedVehicleBreakdown"
        Me.scrollAlliedVehicleBreakdown.Size = New System.Drawing.Size(136, 17)
        Me.scrollAlliedVehicleBreakdown.TabIndex = 94
        Me.scrollAlliedVehicleBreakdown.Value = 10
        '
        'txtWreckageRate
        '
        Me.txtWreckageRate.Location = New System.Drawing.Point(158, 15)
        Me.txtWreckageRate.Name = "txtWreckageRate"
        Me.txtWreckageRate.Size = New System.Drawing.Size(397, 23)
        Me.txtWreckageRate.TabIndex = 93
        Me.txtWreckageRate.Text = "Wreckage Rate: 100% of wreckage objects are placed"
        Me.txtWreckageRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollWreckageRate
        '
        Me.scrollWreckageRate.Location = New System.Drawing.Point(13, 18)
        Me.scrollWreckageRate.Maximum = 110
        Me.scrollWreckageRate.Name = "scrollWreckageRate"
        Me.scrollWreckageRate.Size = New System.Drawing.Size(137, 17)
        Me.scrollWreckageRate.TabIndex = 92
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(10, -3)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(177, 15)
        Me.Label20.TabIndex = 91
        Me.Label20.Text = "Combat Behaviour Options"
        '
        'txtArtilleryRange
        '
        Me.txtArtilleryRange.Location = New System.Drawing.Point(158, 170)
        Me.txtArtilleryRange.Name = "txtArtilleryRange"
        Me.txtArtilleryRange.Size = New System.Drawing.Size(400, 23)
        Me.txtArtilleryRange.TabIndex = 90
        Me.txtArtilleryRange.Text = "Artillery Engagement Range: maximum per gun "
        Me.txtArtilleryRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollArtilleryRange
        '
        Me.scrollArtilleryRange.Location = New System.Drawing.Point(14, 172)
        Me.scrollArtilleryRange.Maximum = 110
        Me.scrollArtilleryRange.Name = "scrollArtilleryRange"
        Me.scrollArtilleryRange.Size = New System.Drawing.Size(136, 17)
        Me.scrollArtilleryRange.TabIndex = 89
        Me.scrollArtilleryRange.Value = 100
        '
        'labelAircraftParking
        '
        Me.labelAircraftParking.Location = New System.Drawing.Point(158, 148)
        Me.labelAircraftParking.Name = "labelAircraftParking"
        Me.labelAircraftParking.Size = New System.Drawing.Size(400, 24)
        Me.labelAircraftParking.TabIndex = 86
        Me.labelAircraftParking.Text = "Aircraft Parking: 100% of idle aircraft will be parked at airfields"
        Me.labelAircraftParking.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAircraftParking
        '
        Me.scrollAircraftParking.Location = New System.Drawing.Point(14, 150)
        Me.scrollAircraftParking.Maximum = 109
        Me.scrollAircraftParking.Name = "scrollAircraftParking"
        Me.scrollAircraftParking.Size = New System.Drawing.Size(136, 17)
        Me.scrollAircraftParking.TabIndex = 85
        Me.scrollAircraftParking.Value = 100
        '
        'txtBarrageBalloons
        '
        Me.txtBarrageBalloons.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtBarrageBalloons.Location = New System.Drawing.Point(158, 37)
        Me.txtBarrageBalloons.Name = "txtBarrageBalloons"
        Me.txtBarrageBalloons.Size = New System.Drawing.Size(400, 24)
        Me.txtBarrageBalloons.TabIndex = 84
        Me.txtBarrageBalloons.Text = "No barrage balloons will be deployed"
        Me.txtBarrageBalloons.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollBarrageBalloons
        '
        Me.scrollBarrageBalloons.LargeChange = 1
        Me.scrollBarrageBalloons.Location = New System.Drawing.Point(14, 40)
        Me.scrollBarrageBalloons.Maximum = 2
        Me.scrollBarrageBalloons.Name = "scrollBarrageBalloons"
        Me.scrollBarrageBalloons.Size = New System.Drawing.Size(136, 17)
        Me.scrollBarrageBalloons.TabIndex = 83
        '
        'scrollAxisVehicleBreakdown
        '
        Me.scrollAxisVehicleBreakdown.Location = New System.Drawing.Point(14, 106)
        Me.scrollAxisVehicleBreakdown.Maximum = 109
        Me.scrollAxisVehicleBreakdown.Name = "scrollAxisVehicleBreakdown"
        Me.scrollAxisVehicleBreakdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.scrollAxisVehicleBreakdown.Size = New System.Drawing.Size(136, 17)
        Me.scrollAxisVehicleBreakdown.TabIndex = 82
        Me.scrollAxisVehicleBreakdown.Value = 10
        '
        'txtAxisVehicleBreakdown
        '
        Me.txtAxisVehicleBreakdown.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtAxisVehicleBreakdown.Location = New System.Drawing.Point(158, 104)
        Me.txtAxisVehicleBreakdown.Name = "txtAxisVehicleBreakdown"
        Me.txtAxisVehicleBreakdown.Size = New System.Drawing.Size(400, 24)
        Me.txtAxisVehicleBreakdown.TabIndex = 81
        Me.txtAxisVehicleBreakdown.Text = "Axis Vehicle Breakdown: 10% of stationary vehicles will be out of service"
        Me.txtAxisVehicleBreakdown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollNavalROF
        '
        Me.scrollNavalROF.LargeChange = 30
        Me.scrollNavalROF.Location = New System.Drawing.Point(14, 128)
        Me.scrollNavalROF.Maximum = 1029
        Me.scrollNavalROF.Minimum = 5
        Me.scrollNavalROF.Name = "scrollNavalROF"
        Me.scrollNavalROF.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.scrollNavalROF.Size = New System.Drawing.Size(136, 17)
        Me.scrollNavalROF.TabIndex = 77
        Me.scrollNavalROF.Value = 10
        '
        'labelNavalRateOfFire
        '
        Me.labelNavalRateOfFire.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.labelNavalRateOfFire.Location = New System.Drawing.Point(158, 126)
        Me.labelNavalRateOfFire.Name = "labelNavalRateOfFire"
        Me.labelNavalRateOfFire.Size = New System.Drawing.Size(400, 24)
        Me.labelNavalRateOfFire.TabIndex = 75
        Me.labelNavalRateOfFire.Text = "Naval Rate of Fire: Exact Historical Rate (FMB value 1.0)"
        Me.labelNavalRateOfFire.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.Label19)
        Me.GroupBox18.Controls.Add(Me.chkBurningWreckageInfrastructure)
        Me.GroupBox18.Controls.Add(Me.chkBurningWreckageSea)
        Me.GroupBox18.Controls.Add(Me.chkBurningWreckageGround)
        Me.GroupBox18.Controls.Add(Me.chkBurningWreckageAir)
        Me.GroupBox18.Location = New System.Drawing.Point(5, 43)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(286, 104)
        Me.GroupBox18.TabIndex = 95
        Me.GroupBox18.TabStop = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(10, -3)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(167, 15)
        Me.Label19.TabIndex = 81
        Me.Label19.Text = "Combat Damage Options"
        '
        'chkBurningWreckageInfrastructure
        '
        Me.chkBurningWreckageInfrastructure.Checked = True
        Me.chkBurningWreckageInfrastructure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBurningWreckageInfrastructure.Location = New System.Drawing.Point(11, 76)
        Me.chkBurningWreckageInfrastructure.Name = "chkBurningWreckageInfrastructure"
        Me.chkBurningWreckageInfrastructure.Size = New System.Drawing.Size(248, 24)
        Me.chkBurningWreckageInfrastructure.TabIndex = 80
        Me.chkBurningWreckageInfrastructure.Text = "Enable Burning Wreckage of Infrastructure"
        '
        'chkBurningWreckageSea
        '
        Me.chkBurningWreckageSea.Checked = True
        Me.chkBurningWreckageSea.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBurningWreckageSea.Location = New System.Drawing.Point(11, 56)
        Me.chkBurningWreckageSea.Name = "chkBurningWreckageSea"
        Me.chkBurningWreckageSea.Size = New System.Drawing.Size(248, 24)
        Me.chkBurningWreckageSea.TabIndex = 79
        Me.chkBurningWreckageSea.Text = "Enable Burning Wreckage of Sea Units"
        '
        'chkBurningWreckageGround
        '
        Me.chkBurningWreckageGround.Checked = True
        Me.chkBurningWreckageGround.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBurningWreckageGround.Location = New System.Drawing.Point(11, 36)
        Me.chkBurningWreckageGround.Name = "chkBurningWreckageGround"
        Me.chkBurningWreckageGround.Size = New System.Drawing.Size(248, 24)
        Me.chkBurningWreckageGround.TabIndex = 78
        Me.chkBurningWreckageGround.Text = "Enable Burning Wreckage of Ground Units"
        '
        'chkBurningWreckageAir
        '
        Me.chkBurningWreckageAir.Checked = True
        Me.chkBurningWreckageAir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBurningWreckageAir.Location = New System.Drawing.Point(11, 16)
        Me.chkBurningWreckageAir.Name = "chkBurningWreckageAir"
        Me.chkBurningWreckageAir.Size = New System.Drawing.Size(248, 24)
        Me.chkBurningWreckageAir.TabIndex = 70
        Me.chkBurningWreckageAir.Text = "Enable Burning Wreckage of Aircraft"
        '
        'Statistics
        '
        Me.Statistics.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Statistics.Controls.Add(Me.PanelStatistics)
        Me.Statistics.Location = New System.Drawing.Point(4, 40)
        Me.Statistics.Name = LIB_TAB_STAT
        Me.Statistics.Size = New System.Drawing.Size(593, 357)
        Me.Statistics.TabIndex = 6
        Me.Statistics.Text = "Production/Statistics"
        Me.Statistics.UseVisualStyleBackColor = True
        '
        'PanelStatistics
        '
        Me.PanelStatistics.Controls.Add(Me.GroupBox16)
        Me.PanelStatistics.Controls.Add(Me.GroupBox11)
        Me.PanelStatistics.Location = New System.Drawing.Point(0, 1)
        Me.PanelStatistics.Name = "PanelStatistics"
        Me.PanelStatistics.Size = New System.Drawing.Size(594, 370)
        Me.PanelStatistics.TabIndex = 8
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.lblPilotLossAxis)
        Me.GroupBox16.Controls.Add(Me.scrollPilotLossAxis)
        Me.GroupBox16.Controls.Add(Me.lblStatistics)
        Me.GroupBox16.Controls.Add(Me.scrollPilotLossAllied)
        Me.GroupBox16.Controls.Add(Me.chkUseCosts)
        Me.GroupBox16.Controls.Add(Me.lblPilotLossAllied)
        Me.GroupBox16.Location = New System.Drawing.Point(11, 245)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(573, 101)
        Me.GroupBox16.TabIndex = 8
        Me.GroupBox16.TabStop = False
        '
        'lblPilotLossAxis
        '
        Me.lblPilotLossAxis.Location = New System.Drawing.Point(83, 68)
        Me.lblPilotLossAxis.Name = "lblPilotLossAxis"
        Me.lblPilotLossAxis.Size = New System.Drawing.Size(184, 23)
        Me.lblPilotLossAxis.TabIndex = 9
        Me.lblPilotLossAxis.Text = "... Axis Pilot Loss = 50 points"
        Me.lblPilotLossAxis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollPilotLossAxis
        '
        Me.scrollPilotLossAxis.LargeChange = 50
        Me.scrollPilotLossAxis.Location = New System.Drawing.Point(279, 71)
        Me.scrollPilotLossAxis.Maximum = 549
        Me.scrollPilotLossAxis.Name = "scrollPilotLossAxis"
        Me.scrollPilotLossAxis.Size = New System.Drawing.Size(217, 17)
        Me.scrollPilotLossAxis.TabIndex = 8
        '
        'lblStatistics
        '
        Me.lblStatistics.AutoSize = True
        Me.lblStatistics.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatistics.ForeColor = System.Drawing.SystemColors.Info
        Me.lblStatistics.Location = New System.Drawing.Point(13, -2)
        Me.lblStatistics.Name = "lblStatistics"
        Me.lblStatistics.Size = New System.Drawing.Size(204, 15)
        Me.lblStatistics.TabIndex = 6
        Me.lblStatistics.Text = "Statistics Engine Configuration"
        Me.lblStatistics.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scrollPilotLossAllied
        '
        Me.scrollPilotLossAllied.LargeChange = 50
        Me.scrollPilotLossAllied.Location = New System.Drawing.Point(279, 44)
        Me.scrollPilotLossAllied.Maximum = 549
        Me.scrollPilotLossAllied.Name = "scrollPilotLossAllied"
        Me.scrollPilotLossAllied.Size = New System.Drawing.Size(217, 17)
        Me.scrollPilotLossAllied.TabIndex = 5
        '
        'chkUseCosts
        '
        Me.chkUseCosts.Checked = True
        Me.chkUseCosts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseCosts.Location = New System.Drawing.Point(16, 20)
        Me.chkUseCosts.Name = "chkUseCosts"
        Me.chkUseCosts.Size = New System.Drawing.Size(192, 24)
        Me.chkUseCosts.TabIndex = 4
        Me.chkUseCosts.Text = "Calculate Point Gains/Losses"
        '
        'lblPilotLossAllied
        '
        Me.lblPilotLossAllied.Location = New System.Drawing.Point(83, 41)
        Me.lblPilotLossAllied.Name = "lblPilotLossAllied"
        Me.lblPilotLossAllied.Size = New System.Drawing.Size(184, 23)
        Me.lblPilotLossAllied.TabIndex = 7
        Me.lblPilotLossAllied.Text = "... Allied Pilot Loss = 50 points"
        Me.lblPilotLossAllied.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkLockProductionAxis)
        Me.GroupBox11.Controls.Add(Me.chkLockProductionAllied)
        Me.GroupBox11.Controls.Add(Me.chkFactoryProductionGroups)
        Me.GroupBox11.Controls.Add(Me.txtAxisSupplyProductionRate)
        Me.GroupBox11.Controls.Add(Me.txtAlliedSupplyProductionRate)
        Me.GroupBox11.Controls.Add(Me.scrollAxisSupplyProduction)
        Me.GroupBox11.Controls.Add(Me.scrollAlliedSupplyProduction)
        Me.GroupBox11.Controls.Add(Me.txtProductionMode)
        Me.GroupBox11.Controls.Add(Me.scrollFactoryProductionMode)
        Me.GroupBox11.Controls.Add(Me.txtAxisFactoryProduction)
        Me.GroupBox11.Controls.Add(Me.scrollAxisFactoryProduction)
        Me.GroupBox11.Controls.Add(Me.txtAlliedFactoryProduction)
        Me.GroupBox11.Controls.Add(Me.scrollAlliedFactoryProduction)
        Me.GroupBox11.Controls.Add(Me.chkFactoryProduction)
        Me.GroupBox11.Controls.Add(Me.Label27)
        Me.GroupBox11.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(573, 217)
        Me.GroupBox11.TabIndex = 0
        Me.GroupBox11.TabStop = False
        '
        'chkLockProductionAxis
        '
        Me.chkLockProductionAxis.AutoSize = True
        Me.chkLockProductionAxis.Location = New System.Drawing.Point(344, 48)
        Me.chkLockProductionAxis.Name = "chkLockProductionAxis"
        Me.chkLockProductionAxis.Size = New System.Drawing.Size(160, 17)
        Me.chkLockProductionAxis.TabIndex = 14
        Me.chkLockProductionAxis.Text = "Lock Axis Production Orders"
        Me.chkLockProductionAxis.UseVisualStyleBackColor = True
        '
        'chkLockProductionAllied
        '
        Me.chkLockProductionAllied.AutoSize = True
        Me.chkLockProductionAllied.Location = New System.Drawing.Point(344, 25)
        Me.chkLockProductionAllied.Name = "chkLockProductionAllied"
        Me.chkLockProductionAllied.Size = New System.Drawing.Size(166, 17)
        Me.chkLockProductionAllied.TabIndex = 13
        Me.chkLockProductionAllied.Text = "Lock Allied Production Orders"
        Me.chkLockProductionAllied.UseVisualStyleBackColor = True
        '
        'chkFactoryProductionGroups
        '
        Me.chkFactoryProductionGroups.AutoSize = True
        Me.chkFactoryProductionGroups.Location = New System.Drawing.Point(16, 48)
        Me.chkFactoryProductionGroups.Name = "chkFactoryProductionGroups"
        Me.chkFactoryProductionGroups.Size = New System.Drawing.Size(188, 17)
        Me.chkFactoryProductionGroups.TabIndex = 12
        Me.chkFactoryProductionGroups.Text = "Enable Factory Production Groups"
        Me.chkFactoryProductionGroups.UseVisualStyleBackColor = True
        '
        'txtAxisSupplyProductionRate
        '
        Me.txtAxisSupplyProductionRate.Location = New System.Drawing.Point(47, 181)
        Me.txtAxisSupplyProductionRate.Name = "txtAxisSupplyProductionRate"
        Me.txtAxisSupplyProductionRate.Size = New System.Drawing.Size(283, 23)
        Me.txtAxisSupplyProductionRate.TabIndex = 11
        Me.txtAxisSupplyProductionRate.Text = "... Axis Supply Production Rate = 5%"
        Me.txtAxisSupplyProductionRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAlliedSupplyProductionRate
        '
        Me.txtAlliedSupplyProductionRate.Location = New System.Drawing.Point(44, 156)
        Me.txtAlliedSupplyProductionRate.Name = "txtAlliedSupplyProductionRate"
        Me.txtAlliedSupplyProductionRate.Size = New System.Drawing.Size(286, 23)
        Me.txtAlliedSupplyProductionRate.TabIndex = 10
        Me.txtAlliedSupplyProductionRate.Text = "... Allied Supply Production Rate = 5%"
        Me.txtAlliedSupplyProductionRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollAxisSupplyProduction
        '
        Me.scrollAxisSupplyProduction.LargeChange = 100
        Me.scrollAxisSupplyProduction.Location = New System.Drawing.Point(344, 187)
        Me.scrollAxisSupplyProduction.Maximum = 1100
        Me.scrollAxisSupplyProduction.Name = "scrollAxisSupplyProduction"
        Me.scrollAxisSupplyProduction.Size = New System.Drawing.Size(217, 17)
        Me.scrollAxisSupplyProduction.TabIndex = 9
        Me.scrollAxisSupplyProduction.Value = 50
        '
        'scrollAlliedSupplyProduction
        '
        Me.scrollAlliedSupplyProduction.LargeChange = 100
        Me.scrollAlliedSupplyProduction.Location = New System.Drawing.Point(344, 160)
        Me.scrollAlliedSupplyProduction.Maximum = 1100
        Me.scrollAlliedSupplyProduction.Name = "scrollAlliedSupplyProduction"
        Me.scrollAlliedSupplyProduction.Size = New System.Drawing.Size(217, 17)
        Me.scrollAlliedSupplyProduction.TabIndex = 8
        Me.scrollAlliedSupplyProduction.Value = 50
        '
        'txtProductionMode
        '
        Me.txtProductionMode.Location = New System.Drawing.Point(6, 72)
        Me.txtProductionMode.Name = "txtProductionMode"
        Me.txtProductionMode.Size = New System.Drawing.Size(324, 23)
        Me.txtProductionMode.TabIndex = 7
        Me.txtProductionMode.Text = "... Only Produce Active Materiel"
        Me.txtProductionMode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollFactoryProductionMode
        '
        Me.scrollFactoryProductionMode.LargeChange = 1
        Me.scrollFactoryProductionMode.Location = New System.Drawing.Point(344, 74)
        Me.scrollFactoryProductionMode.Maximum = 3
        Me.scrollFactoryProductionMode.Name = "scrollFactoryProductionMode"
        Me.scrollFactoryProductionMode.Size = New System.Drawing.Size(217, 17)
        Me.scrollFactoryProductionMode.TabIndex = 6
        '
        'txtAxisFactoryProduction
        '
        Me.txtAxisFactoryProduction.Location = New System.Drawing.Point(44, 125)
        Me.txtAxisFactoryProduction.Name = "txtAxisFactoryProduction"
        Me.txtAxisFactoryProduction.Size = New System.Drawing.Size(288, 23)
        Me.txtAxisFactoryProduction.TabIndex = 5
        Me.txtAxisFactoryProduction.Text = "... Axis Factory Production Rate = 20 points"
        Me.txtAxisFactoryProduction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollAxisFactoryProduction
        '
        Me.scrollAxisFactoryProduction.LargeChange = 20
        Me.scrollAxisFactoryProduction.Location = New System.Drawing.Point(344, 130)
        Me.scrollAxisFactoryProduction.Maximum = 2019
        Me.scrollAxisFactoryProduction.Name = "scrollAxisFactoryProduction"
        Me.scrollAxisFactoryProduction.Size = New System.Drawing.Size(217, 17)
        Me.scrollAxisFactoryProduction.TabIndex = 4
        Me.scrollAxisFactoryProduction.Value = 20
        '
        'txtAlliedFactoryProduction
        '
        Me.txtAlliedFactoryProduction.Location = New System.Drawing.Point(41, 99)
        Me.txtAlliedFactoryProduction.Name = "txtAlliedFactoryProduction"
        Me.txtAlliedFactoryProduction.Size = New System.Drawing.Size(291, 23)
        Me.txtAlliedFactoryProduction.TabIndex = 3
        Me.txtAlliedFactoryProduction.Text = "... Allied Factory Production Rate = 20 points"
        Me.txtAlliedFactoryProduction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollAlliedFactoryProduction
        '
        Me.scrollAlliedFactoryProduction.LargeChange = 20
        Me.scrollAlliedFactoryProduction.Location = New System.Drawing.Point(344, 102)
        Me.scrollAlliedFactoryProduction.Maximum = 2019
        Me.scrollAlliedFactoryProduction.Name = "scrollAlliedFactoryProduction"
        Me.scrollAlliedFactoryProduction.Size = New System.Drawing.Size(217, 17)
        Me.scrollAlliedFactoryProduction.TabIndex = 2
        Me.scrollAlliedFactoryProduction.Value = 20
        '
        'chkFactoryProduction
        '
        Me.chkFactoryProduction.AutoSize = True
        Me.chkFactoryProduction.Checked = True
        Me.chkFactoryProduction.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFactoryProduction.Location = New System.Drawing.Point(16, 25)
        Me.chkFactoryProduction.Name = "chkFactoryProduction"
        Me.chkFactoryProduction.Size = New System.Drawing.Size(158, 17)
        Me.chkFactoryProduction.TabIndex = 1
        Me.chkFactoryProduction.Text = "Enable Industrial Production"
        Me.chkFactoryProduction.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(14, -2)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(230, 15)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "Industrial Production Configuration"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Radar
        '
        Me.Radar.Controls.Add(Me.Panel8)
        Me.Radar.Location = New System.Drawing.Point(4, 40)
        Me.Radar.Name = "Radar"
        Me.Radar.Size = New System.Drawing.Size(593, 357)
        Me.Radar.TabIndex = 15
        Me.Radar.Text = "Radar"
        Me.Radar.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel8.Controls.Add(Me.chkAxisIFF)
        Me.Panel8.Controls.Add(Me.chkAxisShipRadar)
        Me.Panel8.Controls.Add(Me.chkAxisGroundRadar)
        Me.Panel8.Controls.Add(Me.Label48)
        Me.Panel8.Controls.Add(Me.chkAlliedShipRadar)
        Me.Panel8.Controls.Add(Me.chkAlliedIFF)
        Me.Panel8.Controls.Add(Me.chkAlliedGroundRadar)
        Me.Panel8.Controls.Add(Me.Label47)
        Me.Panel8.Controls.Add(Me.Label46)
        Me.Panel8.Controls.Add(Me.chkRadar)
        Me.Panel8.Controls.Add(Me.Label45)
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(597, 361)
        Me.Panel8.TabIndex = 0
        '
        'chkAxisIFF
        '
        Me.chkAxisIFF.AllowDrop = True
        Me.chkAxisIFF.AutoSize = True
        Me.chkAxisIFF.Location = New System.Drawing.Point(132, 296)
        Me.chkAxisIFF.Name = "chkAxisIFF"
        Me.chkAxisIFF.Size = New System.Drawing.Size(233, 17)
        Me.chkAxisIFF.TabIndex = 10
        Me.chkAxisIFF.Text = "Enable Axis Identification Friend or Foe (IFF)"
        Me.chkAxisIFF.UseVisualStyleBackColor = True
        '
        'chkAxisShipRadar
        '
        Me.chkAxisShipRadar.AutoSize = True
        Me.chkAxisShipRadar.Location = New System.Drawing.Point(132, 272)
        Me.chkAxisShipRadar.Name = "chkAxisShipRadar"
        Me.chkAxisShipRadar.Size = New System.Drawing.Size(170, 17)
        Me.chkAxisShipRadar.TabIndex = 9
        Me.chkAxisShipRadar.Text = "Enable Axis Ship-Based Radar"
        Me.chkAxisShipRadar.UseVisualStyleBackColor = True
        '
        'chkAxisGroundRadar
        '
        Me.chkAxisGroundRadar.AutoSize = True
        Me.chkAxisGroundRadar.Location = New System.Drawing.Point(132, 248)
        Me.chkAxisGroundRadar.Name = "chkAxisGroundRadar"
        Me.chkAxisGroundRadar.Size = New System.Drawing.Size(184, 17)
        Me.chkAxisGroundRadar.TabIndex = 8
        Me.chkAxisGroundRadar.Text = "Enable Axis Ground-Based Radar"
        Me.chkAxisGroundRadar.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(102, 33)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(404, 23)
        Me.Label48.TabIndex = 7
        Me.Label48.Text = "These settings can be changed from mission to mission."
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkAlliedShipRadar
        '
        Me.chkAlliedShipRadar.AutoSize = True
        Me.chkAlliedShipRadar.Location = New System.Drawing.Point(132, 158)
        Me.chkAlliedShipRadar.Name = "chkAlliedShipRadar"
        Me.chkAlliedShipRadar.Size = New System.Drawing.Size(176, 17)
        Me.chkAlliedShipRadar.TabIndex = 6
        Me.chkAlliedShipRadar.Text = "Enable Allied Ship-Based Radar"
        Me.chkAlliedShipRadar.UseVisualStyleBackColor = True
        '
        'chkAlliedIFF
        '
        Me.chkAlliedIFF.AutoSize = True
        Me.chkAlliedIFF.Location = New System.Drawing.Point(132, 181)
        Me.chkAlliedIFF.Name = "chkAlliedIFF"
        Me.chkAlliedIFF.Size = New System.Drawing.Size(239, 17)
        Me.chkAlliedIFF.TabIndex = 5
        Me.chkAlliedIFF.Text = "Enable Allied Identification Friend or Foe (IFF)"
        Me.chkAlliedIFF.UseVisualStyleBackColor = True
        '
        'chkAlliedGroundRadar
        '
        Me.chkAlliedGroundRadar.AutoSize = True
        Me.chkAlliedGroundRadar.Location = New System.Drawing.Point(132, 135)
        Me.chkAlliedGroundRadar.Name = "chkAlliedGroundRadar"
        Me.chkAlliedGroundRadar.Size = New System.Drawing.Size(190, 17)
        Me.chkAlliedGroundRadar.TabIndex = 4
        Me.chkAlliedGroundRadar.Text = "Enable Allied Ground-Based Radar"
        Me.chkAlliedGroundRadar.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(102, 221)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(151, 23)
        Me.Label47.TabIndex = 3
        Me.Label47.Text = "Axis Radar Settings"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(102, 108)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(140, 23)
        Me.Label46.TabIndex = 2
        Me.Label46.Text = "Allied Radar Settings"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkRadar
        '
        Me.chkRadar.AutoSize = True
        Me.chkRadar.Location = New System.Drawing.Point(218, 66)
        Me.chkRadar.Name = "chkRadar"
        Me.chkRadar.Size = New System.Drawing.Size(153, 17)
        Me.chkRadar.TabIndex = 1
        Me.chkRadar.Text = "Enable Radar Functionality"
        Me.chkRadar.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(99, 10)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(404, 23)
        Me.Label45.TabIndex = 0
        Me.Label45.Text = "Use these settings to enable and configure dynamic radar functions."
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Playability
        '
        Me.Playability.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Playability.Controls.Add(Me.Panel6)
        Me.Playability.Location = New System.Drawing.Point(4, 40)
        Me.Playability.Name = LIB_TAB_PLAYABILITY
        Me.Playability.Size = New System.Drawing.Size(593, 357)
        Me.Playability.TabIndex = 13
        Me.Playability.Text = LIB_TAB_PLAYABILITY
        Me.Playability.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txtAxisSeaMax)
        Me.Panel6.Controls.Add(Me.txtAxisGroundMax)
        Me.Panel6.Controls.Add(Me.txtAxisAirMax)
        Me.Panel6.Controls.Add(Me.txtAlliedSeaMax)
        Me.Panel6.Controls.Add(Me.txtAlliedGroundMax)
        Me.Panel6.Controls.Add(Me.txtAlliedAirMax)
        Me.Panel6.Controls.Add(Me.scrollAxisSeaMax)
        Me.Panel6.Controls.Add(Me.scrollAxisGroundMax)
        Me.Panel6.Controls.Add(Me.scrollAxisAirMax)
        Me.Panel6.Controls.Add(Me.scrollAlliedSeaMax)
        Me.Panel6.Controls.Add(Me.scrollAlliedGroundMax)
        Me.Panel6.Controls.Add(Me.scrollAlliedAirMax)
        Me.Panel6.Controls.Add(Me.Label41)
        Me.Panel6.Location = New System.Drawing.Point(-1, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(596, 354)
        Me.Panel6.TabIndex = 0
        '
        'txtAxisSeaMax
        '
        Me.txtAxisSeaMax.Location = New System.Drawing.Point(225, 252)
        Me.txtAxisSeaMax.Name = "txtAxisSeaMax"
        Me.txtAxisSeaMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAxisSeaMax.TabIndex = 90
        Me.txtAxisSeaMax.Text = "Limit of Axis Sea Movements Per Mission = 10 Flotillas"
        Me.txtAxisSeaMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAxisGroundMax
        '
        Me.txtAxisGroundMax.Location = New System.Drawing.Point(225, 225)
        Me.txtAxisGroundMax.Name = "txtAxisGroundMax"
        Me.txtAxisGroundMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAxisGroundMax.TabIndex = 89
        Me.txtAxisGroundMax.Text = "Limit of Axis Ground Movements Per Mission = 30 Platoons"
        Me.txtAxisGroundMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAxisAirMax
        '
        Me.txtAxisAirMax.Location = New System.Drawing.Point(225, 198)
        Me.txtAxisAirMax.Name = "txtAxisAirMax"
        Me.txtAxisAirMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAxisAirMax.TabIndex = 88
        Me.txtAxisAirMax.Text = "Limit of Axis Air Movements Per Mission = 20 Aircraft"
        Me.txtAxisAirMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAlliedSeaMax
        '
        Me.txtAlliedSeaMax.Location = New System.Drawing.Point(225, 139)
        Me.txtAlliedSeaMax.Name = "txtAlliedSeaMax"
        Me.txtAlliedSeaMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAlliedSeaMax.TabIndex = 87
        Me.txtAlliedSeaMax.Text = "Limit of Allied Sea Movements Per Mission = 10 Flotillas"
        Me.txtAlliedSeaMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAlliedGroundMax
        '
        Me.txtAlliedGroundMax.Location = New System.Drawing.Point(225, 112)
        Me.txtAlliedGroundMax.Name = "txtAlliedGroundMax"
        Me.txtAlliedGroundMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAlliedGroundMax.TabIndex = 86
        Me.txtAlliedGroundMax.Text = "Limit of Allied Ground Movements Per Mission = 30 Platoons"
        Me.txtAlliedGroundMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAlliedAirMax
        '
        Me.txtAlliedAirMax.Location = New System.Drawing.Point(225, 85)
        Me.txtAlliedAirMax.Name = "txtAlliedAirMax"
        Me.txtAlliedAirMax.Size = New System.Drawing.Size(354, 23)
        Me.txtAlliedAirMax.TabIndex = 85
        Me.txtAlliedAirMax.Text = "Limit of Allied Air Movements Per Mission = 20 Aircraft"
        Me.txtAlliedAirMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAxisSeaMax
        '
        Me.scrollAxisSeaMax.Location = New System.Drawing.Point(32, 255)
        Me.scrollAxisSeaMax.Maximum = 210
        Me.scrollAxisSeaMax.Name = "scrollAxisSeaMax"
        Me.scrollAxisSeaMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAxisSeaMax.TabIndex = 84
        Me.scrollAxisSeaMax.Value = 10
        '
        'scrollAxisGroundMax
        '
        Me.scrollAxisGroundMax.Location = New System.Drawing.Point(32, 228)
        Me.scrollAxisGroundMax.Maximum = 210
        Me.scrollAxisGroundMax.Name = "scrollAxisGroundMax"
    End Sub

End Class
