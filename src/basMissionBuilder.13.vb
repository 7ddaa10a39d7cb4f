' Classifies each target in hashTarget as an industrial installation, a railway station or a
' military unit by looking it up in the database for the current map. For each installation and
' station it adds static object lines to strMissionStationary and records their in-game names in
' Unit_Name_Mapping. It also builds the red and blue briefing target lists. Module state is shared
' throughout: intStatic numbers the statics, strSQLUNM queues batched inserts, and
' hashTargetSuburb carries distinct city and sector pairs from the first pass to the second.
' subMapTargetStrings runs last because it reads the mapping rows written before it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Module basMissionBuilder
    '====================================================================================================
    'CREATES MISSION TARGET LIST FOR LOADPLAN
    Private Sub subGenerateInfrastructureTargets(ByVal item As Integer)
        ' X counts the rows queued in strSQLUNM during this call, and it alone decides whether the
        ' batch is flushed at the end.
        Dim X, intDummy As Integer
        Dim rsTemp As New ADODB.Recordset
        Dim strSQL As String
        Dim strName As String
        Dim strAtackingSide As String
        Dim strLine As String
        Dim strKey As String
        Dim strDummy As String
        Dim strTargetSuburb As String
        Dim objTargetSuburb As SE_TargetSuburb
        Dim objEnumerator As IDictionaryEnumerator
        Dim objSuburbEnumerator As IDictionaryEnumerator
        Try
            '****************************************
            'PART FOR INFRASTRUCTURE ASSETS
            '****************************************
            With objTargetSuburb
                X = 0
                objEnumerator = hashTarget.GetEnumerator()
                While objEnumerator.MoveNext
                    strKey = objEnumerator.Key
                    strAtackingSide = objEnumerator.Value
                    ' "not identified" is a marker that lets each lookup stage run only when the
                    ' earlier one found nothing; anything still unmatched ends up as "Military
                    ' Unit".
                    .Type = "not identified"
                    '-----
                    If CS_HSFX_Mod = 0 Then
                        strSQL = "SELECT City, Sector, Installation_Type FROM Industrial_Installations WHERE Location = '" & strSQLquote(strKey) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "' AND (Installation_Type = 'Factory' OR Installation_Type = 'Fuel');"
                    Else
                        strSQL = "SELECT City, Sector, Installation_Type FROM Industrial_Installations WHERE Location = '" & strSQLquote(strKey) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "'"
                    End If
                    Call openDBRecordset(item, rsTemp, strSQL)
                    ' Only the first returned row is read, and the ElseIf test is the complement
                    ' of the If, so a found row always gets a type.
                    If rsTemp.EOF = False Then
                        If rsTemp.Fields("Installation_Type").Value <> "Fuel" Then
                            .Type = "Factory"
                        ElseIf rsTemp.Fields("Installation_Type").Value = "Fuel" Then
                            .Type = "Fuel Dump"
                        End If
                        .City = rsTemp.Fields("City").Value
                        .Sector = rsTemp.Fields("Sector").Value
                        .Aggressor = strAtackingSide
                    End If : rsTemp.Close()
                    '-----
                    If .Type = "not identified" Then
                        ' Stations carry no sector, so the key itself becomes the city and the
                        ' sector is blank, giving a suburb key such as "Key|".
                        .City = strKey : .Sector = "" : .Aggressor = strAtackingSide
                        strSQL = "SELECT * FROM Railway_Stations WHERE Station_Name = '" & strSQLquote(strKey) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "'"
                        Call openDBRecordset(item, rsTemp, strSQL)
                        If rsTemp.EOF = False Then
                            .Type = "Railway Station"
                            strDummy = getRailwayDummyObject(rsTemp.Fields("Control").Value)
                            intDummy = intNationality(rsTemp.Fields("Control").Value)
                            ' Names come from the shared counter intStatic, so they stay unique
                            ' across both loops: 7 gives "7_Static", and the counter then moves to
                            ' 8.
                            strName = intStatic & "_Static"
                            '-------------------
                            strLine = "  " & strName & " " & strDummy & " " & CStr(intDummy) & " " & strPad(rsTemp.Fields("Target_X").Value) & " " & strPad(rsTemp.Fields("Target_Y").Value) & " " & strPad(rsTemp.Fields("Target_Z").Value) & " 0.0" & vbCrLf
                            strMissionStationary = strMissionStationary & strLine
                            '-------------------
                            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then

                                X = X + 1
                                strSQLUNM = strSQLUNM & "('INF_" & strSQLquote(rsTemp.Fields("Station_Name").Value) & "', '" & strName & "', '" & strSQLquote(strNationality(intDummy)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis'),"
                            Else
                                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('INF_" & strSQLquote(rsTemp.Fields("Station_Name").Value) & "', '" & strName & "', '" & strSQLquote(strNationality(intDummy)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')"
                                ExecuteDBCommand(item, strSQL, True)
                            End If
                            intStatic = intStatic + 1
                        End If : rsTemp.Close()
                    End If
                    ' Targets not found in either table get no static line and no briefing line.
                    If .Type = "not identified" Then .Type = "Military Unit"
                    If .Type <> "Military Unit" Then
                        ' Targets sharing a city and sector collapse into one hashTargetSuburb
                        ' entry, with later ones overwriting earlier ones, so each sector is
                        ' expanded only once in the second pass.
                        strTargetSuburb = .City & "|" & .Sector
                        hashTargetSuburb(strTargetSuburb) = objTargetSuburb
                        ' Only "R", in either case, goes to red. Any other value, including an
                        ' empty one, goes to blue. Each side lists a sector once.
                        ' "\n" stays a backslash followed by n. VB strings have no escape
                        ' sequences, so the briefing text keeps both characters.
                        strLine = "  " & .City & " " & .Sector & "\n"
                        If UCase(strAtackingSide) = "R" Then
                            If InStr(strTargetsRed, strLine) <= 0 Then strTargetsRed = strTargetsRed & strLine
                        Else
                            If InStr(strTargetsBlue, strLine) <= 0 Then strTargetsBlue = strTargetsBlue & strLine
                        End If
                    End If
                End While
                ' Whichever list was built is wrapped in a header and put in front of that side's
                ' properties text; an empty list gets the "No confirmed" header. The ElseIf test
                ' is always true when it is reached.
                If Len(strTargetsRed) = 0 Then
                    strTargetsRed = "No confirmed target installations.\n_________________________________\n\nAvailable Flights:\n\n"
                    strPropertiesRed = strTargetsRed & strPropertiesRed
                ElseIf Len(strTargetsRed) > 0 Then
                    strTargetsRed = "Confirmed target installations:\n" & strTargetsRed & "_________________________________\n\nAvailable Flights:\n\n"
                    strPropertiesRed = strTargetsRed & strPropertiesRed
                End If
                If Len(strTargetsBlue) = 0 Then
                    strTargetsBlue = "No confirmed target installations.\n_________________________________\n\nAvailable Flights:\n\n"
                    strPropertiesBlue = strTargetsBlue & strPropertiesBlue
                ElseIf Len(strTargetsBlue) > 0 Then
                    strTargetsBlue = "Confirmed target installations:\n" & strTargetsBlue & "_________________________________\n\nAvailable Flights:\n\n"
                    strPropertiesBlue = strTargetsBlue & strPropertiesBlue
                End If
                ' The second pass places every operational installation in each distinct city and
                ' sector, not only the location named in hashTarget.
                objSuburbEnumerator = hashTargetSuburb.GetEnumerator()
                While objSuburbEnumerator.MoveNext
                    objTargetSuburb = hashTargetSuburb.Item(objSuburbEnumerator.Key)
                    ' Entries typed "Station" or "Military Unit" are skipped; every other stored
                    ' entry queries operational installations by its city, sector and map.
                    If .Type <> "Station" And .Type <> "Military Unit" Then
                        If CS_HSFX_Mod = 0 Then
                            strSQL = "SELECT * FROM Industrial_Installations WHERE City = '" & strSQLquote(.City) & "' AND Status = 'Operational' AND Sector = '" & strSQLquote(.Sector) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "' AND (Installation_Type = 'Factory' OR Installation_Type='Fuel');"
                        Else
                            strSQL = "SELECT * FROM Industrial_Installations WHERE City = '" & strSQLquote(.City) & "' AND Status = 'Operational' AND Sector = '" & strSQLquote(.Sector) & "' AND Map = '" & strSQLquote(strThisMissionMap) & "'"
                        End If
                        Call openDBRecordset(item, rsTemp, strSQL)
                        While rsTemp.EOF = False
                            'GET DUMMY UNIT
                            strName = intStatic & "_Static"
                            ' The dummy object depends on the owner and the installation type. A
                            ' name containing lowercase "ship" (binary, case-sensitive compare)
                            ' gets the extra fields " 0 0 1.0" on its line.
                            strDummy = getTargetDummyObject(rsTemp.Fields("Controlled").Value, rsTemp.Fields("Installation_Type").Value)
                            If InStr(strDummy, "ship", CompareMethod.Binary) > 0 Then
                                strLine = "  " & strName & " " & strDummy & " " & intNationality(rsTemp.Fields("Controlled").Value) & " " & strPad(rsTemp.Fields("IA_X").Value) & " " & strPad(rsTemp.Fields("IA_Y").Value) & " " & strPad(rsTemp.Fields("IA_Z").Value) & " 0.0 0 0 1.0" & vbCrLf
                            Else
                                strLine = "  " & strName & " " & strDummy & " " & intNationality(rsTemp.Fields("Controlled").Value) & " " & strPad(rsTemp.Fields("IA_X").Value) & " " & strPad(rsTemp.Fields("IA_Y").Value) & " " & strPad(rsTemp.Fields("IA_Z").Value) & " 0.0" & vbCrLf
                            End If
                            strMissionStationary = strMissionStationary & strLine
                            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
                                X = X + 1
                                ' The nationality stored here is the raw Controlled value, whereas
                                ' station rows store strNationality of the numeric code.
                                strSQLUNM = strSQLUNM & "('INF_" & strSQLquote(rsTemp.Fields("Location").Value) & "', '" & strName & "', '" & strSQLquote(rsTemp.Fields("Controlled").Value) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis'),"
                            Else
                                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('INF_" & strSQLquote(rsTemp.Fields("Location").Value) & "', '" & strName & "', '" & strSQLquote(rsTemp.Fields("Controlled").Value) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')"
                                ExecuteDBCommand(item, strSQL, True)
                            End If
                            intStatic = intStatic + 1
                            '--
                            rsTemp.MoveNext()
                        End While
                        rsTemp.Close()
                    End If
                End While
                ' The batch is flushed only when rows were queued. This must happen before
                ' subMapTargetStrings, which queries Unit_Name_Mapping for this theatre and
                ' mission.
                If User(item).DatabaseProvider = "mysql" And X > 0 And User(item).chkUseExtendedInserts = True Then subWriteUnitNameMapping(item)
                '--
                subMapTargetStrings(item)
            End With
        Catch ex As Exception
            ' An exception ends the rest of the build and reports Err.Number and Err.Description;
            ' lines already appended to the shared strings remain.
            Call basMess.MessageBox("basMissionBuilder.subGenerateInfrastructureTargets: " & CStr(Err.Number) & " " & Err.Description, 16)
        End Try
    End Sub
    '====================================================================================================
    Private Sub subMapTargetStrings(ByVal item As Integer)
        ' Replaces each hashTarget key in strMissionWingList with the in-game name recorded for it
        ' in Unit_Name_Mapping, so it depends on rows written earlier in the same mission build.
        Dim rsTemp As New ADODB.Recordset
        Dim strSQL As String
        Dim strTarget As String
        Dim strName As String
        Dim strWingmanKey As String
        Dim objEnumerator As IDictionaryEnumerator
        Try
            '=================================
            'mapping string for wingman names
            strMissionWingList = VB.Replace(strMissionWingList, "  &", " &")
            ' Double spaces before "&" are collapsed first, so each entry takes the form "key &"
            ' that the replacement below searches for.
            objEnumerator = hashTarget.GetEnumerator()
            While objEnumerator.MoveNext
                strWingmanKey = objEnumerator.Key
                'this will exclude the statics
                If InStr(strWingmanKey, "_Factory") > 0 Or InStr(strWingmanKey, "_Fuel") > 0 Or InStr(strWingmanKey, "_Station_") > 0 Or InStr(strWingmanKey, "SupplyDump_") > 0 Then
                    ' Keys containing "_Factory", "_Fuel", "_Station_" or "SupplyDump_" were
                    ' stored as "INF_" plus the key and are matched exactly. Other keys match by
                    ' prefix: "Unit1" matches both "Unit1(2)" and "Unit10", since "Unit1%" already
                    ' covers the first pattern.
                    strTarget = "= 'INF_" & strSQLquote(strWingmanKey) & "'"
                Else
                    strTarget = "LIKE '" & strSQLquote(strWingmanKey) & "(%)' OR Unit_Name LIKE '" & strSQLquote(strWingmanKey) & "%'"
                End If
                strSQL = "SELECT * FROM Unit_Name_Mapping WHERE (Unit_Name " & strTarget & ") AND Theatre = '" & strSQLquote(User(item).TxtTheatre) & "' AND Mission = '" & strSQLquote(strThisMissionName) & ".mis'"
                Call openDBRecordset(item, rsTemp, strSQL)
                ' The query runs even for an empty key, but only non-empty keys are replaced. When
                ' several rows qualify, the last one read whose InGame_Name contains "_Static" or
                ' "_Chief" wins.
                If Len(strWingmanKey) > 0 Then
                    strName = ""
                    While rsTemp.EOF = False
                        If InStr(rsTemp.Fields("InGame_Name").Value, "_Static") > 0 Or InStr(rsTemp.Fields("InGame_Name").Value, "_Chief") > 0 Then
                            strName = rsTemp.Fields("InGame_Name").Value
                        End If
                        rsTemp.MoveNext()
                    End While
                    ' For example, "Depot &" with a mapped row "12_Static" becomes "12_Static &".
                    ' If no row qualifies, strName stays empty and "Depot &" becomes " &".
                    strMissionWingList = VB.Replace(strMissionWingList, strWingmanKey & " &", strName & " &")
                End If
                ' rsTemp is closed on every pass because the same recordset is reopened for the
                ' next key.
                rsTemp.Close()
            End While
        Catch ex As Exception
            ' An error stops the remaining replacements, and keys already processed keep their new
            ' names.
            Call basMess.MessageBox("basMissionBuilder.subMapTargetStrings: " & CStr(Err.Number) & " " & Err.Description, 16)
        End Try
    End Sub
    '====================================================================================================
End Module
