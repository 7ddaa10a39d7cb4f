Partial Module modMissionAnalyzer
    '   Module-level variables.

    '   Note that in the next four objects "Navy" is used when
    '   refering to combatant ships, remaining ship entries that
    '   are "Civilian" refer to non-combatant naval forces.

    Private Function strMapFromLoader(ByVal item As Integer, ByVal strMapLoader As String) As String
        '   Purpose:    Extract map name from map loader (e.g. 'Oryol/mapHorizScen? A')
        '   Inputs:     Map loader (e.g. 'Oryol/mapHorizScen? A')
        '               Player object (item)
        '   Outputs:    Map name (e.g. 'Oryol')
        '   Calls:      
        '   Called By:  subProcessMissionEntry,
        '   Modified:   8-April-2004,13-Jan-2006,8-Jan-2011
        '   Notes:      
        Dim strSQL As String
        Dim tmpRecordset1, tmpRecordset2 As ADODB.Recordset                         ' 8-Jan-2011

        tmpRecordset1 = New ADODB.Recordset                                         ' 8-Jan-2011
        tmpRecordset2 = New ADODB.Recordset                                         ' 8-Jan-2011

        Try
            '   Look up the sector whose summer or winter map matches
            '   the map loader. Note that SF allows the map
            '   object to be named anything. Use the actual map name.

            strSQL = "SELECT * FROM Sector_Seasons WHERE Summer_Map = '" & Replace(strMapLoader, "'", "''") & "' OR Winter_Map = '" & Replace(strMapLoader, "'", "''") & "'"
            Call modDB.openDBRecordset(item, tmpRecordset1, strSQL)                         ' 8-Jan-2011

            If tmpRecordset1.EOF Then
                Call basMess.MessageBox("Sector " & Left$(strMapLoader, InStr(strMapLoader, "/") - 1) & " is not supported in this database. Template initialization ceasing.", MsgBoxStyle.Critical)
                ' Returned in place of a sector name when the loader matches no summer or winter
                ' map. If an exception is caught, the function returns Nothing instead.
                strMapFromLoader = "unsupported map"
            Else
                '   Use the campaign sector recorded for this map loader

                strMapFromLoader = tmpRecordset1.Fields("Campaign_Sector").Value    '20-Oct-2003
            End If

            tmpRecordset1.Close
        Catch ex As Exception
            Call basMess.MessageBox("modMissionAnalyzer.strMapFromLoader: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Private Sub subMissionDuration(ByVal item As Integer, ByVal strLine As String)
        '   Purpose:    Record mission duration
        '   Inputs:     Player object (item)
        '               Text Line containing BEGIN/END
        '   Outputs:    Create table entry
        '   Calls:      
        '   Called By:  
        '   Modified:   4-April-2004,13-Jan-2006,8-Jan-2011
        '   Notes:      BEGIN & END commands are optional in FB/PF but the Mission_Commencement entry is always generated
        Dim tempMisStartDate As Date
        Dim strSQL As String

        Try
            If InStr(strLine, "BEGIN") <> 0 Then
                ' The first eight characters of the line are taken as the time of day (HH:mm:ss)
                ' and parsed later by CDate.
                BeginTime = Left$(strLine, 8)
            ElseIf InStr(strLine, "END") <> 0 Then
                EndTime = Left$(strLine, 8)
            End If

            ' BeginTime and EndTime are kept at module level between calls, so BEGIN and END may
            ' arrive on separate lines in either order. The duration is written on the call that
            ' completes the pair, and again on any later call while both are still set.
            If Len(BeginTime) > 0 And Len(EndTime) > 0 Then
                '   Both values found

                intMissionDuration = DateDiff(DateInterval.Second, CDate(BeginTime), CDate(EndTime))
                ' The times carry no date, so a mission that runs past midnight gives a negative
                ' difference and a day of 86400 seconds is added. For example, BEGIN 23:50:00 and
                ' END 00:10:00 give -85200 + 86400 = 1200 seconds.
                If intMissionDuration < 0 Then intMissionDuration = intMissionDuration + 86400

                ' The row is keyed on mission name, host and theatre, the same key that
                ' subMissionCommencement uses. Quotes are doubled so the values stay inside the
                ' SQL literals.
                strSQL = "UPDATE MissionData SET Duration = " & intMissionDuration & " WHERE (Mission_Name = '" & Replace(StrMissionName, "'", "''") & "' AND Host = '" & Replace(modCfg.User(item).TxtHost, "'", "''") & "' AND Theatre = '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "')"       '8-Sep-2003
                Call modDB.ExecuteDBCommand(item, strSQL, True)                     ' 8-Jan-2011

                tempMisStartDate = dtMissionStartDate
                ' The end of mission is the start date plus the duration, kept only as a time of
                ' day. For example, a start of 14:00:00 plus 5400 seconds gives "15:30:00".
                tempMisStartDate = DateAdd(DateInterval.Second, intMissionDuration, tempMisStartDate)
                strEndOfMission = Format$(tempMisStartDate, "HH:mm:ss")
            End If

        Catch ex As Exception
            Call basMess.MessageBox("modMissionAnalyzer.subMissionDuration: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes strMissionCommencement to the MissionData row for this mission, host and theatre.
    ''' </summary>
    Private Sub subMissionCommencement(ByVal item As Integer)
        '   Purpose:    Record mission commencement and find duration
        '   Inputs:     Player object (item)
        '   Outputs:    Create table entry
        '   Calls:      
        '   Called By:  
        '   Modified:   4-April-2004,13-Jan-2006,8-Jan-2011
        '   Notes:      
        Dim strSQL, strMisStartDate As String

        Try
            strMisStartDate = strMissionCommencement

            strSQL = "UPDATE MissionData SET Mis_Commencement = '" & Replace(strMisStartDate, "'", "''") & "' WHERE (Mission_Name = '" & Replace(StrMissionName, "'", "''") & "' AND Host = '" & Replace(modCfg.User(item).TxtHost, "'", "''") & "' AND Theatre = '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "')"      '8-Sep-2003
            Call modDB.ExecuteDBCommand(item, strSQL, True)                         ' 8-Jan-2011

        Catch ex As Exception
            Call basMess.MessageBox("modMissionAnalyzer.subMissionCommencement: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Only the prefixes 1- to 20- are recognised as a count. "21-Tank" is returned whole with a
    ''' quantity of 1.
    ''' </summary>
    Private Sub subParseArmour(ByVal strRawObjType As String, ByRef strObjType As String, ByRef intQuantity As Integer)
        '   Purpose:    Split object string into components
        '   Inputs:     Object name with prepended grouping (if any)
        '   Outputs:    Object type and number of objects
        '   Calls:      
        '   Called By:  subAddArmorItem, subTransferEnrgObject
        '   Modified:   4-April-2004,13-Jan-2006,8-Jan-2011
        '   Notes:      Object names can have preceding number separated by hyphen

        If Left$(strRawObjType, 2) = "1-" Or Left$(strRawObjType, 2) = "2-" Or _
            Left$(strRawObjType, 2) = "3-" Or Left$(strRawObjType, 2) = "4-" Or _
            Left$(strRawObjType, 2) = "5-" Or Left$(strRawObjType, 2) = "6-" Or _
            Left$(strRawObjType, 2) = "7-" Or Left$(strRawObjType, 2) = "8-" Or _
            Left$(strRawObjType, 2) = "9-" Or Left$(strRawObjType, 3) = "10-" Or _
            Left$(strRawObjType, 3) = "11-" Or Left$(strRawObjType, 3) = "12-" Or _
            Left$(strRawObjType, 3) = "13-" Or Left$(strRawObjType, 3) = "14-" Or _
            Left$(strRawObjType, 3) = "15-" Or Left$(strRawObjType, 3) = "16-" Or _
            Left$(strRawObjType, 3) = "17-" Or Left$(strRawObjType, 3) = "18-" Or _
            Left$(strRawObjType, 3) = "19-" Or Left$(strRawObjType, 3) = "20-" Then
            '   At least one vehicle

            strObjType = Mid$(strRawObjType, InStr(strRawObjType, "-") + 1)
            ' The quantity is the text before the first hyphen, and the type is everything after
            ' it, so later hyphens stay in the name. For example, "3-T-34" gives type "T-34" with
            ' quantity 3.
            intQuantity = CInt(Left$(strRawObjType, InStr(strRawObjType, "-") - 1))
        Else
            '   Single vehicle

            strObjType = strRawObjType
            intQuantity = 1
        End If
    End Sub

    ''' <summary>
    ''' Returns Normal_Group_Strength for the given object type from the first matching row.
    ''' </summary>
    Private Function intMaximumStrength(ByVal item As Integer, ByVal strObjectType As String) As Integer
        '   Purpose:    Determine maximum 'normal' strength for unit type
        '   Inputs:     Object name to find maximum strength for
        '   Outputs:    Maximum strength or 0
        '   Calls:      
        '   Called By:  subExtractGroundStrengths, subExtractNavalStrengths
        '   Modified:   8-April-2004
        '   Notes:      
        Dim tmpRecordset As ADODB.Recordset = New ADODB.RecordsetClass()

        Try
            Dim strSQL As String = "SELECT Normal_Group_Strength FROM Object_Specifications WHERE Object_Type = '" & Replace(strObjectType, "'", "''") & "';"
            Call modDB.openDBRecordset(item, tmpRecordset, strSQL)                       ' 8-Jan-2011

            If tmpRecordset.EOF OrElse IsDBNull(tmpRecordset.Fields("Normal_Group_Strength").Value) Then
                '   No unit of required type found, or its strength is empty
                '   Possibly a new unit type. Assign max strength to 1 and
                '   warn player to update Object_Specifications table in DB.

                Call basMess.MessageBox("No maximum strength listed for units of type " & strObjectType & ". Setting to strength = 1", MsgBoxStyle.Information)
                ' A missing Object_Specifications row or an empty strength yields 1, not 0. If an
                ' exception is caught, the function returns the Integer default of 0.
                intMaximumStrength = 1
            Else
                '   Return maximum unit strength

                intMaximumStrength = tmpRecordset.Fields("Normal_Group_Strength").Value
            End If

            '   Housekeeping

            tmpRecordset.Close()

        Catch ex As Exception
            Call basMess.MessageBox("modMissionAnalyzer.intMaximumStrength: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Splits the template into background, Allied (RED) and Axis (BLUE) objective texts and
    ''' replaces this sector's row with them. A block whose tag is missing is stored as an empty
    ''' string.
    ''' </summary>
    Private Sub subLoadCampaignObjectives(ByVal item As Integer)
        '   Purpose:    Insert Campaign Objectives into the Objectives table
        '   Inputs:     Player object (item)
        '   Outputs:    DB table
        '   Calls:      basMess.MessageBox
        '               modDB.ExecuteDBCommand
        '               modDB.strSQLglob
        '               modUtilities.strEncodeQ
        '   Called By:  
        '   Modified:   12-March-2004,14-Oct-2004,13-Jan-2006,8-Jan-2011
        '   Notes:      

        Dim intBGStartPoint, intBGEndPoint As Integer
        Dim objReader As System.IO.StreamReader
        Dim strSQL, strBG, strBGobj, strAllBG, strAlliedBG, strAxisBG As String

        Try

            ' "undefined" marks an unset template name. Without a readable template,
            ' Sector_Objectives is left untouched.
            If strPropertiesTemplateFileName <> "undefined" And System.IO.File.Exists(strPropertiesTemplateFileName) Then
                '   read the template
                objReader = System.IO.File.OpenText(strPropertiesTemplateFileName)  '   set to read
                strAllBG = ""

                Do While objReader.Peek <> -1
                    ' ReadLine drops the line breaks and the lines are joined with no separator,
                    ' so the tag searches below run across the whole template as one string.
                    strAllBG = strAllBG & objReader.ReadLine()
                Loop
                objReader.Close()

                strBGobj = ""
                '   Find background objective

                If InStr(UCase$(strAllBG), "<ARMY NONE>") > 0 Then
                    ' Adding 11, the length of "<ARMY NONE>", makes the start point the first
                    ' character after the tag.
                    intBGStartPoint = InStr(UCase$(strAllBG), "<ARMY NONE>") + 11
                    ' This end tag is searched from the start of the whole text, so the first
                    ' </ARMY> in the file closes this block. The NONE block therefore has to come
                    ' before the RED and BLUE blocks.
                    intBGEndPoint = InStr(UCase$(strAllBG), "</ARMY>")
                    strBGobj = Mid$(strAllBG, intBGStartPoint, intBGEndPoint - intBGStartPoint)
                    strBGobj = modUtilities.strEncodeQ(strBGobj)
                    ' "\t" and "\n" are the literal two-character sequences written in the
                    ' template text, because Visual Basic strings have no escape sequences.
                    strBGobj = Replace(strBGobj, "\t", " ")
                    strBGobj = Replace(strBGobj, "\n", "<br>")                  '30-Mar-2005
                    strBGobj = Replace(strBGobj, "/n", "<br>")
                    strBGobj = Replace(strBGobj, vbCrLf, "<br>")                '30-Mar-2005
                End If

                '   Allied background objective

                strAlliedBG = ""
                If InStr(UCase$(strAllBG), "<ARMY RED>") > 0 Then
                    ' Adding 10, the length of "<ARMY RED>", makes the start point the first
                    ' character after the tag.
                    intBGStartPoint = InStr(UCase$(strAllBG), "<ARMY RED>") + 10
                    strBG = Mid$(strAllBG, intBGStartPoint)
                    ' The search runs only in the text after the RED tag, so the nearest closing
                    ' tag is found. Subtracting 1 turns its 1-based position into the number of
                    ' characters before it.
                    intBGEndPoint = InStr(UCase$(strBG), "</ARMY>") - 1
                    strAlliedBG = Left$(strBG, intBGEndPoint)
                    strAlliedBG = modUtilities.strEncodeQ(strAlliedBG)
                    strAlliedBG = Replace(strAlliedBG, "\t", " ")
                    strAlliedBG = Replace(strAlliedBG, "\n", "<br>")            '30-Mar-2005
                    strAlliedBG = Replace(strAlliedBG, "/n", "<br>")
                    strAlliedBG = Replace(strAlliedBG, vbCrLf, "<br>")          '30-Mar-2005
                End If

                '   Axis background objective

                strAxisBG = ""
                If InStr(UCase$(strAllBG), "<ARMY BLUE>") > 0 Then
                    ' Adding 11, the length of "<ARMY BLUE>", makes the start point the first
                    ' character after the tag.
                    intBGStartPoint = InStr(UCase$(strAllBG), "<ARMY BLUE>") + 11
                    strBG = Mid$(strAllBG, intBGStartPoint)
                    intBGEndPoint = InStr(UCase$(strBG), "</ARMY>") - 1
                    strAxisBG = Left$(strBG, intBGEndPoint)                     ' 12-March-2004
                    strAxisBG = modUtilities.strEncodeQ(strAxisBG)
                    strAxisBG = Replace(strAxisBG, "\t", " ")
                    strAxisBG = Replace(strAxisBG, "\n", "<br>")                '30-Mar-2005
                    strAxisBG = Replace(strAxisBG, "/n", "<br>")
                    strAxisBG = Replace(strAxisBG, vbCrLf, "<br>")              '30-Mar-2005
                End If

                ' The delete runs before the insert so that a sector keeps a single objectives row
                ' when the template is loaded again.
                strSQL = "DELETE " & modDB.strSQLglob(item) & " FROM Sector_Objectives WHERE Campaign_Sector = '" & Replace(strThisMap, "'", "''") & "'"                '    21-Nov-2002
                Call modDB.ExecuteDBCommand(item, strSQL, True)                  ' 8-Jan-2011
                ' The three objective texts go into the statement as they stand after strEncodeQ,
                ' with no Replace of their own. Only the sector name gets its quotes doubled here.
                strSQL = "INSERT INTO Sector_Objectives (Campaign_Sector, Background, Allied_Objectives, Axis_Objectives) VALUES ('" & _
                         Replace(strThisMap, "'", "''") & "', '" & strBGobj & "', '" & strAlliedBG & "', '" & strAxisBG & "')"
                Call modDB.ExecuteDBCommand(item, strSQL, True)                  ' 8-Jan-2011
            End If

        Catch ex As Exception
            Call basMess.MessageBox("modMissionAnalyzer.subLoadCampaignObjectives: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Declared without a return type and never assigned, so it returns Nothing. Its results are
    ''' the module-level nation, navy, railway and army variables.
    ''' </summary>
    Private Function subGatherCombatants(ByVal item As Integer)
        '   Purpose:    Extract Army_Units table into a memory object
        '               Favor Allied units when ordering the memory object
        '   Inputs:     Player object (item)
        '   Outputs:    Memory object this map
        '               Module-level qualifiers if too many
        '               File separator line if successful
        '   Calls:      basMess.MessageBox (several)
        '               modDB.openDBRecordset (several)
        '   Called By:  subProcessMissionEntry
        '   Modified:   24-April-2003,26-May-2004 to add intCombatant counters,13-Jan-2006,8-Jan-2011
        '   Notes:      
        Dim intAlliedCombatantCount, intAxisCombatantCount As Integer
        Dim thisArmyDivision As Army_Division
        Dim strSQL As String
        Dim tmpRecordset1 As ADODB.Recordset = New ADODB.RecordsetClass()
        Dim tmpRecordset2 As ADODB.Recordset = New ADODB.RecordsetClass()           '    21-Nov-2002
        Dim tmpRecordset3 As ADODB.Recordset = New ADODB.RecordsetClass()
        Dim tmpRecordset4 As ADODB.Recordset = New ADODB.RecordsetClass()

        '   Sort into countries

        intAlliedCombatantCount = 0
        intAxisCombatantCount = 0

        Try
            strSQL = "SELECT * FROM Sector_Dominance WHERE Campaign_Sector = '" & Replace(strThisMap, "'", "''") & "'"
            Call modDB.openDBRecordset(item, tmpRecordset1, strSQL)                  ' 8-Jan-2011

            ' The dominant nations must be read first, because the navy and railway lookups below
            ' are keyed on them. Only the first row of each lookup is used.
            strDominantAllied = tmpRecordset1.Fields("Allied").Value                ' 21-Nov-2002
            strDominantAxis = tmpRecordset1.Fields("Axis").Value
            tmpRecordset1.Close()

            strSQL = "SELECT * FROM Navy_Units WHERE Country = '" & Replace(strDominantAllied, "'", "''") & "';"
            Call modDB.openDBRecordset(item, tmpRecordset2, strSQL)                  ' 21-Nov-2002, 8-Jan-2011
            strAlliedNavyName = tmpRecordset2.Fields("Navy").Value
            tmpRecordset2.Close()

            strSQL = "SELECT * FROM Navy_Units WHERE Country = '" & Replace(strDominantAxis, "'", "''") & "';"
            Call modDB.openDBRecordset(item, tmpRecordset2, strSQL)                ' 8-Jan-2011
            strAxisNavyName = tmpRecordset2.Fields("Navy").Value
            tmpRecordset2.Close()

            strSQL = "SELECT * FROM Railway_Units WHERE Country = '" & Replace(strDominantAllied, "'", "''") & "';"
            Call modDB.openDBRecordset(item, tmpRecordset3, strSQL)                ' 8-Jan-2011
            strAlliedRailwayName = tmpRecordset3.Fields("Railway").Value
            tmpRecordset3.Close()

            strSQL = "SELECT * FROM Railway_Units WHERE Country = '" & Replace(strDominantAxis, "'", "''") & "';"
            Call modDB.openDBRecordset(item, tmpRecordset3, strSQL)                ' 8-Jan-2011
            strAxisRailwayName = tmpRecordset3.Fields("Railway").Value
            tmpRecordset3.Close()

            ' Ordering by Alignment and Country fixes the order in which divisions fill each
            ' side's array.
            strSQL = "SELECT * FROM Army_Units WHERE Campaign_Sector = '" & Replace(strThisMap, "'", "''") & "' ORDER BY Alignment,Country;"
            Call modDB.openDBRecordset(item, tmpRecordset4, strSQL)               ' 8-Jan-2011

            Do While Not tmpRecordset4.EOF
                '   Copy the division fields from the current record

                thisArmyDivision.Name = tmpRecordset4.Fields("Division_Name").Value
                thisArmyDivision.Type = tmpRecordset4.Fields("Division_Type").Value
                thisArmyDivision.Country = tmpRecordset4.Fields("Country").Value
                thisArmyDivision.Alignment = tmpRecordset4.Fields("Alignment").Value
                thisArmyDivision.CountryID = tmpRecordset4.Fields("Country_ID").Value

                ' Once a side holds intMaxDivisions divisions, further records for that side are
                ' skipped without any message. Records whose Alignment is neither "Allied" nor
                ' "Axis" are also skipped.
                If thisArmyDivision.Alignment = "Allied" And intAlliedCombatantCount < intMaxDivisions Then
                    ' AlliedArmy and AxisArmy must already have at least intMaxDivisions elements.
                    ' Otherwise SetValue throws and the Catch reports "Too many" divisions.
                    AlliedArmy.SetValue(thisArmyDivision, intAlliedCombatantCount)
                    intAlliedCombatantCount = CInt(intAlliedCombatantCount) + 1              ' 26-May-2004
                ElseIf thisArmyDivision.Alignment = "Axis" And intAxisCombatantCount < intMaxDivisions Then
                    AxisArmy.SetValue(thisArmyDivision, intAxisCombatantCount)
                    intAxisCombatantCount = CInt(intAxisCombatantCount) + 1                  ' 26-May-2004
                End If

                tmpRecordset4.MoveNext()                                        '    21-Nov-2002
            Loop                                                                '    21-Nov-2002

            tmpRecordset4.Close()

        Catch ex As Exception
            ' Any exception raised after a division has been stored is reported as "Too many". An
            ' exception raised before then, such as one from an empty Sector_Dominance lookup,
            ' gets the missing-nations message.
            If intAlliedCombatantCount > 0 Or intAxisCombatantCount > 0 Then
                Call basMess.MessageBox("Too many " & thisArmyDivision.Alignment & " divisions found for Sector " & strThisMap & ".", MsgBoxStyle.Information)
            Else
                '   Could be caused by (say) a Sector_Dominance entry with missing attributes
                Call basMess.MessageBox("modMissionAnalyzer.subGatherCombatants: possible missing combatant nations in Navy_Units or Railway_Units tables", MsgBoxStyle.Critical)
            End If
        Finally
            If tmpRecordset1.State > 0 Then tmpRecordset1.Close()
            If tmpRecordset2.State > 0 Then tmpRecordset2.Close()
            If tmpRecordset3.State > 0 Then tmpRecordset3.Close()
            If tmpRecordset4.State > 0 Then tmpRecordset4.Close()
        End Try
    End Function

    ''' <summary>
    ''' Resets the name, aircraft, seat, status and time to empty, the kill, loss and ammunition
    ''' counts to zero, and inControl to False. The record is passed ByRef, so any field not listed
    ''' here keeps its previous value.
    ''' </summary>
    Private Sub subInitializePilotRecord(ByRef thisPilot As Pilot_Record)
        '   Purpose:    Reset pilot record for new record condition 
        '   Inputs:     Pilot record
        '   Outputs:    none
        '   Calls:      
        '   Called By:  
        '   Modified:   4-April-2004,13-Jan-2006
        '   Notes:      

        thisPilot.Pilot_Name = ""
        thisPilot.Pilot_Aircraft = ""                                           ' Changed from "Infantry"  5-Mar-2004
        thisPilot.inControl = False
        thisPilot.Pilot_Seat = ""
        thisPilot.Pilot_Status = ""
        thisPilot.EventTime = ""

        thisPilot.E_Air = 0
        thisPilot.E_StaticAir = 0
        thisPilot.E_Tank = 0
        thisPilot.E_Car = 0
        thisPilot.E_Artillery = 0
        thisPilot.E_AAA = 0
        thisPilot.E_Wagon = 0
        thisPilot.E_Ship = 0

        thisPilot.F_Air = 0
        thisPilot.F_StaticAir = 0
        thisPilot.F_Tank = 0
        thisPilot.F_Car = 0
        thisPilot.F_Artillery = 0
        thisPilot.F_AAA = 0
        thisPilot.F_Wagon = 0
        thisPilot.F_Ship = 0

        thisPilot.Bullets = 0
        thisPilot.BulletsHit = 0
        thisPilot.BulletsHitAir = 0
        thisPilot.Bombs = 0                                                    '23-5-2003
        thisPilot.BombsHit = 0
        thisPilot.Rockets = 0
        thisPilot.RocketsHit = 0
    End Sub
End Module
