Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports ADODB
Partial Module basMissionBuilder
#Region "Global Variables"

#End Region
	Private Function subParkAircraft(ByVal item As Integer, ByVal intPark As Integer, ByVal intFirstMemberIndex As Integer)
		Dim rsLocate As New ADODB.Recordset
		Dim rsLayout As New ADODB.Recordset
		Dim rsTo As New ADODB.Recordset
		Dim strSQL As String

		Dim intRandomNumber As Integer
		Dim j As Integer
		' Airfield packing
		' Aircraft will be statically parked according to the Aircraft_Parking_Rate
		Try
			With rsUnits
				' A parking rate of zero turns off all static parking, including the off-map
				' route.
				If CS_Aircraft_Parking_Rate <> 0 Then
					' Only units whose Transporting_Group is "Independent" are parked.
					If .Fields("Transporting_Group").Value <> "Independent" Then Exit Function

					Dim AircraftInactive As String : AircraftInactive = .Fields("Inactive").Value
					Dim AircraftCountry As String : AircraftCountry = intNationality(.Fields("Obj_Nationality").Value)
					' Every static is written with JTAC capability "0.0".
					Dim strJTACCapable As String : strJTACCapable = "0.0"
					Dim intPostureIndex As Integer
					Dim strPerformanceModifierCode As String
					Dim strNamePending As String
					Dim strVariableName As String
					Dim strUnitX As String
					Dim strUnitY As String
					Dim strUnitHdg As String
					Dim dblLandX As Double
					Dim dblLandY As Double
					Dim dblStartX As Double
					Dim dblStartY As Double


					Dim strAirbaseName As String

					strAirbaseName = modUtilities.strAirbaseName(item, strThisMissionMap, .Fields("Start_X_Axis").Value, .Fields("Start_Y_Axis").Value, intPostureIndex)

					If .Fields("Object_Class").Value = "PSE" And strAirbaseName = NOMATCHINGBASE Then
						' PSEs with no local airbase are packed like Ground units
						'
						j = intFirstMemberIndex
						' Places intPark members numbered from intFirstMemberIndex. With 2 and 5
						' that is five statics, members 2 to 6.
						Do Until j >= intFirstMemberIndex + intPark
							' Dont care about aircrew or passengers

							strVariableName = intStatic & "_Static"
							strPerformanceModifierCode = strNationalCode(item, .Fields("Obj_Group_Name").Value, .Fields("Object_Class").Value, AircraftCountry)

							strUnitX = strPad(.Fields("Start_X_Axis").Value)
							strUnitY = strPad(.Fields("Start_Y_Axis").Value)
							strUnitHdg = strPad(360)

							' Spreads members out around the unit's own position by index j,
							' because there is no airbase layout to use.
							subDisperseUnit(strUnitX, strUnitY, "0", j, .Fields("Object_Class").Value)

							' Cant use subInput Strings here as I will go out of order
							strLine = "  " & strVariableName & " " & AircraftInactive & " " & AircraftCountry & " " & strPad(strUnitX) & " " & strPad(strUnitY) & " " & strPad(strUnitHdg) & " " & strJTACCapable & " " & strPerformanceModifierCode & vbCrLf
							strMissionStationary = strMissionStationary & strLine

							' j already holds the member index. For group "G" with j = 3, the
							' name is "G3".
							strNamePending = .Fields("Obj_Group_Name").Value & j     ' emulate automatic array indexing
							' With MySQL extended inserts, the row is only appended to strSQLUNM
							' with a trailing comma and is not executed here. Every other provider
							' inserts each row straight away.
							If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
								strSQLUNM = strSQLUNM & "('" & strSQLquote(strNamePending) & "', '" + strVariableName & "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis'),"
							Else
								strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSQLquote(strNamePending) & "', '" + strVariableName + "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')"
								ExecuteDBCommand(item, strSQL, True)
							End If
							' intStatic is shared across the whole mission so that every
							' "N_Static" name is unique. It is raised only after the name has been
							' written and recorded.
							intStatic = intStatic + 1
							j = j + 1
						Loop
					ElseIf strAirbaseName = NOMATCHINGBASE And .Fields("Object_Class").Value = "PGL" Then
						' PGLs with no local airbase are packed like Ground units
						'
						strVariableName = intStatic & "_Static"
						strPerformanceModifierCode = strNationalCode(item, .Fields("Obj_Group_Name").Value, .Fields("Object_Class").Value, AircraftCountry)

						Randomize()
						strUnitX = strPad(.Fields("Start_X_Axis").Value)
						strUnitY = strPad(.Fields("Start_Y_Axis").Value)
						strUnitHdg = strPad(dblConvertBearing(360 * Rnd()))

						strLine = "  " & strVariableName & " " & AircraftInactive & " " & AircraftCountry & " " & strUnitX & " " & strUnitY & " " & strUnitHdg & " " & strJTACCapable & " " & strPerformanceModifierCode & vbCrLf
						strMissionStationary = strMissionStationary & strLine

						' A PGL with no airbase produces exactly one static, whatever intPark is,
						' and it always gets suffix "0".
						strNamePending = .Fields("Obj_Group_Name").Value & "0"     ' emulate automatic array indexing
						If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
							strSQLUNM = strSQLUNM & "('" & strSQLquote(strNamePending) & "', '" + strVariableName + "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis'),"
						Else
							strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSQLquote(strNamePending) & "', '" + strVariableName + "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')"
							ExecuteDBCommand(item, strSQL, True)
						End If
						intStatic = intStatic + 1
					ElseIf strAirbaseName = NOMATCHINGBASE Then
						' Nothing is written to the mission or the database for this flight.
						MessageBox("Unable to park flight " & .Fields("Unit_Name").Value & " as no local airbase or carrier could be found! Whilst this flight will probably be untaskable, this will not cause significant errors in this campaign.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
					ElseIf InStr(strAirbaseName, "Supply") > 0 Then
						' If this parking request is for a group flying to a supply airbase,
						' then move the first element to the off map parking table
						subParkOffMapFlight(item, intPark)
					Else
						' MAIN PROGRAM
						' Open up the appropriate Airbase
						strSQL = "SELECT * FROM Airbases " & _
						"WHERE Airbase_Name = '" & strSQLquote(strAirbaseName) & "' " & _
						"AND Map = '" & strSQLquote(strThisMissionMap) & "'"
						openDBRecordset(item, rsLayout, strSQL)

						' Airbase_Type selects which rows of Airbase_Layouts give the takeoff,
						' landing and parking spots.
						intPostureIndex = rsLayout.Fields("Airbase_Type").Value
						dblLandX = rsLayout.Fields("Landing_X").Value
						dblLandY = rsLayout.Fields("Landing_Y").Value
						dblStartX = rsLayout.Fields("Takeoff_X").Value
						dblStartY = rsLayout.Fields("Takeoff_Y").Value

						rsLayout.Close()

						' Search the Hash Table for the airbase's name
						' If it does not exist then create it

						If hashAirbaseParking.ContainsKey(strAirbaseName) = False Then
							' hashAirbaseParking is module-wide, so the count of used spots for a
							' base carries over from one flight to the next.
							hashAirbaseParking.Item(strAirbaseName) = 0
						End If

						' Get TAKEOFF coords
						strSQL = "SELECT * FROM Airbase_Layouts " & _
						"WHERE Airbase_Type = " & intPostureIndex & " " & _
						"AND Airbase_Object = 'TAKEOFF'"
						openDBRecordset(item, rsTo, strSQL)

						Dim dblTOX As Double
						Dim dblTOY As Double
						dblTOX = rsTo.Fields("Object_X").Value
						dblTOY = rsTo.Fields("Object_Y").Value
						rsTo.Close()

						' Get LANDING coords
						strSQL = "SELECT * FROM Airbase_Layouts " & _
						"WHERE Airbase_Type = " & intPostureIndex & " " & _
						"AND Airbase_Object = 'LANDING'"
						openDBRecordset(item, rsTo, strSQL)

						Dim dblLOX As Double
						Dim dblLOY As Double

						dblLOX = rsTo.Fields("Object_X").Value
						dblLOY = rsTo.Fields("Object_Y").Value
						rsTo.Close()

						' Get ACHS coords
						strSQL = "SELECT * FROM Airbase_Layouts " & _
						"WHERE Airbase_Type = " & intPostureIndex & " " & _
						"AND Airbase_Object = 'ACHS' " & _
						"ORDER BY Dispersal_Order"
						openDBRecordset(item, rsTo, strSQL)

						' check for no parking spots available
						If rsTo.RecordCount <= hashAirbaseParking.Item(strAirbaseName) Then
							' no free parking spot left at this airbase
						Else
							' move to unoccupied parking spot ONLY (i.e. just
							' enough spots need to be vacated by our code)
							Dim i As Integer
							' Skip the spots this airbase has already handed out. Spots are
							' ordered by Dispersal_Order, so each base fills in that order across
							' every flight in the mission.
							i = hashAirbaseParking.Item(strAirbaseName)
							rsTo.Move(i)

							Randomize()

							' j is still zero here, so every member from 0 up to intPark gets one
							' draw. Names are suffixed intFirstMemberIndex + j, and a member that
							' loses the draw still uses up its index.
							Do Until j = intPark Or hashAirbaseParking.Item(strAirbaseName) = rsTo.RecordCount Or rsTo.EOF = True
								' CInt(100 * Rnd()) gives 0 to 100, so the parking rate acts as a
								' percentage. With a rate of 30, roughly three members in ten are
								' parked.
								intRandomNumber = CInt(100 * Rnd())
								If intRandomNumber < CS_Aircraft_Parking_Rate Then
									strUnitX = strPad(rsTo.Fields("Object_X").Value)
									strUnitY = strPad(rsTo.Fields("Object_Y").Value)
									strUnitHdg = strPad(rsTo.Fields("Object_Z").Value)

									' If the coords are near a pyre, then move on to the next parking spot
									subToAirbaseCoords(strUnitX, strUnitY, strUnitHdg, dblLOX, dblLOY, dblTOX, dblTOY, dblLandX, dblLandY, dblStartX, dblStartY)
									' Walks forward past spots near a pyre. Those skipped spots
									' are also added to the airbase count.
									Do Until isNearPyre(strUnitX, strUnitY) = False Or rsTo.EOF = True
										hashAirbaseParking.Item(strAirbaseName) += 1
										rsTo.MoveNext()
										If rsTo.EOF = True Then Exit Do
										strUnitX = strPad(rsTo.Fields("Object_X").Value)
										strUnitY = strPad(rsTo.Fields("Object_Y").Value)
										strUnitHdg = strPad(rsTo.Fields("Object_Z").Value)

										subToAirbaseCoords(strUnitX, strUnitY, strUnitHdg, dblLOX, dblLOY, dblTOX, dblTOY, dblLandX, dblLandY, dblStartX, dblStartY)
									Loop

									' If the records run out, the remaining members of the flight
									' stay unparked.
									If rsTo.EOF = True Then
										Exit Do
									End If

									strVariableName = intStatic & "_Static"
									' The heading is still a string here and is compared and
									' reduced numerically. For example, 600 becomes 240.
									If strUnitHdg > 540 Then strUnitHdg = strUnitHdg - 360
									strPerformanceModifierCode = strNationalCode(item, .Fields("Obj_Group_Name").Value, .Fields("Object_Class").Value, AircraftCountry)

									' Cant use subInput Strings here as I will go out of order
									strLine = "  " & strVariableName & " " & AircraftInactive & " " & AircraftCountry & " " & strPad(strUnitX) & " " & strPad(strUnitY) & " " & strPad(strUnitHdg) & " " & strJTACCapable & " " & strPerformanceModifierCode & vbCrLf
									strMissionStationary = strMissionStationary & strLine
									rsTo.MoveNext()

									strNamePending = .Fields("Obj_Group_Name").Value & intFirstMemberIndex + j     ' emulate automatic array indexing
									If User(item).DatabaseProvider = "mysql" And User(item).chkUseExtendedInserts = True Then
										strSQLUNM = strSQLUNM & "('" & strSQLquote(strNamePending) & "', '" + strVariableName + "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis'),"
									Else
										strSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & strSQLquote(strNamePending) & "', '" + strVariableName + "', '" & strSQLquote(Convert.ToString(.Fields("Obj_Nationality").Value)) & "', '" & strSQLquote(User(item).TxtTheatre) & "', '" & strSQLquote(strThisMissionName) & ".mis')"
										ExecuteDBCommand(item, strSQL, True)
									End If
									intStatic = intStatic + 1
									' Counts one more used spot at this airbase. This is what the
									' Move and the RecordCount checks compare against.
									hashAirbaseParking.Item(strAirbaseName) += 1
								End If
								j = j + 1
							Loop
						End If
						rsTo.Close()
					End If
				End If
			End With
		Catch ex As Exception
			' Errors are shown and then swallowed. Statics and name rows already added for this
			' flight are kept.
			MessageBox("basMissionBuilder.subParkAircraft: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		Finally
			If rsLayout.State > 0 Then rsLayout.Close()
			If rsTo.State > 0 Then rsTo.Close()
		End Try

	End Function

	''' <summary>
	''' Records the whole flight as a single off-map row, with Quantity set to intPark.
	''' </summary>
	Private Sub subParkOffMapFlight(ByVal item As Integer, ByVal intPark As Integer)

		' This code is action when a Ground unit is being moved off map or when Aircraft are parked off map.
		' It is not needed for Sea units

		Dim strLine As String

		' MAIN PROGRAM
		Try
			' The mission name is reduced to the part after the last "/" before ".mis" is added,
			' so "camp/m12" is stored as "m12.mis".
			strLine = "INSERT INTO OffMap_Parking " & _
					"(Mission_Name,Unit_Name,Obj_Group_Name,Obj_Type,X,Y,Quantity,Refueling) " & _
					"VALUES " & _
					"('" & strSQLquote(Mid(strThisMissionName, InStrRev(strThisMissionName, "/") + 1)) & ".mis', " & _
					"'" & strSQLquote(Affiliation(item, rsUnits.Fields("Obj_Group_Name").Value, rsUnits.Fields("Object_Class").Value, rsUnits.Fields("Obj_Nationality").Value)) & "', " & _
					"'" & strSQLquote(Convert.ToString(rsUnits.Fields("Obj_Group_Name").Value)) & "', " & _
					"'" & strSQLquote(Convert.ToString(rsUnits.Fields("Obj_Type").Value)) & "', " & _
					rsUnits.Fields("Start_X_Axis").Value & ", " & _
					rsUnits.Fields("Start_Y_Axis").Value & ", " & _
					 intPark & ", " & _
					 rsUnits.Fields("Refueling").Value & ")"

			' A failed insert is only reported, along with the SQL text. The caller is not told.
			If ExecuteDBCommand(item, strLine, True) = False Then
				MessageBox("basMissionBuilder.subParkOffMapFlight: bad SQL ... " & strLine, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
			End If
		Catch ex As Exception
			MessageBox("basMissionBuilder.subParkOffMapFlight: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		End Try

	End Sub

End Module
