''' <summary>
''' Development Credits (Help menu): the version and the credit and licence lines the splash
''' screen carries. OK, Escape and the close box close it.
''' </summary>
Public Class frmTabCredits
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblCredits As Label
    Friend WithEvents cmdOK As Button

    ''' <summary>
    ''' Builds the whole layout in code; the sizes place the label over y 12 to 122, above the
    ''' button.
    ''' </summary>
    Public Sub New()
        lblCredits = New Label
        cmdOK = New Button

        lblCredits.Location = New Point(12, 12)
        lblCredits.Size = New Size(416, 110)
        lblCredits.TextAlign = ContentAlignment.MiddleCenter
        lblCredits.Name = "lblCredits"
        ' The version line comes first, then the credit and licence lines, centred in the label.
        lblCredits.Text = basCfg.StrDCSVersion & vbNewLine & vbNewLine & _
                          "Produced by the FENDALIA Development Team 2004-2011" & vbNewLine & vbNewLine & _
                          "FENDALIA is an open source project distributed under GNU Public License." & vbNewLine & _
                          "http://campaign-project.example/"

        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        ' Centred horizontally: 176 + 88 / 2 = 220, half of the 440-wide client area.
        cmdOK.Location = New Point(176, 132)
        cmdOK.Size = New Size(88, 26)
        cmdOK.Name = "cmdOK"

        Me.ClientSize = New Size(440, 170)
        Me.Controls.Add(lblCredits)
        Me.Controls.Add(cmdOK)
        ' With both AcceptButton and CancelButton set to the OK button, Enter and Escape close the
        ' form with DialogResult.OK, as the button's click does.
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdOK
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Development Credits"
        Me.Name = "frmTabCredits"
    End Sub

End Class
