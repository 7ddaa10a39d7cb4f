Option Explicit On
Option Strict Off

Partial Module basFiles

    ''' <summary>
    ''' The folder part of a path, without the last separator ("\" or "/"); "" when the path
    ''' names no folder. basErr tests its length to know whether the log file location is defined.
    ''' </summary>
    Public Function GetFolderInString(ByVal strPath As String) As String
        Dim intPos As Integer = Math.Max(InStrRev(strPath, "\"), InStrRev(strPath, "/"))
        If intPos = 0 Then Return ""
        Return Left(strPath, intPos - 1)
    End Function

End Module
