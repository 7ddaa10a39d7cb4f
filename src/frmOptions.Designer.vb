<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.TabCO = New System.Windows.Forms.TabControl()
        Me.Database = New System.Windows.Forms.TabPage()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.chkUseExtendedInserts = New System.Windows.Forms.CheckBox()
        Me.chkUseMySQLTransactions = New System.Windows.Forms.CheckBox()
        Me.chkUseCompression = New System.Windows.Forms.CheckBox()
        Me.lblMySQL3 = New System.Windows.Forms.Label()
        Me.lblMySQL2 = New System.Windows.Forms.Label()
        Me.lblMySQL1 = New System.Windows.Forms.Label()
        Me.lblMySQL5 = New System.Windows.Forms.Label()
        Me.txtMySQLPassword = New System.Windows.Forms.TextBox()
        Me.txtMySQLLogin = New System.Windows.Forms.TextBox()
        Me.txtMySQLPort = New System.Windows.Forms.TextBox()
        Me.txtMySQLServer = New System.Windows.Forms.TextBox()
        Me.Files = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLogFileLocation = New System.Windows.Forms.TextBox()
        Me.cmdLogFileLocation = New System.Windows.Forms.Button()
        Me.cmdMissionsFolder = New System.Windows.Forms.Button()
        Me.chkOverWriteLog = New System.Windows.Forms.CheckBox()
        Me.txtMissionFolder = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CmdForCmdLineLogFile = New System.Windows.Forms.Button()
        Me.TxtCmdLineFolder = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Misc = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkSplashScreen = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdOptionsCancel = New System.Windows.Forms.Button()
        Me.cmdOptionsOK = New System.Windows.Forms.Button()
        Me.CmdOptionApply = New System.Windows.Forms.Button()
        Me.chkRUProperties = New System.Windows.Forms.CheckBox()
        Me.TabCO.SuspendLayout()
        Me.Database.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.Files.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Misc.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabCO
        '
        Me.TabCO.Controls.Add(Me.Database)
        Me.TabCO.Controls.Add(Me.Files)
        Me.TabCO.Controls.Add(Me.Misc)
        Me.TabCO.Location = New System.Drawing.Point(7, 33)
        Me.TabCO.Name = "TabCO"
        Me.TabCO.SelectedIndex = 0
        Me.TabCO.Size = New System.Drawing.Size(601, 302)
        Me.TabCO.TabIndex = 74
        '
        'Database
        '
        Me.Database.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Database.Controls.Add(Me.GroupBox17)
        Me.Database.Location = New System.Drawing.Point(4, 22)
        Me.Database.Name = "Database"
        Me.Database.Padding = New System.Windows.Forms.Padding(3)
        Me.Database.Size = New System.Drawing.Size(593, 276)
        Me.Database.TabIndex = 0
        Me.Database.Text = "Database"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.chkUseExtendedInserts)
        Me.GroupBox17.Controls.Add(Me.chkUseMySQLTransactions)
        Me.GroupBox17.Controls.Add(Me.chkUseCompression)
        Me.GroupBox17.Controls.Add(Me.lblMySQL3)
        Me.GroupBox17.Controls.Add(Me.lblMySQL2)
        Me.GroupBox17.Controls.Add(Me.lblMySQL1)
        Me.GroupBox17.Controls.Add(Me.lblMySQL5)
        Me.GroupBox17.Controls.Add(Me.txtMySQLPassword)
        Me.GroupBox17.Controls.Add(Me.txtMySQLLogin)
        Me.GroupBox17.Controls.Add(Me.txtMySQLPort)
        Me.GroupBox17.Controls.Add(Me.txtMySQLServer)
        Me.GroupBox17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox17.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox17.Location = New System.Drawing.Point(8, 11)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(573, 247)
        Me.GroupBox17.TabIndex = 49
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "MySql database parameters"
        '
        'chkUseExtendedInserts
        '
        Me.chkUseExtendedInserts.Checked = True
        Me.chkUseExtendedInserts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseExtendedInserts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseExtendedInserts.ForeColor = System.Drawing.SystemColors.Info
        Me.chkUseExtendedInserts.Location = New System.Drawing.Point(167, 190)
        Me.chkUseExtendedInserts.Name = "chkUseExtendedInserts"
        Me.chkUseExtendedInserts.Size = New System.Drawing.Size(142, 24)
        Me.chkUseExtendedInserts.TabIndex = 47
        Me.chkUseExtendedInserts.Text = "Use Extended Inserts"
        '
        'chkUseMySQLTransactions
        '
        Me.chkUseMySQLTransactions.Checked = True
        Me.chkUseMySQLTransactions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseMySQLTransactions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseMySQLTransactions.ForeColor = System.Drawing.SystemColors.Info
        Me.chkUseMySQLTransactions.Location = New System.Drawing.Point(167, 166)
        Me.chkUseMySQLTransactions.Name = "chkUseMySQLTransactions"
        Me.chkUseMySQLTransactions.Size = New System.Drawing.Size(110, 24)
        Me.chkUseMySQLTransactions.TabIndex = 46
        Me.chkUseMySQLTransactions.Text = "Use Transactions"
        '
        'chkUseCompression
        '
        Me.chkUseCompression.Checked = True
        Me.chkUseCompression.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseCompression.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseCompression.ForeColor = System.Drawing.SystemColors.Info
        Me.chkUseCompression.Location = New System.Drawing.Point(167, 142)
        Me.chkUseCompression.Name = "chkUseCompression"
        Me.chkUseCompression.Size = New System.Drawing.Size(136, 24)
        Me.chkUseCompression.TabIndex = 45
        Me.chkUseCompression.Text = "Use Compression"
        '
        'lblMySQL3
        '
        Me.lblMySQL3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMySQL3.ForeColor = System.Drawing.SystemColors.Info
        Me.lblMySQL3.Location = New System.Drawing.Point(28, 110)
        Me.lblMySQL3.Name = "lblMySQL3"
        Me.lblMySQL3.Size = New System.Drawing.Size(129, 20)
        Me.lblMySQL3.TabIndex = 48
        Me.lblMySQL3.Text = "Server Login Password"
        Me.lblMySQL3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL2
        '
        Me.lblMySQL2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMySQL2.ForeColor = System.Drawing.SystemColors.Info
        Me.lblMySQL2.Location = New System.Drawing.Point(29, 69)
        Me.lblMySQL2.Name = "lblMySQL2"
        Me.lblMySQL2.Size = New System.Drawing.Size(135, 20)
        Me.lblMySQL2.TabIndex = 47
        Me.lblMySQL2.Text = "Server Login Name"
        Me.lblMySQL2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL1
        '
        Me.lblMySQL1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMySQL1.ForeColor = System.Drawing.SystemColors.Info
        Me.lblMySQL1.Location = New System.Drawing.Point(27, 22)
        Me.lblMySQL1.Name = "lblMySQL1"
        Me.lblMySQL1.Size = New System.Drawing.Size(128, 35)
        Me.lblMySQL1.TabIndex = 46
        Me.lblMySQL1.Text = "Server Address                (Domain Name or IP)"
        Me.lblMySQL1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMySQL5
        '
        Me.lblMySQL5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMySQL5.ForeColor = System.Drawing.SystemColors.Info
        Me.lblMySQL5.Location = New System.Drawing.Point(390, 29)
        Me.lblMySQL5.Name = "lblMySQL5"
        Me.lblMySQL5.Size = New System.Drawing.Size(32, 23)
        Me.lblMySQL5.TabIndex = 45
        Me.lblMySQL5.Text = "Port"
        Me.lblMySQL5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMySQLPassword
        '
        Me.txtMySQLPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMySQLPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMySQLPassword.Location = New System.Drawing.Point(166, 110)
        Me.txtMySQLPassword.MaxLength = 256
        Me.txtMySQLPassword.Name = "txtMySQLPassword"
        Me.txtMySQLPassword.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLPassword.TabIndex = 44
        '
        'txtMySQLLogin
        '
        Me.txtMySQLLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMySQLLogin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMySQLLogin.Location = New System.Drawing.Point(166, 70)
        Me.txtMySQLLogin.MaxLength = 256
        Me.txtMySQLLogin.Name = "txtMySQLLogin"
        Me.txtMySQLLogin.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLLogin.TabIndex = 43
        '
        'txtMySQLPort
        '
        Me.txtMySQLPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMySQLPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMySQLPort.Location = New System.Drawing.Point(430, 30)
        Me.txtMySQLPort.MaxLength = 6
        Me.txtMySQLPort.Name = "txtMySQLPort"
        Me.txtMySQLPort.Size = New System.Drawing.Size(48, 20)
        Me.txtMySQLPort.TabIndex = 42
        Me.txtMySQLPort.Text = "3306"
        '
        'txtMySQLServer
        '
        Me.txtMySQLServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMySQLServer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMySQLServer.Location = New System.Drawing.Point(166, 30)
        Me.txtMySQLServer.MaxLength = 256
        Me.txtMySQLServer.Name = "txtMySQLServer"
        Me.txtMySQLServer.Size = New System.Drawing.Size(224, 20)
        Me.txtMySQLServer.TabIndex = 41
        '
        'Files
        '
        Me.Files.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Files.Controls.Add(Me.GroupBox7)
        Me.Files.Controls.Add(Me.GroupBox5)
        Me.Files.Location = New System.Drawing.Point(4, 22)
        Me.Files.Name = "Files"
        Me.Files.Padding = New System.Windows.Forms.Padding(3)
        Me.Files.Size = New System.Drawing.Size(593, 276)
        Me.Files.TabIndex = 1
        Me.Files.Text = "Files "
        '
        'GroupBox7
        '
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
        Me.GroupBox7.Size = New System.Drawing.Size(570, 168)
        Me.GroupBox7.TabIndex = 59
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "File and folder location "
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
        Me.cmdLogFileLocation.TabIndex = 51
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
        Me.cmdMissionsFolder.TabIndex = 54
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
        Me.chkOverWriteLog.TabIndex = 52
        Me.chkOverWriteLog.Text = "Over-Write Old Log Files"
        Me.chkOverWriteLog.UseVisualStyleBackColor = False
        '
        'txtMissionFolder
        '
        Me.txtMissionFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMissionFolder.Location = New System.Drawing.Point(133, 97)
        Me.txtMissionFolder.Name = "txtMissionFolder"
        Me.txtMissionFolder.Size = New System.Drawing.Size(407, 20)
        Me.txtMissionFolder.TabIndex = 53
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CmdForCmdLineLogFile)
        Me.GroupBox5.Controls.Add(Me.TxtCmdLineFolder)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Enabled = False
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox5.Location = New System.Drawing.Point(12, 189)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(570, 76)
        Me.GroupBox5.TabIndex = 57
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Folder location for command line log files system"
        '
        'CmdForCmdLineLogFile
        '
        Me.CmdForCmdLineLogFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdForCmdLineLogFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdForCmdLineLogFile.ForeColor = System.Drawing.SystemColors.Info
        Me.CmdForCmdLineLogFile.Location = New System.Drawing.Point(539, 26)
        Me.CmdForCmdLineLogFile.Name = "CmdForCmdLineLogFile"
        Me.CmdForCmdLineLogFile.Size = New System.Drawing.Size(24, 24)
        Me.CmdForCmdLineLogFile.TabIndex = 56
        Me.CmdForCmdLineLogFile.Text = "..."
        '
        'TxtCmdLineFolder
        '
        Me.TxtCmdLineFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCmdLineFolder.Location = New System.Drawing.Point(131, 29)
        Me.TxtCmdLineFolder.Name = "TxtCmdLineFolder"
        Me.TxtCmdLineFolder.Size = New System.Drawing.Size(406, 20)
        Me.TxtCmdLineFolder.TabIndex = 55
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
        'Misc
        '
        Me.Misc.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Misc.Controls.Add(Me.GroupBox6)
        Me.Misc.Location = New System.Drawing.Point(4, 22)
        Me.Misc.Name = "Misc"
        Me.Misc.Size = New System.Drawing.Size(593, 276)
        Me.Misc.TabIndex = 6
        Me.Misc.Text = "Misc"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkSplashScreen)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.Info
        Me.GroupBox6.Location = New System.Drawing.Point(12, 14)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(570, 52)
        Me.GroupBox6.TabIndex = 59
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
        Me.chkSplashScreen.TabIndex = 57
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
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Info
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(8, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(600, 23)
        Me.Label3.TabIndex = 75
        Me.Label3.Text = "Set default parameters "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdOptionsCancel
        '
        Me.cmdOptionsCancel.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdOptionsCancel.Location = New System.Drawing.Point(6, 341)
        Me.cmdOptionsCancel.Name = "cmdOptionsCancel"
        Me.cmdOptionsCancel.Size = New System.Drawing.Size(75, 32)
        Me.cmdOptionsCancel.TabIndex = 77
        Me.cmdOptionsCancel.Text = "Cancel"
        '
        'cmdOptionsOK
        '
        Me.cmdOptionsOK.ForeColor = System.Drawing.SystemColors.Info
        Me.cmdOptionsOK.Location = New System.Drawing.Point(532, 341)
        Me.cmdOptionsOK.Name = "cmdOptionsOK"
        Me.cmdOptionsOK.Size = New System.Drawing.Size(75, 32)
        Me.cmdOptionsOK.TabIndex = 76
        Me.cmdOptionsOK.Text = "OK"
        '
        'CmdOptionApply
        '
        Me.CmdOptionApply.ForeColor = System.Drawing.SystemColors.Info
        Me.CmdOptionApply.Location = New System.Drawing.Point(421, 341)
        Me.CmdOptionApply.Name = "CmdOptionApply"
        Me.CmdOptionApply.Size = New System.Drawing.Size(102, 32)
        Me.CmdOptionApply.TabIndex = 78
        Me.CmdOptionApply.Text = "Apply and OK"
        '
        'chkRUProperties
        '
        Me.chkRUProperties.AutoSize = True
        Me.chkRUProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRUProperties.Location = New System.Drawing.Point(134, 127)
        Me.chkRUProperties.Name = "chkRUProperties"
        Me.chkRUProperties.Size = New System.Drawing.Size(205, 17)
        Me.chkRUProperties.TabIndex = 55
        Me.chkRUProperties.Text = "Append ""_ru"" to .properties Filenames"
        Me.chkRUProperties.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(616, 376)
        Me.Controls.Add(Me.CmdOptionApply)
        Me.Controls.Add(Me.cmdOptionsCancel)
        Me.Controls.Add(Me.cmdOptionsOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TabCO)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEOW Options"
        Me.TabCO.ResumeLayout(False)
        Me.Database.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.Files.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Misc.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabCO As System.Windows.Forms.TabControl
    Friend WithEvents Database As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Files As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents txtLogFileLocation As System.Windows.Forms.TextBox
    Friend WithEvents cmdLogFileLocation As System.Windows.Forms.Button
    Friend WithEvents cmdMissionsFolder As System.Windows.Forms.Button
    Friend WithEvents chkOverWriteLog As System.Windows.Forms.CheckBox
    Public WithEvents txtMissionFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdForCmdLineLogFile As System.Windows.Forms.Button
    Public WithEvents TxtCmdLineFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Misc As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSplashScreen As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkUseExtendedInserts As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseMySQLTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseCompression As System.Windows.Forms.CheckBox
    Friend WithEvents lblMySQL3 As System.Windows.Forms.Label
    Friend WithEvents lblMySQL2 As System.Windows.Forms.Label
    Friend WithEvents lblMySQL1 As System.Windows.Forms.Label
    Friend WithEvents lblMySQL5 As System.Windows.Forms.Label
    Friend WithEvents txtMySQLPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtMySQLLogin As System.Windows.Forms.TextBox
    Friend WithEvents txtMySQLPort As System.Windows.Forms.TextBox
    Friend WithEvents txtMySQLServer As System.Windows.Forms.TextBox
    Friend WithEvents cmdOptionsCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOptionsOK As System.Windows.Forms.Button
    Friend WithEvents CmdOptionApply As Button
    Friend WithEvents chkRUProperties As CheckBox
End Class
