' Runs the end-of-mission steps for the user slot `item`, reading and writing mission tables
' through ADODB recordsets and SQL text. isPerformDesertion works out when the last mission ended
' and walks its desperate units. For each one it counts nearby enemies and rolls one random
' number, then passes any unit that fails to subRemoveDesperateUnit. That routine logs one
' ObjMissionDisposition row per unit or combined-unit member, zeroes the group's Quantity and
' passes the event on to subDestroyFreight. isPerformResupply reloads hashSupplyResource, offers
' every fuel-short unit to subResupplyUnit and stores the resources again. The remaining routines
' fetch loadouts, log captures and load recon settings into module-level variables, and every
' routine reports errors in a MessageBox instead of rethrowing.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder
	
    ' Mission execution stuff
    
    ' Check to see if any desperate units and ground support units leave the combat zone during a mission with no enemies in it
    ' (in a one to four ratio)
    Function isPerformDesertion(ByVal item As Integer) As Boolean

        ' One Rnd() draw in this variable feeds both the surrender test and the desertion test, so
        ' within one unit the two outcomes are linked rather than rolled separately.
        Dim intRate As Double
        Dim dtTime As Date
        Dim intEnemies, i As Integer
        Dim udtEnemyRS, udtFriendRS, udtMissionRS As Recordset
        Dim udtChance As Boolean
        Dim udtMorale As Boolean
        Dim strQuery, strNationality, strEnemies, strDisposition, strX, strY As String

        Try

            ' The result stays False unless the whole pass finishes; the Catch path also leaves it
            ' False.
            isPerformDesertion = False

            udtEnemyRS = New Recordset
            udtFriendRS = New Recordset
            udtMissionRS = New Recordset

            ' Randomize seeds Rnd from the system timer, so the same data can give different
            ' removals on each run.
            Randomize()

            strQuery = "SELECT * FROM MissionData " & _
                       "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "';"
            ' Uses the row of the mission just flown (strLastMissionName) to timestamp any
            ' removals.
            Call openDBRecordset(item, udtMissionRS, strQuery)


            ' Get date time of last mission
            If (udtMissionRS.EOF) Then
                ' Processing still goes on after this message, with dtTime left at the Date
                ' default, which then becomes the removal time.
                Call MessageBox("basMissionBuilder.isPerformDesertion: no previous mission?", vbInformation)
            Else
                dtTime = udtMissionRS.Fields("Mis_Date").Value
                ' End time is Mis_Date plus Mis_Time hours plus Duration seconds; for example
                ' Mis_Time 14 and Duration 5400 give 15:30 on the mission date.
                dtTime = DateAdd(DateInterval.Hour, udtMissionRS.Fields("Mis_Time").Value, dtTime)
                dtTime = DateAdd(DateInterval.Second, udtMissionRS.Fields("Duration").Value, dtTime)
            End If

            ' The recordset is closed before the later queries so that each one opens its own
            ' result.
            udtMissionRS.Close()

            ' Retrieve enemy units in range of a friendly, non-ground support unit

            strQuery = "SELECT * FROM ObjMissionData, Object_Specifications " & _
                       "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " & _
                       "AND ObjMissionData.Quantity > 0 " & _
                       "AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type " & _
                       "AND LEFT(Object_Specifications.Object_Class,1) <> 'P' " & _
                       "AND ObjMissionData.Morale = " & MORALE_DESPERATE & " " & _
                       "ORDER BY ObjMissionData.Morale, ObjMissionData.Quantity;"
            ' Selects every live unit of any nationality whose morale equals MORALE_DESPERATE and
            ' whose Object_Class does not start with 'P'; because Morale is fixed by the filter,
            ' rows come out in ascending Quantity order.
            Call openDBRecordset(item, udtFriendRS, strQuery)


            ' Perform desertion checks on all desperate units
            Do While (Not udtFriendRS.EOF)

                ' Coordinates are kept as strings because they are spliced straight into the
                ' enemy-count SQL below.
                strX = udtFriendRS.Fields("Start_X_Axis").Value
                strY = udtFriendRS.Fields("Start_Y_Axis").Value
                strNationality = udtFriendRS.Fields("Obj_Nationality").Value

                ' Get the count of enemy units within weapon ranges of objective
                ' (1 degree in latitude and longitude = 10000 feet)
                ' (We use square radii so that we can avoid SQRT())


                If User(item).DatabaseProvider = "mysql" Then

                    ' Counts groups of another nationality that are alive, have Recon_Percent
                    ' above zero and are not desperate, within a squared distance below
                    ' CS_Control_Radius² × 10000; with radius 2 the limit is 40000, so an offset
                    ' of (150, 100) gives 22500 + 10000 = 32500 and is counted.
                    strEnemies = "SELECT Count(*) AS NEnemies " & _
                                                "FROM ObjMissionData " & _
                                                "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " & _
                                                "AND ObjMissionData.Quantity > 0 " & _
                                                "AND ObjMissionData.Recon_Percent > 0 " & _
                                                "AND ObjMissionData.Obj_Nationality <> '" & strSQLquote(strNationality) & "' " & _
                                                "AND ObjMissionData.Morale > " & MORALE_DESPERATE & " " & _
                                                "AND (POWER(Start_X_Axis - " & strX & ",2) + POWER(Start_Y_Axis - " & strY & ",2)) < " & CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

                ElseIf User(item).DatabaseProvider = "msaccess" Then

                    ' Same filter as the MySQL branch; Access has no POWER, so the squares use the
                    ' ^ operator instead.
                    strEnemies = "SELECT Count(*) AS NEnemies " & _
                                                "FROM ObjMissionData " & _
                                                "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " & _
                                                "AND ObjMissionData.Quantity > 0 " & _
                                                "AND ObjMissionData.Recon_Percent > 0 " & _
                                                "AND ObjMissionData.Obj_Nationality <> '" & strSQLquote(strNationality) & "' " & _
                                                "AND ObjMissionData.Morale > " & MORALE_DESPERATE & " " & _
                                                "AND ((Start_X_Axis - " & strX & ")^2 + (Start_Y_Axis - " & strY & ")^2) < " & CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

                End If

                Call openDBRecordset(item, udtEnemyRS, strEnemies)

                ' Count(*) returns a single row; the EOF branch simply treats an empty result as
                ' zero enemies.
                If (Not udtEnemyRS.EOF) Then
                    intEnemies = udtEnemyRS.Fields("NEnemies").Value
                Else
                    intEnemies = 0
                End If

                ' Closing here lets the same recordset object be reopened for the next unit in the
                ' loop.
                udtEnemyRS.Close()

                intRate = Rnd()

                ' The roll is divided by 1 + (n−1)/2 (floating division), so more enemies make
                ' surrender likelier: with n = 3 the divisor is 2 and a roll of 0.1 is tested as
                ' 0.05.
                udtChance = (intRate / (1 + (intEnemies - 1) / 2) < DESERTION_RATE_ENGAGED)
                ' Scales the roll by 0.5 × (1 + Fuel/Fuel_Capacity), from 0.5 on an empty tank to
                ' 1.0 on a full one; for example, a roll of 0.2 with 25 of 100 fuel gives 0.125,
                ' so fuel-starved units desert more readily.
                udtMorale = (intRate * 0.5 * (1.0 + (udtFriendRS.Fields("Fuel").Value / udtFriendRS.Fields("Fuel_Capacity").Value)) < DESERTION_RATE_FREE)

                ' Check desperate unit for desertion
                If (intEnemies > 0 And udtChance) Then

                    ' With at least one enemy counted the unit can only surrender, and only when
                    ' udtChance holds; udtMorale is ignored in that case.
                    Call subRemoveDesperateUnit(item, udtFriendRS.Fields("Obj_Group_Name").Value, udtFriendRS.Fields("Object_Class").Value, udtFriendRS.Fields("Quantity").Value, _
                                                strX, strY, REMOVAL_STATE_SURRENDER, dtTime)

                ElseIf ((intEnemies = 0 And udtMorale)) Then

                    ' Desertion is possible only when no enemy was counted at all.
                    Call subRemoveDesperateUnit(item, udtFriendRS.Fields("Obj_Group_Name").Value, udtFriendRS.Fields("Object_Class").Value, udtFriendRS.Fields("Quantity").Value, _
                                                strX, strY, REMOVAL_STATE_DESERT, dtTime)

                End If

                ' Each desperate unit is tested exactly once per call.
                udtFriendRS.MoveNext()

            Loop

            udtFriendRS.Close()

            ' Completed OK
            isPerformDesertion = True

            ' Leaves with True only after every selected unit has been processed.
            Exit Function

        Catch excep As Exception

            ' In VB.NET the Err object is set when the Catch block is entered, so Err.Number and
            ' Err.Description describe the exception caught here.
            Call MessageBox("basMissionBuilder.isPerformDesertion: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Function

        End Try

    End Function

    ' Delete desperate unit from simulation

    Sub subRemoveDesperateUnit(ByVal item As Integer, ByVal strObjGroup As String, ByVal strObjClass As String, ByVal intQuantity As Integer, ByVal strX As String, ByVal strY As String, ByVal strState As String, ByVal dtRemoval As Date)

        Dim i As Integer
        Dim strCombinedMember As String
        Dim strQuery As String
        Dim strDisposition, strUnitsConflict As String
        Dim udtUnit As SE_CombinedUnit

        Try
            ' Only the two removal states give a disposition word, and that word goes into every
            ' row logged below.
            Select Case strState

                Case REMOVAL_STATE_DESERT

                    strDisposition = "deserted"

                Case REMOVAL_STATE_SURRENDER

                    strDisposition = "surrendered"

            End Select

            ' Log individual members of combined units from overall mission disposition table
            If hashCombinedUnit.ContainsKey(strObjGroup) Then

                ' A group found in hashCombinedUnit is handled member by member rather than by its
                ' Quantity.
                udtUnit = CType(hashCombinedUnit(strObjGroup), SE_CombinedUnit)

                ' Walks the member slots from MaxStrength down to 1; the Select maps each index to
                ' its fixed Member field, up to 16.
                For i = udtUnit.MaxStrength To 1 Step -1

                    Select Case i
                        Case 1
                            strCombinedMember = udtUnit.Member1
                        Case 2
                            strCombinedMember = udtUnit.Member2
                        Case 3
                            strCombinedMember = udtUnit.Member3
                        Case 4
                            strCombinedMember = udtUnit.Member4
                        Case 5
                            strCombinedMember = udtUnit.Member5
                        Case 6
                            strCombinedMember = udtUnit.Member6
                        Case 7
                            strCombinedMember = udtUnit.Member7
                        Case 8
                            strCombinedMember = udtUnit.Member8
                        Case 9
                            strCombinedMember = udtUnit.Member9
                        Case 10
                            strCombinedMember = udtUnit.Member10
                        Case 11
                            strCombinedMember = udtUnit.Member11
                        Case 12
                            strCombinedMember = udtUnit.Member12
                        Case 13
                            strCombinedMember = udtUnit.Member13
                        Case 14
                            strCombinedMember = udtUnit.Member14
                        Case 15
                            strCombinedMember = udtUnit.Member15
                        Case 16
                            strCombinedMember = udtUnit.Member16
                    End Select

                    ' Rows are written only for slots holding a live member; Obj is the group name
                    ' with the 1-based slot index added, so slot 3 of group "G" is logged as "G3".
                    If strCombinedMember <> COMBINED_MEMBER_DESTROYED And strCombinedMember <> COMBINED_NO_MEMBER And strCombinedMember <> COMBINED_MEMBER_NOT_SET Then

                        ' EventTime keeps only the time of day (HH:mm:ss) of dtRemoval; the date
                        ' part is dropped.
                        strQuery = "INSERT INTO ObjMissionDisposition " & _
                                "(EventTime, Obj, ObjGroup, Mission, Disposition, X_Axis, Y_Axis) " & _
                                "VALUES ('" & Format(dtRemoval, "HH:mm:ss") & "', '" & strSQLquote(strObjGroup & CStr(i)) & "', '" & strSQLquote(strObjGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & strDisposition & "', '" & strSQLquote(strX) & "', '" & strSQLquote(strY) & "')"

                        Call ExecuteDBCommand(item, strQuery, True)

                    End If

                Next i

                ' After its live members are logged, the combined unit is passed to subDestroyCU.
                Call subDestroyCU(udtUnit)

                ' Writing udtUnit back under the same key leaves the table holding the state that
                ' subDestroyCU left.
                hashCombinedUnit(strObjGroup) = udtUnit

            Else

                ' Plain groups get one row per unit, numbered from 0, so Quantity 3 logs "G0",
                ' "G1" and "G2"; a Quantity of 0 logs nothing.
                For i = 0 To intQuantity - 1

                    strQuery = "INSERT INTO ObjMissionDisposition " & _
                                "(EventTime, Obj, ObjGroup, Mission, Disposition, X_Axis, Y_Axis) " & _
                                "VALUES ('" & Format(dtRemoval, "HH:mm:ss") & "', '" & strSQLquote(strObjGroup & CStr(i)) & "', '" & strSQLquote(strObjGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & strDisposition & "', '" & strSQLquote(strX) & "', '" & strSQLquote(strY) & "')"

                    Call ExecuteDBCommand(item, strQuery, True)

                Next i

            End If

            ' Set the Quantity field to 0 for the unit in the ObjMissionData table.

            strQuery = "UPDATE ObjMissionData " & _
                        "SET Quantity = 0 " & _
                        "WHERE Mission_Name = '" & strSQLquote(StrMissionName) & "' " & _
                        "AND Obj_Group_Name = '" & strSQLquote(strObjGroup) & "';"

            ' Zeroing Quantity removes the group from any later query that requires Quantity > 0.
            Call ExecuteDBCommand(item, strQuery, True)

            ' The same position, disposition and formatted time go on to subDestroyFreight, with
            ' strLastMissionName as its mission.
            Call subDestroyFreight(item, strObjGroup, strX, strY, strDisposition, "", strLastMissionName, Format(dtRemoval, "HH:mm:ss"), 1)

            Exit Sub

        Catch excep As Exception

            ' A failure part-way through can leave disposition rows written while Quantity is not
            ' yet zeroed, because each command runs separately.
            Call MessageBox("basMissionBuilder.subRemoveDesperateUnit: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Sub

        End Try

    End Sub

    ' Check to see if supply points are in contact with a combat unit with sufficient supplies and moves both portions together for the
    ' duration of the mission.

    Function isPerformResupply(ByVal item As Integer) As Boolean
        Const MISSION_FUEL_USE_RATE = 4
        Dim intAirDrop, i As Integer
        Dim strResources As String
        Dim udtFriendlyRS As Recordset
        Dim strQuery, strNationality, strFriend, strUnit, strAlignment As String
        Dim intMorale, intQuantity, intCapacity, intFuel, intFreight As Integer
        Dim strType, strObjClass, strStartX, strStartY As String

        Try

            isPerformResupply = False

            ' Reload supply resource hash table
            hashSupplyResource.Clear()
            ' Clearing before loading leaves only the stored supply values in the table, with no
            ' entries left over from an earlier call.
            Call subLoadSupplyResources(item)

            udtFriendlyRS = New Recordset

            ' Get coordinates of friendly units in range of these supply drops
            strQuery = "SELECT * FROM ObjMissionData, Object_Specifications " & _
                        "WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " & _
                        "AND ObjMissionData.Quantity > 0 " & _
                        "AND ObjMissionData.Obj_Type = Object_Specifications.Object_Type " & _
                        "AND LEFT(Object_Specifications.Object_Class,1) <> 'P' " & _
                        "AND ObjMissionData.Fuel <> Object_Specifications.Fuel_Capacity " & _
                        "ORDER BY ObjMissionData.Fuel;" ' Prioritize most fuel starved units when re-supplying
            ' Selects every live unit not of class 'P' whose Fuel differs from its class capacity,
            ' so units already at full capacity are skipped.
            Call openDBRecordset(item, udtFriendlyRS, strQuery)

            ' Perform re-supply check on all units in mission 
            While Not udtFriendlyRS.EOF

                strFriend = udtFriendlyRS.Fields("Obj_Group_Name").Value
                strType = udtFriendlyRS.Fields("Obj_Type").Value
                strUnit = udtFriendlyRS.Fields("Unit_Name").Value
                intMorale = udtFriendlyRS.Fields("Morale").Value
                intQuantity = udtFriendlyRS.Fields("Quantity").Value
                intCapacity = udtFriendlyRS.Fields("Fuel_Capacity").Value
                intFuel = udtFriendlyRS.Fields("Fuel").Value
                intFreight = udtFriendlyRS.Fields("Fuel_Freight").Value
                strNationality = udtFriendlyRS.Fields("Obj_Nationality").Value
                strObjClass = udtFriendlyRS.Fields("Object_Class").Value
                strStartX = udtFriendlyRS.Fields("Start_X_Axis").Value
                strStartY = udtFriendlyRS.Fields("Start_Y_Axis").Value

                ' Every selected unit is handed over with its current fuel, capacity, freight and
                ' position; the shared hashSupplyResource is the state carried from one unit to
                ' the next.
                Call subResupplyUnit(item, strFriend, strType, strUnit, strObjClass, intMorale, intQuantity, strNationality, strStartX, strStartY, _
                                     intFuel, intCapacity, intFreight, 0, 0, True)

                udtFriendlyRS.MoveNext()

            End While

            udtFriendlyRS.Close()

            ' Save supply resource values 
            Call subStoreSupplyResources(item)

            ' Clear memory if not using fog of war or checking re-supply
            If CS_Fog_Of_War = 0 Then

                ' With fog of war on, the loaded supply values stay in memory after storing; with
                ' it off they are dropped.
                hashSupplyResource.Clear()

            End If

            ' Returns True only when loading, the resupply loop and storing all finished without
            ' an exception.
            isPerformResupply = True

            Exit Function

        Catch excep As Exception

            Call MessageBox("basMissionBuilder.isPerformResupply: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Function

        End Try

    End Function


    ' Get Supply Drop loadout from Air ticket file

    Private Sub getSupplyDropLoadout(ByVal item As Integer, ByVal strClass As String, ByRef strLoadout As String, ByRef strLoadoutDesc As String)

        Dim udtAircraftRS As Recordset
        Dim strQuery As String

        Try

            udtAircraftRS = New Recordset

            ' Matches the aircraft's long name, a 'Supply Drop' description and an HSFX_Loadout no
            ' higher than CS_HSFX_Mod; only the first returned row is used.
            strQuery = "SELECT * FROM AircraftLoadout WHERE Obj_Long_Name = '" & strSQLquote(strClass) & "' AND HSFX_Loadout <= " & CS_HSFX_Mod & " AND Description = 'Supply Drop';"

            Call openDBRecordset(item, udtAircraftRS, strQuery)

            If Not udtAircraftRS.EOF Then

                strLoadout = udtAircraftRS.Fields("Load_out").Value
                strLoadoutDesc = udtAircraftRS.Fields("Description").Value

            Else

                ' With no matching row, both outputs fall back to "default", so callers always get
                ' some value unless an exception occurs.
                strLoadout = "default"
                strLoadoutDesc = "default"

            End If

            udtAircraftRS.Close()

            Exit Sub

        Catch excep As Exception

            Call MessageBox("basMissionBuilder.strSupplyDropLoadout: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Sub

        End Try

    End Sub


    ' Get Assault Mission loadout from Air ticket file

    Private Sub getAssaultMissionLoadout(ByVal item As Integer, ByVal strClass As String, ByRef strLoadout As String, ByRef strLoadoutDesc As String)

        Dim udtAircraftRS As Recordset
        Dim strQuery As String

        Try

            udtAircraftRS = New Recordset

            ' Same lookup as the supply-drop version, but for the 'Paratroopers' description.
            strQuery = "SELECT * FROM AircraftLoadout WHERE Obj_Long_Name = '" & strSQLquote(strClass) & "' AND " & _
                       "HSFX_Loadout <= " & CS_HSFX_Mod & " AND Description = 'Paratroopers';"

            Call openDBRecordset(item, udtAircraftRS, strQuery)

            If Not udtAircraftRS.EOF Then

                strLoadout = udtAircraftRS.Fields("Load_out").Value
                strLoadoutDesc = udtAircraftRS.Fields("Description").Value

            Else

                ' No matching loadout gives "default" for both the loadout and its description.
                strLoadout = "default"
                strLoadoutDesc = "default"

            End If

            udtAircraftRS.Close()

            Exit Sub

        Catch excep As Exception

            Call MessageBox("basMissionBuilder.strAssaultMissionLoadout: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Adds an ActionData row for a change of ownership, but only once the user's campaign is
    ''' initialized. A victor of "n" is logged as "abandoned by" the vanquished side; any other
    ''' value is logged as "captured by" the victor. Each side's name is built from strAlignment
    ''' plus " Forces", and the row is timed at dtLastMissionEnd.
    ''' </summary>
    Sub subLogCaptureEvent(ByVal item As Integer, ByVal strLocationType As String, ByVal strLocationName As String, ByVal strVictor As String, ByVal strVanquished As String, ByVal intX As Integer, ByVal intY As Integer)

        Dim udtCaptureRS As Recordset
        Dim strQuery As String

        Try

            If User(item).IsCampaignInitialized Then

                ' The recordset created here is not opened; the row is written through
                ' ExecuteDBCommand.
                udtCaptureRS = New Recordset()

                If strVictor = "n" Then ' neutral loss

                    strQuery = "INSERT INTO ActionData " & _
                                "(Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, X_Axis, Y_Axis, EventTime) " & _
                                "VALUES ('" & strSQLquote(strLocationName) & "', '" & strSQLquote(strLocationType) & "', 'abandoned by', '" & strSQLquote(strAlignment(strVanquished)) & " Forces', '" & strSQLquote(strAlignment(strVanquished)) & " Forces', '" & strSQLquote(StrMissionName) & "', '" & intX & "', '" & intY & "', '" & Format(dtLastMissionEnd, "HH:mm:ss") & "')"

                Else ' tell actor
                    strQuery = "INSERT INTO ActionData " & _
                                "(Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, X_Axis, Y_Axis, EventTime) " & _
                                "VALUES ('" & strSQLquote(strLocationName) & "', '" & strSQLquote(strLocationType) & "', 'captured by', '" & strSQLquote(strAlignment(strVictor)) & " Forces', '" & strSQLquote(strAlignment(strVictor)) & " Forces', '" & strSQLquote(StrMissionName) & "', '" & intX & "', '" & intY & "', '" & Format(dtLastMissionEnd, "HH:mm:ss") & "')"

                End If

                ' Runs whichever INSERT was built above for this capture.
                Call ExecuteDBCommand(item, strQuery, True)

            End If

            Exit Sub

        Catch excep As Exception

            Call MessageBox("basMissionBuilder.subLogCaptureEvent: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Copies the Sector_Recon_Parameters row for the given campaign map into module-level recon
    ''' variables that other recon code reads.
    ''' </summary>
    Sub subLoadReconParameters(ByVal item As Integer, ByVal strMap As String)

        Dim strQuery As String
        Dim udtSectorParameterRS As Recordset

        Try
            ' build the Sector_Recon_Parameters query for the campaign sector
            strQuery = "SELECT * " & _
               "FROM Sector_Recon_Parameters " & _
               "WHERE Campaign_Sector = '" & strSQLquote(strMap) & "'"

            udtSectorParameterRS = New Recordset
            ' Only the first returned row is read; if none matches, reading Fields at EOF raises
            ' an ADO error, so the Catch runs and variables not yet assigned keep their earlier
            ' values.
            Call openDBRecordset(item, udtSectorParameterRS, strQuery)

            ' read and stash parameters from Sector_Recon_Parameters table
            intReconDecayRate = udtSectorParameterRS.Fields("Recon_Decay_Rate").Value
            intMaximumReconGain = udtSectorParameterRS.Fields("Max_Recon_Gain").Value
            dblMinReconAltitude = udtSectorParameterRS.Fields("Min_Recon_Altitude").Value
            dblMaxReconAltitude = udtSectorParameterRS.Fields("Max_Recon_Altitude").Value
            dblMinReconRadius = udtSectorParameterRS.Fields("Min_Recon_Radius").Value
            dblMaxReconRadius = udtSectorParameterRS.Fields("Max_Recon_Radius").Value
            dblReconRadiusScale = udtSectorParameterRS.Fields("Recon_Radius_Scale").Value
            dblReconMechanizedScale = udtSectorParameterRS.Fields("Mechanized_Scale").Value
            dblReconCapitalShipScale = udtSectorParameterRS.Fields("Capital_Ship_Scale").Value
            dblReconOtherShipScale = udtSectorParameterRS.Fields("Other_Ship_Scale").Value
            dblReconArmourScale = udtSectorParameterRS.Fields("Armour_Scale").Value
            dblReconArtilleryScale = udtSectorParameterRS.Fields("Artillery_Scale").Value
            dblReconSpyScale = udtSectorParameterRS.Fields("Spy_Scale").Value
            dblReconDetectSpyScale = udtSectorParameterRS.Fields("Detect_Spy_Scale").Value
            dblReconOtherScale = udtSectorParameterRS.Fields("Other_Scale").Value

            udtSectorParameterRS.Close()

        Catch excep As Exception
            Call MessageBox("basMissionBuilder.subLoadReconParameters: Error reading Sector_Recon_Parameters:: " & Err.Number & " " & Err.Description, vbCritical + vbOKOnly)
            ' State > 0 means the recordset is still open, so it is closed only then, because
            ' closing a recordset that is not open raises an error.
            If udtSectorParameterRS IsNot Nothing AndAlso udtSectorParameterRS.State > 0 Then udtSectorParameterRS.Close()
        End Try

    End Sub

End Module
