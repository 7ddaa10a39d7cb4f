' Two routines refresh mission state in the database for the given item. subUpdateTransitDelays
' reads every row of Resupply_Replacements and shortens each row's Transit by the mission length.
' It then merges rows that have become identical apart from Number_Objects by summing their
' counts, empties the table and writes the merged rows back. subInitializeTargetObjects copies one
' row of object values from Destruction_Targets, or its HSFX variant, into the module's DT_
' globals. Both routines report errors in a message box instead of passing them to the caller.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module basMissionBuilder

    ''' <summary>
    ''' The whole table is read and its recordset closed before the DELETE runs, because the new
    ''' rows are rebuilt only from the Hashtable. An exception after the DELETE leaves the table
    ''' holding only the rows inserted up to that point.
    ''' </summary>
    Private Sub subUpdateTransitDelays(ByVal item As Integer)

        Dim arrData() As Object
        Dim sSQL As String
        Dim varNumberObjects As Object
        Dim varCommitted As Object
        Dim varKey As Object
        Dim rsVariable As New ADODB.Recordset
        ' Maps a key made of every column except Number_Objects, joined with "|", to the summed
        ' Number_Objects of all rows that share that key.
        Dim htDictionary As New Hashtable
        Dim enumerator As IDictionaryEnumerator
        Dim varObjType As Object
        Dim varUnit_Name As Object
        Dim varMap As Object
        Dim varSupplyPoint As Object
        Dim varUsed As Object
        Dim varTransit As Object
        Try

            sSQL = "SELECT * FROM Resupply_Replacements"
            Call openDBRecordset(item, rsVariable, sSQL)
            'loop through entire table
            While rsVariable.EOF = False

                varSupplyPoint = rsVariable.Fields("Supply_Point").Value
                varMap = rsVariable.Fields("Map").Value
                varNumberObjects = rsVariable.Fields("Number_Objects").Value
                varCommitted = rsVariable.Fields("Committed").Value
                varObjType = rsVariable.Fields("ObjType").Value
                varUnit_Name = rsVariable.Fields("Unit_Name").Value
                varUsed = rsVariable.Fields("Used").Value
                varTransit = rsVariable.Fields("Transit").Value

                ' Remove a day from the transit delayed object. If result is < 0, then assign 0 transit time
                varTransit = Math.Max(varTransit - CS_Mission_Length, 0)

                ' The key uses the already reduced Transit, so rows that differed only in transit
                ' can now coincide. For example, with a mission length of 1, a row with transit 0
                ' and one with transit 1 both end with transit 0, and their counts merge.
                varKey = varSupplyPoint & "|" & varMap & "|" & CStr(varCommitted) & "|" & varObjType & "|" _
                        & varUnit_Name & "|" & CStr(varUsed) & "|" & CStr(varTransit)

                'test for existence and add to the dictionary if necessary
                If htDictionary.ContainsKey(varKey) Then
                    ' Option Strict is off, so + on these Object values is resolved at run time.
                    ' Counts 3 and 2 for the same key give 5.
                    htDictionary(varKey) = htDictionary(varKey) + varNumberObjects
                Else
                    htDictionary(varKey) = varNumberObjects
                End If

                rsVariable.MoveNext()
            End While

            rsVariable.Close()
            'update Resupply_Replacements
            sSQL = "DELETE " & strSQLglob(item) & " FROM Resupply_Replacements;"
            ' Removes every row of the table. The value of strSQLglob is placed between DELETE and
            ' FROM.
            Call ExecuteDBCommand(item, sSQL, True)

            'loop through entire dictionary
            enumerator = htDictionary.GetEnumerator
            While enumerator.MoveNext
                varKey = enumerator.Key
                varNumberObjects = enumerator.Value
                ' Split returns the seven key fields in the order they were joined: supply point,
                ' map, committed, object type, unit name, used, transit.
                arrData = Split(CStr(varKey), "|")
                ' Only the text fields go through strSQLquote. Committed, Used, Transit and the
                ' summed count are written as quoted literals. Hashtable enumeration order is
                ' unspecified, so rows are not re-inserted in their original order.
                sSQL = "INSERT INTO Resupply_Replacements(Supply_Point,Map,Number_Objects,Committed,ObjType,Unit_Name,Used,Transit) " & _
                "Values ('" & strSQLquote(CStr(arrData(0))) & "','" & strSQLquote(CStr(arrData(1))) & "','" & CStr(varNumberObjects) & "','" & CStr(arrData(2)) & "','" & _
                strSQLquote(CStr(arrData(3))) & "','" & strSQLquote(CStr(arrData(4))) & "','" & CStr(arrData(5)) & "','" & CStr(arrData(6)) & "');"
                Call ExecuteDBCommand(item, sSQL, True)

            End While

        Catch excError As Exception
            MessageBox("basMissionBuilder.subUpdateTransitDelays: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)

        Finally
            ' If an exception struck before the normal Close, the recordset may still be open,
            ' which a State above zero shows, so it is closed here.
            If rsVariable.State > 0 Then rsVariable.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Only the first row of the chosen table is read, and any further rows are ignored.
    ''' CS_HSFX_Mod equal to 1 selects the HSFX table, and any other value selects the standard one.
    ''' </summary>
    Private Sub subInitializeTargetObjects(ByVal item As Integer)

        Dim objRecordset As New ADODB.Recordset
        Dim sSQL As String
        Try

            If CS_HSFX_Mod = 1 Then
                sSQL = "SELECT * FROM Destruction_Targets_HSFX;"
            Else
                sSQL = "SELECT * FROM Destruction_Targets;"
            End If
            Call openDBRecordset(item, objRecordset, sSQL)

            ' When the table is empty, a message is shown and every DT_ global keeps whatever
            ' value it held before.
            If objRecordset.EOF Then
                MessageBox("basMissionBuilder.subInitializeTargetObjects: No data found!", MsgBoxStyle.Critical)
            Else
                DT_Allied_Industrial_Target = objRecordset.Fields("Allied_Industrial_Target").Value
                DT_Allied_Railway_Target = objRecordset.Fields("Allied_Railway_Target").Value
                DT_Axis_Industrial_Target = objRecordset.Fields("Axis_Industrial_Target").Value
                DT_Axis_Railway_Target = objRecordset.Fields("Axis_Railway_Target").Value
                DT_Neutral_Industrial_Target = objRecordset.Fields("Neutral_Industrial_Target").Value
                DT_Neutral_Railway_Target = objRecordset.Fields("Neutral_Railway_Target").Value
                DT_Supply_Drop_Target = objRecordset.Fields("Supply_Drop_Target").Value

                DT_Concrete_Runway_Light = objRecordset.Fields("Concrete_Runway_Light").Value
                DT_Grass_Runway_Light = objRecordset.Fields("Grass_Runway_Light").Value
                DT_Bright_Light = objRecordset.Fields("Bright_Light").Value
                DT_Dim_Light = objRecordset.Fields("Dim_Light").Value
                DT_Campfire = objRecordset.Fields("Campfire").Value
                DT_Green_Light = objRecordset.Fields("Green_Light").Value
                DT_Red_Light = objRecordset.Fields("Red_Light").Value

                DT_Infrastructure_Fire_1 = objRecordset.Fields("Infrastructure_Fire_1").Value
                DT_Infrastructure_Fire_2 = objRecordset.Fields("Infrastructure_Fire_2").Value
                DT_Infrastructure_Smoke_1 = objRecordset.Fields("Infrastructure_Smoke_1").Value
                DT_Infrastructure_Smoke_2 = objRecordset.Fields("Infrastructure_Smoke_2").Value
                DT_Infrastructure_Smoke_3 = objRecordset.Fields("Infrastructure_Smoke_3").Value

                DT_Combat_Fire_1 = objRecordset.Fields("Infrastructure_Fire_1").Value
                DT_Combat_Fire_2 = objRecordset.Fields("Combat_Fire_2").Value
                DT_Combat_Smoke_1 = objRecordset.Fields("Combat_Smoke_1").Value
                DT_Combat_Smoke_2 = objRecordset.Fields("Combat_Smoke_2").Value
                DT_Combat_Smoke_3 = objRecordset.Fields("Combat_Smoke_3").Value
                DT_Combat_Smoke_4 = objRecordset.Fields("Combat_Smoke_4").Value

                DT_Siren = objRecordset.Fields("Siren").Value
                DT_Searchlight = objRecordset.Fields("Searchlight").Value

                DT_Sandbags_Round = objRecordset.Fields("Sandbags_Round").Value
                DT_Sandbags_Wall = objRecordset.Fields("Sandbags_Wall").Value

                DT_Windsock_Strong = objRecordset.Fields("Windsock_Strong").Value
                DT_Windsock_Medium = objRecordset.Fields("Windsock_Medium").Value
                DT_Windsock_Light = objRecordset.Fields("Windsock_Light").Value

                DT_Factory_District_Large = objRecordset.Fields("Factory_District_Large").Value
                DT_Factory_District_Medium = objRecordset.Fields("Factory_District_Medium").Value
                DT_Factory_District_Small = objRecordset.Fields("Factory_District_Small").Value
                DT_Factory_Partial = objRecordset.Fields("Factory_Partial").Value
            End If

            objRecordset.Close()


        Catch excError As Exception
            ' Field-read failures, such as a missing column name, land here and stop the
            ' assignments at that column. The globals already set keep their new values.
            MessageBox("basMissionBuilder.subInitializeTargetObjects: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try


    End Sub

End Module
