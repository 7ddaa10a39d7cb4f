<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class splashscreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LbVersion As System.Windows.Forms.Label
    Friend WithEvents chkKillSplashScreen As System.Windows.Forms.CheckBox
    Friend WithEvents linkFENDALIA As System.Windows.Forms.LinkLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(splashscreen))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LbVersion = New System.Windows.Forms.Label()
        Me.chkKillSplashScreen = New System.Windows.Forms.CheckBox()
        Me.linkFENDALIA = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.Info
        Me.Label2.Location = New System.Drawing.Point(141, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(308, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Produced by the FENDALIA Development Team 2004-2011"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.Info
        Me.Label3.Location = New System.Drawing.Point(128, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 32)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "FENDALIA is an open source project distributed under GNU Public License."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.DCS33_SplashBanner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 98)
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'LbVersion
        '
        Me.LbVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbVersion.ForeColor = System.Drawing.SystemColors.Info
        Me.LbVersion.Location = New System.Drawing.Point(444, 101)
        Me.LbVersion.Name = "LbVersion"
        Me.LbVersion.Size = New System.Drawing.Size(152, 24)
        Me.LbVersion.TabIndex = 21
        Me.LbVersion.Text = "Version 1.0beta(J1)"
        Me.LbVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkKillSplashScreen
        '
        Me.chkKillSplashScreen.ForeColor = System.Drawing.SystemColors.Info
        Me.chkKillSplashScreen.Location = New System.Drawing.Point(496, 240)
        Me.chkKillSplashScreen.Name = "chkKillSplashScreen"
        Me.chkKillSplashScreen.Size = New System.Drawing.Size(120, 32)
        Me.chkKillSplashScreen.TabIndex = 22
        Me.chkKillSplashScreen.Text = "Don't show again."
        '
        'linkFENDALIA
        '
        Me.linkFENDALIA.ActiveLinkColor = System.Drawing.Color.Firebrick
        Me.linkFENDALIA.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkFENDALIA.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkFENDALIA.LinkColor = System.Drawing.SystemColors.Info
        Me.linkFENDALIA.Location = New System.Drawing.Point(216, 216)
        Me.linkFENDALIA.Name = "linkFENDALIA"
        Me.linkFENDALIA.Size = New System.Drawing.Size(152, 23)
        Me.linkFENDALIA.TabIndex = 23
        Me.linkFENDALIA.TabStop = True
        Me.linkFENDALIA.Text = "http://campaign-project.example/"
        Me.linkFENDALIA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.linkFENDALIA.VisitedLinkColor = System.Drawing.Color.DarkMagenta
        '
        'splashscreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(4, 11)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(600, 273)
        Me.ControlBox = False
        Me.Controls.Add(Me.linkFENDALIA)
        Me.Controls.Add(Me.chkKillSplashScreen)
        Me.Controls.Add(Me.LbVersion)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "splashscreen"
        Me.Opacity = 0.9R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scorched Earth Dynamic Campaign System"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
