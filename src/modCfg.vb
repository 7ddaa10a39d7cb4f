''' <summary>
''' Declares one record type holding configuration values: status text, the Access file paths or
''' MySQL connection fields, repair and parking settings, and upload options. It also exposes a
''' public array of those records for other code to fill and read.
''' </summary>
Module modCfg

    Public Structure StructUserCfg
        ' Status section
        Public ProfileCode As String
        Public TxtHost As String
        Public TxtTheatre As String
        Public MisTime As String
        Public MisDate As String
        Public IsCampaignInitialized As Boolean

        Public DatabaseProvider As String
        Public chkFogOfWar As Boolean
        Public chkAutoIndustrialRepair As Boolean
        Public scrollIndustrialRepairTime As Integer
        Public scrollAircraftParking As Integer

        Public strLoadedSector As String
        Public LibErrorStatus As String
        Public StrCycleStatus As String

        Public chkOverWriteLog As Boolean
        Public chkRUProperties As Boolean

        ' Use Access
        Public txtDBLoc As String
        Public txtLogFileLocation As String 'Case Damage Log file location
        Public txtMissionFolder As String
        ' Use MySQL
        Public radioMySQL As Boolean
        ''' <summary>
        ''' The two database choices are separate Booleans, so the structure itself does not keep
        ''' exactly one of them set.
        ''' </summary>
        Public radioMSAccess As Boolean
        Public txtMySQLServer As String
        Public txtMySQLLogin As String
        Public txtMySQLPassword As String
        Public txtMySQLDatabase As String
        ''' <summary>
        ''' The port is kept as text rather than a number, so no range is enforced here.
        ''' </summary>
        Public txtMySQLPort As String
        Public txtAutoArchiveFolder As String
        Public txtWebService As String
        Public chkUploadFiles As Boolean
        Public chkUseCompression As Boolean
        'VBDCS332    
        '===========
        Public chkUseMySQLTransactions As Boolean
        Public chkUseExtendedInserts As Boolean

        'VBDCS332+
        '=================================
        Public txtFolderLogFileCommandLine As String
    End Structure
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until some code ReDims it, and indexing it
    ''' before that throws.
    ''' </summary>
    Public User() As StructUserCfg

End Module
