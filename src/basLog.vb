Option Strict On
Option Explicit On

''' <summary>
''' Tracks who runs the library and writes the command-line run log.
''' </summary>
Module basLog

    'Ref 3.1B&Up MODULE INFORMATION___________________________________________
    ' 2005-12-27    Moved log file creation from WriteToActiveFile to basLog.
    ' 2005-09-14    Fix missing addition sign in set intActiveUser if final count = 0
    ' 2005-08-30    Added WriteToActiveFile to create activeUsers.txt file.
    ' 2005-08-17    Prepare for multiple campaign processing.
    ' 2005-06-14    Add frequency ability to Log.Write().
    ' 2005-02-07    Assume that Access 97 has been replaced by MySQL.
    ' 2003-08-30    Creation.
    '__________________________________________________________________________

    '   Purpose:     This module contains variables and procedures used
    '                to create an activity log

#Region "SHARED SUB"
    'Ref 3.1B&Up MODULE DESCRIPTION_________________________________USED
    ' 2005-12-27    Moved log file creation from WriteToActiveFile to basLog.
    ' 2005-09-13    Clears all counters, not just aircraft.
    ' 2005-06-18    log files MUST be opened for read sharing in WriteToActiveFile.
    ' 2005-06-15    closeClearVariables typo ( )'s
    ' 2005-06-14    Add frequency ability to Log.Write().
    ' 2005-02-10    Closing of clsLog becomes private, shared sub in basLog.
    'Ref 3.1B&Up _______________________________________________________________ARCHIVED

    'Ref 3.1B&Up Log data in selected manner based on user type.
    Public RunBy As Integer
    ''' <summary>
    ''' BuildErrorStr reads RunBy: 1 builds messages for an interactive user, 2 is a command-line
    ''' run. The default of 0 matches neither.
    ''' </summary>
    Public Const RunBy_User As Integer = 1
    Public Const RunBy_Command As Integer = 2

#End Region

#Region "FILE ROUTINE"
    ' Log file routines.

#Region "MEMBER"
    'Ref 3.1B&Up Assign a compatible runBy to the RunBy variable

    Public Sub InitTypeUserForRun(ByVal runByMode As Integer)

        basLog.RunBy = runByMode

    End Sub

    Private CurrentItemForLog As Integer

    'Ref 3.1B&Up Log file routines.
    'Ref 3.1B&Up Logfile handling from Command line.   
    Public Function LogFileCreate(ByVal item As Integer) As Boolean

        ' The index is taken from item. LogFileAddLine uses the same index.
        CurrentItemForLog = item

        If Len(Replace(User(CurrentItemForLog).txtFolderLogFileCommandLine, basMain.TXT_UNDEFINED, "")) = 0 Then

            ' An undefined folder is replaced by the configured default for command-line logs.
            User(CurrentItemForLog).txtFolderLogFileCommandLine = basCfg.StrFolderLogFileForCmdLine

        End If

        Dim ww As System.IO.FileStream

        ' The name is folder, ProfileCode and mission file name joined with no separator, so the
        ' folder must end with a backslash. Append mode creates the file if it is absent, and the
        ' stream is closed at once.
        ww = New IO.FileStream(User(CurrentItemForLog).txtFolderLogFileCommandLine & User(CurrentItemForLog).ProfileCode & basFiles.StrMissionFileName, IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Write)

        ww.Close()

        Return False

    End Function

    'Ref 3.1B&Up Add a line to the command line log file.
    Public Function LogFileAddLine(ByVal strLine As String) As Boolean

        ' Must build the same name as LogFileCreate; if StrMissionFileName changes between calls,
        ' lines go to a different file.
        Dim strAbsoluteLogFilename As String = User(CurrentItemForLog).txtFolderLogFileCommandLine & User(CurrentItemForLog).ProfileCode & basFiles.StrMissionFileName

        'Create FileStream Object
        Dim fs As System.IO.StreamWriter 'Ref 3.1B&Up System.IO.FileStream
        ' Opened in append mode and closed for every line, so the file is never held open between
        ' lines. ASCII encoding writes any non-ASCII character as "?".
        fs = New IO.StreamWriter(strAbsoluteLogFilename, True, System.Text.Encoding.ASCII)

        'Add step-by-step logging Line
        strLine &= vbCrLf
        fs.Write(strLine)
        fs.Close()

        Return False

    End Function
#End Region

#End Region 'shared sub

End Module
