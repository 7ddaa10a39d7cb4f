Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modMissionAnalyzer



	Private Sub subInitializeInstallations(ByVal item As Integer)


		'This mini update event runs a check on all of the installations on the map
		'A new owner can capture the installation, if one side outnumbers the enemy.  If
		'both sides are present then the original owner is retained.  If no units of any
		'belligerent are present then the installation goes neutral.

		'Overview of Procedure:
		' 1.Cycle through each of the installations
		' 2. Gaze in a control radius of all of the installations for both sides. Use the Collection of units
		'    in the Global variable hashUnit
		' 3. Cycle through the installation spots and assign the units a count
		' 4  If R only then control = R
		' 5. If G only then control = G
		' 6. Else the control is unchanged.

		Dim distance As Double
		Dim intACount As Integer
		Dim intGCount As Integer
		Dim strNewControl As Integer
		Dim udtUnit As SE_Unit
		Dim intNewRecon As Integer

		Dim rst As New ADODB.Recordset
		Dim sql As String
		Dim strNewFuelAmount As String
		Dim strFormat As String

		Dim strNewControlInString As String

		strFormat = "########.#"

		Try
			'Set up a recordset of the installations on the map
			Dim enumerator As IDictionaryEnumerator = hashUnit.GetEnumerator

			sql = "SELECT * FROM Industrial_Installations WHERE Map = '" & strSQLquote(strThisMap) & "'"
			openDBRecordset(item, rst, sql)

			'Reset all values back to zero for both sides
			While Not rst.EOF

				'Obtain the location string for feedback purposes later

				strNewControlInString = rst.Fields("City").Value & " " & rst.Fields("Sector").Value

				'Count all of the belligerents in the area
				intACount = 0
				intGCount = 0

				'Here we explore the unit list of the installations
				While enumerator.MoveNext()
					' The enumerator is created once, before the installation loop, and reused for
					' every row. The Reset after this scan lets the next installation see all
					' units again; without it only the first installation would count anything.
					udtUnit = enumerator.Value
					'Calculate the distance from the unit and the installation
					distance = dblGetDistance(udtUnit.X, udtUnit.Y, rst.Fields("IA_X").Value, rst.Fields("IA_Y").Value)

					'Evaluate if the installation is in control range of the unit
					If distance <= CS_Control_Radius * 100 Then
						' Units exactly on the radius are counted. Nationality is compared
						' case-insensitively, and values other than "R" and "G" are ignored.
						Select Case UCase(udtUnit.Nationality)
							Case "R"
								'It is allied
								intACount = intACount + 1
							Case "G"
								'It is an axis
								intGCount = intGCount + 1
						End Select
					End If
				End While

				'reset the enumerator
				enumerator.Reset()

				'Decide upon the final control status of the installation
				'1 = allied, 2 = axis, 0 = neutral
				If intACount > 0 And intGCount = 0 Then
					strNewControl = 1
				ElseIf intACount = 0 And intGCount > 0 Then
					strNewControl = 2
				Else
					strNewControl = 0
				End If
				Randomize()
				'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If CS_Dynamic_Reconnaissance = 1 Then
					' With dynamic reconnaissance, an allied-held site is revealed using the axis
					' intelligence chance, and an axis-held one using the allied chance. Rnd is
					' drawn twice: once for the chance and once for the level. For example, an
					' intelligence value of 25 gives a one-in-four chance of a recon level from 0
					' to 100; otherwise the level is 0.
					If strNewControl = 1 And Rnd() < CS_Initial_Campaign_Intelligence_Axis / 100 Then
						intNewRecon = 100 * Rnd()
					ElseIf strNewControl = 2 And Rnd() < CS_Initial_Campaign_Intelligence_Allied / 100 Then
						intNewRecon = 100 * Rnd()
					Else
						intNewRecon = 0
					End If
				Else
					' With dynamic reconnaissance off, every captured site gets a recon level of
					' 100.
					intNewRecon = 100
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"
				If strNationality(strNewControl) <> rst.Fields("Controlled").Value And strNationality(strNewControl) <> "n" Then
					' Rows are written only when the derived owner differs from the stored
					' Controlled value and is not "n". Contested or empty installations keep their
					' old owner and stocks. A captured factory has its Holding cleared.
					If rst.Fields("Installation_Type").Value = "Factory" Then
						'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						sql = "UPDATE Industrial_Installations SET Controlled = '" & strNationality(strNewControl) & "', " & "Recon = " & intNewRecon & ", " & "Holding = '' WHERE " & "Map = '" & strSQLquote(strThisMap) & "' AND " & "Location = '" & strSQLquote(rst.Fields("Location").Value) & "'"
					Else
						' Other installations are refilled on capture. When fuel is tracked they
						' get a share of capacity that depends on the new owner; otherwise they
						' get full capacity.
						If CS_Track_Fuel_Consumption = 1 Then
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Select Case UCase(strNationality(strNewControl))
								Case "R"
									'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"
									strNewFuelAmount = Format(CDbl(rst.Fields("Capacity").Value) * CS_Initial_Allied_Infrastructure_Fuel_Load / 1000, strFormat)
								Case "G"
									'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"
									strNewFuelAmount = Format(CDbl(rst.Fields("Capacity").Value) * CS_Initial_Axis_Infrastructure_Fuel_Load / 1000, strFormat)
								Case Else
									'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"
									strNewFuelAmount = Format(CDbl(rst.Fields("Capacity").Value) * CS_Initial_Neutral_Infrastructure_Fuel_Load / 1000, strFormat)
							End Select
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							sql = "UPDATE Industrial_Installations SET Controlled = '" & strNationality(strNewControl) & "', " & "Recon = " & intNewRecon & ", " & "Holding = '" & strNewFuelAmount & "' WHERE " & "Map = '" & strSQLquote(strThisMap) & "' AND " & "Location = '" & strSQLquote(rst.Fields("Location").Value) & "';"
						Else
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							sql = "UPDATE Industrial_Installations SET Controlled = '" & strNationality(strNewControl) & "', " & "Recon = " & intNewRecon & ", " & "Holding = '" & strSQLquote(rst.Fields("Capacity").Value) & "' WHERE " & "Map = '" & strSQLquote(strThisMap) & "' AND " & "Location = '" & strSQLquote(rst.Fields("Location").Value) & "';"
						End If
					End If
					ExecuteDBCommand(item, sql, True)
				End If

				rst.MoveNext()
			End While

			rst.Close()

		Catch ex As Exception

			MessageBox("modMissionAnalyzer.subInitializeInstallations: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
			If rst.State > 0 Then rst.Close()
		End Try

	End Sub

	Private Sub subInitializeRailwayStations(ByVal item As Integer)


		'This mini update event runs a check on all of the railway stations on the map
		'A new owner can capture the station, if one side outnumbers the enemy.  If
		'both sides are present or no units of any belligerent are present then
		'the station goes neutral.

		'Overview of Procedure:
		' 1.Cycle through each of the stations
		' 2. Gaze in a control radius of all of the stations for both sides. Use the Collection of units
		'    in the Global variable hashUnit
		' 3. Cycle through the station spots and assign the units a count
		' 4  If R only then control = R
		' 5. If G only then control = G
		' 6. Else the control is neutral.

		Dim distance As Double
		Dim intACount As Integer
		Dim intGCount As Integer
		Dim strNewControl As Integer
		Dim udtUnit As SE_Unit

		Dim rst As New ADODB.Recordset
		Dim sql As String
		Dim strNewFuelAmount As String
		Dim strFormat As String

		strFormat = "########.#"

		Try
			'Set up a recordset of the stations on the map
			Dim enumerator As IDictionaryEnumerator = hashUnit.GetEnumerator

			sql = "SELECT * FROM Railway_Stations WHERE Map = '" & strSQLquote(strThisMap) & "'"
			openDBRecordset(item, rst, sql)

			'Reset all values back to zero for both sides
			While Not rst.EOF

				'Count all of the belligerents in the area
				intACount = 0
				intGCount = 0

				'Here we explore the unit list of the stations
				While enumerator.MoveNext()
					udtUnit = enumerator.Value
					'Calculate the distance from the unit and the station
					distance = dblGetDistance(udtUnit.X, udtUnit.Y, rst.Fields("Target_X").Value, rst.Fields("Target_Y").Value)

					'Evaluate if the station is in control range of the unit
					If distance <= CS_Control_Radius * 100 Then
						Select Case UCase(udtUnit.Nationality)
							Case "R"
								'It is allied
								intACount = intACount + 1
							Case "G"
								'It is an axis
								intGCount = intGCount + 1
						End Select
					End If
				End While

				'reset the enumerator
				enumerator.Reset()

				'Decide upon the final control status of the station
				'1 = allied, 2 = axis, 0 = neutral
				If intACount > 0 And intGCount = 0 Then
					strNewControl = 1
				ElseIf intACount = 0 And intGCount > 0 Then
					strNewControl = 2
				Else
					strNewControl = 0
				End If

				' Unlike installations, every station is rewritten on each pass. Stations with no
				' units nearby, or with both sides present, become neutral and get the neutral
				' fuel load.
				If CS_Track_Fuel_Consumption = 1 Then
					'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Select Case UCase(strNationality(strNewControl))
						Case "R"
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							strNewFuelAmount = Format(CDbl(rst.Fields("Supply_Capacity").Value) * CS_Initial_Allied_Infrastructure_Fuel_Load / 1000, strFormat)
						Case "G"
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							strNewFuelAmount = Format(CDbl(rst.Fields("Supply_Capacity").Value) * CS_Initial_Axis_Infrastructure_Fuel_Load / 1000, strFormat)
						Case Else
							'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							strNewFuelAmount = Format(CDbl(rst.Fields("Supply_Capacity").Value) * CS_Initial_Neutral_Infrastructure_Fuel_Load / 1000, strFormat)
					End Select

					'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					sql = "UPDATE Railway_Stations SET Control = '" & strNationality(strNewControl) & "', " & "Supply_Holding = '" & strNewFuelAmount & "' WHERE " & "Map = '" & strSQLquote(strThisMap) & "' AND " & "Station_Name = '" & strSQLquote(rst.Fields("Station_Name").Value) & "';"
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object rst.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					sql = "UPDATE Railway_Stations SET Control = '" & strNationality(strNewControl) & "', " & "Supply_Holding = " & rst.Fields("Supply_Capacity").Value & " WHERE " & "Map = '" & strSQLquote(strThisMap) & "' AND " & "Station_Name = '" & strSQLquote(rst.Fields("Station_Name").Value) & "';"
				End If
				ExecuteDBCommand(item, sql, True)


				rst.MoveNext()
			End While

			rst.Close()

		Catch ex As Exception

			MessageBox("modMissionAnalyzer.subInitializeRailwayStations: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
		End Try

	End Sub

	Private Sub subPenalizeDisconnections(ByVal item As Integer)
		'The purpose of this sub is to destroy any units that are devoid of a carrier
		'at the end of a mission.  The IL-2 game has an anomaly where quite often air units
		'get detached from their carrier.  This causes an inconsistent database since the SEAD
		'consists of a single integrated database.
		'The disconnects are serious enough such that we can force the player to find his carrier;
		' otherwise pay the penalty.
		Dim i As Integer
		Dim rsObj As New ADODB.Recordset
		Dim strCrashGroup As String
		Dim strCrashNationality As String
		Dim arrTemp() As String
		Dim arrKill() As String
		Dim strMessage As String
		Dim strSQL As String
		Dim strX As String
		Dim strY As String

		Try

			'Break the list into its components
			arrKill = Split(strDiscoKills, "^")

			' Counting starts at 1, so any text before the first "^" is skipped, and an empty list
			' yields no passes. Each entry must be "group|nationality". A missing "|" or an empty
			' group name throws, and the Catch then abandons the remaining entries.
			For i = 1 To arrKill.GetUpperBound(0)
				arrTemp = Split(arrKill(i), "|")

				'Line temp into its grouping
				' 0 - The Crashed Group Name
				' 1 - the Crash Nationality
				strCrashGroup = arrTemp(0)
				strCrashNationality = arrTemp(1)

				'Find the last location of the crashed group
				strSQL = "SELECT Start_X_Axis, Start_Y_Axis FROM ObjMissionData, " & "Unit_Name_Mapping WHERE " & "Unit_Name_Mapping.Mission = '" & strSQLquote(StrMissionName) & "' AND " & "ObjMissionData.Mission_Name='" & strSQLquote(strPreviousMissionFileName) & "' AND " & "Unit_Name_Mapping.InGame_Name = '" & strSQLquote(Left(strCrashGroup, Len(strCrashGroup) - 1)) & "' AND " & "Unit_Name_Mapping.Unit_Name = ObjMissionData.Obj_Group_Name;"

				' The query matches InGame_Name against the group name minus its last character.
				' It takes the start coordinates from the previous mission's file.
				openDBRecordset(item, rsObj, strSQL)

				' When no start position is found, the message reports 0.00 0.00 rather than
				' skipping the entry.
				If rsObj.EOF Then
					strX = "0.00"
					strY = "0.00"
				Else
					strX = rsObj.Fields("Start_X_Axis").Value
					strY = rsObj.Fields("Start_Y_Axis").Value
				End If

				rsObj.Close()

				strMessage = strCrashNationality & " " & strCrashGroup & " crashed at " & strX & " " & strY & vbCrLf

				'Loadup a disposition event for punishment
				subDispositionEvent(item, strMessage)

			Next i

		Catch exp As Exception

			MessageBox("modMissionAnalyzer.subPenalizeDisconnections: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)

		End Try
	End Sub


	Private Sub subUpdateTransporters()
		'Disassemble the list of transporters in the hashtable
		'And then, stupidly, reassemble them again.

		Dim strA As String
		Dim strIndex As String
		Dim udtUnit As SE_Unit
		Dim keys As ArrayList
		Dim key As String

		Dim udtTransporter As SE_Transporter


		Try
			'Get all the keys from the hashUnit
			keys = New ArrayList(hashUnit.Keys)

			'Ok, now check where the piper is
			For Each key In keys
				' The keys were copied into a list first because assigning hashUnit(strIndex)
				' inside the loop would invalidate an enumerator over the live Hashtable.
				strIndex = key
				udtUnit = hashUnit(key)
				strA = udtUnit.Transporting_Group

				Select Case strA
					Case "Independent"
						'Do nothing
					Case "Disembark"
						'Do nothing
					Case Else
						' A Transporting_Group that names a transporter is replaced with that
						' transporter's Name. One with no entry in hashTransporter falls back to
						' "Independent". Units marked "Independent" or "Disembark" are not written
						' back.
						If hashTransporter.ContainsKey(strA) Then
							udtTransporter = hashTransporter(strA)
							'UPGRADE_WARNING: Couldn't resolve default property of object udtUnit.Transporting_Group. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
							udtUnit.Transporting_Group = udtTransporter.Name
						Else
							udtUnit.Transporting_Group = "Independent"
						End If
						hashUnit(strIndex) = udtUnit
				End Select
			Next key

		Catch exp As Exception
			MessageBox("modMissionAnalyzer.subUpdateTransporters: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
		End Try

	End Sub

	Private Sub subUpdateShipDamageStatus(ByVal item As Integer, ByRef isValid As Boolean)
		'===========================================================================
		'This procedure takes a SHIP object and assesses whether the unit has taken
		'damage and if so, how much damage.
		'%  Check for a sunk condition
		'%  Record the sinking and destroy the ship's load if the ship sank
		'%  Update the damage state of the ship
		'%  Surface a damaged submarine
		'%  Reduce the fuel of the ship to what the damaged ship can hold
		'===========================================================================

		Dim strShipEventsChunks As String
		Dim damage1 As Double
		Dim damage1b As Double
		Dim damage2 As Double
		Dim damage2b As Double
		Dim damage3 As Double
		Dim damage3b As Double
		Dim gunDamage As Double
		Dim gunDamageB As Double

		Dim sngOverallDamage As Double
		Dim sngOverallDamageB As Double

		Dim strIndex As String 'Holds the Index string for the hash table
		Dim sunkenFreight As Double 'The amount of remaining freight as the ship sank
		Dim udtUnit As SE_Unit
		Dim udtShipDamageEvent As SE_Ship_Damage_Events
		Dim keys As ArrayList
		Dim key As String
		Dim strSQL As String

		Try
			'Get all the keys from the hashUnit
			keys = New ArrayList(hashUnit.Keys)

			'Ok, now check where the piper is
			For Each key In keys
				'start index at parent.  Assume parent is issueing orders
				strIndex = key
				' The keys were copied into a list first because hashUnit(key) is reassigned
				' inside the loop.
				udtUnit = hashUnit(key)

				' Groups with no remaining quantity are skipped entirely, so they get no prior
				' state and no damage update.
				If udtUnit.Quantity > 0 Then
					'Act only give a group is a ship. Shore installations are not damageable in FOW
					Select Case Left(udtUnit.Object_Class, 1)
						Case "S"

							'Initialize with the prior damage values from mission.dat file.
							'
							'At this point the shpDamage is still the value assigned by
							'mission.dat.  Once we process the ship damage events the damageX
							'values will be updated to the current values.

							sngOverallDamage = udtUnit.ShipDamage
							damage1 = udtUnit.Hull1Damage
							damage2 = udtUnit.Hull2Damage
							damage3 = udtUnit.Hull3Damage
							gunDamage = udtUnit.GunDamage

							' The prior state is recorded for every ship before this mission's
							' damage is applied, whether or not the ship has damage events.
							If hashShipPriorState.ContainsKey(key) = False Then
								hashShipPriorState.Add(key, udtUnit)
							Else
								hashShipPriorState(key) = udtUnit
							End If

							'Only ships with damage events are processed
							If hashShipEvents.ContainsKey(strIndex) Then

								udtShipDamageEvent = hashShipEvents(strIndex)
								strShipEventsChunks = udtShipDamageEvent.ChunkEvents


								' The sinking is logged in ActionData before the damage values are
								' recalculated. The isDestroyed test keeps an already destroyed
								' ship from being logged again.
								If isSunk(udtUnit, strShipEventsChunks) And Not udtUnit.isDestroyed Then

									strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, " & "Obj2Group, Mission, Y_Axis, X_Axis, EventTime) " & "VALUES ('" & strSQLquote(udtUnit.Object_Group_Name) & "', '" & strSQLquote(udtUnit.Object_Group_Name) & "', 'sunk', '" & strSQLquote(udtShipDamageEvent.LastAntagonist) & "', '" & strSQLquote(udtShipDamageEvent.LastAntagonistGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & strSQLquote(CStr(udtShipDamageEvent.LastHitY)) & "', '" & strSQLquote(CStr(udtShipDamageEvent.LastHitX)) & "', '" & strSQLquote(strEndOfMission) & "')"
									ExecuteDBCommand(item, strSQL, True)

									'It is time to destroy the ship
									'This is a nasty piece of code.  It has to set a lot of variables
									'in the order they are listed in the procedure called.
									'The code must exist because the sunk checking command
									'can change the base hull damage variables to the ship
									'and have it evaluate as a sunk ship, prior to printing the
									'the loss damage event.
									'
									'Rather than eschew the inevitable, the program accepts the inevitable
									'and defined "not udtUnit.IsDestroyed" as a safe-guard against re-entrant
									'attacks against the code.  Otherwise this subroutine will loop through
									'hundreds of instances as the program's sunk checking condition hovers
									'around sunk/not sunk until a not sunk condition is created that violates
									'the condition.  Then a ship is listed as sunk and resunk, 200 times as the
									'instance endlessly cycles

									subCalculateShipDamageFromEvents(sngOverallDamage, damage1, damage2, damage3, gunDamage, strShipEventsChunks, sngOverallDamageB, damage1b, damage2b, damage3b, gunDamageB)
									' After the call the unit takes its new damage from the
									' variables ending in b.
									udtUnit.Hull1Damage = damage1b
									udtUnit.Hull2Damage = damage2b
									udtUnit.Hull3Damage = damage3b
									udtUnit.GunDamage = gunDamageB
									udtUnit.ShipDamage = sngOverallDamageB

									' Since the ship is about to be sunk then all bets on holding
									' are off. Simply eliminate the remaining remaining goodies on
									' the ship.  Subsequent calculations will determine how much returned
									' to base.
									sunkenFreight = 1 'destroy all remaining freight
									subDestroyFreight(item, strIndex, CStr(udtShipDamageEvent.LastHitX), CStr(udtShipDamageEvent.LastHitY), "sunk", udtShipDamageEvent.LastAntagonist, StrMissionName, strEndOfMission, sunkenFreight)

								Else
									subCalculateShipDamageFromEvents(sngOverallDamage, damage1, damage2, damage3, gunDamage, strShipEventsChunks, sngOverallDamageB, damage1b, damage2b, damage3b, gunDamageB)
									udtUnit.Hull1Damage = damage1b
									udtUnit.Hull2Damage = damage2b
									udtUnit.Hull3Damage = damage3b
									udtUnit.GunDamage = gunDamageB
									udtUnit.ShipDamage = sngOverallDamageB

									'A damaged submarine is forced to the surface
									If udtUnit.Object_Class = "SSU" And udtUnit.ShipDamage > 0 Then
										' Surfacing applies only to class "SSU" with damage above
										' zero, and only to ships that did not sink in this pass.
										udtUnit.Object_Type = strSurfacedSub(udtUnit.Object_Type)
									End If

									'Reduce the fuel to what the damaged ship can still hold
									If CS_Track_Fuel_Consumption = 1 Then
										' Fuel is capped at capacity times the undamaged share and
										' is never raised. With a capacity of 1000 and damage of
										' 0.3 the cap is 700, so 900 drops to 700 while 500 stays.
										' CInt rounds the result to a whole number.
										udtUnit.Fuel = CInt(Math.Min(udtUnit.Fuel_Capacity * (1 - udtUnit.ShipDamage), udtUnit.Fuel))
										' Damage above 1 would make the cap negative; this line
										' floors fuel at zero.
										udtUnit.Fuel = Math.Max(0, udtUnit.Fuel)
									End If
								End If

								' Only ships with damage events are written back to hashUnit.
								hashUnit(key) = udtUnit
							End If

					End Select
				End If
			Next key

		Catch exp As Exception

			MessageBox("modMissionAnalyzer.subUpdateShipDamageStatus: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)

		End Try

	End Sub

End Module
