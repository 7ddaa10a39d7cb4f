' Moves static camera positions between a mission file and the Cameras table, keyed by the user's
' host and theatre plus a map name. subGetCameras reads on from the shared srMissionMA reader and
' replaces the stored rows with those listed under [STATICCAMERA]. Through strLine it hands back
' the line where it stopped, so the caller can go on parsing from there. subAddCameras reads the
' rows back as text lines into strMissionCamera. Every text value goes through fnSQLText before
' being put into SQL.
Imports ADODB

Module modCamera

#Region "Variables"

#End Region

#Region "Methods & Functions"
    '******************************************************************************************
    'Subroutine to get Camera in which temp db.
    '******************************************************************************************
    Public Sub subGetCameras(ByVal item As Integer, ByRef strLine As String)

        Try
            Dim strTemp As String
            Dim astrParts() As String

            ' The old rows for this host, theatre and map are removed before the scan, so they are
            ' gone even when no [STATICCAMERA] section is found.
            strTemp = "DELETE " & modDB.strSQLglob(item) & " FROM Cameras " _
            & "WHERE Host = '" & fnSQLText(User(item).TxtHost) & "' AND " _
            & "Theatre = '" & fnSQLText(User(item).TxtTheatre) & "' AND " _
            & "Map = '" & fnSQLText(modMissionAnalyzer.strThisMap) & "'"
            modDB.ExecuteDBCommand(item, strTemp, True)

            ' The search starts with the current strLine, so a header the caller already read
            ' counts. Meeting one of the listed section headers or the end of the file leaves
            ' without inserting anything, with strLine holding that header or Nothing.
            Do Until InStr(UCase(strLine), "[STATICCAMERA]") > 0
                If InStr(UCase(strLine), "[BUILDINGS]") > 0 Or InStr(UCase(strLine), "[BRIDGE]") > 0 Or _
                InStr(UCase(strLine), "[HOUSE]") > 0 Or InStr(UCase(strLine), "[MODSLOT]") > 0 Then
                    Exit Sub
                End If

                strLine = srMissionMA.ReadLine()
                If strLine Is Nothing Then
                    Exit Sub
                End If
            Loop

            strLine = srMissionMA.ReadLine()
            ' The loop ends at the end of the file or at any line whose first character is "[",
            ' which leaves the next section header in strLine for the caller.
            Do Until strLine Is Nothing OrElse InStr(strLine, "[") = 1 Or InStr(UCase(strLine), "[BRIDGE]") > 0 Or _
            InStr(UCase(strLine), "[HOUSE]") > 0
                ' Blank lines are skipped. Other lines must hold X, Y and altitude split by single
                ' spaces, e.g. "1200 3400 150"; fewer than three parts throws, and the remaining
                ' lines are not stored.
                If Trim(strLine) <> "" Then
                    astrParts = Split(Trim(strLine), " ")

                    strTemp = "INSERT INTO Cameras (Host,Theatre,Map,X,Y,Altitude) " _
                    & "VALUES ('" & fnSQLText(User(item).TxtHost) & "', " _
                    & "'" & fnSQLText(User(item).TxtTheatre) & "', " _
                    & "'" & fnSQLText(modMissionAnalyzer.strThisMap) & "', '" & fnSQLText(astrParts(0)) & "', " _
                    & "'" & fnSQLText(astrParts(1)) & "', '" & fnSQLText(astrParts(2)) & "')"
                    modDB.ExecuteDBCommand(item, strTemp, True)
                End If

                strLine = srMissionMA.ReadLine()
            Loop

        Catch ex As Exception
            ' Rows inserted before the failure stay in the table.
            MessageBox("modCamera.subGetCameras: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    '******************************************************************************************
    'Subroutine to get Camera details
    '******************************************************************************************
    Public Sub subAddCameras(ByVal item As Integer)

        Dim Rs As New Recordset
        Dim strSQL As String

        Try
            strSQL = "SELECT * FROM Cameras " _
            & "WHERE Host = '" & fnSQLText(User(item).TxtHost) & "' AND " _
            & "Theatre = '" & fnSQLText(User(item).TxtTheatre) & "' AND " _
            & "Map = '" & fnSQLText(strThisMissionMap) & "'"

            openDBRecordset(item, Rs, strSQL)
            While Not Rs.EOF
                ' strMissionCamera is only appended to here. For example, X=1200, Y=3400 and
                ' Altitude=150 add two spaces, then "1200 3400 150" and CRLF.
                strMissionCamera = strMissionCamera & " " & _
                " " & Rs.Fields("X").Value & _
                " " & Rs.Fields("Y").Value & _
                " " & Rs.Fields("Altitude").Value & vbCrLf

                Rs.MoveNext()
            End While

            Rs.Close()

        Catch ex As Exception
            MessageBox("modCamera.subAddCameras: " & Err.Number & " " & Err.Description, vbCritical)
        End Try
    End Sub

    '******************************************************************************************
    'Function to double single quotes in a text value used in SQL
    '******************************************************************************************
    Private Function fnSQLText(ByVal strValue As String) As String
        ' For example, it's becomes it''s, so the value stays inside its quoted SQL literal.
        Return Replace(strValue, "'", "''")
    End Function
#End Region

End Module
