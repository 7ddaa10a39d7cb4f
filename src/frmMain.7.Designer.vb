Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        '
        'GroupBox24
        '
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.Size = New System.Drawing.Size(574, 59)
        Me.GroupBox24.TabIndex = 94
        Me.GroupBox24.TabStop = False
        '
        'lblHostLocation
        '
        Me.lblHostLocation.Location = New System.Drawing.Point(15, 38)
        Me.lblHostLocation.Name = "lblHostLocation"
        Me.lblHostLocation.Size = New System.Drawing.Size(111, 13)
        Me.lblHostLocation.TabIndex = 80
        Me.lblHostLocation.Text = "Host Coordinates (x,y)"
        Me.lblHostLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numHostY
        '
        Me.numHostY.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numHostY.Location = New System.Drawing.Point(197, 34)
        Me.numHostY.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numHostY.Minimum = New Decimal(New Integer() {999999, 0, 0, -2147483648})
        Me.numHostY.Name = "numHostY"
        Me.numHostY.Size = New System.Drawing.Size(62, 20)
        Me.numHostY.TabIndex = 79
        Me.numHostY.Value = New Decimal(New Integer() {40000, 0, 0, -2147483648})
        '
        'numHostX
        '
        Me.numHostX.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numHostX.Location = New System.Drawing.Point(129, 34)
        Me.numHostX.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numHostX.Minimum = New Decimal(New Integer() {999999, 0, 0, -2147483648})
        Me.numHostX.Name = "numHostX"
        Me.numHostX.Size = New System.Drawing.Size(62, 20)
        Me.numHostX.TabIndex = 78
        Me.numHostX.Value = New Decimal(New Integer() {40000, 0, 0, -2147483648})
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(11, -6)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(115, 23)
        Me.Label35.TabIndex = 77
        Me.Label35.Text = "Hosting Support"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHostAlignment
        '
        Me.lblHostAlignment.Location = New System.Drawing.Point(295, 38)
        Me.lblHostAlignment.Name = "lblHostAlignment"
        Me.lblHostAlignment.Size = New System.Drawing.Size(114, 13)
        Me.lblHostAlignment.TabIndex = 76
        Me.lblHostAlignment.Text = "Host Aircraft Alignment"
        '
        'domainHostAlignment
        '
        Me.domainHostAlignment.Items.Add(HOST_ALIGNMENT_VERBOSE_Allied)
        Me.domainHostAlignment.Items.Add(HOST_ALIGNMENT_VERBOSE_Axis)
        Me.domainHostAlignment.Location = New System.Drawing.Point(415, 34)
        Me.domainHostAlignment.Name = "domainHostAlignment"
        Me.domainHostAlignment.Size = New System.Drawing.Size(148, 20)
        Me.domainHostAlignment.TabIndex = 75
        Me.domainHostAlignment.Text = "select ..."
        Me.domainHostAlignment.Wrap = True
        '
        'lblHostAircraft
        '
        Me.lblHostAircraft.Location = New System.Drawing.Point(312, 15)
        Me.lblHostAircraft.Name = "lblHostAircraft"
        Me.lblHostAircraft.Size = New System.Drawing.Size(97, 13)
        Me.lblHostAircraft.TabIndex = 74
        Me.lblHostAircraft.Text = "Host Aircraft Model"
        '
        'domainHostAircraft
        '
        Me.domainHostAircraft.BackColor = System.Drawing.SystemColors.Window
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_109Z)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_Nate)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_P11)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_Yak)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_Rufe)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_Radar)
        Me.domainHostAircraft.Items.Add(HOST_AIRCRAFT_VERBOSE_Radar_Late)
        Me.domainHostAircraft.Location = New System.Drawing.Point(415, 11)
        Me.domainHostAircraft.Name = "domainHostAircraft"
        Me.domainHostAircraft.Size = New System.Drawing.Size(148, 20)
        Me.domainHostAircraft.TabIndex = 73
        Me.domainHostAircraft.Text = "select ..."
        Me.domainHostAircraft.Wrap = True
        '
        'chkHostSeat
        '
        Me.chkHostSeat.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkHostSeat.Checked = True
        Me.chkHostSeat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHostSeat.ForeColor = System.Drawing.SystemColors.Info
        Me.chkHostSeat.Location = New System.Drawing.Point(21, 14)
        Me.chkHostSeat.Name = "chkHostSeat"
        Me.chkHostSeat.Size = New System.Drawing.Size(192, 17)
        Me.chkHostSeat.TabIndex = 71
        Me.chkHostSeat.Text = "Create Host Seat (recommended)"
        Me.chkHostSeat.UseVisualStyleBackColor = False
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.chkLandingPenalties)
        Me.GroupBox23.Controls.Add(Me.chkAlliedRadioSilence)
        Me.GroupBox23.Controls.Add(Me.chkAxisRadioSilence)
        Me.GroupBox23.Controls.Add(Me.chkBestPerfCeiling)
        Me.GroupBox23.Controls.Add(Me.chkNoOffmapAxis)
        Me.GroupBox23.Controls.Add(Me.chkNoOffmapAllied)
        Me.GroupBox23.Controls.Add(Me.chkTOUnderFire)
        Me.GroupBox23.Controls.Add(Me.Label37)
        Me.GroupBox23.Controls.Add(Me.chkEnforceLandings)
        Me.GroupBox23.Controls.Add(Me.chkGliderAirStarts)
        Me.GroupBox23.Controls.Add(Me.chkTempAirbaseAirStart)
        Me.GroupBox23.Controls.Add(Me.chkEscortAirStart)
        Me.GroupBox23.Controls.Add(Me.chkFixedLoadouts)
        Me.GroupBox23.Controls.Add(Me.chkPilotInterrogations)
        Me.GroupBox23.Controls.Add(Me.chkDelayedFlights)
        Me.GroupBox23.Location = New System.Drawing.Point(9, 31)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(576, 139)
        Me.GroupBox23.TabIndex = 93
        Me.GroupBox23.TabStop = False
        '
        'chkLandingPenalties
        '
        Me.chkLandingPenalties.Location = New System.Drawing.Point(277, 114)
        Me.chkLandingPenalties.Name = "chkLandingPenalties"
        Me.chkLandingPenalties.Size = New System.Drawing.Size(279, 24)
        Me.chkLandingPenalties.TabIndex = 124
        Me.chkLandingPenalties.Text = "Apply Penalties for Failing to Land at Destination"
        Me.chkLandingPenalties.UseVisualStyleBackColor = True
        '
        'chkAlliedRadioSilence
        '
        Me.chkAlliedRadioSilence.Location = New System.Drawing.Point(23, 12)
        Me.chkAlliedRadioSilence.Name = "chkAlliedRadioSilence"
        Me.chkAlliedRadioSilence.Size = New System.Drawing.Size(182, 22)
        Me.chkAlliedRadioSilence.TabIndex = 74
        Me.chkAlliedRadioSilence.Text = "Enforce Allied Radio Silence"
        '
        'chkAxisRadioSilence
        '
        Me.chkAxisRadioSilence.Location = New System.Drawing.Point(23, 29)
        Me.chkAxisRadioSilence.Name = "chkAxisRadioSilence"
        Me.chkAxisRadioSilence.Size = New System.Drawing.Size(154, 22)
        Me.chkAxisRadioSilence.TabIndex = 94
        Me.chkAxisRadioSilence.Text = "Enforce Axis Radio Silence"
        Me.chkAxisRadioSilence.UseVisualStyleBackColor = True
        '
        'chkBestPerfCeiling
        '
        Me.chkBestPerfCeiling.Location = New System.Drawing.Point(277, 97)
        Me.chkBestPerfCeiling.Name = "chkBestPerfCeiling"
        Me.chkBestPerfCeiling.Size = New System.Drawing.Size(280, 22)
        Me.chkBestPerfCeiling.TabIndex = 122
        Me.chkBestPerfCeiling.Text = "Use Best Speed Altitude as Ceiling"
        Me.chkBestPerfCeiling.UseVisualStyleBackColor = True
        '
        'chkNoOffmapAxis
        '
        Me.chkNoOffmapAxis.Location = New System.Drawing.Point(23, 97)
        Me.chkNoOffmapAxis.Name = "chkNoOffmapAxis"
        Me.chkNoOffmapAxis.Size = New System.Drawing.Size(203, 22)
        Me.chkNoOffmapAxis.TabIndex = 121
        Me.chkNoOffmapAxis.Text = "Disable Axis Offmap/Withdraw Flights"
        Me.chkNoOffmapAxis.UseVisualStyleBackColor = True
        '
        'chkNoOffmapAllied
        '
        Me.chkNoOffmapAllied.Location = New System.Drawing.Point(23, 80)
        Me.chkNoOffmapAllied.Name = "chkNoOffmapAllied"
        Me.chkNoOffmapAllied.Size = New System.Drawing.Size(248, 22)
        Me.chkNoOffmapAllied.TabIndex = 120
        Me.chkNoOffmapAllied.Text = "Disable Allied Offmap/Withdraw Flights"
        Me.chkNoOffmapAllied.UseVisualStyleBackColor = True
        '
        'chkTOUnderFire
        '
        Me.chkTOUnderFire.Checked = True
        Me.chkTOUnderFire.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTOUnderFire.Location = New System.Drawing.Point(277, 80)
        Me.chkTOUnderFire.Name = "chkTOUnderFire"
        Me.chkTOUnderFire.Size = New System.Drawing.Size(280, 22)
        Me.chkTOUnderFire.TabIndex = 119
        Me.chkTOUnderFire.Text = "Allow Take-Offs Under Enemy Fire"
        '
        'Label37
        '
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(13, -7)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(99, 23)
        Me.Label37.TabIndex = 83
        Me.Label37.Text = "Flight Options"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkEnforceLandings
        '
        Me.chkEnforceLandings.Location = New System.Drawing.Point(23, 63)
        Me.chkEnforceLandings.Name = "chkEnforceLandings"
        Me.chkEnforceLandings.Size = New System.Drawing.Size(237, 22)
        Me.chkEnforceLandings.TabIndex = 91
        Me.chkEnforceLandings.Text = "Enforce Pilot Landings (no landing = KIA)"
        '
        'chkGliderAirStarts
        '
        Me.chkGliderAirStarts.Checked = True
        Me.chkGliderAirStarts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGliderAirStarts.Location = New System.Drawing.Point(277, 63)
        Me.chkGliderAirStarts.Name = "chkGliderAirStarts"
        Me.chkGliderAirStarts.Size = New System.Drawing.Size(240, 22)
        Me.chkGliderAirStarts.TabIndex = 88
        Me.chkGliderAirStarts.Text = "Enforce Air Starts for Glider Flights"
        '
        'chkTempAirbaseAirStart
        '
        Me.chkTempAirbaseAirStart.Location = New System.Drawing.Point(277, 46)
        Me.chkTempAirbaseAirStart.Name = "chkTempAirbaseAirStart"
        Me.chkTempAirbaseAirStart.Size = New System.Drawing.Size(240, 22)
        Me.chkTempAirbaseAirStart.TabIndex = 87
        Me.chkTempAirbaseAirStart.Text = "Enforce Air Starts at Temporary Airbases"
        '
        'chkEscortAirStart
        '
        Me.chkEscortAirStart.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkEscortAirStart.ForeColor = System.Drawing.SystemColors.Info
        Me.chkEscortAirStart.Location = New System.Drawing.Point(277, 29)
        Me.chkEscortAirStart.Name = "chkEscortAirStart"
        Me.chkEscortAirStart.Size = New System.Drawing.Size(180, 22)
        Me.chkEscortAirStart.TabIndex = 72
        Me.chkEscortAirStart.Text = "Enforce Air Starts for Escorts"
        Me.chkEscortAirStart.UseVisualStyleBackColor = False
        '
        'chkFixedLoadouts
        '
        Me.chkFixedLoadouts.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkFixedLoadouts.Location = New System.Drawing.Point(23, 46)
        Me.chkFixedLoadouts.Name = "chkFixedLoadouts"
        Me.chkFixedLoadouts.Size = New System.Drawing.Size(200, 22)
        Me.chkFixedLoadouts.TabIndex = 73
        Me.chkFixedLoadouts.Text = "Enforce Aircraft Loadouts"
        Me.chkFixedLoadouts.UseVisualStyleBackColor = False
        '
        'chkPilotInterrogations
        '
        Me.chkPilotInterrogations.Location = New System.Drawing.Point(277, 12)
        Me.chkPilotInterrogations.Name = "chkPilotInterrogations"
        Me.chkPilotInterrogations.Size = New System.Drawing.Size(151, 22)
        Me.chkPilotInterrogations.TabIndex = 92
        Me.chkPilotInterrogations.Text = "Interrogate Captured Pilots"
        Me.chkPilotInterrogations.UseVisualStyleBackColor = True
        '
        'chkDelayedFlights
        '
        Me.chkDelayedFlights.Location = New System.Drawing.Point(23, 114)
        Me.chkDelayedFlights.Name = "chkDelayedFlights"
        Me.chkDelayedFlights.Size = New System.Drawing.Size(226, 22)
        Me.chkDelayedFlights.TabIndex = 123
        Me.chkDelayedFlights.Text = "Enable Delayed Flights"
        Me.chkDelayedFlights.UseVisualStyleBackColor = True
        '
        'TerritorialControl
        '
        Me.TerritorialControl.Controls.Add(Me.GroupBox20)
        Me.TerritorialControl.Controls.Add(Me.Panel3)
        Me.TerritorialControl.Location = New System.Drawing.Point(4, 40)
        Me.TerritorialControl.Name = LIB_TAB_TERRITORIALCONTROL
        Me.TerritorialControl.Size = New System.Drawing.Size(593, 357)
        Me.TerritorialControl.TabIndex = 10
        Me.TerritorialControl.Text = "Territorial Control"
        Me.TerritorialControl.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.GroupBox20.Controls.Add(Me.chkLockDissolve)
        Me.GroupBox20.Controls.Add(Me.chkForwardSupply)
        Me.GroupBox20.Controls.Add(Me.chkCreateSupplyPoints)
        Me.GroupBox20.Controls.Add(Me.lblEnemyProximity)
        Me.GroupBox20.Controls.Add(Me.scrollEnemyProximity)
        Me.GroupBox20.Controls.Add(Me.Label21)
        Me.GroupBox20.Controls.Add(Me.lblFrontLines)
        Me.GroupBox20.Controls.Add(Me.scrollFrontLines)
        Me.GroupBox20.Controls.Add(Me.numControlRegInfantry)
        Me.GroupBox20.Controls.Add(Me.numControlArtillery)
        Me.GroupBox20.Controls.Add(Me.Label9)
        Me.GroupBox20.Controls.Add(Me.Label6)
        Me.GroupBox20.Controls.Add(Me.numControlArmour)
        Me.GroupBox20.Controls.Add(Me.numControlVehicles)
        Me.GroupBox20.Controls.Add(Me.numControlMechInfantry)
        Me.GroupBox20.Controls.Add(Me.numControlPlatoons)
        Me.GroupBox20.Controls.Add(Me.labelControlRadius)
        Me.GroupBox20.Controls.Add(Me.scrollControlRadius)
        Me.GroupBox20.Location = New System.Drawing.Point(6, 55)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(581, 258)
        Me.GroupBox20.TabIndex = 114
        Me.GroupBox20.TabStop = False
        '
        'chkLockDissolve
        '
        Me.chkLockDissolve.Location = New System.Drawing.Point(300, 198)
        Me.chkLockDissolve.Name = "chkLockDissolve"
        Me.chkLockDissolve.Size = New System.Drawing.Size(242, 24)
        Me.chkLockDissolve.TabIndex = 115
        Me.chkLockDissolve.Text = "Lock Dissolve Function for Commanders"
        Me.chkLockDissolve.UseVisualStyleBackColor = True
        '
        'chkForwardSupply
        '
        Me.chkForwardSupply.Location = New System.Drawing.Point(34, 217)
        Me.chkForwardSupply.Name = "chkForwardSupply"
        Me.chkForwardSupply.Size = New System.Drawing.Size(260, 24)
        Me.chkForwardSupply.TabIndex = 114
        Me.chkForwardSupply.Text = "Enable Supply at Created  Forward Supply Points"
        Me.chkForwardSupply.UseVisualStyleBackColor = True
        '
        'chkCreateSupplyPoints
        '
        Me.chkCreateSupplyPoints.Location = New System.Drawing.Point(34, 198)
        Me.chkCreateSupplyPoints.Name = "chkCreateSupplyPoints"
        Me.chkCreateSupplyPoints.Size = New System.Drawing.Size(258, 24)
        Me.chkCreateSupplyPoints.TabIndex = 113
        Me.chkCreateSupplyPoints.Text = "Enable Forward Supply Point Creation"
        Me.chkCreateSupplyPoints.UseVisualStyleBackColor = True
        '
        'lblEnemyProximity
        '
        Me.lblEnemyProximity.Location = New System.Drawing.Point(47, 125)
        Me.lblEnemyProximity.Name = "lblEnemyProximity"
        Me.lblEnemyProximity.Size = New System.Drawing.Size(275, 23)
        Me.lblEnemyProximity.TabIndex = 112
        Me.lblEnemyProximity.Text = "Minimum Enemy Proximity for Relocation (500 m)"
        Me.lblEnemyProximity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollEnemyProximity
        '
        Me.scrollEnemyProximity.Location = New System.Drawing.Point(334, 129)
        Me.scrollEnemyProximity.Maximum = 10109
        Me.scrollEnemyProximity.Name = "scrollEnemyProximity"
        Me.scrollEnemyProximity.Size = New System.Drawing.Size(152, 17)
        Me.scrollEnemyProximity.TabIndex = 111
        Me.scrollEnemyProximity.Value = 5
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(14, -2)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(176, 15)
        Me.Label21.TabIndex = 107
        Me.Label21.Text = "Territorial Control Settings"
        '
        'lblFrontLines
        '
        Me.lblFrontLines.Location = New System.Drawing.Point(17, 160)
        Me.lblFrontLines.Name = "lblFrontLines"
        Me.lblFrontLines.Size = New System.Drawing.Size(305, 23)
        Me.lblFrontLines.TabIndex = 110
        Me.lblFrontLines.Text = "Front Lines: Strategic locations and military units"
        Me.lblFrontLines.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollFrontLines
        '
        Me.scrollFrontLines.LargeChange = 1
        Me.scrollFrontLines.Location = New System.Drawing.Point(334, 164)
        Me.scrollFrontLines.Maximum = 2
        Me.scrollFrontLines.Name = "scrollFrontLines"
        Me.scrollFrontLines.Size = New System.Drawing.Size(152, 17)
        Me.scrollFrontLines.TabIndex = 109
        Me.scrollFrontLines.Value = 2
        '
        'numControlRegInfantry
        '
        Me.numControlRegInfantry.Location = New System.Drawing.Point(300, 51)
        Me.numControlRegInfantry.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numControlRegInfantry.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlRegInfantry.Name = "numControlRegInfantry"
        Me.numControlRegInfantry.Size = New System.Drawing.Size(39, 20)
        Me.numControlRegInfantry.TabIndex = 108
        Me.numControlRegInfantry.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlRegInfantry.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'numControlArtillery
        '
        Me.numControlArtillery.Location = New System.Drawing.Point(503, 51)
        Me.numControlArtillery.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numControlArtillery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlArtillery.Name = "numControlArtillery"
        Me.numControlArtillery.Size = New System.Drawing.Size(39, 20)
        Me.numControlArtillery.TabIndex = 106
        Me.numControlArtillery.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlArtillery.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(134, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(441, 23)
        Me.Label9.TabIndex = 105
        Me.Label9.Text = "(Platoons   or   Trucks/Cars   or   Reg Inf   or   Mech Inf   or   Tanks   or   Fla" & _
            "k/Arty Guns)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(14, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(116, 48)
        Me.Label6.TabIndex = 104
        Me.Label6.Text = "Minimum Controlling Force Requirements"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numControlArmour
        '
        Me.numControlArmour.Location = New System.Drawing.Point(430, 51)
        Me.numControlArmour.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numControlArmour.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlArmour.Name = "numControlArmour"
        Me.numControlArmour.Size = New System.Drawing.Size(39, 20)
        Me.numControlArmour.TabIndex = 103
        Me.numControlArmour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlArmour.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'numControlVehicles
        '
        Me.numControlVehicles.BackColor = System.Drawing.SystemColors.Window
        Me.numControlVehicles.Location = New System.Drawing.Point(226, 51)
        Me.numControlVehicles.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numControlVehicles.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlVehicles.Name = "numControlVehicles"
        Me.numControlVehicles.Size = New System.Drawing.Size(39, 20)
        Me.numControlVehicles.TabIndex = 102
        Me.numControlVehicles.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlVehicles.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'numControlMechInfantry
        '
        Me.numControlMechInfantry.Location = New System.Drawing.Point(368, 51)
        Me.numControlMechInfantry.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numControlMechInfantry.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlMechInfantry.Name = "numControlMechInfantry"
        Me.numControlMechInfantry.Size = New System.Drawing.Size(39, 20)
        Me.numControlMechInfantry.TabIndex = 101
        Me.numControlMechInfantry.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlMechInfantry.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'numControlPlatoons
        '
        Me.numControlPlatoons.Location = New System.Drawing.Point(147, 51)
        Me.numControlPlatoons.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numControlPlatoons.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numControlPlatoons.Name = "numControlPlatoons"
        Me.numControlPlatoons.Size = New System.Drawing.Size(39, 20)
        Me.numControlPlatoons.TabIndex = 100
        Me.numControlPlatoons.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numControlPlatoons.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'labelControlRadius
        '
        Me.labelControlRadius.Location = New System.Drawing.Point(13, 91)
        Me.labelControlRadius.Name = "labelControlRadius"
        Me.labelControlRadius.Size = New System.Drawing.Size(309, 23)
        Me.labelControlRadius.TabIndex = 98
        Me.labelControlRadius.Text = "Airbase/Bridge/Control Point Radius (3.0 km)"
        Me.labelControlRadius.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scrollControlRadius
        '
        Me.scrollControlRadius.Location = New System.Drawing.Point(334, 94)
        Me.scrollControlRadius.Maximum = 209
        Me.scrollControlRadius.Name = "scrollControlRadius"
        Me.scrollControlRadius.Size = New System.Drawing.Size(152, 17)
        Me.scrollControlRadius.TabIndex = 97
        Me.scrollControlRadius.Value = 30
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel3.Controls.Add(Me.Label23)
        Me.Panel3.Location = New System.Drawing.Point(0, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(596, 361)
        Me.Panel3.TabIndex = 115
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.Info
        Me.Label23.Location = New System.Drawing.Point(71, 7)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(457, 40)
        Me.Label23.TabIndex = 114
        Me.Label23.Text = "These territorial control settings can be changed for each new mission - they hav" & _
            "e no persistent effects on campaign progress."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroundMovement
        '
        Me.GroundMovement.Controls.Add(Me.Panel2)
        Me.GroundMovement.Location = New System.Drawing.Point(4, 40)
        Me.GroundMovement.Name = LIB_TAB_GROUNDMOVEMENT
        Me.GroundMovement.Size = New System.Drawing.Size(593, 357)
        Me.GroundMovement.TabIndex = 9
        Me.GroundMovement.Text = "Movement"
        Me.GroundMovement.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel2.Controls.Add(Me.Label25)
        Me.Panel2.Controls.Add(Me.GroupBox22)
        Me.Panel2.Location = New System.Drawing.Point(0, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(593, 357)
        Me.Panel2.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.Info
        Me.Label25.Location = New System.Drawing.Point(22, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(557, 26)
        Me.Label25.TabIndex = 77
        Me.Label25.Text = "These movement settings can be changed for each new mission - they have no persis" & _
            "tent effects on campaign progress"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Label44)
        Me.GroupBox22.Controls.Add(Me.comboCGMOtherAxis)
        Me.GroupBox22.Controls.Add(Me.comboCGMInfantryAxis)
        Me.GroupBox22.Controls.Add(Me.comboCGMColumnAxis)
        Me.GroupBox22.Controls.Add(Me.comboCGMArmourAxis)
        Me.GroupBox22.Controls.Add(Me.Label43)
        Me.GroupBox22.Controls.Add(Me.comboCGMOtherAllied)
        Me.GroupBox22.Controls.Add(Me.comboCGMColumnAllied)
        Me.GroupBox22.Controls.Add(Me.comboCGMInfantryAllied)
        Me.GroupBox22.Controls.Add(Me.comboCGMArmourAllied)
        Me.GroupBox22.Controls.Add(Me.txtDurationAirAxis)
        Me.GroupBox22.Controls.Add(Me.txtDurationGroundAxis)
        Me.GroupBox22.Controls.Add(Me.scrollAirDurationAxis)
        Me.GroupBox22.Controls.Add(Me.scrollGroundDurationAxis)
        Me.GroupBox22.Controls.Add(Me.txtDurationAirAllied)
        Me.GroupBox22.Controls.Add(Me.txtDurationGroundAllied)
        Me.GroupBox22.Controls.Add(Me.scrollAirDurationAllied)
        Me.GroupBox22.Controls.Add(Me.scrollGroundDurationAllied)
        Me.GroupBox22.Controls.Add(Me.scrollCGMMaxWPAxis)
        Me.GroupBox22.Controls.Add(Me.Label40)
        Me.GroupBox22.Controls.Add(Me.Label39)
        Me.GroupBox22.Controls.Add(Me.lblCGMMaxWPAxis)
        Me.GroupBox22.Controls.Add(Me.Label24)
        Me.GroupBox22.Controls.Add(Me.lblCGMMaxWPAllied)
        Me.GroupBox22.Controls.Add(Me.scrollCGMMaxWPAllied)
        Me.GroupBox22.Location = New System.Drawing.Point(5, 37)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(585, 310)
        Me.GroupBox22.TabIndex = 0
        Me.GroupBox22.TabStop = False
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(10, 184)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(369, 23)
        Me.Label44.TabIndex = 32
        Me.Label44.Text = "Choose a ground movement mode for the following Axis unit classes:"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'comboCGMOtherAxis
        '
        Me.comboCGMOtherAxis.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMOtherAxis.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMOtherAxis.FormattingEnabled = True
        Me.comboCGMOtherAxis.Items.AddRange(New Object() {"All Others: Simple", "All Others: Relaxed", "All Others: Normal", "All Others: Strict"})
        Me.comboCGMOtherAxis.Location = New System.Drawing.Point(463, 210)
        Me.comboCGMOtherAxis.Name = "comboCGMOtherAxis"
        Me.comboCGMOtherAxis.Size = New System.Drawing.Size(115, 21)
        Me.comboCGMOtherAxis.TabIndex = 31
        Me.comboCGMOtherAxis.Text = "Others CGM Mode"
        '
        'comboCGMInfantryAxis
        '
        Me.comboCGMInfantryAxis.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMInfantryAxis.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMInfantryAxis.FormattingEnabled = True
        Me.comboCGMInfantryAxis.Items.AddRange(New Object() {"Infantry (VRI): Simple", "Infantry (VRI): Relaxed", "Infantry (VRI): Normal", "Infantry (VRI): Strict"})
        Me.comboCGMInfantryAxis.Location = New System.Drawing.Point(305, 210)
        Me.comboCGMInfantryAxis.Name = "comboCGMInfantryAxis"
        Me.comboCGMInfantryAxis.Size = New System.Drawing.Size(152, 21)
        Me.comboCGMInfantryAxis.TabIndex = 30
        Me.comboCGMInfantryAxis.Text = "Infantry CGM Mode"
        '
        'comboCGMColumnAxis
        '
        Me.comboCGMColumnAxis.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMColumnAxis.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMColumnAxis.FormattingEnabled = True
        Me.comboCGMColumnAxis.Items.AddRange(New Object() {"Column Units: Simple", "Column Units: Relaxed", "Column Units: Normal", "Column Units: Strict"})
        Me.comboCGMColumnAxis.Location = New System.Drawing.Point(167, 210)
        Me.comboCGMColumnAxis.Name = "comboCGMColumnAxis"
        Me.comboCGMColumnAxis.Size = New System.Drawing.Size(132, 21)
        Me.comboCGMColumnAxis.TabIndex = 29
        Me.comboCGMColumnAxis.Text = "Columns CGM Mode"
        '
        'comboCGMArmourAxis
        '
        Me.comboCGMArmourAxis.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMArmourAxis.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMArmourAxis.FormattingEnabled = True
        Me.comboCGMArmourAxis.Items.AddRange(New Object() {"Tracked (T*/VMI): Simple", "Tracked (T*/VMI): Relaxed", "Tracked (T*/VMI): Normal", "Tracked (T*/VMI): Strict"})
        Me.comboCGMArmourAxis.Location = New System.Drawing.Point(11, 210)
        Me.comboCGMArmourAxis.Name = "comboCGMArmourAxis"
        Me.comboCGMArmourAxis.Size = New System.Drawing.Size(152, 21)
        Me.comboCGMArmourAxis.TabIndex = 28
        Me.comboCGMArmourAxis.Text = "Track/VMI CGM Mode"
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(10, 36)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(369, 23)
        Me.Label43.TabIndex = 27
        Me.Label43.Text = "Choose a ground movement mode for the following Allied unit classes:"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'comboCGMOtherAllied
        '
        Me.comboCGMOtherAllied.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMOtherAllied.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMOtherAllied.FormattingEnabled = True
        Me.comboCGMOtherAllied.Items.AddRange(New Object() {"All Others: Simple", "All Others: Relaxed", "All Others: Normal", "All Others: Strict"})
        Me.comboCGMOtherAllied.Location = New System.Drawing.Point(463, 62)
        Me.comboCGMOtherAllied.Name = "comboCGMOtherAllied"
        Me.comboCGMOtherAllied.Size = New System.Drawing.Size(115, 21)
        Me.comboCGMOtherAllied.TabIndex = 26
        Me.comboCGMOtherAllied.Text = "Others CGM Mode"
        '
        'comboCGMColumnAllied
        '
        Me.comboCGMColumnAllied.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMColumnAllied.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMColumnAllied.FormattingEnabled = True
        Me.comboCGMColumnAllied.Items.AddRange(New Object() {"Column Units: Simple", "Column Units: Relaxed", "Column Units: Normal", "Column Units: Strict"})
        Me.comboCGMColumnAllied.Location = New System.Drawing.Point(167, 62)
        Me.comboCGMColumnAllied.Name = "comboCGMColumnAllied"
        Me.comboCGMColumnAllied.Size = New System.Drawing.Size(132, 21)
        Me.comboCGMColumnAllied.TabIndex = 25
        Me.comboCGMColumnAllied.Text = "Columns CGM Mode"
        '
        'comboCGMInfantryAllied
        '
        Me.comboCGMInfantryAllied.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMInfantryAllied.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMInfantryAllied.FormattingEnabled = True
        Me.comboCGMInfantryAllied.Items.AddRange(New Object() {"Infantry (VRI): Simple", "Infantry (VRI): Relaxed", "Infantry (VRI): Normal", "Infantry (VRI): Strict"})
        Me.comboCGMInfantryAllied.Location = New System.Drawing.Point(305, 62)
        Me.comboCGMInfantryAllied.Name = "comboCGMInfantryAllied"
        Me.comboCGMInfantryAllied.Size = New System.Drawing.Size(152, 21)
        Me.comboCGMInfantryAllied.TabIndex = 24
        Me.comboCGMInfantryAllied.Text = "Infantry CGM Mode"
        '
        'comboCGMArmourAllied
        '
        Me.comboCGMArmourAllied.BackColor = System.Drawing.SystemColors.ControlLight
        Me.comboCGMArmourAllied.ForeColor = System.Drawing.SystemColors.InfoText
        Me.comboCGMArmourAllied.FormattingEnabled = True
        Me.comboCGMArmourAllied.Items.AddRange(New Object() {"Tracked (T*/VMI): Simple", "Tracked (T*/VMI): Relaxed", "Tracked (T*/VMI): Normal", "Tracked (T*/VMI): Strict"})
        Me.comboCGMArmourAllied.Location = New System.Drawing.Point(9, 62)
        Me.comboCGMArmourAllied.Name = "comboCGMArmourAllied"
        Me.comboCGMArmourAllied.Size = New System.Drawing.Size(152, 21)
        Me.comboCGMArmourAllied.TabIndex = 23
        Me.comboCGMArmourAllied.Text = "Track/VMI CGM Mode"
        '
        'txtDurationAirAxis
        '
        Me.txtDurationAirAxis.Location = New System.Drawing.Point(154, 279)
        Me.txtDurationAirAxis.Name = "txtDurationAirAxis"
        Me.txtDurationAirAxis.Size = New System.Drawing.Size(368, 23)
        Me.txtDurationAirAxis.TabIndex = 18
        Me.txtDurationAirAxis.Text = "Maximum Planned Duration of Axis Air Missions = 0 minutes"
        Me.txtDurationAirAxis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDurationGroundAxis
        '
        Me.txtDurationGroundAxis.Location = New System.Drawing.Point(154, 256)
        Me.txtDurationGroundAxis.Name = "txtDurationGroundAxis"
        Me.txtDurationGroundAxis.Size = New System.Drawing.Size(368, 23)
        Me.txtDurationGroundAxis.TabIndex = 17
        Me.txtDurationGroundAxis.Text = "Maximum Planned Duration of Axis Ground/Sea Missions = 0 minutes"
        Me.txtDurationGroundAxis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAirDurationAxis
        '
        Me.scrollAirDurationAxis.Location = New System.Drawing.Point(11, 283)
        Me.scrollAirDurationAxis.Maximum = 1500
        Me.scrollAirDurationAxis.Name = "scrollAirDurationAxis"
        Me.scrollAirDurationAxis.Size = New System.Drawing.Size(134, 17)
        Me.scrollAirDurationAxis.TabIndex = 16
        Me.scrollAirDurationAxis.Value = 60
        '
        'scrollGroundDurationAxis
        '
        Me.scrollGroundDurationAxis.Location = New System.Drawing.Point(11, 260)
        Me.scrollGroundDurationAxis.Maximum = 1500
        Me.scrollGroundDurationAxis.Name = "scrollGroundDurationAxis"
        Me.scrollGroundDurationAxis.Size = New System.Drawing.Size(134, 17)
        Me.scrollGroundDurationAxis.TabIndex = 15
        Me.scrollGroundDurationAxis.Value = 60
        '
        'txtDurationAirAllied
        '
        Me.txtDurationAirAllied.Location = New System.Drawing.Point(154, 132)
        Me.txtDurationAirAllied.Name = "txtDurationAirAllied"
        Me.txtDurationAirAllied.Size = New System.Drawing.Size(371, 23)
        Me.txtDurationAirAllied.TabIndex = 14
        Me.txtDurationAirAllied.Text = "Maximum Planned Duration of Allied Air Missions = 0 minutes"
        Me.txtDurationAirAllied.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDurationGroundAllied
        '
        Me.txtDurationGroundAllied.Location = New System.Drawing.Point(154, 109)
        Me.txtDurationGroundAllied.Name = "txtDurationGroundAllied"
        Me.txtDurationGroundAllied.Size = New System.Drawing.Size(371, 23)
        Me.txtDurationGroundAllied.TabIndex = 13
        Me.txtDurationGroundAllied.Text = "Maximum Planned Duration of Allied Ground/Sea Missions = 0 minutes"
        Me.txtDurationGroundAllied.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollAirDurationAllied
        '
        Me.scrollAirDurationAllied.Location = New System.Drawing.Point(11, 136)
        Me.scrollAirDurationAllied.Maximum = 1500
        Me.scrollAirDurationAllied.Name = "scrollAirDurationAllied"
        Me.scrollAirDurationAllied.Size = New System.Drawing.Size(134, 17)
        Me.scrollAirDurationAllied.TabIndex = 12
        Me.scrollAirDurationAllied.Value = 60
        '
        'scrollGroundDurationAllied
        '
        Me.scrollGroundDurationAllied.Location = New System.Drawing.Point(11, 113)
        Me.scrollGroundDurationAllied.Maximum = 1500
        Me.scrollGroundDurationAllied.Name = "scrollGroundDurationAllied"
        Me.scrollGroundDurationAllied.Size = New System.Drawing.Size(134, 17)
        Me.scrollGroundDurationAllied.TabIndex = 11
        Me.scrollGroundDurationAllied.Value = 60
        '
        'scrollCGMMaxWPAxis
        '
        Me.scrollCGMMaxWPAxis.Location = New System.Drawing.Point(11, 237)
        Me.scrollCGMMaxWPAxis.Maximum = 110
        Me.scrollCGMMaxWPAxis.Minimum = 10
        Me.scrollCGMMaxWPAxis.Name = "scrollCGMMaxWPAxis"
        Me.scrollCGMMaxWPAxis.Size = New System.Drawing.Size(134, 17)
        Me.scrollCGMMaxWPAxis.TabIndex = 5
        Me.scrollCGMMaxWPAxis.Value = 30
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(10, 16)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(246, 23)
        Me.Label40.TabIndex = 10
        Me.Label40.Text = "Allied Movement Settings"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(8, 164)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(246, 23)
        Me.Label39.TabIndex = 9
        Me.Label39.Text = "Axis Movement Settings"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCGMMaxWPAxis
        '
        Me.lblCGMMaxWPAxis.Location = New System.Drawing.Point(154, 233)
        Me.lblCGMMaxWPAxis.Name = "lblCGMMaxWPAxis"
        Me.lblCGMMaxWPAxis.Size = New System.Drawing.Size(371, 24)
        Me.lblCGMMaxWPAxis.TabIndex = 6
        Me.lblCGMMaxWPAxis.Text = "Maximum Number of FMB Waypoints per Axis Platoon"
        Me.lblCGMMaxWPAxis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(10, -2)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(173, 15)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Movement Model Settings"
        '
        'lblCGMMaxWPAllied
        '
        Me.lblCGMMaxWPAllied.Location = New System.Drawing.Point(154, 86)
        Me.lblCGMMaxWPAllied.Name = "lblCGMMaxWPAllied"
        Me.lblCGMMaxWPAllied.Size = New System.Drawing.Size(374, 24)
        Me.lblCGMMaxWPAllied.TabIndex = 3
        Me.lblCGMMaxWPAllied.Text = "Maximum Number of FMB Waypoints per Allied Platoon"
        Me.lblCGMMaxWPAllied.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrollCGMMaxWPAllied
        '
        Me.scrollCGMMaxWPAllied.Location = New System.Drawing.Point(11, 90)
        Me.scrollCGMMaxWPAllied.Maximum = 110
        Me.scrollCGMMaxWPAllied.Minimum = 10
        Me.scrollCGMMaxWPAllied.Name = "scrollCGMMaxWPAllied"
        Me.scrollCGMMaxWPAllied.Size = New System.Drawing.Size(134, 17)
        Me.scrollCGMMaxWPAllied.TabIndex = 2
        Me.scrollCGMMaxWPAllied.Value = 30
        '
        'Database
        '
        Me.Database.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Database.Controls.Add(Me.GroupBox10)
        Me.Database.Controls.Add(Me.GroupBox9)
        Me.Database.Controls.Add(Me.GroupBox17)
        Me.Database.Controls.Add(Me.PanelDatabase)
        Me.Database.Location = New System.Drawing.Point(4, 40)
        Me.Database.Name = LIB_TAB_DATABASE
        Me.Database.Padding = New System.Windows.Forms.Padding(3)
        Me.Database.Size = New System.Drawing.Size(593, 357)
        Me.Database.TabIndex = 0
        Me.Database.Text = "Database Settings"
        Me.Database.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.labelConnectionResult)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 297)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(575, 51)
        Me.GroupBox10.TabIndex = 48
        Me.GroupBox10.TabStop = False
        '
        'labelConnectionResult
        '
        Me.labelConnectionResult.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.labelConnectionResult.Location = New System.Drawing.Point(6, 9)
        Me.labelConnectionResult.Name = "labelConnectionResult"
        Me.labelConnectionResult.Size = New System.Drawing.Size(560, 39)
        Me.labelConnectionResult.TabIndex = 44
        Me.labelConnectionResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.radioMSAccess)
        Me.GroupBox9.Controls.Add(Me.radioMySQL)
        Me.GroupBox9.Controls.Add(Me.Label3)
        Me.GroupBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.GroupBox9.Location = New System.Drawing.Point(9, 6)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(573, 55)
        Me.GroupBox9.TabIndex = 47
        Me.GroupBox9.TabStop = False
        '
        'radioMSAccess
        '
        Me.radioMSAccess.ForeColor = System.Drawing.SystemColors.Info
        Me.radioMSAccess.Location = New System.Drawing.Point(278, 23)
        Me.radioMSAccess.Name = "radioMSAccess"
        Me.radioMSAccess.Size = New System.Drawing.Size(104, 24)
        Me.radioMSAccess.TabIndex = 42
        Me.radioMSAccess.Text = "Use MS Access"
        '
        'radioMySQL
        '
        Me.radioMySQL.ForeColor = System.Drawing.SystemColors.Info
        Me.radioMySQL.Location = New System.Drawing.Point(168, 24)
        Me.radioMySQL.Name = "radioMySQL"
        Me.radioMySQL.Size = New System.Drawing.Size(88, 24)
        Me.radioMySQL.TabIndex = 41
        Me.radioMySQL.Text = "Use MySQL"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Info
        Me.Label3.Location = New System.Drawing.Point(131, -6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(280, 23)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Select the SE database format you want to use"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.cmdDatabaseConnection)
        Me.GroupBox17.Controls.Add(Me.panelMySQL)
        Me.GroupBox17.Controls.Add(Me.panelMSAccess)
        Me.GroupBox17.Location = New System.Drawing.Point(9, 64)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(573, 233)
        Me.GroupBox17.TabIndex = 49
        Me.GroupBox17.TabStop = False
        '
        'cmdDatabaseConnection
        '
        Me.cmdDatabaseConnection.BackgroundImage = CType(resources.GetObject("cmdDatabaseConnection.BackgroundImage"), System.Drawing.Image)
        Me.cmdDatabaseConnection.Location = New System.Drawing.Point(204, 200)
        Me.cmdDatabaseConnection.Name = "cmdDatabaseConnection"
        Me.cmdDatabaseConnection.Size = New System.Drawing.Size(160, 23)
        Me.cmdDatabaseConnection.TabIndex = 40
        Me.cmdDatabaseConnection.Text = "Make Database Connection"
        '
        'panelMySQL
        '
        Me.panelMySQL.Controls.Add(Me.chkUseExtendedInserts)
        Me.panelMySQL.Controls.Add(Me.chkUseMySQLTransactions)
        Me.panelMySQL.Controls.Add(Me.chkUseCompression)
        Me.panelMySQL.Controls.Add(Me.cmdResetMySQL)
        Me.panelMySQL.Controls.Add(Me.lblMySQL4)
        Me.panelMySQL.Controls.Add(Me.lblMySQL3)
        Me.panelMySQL.Controls.Add(Me.lblMySQL2)
        Me.panelMySQL.Controls.Add(Me.lblMySQL1)
        Me.panelMySQL.Controls.Add(Me.lblMySQL5)
        Me.panelMySQL.Controls.Add(Me.txtMySQLPassword)
        Me.panelMySQL.Controls.Add(Me.txtMySQLLogin)
        Me.panelMySQL.Controls.Add(Me.txtMySQLDatabase)
        Me.panelMySQL.Controls.Add(Me.txtMySQLPort)
    End Sub

#End Region

End Class
