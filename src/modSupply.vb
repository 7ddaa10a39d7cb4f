Partial Module modSupply
    ' Mission supply & morale module contains all of the functions that affect supply & morale in a mission

    Dim SHIP_REFUELING_RATE As Integer = 5 ' per cent of capacity per hour
    ''' <summary>
    ''' Capital ships are those whose capacity is above this figure. They refill in steps rather
    ''' than all at once.
    ''' </summary>
    Dim SHIP_CAPITAL_THRESHOLD As Integer = 100000 ' tons threshold that triggers "capital ship logic" in the supply process
    ''' <summary>
    ''' A capital ship refills only when its holding is below this percentage of its damage-reduced
    ''' capacity.
    ''' </summary>
    Dim SHIP_SUPPLY_TRIGGER As Integer = 20 ' % of capacity that triggers resupply by a logistics ship when it supplies from a friendly port (designed to keep navy operable until capacity is empty)

    ' Movement cost multipliers
    Public ALLIED_GROUND_MOVEMENT_MULTIPLIER As Double
    Public ALLIED_SEA_MOVEMENT_MULTIPLIER As Double
    Public AXIS_GROUND_MOVEMENT_MULTIPLIER As Double
    Public AXIS_SEA_MOVEMENT_MULTIPLIER As Double

    ' Morale constants
    ' Morale states:
    Public MORALE_EXCELLENT As Integer = 4
    ''' <summary>
    ''' Resupply clamps morale to the range MORALE_DESPERATE to MORALE_EXCELLENT.
    ''' </summary>
    Public MORALE_HIGH As Integer = 3
    Public MORALE_AVERAGE As Integer = 2
    Public MORALE_POOR As Integer = 1
    Public MORALE_DESPERATE As Integer = 0

    ' Friction rates for loss of crew (in %) by type of region for mission-end unit removal
    Public DESERTION_RATE_FREE As Double = 0.05
    Public DESERTION_RATE_ENGAGED As Double = 0.5

    ' Removal states for mission-end unit removal
    Public REMOVAL_STATE_SURRENDER As String = "SURRENDER"
    Public REMOVAL_STATE_DESERT As String = "DESERT"

    ' Supply resource types:
    Public SUPPLY_RESOURCE_AIRBASE As String = "Airbase"
    Public SUPPLY_RESOURCE_RAILWAYSTATION As String = "RailwayStation"
    Public SUPPLY_RESOURCE_CARRIER As String = "Carrier"
    Public SUPPLY_RESOURCE_FUELDUMP As String = "FuelDump"
    Public SUPPLY_RESOURCE_SUPPLYDROP As String = "SupplyDrop"
    Public SUPPLY_RESOURCE_FREIGHT As String = "Freight"
    Public SUPPLY_RESOURCE_OFFMAP As String = "OffMap"

    ' Off map reserve supplies for theatre
    Public SUPPLY_RESOURCE_OFFMAP_Allied As String = "AlliedReserves"
    Public SUPPLY_RESOURCE_OFFMAP_Axis As String = "AxisReserves"

    ' Other constants
    Public SUPPLY_RESOURCE_NULL As String = "No supply resource"

    ''' <summary>
    ''' Keyed by resource name. It is filled by subLoadSupplyResources, debited by the draw routines
    ''' and saved by subStoreSupplyResources.
    ''' </summary>
    Public hashSupplyResource As New Hashtable

    Structure SE_SupplyResource
        Dim Name As String
        Dim Type As String
        Dim Nation As String
        ''' <summary>
        ''' The gap between intInitialHolding and intHolding is the withdrawal that gets saved.
        ''' Recon is stored back only for supply drops.
        ''' </summary>
        Dim intInitialHolding As Integer
        Dim intHolding As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim Recon As Integer
    End Structure

    ''' <summary>
    ''' This must run before the supply-use routines, which read the four multipliers it sets.
    ''' </summary>
    Public Function getMovementCosts(ByVal item As Integer)

        ' Function sets ground and sea move costs at start of mission for each side

        Dim SQL As String
        Dim DBcmd As ADODB.Recordset = New ADODB.Recordset
        Try

            SQL = "SELECT * FROM Sector_Movement_Cost WHERE Campaign_Sector=" & Chr(39) & strThisMap & Chr(39) & ";"
            openDBRecordset(item, DBcmd, SQL)
            ' A map with no cost row moves at the base rate of 1 on both ground and sea.
            If DBcmd.EOF = False Then
                Dim x As String = strThisMissionSeason
                ' Only "Summer" and "Winter" are handled. Any other season leaves the multipliers
                ' at their previous values, which start at zero.
                Select Case x
                    Case "Summer"
                        ALLIED_GROUND_MOVEMENT_MULTIPLIER = DBcmd.Fields("Allied_Summer_Ground_Mult").Value
                        ALLIED_SEA_MOVEMENT_MULTIPLIER = DBcmd.Fields("Allied_Summer_Sea_Mult").Value
                        AXIS_GROUND_MOVEMENT_MULTIPLIER = DBcmd.Fields("Axis_Summer_Ground_Mult").Value
                        AXIS_SEA_MOVEMENT_MULTIPLIER = DBcmd.Fields("Axis_Summer_Sea_Mult").Value
                    Case "Winter"
                        ALLIED_GROUND_MOVEMENT_MULTIPLIER = DBcmd.Fields("Allied_Winter_Ground_Mult").Value
                        ALLIED_SEA_MOVEMENT_MULTIPLIER = DBcmd.Fields("Allied_Winter_Sea_Mult").Value
                        AXIS_GROUND_MOVEMENT_MULTIPLIER = DBcmd.Fields("Axis_Winter_Ground_Mult").Value
                        AXIS_SEA_MOVEMENT_MULTIPLIER = DBcmd.Fields("Axis_Winter_Sea_Mult").Value
                End Select
            Else
                ALLIED_GROUND_MOVEMENT_MULTIPLIER = 1
                ALLIED_SEA_MOVEMENT_MULTIPLIER = 1
                AXIS_GROUND_MOVEMENT_MULTIPLIER = 1
                AXIS_SEA_MOVEMENT_MULTIPLIER = 1
            End If
            DBcmd.Close()

        Catch ex As Exception

            MessageBox("modSupply.getMovementCosts: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Public Function intSupplyUseByDistance(ByVal dblDistance As Double, ByVal intRange As Integer, ByVal intFuelCapacity As Integer, ByVal strClass As String, ByVal strNation As String) As Integer

        ' Function returns quantity of supplies expended by a unit moving by the specified distance
        ' Value is rounded to the next highest integer, is never greater than the unit's fuel capacity

        Dim dblAdjRangeNumber As Double

        ' dblSupplyUseMultiplier is a combined supply use factor made up of the global fuel factor (X10) and the global supply expenditure factor
        ' The global fuel consumption factor represents rates of consumption relative to vehicle fuel tank sizes in RL
        ' The global supply expenditure factor shifts the consumption rate to a given % of fuel/supply tank capacity (preset to 20%)
        Dim dblSupplyUseMultiplier As Double = CS_Global_Fuel_Consumption_Multiplier / 10

        ' Example: distance 50000 and range 100 give 0.005 of range. With a ground multiplier of
        ' 1.2 this becomes 0.006, and at capacity 200 that is ceiling(1.2) = 2. A fuel multiplier
        ' of 20 (factor 2) then gives 4. A range of zero makes the ratio infinite, and the
        ' conversion to Integer throws.
        dblAdjRangeNumber = dblDistance / intRange / 1000
        ' Only lowercase "r" selects the allied multipliers; every other nation code uses the axis
        ' ones. Classes not listed here, such as aircraft and engineers, are not adjusted.
        Select Case Left(strClass, 1)
            Case "V", "T", "A", "R" ' Vehicles and Trains
                ' Adjust distance by movement cost factor
                If strNation = "r" Then
                    dblAdjRangeNumber = dblAdjRangeNumber * ALLIED_GROUND_MOVEMENT_MULTIPLIER
                Else
                    dblAdjRangeNumber = dblAdjRangeNumber * AXIS_GROUND_MOVEMENT_MULTIPLIER
                End If
            Case "S" ' Ships
                ' Adjust distance by movement cost factor
                If strNation = "r" Then
                    dblAdjRangeNumber = dblAdjRangeNumber * ALLIED_SEA_MOVEMENT_MULTIPLIER
                Else
                    dblAdjRangeNumber = dblAdjRangeNumber * AXIS_SEA_MOVEMENT_MULTIPLIER
                End If
        End Select
        ' Calculate supply use at rounded cost factor but cannot exceed unit fuel capacity
        intSupplyUseByDistance = dblSupplyUseMultiplier * Math.Ceiling(dblAdjRangeNumber * intFuelCapacity)
        ' The rounding up happens before the fuel factor, and the Double product is rounded again
        ' when assigned to the Integer result.
        intSupplyUseByDistance = Math.Min(intSupplyUseByDistance, intFuelCapacity)

    End Function

    Function intSupplyUseByTime(ByVal dblTravelTime As Double, ByVal dblSpeed As Double, ByVal intRange As Integer, ByVal intFuelCapacity As Integer, ByVal strClass As String, ByVal strNation As String) As Integer

        ' Function returns quantity of supplies expended by a unit moving for the specified time
        ' Value is rounded to the next integer, is never greater than the unit's fuel capacity

        Dim dblAdjRangeNumber, dblDistance As Double

        ' dblSupplyUseMultiplier is a combined supply use factor made up of the global fuel factor (X10) and the global supply expenditure factor
        ' The global fuel consumption factor represents rates of consumption relative to vehicle fuel tank sizes in RL
        ' The global supply expenditure factor shifts the consumption rate to a given % of fuel/supply tank capacity (preset to 20%)
        Dim dblSupplyUseMultiplier As Double = CS_Global_Fuel_Consumption_Multiplier / 10

        dblDistance = dblTravelTime * dblSpeed
        ' dblTravelTime and dblSpeed must be in units whose product matches the distance units
        ' used by intSupplyUseByDistance.
        dblAdjRangeNumber = dblDistance / intRange / 1000
        Select Case Left(strClass, 1)
            Case "V", "T", "A", "R" ' Vehicles and Trains
                ' Adjust time by movement cost factor
                If strNation = "r" Then
                    dblAdjRangeNumber = dblAdjRangeNumber * ALLIED_GROUND_MOVEMENT_MULTIPLIER
                Else
                    dblAdjRangeNumber = dblAdjRangeNumber * AXIS_GROUND_MOVEMENT_MULTIPLIER
                End If
            Case "S" ' Ships
                ' Adjust time by movement cost factor
                If strNation = "r" Then
                    dblAdjRangeNumber = dblAdjRangeNumber * ALLIED_SEA_MOVEMENT_MULTIPLIER
                Else
                    dblAdjRangeNumber = dblAdjRangeNumber * AXIS_SEA_MOVEMENT_MULTIPLIER
                End If
        End Select
        ' Calculate supply use at rounded cost factor but cannot exceed unit fuel capacity
        intSupplyUseByTime = dblSupplyUseMultiplier * Math.Floor(dblAdjRangeNumber * intFuelCapacity)
        ' This routine rounds down, so a short move can cost zero even though the distance-based
        ' routine rounds up.
        intSupplyUseByTime = Math.Min(intSupplyUseByTime, intFuelCapacity)

    End Function

    Function intIdleSupplyUse(ByVal strClass As String, ByVal intFuelCapacity As Integer) As Integer

        ' Function returns quantity of supplies expended by a unit sitting idle
        ' Values are rounded to the next integer
        ' Idle use factors for each class are set in the database startup

        ' dblSupplyUseMultiplier is a combined supply use factor made up of the global fuel factor (X10) and the global supply expenditure factor
        ' The global fuel consumption factor represents rates of consumption relative to vehicle fuel tank sizes in RL
        ' The global supply expenditure factor shifts the consumption rate to a given % of fuel/supply tank capacity (preset to 20%)
        Dim dblSupplyUseMultiplier As Double = CS_Global_Fuel_Consumption_Multiplier / 10
        ' The idle factor is the configured value divided by 1000. Class letters are matched
        ' case-insensitively, and any letter not listed here, rail included, falls to the default.
        Dim intDefaultIdleUseFactor As Double

        Select Case UCase(Left(strClass, 1))
            Case "A"
                intDefaultIdleUseFactor = CS_Idle_Artillery_Use / 1000
            Case "E"
                intDefaultIdleUseFactor = CS_Idle_Engineer_Use / 1000
            Case "P"
                intDefaultIdleUseFactor = CS_Idle_Aircraft_Use / 1000
            Case "S"
                intDefaultIdleUseFactor = CS_Idle_Shipping_Use / 1000
            Case "T"
                intDefaultIdleUseFactor = CS_Idle_Armour_Use / 1000
            Case "V"
                intDefaultIdleUseFactor = CS_Idle_Vehicle_Use / 1000
            Case Else
                intDefaultIdleUseFactor = CS_Idle_Default_Use / 1000
        End Select
        ' Rounding happens before the multiplication by mission length. Example: a factor of
        ' 0.005, capacity 400 and fuel factor 2 give 4 per unit of length, so a length of 3 gives
        ' 12. Any per-length value under 0.5 rounds to 0, and the whole result is then 0.
        intIdleSupplyUse = CS_Mission_Length * CInt(intDefaultIdleUseFactor * intFuelCapacity * dblSupplyUseMultiplier)

        Exit Function

    End Function

    Function isInitializeFuelDumps(ByVal item As Integer) As Boolean

        Dim dblAlliedMultiplier, dblAxisMultiplier, dblNeutralMultiplier As Double

        Dim SQL As String

        Try

            isInitializeFuelDumps = False

            ' When consumption is tracked, the load setting is in thousandths of capacity, so 750
            ' fills 75%. Otherwise depots start full.
            If CS_Track_Fuel_Consumption = 1 Then

                dblAlliedMultiplier = CS_Initial_Allied_Infrastructure_Fuel_Load / 1000
                dblAxisMultiplier = CS_Initial_Axis_Infrastructure_Fuel_Load / 1000
                dblNeutralMultiplier = CS_Initial_Neutral_Infrastructure_Fuel_Load / 1000

            Else

                dblAlliedMultiplier = 1
                dblAxisMultiplier = 1
                dblNeutralMultiplier = 1

            End If

            ' Initialize allied fuel dumps to initial load
            SQL = "UPDATE Industrial_Installations SET Holding = " & dblAlliedMultiplier & "*Capacity WHERE Installation_Type = 'Fuel' AND Controlled = 'r' AND Map = '" & strThisMap & "';"
            ' Each side's dumps on this map are set by its own multiplier. Dumps with other
            ' control codes are left as they are.
            ExecuteDBCommand(item, SQL, True)

            ' Initialize axis fuel dumps to initial load
            SQL = "UPDATE Industrial_Installations SET Holding = " & dblAxisMultiplier & "*Capacity WHERE Installation_Type = 'Fuel' AND Controlled = 'g' AND Map = '" & strThisMap & "';"
            ExecuteDBCommand(item, SQL, True)

            ' Initialize neutral fuel dumps to initial load
            SQL = "UPDATE Industrial_Installations SET Holding = " & dblNeutralMultiplier & "*Capacity WHERE Installation_Type = 'Fuel' AND Controlled = 'n' AND Map = '" & strThisMap & "';"
            ExecuteDBCommand(item, SQL, True)

            isInitializeFuelDumps = True
            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.isInitializeFuelDumps: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Function isInitializeOffMapReserves(ByVal item As Integer) As Boolean

        Dim SQL As String

        Try

            isInitializeOffMapReserves = False

            ' Each call inserts a new row, so this must run once per campaign map.
            SQL = "INSERT INTO OffMap_Supply_Reserves (Map,Allied_OffMap_Reserves,Axis_OffMap_Reserves) " & _
                       " VALUES (" & Chr(39) & strThisMap & Chr(39) & ", " & _
                                     CS_Initial_Allied_Fuel_Reserves & ", " & _
                                     CS_Initial_Axis_Fuel_Reserves & ");"
            ExecuteDBCommand(item, SQL, True)

            isInitializeOffMapReserves = True
            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.isInitializeOffMapReserves: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Function isInitializeAirbaseFuelReserves(ByVal item As Integer) As Boolean

        ' Function populates initial fuel levels for each airbase in the DCS:F campaign (fuel as % of capacity)

        Dim dblStartingLoadPercent, dblAlliedMultiplier, dblAxisMultiplier, dblNeutralMultiplier As Double
        Dim DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim SQL As String
        Dim intCapacity As Integer
        Dim strControl As String

        Try

            isInitializeAirbaseFuelReserves = False

            If User(item).DatabaseProvider = "mysql" Then
                ' Fuel capacity is read from the digits after the first "_" found from the fifth
                ' character of each fuel object name. Example: "AB_Fuel_12" yields 12, which
                ' counts as 12000, and all fuel objects of the layout are summed.
                SQL = "SELECT Airbases.Airbase_Name,Airbases.Control, SUM(RIGHT(Airbase_Layouts.Airbase_Object,LENGTH(Airbase_Layouts.Airbase_Object)-InStr(MID(Airbase_Layouts.Airbase_Object,5),'_')-4))*1000 AS Fuel_Capacity " &
                      "FROM Airbases, Airbase_Layouts " &
                      "WHERE Airbases.Map='" & strThisMap & "' AND Airbases.Airbase_Type=Airbase_Layouts.Airbase_Type AND " &
                      "Airbase_Layouts.Airbase_Object LIKE 'AB_Fuel%' " &
                      "GROUP BY Airbases.Airbase_Name;"
            Else
                ' The non-MySQL form sums capacity per airbase type in a subquery and joins it
                ' back to each airbase of this map.
                SQL = "SELECT Airbases.Airbase_Name, Airbases.Control, A.Fuel_Capacity FROM Airbases, [SELECT Airbase_Type, Sum(CLng(Right(Airbase_Object,Len(Airbase_Object)-InStr(Mid(Airbase_Object,5),'_')-4))*1000) AS Fuel_Capacity FROM (Airbase_Layouts) " &
                      "WHERE InStr(Airbase_Object, 'AB_Fuel')>0 " &
                      "GROUP BY Airbase_Type " &
                      "ORDER BY Airbase_Type]. AS A " &
                      "WHERE Airbases.Map='" & strThisMap & "' AND Airbases.Airbase_Type=A.Airbase_Type;"
            End If
            openDBRecordset(item, DBcmd, SQL)
            If CS_Track_Fuel_Consumption = 1 Then

                dblAlliedMultiplier = CS_Initial_Allied_Infrastructure_Fuel_Load / 1000
                dblAxisMultiplier = CS_Initial_Axis_Infrastructure_Fuel_Load / 1000
                dblNeutralMultiplier = CS_Initial_Neutral_Infrastructure_Fuel_Load / 1000

            Else

                dblAlliedMultiplier = 1
                dblAxisMultiplier = 1
                dblNeutralMultiplier = 1

            End If

            Do Until DBcmd.EOF

                strControl = DBcmd.Fields("Control").Value
                intCapacity = DBcmd.Fields("Fuel_Capacity").Value
                ' The control code is matched case-insensitively against R, G and N.
                Select Case UCase(DBcmd.Fields("Control").Value)
                    Case "R"
                        dblStartingLoadPercent = dblAlliedMultiplier
                    Case "G"
                        dblStartingLoadPercent = dblAxisMultiplier
                    Case "N"
                        dblStartingLoadPercent = dblNeutralMultiplier
                End Select

                ' Example: a load setting of 750 gives a fraction of 0.75, so a capacity of 12000
                ' starts at 9000. CInt rounds to the nearest integer.
                SQL = "UPDATE Airbases SET Fuel_Holding = " & CInt(dblStartingLoadPercent * DBcmd.Fields("Fuel_Capacity").Value) & _
                      " WHERE Map = '" & strThisMap & "' AND Airbase_Name = '" & strSQLquote(DBcmd.Fields("Airbase_Name").Value) & "';"
                ExecuteDBCommand(item, SQL, True)

                DBcmd.MoveNext()

            Loop

            DBcmd.Close()

            isInitializeAirbaseFuelReserves = True

            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.isInitializeAirbaseFuelReserves: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    ''' <summary>
    ''' Draws come from hashSupplyResource, so subLoadSupplyResources must have filled it before
    ''' this runs. strUnit is spliced into SQL as it stands.
    ''' </summary>
    Sub subResupplyUnit(ByVal item As Integer, ByVal strUnit As String, ByVal strUnitType As String, ByVal strUnitName As String, ByVal strClass As String, ByVal intMorale As Integer, ByVal intQuantity As Integer, ByVal strAlignment As String, ByVal strX As String, ByVal strY As String, ByVal intHolding As Integer, ByVal intCapacity As Integer, ByVal intFreight As Integer, Optional ByRef intFinalFuelGain As Integer = 0, Optional ByRef intFinalFuelFromFreight As Integer = 0, Optional ByVal isCommit As Boolean = True)

        ' Subroutine updates status of unit after calculation of fuel and sources of supply
        ' isCommit parameter allows centralized mission-close updating of ObjMissionData
        ' but supports subsequent (unstored) calls to the function for the calculation of supply process without updating the database
        ' Examples of unstored calls: probing and conditional supply from freight (BAI loadout)

        Dim dblFuelPercent, dblSuppliability As Double
        Dim dblSupplyPercent As Double
        Dim intFinalMorale, intFuelDemand, intFuelFromFreight As Integer
        Dim intFuelFromLocal, intFuelFromLocalResource As Integer
        Dim strDelimiter As String
        Dim SQL As String
        Dim SE_Ship_Damage As SE_Ship_Damage
        Dim strUnitSQL As String

        Try
            ' The value returned here sets the fill target. Example: quantity 3, fraction 0.8,
            ' capacity 100 and holding 50 give a demand of 3 × (80 − 50) = 90.
            dblFuelPercent = dblCUStrength(item, strUnit)

            ' Calculate supply needed based on unit strength
            intFuelFromLocal = Math.Max(0, intQuantity * ((dblFuelPercent * intCapacity) - intHolding))
            intFuelFromLocalResource = 0
            intFuelFromFreight = 0
            intFinalMorale = intMorale

            ' Submerged submarine without fuel surfaces
            If strClass = "SSU" And strSubmarineState(strUnitType) = "submerged" Then

                ' A submerged submarine never resupplies or changes morale here. It only changes
                ' to its surfaced type when fuel is tracked and its holding is zero, and it exits
                ' in every case.
                If CS_Track_Fuel_Consumption = 1 And intHolding = 0 Then

                    strUnitSQL = strSurfacedSub(strUnitType)
                    SQL = "UPDATE ObjMissionData SET Obj_Type='" & strUnitSQL & "' WHERE Mission_Name = '" & strLastMissionName & "' AND Obj_Group_Name = '" & strUnit & "';"
                    ExecuteDBCommand(item, SQL, True)

                End If

                Exit Sub
            End If

            ' Determine unit class including details for ships
            ' Dummy units bearing the transport units themselves are not used in the DCS:F Supply Process v3.35 and the supply requirement is loaded together with the freight unit.
            Select Case UCase(Left(strClass, 1))

                ' Aircraft units get no resupply or morale change in this routine.
                Case "P"
                    Exit Sub
                Case "S"

                    ' Surface ship
                    If hashShipStatus.ContainsKey(strUnit) Then
                        ' Damage above 1 is treated as 1. A ship missing from hashShipStatus
                        ' counts as undamaged and is filled to full capacity.
                        SE_Ship_Damage = hashShipStatus(strUnit)
                        dblSuppliability = Math.Min(1, SE_Ship_Damage.Total_Damage)
                    Else
                        dblSuppliability = 0
                    End If
                    dblSupplyPercent = 1 - dblSuppliability
                    ' Worked example for a capital ship: capacity 200000 and damage 0.25 give an
                    ' effective capacity of 150000 and a demand of 7500. A holding of 20000 is
                    ' 13.3%, which is under the trigger, so each ship draws min(130000, 7500) =
                    ' 7500. A holding of 40000 is 26.7%, so the ship draws nothing.
                    If intCapacity > SHIP_CAPITAL_THRESHOLD Then

                        ' Capital ship resupply logic
                        intFuelDemand = dblSupplyPercent * intCapacity * SHIP_REFUELING_RATE / 100
                        ' A damage total of 1 or more leaves zero effective capacity. The
                        ' percentage is then infinite or NaN, the trigger test below fails, and
                        ' the ship exits without resupply.
                        dblFuelPercent = 100 * intHolding / (dblSupplyPercent * intCapacity)
                        If dblFuelPercent < SHIP_SUPPLY_TRIGGER Then
                            intFuelFromLocal = intQuantity * Math.Min(Math.Max(0, CInt(dblSupplyPercent * intCapacity) - intHolding), intFuelDemand)
                        Else
                            intFuelFromLocal = 0
                        End If
                    Else

                        ' Non-capital ship supply logic
                        intFuelDemand = intCapacity
                        ' A non-capital ship is filled to its damage-reduced capacity in a single
                        ' call. Example: capacity 1000, damage 0.25 and holding 300 give a draw of
                        ' 450 per ship.
                        intFuelFromLocal = intQuantity * Math.Min(Math.Max(0, CInt(dblSupplyPercent * intCapacity) - intHolding), intFuelDemand)
                    End If

                    ' If the ship is already at full supply or does not need to replete then exit
                    If intFuelFromLocal = 0 Then Exit Sub
                    ' Ships try fuel dumps first, then freight, and each later call asks only for
                    ' the shortfall that remains.
                    intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_FUELDUMP, intFuelFromLocal, strClass, strAlignment, strX, strY)
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_FREIGHT, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
                ' Trains try railway stations, then fuel dumps, then supply drops. Earlier sources
                ' are drained before later ones are touched.
                Case "R"
                    intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_RAILWAYSTATION, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY) ' Rail unit, trains only
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_FUELDUMP, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_SUPPLYDROP, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
                ' All other classes try supply drops, then freight, then fuel dumps, then
                ' airbases, always asking only for the remaining shortfall.
                Case Else

                    ' Vehicles, Artillery, Engineers
                    intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_SUPPLYDROP, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_FREIGHT, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_FUELDUMP, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
                    If intFuelFromLocalResource < intFuelFromLocal Then
                        intFuelFromLocalResource = intFuelFromLocalResource + intGetSupplyFromLocalResource(item, SUPPLY_RESOURCE_AIRBASE, intFuelFromLocal - intFuelFromLocalResource, strClass, strAlignment, strX, strY)
                    End If
            End Select

            ' Backup catch for static supply consumers
            ' A unit which needs refuelling which has loaded supply and which does not meet a static resource
            ' will draw on its loaded supply. Refuelling up to the fuel required is still possible.
            ' The amount drawn from load for aircraft is specified in the loadout.
            ' For other units the draw from load is kept in intFuelFromFreight, which reduces Fuel_Freight.
            If intFuelFromLocalResource < intFuelFromLocal And intFreight > 0 And Not UCase(Left(strClass, 1)) = "P" Then intFuelFromFreight = Min(intQuantity * intFreight, intFuelFromLocal - intFuelFromLocalResource) : intFuelFromLocalResource = intFuelFromLocalResource + intFuelFromFreight

            ' Calculate morale adjustment based on fuel/supply received
            ' Morale reduces by 1 if the unit does not reach its minimum supply level from load or static resources
            If intFuelFromLocalResource > 0 And intMorale < MORALE_EXCELLENT Then
                ' Any supply received raises morale by 1. Morale falls by 1 only when nothing was
                ' received and the unit already held zero.
                intFinalMorale = intMorale + 1
            ElseIf intFuelFromLocalResource = 0 And intHolding = 0 And intMorale > MORALE_DESPERATE Then
                intFinalMorale = intMorale - 1
            End If

            ' Calculate morale change from supporting units
            If intFinalMorale < MORALE_EXCELLENT Then
                ' The support step runs only below excellent, so its database queries and random
                ' rolls are skipped for units already at the top. The propaganda step that follows
                ' always runs, and its result is zero or negative.
                intFinalMorale = intFinalMorale + intMoraleIncrementFromSupport(item, strX, strY, strAlignment, strUnitName)
            End If

            ' Calculate morale adjustment based on enemy military operations near the unit
            intFinalMorale = intFinalMorale + intMoraleIncrementFromPropaganda(item, strX, strY, strAlignment)

            ' Apply morale constraints to final value
            intFinalMorale = Math.Max(MORALE_DESPERATE, Math.Min(intFinalMorale, MORALE_EXCELLENT))

            ' Create SQL
            strDelimiter = ""
            ' Example of the final clamp: morale 3 plus 1 from supply gives 4, support is skipped,
            ' and a propaganda value of −2 leaves 2. The result always lies between 0 and 4.
            strUnitSQL = ""
            If intFuelFromLocalResource > 0 Then
                ' The stored Fuel is per member of the group. Example: a draw of 90 over quantity
                ' 3 adds 30 to a holding of 50, giving 80, capped at capacity.
                strUnitSQL = "Fuel = " & Math.Min(intCapacity, intHolding + CInt(intFuelFromLocalResource / intQuantity))
                strDelimiter = ","
            End If
            If intFuelFromFreight > 0 Then
                strUnitSQL = strUnitSQL & strDelimiter & "Fuel_Freight = " & intFreight - CInt(intFuelFromFreight / intQuantity)
                strDelimiter = ","
            End If
            If intFinalMorale <> intMorale Then strUnitSQL = strUnitSQL & strDelimiter & "Morale = " & intFinalMorale

            ' Uncommitted calls still debit the in-memory resources that were drawn above. Only
            ' the unit row is left unwritten.
            If isCommit = True Then

                ' Update unit database with morale and supplies drawn
                If Len(strUnitSQL) > 0 Then
                    SQL = "UPDATE ObjMissionData SET " & strUnitSQL & " WHERE Mission_Name = '" & strLastMissionName & "' AND Obj_Group_Name = '" & strUnit & "';"
                    ExecuteDBCommand(item, SQL, True)
                End If
            Else

                ' Supply process calculations is not committed to the database
                ' Run only the calculation of fuel supply from tracked forces and fuel freight load
                intFinalFuelGain = intFuelFromLocalResource
                intFinalFuelFromFreight = intFuelFromFreight
            End If


        Catch ex As Exception

            MessageBox("modSupply.subResupplyUnit: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

    ''' <summary>
    ''' The result is zero or negative. strX and strY are spliced into SQL, so they must be plain
    ''' numeric text.
    ''' </summary>
    Private Function intMoraleIncrementFromPropaganda(ByVal item As Integer, ByVal strX As String, ByVal strY As String, ByVal strAlignment As String) As Integer

        ' Function returns the net morale decrement from proximity of own units to enemy military operations
        ' See D-DAY: Campaign Planner.doc, page 40 for more details

        Dim intMoraleIncrement, intHolding As Integer
        Dim Units_DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim SQL As String

        Try
            intMoraleIncrement = 0

            ' Initialize random number generator
            Randomize()

            ' Use Supply_Drops table to locate all enemy military operations within 3 radii squared of the unit location
            SQL = "SELECT * FROM Supply_Drops WHERE " & _
                "Sequence = '" & DT2SN(dtLastMissionStart) & "' AND " & _
                "Nationality <> '" & strAlignment & "' AND " & _
                "Holding < 0 AND " & _
                "(Drop_X-" & strX & ")*(Drop_X-" & strX & ") + " & _
                "(Drop_Y-" & strY & ")*(Drop_Y-" & strY & ") < " & _
                CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

            ' The threshold is CS_Control_Radius squared times 10000, so the test radius is
            ' CS_Control_Radius × 100 map units. A setting of 30 gives 3000.
            openDBRecordset(item, Units_DBcmd, SQL)

            ' Each enemy operation in range subtracts 1. There is no floor here, because the
            ' caller clamps morale afterwards.
            While Units_DBcmd.EOF = False

                ' Unit-by-unit morale test for enemy operations within the control radius
                intHolding = Units_DBcmd.Fields("Holding").Value

                ' Adjust for different morale influences from air strike unit/operation of own side (enemy unit/operation)
                If intHolding < 0 Then
                    ' Default air superiority
                    intMoraleIncrement = intMoraleIncrement + (-1)
                Else
                    ' Default air inferiority
                    intMoraleIncrement = intMoraleIncrement + 0
                End If
                Units_DBcmd.MoveNext()

            End While
            Units_DBcmd.Close()

            intMoraleIncrementFromPropaganda = intMoraleIncrement

            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.intMoraleIncrementFromPropaganda: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Private Function intMoraleIncrementFromSupport(ByVal item As Integer, ByVal strX As String, ByVal strY As String, ByVal strAlignment As String, ByVal strUnitName As String) As Integer

        ' Function returns the net morale from proximity of supporting units or command and control (CnC) nodes
        ' See D-DAY: Campaign Planner.doc, page 40 for more details

        Dim intMoraleIncrement, intNationalityTotal, intCnCTotal As Integer
        Dim dblRandom As Double
        Dim Units_DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim Total_DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim Enemy_DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim SQL, strormation, strMsg As String

        Try
            intMoraleIncrement = 0

            ' Initialize random number generator
            Randomize()

            ' Tests for all active forces of player alignment within 3*(Command and Control factor) radii squared of the unit location
            ' Unit numbers must be > 0 and hold supply > 0 and moralestate > 0 to be counted
            SQL = "SELECT * FROM ObjMissionData, Object_Specifications " &
                  "WHERE ObjMissionData.Mission_Name = '" & strLastMissionName & "' AND " &
                  "ObjMissionData.Obj_Nationality = '" & strAlignment & "' AND " &
                  "ObjMissionData.Quantity > 0 AND " &
                  "ObjMissionData.Fuel > 0 AND " &
                  "ObjMissionData.Morale > 0 AND " &
                  "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " &
                  "Object_Specifications.Morale_Influence > 0 AND " &
                  "(Start_X_Axis-" & strX & ")*(Start_X_Axis-" & strX & ") + " &
                  "(Start_Y_Axis-" & strY & ")*(Start_Y_Axis-" & strY & ") < " &
                            CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

            ' Counted friendly units add their Morale_Influence to the running total.
            openDBRecordset(item, Units_DBcmd, SQL)

            While Units_DBcmd.EOF = False

                ' Unit-by-unit morale test for friendly forces within the control radius
                strormation = Units_DBcmd.Fields("Obj_Type").Value
                Select Case strormation
                    ' These civilian types subtract their influence with a 20% chance instead of
                    ' adding it.
                    Case "Bus_US", "GAZ_Bus", "RAF_Bus", "Bus_NAAFI", "US_Bus", "Germany_CivilTrain", "USSR_CivilTrain" ' 20% threat from civilian units under enemy air superiority
                        If Rnd() < 0.2 Then

                            ' Enemy air superiority morale loss
                            intMoraleIncrement = intMoraleIncrement + (-1 * Units_DBcmd.Fields("Morale_Influence").Value)
                        Else

                            ' Friendly air superiority morale gain
                            intMoraleIncrement = intMoraleIncrement + Units_DBcmd.Fields("Morale_Influence").Value
                        End If
                    Case Else

                        ' Friendly air superiority morale gain
                        intMoraleIncrement = intMoraleIncrement + Units_DBcmd.Fields("Morale_Influence").Value
                End Select
                Units_DBcmd.MoveNext()

            End While
            Units_DBcmd.Close()

            ' Adjusts according to friendly command and control nodes present at this hex
            SQL = "SELECT Count(*) AS NHQ FROM ObjMissionData, Object_Specifications " &
                  "WHERE ObjMissionData.Mission_Name = '" & strLastMissionName & "' AND " &
                  "ObjMissionData.Obj_Nationality = '" & strAlignment & "' AND " &
                  "ObjMissionData.Quantity > 0 AND " &
                  "ObjMissionData.Fuel > 0 AND " &
                  "ObjMissionData.Morale > 0 AND " &
                  "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " &
                  "Object_Specifications.Command_Control > 0 AND " &
                  "(Start_X_Axis-" & strX & ")*(Start_X_Axis-" & strX & ") + " &
                  "(Start_Y_Axis-" & strY & ")*(Start_Y_Axis-" & strY & ") < " &
                  "Object_Specifications.Command_Control*" &
                   CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

            ' The HQ test compares squared distance with Command_Control times the base threshold,
            ' so the radius grows with the square root. A Command_Control of 4 doubles it.
            openDBRecordset(item, Total_DBcmd, SQL)

            intCnCTotal = 0
            While Total_DBcmd.EOF = False
                intCnCTotal = Total_DBcmd.Fields("NHQ").Value
                Total_DBcmd.MoveNext()
            End While
            Total_DBcmd.Close()

            ' Adjusts according to friendly command and control influences if there are no CnC nodes available
            If intCnCTotal = 0 Then

                ' Add average influence due to detachments from higher HQ for all friendly airbases within the control radius of the unit location
                SQL = "SELECT Count(*) AS NHQ FROM Airbases " &
                      "WHERE Control = '" & strAlignment & "' AND " &
                      "((Takeoff_X+Landing_X)/2.0-" & strX & ")*((Takeoff_X+Landing_X)/2.0-" & strX & ") + " &
                      "((Takeoff_Y+Landing_Y)/2.0-" & strY & ")*((Takeoff_Y+Landing_Y)/2.0-" & strY & ") < " &
                        CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

                ' Friendly airbases and then resupply points are counted only while no HQ was
                ' found. These counts add no morale of their own; they only decide whether the
                ' isolation roll below is made.
                openDBRecordset(item, Total_DBcmd, SQL)

                While Total_DBcmd.EOF = False
                    intCnCTotal = intCnCTotal + Total_DBcmd.Fields("NHQ").Value
                    Total_DBcmd.MoveNext()
                End While
                Total_DBcmd.Close()

            End If

            ' Add average influence due to detachments from higher HQ for all friendly control/resupply points within the control radius of the unit location
            If intCnCTotal = 0 Then

                SQL = "SELECT Count(*) AS NHQ FROM Resupply_Points " &
                      "WHERE Supply_Control = '" & strAlignment & "' AND " &
                      "(Point_X-" & strX & ")*(Point_X-" & strX & ") + " &
                      "(Point_Y-" & strY & ")*(Point_Y-" & strY & ") < " &
                        CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

                openDBRecordset(item, Total_DBcmd, SQL)

                While Total_DBcmd.EOF = False
                    intCnCTotal = intCnCTotal + Total_DBcmd.Fields("NHQ").Value
                    Total_DBcmd.MoveNext()
                End While
                Total_DBcmd.Close()

            End If

            ' The isolation roll is reached only when no HQ, friendly airbase or resupply point
            ' lies in range.
            If intCnCTotal = 0 Then

                ' If there is no active friendly HQ then check for enemy units in the vicinity
                ' Morale reduces by 1 per mission with 10% probability if there is at least one enemy force (unit and nonzero fuel and morale) within 3*(Command and Control factor) radii squared
                SQL = "SELECT Count(*) AS NEnemy FROM ObjMissionData " &
                      "WHERE ObjMissionData.Mission_Name = '" & strLastMissionName & "' AND " &
                      "ObjMissionData.Obj_Nationality <> '" & strAlignment & "' AND " &
                      "ObjMissionData.Quantity > 0 AND " &
                      "ObjMissionData.Fuel > 0 AND " &
                      "ObjMissionData.Morale > 0 AND " &
                      "(Start_X_Axis-" & strX & ")*(Start_X_Axis-" & strX & ") + " &
                      "(Start_Y_Axis-" & strY & ")*(Start_Y_Axis-" & strY & ") < " &
                        CS_Control_Radius * CS_Control_Radius * 10000.0 & ";"

                openDBRecordset(item, Enemy_DBcmd, SQL)

                ' Number of enemy units counted
                intNationalityTotal = 0
                While Enemy_DBcmd.EOF = False
                    intNationalityTotal = Enemy_DBcmd.Fields("NEnemy").Value
                    Enemy_DBcmd.MoveNext()
                End While
                Enemy_DBcmd.Close()

                ' If any enemy units are present, roll for morale loss
                dblRandom = Rnd()
                ' The roll is made only when at least one enemy unit is in range, and it succeeds
                ' 10% of the time.
                If intNationalityTotal > 0 And dblRandom < 0.1 Then

                    ' Default enemy encounter morale loss
                    intMoraleIncrement = intMoraleIncrement - 1

                    ' Generate mission log message for morale lost due to isolation
                    If intMoraleIncrement < 0 Then
                        ' The notice is logged only when the net total is negative after the loss.
                        ' Example: friendly influence 2 minus 1 gives 1, so nothing is logged.
                        strMsg = modUtilities.strAlignment(strAlignment) & " unit " & strUnitName & " at location (" & strX & ", " & strY & ") is isolated from HQ contact and has lost morale."
                        subCampaignNotice(item, strThisMissionMap, DT2SN(dtLastMissionStart), strAlignment, strMsg)
                    End If
                End If

            End If

            ' Whatever the sum of influences, the result is limited to −1, 0 or +1.
            intMoraleIncrementFromSupport = Math.Max(Math.Min(intMoraleIncrement, 1), -1)

            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.intMoraleIncrementFromSupport: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Public Function intGetSupplyFromLocalResource(ByVal item As Integer, ByVal strResourceType As String, ByVal intFuelDemand As Integer, ByVal strClass As String, ByVal strAlignment As String, ByVal strX As String, ByVal strY As String) As Integer

        Dim intSupplyAvailable As Integer
        Dim dblDistance, dblLocality As Double
        Dim bolFound As Boolean

        Dim DBcmd As ADODB.Recordset = New ADODB.Recordset
        Dim SQL, strGosubResource, strType As String
        Dim enumSR As IDictionaryEnumerator

        Dim SR As SE_SupplyResource

        Try

            ' Set SR search range
            If Left(strClass, 1) = "S" Then
                ' Ships search up to 10000 from their position. All other units search within
                ' dblControlPointRadius.
                dblLocality = 10000 ' Naval supply is unconstrained by distance (limited by sea zone)
            Else
                dblLocality = dblControlPointRadius
            End If

            ' Search for a supply resource with unit nationality
            strGosubResource = SUPPLY_RESOURCE_NULL
            intSupplyAvailable = 0
            ' SR is overwritten on every pass, so after the loop it must be reloaded from the
            ' chosen key before drawing.
            enumSR = hashSupplyResource.GetEnumerator()
            While enumSR.MoveNext()

                SR = hashSupplyResource(enumSR.Key)
                If InStr(SR.Type, "_") > 0 Then
                    strType = Left(SR.Type, InStr(SR.Type, "_") - 1)
                Else
                    strType = SR.Type
                End If

                dblDistance = dblGetDistance(strX, strY, SR.dblX, SR.dblY)
                ' A resource qualifies if it belongs to the unit's side or to "N", or is any
                ' supply drop regardless of side. It must also match the requested type (the text
                ' before any "_"), lie inside the current search distance and hold more than zero.
                If (UCase(SR.Nation) = UCase(strAlignment) Or UCase(SR.Nation) = "N" Or SR.Type = SUPPLY_RESOURCE_SUPPLYDROP) And strType = strResourceType And dblDistance < dblLocality And SR.intHolding > 0 Then

                    ' For naval supply nations: if the class is S then the resource must be either Fuel Dump _S or Fuel Freight _S (built in routine)
                    If ((Left(strClass, 1) = "S" And Right(SR.Type, 2) = "_S") Or SR.Type = SUPPLY_RESOURCE_FUELDUMP) Or Not Left(strClass, 1) = "S" Then

                        ' Search through supply sources for the closest in range
                        dblLocality = dblDistance
                        ' The search distance shrinks to each match, so the nearest qualifying
                        ' resource wins. Ships accept only plain fuel dumps or entries whose type
                        ' ends in "_S". Among equal distances, the first one enumerated is kept,
                        ' and Hashtable order is unspecified.
                        strGosubResource = enumSR.Key

                    End If

                End If

            End While

            ' Check for off map support and search for suitable nodes or fill from reserve depending on the forward supply setting
            ' Only applies if a resource is not found as reserves are never depleted
            If strGosubResource = SUPPLY_RESOURCE_NULL And intOffMapReserves(strAlignment) > 0 Then

                ' Select SQL depending on strategic/forward supply setting
                If CS_Forward_Supply = 1 Then
                    ' Off-map reserves are reached only when no on-map resource was found and the
                    ' side's reserve is positive. The unit must also be within the unshrunk search
                    ' distance of one of its side's resupply points. Alignments other than R or G
                    ' find a point but still get no resource.
                    SQL = "SELECT * FROM Resupply_Points WHERE Map = '" & strThisMap & "' AND Supply_Control = '" & strAlignment & "';"
                Else
                    SQL = "SELECT * FROM Resupply_Points WHERE Map = '" & strThisMap & "' AND Supply_Control = '" & strAlignment & "' AND Default_Supply_Control <> 'x';"
                End If

                openDBRecordset(item, DBcmd, SQL)
                bolFound = False
                While Not DBcmd.EOF And Not bolFound

                    ' Find a match within dblLocality
                    dblDistance = dblGetDistance(strX, strY, DBcmd.Fields("Point_X").Value, DBcmd.Fields("Point_Y").Value)
                    If dblDistance < dblLocality Then

                        bolFound = True
                        Select Case UCase(strAlignment)
                            Case "R"
                                strGosubResource = SUPPLY_RESOURCE_OFFMAP_Allied
                            Case "G"
                                strGosubResource = SUPPLY_RESOURCE_OFFMAP_Axis
                        End Select

                    End If
                    DBcmd.MoveNext()

                End While
                DBcmd.Close()

            End If
            If strGosubResource <> SUPPLY_RESOURCE_NULL Then

                ' Draws supply from resource which has volume available
                SR = hashSupplyResource(strGosubResource)
                ' The draw is partial when the holding is short. The holding never goes below
                ' zero.
                intSupplyAvailable = Min(SR.intHolding, intFuelDemand)
                SR.intHolding = SR.intHolding - intSupplyAvailable
                SR.intHolding = Math.Max(SR.intHolding, 0)

                ' Sets recon status of forward supply drops if they locate in or near enemy positions on previous missions
                ' Recon status is only changed if the dump acts as a friction sink (not if it holds shared supplies)
                If SR.Type = SUPPLY_RESOURCE_SUPPLYDROP And Not UCase(SR.Nation) = UCase(strAlignment) Then SR.Recon = 100
                ' SE_SupplyResource is a Structure, so SR is a copy of the hash entry. Only this
                ' write-back records the draw and any recon mark. A draw from another side's
                ' supply drop sets Recon to 100, and subStoreSupplyResources later saves that
                ' value.
                hashSupplyResource(strGosubResource) = SR

            End If
            intGetSupplyFromLocalResource = intSupplyAvailable

            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.intGetSupplyFromLocalResource: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Sub subLoadSupplyResources(ByVal item As Integer)

        Dim SQL, strResource As String
        Dim DBcmd As ADODB.Recordset = New ADODB.Recordset

        Dim SR As SE_SupplyResource

        Try
            ' The hash is rebuilt from the database on every load. Debits not yet saved by
            ' subStoreSupplyResources are discarded.
            hashSupplyResource.Clear()

            If User(item).DatabaseProvider = "mysql" Then
                ' MYSQL only: Len() function does not count trailing spaces. The workaround is to add a non-zero value in
                ' the database:
                '   UPDATE Industrial_Installations SET Holding = Holding + 1 WHERE Installation_Type = 'Fuel' AND Map = 'xx' AND Location in <tracked dump list>;
                ' This addition is counteracted during the supply sortout for committed supply levels.
                SQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strThisMissionMap & "' AND Installation_Type = 'Fuel' AND Status = 'Operational' AND Holding > 0;"
            Else
                SQL = "SELECT * FROM Industrial_Installations WHERE Map = '" & strThisMissionMap & "' AND Installation_Type = 'Fuel' AND Status = 'Operational' AND LEN(Holding) > 0;"
            End If
            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                SR.Name = DBcmd.Fields("Location").Value
                SR.Type = SUPPLY_RESOURCE_FUELDUMP
                SR.Nation = DBcmd.Fields("Controlled").Value
                SR.dblX = DBcmd.Fields("IA_X").Value
                SR.dblY = DBcmd.Fields("IA_Y").Value
                SR.intInitialHolding = DBcmd.Fields("Holding").Value
                SR.intHolding = SR.intInitialHolding
                ' Keys are shared across all resource kinds, and the first entry loaded under a
                ' name wins. A dump, airbase, freight unit or carrier loaded later under the same
                ' name is skipped.
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load all airbases serving as supply sources into the hash
            SQL = "SELECT * FROM Airbases WHERE Map = '" & strThisMissionMap & "' AND Fuel_Holding > 0;"
            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                SR.Name = DBcmd.Fields("Airbase_Name").Value
                SR.Type = SUPPLY_RESOURCE_AIRBASE
                SR.Nation = DBcmd.Fields("Control").Value
                ' An airbase's supply position is the midpoint of its landing and takeoff points.
                SR.dblX = (DBcmd.Fields("Landing_X").Value + DBcmd.Fields("Takeoff_X").Value) / 2
                SR.dblY = (DBcmd.Fields("Landing_Y").Value + DBcmd.Fields("Takeoff_Y").Value) / 2
                SR.intInitialHolding = DBcmd.Fields("Fuel_Holding").Value
                SR.intHolding = SR.intInitialHolding
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load all railway stations serving as supply sources into the hash
            SQL = "SELECT * FROM Railway_Stations WHERE Map = '" & strThisMissionMap & "' AND Supply_Holding > 0;"
            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                ' Simulate rail supply for infantry
                SR.Name = DBcmd.Fields("Station_Name").Value
                SR.Type = SUPPLY_RESOURCE_RAILWAYSTATION
                SR.Nation = DBcmd.Fields("Control").Value
                SR.dblX = DBcmd.Fields("Target_X").Value
                SR.dblY = DBcmd.Fields("Target_Y").Value
                SR.intInitialHolding = DBcmd.Fields("Supply_Holding").Value
                SR.intHolding = SR.intInitialHolding
                ' Stations are keyed by name plus side, so same-named stations of different sides
                ' can coexist.
                strResource = SR.Name & "_" & SR.Nation
                If Not hashSupplyResource.ContainsKey(strResource) Then hashSupplyResource(strResource) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load all freight transports into the hash
            SQL = "SELECT * FROM ObjMissionData, Object_Specifications " & _
                  "WHERE Mission_Name = '" & strLastMissionName & "' AND " & _
                      "Quantity > 0 AND " & _
                      "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                      "Fuel_Freight > 0;"
            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                ' Simulate forward supply for all units
                SR.Name = DBcmd.Fields("Obj_Group_Name").Value
                ' The type carries the carrier's class letter, so ships can tell seaborne freight
                ' by its "_S" ending.
                SR.Type = SUPPLY_RESOURCE_FREIGHT & "_" & Left(DBcmd.Fields("Object_Class").Value, 1)
                SR.Nation = DBcmd.Fields("Obj_Nationality").Value
                SR.dblX = DBcmd.Fields("Start_X_Axis").Value
                SR.dblY = DBcmd.Fields("Start_Y_Axis").Value
                SR.intInitialHolding = DBcmd.Fields("Fuel_Freight").Value
                SR.intHolding = SR.intInitialHolding
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load all fuel carriers (with units on board) into the hash
            SQL = "SELECT * FROM ObjMissionData, Object_Specifications " & _
                  "WHERE ObjMissionData.Mission_Name = '" & strLastMissionName & "' AND " & _
                      "ObjMissionData.Quantity > 0 AND " & _
                      "ObjMissionData.Obj_Type = Object_Specifications.Object_Type AND " & _
                      "Object_Specifications.Object_Class LIKE 'SAC%';"

            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                ' Simulate forward supply for carrier groups
                SR.Name = DBcmd.Fields("Obj_Group_Name").Value
                SR.Type = SUPPLY_RESOURCE_CARRIER
                SR.Nation = DBcmd.Fields("Obj_Nationality").Value
                SR.dblX = DBcmd.Fields("Start_X_Axis").Value
                SR.dblY = DBcmd.Fields("Start_Y_Axis").Value
                ' A carrier's own Fuel holding is what it offers as supply.
                SR.intInitialHolding = DBcmd.Fields("Fuel").Value
                SR.intHolding = SR.intInitialHolding
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load all supply drops into the hash
            SQL = "SELECT * FROM Supply_Drops WHERE Map = '" & strThisMissionMap & "' AND Holding > 0;"
            openDBRecordset(item, DBcmd, SQL)
            While DBcmd.EOF = False

                ' Simulate forward supply for all units
                SR.Name = CStr(DBcmd.Fields("Supply_Name").Value)
                SR.Type = SUPPLY_RESOURCE_SUPPLYDROP
                SR.Nation = DBcmd.Fields("Nationality").Value
                SR.dblX = DBcmd.Fields("Drop_X").Value
                SR.dblY = DBcmd.Fields("Drop_Y").Value
                SR.intInitialHolding = DBcmd.Fields("Holding").Value
                SR.intHolding = SR.intInitialHolding
                SR.Recon = CInt(DBcmd.Fields("Recon").Value)
                ' Supply drops are keyed by name plus side. The Recon value read here is written
                ' back only when the drop loses holding.
                strResource = SR.Name & "_" & SR.Nation
                If Not hashSupplyResource.ContainsKey(strResource) Then hashSupplyResource(strResource) = SR
                DBcmd.MoveNext()

            End While
            DBcmd.Close()

            ' Load off map supplies into the hash

            ' Allied off map supplies:
            SQL = "SELECT * FROM OffMap_Supply_Reserves WHERE Map = '" & strThisMissionMap & "';"
            openDBRecordset(item, DBcmd, SQL)
            ' A single reserve row per map is expected, and both sides' reserves are read from it.
            If DBcmd.EOF = False Then

                SR.Name = SUPPLY_RESOURCE_OFFMAP_Allied
                SR.Type = SUPPLY_RESOURCE_OFFMAP
                SR.Nation = "r"
                SR.dblX = 0
                SR.dblY = 0
                SR.intInitialHolding = DBcmd.Fields("Allied_OffMap_Reserves").Value
                SR.intHolding = SR.intInitialHolding
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR

                ' Axis off map supplies:
                SR.Name = SUPPLY_RESOURCE_OFFMAP_Axis
                SR.Type = SUPPLY_RESOURCE_OFFMAP
                SR.Nation = "g"
                SR.dblX = 0
                SR.dblY = 0
                SR.intInitialHolding = DBcmd.Fields("Axis_OffMap_Reserves").Value
                SR.intHolding = SR.intInitialHolding
                If Not hashSupplyResource.ContainsKey(SR.Name) Then hashSupplyResource(SR.Name) = SR

            Else

                ' Without this row no reserve entries exist, so off-map supply cannot be drawn.
                MessageBox("modSupply.subLoadSupplyResources: No Off Map supply reserves found!", vbCritical)

            End If
            DBcmd.Close()

        Catch ex As Exception

            MessageBox("modSupply.subLoadSupplyResources: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

    Public Sub subStoreSupplyResources(ByVal item As Integer)

        Dim SQL As String
        Dim intFuelWithdrawn As Integer
        Dim enumSR As IDictionaryEnumerator
        Dim SR As SE_SupplyResource

        Try
            enumSR = hashSupplyResource.GetEnumerator()
            While enumSR.MoveNext()

                SR = hashSupplyResource(enumSR.Key)
                ' Only resources whose holding fell are written. Each statement subtracts the
                ' withdrawal from the stored value rather than overwriting it. intInitialHolding
                ' is never reset, so a second call after the same load subtracts the same amounts
                ' again.
                If SR.intHolding < SR.intInitialHolding Then

                    intFuelWithdrawn = SR.intInitialHolding - SR.intHolding
                    Select Case SR.Type

                        Case SUPPLY_RESOURCE_AIRBASE
                            SQL = "UPDATE Airbases SET Fuel_Holding = Fuel_Holding-" & intFuelWithdrawn & " WHERE Airbase_Name = '" & strSQLquote(SR.Name) & "' AND Map = '" & strThisMissionMap & "';"

                        Case SUPPLY_RESOURCE_FUELDUMP
                            SQL = "UPDATE Industrial_Installations SET Holding = Holding-" & intFuelWithdrawn & " WHERE Location = '" & strSQLquote(SR.Name) & "' AND Installation_Type = 'Fuel';"

                        Case SUPPLY_RESOURCE_RAILWAYSTATION
                            SQL = "UPDATE Railway_Stations SET Supply_Holding = Supply_Holding-" & intFuelWithdrawn & " WHERE Station_Name = '" & strSQLquote(SR.Name) & "' AND Control = '" & SR.Nation & "' AND Map = '" & strThisMissionMap & "';"

                        Case SUPPLY_RESOURCE_SUPPLYDROP
                            SQL = "UPDATE Supply_Drops SET Holding = Holding-" & intFuelWithdrawn & ", Recon = " & SR.Recon & " WHERE Map = '" & strThisMissionMap & "' AND Supply_Name = '" & strSQLquote(SR.Name) & "' AND Nationality = '" & SR.Nation & "';"

                        Case SUPPLY_RESOURCE_CARRIER
                            SQL = "UPDATE ObjMissionData SET Fuel = Fuel-" & intFuelWithdrawn & " WHERE Obj_Group_Name = '" & strSQLquote(SR.Name) & "' AND Mission_Name = '" & strLastMissionName & "';"

                        Case SUPPLY_RESOURCE_OFFMAP
                            Select Case UCase(SR.Nation)
                                Case "R"
                                    SQL = "UPDATE OffMap_Supply_Reserves SET Allied_OffMap_Reserves = Allied_OffMap_Reserves-" & intFuelWithdrawn & " WHERE Map = '" & strThisMissionMap & "';"
                                Case "G"
                                    SQL = "UPDATE OffMap_Supply_Reserves SET Axis_OffMap_Reserves = Axis_OffMap_Reserves-" & intFuelWithdrawn & " WHERE Map = '" & strThisMissionMap & "';"
                            End Select

                        ' Freight entries are stored with the type "Freight_" plus a class letter,
                        ' so they never equal SUPPLY_RESOURCE_FREIGHT and are written by this
                        ' branch.
                        Case Else

                            ' Assume to be a Freight unit on a transport
                            SQL = "UPDATE ObjMissionData SET Fuel_Freight = Fuel_Freight-" & intFuelWithdrawn & " WHERE Obj_Group_Name = '" & strSQLquote(SR.Name) & "' AND Mission_Name = '" & strLastMissionName & "';"

                    End Select
                    ExecuteDBCommand(item, SQL, True)

                End If
            End While

        Catch ex As Exception

            MessageBox("modSupply.subStoreSupplyResources: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

    Public Function isDecrementAirbaseReserves(ByVal item As Integer, ByVal strNation As String, ByVal intActivePlanes As Integer, ByVal intInternalFuelLoad As Integer, ByVal strLoadout As String, ByVal dblX As Double, ByVal dblY As Double, ByVal strTransporter As String) As Boolean

        ' Function subtracts aircraft fuel load from source airbase and returns success/failure to picking unit
        ' Implements the Axis or Allied fuel pool in the absence of a base airfield in accordance with the force's access to off map supply
        ' Migrates carrier aircraft through an airfield at a capital ship search location - use only in the TacAir Sortie table

        Dim SR As SE_SupplyResource

        Dim intBaseLoad, intInternalLoad, intTotalAircraftLoad As Integer
        Dim strOffAirbaseType As String
        Dim intValidBase As Integer

        Try

            isDecrementAirbaseReserves = False

            ' Example: 4 aircraft with a loadout fuel of 300 and internal fuel of 500 need 1200 +
            ' 2000 = 3200.
            intBaseLoad = intActivePlanes * intLoadoutFuel(strLoadout)
            intInternalLoad = intActivePlanes * intInternalFuelLoad
            intTotalAircraftLoad = intInternalLoad + intBaseLoad

            ' --- PHASE 1: TRANSPORT + AIRCRAFT SUPPLIED SIMULTANEOUSLY ---
            ' (aircraft always leave with a full fuel load)
            If Not strTransporter = "Independent" Then

                ' Source aircraft from the supply level of the transport
                If hashSupplyResource.ContainsKey(strTransporter) Then

                    ' A named transporter is the only source tried. A missing key or a short
                    ' holding returns False, with no fallback to airbases or reserves.
                    SR = hashSupplyResource(strTransporter)
                    ' Draws are all-or-nothing, so a partial holding is never taken.
                    If SR.intHolding >= intTotalAircraftLoad Then
                        ' Take fuel from the transporter - lower long range supply availability
                        SR.intHolding = Max(0, SR.intHolding - intTotalAircraftLoad)
                        hashSupplyResource(strTransporter) = SR
                        isDecrementAirbaseReserves = True
                    End If

                End If

                Exit Function

            End If

            ' --- PHASE 2: AIRCRAFT-ONLY SUPPLY ---

            ' If transporter is unspecified, get the availability status of the nearest airbase from search results
            strOffAirbaseType = strAirbaseName(item, strThisMissionMap, dblX, dblY, intValidBase)
            ' When no usable base is found, the side's off-map reserve is used instead. Nations
            ' other than R or G return False.
            If intValidBase < 0 Or strOffAirbaseType = NOMATCHINGBASE Then

                ' If we were unable to manage any base including the required supplies, then source fuel from off map reserves
                ' Optimistically assume that the our men *can* man the off map supply arrangements

                Select Case UCase(strNation)

                    Case "R"
                        ' Allied off map support selection (may not support transporter loading)
                        If hashSupplyResource.ContainsKey(SUPPLY_RESOURCE_OFFMAP_Allied) Then

                            SR = hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Allied)
                            If SR.intHolding >= intTotalAircraftLoad Then

                                ' Take fuel from the reserve
                                SR.intHolding = Max(0, SR.intHolding - intTotalAircraftLoad)
                                hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Allied) = SR
                                isDecrementAirbaseReserves = True

                            End If

                        End If
                        Exit Function

                    Case "G"
                        ' Axis off map support selection
                        If hashSupplyResource.ContainsKey(SUPPLY_RESOURCE_OFFMAP_Axis) Then

                            SR = hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Axis)
                            If SR.intHolding >= intTotalAircraftLoad Then
                                ' Take fuel from the reserve
                                SR.intHolding = Max(0, SR.intHolding - intTotalAircraftLoad)
                                hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Axis) = SR
                                isDecrementAirbaseReserves = True
                            End If

                        End If
                        Exit Function

                End Select

            Else

                ' Select fuel from the nearest base including the required fuel store
                If hashSupplyResource.ContainsKey(strOffAirbaseType) Then

                    ' The base name must match the key it was loaded under, and only airbases with
                    ' fuel above zero were loaded.
                    SR = hashSupplyResource(strOffAirbaseType)
                    If SR.intHolding >= intTotalAircraftLoad Then
                        ' Take fuel from the base
                        SR.intHolding = Max(0, SR.intHolding - intTotalAircraftLoad)
                        hashSupplyResource(strOffAirbaseType) = SR
                        isDecrementAirbaseReserves = True
                    End If

                End If

            End If

            Exit Function

        Catch ex As Exception

            MessageBox("modSupply.subDecrementAirbaseReserves: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Function

    Public Function intOffMapReserves(ByVal strAlignment As String) As Integer

        ' Function returns the level of off map reserves for the desired alignment
        ' Use to read off map supply levels for analysis

        Dim intSupply As Integer
        Dim SR As SE_SupplyResource

        ' Alignments other than R or G return zero.
        Select Case UCase(strAlignment)

            Case "R"
                SR = hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Allied)
                Return SR.intHolding

            Case "G"
                SR = hashSupplyResource(SUPPLY_RESOURCE_OFFMAP_Axis)
                Return SR.intHolding

        End Select

        Return intSupply

    End Function

    Public Sub GenerateSupplyDumps(ByVal item As Integer)

        ' Function creates supply dump statics in the .mis file
        ' Fuel Dumps are identified by nearest static spot to drop
        ' Function requires all fuel dumps be placed when the search occurs
        ' Transport units/Carrier nodes are not represented in this way as they will be generated in the primary generate -oob routine

        Dim dblRandom As Double
        Dim strBuildingType, strSQL, strID As String
        Dim enumSR As IDictionaryEnumerator
        Dim SR As SE_SupplyResource
        Dim strWinter As String

        Try

            If isWinterScenery Then strWinter = "W" Else strWinter = ""

            ' Initialize random number generator
            Randomize()

            enumSR = hashSupplyResource.GetEnumerator()
            While enumSR.MoveNext()

                ' This reads the current in-memory holding, so draws made earlier in the run
                ' decide whether a dump appears and what is placed.
                SR = hashSupplyResource(enumSR.Key)

                ' Place a building and SupplyDump static spot if the supply drop has any fuel level
                If SR.Type = SUPPLY_RESOURCE_SUPPLYDROP And SR.intHolding > 0 Then

                    ' Random roll for the barrel block type
                    dblRandom = Rnd()
                    ' The building depends on the holding. With a supply unit weight of 1000, a
                    ' holding of 3500 places the large tank, 2500 the "W" tank, 1500 the small
                    ' tank and 800 barrels. Only the small tank and the barrels take the winter
                    ' suffix.
                    strBuildingType = intBuilding & "_bld"

                    ' Place fuel tank types according to holding volume
                    If SR.intHolding > 3 * CS_Supply_Unit_Weight Then

                        ' Place a large tank
                        strBuildingType = strBuildingType & " House$AirdromeFuelTank"

                    ElseIf SR.intHolding > 2 * CS_Supply_Unit_Weight Then

                        ' Place a large tank
                        strBuildingType = strBuildingType & " House$AirdromeFuelTankW"

                    ElseIf SR.intHolding > CS_Supply_Unit_Weight Then

                        ' Place a small tank
                        strBuildingType = strBuildingType & " House$AirdromeTank1" & strWinter

                    Else

                        ' Place barrels
                        If dblRandom < 0.5 Then
                            strBuildingType = strBuildingType & " House$AirdromeBarrelBlock1" & strWinter
                        Else
                            strBuildingType = strBuildingType & " House$AirdromeBarrelBlock2" & strWinter
                        End If
                    End If

                    ' Add the fuel dump to the Buildings section of the mission file
                    strMissionBuildings = strMissionBuildings & "  " & strBuildingType & " 1" & " " & strPad(SR.dblX) & " " & strPad(SR.dblY) & " 360.00" & vbCrLf

                    ' Create the in game reference to the fuel dump building
                    strSQL = "INSERT INTO Unit_Name_Mapping " & _
                                "(Unit_Name,InGame_Name,Nationality,Theatre,Mission) " & _
                                "VALUES ('SCENERY_SupplyDump', '" & intBuilding & "_bld', '" & SR.Nation & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                    ' Both counters are shared with the rest of mission generation and are
                    ' advanced per dump, so in-game names stay unique.
                    ExecuteDBCommand(item, strSQL, True)
                    ' Increment the building counter
                    intBuilding = intBuilding + 1

                    ' Place a supply dump static spot
                    strID = CStr(intStatic) & "_Static"
                    strMissionStationary = strMissionStationary & "  " & strID & " " & DT_Supply_Drop_Target & " " & intNationality(SR.Nation) & " " & strPad(SR.dblX) & " " & strPad(SR.dblY) & " 360.00" & " 0.0" & vbCrLf
                    ' The "INF_SupplyDump" prefix is what subGenerateDestroyedSupplyDumps selects
                    ' on in ActionData.
                    strSQL = "INSERT INTO Unit_Name_Mapping " & _
                                "(Unit_Name,InGame_Name,Nationality,Theatre,Mission) " & _
                                "VALUES ('INF_SupplyDump_" & SR.Nation & SR.Name & "', '" & strID & "', '" & SR.Nation & "', '" & User(item).TxtTheatre & "', '" & strThisMissionName & ".mis')"
                    ExecuteDBCommand(item, strSQL, True)
                    ' Increment the static spot counter
                    intStatic = intStatic + 1

                End If

            End While

            Exit Sub

        Catch ex As Exception

            MessageBox("modSupply.GenerateSupplyDumps: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub

    Public Sub subGenerateDestroyedSupplyDumps(ByVal item As Integer)

        ' Function places model of destroyed buildings and infrastructure objects
        ' A supply dump is destroyed where it received a strike comprised of bombs with a probability distribution given by a weapon base factor (or WBF%) at a hex with a coefficient of sustained defence (CSD%)
        ' See D-Day: Campaign Planner.doc, page 41 for more details

        Dim rsCmd As New ADODB.Recordset
        Dim strSQL, x, y As String

        Try

            ' Only place ruins if generation of burning infrastructure wreckage is enabled in the advanced options menu
            If CS_Burning_Wreckage_Infrastructure = 1 Then

                ' Smoke and ruins are placed at every recorded position for supply-dump objects
                ' from the last mission.
                strSQL = "SELECT * FROM ActionData WHERE Obj1 LIKE 'INF_SupplyDump%' AND Mission='" & strLastMissionName & "';"
                openDBRecordset(item, rsCmd, strSQL)
                While rsCmd.EOF = False
                    ' Place a supply dump
                    x = strPad(CDbl(rsCmd.Fields("X_Axis").Value))
                    y = strPad(CDbl(rsCmd.Fields("Y_Axis").Value))
                    ' Note default in-game F2 stationary index is 4_Static: "NORMAL_FIRE"
                    subPlaceInfObject(item, "SUPPLYDUMPSMOKE", "SUPPLYDUMP", x, y, "360.00", 0, 0, 0)
                    ' Code for ruins
                    subPlaceDestroyedDummy(item, "SD", x, y, "360.00", 0)
                    rsCmd.MoveNext()
                End While
                rsCmd.Close()

            End If

        Catch ex As Exception

            MessageBox("basMissionBuilder.subGenerateDestroyedSupplyDumps: " & Err.Number & " " & Err.Description, vbCritical)

        End Try

    End Sub


End Module
