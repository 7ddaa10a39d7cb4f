''' <summary>
''' Confirmation before all campaign data is removed (frmMain.FlushDatabase). The caller reads
''' Tag after ShowDialog: basMain.CMD_OK when the user confirms, basMain.CMD_FALSE on every other
''' way out (Cancel, Escape, the close box).
''' </summary>
Public Class frmFlushDatabase
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblQuestion As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Public Sub New()
        lblQuestion = New Label
        cmdOK = New Button
        cmdCancel = New Button

        lblQuestion.Location = New Point(12, 12)
        lblQuestion.Size = New Size(376, 70)
        lblQuestion.Name = "lblQuestion"
        lblQuestion.Text = "Remove all campaign data from the selected database?" & vbNewLine & vbNewLine & _
                           "The campaign cannot be recovered; a new campaign starts with a new Host Name."

        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.Location = New Point(108, 92)
        cmdOK.Size = New Size(88, 26)
        cmdOK.Name = "cmdOK"

        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.Location = New Point(204, 92)
        cmdCancel.Size = New Size(88, 26)
        cmdCancel.Name = "cmdCancel"

        Me.ClientSize = New Size(400, 130)
        Me.Controls.Add(lblQuestion)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.AcceptButton = cmdCancel
        Me.CancelButton = cmdCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Flush Database"
        Me.Name = "frmFlushDatabase"
    End Sub

    ''' <summary>
    ''' Each showing starts refused, so every way out but OK leaves basMain.CMD_FALSE.
    ''' </summary>
    Private Sub frmFlushDatabase_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.Tag = basMain.CMD_FALSE
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Me.Tag = basMain.CMD_OK
    End Sub

End Class
