' Partial form class that declares only the status label field.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' WithEvents lets other methods handle this label's events with Handles clauses.
    ''' </summary>
    Public WithEvents StatusLabel As System.Windows.Forms.Label
#End Region


End Class
