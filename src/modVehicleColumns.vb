' Each function reads the first Convoys_Vehicles row whose ObjType matches a column type and whose
' History_SFX equals CS_HSFX_Mod, through the database chosen by item. One returns that row's
' Number_Vehicles; the other turns one Stationary_Member field into a prefixed member name. Errors
' are shown in a message box, not raised, so callers then get 0 or Nothing.
Option Strict Off
Option Explicit On
Module modVehicleColumns
    ' - No longer using coded columns; Columns relegated to history of former movement

    'returns the total number of GTM in column
    Function intColumnStrength(ByVal item As Integer, ByVal strColumnType As String) As Integer
        Dim RS As ADODB.Recordset = New ADODB.Recordset
        Dim SQL As String

        Try
            ' Doubling single quotes keeps a type name with an apostrophe inside the SQL string
            ' literal.
            SQL = "SELECT * FROM Convoys_Vehicles " & "WHERE ObjType = '" & Replace(strColumnType, "'", "''") & "' AND History_SFX=" & CS_HSFX_Mod & ";"

            Call modDB.openDBRecordset(item, RS, SQL) 'never record HSFX

            If RS.EOF = True Then
                ' A missing type quietly gives a strength of 0, with no message.
                intColumnStrength = 0
            Else
                intColumnStrength = RS.Fields("Number_Vehicles").Value
            End If

            RS.Close()

        Catch ex As Exception
            basMess.MessageBox("modVehicleColumns.intColumnStrength: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        Finally
            ' This closes the recordset only if it is still open, because a normal run has already
            ' closed it.
            If RS.State > 0 Then RS.Close()
        End Try

    End Function

    'returns coded text string describing column member based on column type
    Function strParkedColumnMember(ByVal item As Integer, ByVal intMember As Integer, ByVal strColumnType As String) As String
        Dim RS As ADODB.Recordset = New ADODB.Recordset
        Dim strFieldName As String
        Dim SQL As String

        Try
            SQL = "SELECT * FROM Convoys_Vehicles " & "WHERE ObjType = '" & Replace(strColumnType, "'", "''") & "' AND History_SFX=" & CS_HSFX_Mod & ";"

            Call modDB.openDBRecordset(item, RS, SQL) 'never record HSFX

            If RS.EOF = True Then
                ' An unknown type gives an empty string after the user is told.
                strParkedColumnMember = ""
                Call basMess.MessageBox("modVehicleColumns.strParkedColumnMember: no such Column type as " & strColumnType, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            Else
                ' intMember counts from zero but the fields count from one, so member 0 reads
                ' Stationary_Member_1.
                strFieldName = "Stationary_Member_" & CStr(intMember + 1)

                strParkedColumnMember = RS.Fields(strFieldName).Value

                '! This routine is to account for crashes with move_artillery_to_battery!
                If InStr(strParkedColumnMember, "Artillery") > 0 Then
                    ' InStr compares case-sensitively here, so only values containing "Artillery"
                    ' exactly get this prefix.
                    strParkedColumnMember = "vehicles.artillery." & strParkedColumnMember
                Else
                    strParkedColumnMember = "vehicles.stationary." & strParkedColumnMember
                End If
            End If

            RS.Close()

        Catch ex As Exception
            basMess.MessageBox("modVehicleColumns.strParkedColumnMember: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        Finally
            If RS.State > 0 Then RS.Close()
        End Try

    End Function

End Module
