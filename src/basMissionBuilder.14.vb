' Builds the mission's static objects from the database: operational industrial installations and
' railway stations become target dummies, and each active friendly airbase gets its layout objects
' plus end-of-runway sirens and, with the HSFX flag on, windsocks. Each placed target takes its
' name from the shared intStatic counter, is appended to strMissionStationary, and is recorded in
' Unit_Name_Mapping, either batched in strSQLUNM or inserted one row at a time. Its
' "INF_<location> &" placeholder in strMissionWingList is then swapped for that name, so the wing
' list must already hold those placeholders when these routines run.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder
	
	

    ''' <summary>
    ''' Emits one static line per target in two passes, factories and then railway stations, then
    ''' puts the red and blue briefing headers in front of the properties text and hands off to
    ''' subMapTargetStrings.
    ''' </summary>
    Private Sub subGenerateAllInfrastructureTargets(ByVal item As Integer)
        '---------------------------------------------------------------------------------------
        ' Procedure : subGenerateAllInfrastructureTargets
        ' DateTime  : 13/01/2004 21:45
        ' Purpose   : Add all active infrastructure targets with associated markers
        '---------------------------------------------------------------------------------------
        '
        Dim strSQL As String
        ' One recordset is reused for both queries; it is closed between passes and again in the
        ' error handler if still open.
        Dim rsFactories As New ADODB.Recordset
        Dim strUnitName As String
        Dim strInGameName As String
        Dim strNationality As String
        Dim strLocation As String
        Dim intNation As Integer
        Dim intCount As Integer

        On Error GoTo subGenerateAllInfrastructureTargets_Error

        ' Counts rows added to the bulk insert; the final flush runs only when this is above zero.
        intCount = 0

        ' With CS_HSFX_Mod = 0 only Factory and Fuel installations are used; any other value takes
        ' every installation type, so the HSFX size dummies in getTargetDummyObject can apply.
        If CS_HSFX_Mod = 0 Then
            strSQL = "SELECT * FROM Industrial_Installations WHERE Status = 'Operational' AND Map = '" & strSQLquote(strThisMissionMap) & "' AND (Installation_Type = 'Factory' OR Installation_Type='Fuel');"
        Else
            strSQL = "SELECT * FROM Industrial_Installations WHERE Status = 'Operational' AND Map = '" & strSQLquote(strThisMissionMap) & "';"
        End If

        ' The loop below stops at EOF, so a map with no operational rows adds nothing here.
        openDBRecordset(item, rsFactories, strSQL)

        While (rsFactories.EOF = False)

            strLocation = rsFactories.Fields("Location").Value
            strNationality = rsFactories.Fields("Controlled").Value

            intNation = intNationality(strNationality)
            ' The dummy type depends on the controlling side's letter and, with HSFX, on the
            ' installation type.
            strUnitName = getTargetDummyObject(strNationality, rsFactories.Fields("Installation_Type").Value)
            ' The name is taken before intStatic is incremented further down, so each target gets
            ' a distinct "<n>_Static" in the order rows are read.
            strInGameName = intStatic & "_Static"

            ' The test is binary, so only a lowercase "ship" in the dummy name matches; those
            ' lines get the extra " 0 0 1.0" fields after the 0.0 heading, and all others end at
            ' the heading.
            If InStr(strUnitName, "ship", CompareMethod.Binary) > 0 Then

                strLine = "  " & strInGameName & " " & strUnitName & " " & intNation & " " & strPad(rsFactories.Fields("IA_X").Value) & " " & strPad(rsFactories.Fields("IA_Y").Value) & " " & strPad(rsFactories.Fields("IA_Z").Value) & " 0.0 0 0 1.0" & vbNewLine
            Else

                strLine = "  " & strInGameName & " " & strUnitName & " " & intNation & " " & strPad(rsFactories.Fields("IA_X").Value) & " " & strPad(rsFactories.Fields("IA_Y").Value) & " " & strPad(rsFactories.Fields("IA_Z").Value) & " 0.0" & vbNewLine

            End If

            ' Every target line is appended to the shared stationary-object text whatever path the
            ' mapping insert takes below.
            strMissionStationary = strMissionStationary & strLine

            ' Extended inserts are used only on MySQL with the user option on; each row adds a
            ' "(...)," tuple to strSQLUNM for one later bulk write, while any other setup issues
            ' one INSERT per target right away.
            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then

                intCount = intCount + 1
                strSQLUNM = strSQLUNM & "('INF_" & strSQLquote(strLocation) & "', '" & strInGameName & "', '" & strSQLquote(strNationality) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')," 'Create part of a bulk insert field list

            Else

                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('INF_" & strSQLquote(strLocation) & "', '" & strInGameName & "', '" & strSQLquote(strNationality) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')" ' Create an individual insert sql
                ExecuteDBCommand(item, strSQL, True) 'Add it to the database

            End If

            intStatic = intStatic + 1

            ' The placeholder is matched with the raw location name, not the SQL-quoted one used
            ' in the insert, plus the trailing " &", so a location named like the start of another
            ' does not match it.
            strMissionWingList = Replace(strMissionWingList, "INF_" & strLocation & " &", strInGameName & " &") 'Add in Static object to nationality group


            rsFactories.MoveNext()
        End While
        rsFactories.Close()

        ' Stations are filtered only by status and map; there is no installation-type filter like
        ' the one used for factories.
        strSQL = "SELECT * FROM Railway_Stations WHERE Status = 'Operational' AND Map = '" & strSQLquote(strThisMissionMap) & "';"

        openDBRecordset(item, rsFactories, strSQL)

        While (rsFactories.EOF = False)

            strLocation = rsFactories.Fields("Station_Name").Value
            ' Nothing in this loop assigns intNation before this call; the side number used below
            ' is whatever intNation holds once subMarkControlPoint returns. That is the last
            ' factory's nation, or 0 if there were none, unless the call changes it.
            subMarkControlPoint(rsFactories.Fields("Target_X").Value, rsFactories.Fields("Target_Y").Value, dblIndustryControlRadius, intNation, False)
            ' Unlike factories, the station's nationality letter is derived from intNation rather
            ' than read from the row.
            strNationality = modUtilities.strNationality(CStr(intNation))
            strUnitName = getRailwayDummyObject(strNationality)
            strInGameName = intStatic & "_Static"

            strLine = "  " & strInGameName & " " & strUnitName & " " & intNation & " " & strPad(rsFactories.Fields("Target_X").Value) & " " & strPad(rsFactories.Fields("Target_Y").Value) & " " & strPad(rsFactories.Fields("Target_Z").Value) & " 0.0" & vbNewLine
            strMissionStationary = strMissionStationary & strLine

            If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then

                intCount = intCount + 1
                strSQLUNM = strSQLUNM & "('INF_" & strSQLquote(strLocation) & "', '" & strInGameName & "', '" & strSQLquote(strNationality) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')," 'Create part of a bulk insert field list

            Else

                strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('INF_" & strSQLquote(strLocation) & "', '" & strInGameName & "', '" & strSQLquote(strNationality) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')" ' Create an individual insert sql
                ExecuteDBCommand(item, strSQL, True) 'Add it to the database

            End If

            intStatic = intStatic + 1

            strMissionWingList = Replace(strMissionWingList, "INF_" & strLocation & " &", strInGameName & " &") 'Add in Static object to nationality group

            rsFactories.MoveNext()
        End While
        rsFactories.Close()
        ' Both sides get the same header, placed in front of any properties text already built;
        ' "\n" is written literally for the briefing format to read, not as a newline.
        strTargetsRed = "All target installations are confirmed LIVE.\n_________________________________\n\nAvailable Flights:\n\n"
        strPropertiesRed = strTargetsRed & strPropertiesRed

        strTargetsBlue = "All target installations are confirmed LIVE.\n_________________________________\n\nAvailable Flights:\n\n"
        strPropertiesBlue = strTargetsBlue & strPropertiesBlue


        ' Flushes the batched tuples from both passes in one bulk write; the condition mirrors the
        ' per-row test so a MySQL run with nothing added skips the write.
        If User(item).DatabaseProvider = "mysql" And intCount > 0 And User(item).chkUseExtendedInserts = True Then 'Execute the built insert string
            subWriteUnitNameMapping(item)
        End If

        ' Runs only on success; on error the handler reports and returns without mapping target
        ' strings.
        subMapTargetStrings(item)
        Exit Sub

subGenerateAllInfrastructureTargets_Error:

        basMess.MessageBox("basMissionBuilder.subGenerateAllInfrastructureTargets: " & Err.Number & " " & Err.Description, vbCritical)
        ' State > 0 means the recordset is still open, so an error raised mid-loop does not leave
        ' it open.
        If rsFactories.State > 0 Then rsFactories.Close()
    End Sub
	
	
	''' <summary>
	''' Picks the railway dummy by side letter, ignoring case: "g" or "G" gives the Axis dummy, "R"
	''' the Allied one, and anything else, including an empty string, the neutral one.
	''' </summary>
	Private Function getRailwayDummyObject(ByVal strNation As String) As Object
		
		If UCase(strNation) = "G" Then
			getRailwayDummyObject = DT_Axis_Railway_Target
		ElseIf UCase(strNation) = "R" Then 
			getRailwayDummyObject = DT_Allied_Railway_Target
		Else
			getRailwayDummyObject = DT_Neutral_Railway_Target
		End If
		
	End Function
	
	
	''' <summary>
	''' Sets the side-based industrial dummy first, then, only when CS_HSFX_Mod = 1, replaces it
	''' with a size-specific dummy for the four exact, case-sensitive factory type names, whatever
	''' the side.
	''' </summary>
	Private Function getTargetDummyObject(ByVal strNation As String, ByVal strInstallationType As String) As Object
		
		If UCase(strNation) = "G" Then
			getTargetDummyObject = DT_Axis_Industrial_Target
		ElseIf UCase(strNation) = "R" Then 
			getTargetDummyObject = DT_Allied_Industrial_Target
		Else
			getTargetDummyObject = DT_Neutral_Industrial_Target
		End If
		
		' The following code allows for HSFX factory dummies to be substituted depending on
		' factory size.
		
		If CS_HSFX_Mod = 1 And strInstallationType = "Factory District Large" Then
			' Exit Function keeps the chosen size dummy; a type matching none of the four checks
			' keeps the side-based value set above.
			getTargetDummyObject = DT_Factory_District_Large
			Exit Function
		End If
		
		If CS_HSFX_Mod = 1 And strInstallationType = "Factory District Medium" Then
			getTargetDummyObject = DT_Factory_District_Medium
			Exit Function
		End If
		
		If CS_HSFX_Mod = 1 And strInstallationType = "Factory District Small" Then
			getTargetDummyObject = DT_Factory_District_Small
			Exit Function
		End If
		
		If CS_HSFX_Mod = 1 And strInstallationType = "Factory Partial" Then
			getTargetDummyObject = DT_Factory_Partial
			Exit Function
		End If
    End Function
	
	
	''' <summary>
	''' Places each active airbase's layout in map coordinates. Rows from Airbase_Layouts are in a
	''' local frame defined by the layout's LANDING and TAKEOFF points, and subToAirbaseCoords maps
	''' that frame onto the airbase's real landing and takeoff positions.
	''' </summary>
	Private Sub subGenerateAirbaseInfrastructure(ByVal item As Integer)
		
		Dim Angle As Double
        Dim AngleRlm As Double
        Dim takeoffX As Double
        Dim takeoffY As Double
        Dim landingX As Double
        Dim landingY As Double
		
		Dim takeoffXrlm As Double
		Dim takeoffYrlm As Double
		
		Dim ldgXrlm As Double
		Dim ldgYrlm As Double
		
		Dim amod As Double
		
		Dim intAirbaseType As Integer
		Dim xrot As Double
		Dim zrot As Double
		
		Dim strX As String
		Dim strY As String
		Dim strZ As String
		
        Dim strObjectA As String
		
		Dim xdelta As Double
		Dim ydelta As Double
		
		Dim strAirbaseDef() As String
		
		Dim strAirbaseSegments() As String
		
		Dim intAirbaseNation As Integer
		Dim i As Integer
		
		Dim bolIsSecondary As Boolean
		
        Dim rsAirbases As New Recordset
        Dim rsAirbaseLayouts As New Recordset
		Dim myRS As String
		
		Dim strDummyObject As String
		
		Dim strThisX As String
		Dim strThisY As String
		Dim strThisZ As String
		
		
		' Each entry is expected as "name:sideLetter:secondaryFlag"; an entry with fewer than
		' three parts raises an index error, which jumps to the handler and ends the whole run.
		strAirbaseDef = Split(strActiveAirbases, "^")
		
        On Error GoTo subGenerateAirbaseInfrastructure_Error

		i = 0
		
		' The loop stops below UBound, so the part after the last "^" is never processed; a list
		' ending in "^" leaves only that empty tail unprocessed.
		Do While i < UBound(strAirbaseDef)
			
			strAirbaseSegments = Split(strAirbaseDef(i), ":")
			
			intAirbaseNation = intNationality(Trim(strAirbaseSegments(1)))
			' With Option Strict Off the trimmed text is converted implicitly, so it must read as
			' a Boolean such as "True"/"False" or a number, or the conversion error aborts the
			' procedure.
			bolIsSecondary = Trim(strAirbaseSegments(2))
			
			' Only sides 1 and 2 get infrastructure; any other nation value is skipped but still
			' advances i.
			If intAirbaseNation = 1 Or intAirbaseNation = 2 Then
				
                myRS = "SELECT * FROM Airbases WHERE Map = '" & strSQLquote(strThisMissionMap) & "' AND Airbase_Name = '" & strSQLquote(Trim(strAirbaseSegments(0))) & "'"
				
                openDBRecordset(item, rsAirbases, myRS)

                ' An airbase name missing from Airbases for this map is skipped without error.
                If rsAirbases.EOF = False Then
					
                    takeoffX = rsAirbases.Fields("Takeoff_X").Value
                    takeoffY = rsAirbases.Fields("Takeoff_Y").Value
                    landingX = rsAirbases.Fields("Landing_X").Value
                    landingY = rsAirbases.Fields("Landing_Y").Value
					
                    intAirbaseType = rsAirbases.Fields("Airbase_Type").Value
					
                    ' Math.Atan only returns values between -π/2 and π/2, so runways pointing in
                    ' opposite directions give the same angle; a vertical runway (equal X values)
                    ' gives ±π/2 because Double division by zero yields infinity rather than an
                    ' error.
                    Angle = Math.Atan((takeoffY - landingY) / (takeoffX - landingX))
					
					
					
                    If Math.Abs(Angle - (Math.PI / 4)) < 0.2 Or Math.Abs(Angle + ((3 * Math.PI) / 4)) < 0.2 Then
                        amod = 1
                    Else
                        amod = 1
                    End If
					
					
                    ' These TAKEOFF and LANDING reads do not check for EOF; if a layout type lacks
                    ' either row, the field read fails, jumps to the handler and abandons all
                    ' remaining airbases.
                    myRS = "SELECT * FROM Airbase_Layouts WHERE Airbase_Type = " & intAirbaseType & " AND Airbase_Object = 'TAKEOFF'"
                    openDBRecordset(item, rsAirbaseLayouts, myRS)
                    takeoffXrlm = rsAirbaseLayouts.Fields("Object_X").Value
                    takeoffYrlm = rsAirbaseLayouts.Fields("Object_Y").Value
                    rsAirbaseLayouts.Close()
					
                    myRS = "SELECT * FROM Airbase_Layouts WHERE Airbase_Type = " & intAirbaseType & " AND Airbase_Object = 'LANDING'"
                    openDBRecordset(item, rsAirbaseLayouts, myRS)
                    ldgXrlm = rsAirbaseLayouts.Fields("Object_X").Value
                    ldgYrlm = rsAirbaseLayouts.Fields("Object_Y").Value
                    rsAirbaseLayouts.Close()

                    ' AAA, ACHS, the two reference points and any "AB_" objects are left out of
                    ' this pass; everything else in the layout is placed.
                    myRS = "SELECT * FROM Airbase_Layouts WHERE Airbase_Type = " & intAirbaseType & " AND Airbase_Object <> 'AAA' AND Airbase_Object <> 'ACHS' AND Airbase_Object <> 'LANDING' AND Airbase_Object <> 'TAKEOFF' AND Left(Airbase_Object,3) <> 'AB_';"

                    openDBRecordset(item, rsAirbaseLayouts, myRS)
					
                    Do Until rsAirbaseLayouts.EOF = True
						
                        strX = rsAirbaseLayouts.Fields("Object_X").Value
                        strY = rsAirbaseLayouts.Fields("Object_Y").Value
                        strZ = rsAirbaseLayouts.Fields("Object_Z").Value
                        strObjectA = rsAirbaseLayouts.Fields("Object_A").Value

                        ' This section is used to handle start locations for aircraft at Axis bases. By switching off the helper objects, the player starts the game stationary.
                        ' We want aircraft to be moving, so remove the SST1 markers if switched off. This is achieved by substituting them with the first departing wing name
                        If InStr(rsAirbaseLayouts.Fields("Airbase_Object").Value, "ships.Ship$", CompareMethod.Binary) > 0 And strX = "0" And strY = "0" Then
                            ' The check uses the raw layout values before conversion, so "0" means
                            ' the object sits at the layout origin; the placeholder takes the
                            ' current intStatic name.
                            strMissionWingList = Replace(strMissionWingList, "TA_" & strAirbaseSegments(0), intStatic & "_Static")
                        End If


                        ' The strings are used as map positions after this call, so it must run
                        ' before any placement below.
                        subToAirbaseCoords(strX, strY, strZ, ldgXrlm, ldgYrlm, takeoffXrlm, takeoffYrlm, landingX, landingY, takeoffX, takeoffY)
						
                        strZ = strPad(strZ)
                        strObjectA = strPad(strObjectA)
						
                        ' The padded Z and angle values are passed through unchanged except for
                        ' FLAG and BALLOON, which put a wind-derived bearing in the Z slot.
                        Select Case rsAirbaseLayouts.Fields("Airbase_Object").Value
							
                            ' Runway, bright, dim, green and red lights and campfires are placed
                            ' only at secondary airbases.
                            Case "RL"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "RUNWAYLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            Case "BL"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "BRIGHTLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            Case "DL"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "DIMLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            Case "CF"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "CAMPFIRE", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            Case "GRNL"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "GREENLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            Case "REDL"
                                If bolIsSecondary = True Then
                                    subPlaceInfObject(item, "REDLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
								
                            ' Searchlights follow the barrage-balloon setting: any value above
                            ' zero places them at every airbase.
                            Case "SL"
                                If CS_Barrage_Balloons > 0 Then
                                    subPlaceInfObject(item, "SEARCHLIGHT", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
                            Case "FLAG"
                                If intAirbaseNation >= 1 Then
                                    ' Turns the flag 90° from the wind and wraps above 360: wind
                                    ' 300 gives 390, then 30; wind 270 gives 360, which is kept.
                                    xrot = strThisMissionWindDirection + 90
                                    If xrot > 360 Then xrot = xrot - 360
                                    strZ = strPad(dblConvertBearing(xrot))
                                    subPlaceInfObject(item, "FLAG", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
                            Case "BALLOON"


                                ' Setting 2 puts balloons at every airbase and setting 1 only at
                                ' non-secondary ones; the bearing is the wind direction itself,
                                ' with no 90° offset.
                                If CS_Barrage_Balloons = 2 Or (CS_Barrage_Balloons = 1 And bolIsSecondary = False) Then
                                    strZ = strPad(dblConvertBearing(strThisMissionWindDirection))
                                    subPlaceInfObject(item, "BALLOON", "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
                            Case Else
                                ' Objects whose name contains "Ship$" are placed under an
                                ' airbase-specific "INF_<name>" prefix; all others use plain
                                ' "INF".
                                If InStr(rsAirbaseLayouts.Fields("Airbase_Object").Value, "Ship$", CompareMethod.Binary) > 0 Then
                                    subPlaceInfObject(item, rsAirbaseLayouts.Fields("Airbase_Object").Value, "INF_" & strSQLquote(Trim(strAirbaseSegments(0))), strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                Else
                                    subPlaceInfObject(item, rsAirbaseLayouts.Fields("Airbase_Object").Value, "INF", strX, strY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
                                End If
                        End Select
                        rsAirbaseLayouts.MoveNext()
					Loop 
					
					'Now we have built the static layout based on the top left corner 0,0, =================
					' We have to rotate this about the centre point of the airbase
					'                                                       =================
					
                    AngleRlm = Math.Atan((takeoffYrlm - ldgYrlm) / (takeoffXrlm - ldgXrlm))
					
                    ' Builds a unit step pointing outward from each reference point. Its signs
                    ' come from the sign of the layout coordinates: a landing point at (-50, 20)
                    ' starts as (-1, 1). The step is rotated to the runway angle and scaled by 99.
                    xdelta = 1
                    ydelta = amod
                    zrot = 360
					
                    'Aldis Lamp at Landing End
                    If ldgXrlm <= 0 Then xdelta = -1
                    If ldgYrlm <= 0 Then ydelta = -amod
                    subRotate2D(xdelta, ydelta, zrot, AngleRlm)
                    ' The rotated offset is added in layout space; the result is converted to map
                    ' coordinates only afterwards.
                    strThisX = CStr((CDbl(ldgXrlm) + (xdelta * 99)))
                    strThisY = CStr((CDbl(ldgYrlm) + (ydelta * 99)))
                    strThisZ = "360.0"
                    subToAirbaseCoords(strThisX, strThisY, strThisZ, ldgXrlm, ldgYrlm, takeoffXrlm, takeoffYrlm, landingX, landingY, takeoffX, takeoffY)
					
					
					
                    ' strObjectA still holds the padded angle from the last layout row read above.
                    subPlaceInfObject(item, "SIREN", "INF", strThisX, strThisY, strThisZ, strObjectA, intAirbaseNation, intAirbaseType)
					
                    'Aldis Lamp at Takeoff End
                    xdelta = 1
                    ydelta = amod
                    zrot = 360
                    If takeoffXrlm <= 0 Then xdelta = -1
                    If takeoffYrlm <= 0 Then ydelta = -amod
                    subRotate2D(xdelta, ydelta, zrot, AngleRlm)
                    strThisX = CStr((CDbl(takeoffXrlm) + (xdelta * 99)))
                    strThisY = CStr((CDbl(takeoffYrlm) + (ydelta * 99)))
                    strThisZ = "360.0"
                    subToAirbaseCoords(strThisX, strThisY, strThisZ, ldgXrlm, ldgYrlm, takeoffXrlm, takeoffYrlm, landingX, landingY, takeoffX, takeoffY)
					
                    subPlaceInfObject(item, "SIREN", "INF", strThisX, strThisY, strThisZ, strObjectA, intAirbaseNation, intAirbaseType)
					
                    ' Windsocks are added only with the HSFX flag set, at 100 units out rather
                    ' than 99, so they do not share the siren's spot.
                    If CS_HSFX_Mod = 1 Then
                        ' Wind speed picks the sock: above 8 gives strong, above 3 up to 8 gives
                        ' medium (so 8 is medium), and 3 or less gives light.
                        If CDbl(strThisMissionWindSpeed) > 8 Then
                            strDummyObject = DT_Windsock_Strong
                        ElseIf CDbl(strThisMissionWindSpeed) > 3 Then 
                            strDummyObject = DT_Windsock_Medium
                        Else 
                            strDummyObject = DT_Windsock_Light
                        End If
						
                        ' Both windsocks share a zero angle and the wind+90 bearing in strZ,
                        ' wrapped as for the flag; strThisZ is converted but not passed to
                        ' placement.
                        strObjectA = strPad(0)
                        xrot = strThisMissionWindDirection + 90
                        If xrot > 360 Then xrot = xrot - 360
                        strZ = strPad(dblConvertBearing(xrot))
						
                        ' Computes the same value as above, since neither reference point has
                        ' changed since then.
                        AngleRlm = Math.Atan((takeoffYrlm - ldgYrlm) / (takeoffXrlm - ldgXrlm))

                        'Windsock at Landing End
                        xdelta = 1
                        ydelta = amod
                        zrot = 360
                        If ldgXrlm <= 0 Then xdelta = -1
                        If ldgYrlm <= 0 Then ydelta = -amod
                        subRotate2D(xdelta, ydelta, zrot, AngleRlm)
                        strThisX = CStr((CDbl(ldgXrlm) + (xdelta * 100)))
                        strThisY = CStr((CDbl(ldgYrlm) + (ydelta * 100)))
                        strThisZ = "360.0"
                        subToAirbaseCoords(strThisX, strThisY, strThisZ, ldgXrlm, ldgYrlm, takeoffXrlm, takeoffYrlm, landingX, landingY, takeoffX, takeoffY)
						
                        subPlaceInfObject(item, strDummyObject, "INF", strThisX, strThisY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
						
                        'Windsock at Takeoff End
                        xdelta = 1
                        ydelta = amod
                        zrot = 360
                        If takeoffXrlm <= 0 Then xdelta = -1
                        If takeoffYrlm <= 0 Then ydelta = -amod
                        subRotate2D(xdelta, ydelta, zrot, AngleRlm)
                        strThisX = CStr((CDbl(takeoffXrlm) + (xdelta * 100)))
                        strThisY = CStr((CDbl(takeoffYrlm) + (ydelta * 100)))
                        strThisZ = "360.0"
                        subToAirbaseCoords(strThisX, strThisY, strThisZ, ldgXrlm, ldgYrlm, takeoffXrlm, takeoffYrlm, landingX, landingY, takeoffX, takeoffY)
						
                        subPlaceInfObject(item, strDummyObject, "INF", strThisX, strThisY, strZ, strObjectA, intAirbaseNation, intAirbaseType)
						
                    End If
					
                    ' The layout recordset stays open through the siren and windsock steps and is
                    ' closed only here, once per airbase found.
                    rsAirbaseLayouts.Close()
					
                End If
                rsAirbases.Close()
            End If
			
            i = i + 1
			
            ' Redraws the main form after each list entry, including skipped ones, so it stays
            ' painted during a long build.
            frmMain.Refresh()
			
        Loop 
		
        Exit Sub

subGenerateAirbaseInfrastructure_Error: 'ERROR TRAP
		
        ' Any error stops all remaining airbases; both recordsets are closed only if still open,
        ' so the handler is safe to reach from any step.
        basMess.MessageBox("basMissionBuilder.subGenerateAirbaseInfrastructure: " & Err.Number & " " & Err.Description, vbCritical)
        If rsAirbaseLayouts.State > 0 Then rsAirbaseLayouts.Close()
        If rsAirbases.State > 0 Then rsAirbases.Close()
		
    End Sub
	
End Module
