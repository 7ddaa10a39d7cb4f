' STAND-IN for the ADODB COM library (ActiveX Data Objects), which can't be had off Windows.
' Only the members the program calls. A Connection hands on to System.Data.Odbc: a MySQL
' connection string goes to the ODBC driver it names (MariaDB's driver registered under that
' name); a Jet (MS Access) connection string opens its Data Source file as an SQLite database
' through the SQLite3 ODBC driver, and the Access forms of SQL that the program's Access branches
' use are rewritten into SQLite's. A Recordset is a client-side static copy of the rows.

Public Enum CursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorTypeEnum
    adOpenForwardOnly = 0
    adOpenStatic = 3
End Enum

Public Enum StringFormatEnum
    adClipString = 2
End Enum

Public Enum DataTypeEnum
    adInteger = 3
    adDouble = 5
    adVarWChar = 202
    adLongVarBinary = 205
End Enum

Public Enum ParameterDirectionEnum
    adParamInput = 1
End Enum

Public Class Connection
    Public ConnectionString As String = ""
    Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Friend Odbc As OdbcConnection
    Friend Transaction As OdbcTransaction
    Friend IsJet As Boolean

    ''' <summary>0 closed, 1 open (ObjectStateEnum).</summary>
    Public ReadOnly Property State As Integer
        Get
            If Odbc IsNot Nothing AndAlso Odbc.State = ConnectionState.Open Then Return 1
            Return 0
        End Get
    End Property

    Public Sub Open()
        Dim strOdbc As String = ConnectionString
        IsJet = ConnectionString.IndexOf("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) >= 0
        If IsJet Then
            Dim builder As New System.Data.Common.DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
            Dim strFile As String = CStr(builder("Data Source")).Replace("\", "/")
            ' Jet refuses a file that isn't there; SQLite would create it.
            If Not System.IO.File.Exists(strFile) Then Throw New System.IO.FileNotFoundException("Could not find file '" & strFile & "'.")
            strOdbc = "DRIVER={SQLite3};DATABASE=" & strFile & ";"
        End If
        Odbc = New OdbcConnection(strOdbc)
        Odbc.Open()
    End Sub

    Public Sub Close()
        If Odbc IsNot Nothing Then Odbc.Close()
        Odbc = Nothing
    End Sub

    Public Function Execute(ByVal CommandText As String) As Recordset
        Using cmd As OdbcCommand = NewCommand(CommandText)
            cmd.ExecuteNonQuery()
        End Using
        Return Nothing
    End Function

    Public Sub BeginTrans()
        Transaction = Odbc.BeginTransaction()
    End Sub

    Public Sub CommitTrans()
        If Transaction IsNot Nothing Then Transaction.Commit()
        Transaction = Nothing
    End Sub

    Public Sub RollbackTrans()
        If Transaction IsNot Nothing Then Transaction.Rollback()
        Transaction = Nothing
    End Sub

    Friend Function NewCommand(ByVal strSQL As String, Optional ByVal params As Parameters = Nothing) As OdbcCommand
        If Odbc Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        If IsJet Then strSQL = JetSql.ToSqlite(strSQL)
        Dim cmd As New OdbcCommand(strSQL, Odbc)
        cmd.Transaction = Transaction
        ' A Command's values go to its "?" placeholders in order.
        If params IsNot Nothing Then
            For Each p As Parameter In params.Items
                cmd.Parameters.Add(New OdbcParameter(p.Name, If(p.Value Is Nothing, DBNull.Value, p.Value)))
            Next
        End If
        Return cmd
    End Function
End Class

''' <summary>An input value; ODBC takes its type from the value.</summary>
Public Class Parameter
    Public Name As String
    Public Value As Object
End Class

Public Class Parameters
    Friend ReadOnly Items As New List(Of Parameter)

    Public Sub Append(ByVal Item As Object)
        Items.Add(DirectCast(Item, Parameter))
    End Sub
End Class

''' <summary>A statement whose values are passed as parameters: executed, or opened by a Recordset.</summary>
Public Class Command
    Public ActiveConnection As Object
    Public CommandText As String = ""
    Public ReadOnly Parameters As New Parameters()

    Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
        Return New Parameter() With {.Name = Name, .Value = Value}
    End Function

    ''' <summary>Runs the statement; the rows of a query come back as a Recordset.</summary>
    Public Function Execute() As Recordset
        Dim rs As New Recordset()
        rs.Open(Me)
        Return rs
    End Function
End Class

Public Class Field
    Private ReadOnly rs As Recordset
    Private ReadOnly intColumn As Integer

    Friend Sub New(ByVal owner As Recordset, ByVal column As Integer)
        rs = owner
        intColumn = column
    End Sub

    Public ReadOnly Property Value As Object
        Get
            Return rs.CurrentRow(intColumn)
        End Get
    End Property
End Class

Public Class Fields
    Private ReadOnly rs As Recordset

    Friend Sub New(ByVal owner As Recordset)
        rs = owner
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then
                Dim strName As String = CStr(Index)
                Dim intColumn As Integer = rs.Table.Columns.IndexOf(strName)
                ' Access names a field that a join holds twice "Table.Column"; here it has its bare name.
                If intColumn < 0 AndAlso strName.Contains(".") Then intColumn = rs.Table.Columns.IndexOf(strName.Substring(strName.LastIndexOf(".") + 1))
                If intColumn < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & strName)
                Return New Field(rs, intColumn)
            End If
            Return New Field(rs, CInt(Index))
        End Get
    End Property
End Class

Public Class Recordset
    Public CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
    Public ActiveConnection As Object
    Friend Table As DataTable
    Private intPosition As Integer

    ''' <summary>0 closed, 1 open (ObjectStateEnum).</summary>
    Public ReadOnly Property State As Integer
        Get
            If Table Is Nothing Then Return 0
            Return 1
        End Get
    End Property

    Public Sub Open(Optional ByVal Source As Object = Nothing)
        If State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        Dim newTable As New DataTable()
        Dim odbcCmd As OdbcCommand
        If TypeOf Source Is Command Then
            ActiveConnection = DirectCast(Source, Command).ActiveConnection
            odbcCmd = DirectCast(ActiveConnection, Connection).NewCommand(DirectCast(Source, Command).CommandText, DirectCast(Source, Command).Parameters)
        Else
            odbcCmd = DirectCast(ActiveConnection, Connection).NewCommand(CStr(Source))
        End If
        Using cmd As OdbcCommand = odbcCmd
            Using adapter As New OdbcDataAdapter(cmd)
                adapter.Fill(newTable)
            End Using
        End Using
        Table = newTable
        intPosition = 0
    End Sub

    Public Sub Close()
        If Table Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        Table = Nothing
    End Sub

    Public ReadOnly Property Fields As Fields
        Get
            If Table Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return New Fields(Me)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Return Fields(Index)
        End Get
    End Property

    Friend ReadOnly Property CurrentRow As DataRow
        Get
            If EOF Or BOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return Table.Rows(intPosition)
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return intPosition >= Table.Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return intPosition < 0 OrElse Table.Rows.Count = 0
        End Get
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return Table.Rows.Count
        End Get
    End Property

    ''' <summary>1-based position of the current row.</summary>
    Public ReadOnly Property AbsolutePosition As Integer
        Get
            Return intPosition + 1
        End Get
    End Property

    Public Sub MoveFirst()
        intPosition = 0
    End Sub

    Public Sub MoveLast()
        intPosition = Table.Rows.Count - 1
    End Sub

    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        intPosition += 1
    End Sub

    Public Sub MovePrevious()
        If BOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        intPosition -= 1
    End Sub

    Public Sub Move(ByVal NumRecords As Integer)
        intPosition = Math.Max(-1, Math.Min(Table.Rows.Count, intPosition + NumRecords))
    End Sub

    ''' <summary>The rows from the current one on, as Object(field, row); leaves the recordset at EOF.</summary>
    Public Function GetRows() As Object(,)
        Dim intRows As Integer = Table.Rows.Count - intPosition
        Dim result(Table.Columns.Count - 1, intRows - 1) As Object
        For r As Integer = 0 To intRows - 1
            For c As Integer = 0 To Table.Columns.Count - 1
                result(c, r) = Table.Rows(intPosition + r)(c)
            Next
        Next
        intPosition = Table.Rows.Count
        Return result
    End Function

    ''' <summary>The rows from the current one on as text, each field and each row followed by its delimiter
    ''' but the last field of a row; leaves the recordset after the last row read.</summary>
    Public Function GetString(Optional ByVal StringFormat As StringFormatEnum = StringFormatEnum.adClipString, Optional ByVal NumRows As Integer = -1, Optional ByVal ColumnDelimeter As String = vbTab, Optional ByVal RowDelimeter As String = vbCr, Optional ByVal NullExpr As String = "") As String
        Dim text As New System.Text.StringBuilder()
        Dim intRead As Integer = 0
        While Not EOF AndAlso (NumRows < 0 OrElse intRead < NumRows)
            For c As Integer = 0 To Table.Columns.Count - 1
                If c > 0 Then text.Append(ColumnDelimeter)
                Dim value As Object = Table.Rows(intPosition)(c)
                If IsDBNull(value) Then text.Append(NullExpr) Else text.Append(CStr(value))
            Next
            text.Append(RowDelimeter)
            intPosition += 1
            intRead += 1
        End While
        Return text.ToString()
    End Function
End Class

''' <summary>Old name of the creatable recordset class.</summary>
Public Class RecordsetClass
    Inherits Recordset
End Class
