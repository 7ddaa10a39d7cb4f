' Reads and writes the application's settings in an XML file kept beside the running assembly,
' where every element sits under configuration/appSettings: a general section, an options section,
' and numbered profile sections whose names start with a prefix read from the general section.
' LoadConfigSettings fills the module's public fields from the first two sections, then rebuilds
' the shared User array from profile sections 01, 02 and so on until one is missing;
' OpenAndLoadOneDbSection rereads a single profile. Every public routine loads the file afresh
' from disk, reads or changes the in-memory document through getInnerText and setInnerText, and
' the save routines write the whole document back. LoadConfigSettings must run first, because it
' sets the section prefix and each User entry's ProfileCode, which section names and
' SaveOneDbSection depend on.
#Region "Option"
Option Explicit On
#End Region

#Region "Imports"
Imports System.IO
Imports System.Xml
#End Region

''' <summary>
''' All routines share the module-level LibUsersDbSection prefix and the User array, which is
''' declared outside this module. Each routine builds the same file path and works on its own
''' XmlDocument, so nothing from the file stays open or cached between calls.
''' </summary>
Module basCfg
#Region "Constantes"
    '======================================
    'DEFAULT Config File
    '======================================

    Public Const LIB_TITLE_APPLICATION As String = "SEOW DCS"
    Public Const LIB_TITLE_MSGBOX As String = "SEOW DCS Alert"

    'Name of configuration SECTION in config file
    Public Const MAIN_SECTION_SOLVONEX3 As String = "configuration"
    ''' <summary>
    ''' Every lookup walks the same fixed chain of element names, root configuration, then
    ''' appSettings, then a section, then an item. A file whose root or second level is named
    ''' differently makes every read fail and every write show an error.
    ''' </summary>
    Public Const APP_SECTION_SOLVONEX3 As String = "appSettings"

    ''' <summary>
    ''' These two sections are siblings of the numbered profile sections under appSettings, so the
    ''' profile prefix has to differ from these names or a profile lookup would find them instead.
    ''' </summary>
    Public Const SUB_SECTION_GEN As String = "general"
    Public Const SUB_SECTION_OPT As String = "options"

    'Name of Config File
    Public Const CONFIG_FILE_NAME As String = "\SEOW-DCS-V3.3.10.exe.config"

#End Region

#Region "Variables Globals"

    ' General configuration - 

    Public ViewSplashScreen As Boolean
    ''' <summary>
    ''' These general values, from here down to the command-line folder, are only read from the
    ''' general section by LoadGeneralSection; nothing in this module writes them back.
    ''' </summary>
    Public StrDCSVersion As String
    Public StrSEVersion As String
    Public StrSEMissionFolder As String
    Public StrLogfileLocation As String

    Public StrRegSoftKey As String
    Public StrRegUbiSoftKey As String
    Public StrRegFBKey As String

    Public StrHelpIP As String
    Public StrFAQIP As String
    Public StrForumsIP As String

    Public StrFolderLogFileForCmdLine As String

    ''' <summary>
    ''' The Option values come from the options section. SaveOptionSectionWithOpenFile writes them
    ''' back, and ListAddDbItemInConfigFile copies several of them into a new profile as its
    ''' starting values.
    ''' </summary>
    Public OptionMySQLServer As String
    Public OptionMySQLLogin As String
    Public OptionMySQLPassword As String
    Public OptionMySQLPort As String
    ''' <summary>
    ''' The Boolean options are stored in the file as text such as True or False and are converted
    ''' on the way in and on the way out.
    ''' </summary>
    Public OptionChkCompression As Boolean
    Public OptionChkMySQLTransactions As Boolean
    Public OptionChkExtendedInserts As Boolean
    Public OptionLogFileGameLocation As String
    Public OptionChkOverWriteLogFileGame As Boolean
    Public OptionChkRUProperties As Boolean

    Public OptionMisGameFolder As String

    Public OptionFolderLogFileCmdLine As String

#End Region

#Region "Constantes"

    '======================================
    'CONFIG Variables
    '======================================

    Private Const LIB_libforusersetting As String = "libforusersetting"
    ''' <summary>
    ''' From here on, each constant is the element name of one value inside a section; lookups match
    ''' element names exactly, including case.
    ''' </summary>
    Private Const LIB_StrDCSVersion As String = "StrDCSVersion"
    Private Const LIB_StrSEVersion As String = "StrSEVersion"
    Private Const LIB_StrSEMissionFolder As String = "StrSEMissionFolder"
    Private Const LIB_StrLogfileLocation As String = "StrLogfileLocation"
    ''' <summary>
    ''' Despite its place in this list, this name is looked up inside each profile section, not in
    ''' the general section.
    ''' </summary>
    Private Const LIB_FolderLogFileCmdLine As String = "txtFolderLogFileCmdLine"

    Private Const LIB_RegSoftKey As String = "RegSoftKey"
    Private Const LIB_RegUbiSoftKey As String = "RegUbiSoftKey"
    Private Const LIB_RegFBKey As String = "RegFBKey"
    Private Const LIB_StrHelpIP As String = "StrHelpIP"
    Private Const LIB_StrFAQIP As String = "StrFAQIP"
    Private Const LIB_StrForumsIP As String = "StrForumsIP"

    ''' <summary>
    ''' Looked up in the options section and tied to ViewSplashScreen.
    ''' </summary>
    Private Const LIB_chkSplashScreen As String = "chkSplashScreen"

    Private Const LIB_OptionMySQLServer As String = "OptionMySQLServer"
    Private Const LIB_OptionMySQLLogin As String = "OptionMySQLLogin"
    Private Const LIB_OptionMySQLPassword As String = "OptionMySQLPassword"
    Private Const LIB_OptionMySQLPort As String = "OptionMySQLPort"
    Private Const LIB_OptionChkCompression As String = "OptionChkCompression"
    Private Const LIB_OptionChkMySQLTransactions As String = "OptionChkMySQLTransactions"
    Private Const LIB_OptionChkExtendedInserts As String = "OptionChkExtendedInserts"
    Private Const LIB_OptionLogFileGameLocation As String = "OptionLogFileGameLocation"
    Private Const LIB_OptionChkOverWriteLogFileGame As String = "OptionChkOverWriteLogFileGame"
    Private Const LIB_OptionChkRUProperties As String = "OptionChkRUProperties"
    Private Const LIB_OptionMisGameFolder As String = "OptionMisGameFolder"
    Private Const LIB_OptionFolderLogFileCmdLine As String = "OptionFolderLogFileCmdLine"

    ''' <summary>
    ''' The names from here to the radio and checkbox entries are the items of one profile section.
    ''' LoadOneDbSection, SaveOneDbSection and ListAddDbItemInConfigFile all use them, so renaming
    ''' one changes all three.
    ''' </summary>
    Private Const LIB_Map As String = "libMap"
    Private Const LIB_ErrorStatus As String = "libErrorStatus"
    Private Const LIB_CycleStatus As String = "strCycleStatus"

    Private Const LIB_OverwriteLog As String = "chkOverWriteLog"
    Private Const LIB_RUProperties As String = "chkRUProperties"

    Private Const LIB_DBLoc As String = "txtDBLoc"
    Private Const LIB_LogFileLoc As String = "txtLogFileLocation"
    Private Const LIB_Mis_Folder As String = "txtMissionFolder"

    'radio DB Provider
    Private Const LIB_R_MySQL As String = "radioMySQL"
    ''' <summary>
    ''' Both radio flags are stored separately; LoadOneDbSection derives the provider string from
    ''' them after reading.
    ''' </summary>
    Private Const LIB_R_MSAccess As String = "radioMSAccess"

    Private Const LIB_MySQLServer As String = "txtMySQLServer"
    Private Const LIB_MySQLLogin As String = "txtMySQLLogin"
    Private Const LIB_MySQLPasw As String = "txtMySQLPassword"
    Private Const LIB_MySQLDb As String = "txtMySQLDatabase"
    Private Const LIB_MySQLPort As String = "txtMySQLPort"
    Private Const LIB_AutoArch As String = "txtAutoArchiveFolder"
    Private Const LIB_WebService As String = "txtWebService"


    'checkbox Upload Files
    Private Const LIB_UploadFiles As String = "chkUploadFiles"

    'checkbox Use Compression
    Private Const LIB_UseCompress As String = "chkUseCompression"

    'checkbox Use Transaction
    Private Const LIB_UseMySQLT As String = "chkUseMySQLTransactions"

    'checkbox use Extended inserts
    Private Const LIB_UseExtInserts As String = "chkUseExtendedInserts"

    ''' <summary>
    ''' Read from the general section; this is a different element from the options-section folder
    ''' name above.
    ''' </summary>
    Private Const LIB_StrFolderLogFileForCmdLine As String = "StrFolderLogFileForCmdLine"

#End Region

#Region "Variables"
    '==========================================
    ' Variable 
    '==========================================

    'Config name "libforusersetting" in general section of config file
    Private LibUsersDbSection As String

    'default database user config 
    Private Const LibZeroDbSection As String = "0"

#End Region

#Region "DeclarationFonction"

    ''' <summary>
    ''' Returns True only when the file loaded and the profile loop finished; any exception on the
    ''' way shows a critical message and leaves the result False.
    ''' </summary>
    Function LoadConfigSettings() As Boolean

        ' Set before the Try, so any early exit through the Catch returns False.
        LoadConfigSettings = False
        Dim item As Integer

        Dim BL_UserSectionLoop As Boolean
        Dim StrLibDbReadProfileSection As String
        Dim StrLibDbNumber As String

        Try
            Dim assemblyInstance As System.Reflection.Assembly
            Dim StrAppLocation As String
            Dim StrAppPath As String

            Dim fileConfigName As FileInfo

            ' Get the the file and path Name 
            assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
            StrAppLocation = assemblyInstance.Location
            ' GetDirectoryName gives the folder without a trailing separator, which is why the
            ' file name constant begins with a backslash.
            StrAppPath = Path.GetDirectoryName(StrAppLocation)

            ' Example: an assembly at C:\App\x.exe gives the folder C:\App, and the config path
            ' becomes C:\App followed by the backslash and the constant's file name.
            fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)


            'Read config file
            Dim configXmlDocument As XmlDocument
            configXmlDocument = New XmlDocument

            ' Load throws if the file is missing or is not well-formed XML, which lands in the
            ' Catch before any field is touched.
            configXmlDocument.Load(fileConfigName.FullName)

            '--------------------------------------
            'Load general section in config file
            '--------------------------------------
            LoadGeneralSection(configXmlDocument)

            '--------------------------------------
            'Load option user section in config file
            '--------------------------------------
            LoadOptionSection(configXmlDocument)

            '--------------------------------------
            'Load one user section in config file
            '--------------------------------------
            item = -1
            ' item starts at -1 because the loop increments it before use, so the first section
            ' read is index 0, named with the suffix 01.
            BL_UserSectionLoop = False

            ' Discards any profiles loaded earlier and leaves one default entry. That entry stays
            ' as the only one, with an empty ProfileCode, when no profile section exists.
            ReDim User(0)
            Do
                item += 1
                ' LibUsersDbSection must already hold the prefix here, which is why
                ' LoadGeneralSection runs first.
                StrLibDbReadProfileSection = BuildLibdataBaseSection(item)
                ' StrLibDbNumber only receives the section's text. With an empty item name,
                ' getInnerText succeeds whenever the section element exists, even if it is empty,
                ' so existence alone decides whether the profile loads.
                StrLibDbNumber = ""

                ' Read user configuration file name
                If getInnerText(configXmlDocument, StrLibDbReadProfileSection, "", StrLibDbNumber) Then

                    ' Called with item rising by one each pass, so LoadOneDbSection grows User one
                    ' entry at a time.
                    LoadOneDbSection(configXmlDocument, item, StrLibDbReadProfileSection)

                Else
                    ' The first missing number ends the loop. With sections 01, 02 and 04 in the
                    ' file, 01 and 02 load, 03 is not found, and 04 is never read.
                    BL_UserSectionLoop = True
                End If
            Loop While BL_UserSectionLoop = False
            configXmlDocument = Nothing

            ' Reached only when no exception occurred.
            LoadConfigSettings = True

        Catch e As Exception
            ' The message asks the user to stop, but the function itself only returns False; the
            ' caller decides what happens next.
            basMess.MessageBox("basCfg.LoadConfigSettings: " & vbCrLf & _
                                  "Read configuration file is impossible !" & vbCrLf & _
                                  "Don't use application. Process must be STOPPED !", vbCritical)
        End Try
    End Function

    ''' <summary>
    ''' Maps a zero-based profile index to its section name: the prefix plus the index plus one,
    ''' padded to two digits below 10. For example, 0 gives suffix 01, 8 gives 09, 9 gives 10 and 99
    ''' gives 100.
    ''' </summary>
    Public Function BuildLibdataBaseSection(ByVal item As Integer) As String

        ' The padding test uses item + 1, so the switch to no padding happens at index 9, not 10.
        If item + 1 < 10 Then
            BuildLibdataBaseSection = LibUsersDbSection & "0" & CStr(item + 1)
        Else
            BuildLibdataBaseSection = LibUsersDbSection & CStr(item + 1)
        End If

    End Function

#Region "Nouvelle section access configuration"

    'Chargement des infos generales du logiciel
    Private Function LoadGeneralSection(ByRef xmldocument As XmlDocument) As Boolean
        ' Each lookup stands alone: a missing element leaves that field as it was and the rest
        ' still load.
        LoadGeneralSection = False

        ' The prefix read here names every profile section; if it is missing, the prefix stays as
        ' before, and with none set the names reduce to just the digits.
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_libforusersetting, LibUsersDbSection) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrDCSVersion, StrDCSVersion) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrSEVersion, StrSEVersion) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrSEMissionFolder, StrSEMissionFolder) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrLogfileLocation, StrLogfileLocation) Then
        End If

        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrFolderLogFileForCmdLine, StrFolderLogFileForCmdLine) Then
        End If

        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_RegSoftKey, StrRegSoftKey) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_RegUbiSoftKey, StrRegUbiSoftKey) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_RegFBKey, StrRegFBKey) Then
        End If

        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrHelpIP, StrHelpIP) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrFAQIP, StrFAQIP) Then
        End If
        If getInnerText(xmldocument, SUB_SECTION_GEN, LIB_StrForumsIP, StrForumsIP) Then
        End If

        ' getInnerText catches its own errors and every target here is a String, so this end is
        ' reached on every call.
        LoadGeneralSection = True

    End Function

    'Chargement des informations generale de l'utilisateur
    Private Function LoadOptionSection(ByRef xmldocument As XmlDocument) As Boolean

        ' Fills the options fields in the same one-by-one way as LoadGeneralSection; a missing
        ' element keeps the field's current value.
        LoadOptionSection = False

        ' A Boolean passed to the ByRef String parameter is converted to text for the call and
        ' back to Boolean afterwards. Text that does not convert to Boolean raises an error at the
        ' call, which reaches the Catch in LoadConfigSettings.
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_chkSplashScreen, ViewSplashScreen) Then

        End If
      
        'Option MySQL Server
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionMySQLServer, OptionMySQLServer) Then
        End If

        'Option MySQL Login
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionMySQLLogin, OptionMySQLLogin) Then
        End If

        'Option MySQL password
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionMySQLPassword, OptionMySQLPassword) Then
        End If

        'Option MySQL Port
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionMySQLPort, OptionMySQLPort) Then
        End If

        'Option MySQL Compression
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionChkCompression, OptionChkCompression) Then
        End If

        'Option MySQL Transaction
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionChkMySQLTransactions, OptionChkMySQLTransactions) Then
        End If

        'Option Extended Inserts
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionChkExtendedInserts, OptionChkExtendedInserts) Then
        End If

        'Option folder log game
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionLogFileGameLocation, OptionLogFileGameLocation) Then
        End If

        'Option overwrite log game
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionChkOverWriteLogFileGame, OptionChkOverWriteLogFileGame) Then
        End If

        'Option RU properties
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionChkRUProperties, OptionChkRUProperties) Then
        End If

        'Option folder mission game
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionMisGameFolder, OptionMisGameFolder) Then
        End If

        'Option folder logfile for cmd line
        If getInnerText(xmldocument, SUB_SECTION_OPT, LIB_OptionFolderLogFileCmdLine, OptionFolderLogFileCmdLine) Then
        End If
        ' Reached only if none of the Boolean conversions above raised an error.
        LoadOptionSection = True

    End Function

    ' Load setting for one database
    Public Function LoadOneDbSection(ByRef xmldocument As XmlDocument, ByVal item As Integer, ByVal strForSetting As String) As Boolean

        ' Fills User(item) from the section named strForSetting. A missing element leaves that
        ' field as it was: the default for an entry just added, or the earlier value when a loaded
        ' entry is reread.
        LoadOneDbSection = False

        ' Grows User to item + 1 entries and keeps the earlier ones. Called in order from
        ' LoadConfigSettings, this grows the array by one each time. Called with a lower item
        ' from OpenAndLoadOneDbSection, the entries above item stay.
        If item > UBound(User) Then ReDim Preserve User(item)

        ' Remembers the exact section name, so SaveOneDbSection writes back to the same element
        ' and testUniqueConnections can name the profile.
        User(item).ProfileCode = strForSetting

        If getInnerText(xmldocument, strForSetting, LIB_Map, User(item).strLoadedSector) Then
        End If

        'Error Status - DB Error or was OK
        If getInnerText(xmldocument, strForSetting, LIB_ErrorStatus, User(item).LibErrorStatus) Then
        End If

        'Overwrite log on ftp
        If getInnerText(xmldocument, strForSetting, LIB_OverwriteLog, User(item).chkOverWriteLog) Then
        End If

        'Send Dynamic rank, medals,... in profil.pp+ (basMess.OpenForm_samplesqlquery) don't use it
        If getInnerText(xmldocument, strForSetting, LIB_RUProperties, User(item).chkRUProperties) Then
        End If

        'Path location database
        If getInnerText(xmldocument, strForSetting, LIB_DBLoc, User(item).txtDBLoc) Then
        End If

        'Path Logfile
        If getInnerText(xmldocument, strForSetting, LIB_LogFileLoc, User(item).txtLogFileLocation) Then
        End If

        'Path Mission
        If getInnerText(xmldocument, strForSetting, LIB_Mis_Folder, User(item).txtMissionFolder) Then
        End If

        'radio BD
        If getInnerText(xmldocument, strForSetting, LIB_R_MySQL, User(item).radioMySQL) Then
        End If

        ' Both radio values are read independently; the file does not enforce that only one is
        ' set.
        If getInnerText(xmldocument, strForSetting, LIB_R_MSAccess, User(item).radioMSAccess) Then
        End If

        ' Use MySQL DBMS ?
        If getInnerText(xmldocument, strForSetting, LIB_MySQLServer, User(item).txtMySQLServer) Then
        End If

        'User MySQL Db
        If getInnerText(xmldocument, strForSetting, LIB_MySQLLogin, User(item).txtMySQLLogin) Then
        End If

        'Password MySQL User Db
        If getInnerText(xmldocument, strForSetting, LIB_MySQLPasw, User(item).txtMySQLPassword) Then
        End If

        If getInnerText(xmldocument, strForSetting, LIB_MySQLDb, User(item).txtMySQLDatabase) Then
        End If

        'Port MySQL 
        If getInnerText(xmldocument, strForSetting, LIB_MySQLPort, User(item).txtMySQLPort) Then
        End If

        If getInnerText(xmldocument, strForSetting, LIB_AutoArch, User(item).txtAutoArchiveFolder) Then
        End If

        If getInnerText(xmldocument, strForSetting, LIB_WebService, User(item).txtWebService) Then
        End If

        'Upload file 
        If getInnerText(xmldocument, strForSetting, LIB_UploadFiles, User(item).chkUploadFiles) Then
        End If

        'Use compression 
        If getInnerText(xmldocument, strForSetting, LIB_UseCompress, User(item).chkUseCompression) Then
        End If

        ' Use MySQL Transaction
        If getInnerText(xmldocument, strForSetting, LIB_UseMySQLT, User(item).chkUseMySQLTransactions) Then
        End If

        'use extended insert
        If getInnerText(xmldocument, strForSetting, LIB_UseExtInserts, User(item).chkUseExtendedInserts) Then
        End If

        'Options command line for DCS et SO
        If getInnerText(xmldocument, strForSetting, LIB_FolderLogFileCmdLine, User(item).txtFolderLogFileCommandLine) Then
        End If

        ' The provider is worked out from the two flags read above rather than stored in the file.
        User(item).DatabaseProvider = "undefined"
        If User(item).radioMSAccess Then
            User(item).DatabaseProvider = "msaccess"
        End If

        ' Checked after MS Access, so if both flags are set the result is mysql; if neither is set
        ' it stays undefined.
        If User(item).radioMySQL Then
            User(item).DatabaseProvider = "mysql"
        End If

        ' No step above can fail without an exception, so the result is True whenever the function
        ' returns normally.
        LoadOneDbSection = True

    End Function

    ''' <summary>
    ''' Rereads one profile from the file into User(item) without touching the other entries or the
    ''' general and options fields. The section name comes from BuildLibdataBaseSection, not from
    ''' the entry's stored ProfileCode.
    ''' </summary>
    Public Function OpenAndLoadOneDbSection(ByVal item As Integer) As Boolean

        OpenAndLoadOneDbSection = False
        Try
            Dim assemblyInstance As System.Reflection.Assembly
            Dim StrAppLocation As String
            Dim StrAppPath As String

            Dim fileConfigName As FileInfo

            Dim StrLibDbReadProfileSection As String

            ' Get the the file and path Name 
            assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
            StrAppLocation = assemblyInstance.Location
            StrAppPath = Path.GetDirectoryName(StrAppLocation)

            fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)

            'Read config file
            Dim configXmlDocument As XmlDocument
            configXmlDocument = New XmlDocument

            ' The file is read again here, so changes written since the last load are picked up.
            configXmlDocument.Load(fileConfigName.FullName)

            '--------------------------------------
            'Load user section in config file
            '--------------------------------------

            StrLibDbReadProfileSection = BuildLibdataBaseSection(item)
            ' The Boolean result is not checked; only exceptions decide the outcome.
            LoadOneDbSection(configXmlDocument, item, StrLibDbReadProfileSection)

            configXmlDocument = Nothing

            ' True means the file loaded and the section lookup ran; a missing section still
            ' reaches here with the entry's fields left as they were.
            OpenAndLoadOneDbSection = True

        Catch e As Exception
            basMess.MessageBox("basCfg.LoadConfigSettings: " & vbCrLf & _
                                   "Read configuration file is impossible !" & vbCrLf & _
                                   "Don't use application. Process must be STOPPED !", vbCritical)
        End Try
    End Function

    ''' <summary>
    ''' Writes the current options fields into the existing options section and saves the file. It
    ''' reloads the file first so that all other sections keep their current on-disk content.
    ''' </summary>
    Public Function SaveOptionSectionWithOpenFile() As Boolean

        SaveOptionSectionWithOpenFile = False
        Dim StrAppLocation As String
        Dim StrAppPath As String
        
        Try

            Dim assemblyInstance As System.Reflection.Assembly

            Dim fileConfigName As FileInfo

            ' Get the the file and path Name 
            assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
            StrAppLocation = assemblyInstance.Location
            StrAppPath = Path.GetDirectoryName(StrAppLocation)

            fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)

            'Read config file
            Dim configXmlDocument As XmlDocument
            configXmlDocument = New XmlDocument

            ' A failed load skips every write, and the file on disk is left as it was.
            configXmlDocument.Load(fileConfigName.FullName)

            '--------------------------------------
            'Save option user section in config file
            '--------------------------------------

            ' Option splashscreen in config file
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_chkSplashScreen, ViewSplashScreen.ToString) Then

            End If

            'Option MySQL Server
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionMySQLServer, OptionMySQLServer) Then
            End If

            'Option MySQL Login
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionMySQLLogin, OptionMySQLLogin) Then
            End If

            'Option MySQL password
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionMySQLPassword, OptionMySQLPassword) Then
            End If

            'Option MySQL Port
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionMySQLPort, OptionMySQLPort) Then
            End If

            'Option MySQL Compression
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionChkCompression, OptionChkCompression) Then
            End If

            'Option MySQL Transaction
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionChkMySQLTransactions, OptionChkMySQLTransactions) Then
            End If

            'Option Extended Inserts
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionChkExtendedInserts, OptionChkExtendedInserts) Then
            End If

            'Option folder log game
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionLogFileGameLocation, OptionLogFileGameLocation) Then
            End If

            'Option overwrite log game
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionChkOverWriteLogFileGame, OptionChkOverWriteLogFileGame) Then
            End If

            'Option RU properties
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionChkRUProperties, OptionChkRUProperties) Then
            End If

            'Option folder mission game
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionMisGameFolder, OptionMisGameFolder) Then
            End If
            'Option folder logfile for cmd line
            If setInnerText(configXmlDocument, SUB_SECTION_OPT, LIB_OptionFolderLogFileCmdLine, OptionFolderLogFileCmdLine) Then
            End If

            ' Saves the whole document, including every element setInnerText could update.
            ' Elements it could not find were skipped after their own message and are not created.
            configXmlDocument.Save(fileConfigName.FullName)

            ' Liberation et vide la memoire de la variable objet
            ' Release and empty object memory variable
            configXmlDocument = Nothing
            ' True means the file was saved; one or more items may still have failed earlier,
            ' since setInnerText reports failure with a message rather than an exception.
            SaveOptionSectionWithOpenFile = True
        Catch e As Exception
            ' Err.Number and Err.Description reflect the exception caught here.
            basMess.MessageBox("basCfg.SaveOptionSectionWithOpenFile:" & _
                                Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Function

    ''' <summary>
    ''' Writes every stored field of User(item) back into that profile's section and saves the file.
    ''' The section must already hold all the item elements, because setInnerText changes existing
    ''' elements only.
    ''' </summary>
    Public Function SaveOneDbSection(ByVal item As Integer) As Boolean

        SaveOneDbSection = False
       
        Try
            Dim assemblyInstance As System.Reflection.Assembly
            Dim StrAppLocation As String
            Dim StrAppPath As String

            Dim fileConfigName As FileInfo

            Dim strProfile As String

            ' Get the path and name 
            assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
            StrAppLocation = assemblyInstance.Location
            StrAppPath = Path.GetDirectoryName(StrAppLocation)

            fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)

            'Read config file
            Dim configXmlDocument As XmlDocument
            configXmlDocument = New XmlDocument

            ' Loading afresh means edits made to other sections since the last load are kept.
            configXmlDocument.Load(fileConfigName.FullName)

            '--------------------------------------
            'Save user section in config file
            '--------------------------------------

            strProfile = User(item).ProfileCode

            ' strProfile is the ProfileCode set by LoadOneDbSection. An entry that was never
            ' loaded has an empty code, so every write below fails with a message and the file is
            ' saved unchanged.
            If setInnerText(configXmlDocument, strProfile, LIB_Map, User(item).strLoadedSector) Then
            End If

            'Error Status - DB Error or was OK
            If setInnerText(configXmlDocument, strProfile, LIB_ErrorStatus, User(item).LibErrorStatus) Then
            End If

            'Overwrite log on ftp
            If setInnerText(configXmlDocument, strProfile, LIB_OverwriteLog, User(item).chkOverWriteLog) Then
            End If

            'Send Dynamic rank, medals,... in profil.pp+ (basMess.OpenForm_samplesqlquery) don't use it
            If setInnerText(configXmlDocument, strProfile, LIB_RUProperties, User(item).chkRUProperties) Then
            End If

            'Path location database
            If setInnerText(configXmlDocument, strProfile, LIB_DBLoc, User(item).txtDBLoc) Then
            End If

            'Path location Logfile
            If setInnerText(configXmlDocument, strProfile, LIB_LogFileLoc, User(item).txtLogFileLocation) Then
            End If

            'Path Mission
            If setInnerText(configXmlDocument, strProfile, LIB_Mis_Folder, User(item).txtMissionFolder) Then
            End If

            ' Use radio button MySQL DBMS ?
            If setInnerText(configXmlDocument, strProfile, LIB_R_MySQL, User(item).radioMySQL.ToString) Then
            End If

            ' Use radio button Ms Access DBMS ?
            If setInnerText(configXmlDocument, strProfile, LIB_R_MSAccess, User(item).radioMSAccess) Then
            End If

            ' Use MySQL DBMS ?
            If setInnerText(configXmlDocument, strProfile, LIB_MySQLServer, User(item).txtMySQLServer) Then
            End If

            'User MySQL Db
            If setInnerText(configXmlDocument, strProfile, LIB_MySQLLogin, User(item).txtMySQLLogin) Then
            End If

            'Password MySQL User Db
            If setInnerText(configXmlDocument, strProfile, LIB_MySQLPasw, User(item).txtMySQLPassword) Then
            End If

            'MySQL Db
            If setInnerText(configXmlDocument, strProfile, LIB_MySQLDb, User(item).txtMySQLDatabase) Then
            End If

            'Port MySQL 
            If setInnerText(configXmlDocument, strProfile, LIB_MySQLPort, User(item).txtMySQLPort) Then
            End If

            'Folder auto archive upload
            If setInnerText(configXmlDocument, strProfile, LIB_AutoArch, User(item).txtAutoArchiveFolder) Then
            End If

            'Web Service
            If setInnerText(configXmlDocument, strProfile, LIB_WebService, User(item).txtWebService) Then
            End If

            'Upload file 
            If setInnerText(configXmlDocument, strProfile, LIB_UploadFiles, User(item).chkUploadFiles) Then
            End If

            'Use compression 
            If setInnerText(configXmlDocument, strProfile, LIB_UseCompress, User(item).chkUseCompression) Then
            End If

            ' Use MySQL Transaction
            If setInnerText(configXmlDocument, strProfile, LIB_UseMySQLT, User(item).chkUseMySQLTransactions) Then
            End If

            'use extended insert
            If setInnerText(configXmlDocument, strProfile, LIB_UseExtInserts, User(item).chkUseExtendedInserts) Then
            End If

            'Options command line for DCS
            If setInnerText(configXmlDocument, strProfile, LIB_FolderLogFileCmdLine, User(item).txtFolderLogFileCommandLine) Then
            End If

            ' Only values whose elements were found differ from the file on disk.
            configXmlDocument.Save(fileConfigName.FullName)

            ' Liberation et vide la memoire de la variable objet
            ' Release and empty object memory variable
            configXmlDocument = Nothing
            ' Like the options save, True only means the save ran, not that every item was
            ' written.
            SaveOneDbSection = True
        Catch e As Exception
            basMess.MessageBox("basCfg.SaveOneDbSection:" & _
                              Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Function

    ''' <summary>
    ''' Appends a new, fully populated profile section to the file and saves it. Fixed placeholders
    ''' fill the per-profile values, and the current global options fill the shared ones. The User
    ''' array is left unchanged, so the new profile appears in memory only after a later reload.
    ''' </summary>
    Public Sub ListAddDbItemInConfigFile()

        Dim assemblyInstance As System.Reflection.Assembly
        Dim StrAppLocation As String
        Dim StrAppPath As String
        Dim fileConfigName As FileInfo
        Dim newElem As XmlElement

        Dim MyxmlNode As XmlNode
        Dim UserCount As Integer

        Dim xmlDocument As XmlDocument
        Dim strValue As String

        ' Get the path and name 
        assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
        StrAppLocation = assemblyInstance.Location
        StrAppPath = Path.GetDirectoryName(StrAppLocation)

        fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)

        'Read config file
        xmlDocument = New XmlDocument

        Try
            ' A missing or malformed file ends the routine here, before any change.
            xmlDocument.Load(fileConfigName.FullName)
        Catch e As Exception
            ' If error, we leave. Impossible to add the section
            basMess.MessageBox("basCfg.ListAddDbConfig: " & vbCrLf & _
                            "XML config file not found!" & vbCrLf & _
                            "Add database section is not possible in config file!", MsgBoxStyle.Information)
            Return
        End Try

        'Upper bound of table user.
        UserCount = UBound(User)
        ' With no profile section in the file, User(0) is only the default entry.
        If User(0).ProfileCode = "" Then UserCount = -1

        ' The new section number is UBound(User) + 2, one past the count of loaded profiles,
        ' padded as in BuildLibdataBaseSection. Example: with profiles 01 to 03 loaded, UBound is
        ' 2 and the new name ends in 04; UBound 8 gives 10; with none loaded it ends in 01. User
        ' is not grown here, so a second call before User grows builds the same name again.
        If UserCount + 2 < 10 Then
            strValue = LibUsersDbSection & "0" & CStr(UserCount + 2)
        Else
            strValue = LibUsersDbSection & CStr(UserCount + 2)
        End If

        MyxmlNode = xmlDocument.DocumentElement
        ' The new section gets the name built above, and each item below is added to it by that
        ' name.
        newElem = xmlDocument.CreateElement(strValue)
        newElem.InnerText = ""
        ' The new element is only in memory until the Save at the end, so any early Return leaves
        ' the file on disk as it was.
        MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).AppendChild(newElem)

        'Add all item in new section
        Try
            ' Map
            newElem = xmlDocument.CreateElement(LIB_Map)
            ' The placeholder text undefined marks values the user still has to set for this
            ' profile.
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)
            'Error Status - DB Error or was OK
            newElem = xmlDocument.CreateElement(LIB_ErrorStatus)
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Overwrite log on ftp
            newElem = xmlDocument.CreateElement(LIB_OverwriteLog)
            ' CStr of a Boolean gives True or False, the same text the load routines convert back
            ' into a Boolean.
            newElem.InnerText = CStr(OptionChkOverWriteLogFileGame)
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Send Dynamic rank, medals,... in profil.pp+ (basMess.OpenForm_samplesqlquery) don't use it
            newElem = xmlDocument.CreateElement(LIB_RUProperties)
            newElem.InnerText = CStr(OptionChkRUProperties)
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Path location database
            newElem = xmlDocument.CreateElement(LIB_DBLoc)
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Path location Logfile
            newElem = xmlDocument.CreateElement(LIB_LogFileLoc)
            ' The options-section values serve as the starting values for the new profile's paths
            ' and MySQL settings.
            newElem.InnerText = OptionLogFileGameLocation
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Path Mission
            newElem = xmlDocument.CreateElement(LIB_Mis_Folder)
            newElem.InnerText = OptionMisGameFolder
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            ' Use radio button MySQL DBMS ?
            newElem = xmlDocument.CreateElement(LIB_R_MySQL)
            ' With both radio flags False, LoadOneDbSection will set this profile's provider to
            ' undefined until the user picks one.
            newElem.InnerText = "False"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            ' Use radio button Ms Access DBMS ?
            newElem = xmlDocument.CreateElement(LIB_R_MSAccess)
            newElem.InnerText = "False"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            ' Use MySQL DBMS ?
            newElem = xmlDocument.CreateElement(LIB_MySQLServer)
            newElem.InnerText = OptionMySQLServer
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'User MySQL Db
            newElem = xmlDocument.CreateElement(LIB_MySQLLogin)
            newElem.InnerText = OptionMySQLLogin
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Password MySQL User Db
            newElem = xmlDocument.CreateElement(LIB_MySQLPasw)
            newElem.InnerText = OptionMySQLPassword
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'MySQL Db
            newElem = xmlDocument.CreateElement(LIB_MySQLDb)
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Port MySQL 
            newElem = xmlDocument.CreateElement(LIB_MySQLPort)
            newElem.InnerText = OptionMySQLPort
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Folder auto archive upload
            newElem = xmlDocument.CreateElement(LIB_AutoArch)
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Web Service
            newElem = xmlDocument.CreateElement(LIB_WebService)
            newElem.InnerText = "undefined"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Upload file 
            newElem = xmlDocument.CreateElement(LIB_UploadFiles)
            newElem.InnerText = "False"
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Use compression 
            newElem = xmlDocument.CreateElement(LIB_UseCompress)
            ' The compression, transaction and extended-insert flags also start from the global
            ' options.
            newElem.InnerText = CStr(OptionChkCompression)
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            ' Use MySQL Transaction
            newElem = xmlDocument.CreateElement(LIB_UseMySQLT)
            newElem.InnerText = CStr(OptionChkMySQLTransactions)
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'use extended insert
            newElem = xmlDocument.CreateElement(LIB_UseExtInserts)
            newElem.InnerText = CStr(OptionChkExtendedInserts)
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

            'Options command line for DCS
            newElem = xmlDocument.CreateElement(LIB_FolderLogFileCmdLine)
            ' Every item name that LoadOneDbSection and SaveOneDbSection use gets an element here,
            ' so later saves of this profile find each one.
            newElem.InnerText = OptionFolderLogFileCmdLine
            MyxmlNode = xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(strValue).AppendChild(newElem)

        Catch e As Exception
            basMess.MessageBox("basCfg.SaveConfigSettings: " & _
                               Err.Number & " " & Err.Description, MsgBoxStyle.Information)
            ' Leaving here skips the Save, so a partly built section is never written to disk.
            Return
        End Try
        ' On sauvegarde
        ' Save file
        Try
            ' A failed save only shows a message; the in-memory document is discarded when the
            ' routine ends.
            xmlDocument.Save(fileConfigName.FullName)
        Catch e As Exception
            ' If error, we stop the process impossible to write
            basMess.MessageBox("basCfg.ListAddDbConfig: " & vbCrLf & _
                              "XML config file can't save!" & vbCrLf & _
                              "Add database section is not possible !", MsgBoxStyle.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the section for profile index item from the file and saves it. The section name
    ''' comes from BuildLibdataBaseSection, and the User array is not changed here.
    ''' </summary>
    Public Sub ListRemoveDbItemInConfigFile(ByVal item As Integer)

        Dim assemblyInstance As System.Reflection.Assembly
        Dim StrAppLocation As String
        Dim StrAppPath As String
        Dim fileConfigName As FileInfo

        Dim UserCount As Integer

        Dim TheNode As String

        Dim xmlDocument As XmlDocument
        Dim strValue As String

        ' Get the path and name 
        assemblyInstance = System.Reflection.Assembly.GetExecutingAssembly()
        StrAppLocation = assemblyInstance.Location
        StrAppPath = Path.GetDirectoryName(StrAppLocation)

        fileConfigName = New FileInfo(StrAppPath & CONFIG_FILE_NAME)

        'Read config file
        xmlDocument = New XmlDocument

        Try
            ' A load failure ends the routine before any change; its message text is shared with
            ' the add routine.
            xmlDocument.Load(fileConfigName.FullName)
        Catch e As Exception
            ' If error, we leave. Impossible to remove the section
            basMess.MessageBox("basCfg.ListAddDbConfig: " & vbCrLf & _
                            "XML config file not found!" & vbCrLf & _
                            "Add database section is not possible in config file!", MsgBoxStyle.Information)
            Return
        End Try

        'Upper bound of table User.
        UserCount = UBound(User)

        'Build the xml code
        TheNode = BuildLibdataBaseSection(item)

        Try

            ' SelectSingleNode returns Nothing when the section is absent; RemoveChild then
            ' throws, and the Catch runs before any save.
            Dim myNode As XmlNode = xmlDocument.SelectSingleNode("/" & MAIN_SECTION_SOLVONEX3 & "/" & APP_SECTION_SOLVONEX3 & "/" & TheNode)
            ' Later sections keep their numbers. Removing 02 out of 01 to 03 leaves a gap, so
            ' LoadConfigSettings then stops after 01 and does not load 03.
            xmlDocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).RemoveChild(myNode)
            ' Save file
            xmlDocument.Save(fileConfigName.FullName)

        Catch e As Exception
            basMess.MessageBox("basCfg.ListRemoveDbConfig: " & vbCrLf & _
                              "XML config file can't save!" & vbCrLf & _
                              "Add database section is not possible !", MsgBoxStyle.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when another profile's BuildConnectionString result equals that of profile
    ''' item, and reports the first such profile by its ProfileCode; otherwise it returns True.
    ''' </summary>
    Public Function testUniqueConnections(ByVal item As Integer) As Boolean

        Dim loop_item As Integer

        Dim strTestBuildConnectionString1 As String
        Dim strTestBuildConnectionString2 As String

        ' This first call is outside the Try, so an error while building the reference string goes
        ' to the caller.
        strTestBuildConnectionString1 = BuildConnectionString(item)
        Try

            testUniqueConnections = True
            ' Every entry is compared, including item itself, which the index test below skips.
            For loop_item = 0 To User.GetUpperBound(0)

                strTestBuildConnectionString2 = BuildConnectionString(loop_item)

                ' if not the same profile
                If strTestBuildConnectionString2 = strTestBuildConnectionString1 And Not loop_item = item Then
                    ' The first duplicate decides the result, and Exit For stops the scan; any
                    ' further duplicates are not reported.
                    testUniqueConnections = False

                    basMess.LabelConnectionResultTxt("This database connection is already defined for " & User(loop_item).ProfileCode & ". Please try again with  new a different database or Clear the Connection Settings", False, True)
                    Exit For
                End If
            Next loop_item

        Catch e As Exception
            ' An error inside the loop shows this message and returns the result as last set,
            ' which is True unless a duplicate was already found.
            basMess.MessageBox("basCfg.testUniqueConnections: " & _
                                "Error encountered!", MsgBoxStyle.Information)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Reads configuration/appSettings/dbSection/varSection into strReturned, or the text of the
    ''' whole section when varSection is empty. Returns False on any failure and leaves strReturned
    ''' as it was, which lets callers keep defaults for missing elements.
    ''' </summary>
    Private Function getInnerText(ByRef xmldocument As XmlDocument, _
                                    ByVal dbSection As String, _
                                    ByVal varSection As String, ByRef strReturned As String) As Boolean

        Try
            getInnerText = False

            Select Case varSection
                Case Is <> ""
                    ' XmlNode.Item returns the first child element with that name, or Nothing.
                    ' Chaining onto Nothing throws, and that exception becomes the False result.
                    strReturned = xmldocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(dbSection).Item(varSection).InnerText
                Case "" ' database infos
                    ' The text of a section element is the combined text of all its children;
                    ' callers here use this case only to test that the section exists.
                    strReturned = xmldocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(dbSection).InnerText
            End Select

            getInnerText = True

        Catch ex As Exception
            getInnerText = False
        End Try
    End Function

    ''' <summary>
    ''' Sets the text of an existing element at configuration/appSettings/varSection/varItem. It
    ''' never creates missing elements; it shows a critical message naming the item and returns
    ''' False.
    ''' </summary>
    Private Function setInnerText(ByRef xmldocument As XmlDocument, _
                                       ByVal varSection As String, _
                                       ByVal varItem As String, _
                                       ByVal varValue As String) As Boolean

        Try
            setInnerText = False

            ' Change Db
            xmldocument.Item(MAIN_SECTION_SOLVONEX3).Item(APP_SECTION_SOLVONEX3).Item(varSection).Item(varItem).InnerText = varValue
            ' Reached only when every element along the path was found and the assignment
            ' succeeded.
            setInnerText = True
        Catch ex As Exception
            ' The message replaces the exception, so callers see only the False result and cannot
            ' stop the rest of their writes.
            basMess.MessageBox("Write var : '" & varItem & "' in configuration file is impossible !", _
                                   vbCritical)
        End Try

    End Function


#End Region

End Module
