''' <summary>
''' Confirmation before the missions in progress are removed (frmMain.FlushIP). Same Tag rule as
''' frmFlushDatabase: basMain.CMD_OK on confirm, basMain.CMD_FALSE on every other way out.
''' </summary>
Public Class frmFlushInProgress
    Inherits frmFlushDatabase

    Public Sub New()
        lblQuestion.Text = "Remove the missions in progress (the waypoints of the current mission not yet reached) " & _
                           "from the selected database?"
        Me.Text = "Remove In Progress"
        Me.Name = "frmFlushInProgress"
    End Sub

End Class
