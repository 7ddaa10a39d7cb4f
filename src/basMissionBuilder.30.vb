Option Strict Off
Option Explicit On

Partial Module basMissionBuilder
	
	''' <summary>
	''' Appending "" makes the value concatenate as text before quoting, and each single quote is
	''' doubled so the text stays inside one '...' SQL literal, e.g. Hill's becomes Hill''s.
	''' </summary>
	Private Function strQuoteSQLText(ByVal objValue As Object) As String
		Return Replace(CStr(objValue & ""), "'", "''")
	End Function
	
	''' <summary>
	''' Builds the static-object lines for the current rsUnits record, appends them to
	''' strMissionStationary and records a name mapping for each member. It leaves intStatic
	''' advanced by the group's quantity so that the next group continues the numbering.
	''' </summary>
	Private Sub subMakeStationaryRadioNav(ByVal item As Integer, ByVal intFirstMemberIndex As Integer, ByVal dblOrientation As Double)
		
        Dim iTransporterBreakdownChance As Integer
        Dim strMemberName As String = ""
        Dim i As Integer = 0
        Dim strMemberOnlyName As String = ""
        Dim c As Integer
        Dim blnBreakdown As Boolean
        Dim strInactive As String = ""
        Dim strSQL As String
        Dim strThisNation As String = ""
        Dim strThisGroupKey As String = ""
        Dim strThisTrack As String = ""
        Dim strThisFuel As String = ""
        Dim strOrientation As String = ""
        Dim UnitFuel As String = ""

        Try

            Randomize()

            ' Only Independent groups are written here, and records with any other
            ' Transporting_Group value produce nothing.
            If rsUnits.Fields("Transporting_Group").Value = "Independent" Then
                strThisNation = CStr(modUtilities.intNationality(rsUnits.Fields("Obj_Nationality").Value))

                ' Nationality "r" takes the Allied rate and "g" the Axis rate, while any other
                ' code leaves the chance at the Integer default of 0.
                If rsUnits.Fields("Obj_Nationality").Value = "r" Then
                    iTransporterBreakdownChance = CS_Allied_Vehicle_Breakdown_Rate
                ElseIf rsUnits.Fields("Obj_Nationality").Value = "g" Then
                    iTransporterBreakdownChance = CS_Axis_Vehicle_Breakdown_Rate
                End If

                strOrientation = modUtilities.strPad(rsUnits.Fields("Start_Orientation").Value)

                ' A Fuel value of 0 gets the mission length in seconds plus one, e.g. a
                ' CS_Mission_Length of 2 gives 2*3600+1, written as "7201.0", and any other Fuel
                ' value writes "0.0".
                If rsUnits.Fields("Fuel").Value = 0 Then
                    UnitFuel = Format((CS_Mission_Length * 60 * 60) + 1, "######.0") 'sets a constant amount of fuel for the length of mission
                Else
                    UnitFuel = "0.0"
                End If

                ' The loop below runs once per member while c counts up from 0 to this quantity,
                ' so a quantity of 0 writes no lines and leaves intStatic unchanged.
                i = rsUnits.Fields("Quantity").Value

                ' The key is the padded start X and Y joined by "|", so groups sharing a start
                ' square share one counter, which is 0 for the first group and 1, 2 and so on for
                ' later ones.
                strThisGroupKey = CStr(modUtilities.strPad(rsUnits.Fields("Start_X_Axis").Value) & "|" & modUtilities.strPad(rsUnits.Fields("Start_Y_Axis").Value))
                'if the surface has already been used then you need to calculate a new position so they don't collide
                If Not hashSurfaceStart.ContainsKey(strThisGroupKey) Then
                    hashSurfaceStart.Item(strThisGroupKey) = 0
                Else
                    hashSurfaceStart.Item(strThisGroupKey) += 1
                End If

                ' The track and fuel variables carry the X and Y coordinate strings here and in
                ' the loop.
                strThisTrack = CStr(rsUnits.Fields("Start_X_Axis").Value)
                strThisFuel = CStr(rsUnits.Fields("Start_Y_Axis").Value)
                Call subSetInitialWaypoint(hashSurfaceStart.Item(strThisGroupKey), strThisTrack, strThisFuel)

                While c <> i

                    ' Member names continue from intStatic, e.g. with intStatic at 40 the third
                    ' member (c = 2) is "42_Static".
                    strMemberOnlyName = CStr(intStatic + c) & "_Static"

                    ' Each pass restarts from the record's raw start coordinates, so the
                    ' dispersion for member c is applied to the same origin each time.
                    strThisTrack = rsUnits.Fields("Start_X_Axis").Value
                    strThisFuel = rsUnits.Fields("Start_Y_Axis").Value

                    Call subDisperseUnit(strThisTrack, strThisFuel, strOrientation, c, rsUnits.Fields("Object_Class").Value) 'disperse the group if > 1 member

                    ' And binds tighter than Or, so this reads (fuel tracking on And Fuel <= 0) Or
                    ' random roll Or (Disembark And delay on). Neither operator short-circuits, so
                    ' Rnd is drawn on every pass.
                    If CS_Track_Fuel_Consumption = 1 And rsUnits.Fields("Fuel").Value <= 0 Or (100 * Rnd()) <= iTransporterBreakdownChance Or (rsUnits.Fields("Transporting_Group").Value = "Disembark" And CS_Disembarkation_Delay = 1) Then
                        ' Broken-down or delayed members take the object string from the Inactive
                        ' field, and the others take the Stationary field.
                        strInactive = rsUnits.Fields("Inactive").Value
                        blnBreakdown = True 'transporting vehicle has broken down
                    Else
                        strInactive = rsUnits.Fields("Stationary").Value
                        blnBreakdown = False
                    End If

                    ' The line holds two leading spaces, then name, object string, nation number,
                    ' padded X, Y and orientation, then the fuel value, each separated by a single
                    ' space.
                    strMemberName = "  " & strMemberOnlyName & " " & strInactive & " " & strThisNation & " " & modUtilities.strPad(strThisTrack) & " " & modUtilities.strPad(strThisFuel) & " " & modUtilities.strPad(strOrientation) & " " & UnitFuel & vbNewLine

                    If CS_Furniture = 1 Then
                        Call subPlaceArtilleryFurniture(item, strInactive, rsUnits.Fields("Object_Class").Value, strThisTrack, strThisFuel, strOrientation, modUtilities.intNationality(rsUnits.Fields("Obj_Nationality").Value))
                    End If

                    strMissionStationary = strMissionStationary & strMemberName

                    ' With mysql extended inserts, a value tuple ending in a comma is queued in
                    ' strSQLUNM for a later batched insert. Otherwise an INSERT is run for each
                    ' member straight away. The member name is built only from digits and
                    ' "_Static", so it is not quoted.
                    If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
                        strSQLUNM = strSQLUNM & "(" & "'" & strQuoteSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strMemberOnlyName & "', '" & strQuoteSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strQuoteSQLText(modCfg.User(item).TxtTheatre) & "', '" & strQuoteSQLText(strThisMissionName) & ".mis')," 'the .mis name is used as Mission field with SQL mappings
                    Else
                        strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strQuoteSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strMemberOnlyName & "', '" & strQuoteSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strQuoteSQLText(modCfg.User(item).TxtTheatre) & "', '" & strQuoteSQLText(strThisMissionName) & ".mis')"
                        Call modDB.ExecuteDBCommand(item, strSQL, True)
                    End If

                    c = c + 1

                End While

                ' This is skipped if an exception leaves the loop early, so numbering then does
                ' not advance past the group.
                intStatic += i

            End If

        Catch ex As Exception
            ' Errors are shown and not rethrown, so lines already appended to strMissionStationary
            ' and queued SQL values stay in place.
            Call basMess.MessageBox("basMissionBuilder.subMakeStationaryInfantry: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try

    End Sub
	
	''' <summary>
	''' This follows the same path as the method above, but only for VRI-class Independent groups.
	''' It adds one Bazooka member per eligible group and an extra range field for artillery object
	''' strings.
	''' </summary>
	Private Sub subMakeStationaryInfantry(ByVal item As Integer, ByVal intFirstMemberIndex As Integer, ByVal dblOrientation As Double)

        Dim intStartingNumFuel As Integer
        Dim iTransporterBreakdownChance As Integer
        Dim strMemberName As String = ""
        Dim i As Integer = 0
        Dim strMemberOnlyName As String = ""
        Dim c As Integer
        Dim blnBreakdown As Boolean
        Dim strInactive As String = ""
        Dim strSQL As String
        Dim strThisNation As String = ""
        Dim strThisGroupKey As String = ""
        Dim strThisTrack As String = ""
        Dim strThisFuel As String = ""
        Dim strOrientation As String = ""
        Dim UnitFuel As String = ""
        Dim strUnitSplit() As String

        Try

            Randomize()

            If rsUnits.Fields("Object_Class").Value = "VRI" And rsUnits.Fields("Transporting_Group").Value = "Independent" Then
                strThisNation = CStr(modUtilities.intNationality(rsUnits.Fields("Obj_Nationality").Value))
                If rsUnits.Fields("Obj_Nationality").Value = "r" Then
                    iTransporterBreakdownChance = CS_Allied_Vehicle_Breakdown_Rate
                ElseIf rsUnits.Fields("Obj_Nationality").Value = "g" Then
                    iTransporterBreakdownChance = CS_Axis_Vehicle_Breakdown_Rate
                End If

                ' With the chance at 0, the random term is true only when Rnd returns exactly 0.
                iTransporterBreakdownChance = 0

                strOrientation = modUtilities.strPad(rsUnits.Fields("Start_Orientation").Value)
                If rsUnits.Fields("Fuel").Value = 0 Then
                    UnitFuel = Format((CS_Mission_Length * 60 * 60) + 1, "######.0") 'sets a constant amount of fuel for the length of mission
                Else
                    UnitFuel = "0.0"
                End If

                i = rsUnits.Fields("Quantity").Value

                strThisGroupKey = CStr(modUtilities.strPad(rsUnits.Fields("Start_X_Axis").Value) & "|" & modUtilities.strPad(rsUnits.Fields("Start_Y_Axis").Value))

                'if the surface has already been used then you need to calculate a new position so they don't collide
                If Not hashSurfaceStart.ContainsKey(strThisGroupKey) Then
                    hashSurfaceStart.Item(strThisGroupKey) = 0
                Else
                    hashSurfaceStart.Item(strThisGroupKey) += 1
                End If

                strThisTrack = rsUnits.Fields("Start_X_Axis").Value
                strThisFuel = rsUnits.Fields("Start_Y_Axis").Value
                Call subSetInitialWaypoint(hashSurfaceStart.Item(strThisGroupKey), strThisTrack, strThisFuel)

                While c <> i

                    strMemberOnlyName = CStr(intStatic + c) & "_Static"

                    strThisTrack = rsUnits.Fields("Start_X_Axis").Value
                    strThisFuel = rsUnits.Fields("Start_Y_Axis").Value

                    Call subDisperseUnit(strThisTrack, strThisFuel, strOrientation, c, rsUnits.Fields("Object_Class").Value) 'disperse the group if > 1 member

                    If CS_Track_Fuel_Consumption = 1 And rsUnits.Fields("Fuel").Value <= 0 Or (100 * Rnd()) <= iTransporterBreakdownChance Or (rsUnits.Fields("Transporting_Group").Value = "Disembark" And CS_Disembarkation_Delay = 1) Then
                        strInactive = rsUnits.Fields("Inactive").Value
                        blnBreakdown = True 'transporting vehicle has broken down
                    Else
                        strInactive = rsUnits.Fields("Stationary").Value
                        blnBreakdown = False
                    End If

                    ' Only the first member (c = 0) of a group of two or more that is not inactive
                    ' and whose morale is above MORALE_POOR is changed.
                    If c = 0 And blnBreakdown = False And i > 1 And rsUnits.Fields("Morale").Value > modSupply.MORALE_POOR Then
                        'Gives 1 member of a group bazooka's
                        strUnitSplit = Split(strInactive, "$")
                        strUnitSplit(1) = Replace(strUnitSplit(1), "Infantry", "Bazooka")
                        strUnitSplit(1) = Replace(strUnitSplit(1), "Pnzr", "")
                        strInactive = Join(strUnitSplit, "$")
                    End If

                    ' No newline is added yet, because artillery lines take a trailing range value
                    ' first.
                    strMemberName = "  " & strMemberOnlyName & " " & strInactive & " " & strThisNation & " " & modUtilities.strPad(strThisTrack) & " " & modUtilities.strPad(strThisFuel) & " " & modUtilities.strPad(strOrientation) & " " & UnitFuel

                    ' InStr with Binary compare is case-sensitive, so only "Artillery" with this
                    ' exact casing matches.
                    If Not blnBreakdown And InStr(strInactive, "Artillery", CompareMethod.Binary) > 0 Then 'artillery
                        ' A setting of 100 uses Engagement_Range and 0 uses FPS_Range, and any
                        ' other value is a percentage, e.g. 50 with an Engagement_Range of 800
                        ' gives 400.
                        If CS_Artillery_Range = 100 Then
                            intStartingNumFuel = rsUnits.Fields("Engagement_Range").Value
                        ElseIf CS_Artillery_Range = 0 Then
                            intStartingNumFuel = rsUnits.Fields("FPS_Range").Value
                        Else
                            intStartingNumFuel = (CS_Artillery_Range * rsUnits.Fields("Engagement_Range").Value / 100)
                        End If
                        ' The range is scaled by the morale multiplier and stored back into an
                        ' Integer, e.g. 0.9 * 400 gives 360, and fractional results are rounded on
                        ' assignment.
                        intStartingNumFuel = dblMoraleMultiplier(rsUnits.Fields("Morale").Value) * intStartingNumFuel
                        strMemberName = strMemberName & " " & intStartingNumFuel & vbNewLine
                    ElseIf blnBreakdown And InStr(strInactive, "Artillery", CompareMethod.Binary) > 0 Then 'artillery
                        ' Inactive artillery still gets a range field, set to 0, so the line keeps
                        ' the same number of fields.
                        strMemberName = strMemberName & " 0" & vbNewLine
                    Else
                        strMemberName = strMemberName & vbNewLine
                    End If

                    ' Furniture is placed using the final object string, so a Bazooka member is
                    ' passed with its changed string.
                    If CS_Furniture = 1 Then
                        Call subPlaceArtilleryFurniture(item, strInactive, rsUnits.Fields("Object_Class").Value, strThisTrack, strThisFuel, strOrientation, modUtilities.intNationality(rsUnits.Fields("Obj_Nationality").Value))
                    End If

                    strMissionStationary = strMissionStationary & strMemberName

                    If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts = True Then
                        strSQLUNM = strSQLUNM & "(" & "'" & strQuoteSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strMemberOnlyName & "', '" & strQuoteSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strQuoteSQLText(modCfg.User(item).TxtTheatre) & "', '" & strQuoteSQLText(strThisMissionName) & ".mis')," 'the .mis name is used as Mission field with SQL mappings
                    Else
                        strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strQuoteSQLText(rsUnits.Fields("Obj_Group_Name").Value) & "', '" & strMemberOnlyName & "', '" & strQuoteSQLText(rsUnits.Fields("Obj_Nationality").Value) & "', '" & strQuoteSQLText(modCfg.User(item).TxtTheatre) & "', '" & strQuoteSQLText(strThisMissionName) & ".mis')"
                        Call modDB.ExecuteDBCommand(item, strSQL, True)
                    End If

                    c = c + 1

                End While

                intStatic += i

            End If

        Catch ex As Exception
            ' As above, the error is shown and the routine returns, leaving intStatic unadvanced
            ' for a group that fails part-way.
            Call basMess.MessageBox("basMissionBuilder.subMakeStationaryInfantry: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
        End Try

    End Sub

End Module
