' Holds the program's two shared ADO connections, one for MySQL and one for an MS Access file, and
' the helpers that open, test, query and close them. Each helper takes an index into User and
' reads that profile's DatabaseProvider to pick a connection. BuildConnectionString turns the
' profile's settings into a connection string, which TestDBconnection tries on a private
' connection and OpenDBConnection uses to open the shared one. Queries and commands then run on
' whichever shared connection matches the provider, so OpenDBConnection has to succeed first.
' Errors are reported through messageBox instead of being raised, and the functions return False,
' an empty value or DB_Connect_No.
Imports ADODB

Module modDB

    ' Database connection globals
    Public Const DB_MS_PROVIDER As String = "msaccess"
    Public Const DB_SQL_PROVIDER As String = "mysql"
    Public Const DB_SQLPORT_DEFAULT As String = "3306"

    ''' <summary>
    ''' Return codes of TestDBconnection: 1 means the test failed or was skipped, 2 means it passed.
    ''' </summary>
    Public Const DB_Connect_No As Integer = 1
    Public Const DB_Connect_Yes As Integer = 2

    ' Client-server Globals
    Public Const SEOW_BLOCK_EXPIRY As Double = 10
    Public Const USE_SEOW_BLOCK As Boolean = False

    ' DB connections
    Public AdoMySQL As New ADODB.Connection ' active MySQL connection
    Public AdoMSAccess As New ADODB.Connection ' active MSAccess connection

    ''' <summary>
    ''' Returns True when at least one of the two shared connections has a nonzero State; otherwise
    ''' it shows an information box and returns False.
    ''' </summary>
    Public Function DbConnectionProvided() As Boolean

        Dim bolDB As Boolean = False

        If AdoMySQL Is Nothing And AdoMSAccess Is Nothing Then
            messageBox("No database connection active. ", 64)
        ElseIf AdoMySQL.State = 0 And AdoMSAccess.State = 0 Then
            messageBox("No database connection active . Cannot continued.", 64)
        Else
            bolDB = True
        End If
        DbConnectionProvided = bolDB

    End Function

    ''' <summary>
    ''' Returns an empty string for an unknown provider or on error, so callers receive a string
    ''' that cannot be opened.
    ''' </summary>
    Public Function BuildConnectionString(ByVal item As Integer) As String

        Dim ConnectionString As String = ""

        Dim MySQLOption As String
        Dim MySQLPort As String

        Try

            ' The MySQL database and login, and the Access file path, pass through
            ' ConnectionArgument, so an empty one becomes "undefined" and TestDBconnection then
            ' declines to test the string.
            Select Case User(item).DatabaseProvider

                Case DB_SQL_PROVIDER

                    ' add port
                    If Trim(User(item).txtMySQLPort) = "" Then
                        MySQLPort = DB_SQLPORT_DEFAULT
                    Else
                        MySQLPort = Trim(User(item).txtMySQLPort)
                    End If

                    ' add compression option
                    If User(item).chkUseCompression Then
                        MySQLOption = "2051"
                    Else
                        MySQLOption = "3"
                    End If

                    ConnectionString = "DRIVER={MySQL ODBC 3.51 Driver};SERVER=" & User(item).txtMySQLServer & ";PORT=" & Trim(MySQLPort) & ";DATABASE=" & ConnectionArgument(Trim(User(item).txtMySQLDatabase)) & ";UID=" & ConnectionArgument(Trim(User(item).txtMySQLLogin)) & ";PASSWORD=" & Trim(User(item).txtMySQLPassword) & ";OPTION=" & MySQLOption & ";"

                Case DB_MS_PROVIDER

                    ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ConnectionArgument(User(item).txtDBLoc) & ";"

            End Select

        Catch ex As Exception
            messageBox("frmMain.BuildConnectionString: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

        Return ConnectionString

    End Function

    ''' <summary>
    ''' Turns an empty argument into the text "undefined" and returns any other argument unchanged.
    ''' </summary>
    Public Function ConnectionArgument(ByVal strArgument As String) As String
        Dim intTemp As Integer
        intTemp = Len(strArgument)
        If intTemp = 0 Then
            Return "undefined"
        Else
            Return strArgument
        End If
    End Function

    ''' <summary>
    ''' Tries the string on a private connection and leaves the shared connections alone, returning
    ''' DB_Connect_Yes only if open, read, insert, delete and close all succeed.
    ''' </summary>
    Public Function TestDBconnection(ByVal item As Integer, ByVal dbConnectionString As String, ByVal silenceMode As Boolean) As Integer

        Dim connectStatus As Boolean
        Dim ReturnValue As Integer

        ' Test connection objects
        Dim connect As New ADODB.Connection ' connection for testing connection string
        Dim rs As New ADODB.Recordset ' recordset for testing connections

        Try

            ReturnValue = DB_Connect_No

            ' Any "undefined" in the string, whether from ConnectionArgument or elsewhere, ends
            ' the test before any connection is made.
            If InStr(dbConnectionString, "undefined") > 0 Then Return ReturnValue
            If testUniqueConnections(item) = False Then Return ReturnValue
            ' Providers other than the two known ones skip the test entirely and return
            ' DB_Connect_No with no message.
            If User(item).DatabaseProvider = DB_SQL_PROVIDER Or User(item).DatabaseProvider = DB_MS_PROVIDER Then

                If silenceMode = False Then

                    Select Case User(item).DatabaseProvider
                        Case DB_SQL_PROVIDER
                            labelConnectionResultTxt("Testing MySQL/ADO connection: ", False, True)
                        Case DB_MS_PROVIDER
                            labelConnectionResultTxt("Testing MSAccess/ADO connection: ", False, True)
                    End Select

                End If

                Try

                    ' open connection
                    If silenceMode = False Then labelConnectionResultTxt("opening ... ", True, False)
                    ' The cursor location is set before Open, because ADO applies it to the
                    ' connection at that point.
                    connect.CursorLocation = CursorLocationEnum.adUseClient
                    connect.ConnectionString = dbConnectionString
                    connect.Open()
                    connectStatus = True

                    ' read row
                    If silenceMode = False Then labelConnectionResultTxt("reading ... ", True, False)
                    rs.CursorType = CursorTypeEnum.adOpenStatic
                    rs.ActiveConnection = connect
                    ' The test needs a table named Connection_Test with a text column Test_String
                    ' on the target database.
                    rs.Open("SELECT * FROM Connection_Test")
                    rs.Close()
                    rs = Nothing

                    ' write row
                    If silenceMode = False Then labelConnectionResultTxt("writing ... ", True, False)
                    connect.Execute("INSERT INTO Connection_Test(Test_String) VALUES ('hello');")

                    ' delete row
                    If silenceMode = False Then labelConnectionResultTxt("deleting ... ", True, False)
                    ' The delete removes every row whose Test_String is 'hello', so rows with that
                    ' text that were already there are removed too.
                    connect.Execute("DELETE FROM Connection_Test WHERE Test_String = 'hello';")

                    ' close connection
                    If silenceMode = False Then labelConnectionResultTxt("closing ... ", True, False)
                    connect.Close()
                    ' Clearing the flag here means a failure after close does not make the handler
                    ' close the connection a second time.
                    connectStatus = False
                    If silenceMode = False Then labelConnectionResultTxt("successful!", True, True)

                    ReturnValue = DB_Connect_Yes

                Catch ex As Exception
                    ' If the open succeeded, the connection is closed without a message; the
                    ' failure box appears only when the open itself failed.
                    If connectStatus Then
                        connect.Close()
                    Else
                        messageBox("Database operations failed!", 48)
                    End If
                End Try

            End If

        Catch ex As Exception
            messageBox("Database connection failed!", 48)
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Opens the shared connection that matches the profile's provider, first closing any open
    ''' connection through CloseDBConnection, which closes both.
    ''' </summary>
    Public Function OpenDBConnection(ByVal item As Integer) As Boolean
        Dim dbDirectory As String

        OpenDBConnection = False

        Try

            Select Case User(item).DatabaseProvider

                Case DB_SQL_PROVIDER

                    ' CloseDBConnection closes the Access connection as well, so only one shared
                    ' connection stays open after this call.
                    If AdoMySQL.State > 0 Then CloseDBConnection()
                    AdoMySQL.CursorLocation = CursorLocationEnum.adUseClient
                    AdoMySQL.ConnectionString = BuildConnectionString(item)
                    AdoMySQL.Open()
                    OpenDBConnection = True
                    User(item).DatabaseProvider = DB_SQL_PROVIDER

                Case DB_MS_PROVIDER

                    If AdoMSAccess.State > 0 Then CloseDBConnection()
                    AdoMSAccess.ConnectionString = BuildConnectionString(item)
                    AdoMSAccess.CursorLocation = CursorLocationEnum.adUseClient
                    AdoMSAccess.Open()
                    OpenDBConnection = True
                    User(item).DatabaseProvider = DB_MS_PROVIDER

                    ' Keeps the file name after the last backslash: for "C:\data\x.mdb" the length
                    ' is 13 and the last "\" is at position 8, so Right takes 5 characters, giving
                    ' "x.mdb".
                    dbDirectory = Right(User(item).txtDBLoc, Len(User(item).txtDBLoc) - InStrRev(User(item).txtDBLoc, "\"))

                ' A provider of "undefined" opens nothing and returns False after prompting for
                ' the Database tab settings.
                Case "undefined"
                    frmSEMB.SEMB("No database connection information has been entered into Database tab" & vbNewLine & _
                                       "Please enter the connection information immediately.")

            End Select

        Catch e As System.Runtime.InteropServices.COMException
            If User(item).DatabaseProvider = DB_SQL_PROVIDER Then
                messageBox("modDB.openDBConnection: You have tried to change from MS Access to MySQL." & vbNewLine & vbNewLine & _
                           " This is not supported by the MyODBC driver. As a workaround, simply close " & _
                           "the DCS, restart it and go directly to MySQL.", vbExclamation)
            Else
                messageBox("modDB.openDBConnection: " & Err.GetException.ToString & " " & Err.Description, vbExclamation)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Closes whichever shared connections are open and returns True if at least one was closed.
    ''' </summary>
    Public Function CloseDBConnection() As Boolean

        Try

            CloseDBConnection = False

            If AdoMySQL.State > 0 Then AdoMySQL.Close() : CloseDBConnection = True
            If AdoMSAccess.State > 0 Then AdoMSAccess.Close() : CloseDBConnection = True

        Catch ex As Exception
            messageBox("modDB.closeDBConnection: " & Err.Number & " " & Err.Description, vbCritical)
        End Try

    End Function

    ''' <summary>
    ''' Binds adoRS to the shared connection for the profile's provider and opens strSQL with a
    ''' static cursor; an unknown provider returns False with no message.
    ''' </summary>
    Public Function openDBRecordset(ByVal item As Integer, ByRef adoRS As ADODB.Recordset, ByVal strSQL As String) As Boolean
        Try

            openDBRecordset = False

            adoRS.CursorType = CursorTypeEnum.adOpenStatic

            Select Case User(item).DatabaseProvider
                Case DB_SQL_PROVIDER
                    adoRS.ActiveConnection = AdoMySQL
                Case DB_MS_PROVIDER
                    adoRS.ActiveConnection = AdoMSAccess
                Case Else
                    Exit Function
            End Select

            adoRS.Open(strSQL)
            openDBRecordset = True
        Catch ex As Exception
            messageBox("modDB.openDBRecordset: " & Err.Number & ": " & Err.Description & ": " & User(item).DatabaseProvider, vbCritical)
        End Try

    End Function

    ''' <summary>
    ''' Opens the rows of strSQL, whose "?" placeholders take avarValues in order.
    ''' </summary>
    Public Function openDBRecordset(ByVal item As Integer, ByRef adoRS As ADODB.Recordset, ByVal strSQL As String, ByVal avarValues() As Object) As Boolean
        Try
            openDBRecordset = False
            adoRS.CursorType = CursorTypeEnum.adOpenStatic
            ' Opening the recordset on a Command makes it use the connection that cmdDBCommand
            ' chose.
            adoRS.Open(cmdDBCommand(item, strSQL, avarValues))
            openDBRecordset = True
        Catch ex As Exception
            messageBox("modDB.openDBRecordset: " & Err.Number & ": " & Err.Description & ": " & User(item).DatabaseProvider, vbCritical)
        End Try
    End Function

    ''' <summary>
    ''' Executes strSQL, whose "?" placeholders take avarValues in order.
    ''' </summary>
    Public Function ExecuteDBCommand(ByVal item As Integer, ByVal strSQL As String, ByVal avarValues() As Object) As Boolean
        Try
            ExecuteDBCommand = False
            cmdDBCommand(item, strSQL, avarValues).Execute()
            ExecuteDBCommand = True
        Catch ex As Exception
            messageBox("modDB.executeDBCommand: failed SQL ... " & strSQL, 16)
        End Try
    End Function

    ''' <summary>
    ''' A Command on the profile's connection with one input parameter for each value: text, a
    ''' whole number, the bytes of a file or any other number.
    ''' </summary>
    Private Function cmdDBCommand(ByVal item As Integer, ByVal strSQL As String, ByVal avarValues() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        Dim intType As DataTypeEnum
        Dim intSize As Integer
        Dim i As Integer

        ' Any provider other than MS Access, including an unknown one, uses the MySQL connection.
        If User(item).DatabaseProvider = DB_MS_PROVIDER Then
            cmd.ActiveConnection = AdoMSAccess
        Else
            cmd.ActiveConnection = AdoMySQL
        End If
        cmd.CommandText = strSQL
        ' One parameter is created per array element in index order, named p0, p1 and so on, which
        ' must match the order of the "?" marks.
        For i = 0 To avarValues.GetUpperBound(0)
            intSize = 0
            Select Case VarType(avarValues(i))
                Case VariantType.String
                    intType = DataTypeEnum.adVarWChar
                    ' Keeps the declared size at least 1, so an empty string still gets a nonzero
                    ' length.
                    intSize = Math.Max(1, Len(avarValues(i)))
                Case VariantType.Integer, VariantType.Short, VariantType.Byte
                    intType = DataTypeEnum.adInteger
                ' VarType of a Byte array is the Array flag combined with Byte, so this case
                ' catches byte arrays such as file contents.
                Case VariantType.Array Or VariantType.Byte
                    intType = DataTypeEnum.adLongVarBinary
                    intSize = Math.Max(1, avarValues(i).Length)
                ' Every other type, including Long, Single and Decimal, is sent as adDouble.
                Case Else
                    intType = DataTypeEnum.adDouble
            End Select
            cmd.Parameters.Append(cmd.CreateParameter("p" & i, intType, ParameterDirectionEnum.adParamInput, intSize, avarValues(i)))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns "*" for MS Access and for unknown providers, and an empty string for MySQL.
    ''' </summary>
    Public Function strSQLglob(ByVal item As Integer) As String
        Try
            Select Case User(item).DatabaseProvider
                Case DB_SQL_PROVIDER
                    strSQLglob = ""
                Case DB_MS_PROVIDER
                    strSQLglob = "*"
                Case Else
                    strSQLglob = "*"
            End Select
        Catch ex As Exception
            messageBox("modDB.strSQLglob: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s.
    ''' </summary>
    Public Function strSQLquote(ByVal strQuery As String) As String
        Try
            strSQLquote = Replace(strQuery, "'", "''")
        Catch ex As Exception
            messageBox("modDB.strSQLquote: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Function

    ''' <summary>
    ''' Runs literal SQL on the shared connection; isReporter only controls the failure box, and a
    ''' missing connection is always reported.
    ''' </summary>
    Public Function ExecuteDBCommand(ByVal item As Integer, ByVal strSQL As String, Optional ByVal isReporter As Boolean = True) As Boolean

        Dim transInProg As Boolean = False

        Try
            ExecuteDBCommand = False

            ' An INSERT that ends in "VALUES" has no values after it, so it is skipped and counted
            ' as a success.
            If Left(strSQL, 6) = "INSERT" And Right(strSQL, 6) = "VALUES" Then Return True

            ' Start transaction
            If User(item).DatabaseProvider = DB_SQL_PROVIDER And AdoMySQL.State > 0 Then

                ' MySQL uses a transaction only when the profile enables it, while MS Access
                ' always wraps the statement in one.
                If User(item).chkUseMySQLTransactions Then AdoMySQL.BeginTrans() : transInProg = True

                AdoMySQL.Execute(strSQL)

                If User(item).chkUseMySQLTransactions Then AdoMySQL.CommitTrans() : transInProg = False

            ElseIf User(item).DatabaseProvider = DB_MS_PROVIDER And AdoMSAccess.State > 0 Then

                AdoMSAccess.BeginTrans() : transInProg = True

                AdoMSAccess.Execute(strSQL)

                AdoMSAccess.CommitTrans() : transInProg = False

            Else
                messageBox("modDB.executeDBCommand: no active DB connection", 16)
                Exit Function
            End If

            ExecuteDBCommand = True

        Catch ex As Exception

            If isReporter Then
                messageBox("modDB.executeDBCommand: failed SQL ... " & strSQL, 16)
            End If

            ' transInProg is set only between BeginTrans and CommitTrans, so rollback runs only
            ' for a transaction that is still open.
            If transInProg Then
                If User(item).DatabaseProvider = DB_SQL_PROVIDER Then
                    AdoMySQL.RollbackTrans()
                ElseIf User(item).DatabaseProvider = DB_MS_PROVIDER Then
                    AdoMSAccess.RollbackTrans()
                End If
            End If

        End Try
    End Function

    ''' <summary>
    ''' Returns the local DNS host name, or Nothing if the lookup fails.
    ''' </summary>
    Public Function getMachineName() As String
        Try
            getMachineName = System.Net.Dns.GetHostName()
        Catch ex As Exception
            messageBox("modDB.getMachineName " & Err.Number & " " & Err.Description, 16)
        End Try
    End Function

    ''' <summary>
    ''' Formatting to whole seconds and parsing back drops the fraction, so a UTC time of
    ''' 12:00:00.750 comes back as 12:00:00.
    ''' </summary>
    Public Function getUTCNow() As Date

        Dim utcTime As Date

        Try
            utcTime = DateTime.UtcNow
            getUTCNow = CDate(Format(utcTime, "dd MMM yyyy HH:mm:ss"))
        Catch ex As Exception
            messageBox("modDB.getUTCNow " & Err.Number & " " & Err.Description, 16)
        End Try

    End Function

    Public Sub subWriteSEOWBlock(ByVal item As Integer)

        Dim adoRS As New ADODB.Recordset
        Try

        Catch ex As Exception
            messageBox("modDB.subWriteSEOWBlock " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

End Module
