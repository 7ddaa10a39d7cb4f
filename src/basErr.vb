Option Strict Off
Option Explicit On

''' <summary>
''' Holds the cumulative error bit mask of the last check and the tests against it; every check runs
''' against one User entry, chosen by item.
''' </summary>
Module basErr

    'Ref 3.1B&Up MODULE INFORMATION___________________________________________
    ' 10/09/2007    Creation.
    '__________________________________________________________________________

    '   Purpose:     This module contains error handling routines.

    'Ref 3.1B&Up ABOUT ERROR MANAGMENT PROCEDURES_____________________________
    'Ref 3.1B&Up ___________DESCRIPTION______________________________________
    'The CheckError procedure will inspect specific areas of the library
    'and setup error flags if necessary.  It's called by the
    'MDIFormLoad and the SaveOptions procedures.  
    'SEEE BUILD PROCEDURE FOR THE ERROR MESSAGE STRING isn't good idea
    'then if there flags, when ADD more error the order number change
    'and USER HAVE PROBLEM when UPDATE LIBRARY. 
    'NOTE: The errors are cumulative.
    'Ref 3.1B&Up ___________REMARKS procedure CheckError: _____________________
    '2010.02.10  'Campaign initialized?:  Also allow for the absence of RecSecStatus.
    '2010.02.09  Removed check for 'Campaign initialized?
    '2010.02.08  Changed cause of error from scheduled mission file error to table not found.
    '2010.02.08  Used consts for errors instead of numbers.
    '2005-09-01  VWF-1.00  Check if Replace() is supported.
    '2005-09-01  Remove check for Replace() support, not optional in VB6.
    '2005-08-25  VWF-1.00  Corrected default error string.
    '2005-05-02  VWF-1.00  Support TrackTimeDisplay Case 2.
    '2005-04-20  VWF-1.00  Updated default error strings.
    '2005-04-20  VWF-1.00  Enumerate error flags in a constant.
    '2005-02-096  Activate error flag bit for RecSecStatus.
    '2005-02-01  Activate error flag bit for lost MOOSE beta lib.
    '2005-01-23  'Campaign building done?

    'Ref 3.1B&Up ___________SOMETHING ABOUT VARIABLES USED____________________
    'The NError variable is a bit mask of error conditions.  If "ANDed"
    'with a corresponding decimal constant, it can determine if a particular
    'flag is set.  If no error flag is set, NError will be zero.

    Public NError As Integer '   Cumulative error flag.

    ''' <summary>
    ''' Each flag is a power of two, so each has its own bit and several can be added into one
    ''' Integer. For example, no log file (2) plus no mission folder (4) gives 6, and 6 And 4
    ''' &lt;&gt; 0 shows the folder flag. Adding the same flag twice would carry into the next bit,
    ''' so each check adds a flag at most once per run.
    ''' </summary>
    Public Const N_NoErr As Integer = 0 '   No error flag, default.
    'VWF-1.00:  Enumerate error flags in a constant. 2005-04-20
    'Ref 3.1B&Up Set an integer variable with added constant for a flag.
    'Ref 3.1B&Up To test for that condition, AND the variable with t6he constant for the flag.    
    'Ref 3.1B&Up Do NOT use BINARY constant, use DECIMAL constant instead. (REMEMBER vbDECIMAL and vbBINARY in Intl are set as 0 (zero) so can't us like TEST=0 
    Public Const N_NoFolderGame As Integer = 2 ^ 0     '   No IL2 folder (Bit     0).
    Public Const N_NoFileLog As Integer = 2 ^ 1     '   No LOG file (Bit     1).
    Public Const N_NoFolderMis As Integer = 2 ^ 2     '   No missions folder (Bit     2).
    ''' <summary>
    ''' No caller here asks for this check directly; checkDbConnect sets this bit together with
    ''' N_NoConnectDb when the database is missing.
    ''' </summary>
    Public Const N_NoFoundDb As Integer = 2 ^ 3     '   No Access 97 db (Bit     3).
    Public Const N_NoConnectDb As Integer = 2 ^ 4     '   No connection or NOT FOUND (Bit     4).
    Public Const N_NoCampaign As Integer = 2 ^ 5     '   No campaign init (Bit     5).

    '   Default error strings.
    Public Const TXT_NoErr As String = "NO ERROR" '   No error.
    ''' <summary>
    ''' Each failing check overwrites LibErrorStatus, so only the text of the last failing check in
    ''' the run is kept.
    ''' </summary>
    Private Const TXT_NoFileLog As String = "NO LOG FILE" '   No LOG file.
    Private Const TXT_NoFolderMiss As String = "NO MISSION FOLDER" '   No mission folder.
    Private Const TXT_NoFoundDb As String = "NO FOUND MS ACCESS DB"
    Private Const TXT_NoConnectDb As String = "NO DB CONNECTION OR NOT FOUND" '   No db connection.
    Private Const TXT_N_NoCampaign As String = "NO CAMPAIGN INIT" '   No campaign.


    '   ErrorRoutine string builder constants.
    Private Const CHAR_SeparateFor_BuildErrorStr As String = " - " 'Was " -- " later changed to  " - ".

    'Cumulative error flags of the last check.
    Private statusError As Integer

#Region "SUBROUTIENS AND FUNCTIONS"
#Region "MEMBER"
    '-----------------------------------------------------------------------------------------------------------------------------
    '               Sub/Funs   PUBLIC
    '-----------------------------------------------------------------------------------------------------------------------------

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'This procedure Is called from the main form LOAD And saveOptions
    Public Sub SearchIfThereAreErrorsAndPostMessage(ByVal item As Integer, ByVal postMessageOnForm As Boolean, ByRef str As String)

        ' Reset so that flags from an earlier run do not carry over; all the Is...Exist functions
        ' read this value.
        statusError = 0

        'Assume there are no faults.
        User(item).LibErrorStatus = TXT_NoErr

        'Check for specific errors.

        checkError(item, N_NoFileLog)

        ' checkGameLogFileFolder and checkMisFolder read the N_NoFolderGame bit of statusError as
        ' it stands at this point in the run.
        checkError(item, N_NoFolderMis)

        checkError(item, N_NoConnectDb)

        ' This must stay after the connection check: checkDbCampaignStatus calls IsDbConnectExist,
        ' which reads the bits that check has just added to statusError.
        checkError(item, N_NoCampaign)

        If postMessageOnForm Then

            ' The message is built only on request; str is passed by reference and receives the
            ' text.
            basMess.BuildMessageError(item, str)

        End If

    End Sub

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'It builds error message sending the warning.
    Public Sub BuildErrorStr(ByVal textError As String, ByRef strError As String, ByRef lineNum As Integer)

        ' Only interactive runs build text. Command-line runs leave strError and lineNum
        ' unchanged, and a RunBy of 0 matches neither case. Blank or all-space text is skipped and
        ' does not advance lineNum.
        Select Case basLog.RunBy

            Case basLog.RunBy_User

                'List the items in a numbered list for easy coorelation to the tips for
                'resolving the errors.
                'Changed the separator to '-' from '--' because the double dash caused an
                'XHTML validation error.
                'VWF-1.00  Removed 40 spaces in front of the label, 2005-04-20
                If Trim(textError) <> "" Then

                    ' A lineNum of -2 marks a heading: the text is indented 40 spaces, framed by
                    ' dashes, and the counter is left unchanged.
                    If lineNum = -2 Then

                        strError = strError & vbNewLine 'VWF-1.00
                        strError &= Space(40) & "----  " & textError & "  ----"

                    Else

                        ' The counter is incremented before use and shown as lineNum + 1. Starting
                        ' from -1, the first item is "1 - text" with no leading newline, and the
                        ' next is "2 - text" on a new line.
                        lineNum += 1

                        If lineNum > 0 Then

                            strError &= vbNewLine

                        End If

                        strError &= CStr(lineNum + 1) & CHAR_SeparateFor_BuildErrorStr
                        strError &= textError

                    End If

                End If

            Case basLog.RunBy_Command

                'Ref 3.1B&Up There is nothing to do!
                'Ref 3.1B&Up Command line version does not advance a mission so no need error checking

        End Select

    End Sub

    'Ref 6.3.08 Improve speed for statusError variable
    Public Function IsDbFileExist(ByVal item As Integer) As Boolean

        ' The result depends only on the bits left by the last run of
        ' SearchIfThereAreErrorsAndPostMessage, not on item. Before any run statusError is 0, so
        ' every test reports True.
        Return If((statusError And N_NoFoundDb) <> 0, False, True)

    End Function

    'Ref 6.3.08 Improve speed for statusError variable
    Public Function IsDbConnectExist(ByVal item As Integer) As Boolean

        ' This bit is also set when the database file is missing, because checkDbConnect adds both
        ' database bits in that case.
        Return If((statusError And N_NoConnectDb) <> 0, False, True)

    End Function

    'Ref 6.3.08 Improve speed for statusError variable
    Public Function IsDbCampaignExist(ByVal item As Integer) As Boolean

        Return If((statusError And N_NoCampaign) <> 0, False, True)

    End Function

    Public Function IsIL2InstallFolderExist(ByVal item As Integer) As Boolean
        Return If((statusError And N_NoFolderGame) <> 0, False, True)
    End Function

    Public Function IsLogFileFolderExist(ByVal item As Integer) As Boolean
        Return If((statusError And N_NoFileLog) <> 0, False, True)
    End Function

    Public Function IsMisFolderExist(ByVal item As Integer) As Boolean
        Return If((statusError And N_NoFolderMis) <> 0, False, True)
    End Function


#End Region
#Region "PRIVATE"
    '-----------------------------------------------------------------------------------------------------------------------------
    '               Sub/Funs   PRIVATE
    '-----------------------------------------------------------------------------------------------------------------------------

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'Check for several different specific errors
    Private Sub checkError(ByVal item As Integer, ByVal whatError As Integer)

        'The subroutine functions to determine error conditions
        'and set appropriate flags.  It then sets a status line.
        'It's called by the MDIFormLoad and SaveOptions procedures.
        NError = N_NoErr

        ' NError is reset above, so each call contributes only the bits of the one check it runs.
        ' Because those bits are distinct, the addition below acts like Or.
        Select Case whatError
            Case N_NoFileLog 'No LOG file (Bit     1)
                If checkGameLogFileFolder(item, True) = False Then
                    User(item).LibErrorStatus = TXT_NoFileLog
                End If

            Case N_NoFolderMis 'No misson folder (Bit     2)
                If checkMisFolder(item, True) = False Then
                    User(item).LibErrorStatus = TXT_NoFolderMiss
                End If

            ' Both database flags share one check; the caller asks only for N_NoConnectDb.
            Case N_NoFoundDb, N_NoConnectDb 'No Access 97 db (Bit     3), no db connection (Bit     4).
                If checkDbConnect(item, True) = False Then
                    User(item).LibErrorStatus = TXT_NoConnectDb
                End If

            Case N_NoCampaign 'No campaign init (Bit     5).
                If checkDbCampaignStatus(item, True) = False Then
                    User(item).LibErrorStatus = TXT_N_NoCampaign
                End If
        End Select

        ' Adds only the bits raised by this check, since NError was cleared at the top.
        statusError += NError

        'Ref 3.1B&Up No errors will be zero.
        If statusError = N_NoErr Then
            ' Restores the "NO ERROR" text whenever no bit has been raised so far in this run.
            User(item).LibErrorStatus = TXT_NoErr
        End If

    End Sub

    '2010.01.26  Try connecting to the MySQL 4.1 database.
    '2010.01.25  Confirm existence of the Microsoft Access 97 .mdb file before using it.
    'Ref 3.1B&Up Retorna "True" if Dbfile createdd & connected else False
    Private Function checkDbConnect(ByVal item As Integer, ByVal addingError As Boolean) As Boolean

        Dim rv As Boolean = False

        'Only try to connect if there is a connection string specified for one or the other database.

        If (User(item).radioMySQL And Len(Replace(User(item).txtMySQLServer, "undefined", "")) > 0 And Len(Replace(User(item).txtMySQLDatabase, "undefined", "")) > 0) Or (User(item).radioMSAccess And Len(Replace(User(item).txtDBLoc, "undefined", "")) > 0) Then

            'Microsoft Access 97 .mdb file must exist to connect.
            If User(item).radioMSAccess AndAlso Not IO.File.Exists(Trim(User(item).txtDBLoc)) Then

                ' A missing .mdb file sets both bits, so IsDbConnectExist is False and the
                ' campaign check adds N_NoCampaign without opening the database.
                If addingError Then

                    'noFoundDb
                    NError = NError + N_NoFoundDb
                    'noConnectDb
                    NError = NError + N_NoConnectDb

                End If

            Else

                ' Any open shared connection is closed before testing. A TestDBconnection result
                ' of 1 is treated as failure.
                CloseDBConnection()

                'test connection to the userDB

                If TestDBconnection(item, BuildConnectionString(item), True) = 1 Then

                    If addingError Then

                        'noConnectDb
                        NError = NError + N_NoConnectDb

                    End If

                Else

                    rv = True

                End If

            End If

        Else

            ' With no MySQL server and database name, or no Access file path, left after
            ' "undefined" is stripped, the database counts as both not found and not connected.
            If addingError Then

                'noFoundDb
                NError = NError + N_NoFoundDb
                'noConnectDb
                NError = NError + N_NoConnectDb

            End If

        End If

        Return rv

    End Function

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'Check if there is a campaign already initialied and in wich staus the last time is started Il2 with this library
    Private Function checkDbCampaignStatus(ByVal item As Integer, ByVal addingError As Boolean) As Boolean

        Dim rv As Boolean = False

        ' Set first, so every exit path that does not reach a Sector_Status row leaves the
        ' campaign uninitialized with status NoInit.
        User(item).IsCampaignInitialized = False
        User(item).StrCycleStatus = basMain.CYCLE_NO_INIT

        'if the DBFile it's not in machine or is not connected return False
        If Not IsDbConnectExist(item) Then

            'noCampaign
            If addingError Then NError += basErr.N_NoCampaign
        Else

            Dim rsCampaign As New ADODB.Recordset
            Dim rsSectorStatus As New ADODB.Recordset

            ' Closes and reopens the connection before the recordsets below are opened on it.
            modDB.CloseDBConnection()

            'Ref 3.1B&Up Open the database for use in mission file analysis.
            If OpenDBConnection(item) = False Then

                ' If the connection cannot be opened, the function returns False and adds
                ' N_NoCampaign.
                If addingError Then NError += basErr.N_NoCampaign
                Return False

            End If

            Dim strSQL As String = "SELECT * FROM MissionData ORDER BY Mis_Nbr"
            modDB.openDBRecordset(item, rsCampaign, strSQL)

            ' An empty MissionData table means no campaign, and N_NoCampaign is added.
            If rsCampaign.EOF Then

                'noCampaign
                If addingError Then NError += basErr.N_NoCampaign
            Else
                ' Host and theatre come from the first row by Mis_Nbr; map, time and date come
                ' from the last row, which has the highest Mis_Nbr.
                User(item).TxtHost = rsCampaign.Fields("Host").Value
                User(item).TxtTheatre = rsCampaign.Fields("Theatre").Value

                rsCampaign.MoveLast()
                User(item).strLoadedSector = rsCampaign.Fields("Map").Value
                User(item).MisTime = rsCampaign.Fields("Mis_Time").Value
                User(item).MisDate = rsCampaign.Fields("Mis_Date").Value

                strSQL = "SELECT * FROM Sector_Status ORDER BY Campaign_Counter"
                modDB.openDBRecordset(item, rsSectorStatus, strSQL)

                ' Only a Sector_Status row marks the campaign initialized, with the status of the
                ' row that has the highest Campaign_Counter. Without such rows the status stays
                ' NoInit even when MissionData has rows.
                If Not rsSectorStatus.EOF Then
                    rsSectorStatus.MoveLast()
                    User(item).StrCycleStatus = rsSectorStatus.Fields("Campaign_Status").Value
                    User(item).IsCampaignInitialized = True

                End If
                rsSectorStatus.Close()

            End If
            rsCampaign.Close()

            rv = True
        End If

        Return rv

    End Function

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'Check if exist IL2 Game path from Reg. If showInfo then show the warning with an messve how theh need to make
    'Ref 3.2.01 Take care of Il2 path without backslash at end, some finite string (need to update if FB has error in register path with msi or other installer Ref 3.2.01.2 (2009/09/22)
    Public Function SearchIL2InstallFolder() As Boolean

        Dim regFBKey As Microsoft.Win32.RegistryKey = Nothing 'Type registry object.
        Dim regUbiSoftKey As Microsoft.Win32.RegistryKey = Nothing 'Type registry object.
        Dim regSoftKey As Microsoft.Win32.RegistryKey = Nothing 'Type registry object.

        Dim success As Boolean = False

        Try
            ' A missing key makes OpenSubKey return Nothing, and the next call on it raises an
            ' exception, which lands in the Catch below.
            regSoftKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(basCfg.StrRegSoftKey)
            regUbiSoftKey = regSoftKey.OpenSubKey(basCfg.StrRegUbiSoftKey)
            regFBKey = regUbiSoftKey.OpenSubKey(basCfg.StrRegFBKey)

            basFiles.strGamePath = CType(regFBKey.GetValue("directory"), String)

        Catch excp As Exception

            'Search Logfile Location or Mission Loading Folde
            'Ref 3.1B&Up this is an alternative if don't find anything in register

            If Len(Replace(basCfg.OptionLogFileGameLocation, basMain.TXT_UNDEFINED, "")) = 0 Then

                'Ref 3.1B&Up OK no local installation so do the folowing.
                Call basMess.MessageBox("There is no local installation of Pacific Fighters+Forgotten Battles." & vbCrLf & "Please use the 'Tools:Options' menu to define default the Logfile and Missions Folder locations.", MsgBoxStyle.Information)

            End If

            ' With no registry entry the function returns False. A message is shown only when no
            ' log file location has been set yet.
            Return success

        Finally

            If regFBKey IsNot Nothing Then regFBKey.Close()
            If regUbiSoftKey IsNot Nothing Then regUbiSoftKey.Close()
            If regSoftKey IsNot Nothing Then regSoftKey.Close()

        End Try

        Try

            'Ref 3.1B&Up Use the registry search results

            If Len(Replace(basCfg.OptionMisGameFolder, basMain.TXT_UNDEFINED, "")) = 0 Then

                Call basMess.MessageBox("A local installation of Pacific Fighters+Forgotten Battles has been detected." & vbCrLf & "This will be used to define default the Logfile and Missions Folder locations." & vbCrLf & "To change these, please use the 'Tools:Options' menu.", MsgBoxStyle.Information)

                ' The game path is joined without a separator, so it must end with a backslash.
                ' These defaults are prefixed in place, so a second call while the mission folder
                ' option is still undefined would prefix the path twice.
                basCfg.StrSEMissionFolder = basFiles.strGamePath & basCfg.StrSEMissionFolder
                basCfg.OptionMisGameFolder = basCfg.StrSEMissionFolder
                ' Only User(0) receives the new defaults.
                User(0).txtMissionFolder = basCfg.OptionMisGameFolder

                basCfg.StrLogfileLocation = basFiles.strGamePath & basCfg.StrLogfileLocation
                basCfg.OptionLogFileGameLocation = basCfg.StrLogfileLocation
                User(0).txtLogFileLocation = basCfg.OptionLogFileGameLocation

            End If

            success = True

        Catch excp As Exception

            Call basMess.MessageBox("basErr.SearchIL2InstallFolder" & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Exclamation)

        End Try

        Return success

    End Function

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'Check if the log file location is defined.
    Private Function checkGameLogFileFolder(ByVal item As Integer, ByVal addingError As Boolean) As Boolean

        Dim rv As Boolean = False

        ' An undefined or blank location is replaced by the configured default unless the game
        ' folder bit is set.
        If Len(Replace(User(item).txtLogFileLocation, basMain.TXT_UNDEFINED, "")) = 0 Then 'RECHECK

            If Not ((statusError And N_NoFolderGame) = N_NoFolderGame) Then 'Ref 6.3.08 RECHECK

                'Ref 3.4.6.13 Removed Line-continuation character (" _").
                User(item).txtLogFileLocation = basCfg.StrLogfileLocation

            End If

        End If

        If Len(GetFolderInString(User(item).txtLogFileLocation)) Then

            rv = True

        Else

            rv = False

            If addingError Then

                NError += N_NoFileLog '   No LOG file.

            End If

        End If

        Return rv

    End Function

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'Check if the mission folder it's defined and exist. 
    'ref 3.1B&Up take a default string is undefined and the default folder is Mi ssions if this folder exist
    'VWF-1.00  Rename function for clarity.
    '6.3.11 Check for the existence of the folder on the file system, not in the database.
    Private Function checkMisFolder(ByVal item As Integer, ByVal AddingError As Boolean) As Boolean

        Dim rv As Boolean = False

        ' An undefined or blank folder is replaced by the configured default unless the game
        ' folder bit is set.
        If Len(Replace(User(item).txtMissionFolder, basMain.TXT_UNDEFINED, "")) = 0 Then 'RECHECK

            If (statusError And N_NoFolderGame) <> N_NoFolderGame Then 'Ref 6.3.08 RECHECK

                'Ref 3.1B&Up Input line continuation character (" _") removed. 2005-11-18
                User(item).txtMissionFolder = basCfg.StrSEMissionFolder

            End If

        End If

        ' "undefined" is stripped before the test, so an undefined folder becomes an empty path,
        ' which Directory.Exists reports as missing.
        If Not System.IO.Directory.Exists(Replace(User(item).txtMissionFolder, "undefined", "")) Then

            rv = False

            If AddingError Then

                NError += N_NoFolderMis '   No misson folder.

            End If

        Else

            rv = True

        End If

        Return rv

    End Function
#End Region
#End Region

End Module
