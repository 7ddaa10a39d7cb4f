''' <summary>
''' Message box whose title the callers set through Text (modMissionAnalyzer.vb sets the
''' analysis title and resets it to basCfg.LIB_TITLE_MSGBOX). It is the program's message box
''' (frmPRIBEDOR) under another name.
''' </summary>
Public Class frmSEMB
    Inherits frmPRIBEDOR

    ''' <summary>
    ''' Shows strMessage under the current title. Like basMess.MessageBox it shows only when the
    ''' program runs for a user (basLog.RunBy_User); other runs pass on without waiting.
    ''' </summary>
    Public Sub SEMB(ByVal strMessage As String)
        If basLog.RunBy <> basLog.RunBy_User Then Exit Sub
        PRIBEDOR(strMessage)
    End Sub

End Class
