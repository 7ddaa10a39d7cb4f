Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
