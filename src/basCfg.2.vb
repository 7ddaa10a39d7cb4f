Option Explicit On
Partial Module basCfg

'**********************************************
'* SUB: OpenURL
'* DESCRIPTION: Opens a URL (help, wiki, forums, the splash link) in the desktop's browser.
'*              Mono on Linux finds xdg-open for Process.Start(url) but then throws "Cannot
'*              find the specified file" without running it, so there xdg-open is run itself.
'* PARAMETERS:
'* strURL : the address
'**********************************************
Public Sub OpenURL(ByVal strURL As String)
    Dim psiBrowser As ProcessStartInfo
    If Environment.OSVersion.Platform = PlatformID.Unix Then
        psiBrowser = New ProcessStartInfo("xdg-open", """" & strURL & """")
        psiBrowser.UseShellExecute = False
        Process.Start(psiBrowser)
    Else
        Process.Start(strURL)
    End If
End Sub

End Module
