Option Explicit On
Option Strict Off

Imports Microsoft.Win32

''' <summary>
''' The streams opened here are stored in modMissionAnalyzer.srLogMA and srMissionMA and stay open
''' until CloseLogFile or CloseMissionFile is called.
''' </summary>
Module basFiles

    'Ref 3.1B&Up MODULE INFORMATION___________________________________________
    ' 2005-12-20    Creation.
    '__________________________________________________________________________

    '   Purpose:     This module contains procedures associated with mission
    '                files.

    '__________________________________________________________________________
    'Ref 3.1B&Up MISSION FILENAME TREE AND MISSION STATUS SAMPLE
    '   A)  Absolute path and filename of mission:
    '       c:\Program files\Il-2 FB\missions\test\mytest1.mis
    '   B)  Extract Mission Name: mytest
    '   C)  Path and Filename from track file:
    '       missions/test/mytest1.mis.trk
    '   D)  Extracted actual mission filename: mytest1
    '   E)  Must be located at least one file: .mis
    '   F)  Isn't FORGED flag: *_forged.msnAC_Type=0
    '       [MAIN]
    '           MAP Map\1\map.ini
    '           player Player 36
    '           actor Stationary.ImmovableObject
    '           TIME 8
    '           DATE 10 May 1941
    '       [Stationary]
    '           [0]
    '               Type British1.LightHouse
    '               Country gb
    '               X 7014.27
    '               Y 73650.8
    'Ref 3.2.04.02   Removed use of absoluteMissionFileName because it's the same as the global variable StrAbsoluteMissionFileName
    ' 2005-11-16    Remove [MAIN] BornPlace and any preceding semicolon entry.
    ' 2005-09-30    Add defect note.
    ' 2005-09-02    Corrected capturing of BornPlace.
    ' 2005-09-02    Capture [MAIN] BornPlace.
    'Ref 3.1B&Up 2005-08-10    Use MsnStub.
    'Ref 3.1B&Up 2005-02-02    Use CheckBaseDirectory().
    '   G)  Extract mission status from combatReport section of:  
    '       {mission name}_combatReport.ini = Section "COMBAT_REPORT"
    '       [COMBAT_REPORT]
    '       Time = "incorrect"
    '       CloudCover = "60"
    '       RainIntense = "2"
    '       Result = "NEITHER"
    '       FriendlyCasualties.Aircraft.Damaged = "0"
    '       FriendlyCasualties.Aircraft.Destroyed = "0"
    '       FriendlyCasualties.Personnel.Wounded = "0"
    '       FriendlyCasualties.Personnel.Killed = "0"
    '       EnemyCasualties.Aircraft.Damaged = "0"
    '       EnemyCasualties.Aircraft.Destroyed = "0"
    '       EnemyCasualties.Personnel.Wounded = "0"
    '       EnemyCasualties.Personnel.Killed = "0"
    'Ref 3.4.6.04       [COMBAT_REPORT] Update combat report values from new head line
    '       WarmGun2 = total number of kills (shotdown)
    '       ENEMY REPORDED = player ENEMY REPORDED
    ' FRIENDLY REPORDED = player FRIENDLY REPORDED
    '   FTLOSTPC = friendly total aircrafts lost(with HOME CRASH)
    ' FTLOSTPCNT = percent players (pilot lives+captured+ wounded) alived
    '   ETLOSTPC = enemy total aircrafts lost(all)
    ' ETLOSTPCNT = percent aircrafts destroyed enemies
    '   FTLOSTAC = friendly total aircrafts lost(with HOME CRASH)
    ' FTLOSTACCNT = percent airrafts alived
    '   ETLOSTAC = enemy total aircrafts lost(all)
    ' ETLOSTACCNT = percent players destroyed
    ' [BombWaypoint]
    '   Bombs_Planes_AiredInMiss
    '   Bombs_Planes_LostInMiss
    '   Bombs_Planes_LostInMiss_e
    '   Buildings_DestroyedInMiss
    '   Scenery_DestroyedInMiss
    '   Scenery_DestroyedInMiss = "0"
    '   [StaticObject.Structures_DestroyedInMiss] = "0"
    '   [StaticObjet.Scenery_DestroyedInMiss] = "0"
    ' BOMB TARGETS
    '   [GroundObjects.Structures.Bombs_LaunchedInMiss.x] = "0"
    '   [GroundObjects.Scenery.Bombs_LaunchedInMiss.x] = "0"
    '   [GroundObjects.Convoy.Bombs_LaunchedInMiss.x] = "0"
    ' ROCKET TARGETS
    '   [GroundObjects.Structures.Rockets_LaunchedInMiss.x] = "0"
    '   [GroundObjects.Scenery.Rockets_LaunchedInMiss.x] = "0"
    '   [GroundObjects.Convoy.Rockets_LaunchedInMiss.x] = "0"
    ' FUNCTIONING DAMAGED NUMBERS
    '   [GroundObjects.Structures.Functioning_Damaged.x] = "0"
    '   [GroundObjects.Scenery.Functioning_Damaged.x] = "0"
    '   [GroundObjects.Convoy.Functioning_Damaged.x] = "0"
    ' DESTROYED NUMBERS   
    '   [GroundObjects.Structures.Destroyed.x] = "0"
    '   [GroundObjects.Scenery.Destroyed.x] = "0"
    '   [GroundObjects.Convoy.Destroyed.x] = "0"
    '
    '   [WeaponWaypoint]
    '       Just list like for bombs
    '   [AiWaypoint]
    '       Just list like for bombs
    '   [StaticObject] = "nnn"
    '   [TeleportWaypoint]
    '       Just list like for bombs
    '   [_some_other_filtered_category]

    '   H)  Backup FlightData file before overwritten with local copy

    Public StrMissionFileName As String
    Public StrMissionName As String
    Public StrAbsoluteMissionFileName As String
    Public strMissionTemplateFileName As String
    Public strPropertiesTemplateFileName As String
    ''' <summary>
    ''' Set by SearchIL2InstallFolder from the registry; also used as the starting folder of the
    ''' file dialog.
    ''' </summary>
    Public strGamePath As String
    Public strFileName As String
    Public strFile As String

    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '               LOGFILE PROCEACE
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    'This procedure opens the LOG file and finds the last mission played.
    Public Function OpenLogFile(ByVal item As Integer) As Integer

        'noFileLog
        Dim stringOfDB As String 'ref 3.1B&UP  composed by name of location ad name of file
        Dim strTime As String
        Try

            ' Return codes: N_NoErr on success, N_NoFolderGame when the log file does not exist,
            ' N_NoFileLog when no mission line is found, and 3 when an exception occurs.
            OpenLogFile = basErr.N_NoErr

            ' For an uninitialized campaign no log is opened, and CloseLogFile skips closing under
            ' the same condition. The name is the template file name after its last backslash or slash.
            If User(item).IsCampaignInitialized = False Then

                StrMissionName = Mid(basFiles.strMissionTemplateFileName, InStrRev(Replace(basFiles.strMissionTemplateFileName, "/", "\"), "\") + 1)

            Else

                stringOfDB = User(item).txtLogFileLocation
                strFileName = stringOfDB

                If System.IO.File.Exists(stringOfDB) Then

                    modMissionAnalyzer.srLogMA = System.IO.File.OpenText(stringOfDB)

                Else

                    OpenLogFile = basErr.N_NoFolderGame
                    Exit Function

                End If

                'Read the LOG file until the current mission filename is located.

                StrMissionFileName = Nothing

                Dim S As String
                Dim sSplit() As String

                'Pass through Log file search mission name finale.
                While modMissionAnalyzer.srLogMA.Peek <> -1

                    ' Each matching line overwrites the previous values, so after the loop they
                    ' describe the last mission started in the log. Track playbacks (.TRK) and
                    ' quick missions are skipped, case-insensitively.
                    S = modMissionAnalyzer.srLogMA.ReadLine

                    'sample mission line in Log file for mission access for DB
                    'Aug 03 15:09:25 BC4BF000]  Mission: Coarse_Rebellion_v2/net/Coarse_Rebellion_v2.mis is Playing
                    'VWF-1.00 2004-11-10 modified to handle more log lines from alternate mission versions and find the correct log file name.
                    'Ref 3.4.6.11 Modified to handle more log lines from alternate mission versions and find the correct log file name.
                    If InStr(S, "] Mission: ") <> 0 And InStr(UCase(S), ".TRK") <= 0 And InStr(UCase(S), " QUICK/") <= 0 Then

                        ' 9 is the length of "Mission: ". For example, "[12:00:00 PM] Mission:
                        ' net/x.mis is Playing" gives "net/x.mis", then the name "x.mis" and the
                        ' start time "12:00:00 PM". A matching line without " is Playing" passes a
                        ' length of -1 to Left, which raises an exception and ends in the Catch
                        ' with code 3.
                        StrMissionFileName = Mid(S, InStr(S, "Mission: ") + 9)

                        'VWF-1.00 2004-11-10 VWF-1.05 v1.04
                        StrMissionFileName = Left(StrMissionFileName, InStr(StrMissionFileName, " is Playing") - 1)

                        'Ref 3.4.6.11 Isolate mission name for comparison checks.
                        StrMissionName = Mid(StrMissionFileName, InStrRev(StrMissionFileName, "/") + 1)

                        ' The first piece before "]" is the bracketed time; dropping its first
                        ' character removes the "[".
                        sSplit = Split(Trim(S), "]")
                        'Ref 3.4.6.00 Remove the "[" prefix from the log time start.
                        modMissionAnalyzer.strMissionCommencement = Mid(sSplit(0), 2)

                        ' The whole line is kept so that the second pass can find it again.
                        strTime = S

                    End If

                End While


                ' In VB, comparing a String to Nothing with = is also True for an empty string.
                If StrMissionFileName = Nothing Then 'VWF-1.00 2005-02-12 Nothing works for strings.

                    OpenLogFile = basErr.N_NoFileLog

                    'Ref 3.4.6.23 Always close the log file.
                    CloseLogFile(item)

                    Exit Function

                Else

                    S = Nothing

                    'Read the LOG file again until the last mission line is found.

                    'Close log file and reopen it RECHECK
                    modMissionAnalyzer.srLogMA.Close()
                    ' Reopened so that reading starts again from the first line. The loop below
                    ' leaves the stream open and positioned just after the last mission line.
                    modMissionAnalyzer.srLogMA = System.IO.File.OpenText(stringOfDB)

                    Dim ccc As Integer = 0
                    'RECHECK
                    While InStr(S, strTime) <= 0

                        S = modMissionAnalyzer.srLogMA.ReadLine()

                        ccc = ccc + 1

                    End While

                End If

            End If

        Catch excp As Exception
            Call basMess.MessageBox("basFiles.subOpenLogFile: " & CStr(Err.Number) & " " & Err.Description & ". File closed.", MsgBoxStyle.Critical)

            OpenLogFile = 3
            CloseLogFile(item)
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the played mission name matches the Filename of the newest Built
    ''' Sector_Status row, or when the cycle status is not Built; otherwise it returns 1, which an
    ''' exception also leaves.
    ''' </summary>
    Public Function CheckMissionFilename(ByVal item As Integer) As Integer
        Dim rstCampaign As New ADODB.Recordset
        Dim strSQL As String

        Try
            CheckMissionFilename = 1
            Dim strLastMission As String = ""

            'Ref 4.1.11 Select maximum Campaign_Counter record NOT just the next one!!!
            strSQL = "SELECT * FROM Sector_Status WHERE Campaign_Status='Built' ORDER BY Campaign_Counter DESC;"
            'Ref 4.1.11 Allow comparing the read filename from the trk file to the db's last mission where status = 'Built'
            'so, find the most recent mission for this campaign mission.

            'Ref 3.2.02  Test if the campaign has been built yet.
            openDBRecordset(item, rstCampaign, strSQL)

            ' With no Built row, strLastMission stays empty, so a cycle in Built status returns 1.
            If rstCampaign.EOF Then
                'Built campaign not yet exist!
            Else

                strLastMission = rstCampaign.Fields("Filename").Value

                'Ref 3.2.02 Added this test.
            End If

            rstCampaign.Close()

            If strLastMission = StrMissionName Or User(item).StrCycleStatus <> "Built" Then
                CheckMissionFilename = 0 'Ref 4.1.11 Allow repeating the same mission file some times.

            End If

        Catch excp As Exception
            Call basMess.MessageBox("basFiles.CheckMissionFilename: " & CStr(Err.Number) & " " & Err.Description & ". File closed.", MsgBoxStyle.Critical)
        End Try

    End Function

    'Ref 3.1B&Up PROCEDURE DESCRIPTION:_____________________________
    ' To close the LOG FILE optimized for not error if file is not open
    Public Sub CloseLogFile(ByVal item As Integer)

        Try

            ' Closing depends on the same flag that controls opening in OpenLogFile. Any exception
            ' is shown in a message box, not raised.
            If User(item).IsCampaignInitialized Then modMissionAnalyzer.srLogMA.Close()

        Catch excp As Exception
            Call basMess.MessageBox("modMissionAnalyzer.subCloseLogFile: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '               MISSION FILE PROCEACE
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

    Public Function OpenMissionFile(ByVal item As Integer) As Integer

        'noFileMiss
        Try

            OpenMissionFile = basErr.N_NoErr

            If User(item).IsCampaignInitialized = False Then

                ' For an uninitialized campaign the template path is used as it is.
                StrAbsoluteMissionFileName = strMissionTemplateFileName 'RECHECK

            Else

                'Ref 3.2.04.02  Removed use of absoluteMissionFileName because it's the same as the global variable StrAbsoluteMissionFileName
                StrAbsoluteMissionFileName = User(item).txtMissionFolder & "\" & Mid(StrMissionFileName, InStrRev(StrMissionFileName, "/") + 1)

            End If

            ' For an initialized campaign the path is the mission folder plus the part of the log
            ' path after its last "/"; for example, "net/x.mis" gives folder\x.mis.
            If System.IO.File.Exists(StrAbsoluteMissionFileName) Then
                modMissionAnalyzer.srMissionMA = System.IO.File.OpenText(StrAbsoluteMissionFileName)

            Else

                Dim regSoftKey As Microsoft.Win32.RegistryKey 'Type registry object.
                Dim regUbiSoftKey As Microsoft.Win32.RegistryKey 'Type registry object.
                Dim regFBKey As Microsoft.Win32.RegistryKey 'Type registry object.
                Dim strDirectoryName As String
                Dim str1 As String
                ' Fallback: the registry game directory plus "Missions\" plus the full log path
                ' with "/" turned into "\", so subfolders are kept. The directory value must end
                ' with a backslash.
                regSoftKey = Registry.LocalMachine.OpenSubKey("SOFTWARE")
                regUbiSoftKey = regSoftKey.OpenSubKey("Ubi Soft")

                If regUbiSoftKey Is Nothing Then

                    OpenMissionFile = basErr.N_NoFolderGame

                Else

                    regFBKey = regUbiSoftKey.OpenSubKey("IL-2 Sturmovik Forgotten Battles")

                    If regFBKey Is Nothing Then

                        OpenMissionFile = basErr.N_NoFolderGame

                    Else

                        'Look for the mission file in the Missions folder of the game installation.
                        strDirectoryName = CStr(regFBKey.GetValue("directory"))

                        str1 = Replace(StrMissionFileName, "/", "\")

                        If System.IO.File.Exists(strDirectoryName & "Missions" & "\" & str1) Then
                            ' The user's mission folder is replaced by the folder that holds the
                            ' found file, so the next call's folder-plus-name path finds it
                            ' directly.
                            User(item).txtMissionFolder = Left(strDirectoryName & "Missions" & "\" & str1, InStrRev(strDirectoryName & "Missions" & "\" & str1, "\") - 1)
                            modMissionAnalyzer.srMissionMA = System.IO.File.OpenText(strDirectoryName & "Missions" & "\" & str1)

                        Else

                            ' The N_NoFileLog code is also used when the mission file is missing
                            ' from the game folder; srMissionMA is not set in that case.
                            OpenMissionFile = basErr.N_NoFileLog

                        End If

                    End If

                End If

                If regFBKey IsNot Nothing Then regFBKey.Close()
                If regUbiSoftKey IsNot Nothing Then regUbiSoftKey.Close()
                regSoftKey.Close()

            End If

        Catch excp As Exception

            ' Code 3 means an exception, not one of the single-bit flags.
            OpenMissionFile = 3
            Call basMess.MessageBox("modMissionAnalyzer.subOpenMissionFile: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)

        End Try

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    ' To close the MISSION FILE optimized for not error if file is not open
    Public Sub CloseMissionFile()

        Try
            ' Closes whatever srMissionMA holds; if none is open, the exception is shown in a
            ' message box, not raised.
            modMissionAnalyzer.srMissionMA.Close()

        Catch excp As Exception
            Call basMess.MessageBox("modMissionAnalyzer.subCloseMissionFile: " & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

End Module
