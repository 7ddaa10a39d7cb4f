Imports System.Data.OleDb
Imports System.Math

Imports ADODB
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        '
        'scrollAxisGroundMax
        '
        Me.scrollAxisGroundMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAxisGroundMax.TabIndex = 83
        Me.scrollAxisGroundMax.Value = 30
        '
        'scrollAxisAirMax
        '
        Me.scrollAxisAirMax.Location = New System.Drawing.Point(32, 201)
        Me.scrollAxisAirMax.Maximum = 210
        Me.scrollAxisAirMax.Name = "scrollAxisAirMax"
        Me.scrollAxisAirMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAxisAirMax.TabIndex = 82
        Me.scrollAxisAirMax.Value = 20
        '
        'scrollAlliedSeaMax
        '
        Me.scrollAlliedSeaMax.Location = New System.Drawing.Point(32, 142)
        Me.scrollAlliedSeaMax.Maximum = 210
        Me.scrollAlliedSeaMax.Name = "scrollAlliedSeaMax"
        Me.scrollAlliedSeaMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAlliedSeaMax.TabIndex = 81
        Me.scrollAlliedSeaMax.Value = 10
        '
        'scrollAlliedGroundMax
        '
        Me.scrollAlliedGroundMax.Location = New System.Drawing.Point(32, 115)
        Me.scrollAlliedGroundMax.Maximum = 210
        Me.scrollAlliedGroundMax.Name = "scrollAlliedGroundMax"
        Me.scrollAlliedGroundMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAlliedGroundMax.TabIndex = 80
        Me.scrollAlliedGroundMax.Value = 30
        '
        'scrollAlliedAirMax
        '
        Me.scrollAlliedAirMax.Location = New System.Drawing.Point(32, 88)
        Me.scrollAlliedAirMax.Maximum = 210
        Me.scrollAlliedAirMax.Name = "scrollAlliedAirMax"
        Me.scrollAlliedAirMax.Size = New System.Drawing.Size(187, 17)
        Me.scrollAlliedAirMax.TabIndex = 79
        Me.scrollAlliedAirMax.Value = 20
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.Info
        Me.Label41.Location = New System.Drawing.Point(16, 20)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(557, 26)
        Me.Label41.TabIndex = 78
        Me.Label41.Text = "These playability settings can be changed for each new mission - they have no per" & _
            "sistent effects on campaign progress"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Files
        '
        Me.Files.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Files.Controls.Add(Me.GroupBox7)
        Me.Files.Controls.Add(Me.GroupBox6)
        Me.Files.Controls.Add(Me.GroupBox5)
        Me.Files.Controls.Add(Me.PanelFilesAndMisc)
        Me.Files.Location = New System.Drawing.Point(4, 40)
        Me.Files.Name = LIB_TAB_FILESANDMISC
        Me.Files.Padding = New System.Windows.Forms.Padding(3)
        Me.Files.Size = New System.Drawing.Size(593, 357)
        Me.Files.TabIndex = 1
        Me.Files.Text = "Files/Misc"
        Me.Files.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkCoopModSlot)
        Me.GroupBox7.Controls.Add(Me.chkRUProperties)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Controls.Add(Me.txtLogFileLocation)
        Me.GroupBox7.Controls.Add(Me.cmdLogFileLocation)
        Me.GroupBox7.Controls.Add(Me.cmdMissionsFolder)
        Me.GroupBox7.Controls.Add(Me.chkOverWriteLog)
        Me.GroupBox7.Controls.Add(Me.txtMissionFolder)
        Me.GroupBox7.Controls.Add(Me.Label7)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox7.Location = New System.Drawing.Point(11, 15)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(570, 177)
        Me.GroupBox7.TabIndex = 59
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "File and folder location "
        '
        'chkCoopModSlot
        '
        Me.chkCoopModSlot.AutoSize = True
        Me.chkCoopModSlot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCoopModSlot.Location = New System.Drawing.Point(133, 147)
        Me.chkCoopModSlot.Name = "chkCoopModSlot"
        Me.chkCoopModSlot.Size = New System.Drawing.Size(249, 17)
        Me.chkCoopModSlot.TabIndex = 55
        Me.chkCoopModSlot.Text = "Append Coop Mod Slot directives to mission file"
        Me.chkCoopModSlot.UseVisualStyleBackColor = True
        '
        'chkRUProperties
        '
        Me.chkRUProperties.AutoSize = True
        Me.chkRUProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRUProperties.Location = New System.Drawing.Point(134, 126)
        Me.chkRUProperties.Name = "chkRUProperties"
        Me.chkRUProperties.Size = New System.Drawing.Size(205, 17)
        Me.chkRUProperties.TabIndex = 54
        Me.chkRUProperties.Text = "Append ""_ru"" to .properties Filenames"
        Me.chkRUProperties.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.Info
        Me.Label8.Location = New System.Drawing.Point(23, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 40)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "FB+PF Game Log File Location (and for upload)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtLogFileLocation
        '
        Me.txtLogFileLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogFileLocation.Location = New System.Drawing.Point(134, 30)
        Me.txtLogFileLocation.Name = "txtLogFileLocation"
        Me.txtLogFileLocation.Size = New System.Drawing.Size(406, 20)
        Me.txtLogFileLocation.TabIndex = 50
        Me.txtLogFileLocation.Text = "undefined"
        '
        'cmdLogFileLocation
        '
        Me.cmdLogFileLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLogFileLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLogFileLocation.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdLogFileLocation.Location = New System.Drawing.Point(542, 27)
        Me.cmdLogFileLocation.Name = "cmdLogFileLocation"
        Me.cmdLogFileLocation.Size = New System.Drawing.Size(24, 24)
        Me.cmdLogFileLocation.TabIndex = 52
        Me.cmdLogFileLocation.Text = "..."
        '
        'cmdMissionsFolder
        '
        Me.cmdMissionsFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMissionsFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMissionsFolder.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdMissionsFolder.Location = New System.Drawing.Point(542, 94)
        Me.cmdMissionsFolder.Name = "cmdMissionsFolder"
        Me.cmdMissionsFolder.Size = New System.Drawing.Size(24, 24)
        Me.cmdMissionsFolder.TabIndex = 53
        Me.cmdMissionsFolder.Text = "..."
        '
        'chkOverWriteLog
        '
        Me.chkOverWriteLog.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkOverWriteLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOverWriteLog.ForeColor = System.Drawing.SystemColors.Info
        Me.chkOverWriteLog.Location = New System.Drawing.Point(134, 56)
        Me.chkOverWriteLog.Name = "chkOverWriteLog"
        Me.chkOverWriteLog.Size = New System.Drawing.Size(176, 24)
        Me.chkOverWriteLog.TabIndex = 47
        Me.chkOverWriteLog.Text = "Over-Write Old Log Files"
        Me.chkOverWriteLog.UseVisualStyleBackColor = False
        '
        'txtMissionFolder
        '
        Me.txtMissionFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMissionFolder.Location = New System.Drawing.Point(133, 97)
        Me.txtMissionFolder.Name = "txtMissionFolder"
        Me.txtMissionFolder.Size = New System.Drawing.Size(407, 20)
        Me.txtMissionFolder.TabIndex = 48
        Me.txtMissionFolder.Text = "undefined"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.Info
        Me.Label7.Location = New System.Drawing.Point(20, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 48)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "SEOW Missions Folder (and for download) "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkSplashScreen)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox6.Location = New System.Drawing.Point(13, 282)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(570, 52)
        Me.GroupBox6.TabIndex = 58
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Splashscreen"
        '
        'chkSplashScreen
        '
        Me.chkSplashScreen.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.chkSplashScreen.Checked = True
        Me.chkSplashScreen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSplashScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSplashScreen.ForeColor = System.Drawing.SystemColors.Info
        Me.chkSplashScreen.Location = New System.Drawing.Point(167, 19)
        Me.chkSplashScreen.Name = "chkSplashScreen"
        Me.chkSplashScreen.Size = New System.Drawing.Size(220, 24)
        Me.chkSplashScreen.TabIndex = 46
        Me.chkSplashScreen.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.Info
        Me.Label18.Location = New System.Drawing.Point(7, 17)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(213, 27)
        Me.Label18.TabIndex = 56
        Me.Label18.Text = "Show (or not) at DCS Startup:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CmdForCmdLineLogFile)
        Me.GroupBox5.Controls.Add(Me.TxtCmdLineFolder)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Enabled = False
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox5.Location = New System.Drawing.Point(12, 198)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(570, 71)
        Me.GroupBox5.TabIndex = 57
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Folder location and file name for command line log files system"
        '
        'CmdForCmdLineLogFile
        '
        Me.CmdForCmdLineLogFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdForCmdLineLogFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdForCmdLineLogFile.ForeColor = System.Drawing.SystemColors.Info
        Me.CmdForCmdLineLogFile.Location = New System.Drawing.Point(539, 26)
        Me.CmdForCmdLineLogFile.Name = "CmdForCmdLineLogFile"
        Me.CmdForCmdLineLogFile.Size = New System.Drawing.Size(24, 24)
        Me.CmdForCmdLineLogFile.TabIndex = 58
        Me.CmdForCmdLineLogFile.Text = "..."
        '
        'TxtCmdLineFolder
        '
        Me.TxtCmdLineFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCmdLineFolder.Location = New System.Drawing.Point(131, 29)
        Me.TxtCmdLineFolder.Name = "TxtCmdLineFolder"
        Me.TxtCmdLineFolder.Size = New System.Drawing.Size(406, 20)
        Me.TxtCmdLineFolder.TabIndex = 57
        Me.TxtCmdLineFolder.Text = "undefined"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Info
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 32)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Folder location:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelFilesAndMisc
        '
        Me.PanelFilesAndMisc.Location = New System.Drawing.Point(0, 1)
        Me.PanelFilesAndMisc.Name = "PanelFilesAndMisc"
        Me.PanelFilesAndMisc.Size = New System.Drawing.Size(593, 379)
        Me.PanelFilesAndMisc.TabIndex = 54
        '
        'Remote
        '
        Me.Remote.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Remote.Controls.Add(Me.GroupBox14)
        Me.Remote.Controls.Add(Me.GroupBox15)
        Me.Remote.Controls.Add(Me.PanelRemoteFunctions)
        Me.Remote.Location = New System.Drawing.Point(4, 40)
        Me.Remote.Name = LIB_TAB_REMOTE
        Me.Remote.Padding = New System.Windows.Forms.Padding(3)
        Me.Remote.Size = New System.Drawing.Size(593, 357)
        Me.Remote.TabIndex = 4
        Me.Remote.Text = "Remote Functions"
        Me.Remote.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label5)
        Me.GroupBox14.Controls.Add(Me.labelWebService)
        Me.GroupBox14.Controls.Add(Me.txtWebService)
        Me.GroupBox14.Location = New System.Drawing.Point(9, 276)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(576, 71)
        Me.GroupBox14.TabIndex = 27
        Me.GroupBox14.TabStop = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.Info
        Me.Label5.Location = New System.Drawing.Point(6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(451, 20)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "This URL will be called at the successful completion of each Analyze or Build comm" & _
            "and"
        '
        'labelWebService
        '
        Me.labelWebService.Location = New System.Drawing.Point(8, 25)
        Me.labelWebService.Name = "labelWebService"
        Me.labelWebService.Size = New System.Drawing.Size(117, 40)
        Me.labelWebService.TabIndex = 25
        Me.labelWebService.Text = "DCS Web Script URL (HTTP POST)"
        Me.labelWebService.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtWebService
        '
        Me.txtWebService.Location = New System.Drawing.Point(123, 34)
        Me.txtWebService.Name = "txtWebService"
        Me.txtWebService.Size = New System.Drawing.Size(400, 20)
        Me.txtWebService.TabIndex = 18
        Me.txtWebService.Text = "undefined"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.labelMacroHelp)
        Me.GroupBox15.Controls.Add(Me.cmdMacroHelp)
        Me.GroupBox15.Controls.Add(Me.Label4)
        Me.GroupBox15.Controls.Add(Me.Label2)
        Me.GroupBox15.Controls.Add(Me.txtAutoArchiveFolder)
        Me.GroupBox15.Controls.Add(Me.chkUploadFiles)
        Me.GroupBox15.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(576, 227)
        Me.GroupBox15.TabIndex = 28
        Me.GroupBox15.TabStop = False
        '
        'labelMacroHelp
        '
        Me.labelMacroHelp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.labelMacroHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelMacroHelp.Location = New System.Drawing.Point(124, 86)
        Me.labelMacroHelp.Name = "labelMacroHelp"
        Me.labelMacroHelp.Size = New System.Drawing.Size(432, 128)
        Me.labelMacroHelp.TabIndex = 26
        Me.labelMacroHelp.Text = "Label6"
        Me.labelMacroHelp.Visible = False
        '
        'cmdMacroHelp
        '
        Me.cmdMacroHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMacroHelp.Location = New System.Drawing.Point(532, 49)
        Me.cmdMacroHelp.Name = "cmdMacroHelp"
        Me.cmdMacroHelp.Size = New System.Drawing.Size(24, 24)
        Me.cmdMacroHelp.TabIndex = 25
        Me.cmdMacroHelp.Text = "?"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.Info
        Me.Label4.Location = New System.Drawing.Point(13, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(384, 16)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "These upload and archive settings apply only for MySQL database connections"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(2, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 32)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "MySQL Server Archive Folder"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAutoArchiveFolder
        '
        Me.txtAutoArchiveFolder.Location = New System.Drawing.Point(124, 52)
        Me.txtAutoArchiveFolder.MaxLength = 256
        Me.txtAutoArchiveFolder.Name = "txtAutoArchiveFolder"
        Me.txtAutoArchiveFolder.Size = New System.Drawing.Size(400, 20)
        Me.txtAutoArchiveFolder.TabIndex = 21
        '
        'chkUploadFiles
        '
        Me.chkUploadFiles.Location = New System.Drawing.Point(122, 22)
        Me.chkUploadFiles.Name = "chkUploadFiles"
        Me.chkUploadFiles.Size = New System.Drawing.Size(432, 24)
        Me.chkUploadFiles.TabIndex = 20
        Me.chkUploadFiles.Text = "Automatically upload mission and log files to MySQL DB ""SE_File_Buffer"" table."
        '
        'PanelRemoteFunctions
        '
        Me.PanelRemoteFunctions.Location = New System.Drawing.Point(0, 1)
        Me.PanelRemoteFunctions.Name = "PanelRemoteFunctions"
        Me.PanelRemoteFunctions.Size = New System.Drawing.Size(593, 372)
        Me.PanelRemoteFunctions.TabIndex = 29
        '
        'Clock
        '
        Me.Clock.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Clock.Controls.Add(Me.GroupBox13)
        Me.Clock.Controls.Add(Me.PanelClock)
        Me.Clock.Location = New System.Drawing.Point(4, 40)
        Me.Clock.Name = LIB_TAB_CLOCK
        Me.Clock.Size = New System.Drawing.Size(593, 357)
        Me.Clock.TabIndex = 7
        Me.Clock.Text = LIB_TAB_CLOCK
        Me.Clock.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label38)
        Me.GroupBox13.Controls.Add(Me.chkConsumeSupply)
        Me.GroupBox13.Controls.Add(Me.chkContinueFactoryProduction)
        Me.GroupBox13.Controls.Add(Me.chkRepairInfrastructure)
        Me.GroupBox13.Controls.Add(Me.Label11)
        Me.GroupBox13.Controls.Add(Me.txtStatus)
        Me.GroupBox13.Controls.Add(Me.txtCampaignNow)
        Me.GroupBox13.Controls.Add(Me.Label16)
        Me.GroupBox13.Controls.Add(Me.chkMaintainRecon)
        Me.GroupBox13.Controls.Add(Me.cmdDoAdvanceClock)
        Me.GroupBox13.Controls.Add(Me.trkAdvanceClock)
        Me.GroupBox13.Controls.Add(Me.chkAdvanceClockRefit)
        Me.GroupBox13.Location = New System.Drawing.Point(15, 11)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(560, 332)
        Me.GroupBox13.TabIndex = 19
        Me.GroupBox13.TabStop = False
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(46, 70)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(475, 23)
        Me.Label38.TabIndex = 22
        Me.Label38.Text = "1. Select operations to be performed during clock advance ..."
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkConsumeSupply
        '
        Me.chkConsumeSupply.Location = New System.Drawing.Point(106, 146)
        Me.chkConsumeSupply.Name = "chkConsumeSupply"
        Me.chkConsumeSupply.Size = New System.Drawing.Size(196, 24)
        Me.chkConsumeSupply.TabIndex = 21
        Me.chkConsumeSupply.Text = "Calculate Idle Supply Consumption"
        Me.chkConsumeSupply.UseVisualStyleBackColor = True
        '
        'chkContinueFactoryProduction
        '
        Me.chkContinueFactoryProduction.Location = New System.Drawing.Point(308, 122)
        Me.chkContinueFactoryProduction.Name = "chkContinueFactoryProduction"
        Me.chkContinueFactoryProduction.Size = New System.Drawing.Size(176, 24)
        Me.chkContinueFactoryProduction.TabIndex = 20
        Me.chkContinueFactoryProduction.Text = "Maintain Factory Production"
        Me.chkContinueFactoryProduction.UseVisualStyleBackColor = True
        '
        'chkRepairInfrastructure
        '
        Me.chkRepairInfrastructure.Location = New System.Drawing.Point(308, 98)
        Me.chkRepairInfrastructure.Name = "chkRepairInfrastructure"
        Me.chkRepairInfrastructure.Size = New System.Drawing.Size(176, 24)
        Me.chkRepairInfrastructure.TabIndex = 19
        Me.chkRepairInfrastructure.Text = "Repair Infrastructure Damage"
        Me.chkRepairInfrastructure.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 189)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(488, 16)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "2. Choose the advancement period and hit the ""Advance Clock"" button. Otherwise, h" & _
            "it Cancel."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(5, 249)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(553, 32)
        Me.txtStatus.TabIndex = 16
        Me.txtStatus.Text = "..."
        Me.txtStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCampaignNow
        '
        Me.txtCampaignNow.Location = New System.Drawing.Point(33, 27)
        Me.txtCampaignNow.Name = "txtCampaignNow"
        Me.txtCampaignNow.Size = New System.Drawing.Size(488, 16)
        Me.txtCampaignNow.TabIndex = 10
        Me.txtCampaignNow.Text = "The current campaign time is"
        Me.txtCampaignNow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.Info
        Me.Label16.Location = New System.Drawing.Point(13, -4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(167, 23)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Advance Campaign Clock"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkMaintainRecon
        '
        Me.chkMaintainRecon.Checked = True
        Me.chkMaintainRecon.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaintainRecon.Location = New System.Drawing.Point(106, 98)
        Me.chkMaintainRecon.Name = "chkMaintainRecon"
        Me.chkMaintainRecon.Size = New System.Drawing.Size(176, 24)
        Me.chkMaintainRecon.TabIndex = 18
        Me.chkMaintainRecon.Text = "Maintain Recon State"
        '
        'cmdDoAdvanceClock
        '
        Me.cmdDoAdvanceClock.BackgroundImage = CType(resources.GetObject("cmdDoAdvanceClock.BackgroundImage"), System.Drawing.Image)
        Me.cmdDoAdvanceClock.Location = New System.Drawing.Point(206, 293)
        Me.cmdDoAdvanceClock.Name = "cmdDoAdvanceClock"
        Me.cmdDoAdvanceClock.Size = New System.Drawing.Size(160, 23)
        Me.cmdDoAdvanceClock.TabIndex = 14
        Me.cmdDoAdvanceClock.Text = "Advance Clock by 0 hours"
        '
        'trkAdvanceClock
        '
        Me.trkAdvanceClock.LargeChange = 4
        Me.trkAdvanceClock.Location = New System.Drawing.Point(131, 216)
        Me.trkAdvanceClock.Maximum = 24
        Me.trkAdvanceClock.Name = "trkAdvanceClock"
        Me.trkAdvanceClock.Size = New System.Drawing.Size(313, 45)
        Me.trkAdvanceClock.TabIndex = 13
        Me.trkAdvanceClock.Value = 6
        '
        'chkAdvanceClockRefit
        '
        Me.chkAdvanceClockRefit.Location = New System.Drawing.Point(106, 122)
        Me.chkAdvanceClockRefit.Name = "chkAdvanceClockRefit"
        Me.chkAdvanceClockRefit.Size = New System.Drawing.Size(134, 24)
        Me.chkAdvanceClockRefit.TabIndex = 17
        Me.chkAdvanceClockRefit.Text = "Re-arm Aircraft"
        '
        'PanelClock
        '
        Me.PanelClock.Location = New System.Drawing.Point(0, 1)
        Me.PanelClock.Name = "PanelClock"
        Me.PanelClock.Size = New System.Drawing.Size(592, 373)
        Me.PanelClock.TabIndex = 20
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(3, 11)
        Me.ProgressBar.Maximum = 10
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(602, 24)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.TabIndex = 78
        Me.ProgressBar.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.GroupBox1.Controls.Add(Me.TxtdbConnection)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(4, 602)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(858, 38)
        Me.GroupBox1.TabIndex = 71
        Me.GroupBox1.TabStop = False
        '
        'TxtdbConnection
        '
        Me.TxtdbConnection.AutoSize = True
        Me.TxtdbConnection.ForeColor = System.Drawing.Color.DarkRed
        Me.TxtdbConnection.Location = New System.Drawing.Point(72, 15)
        Me.TxtdbConnection.Name = "TxtdbConnection"
        Me.TxtdbConnection.Size = New System.Drawing.Size(0, 13)
        Me.TxtdbConnection.TabIndex = 71
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdRemoveDB)
        Me.GroupBox3.Controls.Add(Me.cmdAddDB)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.TreeView)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(4, 174)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(244, 440)
        Me.GroupBox3.TabIndex = 78
        Me.GroupBox3.TabStop = False
        '
        'cmdRemoveDB
        '
        Me.cmdRemoveDB.ActiveLinkColor = System.Drawing.Color.Maroon
        Me.cmdRemoveDB.AutoSize = True
        Me.cmdRemoveDB.Image = CType(resources.GetObject("cmdRemoveDB.Image"), System.Drawing.Image)
        Me.cmdRemoveDB.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.cmdRemoveDB.LinkColor = System.Drawing.SystemColors.Info
        Me.cmdRemoveDB.Location = New System.Drawing.Point(193, 11)
        Me.cmdRemoveDB.MaximumSize = New System.Drawing.Size(47, 27)
        Me.cmdRemoveDB.MinimumSize = New System.Drawing.Size(47, 27)
        Me.cmdRemoveDB.Name = "cmdRemoveDB"
        Me.cmdRemoveDB.Size = New System.Drawing.Size(47, 27)
        Me.cmdRemoveDB.TabIndex = 83
        Me.cmdRemoveDB.TabStop = True
        Me.cmdRemoveDB.Text = "Remove"
        Me.cmdRemoveDB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRemoveDB.VisitedLinkColor = System.Drawing.SystemColors.Info
        '
        'cmdAddDB
        '
        Me.cmdAddDB.AutoSize = True
        Me.cmdAddDB.Image = CType(resources.GetObject("cmdAddDB.Image"), System.Drawing.Image)
        Me.cmdAddDB.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.cmdAddDB.LinkColor = System.Drawing.SystemColors.Info
        Me.cmdAddDB.Location = New System.Drawing.Point(151, 11)
        Me.cmdAddDB.MaximumSize = New System.Drawing.Size(37, 27)
        Me.cmdAddDB.MinimumSize = New System.Drawing.Size(37, 27)
        Me.cmdAddDB.Name = "cmdAddDB"
        Me.cmdAddDB.Size = New System.Drawing.Size(37, 27)
        Me.cmdAddDB.TabIndex = 81
        Me.cmdAddDB.TabStop = True
        Me.cmdAddDB.Text = "Add"
        Me.cmdAddDB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAddDB.VisitedLinkColor = System.Drawing.Color.Maroon
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Image = CType(resources.GetObject("Label14.Image"), System.Drawing.Image)
        Me.Label14.Location = New System.Drawing.Point(187, 11)
        Me.Label14.MaximumSize = New System.Drawing.Size(5, 27)
        Me.Label14.MinimumSize = New System.Drawing.Size(8, 27)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(8, 27)
        Me.Label14.TabIndex = 82
        Me.Label14.Text = "|"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.Info
        Me.Label15.Image = CType(resources.GetObject("Label15.Image"), System.Drawing.Image)
        Me.Label15.Location = New System.Drawing.Point(4, 11)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(237, 27)
        Me.Label15.TabIndex = 80
        Me.Label15.Text = " Databases"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeView
        '
        Me.TreeView.BackColor = System.Drawing.SystemColors.MenuBar
        Me.TreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.ForeColor = System.Drawing.SystemColors.MenuText
        Me.TreeView.Indent = 18
        Me.TreeView.LineColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.TreeView.Location = New System.Drawing.Point(3, 39)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(239, 397)
        Me.TreeView.StateImageList = Me.ImageList
        Me.TreeView.TabIndex = 79
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.TextBoxMes)
        Me.GroupBox4.Controls.Add(Me.lblStatus)
        Me.GroupBox4.Controls.Add(Me.LblGen)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(4, 110)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(858, 64)
        Me.GroupBox4.TabIndex = 79
        Me.GroupBox4.TabStop = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(4, -2)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(152, 15)
        Me.Label26.TabIndex = 77
        Me.Label26.Text = "Status and Information"
        '
        'TextBoxMes
        '
        Me.TextBoxMes.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.TextBoxMes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxMes.ForeColor = System.Drawing.Color.Gold
        Me.TextBoxMes.Location = New System.Drawing.Point(8, 15)
        Me.TextBoxMes.Multiline = True
        Me.TextBoxMes.Name = "TextBoxMes"
        Me.TextBoxMes.ReadOnly = True
        Me.TextBoxMes.ShortcutsEnabled = False
        Me.TextBoxMes.Size = New System.Drawing.Size(845, 43)
        Me.TextBoxMes.TabIndex = 73
        Me.TextBoxMes.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.Info
        Me.lblStatus.Location = New System.Drawing.Point(248, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(602, 48)
        Me.lblStatus.TabIndex = 76
        Me.lblStatus.Text = "Processing ... "
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.Visible = False
        '
        'LblGen
        '
        Me.LblGen.Location = New System.Drawing.Point(7, 12)
        Me.LblGen.Name = "LblGen"
        Me.LblGen.Size = New System.Drawing.Size(237, 48)
        Me.LblGen.TabIndex = 75
        Me.LblGen.Text = "Label18"
        Me.LblGen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodeRevision
        '
        Me.txtCodeRevision.AutoSize = True
        Me.txtCodeRevision.BackColor = System.Drawing.Color.Transparent
        Me.txtCodeRevision.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtCodeRevision.Image = CType(resources.GetObject("txtCodeRevision.Image"), System.Drawing.Image)
        Me.txtCodeRevision.Location = New System.Drawing.Point(538, 94)
        Me.txtCodeRevision.MaximumSize = New System.Drawing.Size(328, 13)
        Me.txtCodeRevision.MinimumSize = New System.Drawing.Size(328, 13)
        Me.txtCodeRevision.Name = "txtCodeRevision"
        Me.txtCodeRevision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCodeRevision.Size = New System.Drawing.Size(328, 13)
        Me.txtCodeRevision.TabIndex = 80
        Me.txtCodeRevision.Text = "Code Revision SOLVONEX3.3.10"
        Me.txtCodeRevision.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DCSBanner
        '
        Me.DCSBanner.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer))
        Me.DCSBanner.Image = My.Resources.Resources.DCS33_Banner
        Me.DCSBanner.InitialImage = Nothing
        Me.DCSBanner.Location = New System.Drawing.Point(1, 2)
        Me.DCSBanner.Name = "DCSBanner"
        Me.DCSBanner.Size = New System.Drawing.Size(865, 105)
        Me.DCSBanner.TabIndex = 0
        Me.DCSBanner.TabStop = False
        '
        'timeSEOWBlock
        '
        Me.timeSEOWBlock.Enabled = True
        Me.timeSEOWBlock.Interval = 600000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(865, 635)
        Me.Controls.Add(Me.txtCodeRevision)
        Me.Controls.Add(Me.DCSBanner)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.ForeColor = System.Drawing.SystemColors.Info
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.ParserMenu
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEOW DCS"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabCO.ResumeLayout(False)
        Me.Generate.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.numMissionLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.CampaignMode.ResumeLayout(False)
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        CType(Me.trackSkillAxis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackSkillAllied, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackBridgeRepair, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCampaignMode.ResumeLayout(False)
        Me.Recon.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.GroupBox26.ResumeLayout(False)
        Me.Fuel.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.groupFuelMultiplier.ResumeLayout(False)
        Me.groupFuelInitials.ResumeLayout(False)
        Me.IdleUse.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.groupIdleUsage.ResumeLayout(False)
        Me.FlightMode.ResumeLayout(False)
        Me.PanelMissionMode.ResumeLayout(False)
        Me.GroupBox25.ResumeLayout(False)
        Me.GroupBox24.ResumeLayout(False)
        CType(Me.numHostY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHostX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox23.ResumeLayout(False)
        Me.TerritorialControl.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        CType(Me.numControlRegInfantry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numControlArtillery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numControlArmour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numControlVehicles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numControlMechInfantry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numControlPlatoons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.GroundMovement.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.Database.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.panelMySQL.ResumeLayout(False)
        Me.panelMySQL.PerformLayout()
        Me.panelMSAccess.ResumeLayout(False)
        Me.panelMSAccess.PerformLayout()
        Me.Environments.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox27.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.Statistics.ResumeLayout(False)
        Me.PanelStatistics.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.Radar.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Playability.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Files.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Remote.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.Clock.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        CType(Me.trkAdvanceClock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DCSBanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
