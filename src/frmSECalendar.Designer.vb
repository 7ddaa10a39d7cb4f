<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSECalendar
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents contMonthCalendar As System.Windows.Forms.MonthCalendar
    Friend WithEvents cmdSetDate As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSECalendar))
        Me.contMonthCalendar = New System.Windows.Forms.MonthCalendar
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSetDate = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'contMonthCalendar
        '
        Me.contMonthCalendar.BackColor = System.Drawing.SystemColors.Info
        Me.contMonthCalendar.CalendarDimensions = New System.Drawing.Size(3, 2)
        Me.contMonthCalendar.ForeColor = System.Drawing.SystemColors.MenuText
        Me.contMonthCalendar.Location = New System.Drawing.Point(16, 72)
        Me.contMonthCalendar.MaxDate = New Date(1960, 12, 31, 0, 0, 0, 0)
        Me.contMonthCalendar.MaxSelectionCount = 1
        Me.contMonthCalendar.MinDate = New Date(1903, 12, 17, 0, 0, 0, 0)
        Me.contMonthCalendar.Name = "contMonthCalendar"
        Me.contMonthCalendar.ShowToday = False
        Me.contMonthCalendar.ShowTodayCircle = False
        Me.contMonthCalendar.TabIndex = 1
        Me.contMonthCalendar.TitleBackColor = System.Drawing.SystemColors.AppWorkspace
        Me.contMonthCalendar.TitleForeColor = System.Drawing.SystemColors.Info
        Me.contMonthCalendar.TodayDate = New Date(1942, 9, 1, 0, 0, 0, 0)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(528, 56)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'cmdSetDate
        '
        Me.cmdSetDate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdSetDate.Location = New System.Drawing.Point(439, 378)
        Me.cmdSetDate.Name = "cmdSetDate"
        Me.cmdSetDate.Size = New System.Drawing.Size(101, 32)
        Me.cmdSetDate.TabIndex = 3
        Me.cmdSetDate.Text = "Use This Date"
        '
        'frmSECalendar
        '
        Me.AcceptButton = Me.cmdSetDate
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(578, 415)
        Me.Controls.Add(Me.cmdSetDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.contMonthCalendar)
        Me.ForeColor = System.Drawing.SystemColors.Info
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSECalendar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scorched Earth DCS: Campaign Date Selection"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
