Option Explicit On
Partial Module basMess

'**********************************************
'* FUNCTION: isMessageToWebService
'* DESCRIPTION: Sends a Critical message to the campaign's web service
'*              (cs_Web_Service_URL) instead of showing it. It is the form post of
'*              frmMain.isExecuteWebService with the message in EXCEPTION, for the selected
'*              profile.
'* PARAMETERS:
'* str    : message text
'* RETURN: True when the service took the post
'**********************************************
Public Function isMessageToWebService(ByVal str As String) As Boolean
    Dim wc As New System.Net.WebClient()
    Dim item As Integer = 0

    ' A failure is not reported through MessageBox: a Critical report would come back here.
    Try
        If Not frmMain.TreeView.SelectedNode Is Nothing Then item = frmMain.TreeView.SelectedNode.Index

        wc.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
        wc.UploadString(cs_Web_Service_URL, "POST", "SE_VERSION=" & System.Web.HttpUtility.UrlEncode(StrSEVersion) & _
            "&HOST=" & System.Web.HttpUtility.UrlEncode(User(item).TxtHost) & _
            "&THEATRE=" & System.Web.HttpUtility.UrlEncode(User(item).TxtTheatre) & _
            "&EXCEPTION=" & System.Web.HttpUtility.UrlEncode(str))
        isMessageToWebService = True
    Catch ex As Exception
        isMessageToWebService = False
    End Try
End Function

End Module
