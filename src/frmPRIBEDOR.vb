''' <summary>
''' The program's message box: basMess.MessageBox shows its text here (default instance
''' frmPRIBEDOR). OK, Enter, Escape and the close box all close it.
''' </summary>
Public Class frmPRIBEDOR
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMessage As TextBox
    Friend WithEvents cmdOK As Button

    Public Sub New()
        txtMessage = New TextBox
        cmdOK = New Button

        txtMessage.Multiline = True
        txtMessage.ReadOnly = True
        txtMessage.ScrollBars = ScrollBars.Vertical
        txtMessage.BorderStyle = BorderStyle.None
        txtMessage.BackColor = SystemColors.Control
        txtMessage.Location = New Point(12, 12)
        txtMessage.Size = New Size(416, 120)
        txtMessage.TabStop = False
        txtMessage.Name = "txtMessage"

        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.Location = New Point(176, 142)
        cmdOK.Size = New Size(88, 26)
        cmdOK.Name = "cmdOK"

        Me.ClientSize = New Size(440, 180)
        Me.Controls.Add(txtMessage)
        Me.Controls.Add(cmdOK)
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdOK
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = basCfg.LIB_TITLE_MSGBOX
        Me.Name = "frmPRIBEDOR"
    End Sub

    ''' <summary>
    ''' Shows strMessage under the current title and waits until the user closes the box.
    ''' </summary>
    Public Sub PRIBEDOR(ByVal strMessage As String)
        txtMessage.Text = strMessage
        Me.ShowDialog()
    End Sub

End Class
