' Reads the mission file's wing sections in two passes and builds or updates flight entries in the
' shared hashUnit, hashDriveable and hashTransporter tables. The first pass walks the list of wing
' names. It sorts human slots, which carry a flight number of 30 or more, into reserved flights,
' replacements for active units or driveable mappings, using database lookups. The second pass
' walks each wing's detail block and waypoint block to fill in quantity, skills, skin, type, fuel,
' position and transport group. Whether the campaign is already initialized decides whether values
' come from the database and existing entries, or are generated fresh by subSetSkill, subSetRecon
' and subSetMorale. Line reading expects the keys of each block in a fixed order.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Parses the wings for one user. strLine carries the current line back to the caller. isValid
    ''' turns False when the mission is rejected: for a reserved human flight or an unknown aircraft
    ''' type in a new campaign, after the database is flushed, and for any exception.
    ''' </summary>
    Private Sub subProcessWings(ByVal item As Integer, ByRef strLine As String, ByRef isValid As Boolean)
        ' rs serves Object_Specifications lookups, rs2 landing-target lookups, rs3 replacement
        ' checks and rs4 driveable checks. Each is closed right after use so it can be reopened
        ' for the next wing.
        Dim rs, rs2, rs3, rs4 As Recordset
        rs = New Recordset
        rs2 = New Recordset
        rs3 = New Recordset
        rs4 = New Recordset
        Try
            Dim strTempArray() As String
            Dim intI As Integer
            Dim strQuery As String
            Dim strUnitNameMapping As String
            Dim booIsDriveable As Boolean
            Dim booParent As Boolean
            Dim booFirstFrom As Boolean
            Dim strObjectType As String
            Dim strDriveableCountry As String
            Dim strOriginalDriveableName As String
            Dim tmpSETransporter As New SE_Transporter
            Dim tmpSEUnit As New SE_Unit
            Dim tmpSEUnit2 As New SE_Unit
            Dim dblFromX, dblFromY As Double
            isValid = True
            ' The file is opened anew so scanning starts at the top, whatever the caller's reader
            ' had consumed.
            srMissionMA = System.IO.File.OpenText(StrAbsoluteMissionFileName)
            ' Skips to the [WING] header. Reaching end of file or a [CHIEFS] or [NSTATIONARY]
            ' section first means there are no wings, and the sub returns with isValid still True.
            Do Until InStr(UCase(strLine), "[WING]") > 0
                strLine = srMissionMA.ReadLine
                If strLine Is Nothing Then Exit Sub
                If InStr(UCase(strLine), "[CHIEFS]") > 0 Or InStr(UCase(strLine), "[NSTATIONARY]") > 0 Then
                    Exit Sub
                End If
            Loop
            ' First pass: each line under [WING] is a flight name, up to the next section header.
            strLine = srMissionMA.ReadLine
            intI = 0
            Do Until InStr(strLine, "[") = 1 Or InStr(UCase(strLine), "[CHIEFS]") > 0 Or InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0
                Call subSetUnitDefault(tmpSEUnit)
                strUnitNameMapping = Trim(strLine)
                tmpSEUnit.Object_Group_Name = strUnitNameMapping
                ' The last two characters are the flight number, so "r0130" gives 30, and a
                ' non-numeric ending throws into the Catch below. A human slot in an uninitialized
                ' campaign that is not the host's flight is reserved: the user is told, the
                ' database is flushed and the mission rejected.
                If CInt(Mid(strUnitNameMapping, Len(strUnitNameMapping) - 1)) >= 30 And Not User(item).IsCampaignInitialized And Not strUnitNameMapping = frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                    Call frmReservedFlight.ReservedFlight(StrMissionName, strUnitNameMapping)
                    Call subFlushDB(item)
                    User(item).IsCampaignInitialized = False
                    isValid = False
                    Exit Sub
                ElseIf CInt(Mid(strUnitNameMapping, Len(strUnitNameMapping) - 1)) >= 30 And (Not strUnitNameMapping = frmMain.FlightFromAlignment(CS_Host_Alignment) Or CS_Create_Host_Seat = 0) Then '30 is the min value for human slots, puts "Flights from Greece" in its place
                    ' In a running campaign a human slot is first checked as a replacement for an
                    ' active resupplied unit of this map and mission. Only if that fails is it
                    ' checked as a driveable whose in-game name differs from its unit name.
                    strQuery = "SELECT * FROM Unit_Name_Mapping, Resupply_Replacements WHERE Unit_Name_Mapping.InGame_Name = '" & Replace(strUnitNameMapping, "'", "''") & "' AND Unit_Name_Mapping.Unit_Name = Resupply_Replacements.Unit_Name AND Resupply_Replacements.Used = 1 AND Resupply_Replacements.Map = '" & Replace(strThisMap, "'", "''") & "' AND Unit_Name_Mapping.Mission = '" & Replace(StrMissionName, "'", "''") & "'" 'is it a replacement for a unit already active??
                    openDBRecordset(item, rs3, strQuery)
                    If Not rs3.EOF Then 'yes!! Let's mark it as a replacement
                        booParent = True
                        If User(item).DatabaseProvider = "mysql" Then 'mysql truncates field names in result set
                            tmpSEUnit.Parent = rs3.Fields("Unit_Name").Value
                        Else
                            tmpSEUnit.Parent = rs3.Fields("Resupply_Replacements.Unit_Name").Value
                        End If
                    End If
                    rs3.Close()
                    If Not booParent Then
                        strQuery = "SELECT * FROM Unit_Name_Mapping WHERE Unit_Name_Mapping.InGame_Name = '" & Replace(strUnitNameMapping, "'", "''") & "' AND Unit_Name_Mapping.InGame_Name <> Unit_Name_Mapping.Unit_Name AND Unit_Name_Mapping.Mission = '" & Replace(StrMissionName, "'", "''") & "';"
                        openDBRecordset(item, rs4, strQuery)
                        If Not rs4.EOF Then
                            booIsDriveable = True
                            ' hashDriveable maps the in-game flight name to the real unit name so
                            ' the second pass can reach that unit's entry.
                            hashDriveable(strUnitNameMapping) = rs4.Fields("Unit_Name").Value
                            tmpSEUnit.Object_Group_Name = CStr(rs4.Fields("Unit_Name").Value)
                        End If
                        rs4.Close()
                    End If
                End If
                ' A name is added only once. Driveables are skipped because their data lives under
                ' the mapped unit name, and the host's own flight is never stored.
                If Not hashUnit.ContainsKey(strUnitNameMapping) And Not booIsDriveable Then
                    If Not strUnitNameMapping = frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                        hashUnit(strUnitNameMapping) = tmpSEUnit
                    End If
                End If
                ' The flags are declared outside the loop, so they must be cleared for the next
                ' name.
                booParent = False
                booIsDriveable = False
                strLine = srMissionMA.ReadLine
                intI = intI + 1
                ' True on every multiple of 20; for example intI = 40 gives Int(2) * 20 = 40, so
                ' the form repaints every 20 lines.
                If intI = (Int((intI / 20)) * 20) Then 'just 4 fun sake
                    frmMain.Refresh()
                End If
            Loop
            ' Second pass: each "[name]" header opens a detail block. The matching "[name_Way]"
            ' block is consumed inside the body, and the loop ends at the first section after the
            ' wings.
            Do Until InStr(UCase(strLine), "[CHIEFS]") > 0 Or InStr(UCase(strLine), "[NSTATIONARY]") > 0 Or InStr(UCase(strLine), "[ROCKET]") > 0 Or InStr(UCase(strLine), "[BUILDINGS]") > 0
                strUnitNameMapping = Trim(Replace(Replace(strLine, "[", ""), "]", ""))
                ' A driveable is stored under its mapped unit name (strDriveableCountry), while
                ' its original name is kept to find its waypoint block.
                If hashDriveable.ContainsKey(strUnitNameMapping) Then
                    strOriginalDriveableName = strUnitNameMapping
                    strUnitNameMapping = hashDriveable(strUnitNameMapping)
                    strDriveableCountry = strUnitNameMapping
                    booIsDriveable = True
                Else
                    booIsDriveable = False
                End If
                ' Reuses the entry from the first pass or the user files; a name not seen before
                ' gets a fresh default unit.
                If hashUnit.ContainsKey(strUnitNameMapping) Then
                    tmpSEUnit = hashUnit(strUnitNameMapping)
                Else
                    tmpSEUnit = New SE_Unit
                    Call subSetUnitDefault(tmpSEUnit)
                    tmpSEUnit.Object_Group_Name = strUnitNameMapping
                End If
                ' The keys are read in this order: Planes, OnlyAI, Parachute, Skill lines, skins,
                ' pilots, numberOn, Class, Fuel, Weapons, StartTime. Each may be missing, but one
                ' out of order is not recognized.
                strLine = srMissionMA.ReadLine
                If InStr(strLine, "Planes") <> 0 Then
                    strTempArray = Split(Trim(strLine), " ")
                    tmpSEUnit.Quantity = Trim(strTempArray(1))
                    strLine = srMissionMA.ReadLine
                End If
                If InStr(strLine, "OnlyAI") <> 0 Then
                    strTempArray = Split(Trim(strLine), " ")
                    tmpSEUnit.OnlyAI = Trim(strTempArray(1))
                    strLine = srMissionMA.ReadLine
                End If
                If InStr(strLine, "Parachute") <> 0 Then
                    strLine = srMissionMA.ReadLine
                End If
                ' Consumes consecutive lines containing "Skill" and stores the value under the
                ' matching field.
                Do Until InStr(strLine, "Skill") = 0
                    strTempArray = Split(Trim(strLine), " ")
                    Select Case strTempArray(0)
                        Case "Skill"
                            tmpSEUnit.Skill = Trim(strTempArray(1))
                            strLine = srMissionMA.ReadLine
                        Case "Skill0"
                            tmpSEUnit.Skill0 = Trim(strTempArray(1))
                            strLine = srMissionMA.ReadLine
                        Case "Skill1"
                            tmpSEUnit.Skill1 = Trim(strTempArray(1))
                            strLine = srMissionMA.ReadLine
                        Case "Skill2"
                            tmpSEUnit.Skill2 = Trim(strTempArray(1))
                            strLine = srMissionMA.ReadLine
                        Case "Skill3"
                            tmpSEUnit.Skill3 = Trim(strTempArray(1))
                            strLine = srMissionMA.ReadLine
                    End Select
                Loop
                ' Of the skin lines only skin0 is stored, and only when CS_Use_Skins is 1.
                Do Until InStr(strLine, "  skin") = 0
                    strTempArray = Split(Trim(strLine), " ")
                    If strTempArray(0) = "skin0" And CS_Use_Skins = 1 Then
                        ' Keeps everything after "skin0 ". For "skin0 my skin.bmp" (length 17,
                        ' InStr 1) it takes the right 17 - 1 - 5 = 11 characters, "my skin.bmp",
                        ' so names with spaces survive before strEncodeQ encodes them.
                        tmpSEUnit.Skin = Trim(Right(Trim(strLine), Len(Trim(strLine)) - InStr(Trim(strLine), "skin0 ") - 5))
                        tmpSEUnit.Skin = strEncodeQ(tmpSEUnit.Skin)
                    End If
                    strLine = srMissionMA.ReadLine
                Loop
                ' Pilot and numberOn lines carry nothing stored here and are skipped.
                Do Until InStr(strLine, "  pilot") = 0
                    strLine = srMissionMA.ReadLine
                Loop
                Do Until InStr(strLine, "numberOn") = 0
                    strLine = srMissionMA.ReadLine
                Loop
                If InStr(strLine, "Class") > 0 Then
                    strTempArray = Split(Trim(strLine), " ")
                    ' The type is the text after the last dot of the class value, so "x.y.Z" gives
                    ' "Z"; it is the key into Object_Specifications.
                    strObjectType = Trim(Mid(strTempArray(1), InStrRev(strTempArray(1), ".") + 1))
                    strQuery = "SELECT * FROM Object_Specifications where Object_Type = '" & Replace(strObjectType, "'", "''") & "'"
                    openDBRecordset(item, rs, strQuery)
                    ' An unknown type aborts a new campaign with a database flush. In a running
                    ' campaign it only raises a notice, and the flight's type fields keep their
                    ' earlier values.
                    If rs.EOF Then
                        If Not User(item).IsCampaignInitialized Then
                            MessageBox("Unknown Aircraft type: " & strObjectType & ". Check template compatibility with your HistorySFX Mod setting in the ""Campaign Modes"" tab." & vbCrLf &
                                           "The initialization will be aborted and the database will be flushed now.", MsgBoxStyle.Critical)
                            isValid = False
                            subFlushDB(item)
                            Exit Sub
                        Else
                            MessageBox("modMissionAnalyzer.subprocessWings: Object type " & strObjectType & " not found in Object_Specifications table", vbInformation)
                        End If
                    Else
                        tmpSEUnit.Object_Type = strObjectType
                        tmpSEUnit.Object_Class = rs.Fields("Object_Class").Value
                        ' A running campaign takes nationality from the aircraft table, while a
                        ' new one derives it from the group name via strFlightAlignment. Refit
                        ' time applies only in a running campaign with CS_Plane_Refit_Delays on,
                        ' and is zero otherwise.
                        If User(item).IsCampaignInitialized Then
                            tmpSEUnit.Nationality = rs.Fields("Nationality").Value
                        Else
                            tmpSEUnit.Nationality = strFlightAlignment(item, tmpSEUnit.Object_Group_Name)
                        End If
                        If User(item).IsCampaignInitialized And CS_Plane_Refit_Delays = 1 Then
                            tmpSEUnit.Refueling = rs.Fields("Refueling_Time").Value
                        Else
                            tmpSEUnit.Refueling = 0
                        End If
                    End If
                    rs.Close()
                    strLine = srMissionMA.ReadLine
                End If
                ' A new campaign gets generated skill, recon and morale. These read Nationality
                ' and Object_Class, so they run after the Class line is handled.
                If Not User(item).IsCampaignInitialized Then
                    subSetSkill(tmpSEUnit)
                    subSetRecon(tmpSEUnit)
                    subSetMorale(tmpSEUnit)
                End If
                If InStr(UCase(strLine), "FUEL") > 0 Then
                    strTempArray = Split(Trim(strLine), " ")
                    ' With fuel tracking on, the mission's fuel value is discarded and set to 0.
                    tmpSEUnit.Fuel = Trim(strTempArray(1))
                    If CS_Track_Fuel_Consumption = 1 Then
                        tmpSEUnit.Fuel = 0
                    End If
                    strLine = srMissionMA.ReadLine
                End If
                If InStr(UCase(strLine), "WEAPONS") > 0 Then
                    strLine = srMissionMA.ReadLine
                End If
                If InStr(UCase(strLine), "STARTTIME") > 0 Then
                    strLine = srMissionMA.ReadLine
                End If
                ' The waypoint block is named after the in-game flight, so a driveable switches
                ' back to its original name here.
                If booIsDriveable Then
                    strUnitNameMapping = strOriginalDriveableName
                End If
                If InStr(strLine, "[" & strUnitNameMapping & "_Way]") > 0 Then
                    strLine = srMissionMA.ReadLine
                    booFirstFrom = True
                    ' Reads waypoints up to the next header. The first point is kept as the start,
                    ' and X and Y end as the last point's coordinates.
                    Do Until InStr(strLine, "[") > 0
                        strTempArray = Split(Trim(strLine), " ")
                        If booFirstFrom Then
                            dblFromX = strTempArray(1)
                            dblFromY = strTempArray(2)
                            booFirstFrom = False
                        End If
                        If Not booIsDriveable Then 'X,Y already updated for driveables
                            tmpSEUnit.X = strTempArray(1)
                            tmpSEUnit.Y = strTempArray(2)
                        End If
                        ' A LANDING point with at least seven tokens names its target group in the
                        ' sixth token. In a running campaign, landing on a carrier adds one to
                        ' Refueling.
                        If strTempArray(0) = "LANDING" And strTempArray.GetUpperBound(0) >= 6 Then
                            tmpSEUnit.Transporting_Group = strTempArray(5)
                            If User(item).IsCampaignInitialized Then
                                strQuery = "SELECT * FROM Unit_Name_Mapping WHERE Mission = '" & Replace(StrMissionName, "'", "''") & "' AND InGame_Name = '" & Replace(tmpSEUnit.Transporting_Group, "'", "''") & "';"
                                openDBRecordset(item, rs2, strQuery)
                                If Not rs2.EOF Then
                                    If isCarrier(item, rs2.Fields("Unit_Name").Value, StrMissionName) Then
                                        tmpSEUnit.Refueling = tmpSEUnit.Refueling + 1
                                    End If
                                End If
                                rs2.Close()
                            End If
                            ' Each landing target other than "Disembark" gets one default
                            ' transporter entry, added only once.
                            If Not hashTransporter.ContainsKey(tmpSEUnit.Transporting_Group) And Not tmpSEUnit.Transporting_Group = "Disembark" Then
                                Call subSetTransporterDefault(tmpSETransporter)
                                hashTransporter(tmpSEUnit.Transporting_Group) = tmpSETransporter
                            End If
                        ElseIf strTempArray(0) = "LANDING" Then
                            tmpSEUnit.Transporting_Group = "Independent"
                        End If
                        strLine = srMissionMA.ReadLine
                    Loop
                    ' A flight ending more than 4000 from its start, measured by dblGetDistance,
                    ' counts as moved. A running campaign drops its recon to 0, and a new one
                    ' re-rolls it.
                    If dblGetDistance(dblFromX, dblFromY, tmpSEUnit.X, tmpSEUnit.Y) > 4000 And CS_Dynamic_Reconnaissance = 1 Then
                        If User(item).IsCampaignInitialized Then
                            tmpSEUnit.Recon = 0
                        Else
                            Call subSetRecon(tmpSEUnit)
                        End If
                    End If
                    If User(item).IsCampaignInitialized And tmpSEUnit.Object_Class = "PSE" And isSeaplaneTransit(item, strThisMap, tmpSEUnit.X, tmpSEUnit.Y) Then
                        'seaplane does not need refuelling
                        tmpSEUnit.Refueling = 0 'no need for special supplies for such missions
                    End If
                    If Not User(item).IsCampaignInitialized And CS_Temporary_Airbases = 1 Then
                        Call strAirbaseLandingCoord(item, strThisMap, tmpSEUnit.X, tmpSEUnit.Y)
                    End If
                    ' For a driveable with fuel tracking, the mapped unit's entry takes the
                    ' landing position and loses the supply used over CS_Mission_Length. Math.Max
                    ' keeps the fuel from going below zero.
                    If booIsDriveable And CS_Track_Fuel_Consumption = 1 Then
                        tmpSEUnit2 = hashUnit(strDriveableCountry)
                        tmpSEUnit2.X = tmpSEUnit.X
                        tmpSEUnit2.Y = tmpSEUnit.Y
                        tmpSEUnit2.Fuel = tmpSEUnit2.Fuel - intSupplyUseByTime(CS_Mission_Length, tmpSEUnit2.Speed, tmpSEUnit2.Range, tmpSEUnit2.Fuel_Capacity, tmpSEUnit2.Object_Class, tmpSEUnit2.Nationality)
                        tmpSEUnit2.Fuel = Math.Max(tmpSEUnit2.Fuel, 0)
                        hashUnit(strDriveableCountry) = tmpSEUnit2
                    End If
                Else
                    ' Without a waypoint block the flight keeps its earlier position and has no
                    ' transport data.
                    MessageBox("modMissionAnalyzer.subprocessWings: Cannot locate waypoints for " & strObjectType, vbInformation)
                End If

                ' Only non-driveable flights in a new campaign get a Unit_Name from Affiliation
                ' here.
                If Not booIsDriveable And Not User(item).IsCampaignInitialized Then
                    tmpSEUnit.Unit_Name = Affiliation(item, strUnitNameMapping, tmpSEUnit.Object_Class, tmpSEUnit.Nationality)
                ElseIf Not booIsDriveable Then
                    'already assigned from transporter
                End If
                ' Human slots are merged into their parent. Other flights take as Parent the group
                ' name minus its two-digit number, so "r0100" gives "r01". Driveables switch back
                ' to the mapped unit name so the update below reaches its entry.
                If CInt(Mid(strUnitNameMapping, Len(strUnitNameMapping) - 1)) >= 30 And Not booIsDriveable Then
                    booParent = True
                ElseIf Not booIsDriveable Then
                    tmpSEUnit.Parent = Left(tmpSEUnit.Object_Group_Name, Len(tmpSEUnit.Object_Group_Name) - 2)
                    booParent = False
                ElseIf booIsDriveable Then
                    booParent = False
                    strUnitNameMapping = strDriveableCountry
                End If
                ' The host's own flight is ignored. A human slot adds its plane count and refit
                ' time to the parent entry, then its own key is removed. A running campaign
                ' updates only the name, position, refit and transport group of the existing
                ' entry. A new campaign stores the parsed unit whole.
                If CS_Create_Host_Seat = 1 And strUnitNameMapping = frmMain.FlightFromAlignment(CS_Host_Alignment) Then
                    'no need to add flights for host
                    'does not matter driveable or not
                ElseIf booParent Then
                    tmpSEUnit2 = hashUnit(tmpSEUnit.Parent)
                    tmpSEUnit2.Quantity = tmpSEUnit2.Quantity + tmpSEUnit.Quantity
                    tmpSEUnit2.Refueling = tmpSEUnit.Refueling
                    hashUnit(tmpSEUnit.Parent) = tmpSEUnit2
                    hashUnit.Remove(strUnitNameMapping)
                    booParent = False
                ElseIf User(item).IsCampaignInitialized Then 'hashunit already contains strUnitNameMapping key from user files
                    tmpSEUnit2 = hashUnit(strUnitNameMapping)
                    tmpSEUnit2.Unit_Name = tmpSEUnit.Unit_Name
                    tmpSEUnit2.X = tmpSEUnit.X
                    tmpSEUnit2.Y = tmpSEUnit.Y
                    tmpSEUnit2.Refueling = tmpSEUnit.Refueling
                    tmpSEUnit2.Transporting_Group = tmpSEUnit.Transporting_Group
                    hashUnit(strUnitNameMapping) = tmpSEUnit2
                Else 'totally new flight
                    hashUnit(strUnitNameMapping) = tmpSEUnit
                End If
                ' The counter continues from the first pass, so repaints keep their every-20
                ' rhythm.
                intI = intI + 1
                If intI = (Int((intI / 20)) * 20) Then 'just 4 fun sake
                    Call frmMain.Refresh()
                End If
            Loop
        Catch excError As Exception
            ' Any exception shows its error and rejects the mission.
            MessageBox("modMissionAnalyzer.subProcessWings: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
            isValid = False
        End Try
    End Sub

    '---------------------------------------------------
    ' subSetSkill
    ' --------------------------------------------------
    Public Sub subSetSkill(ByRef thisFlight As SE_Unit)
        ' Chooses one skill level from the side's AI skill setting and writes it to all five skill
        ' fields, overwriting per-pilot values read from the mission.
        Try
            Randomize()
            Dim dblRnd As Double
            Dim varSkillSetting As Integer
            ' Nationality "r" uses the allied setting; every other value, not only "g", uses the
            ' axis setting.
            If thisFlight.Nationality = "r" Then
                varSkillSetting = CS_Allied_AI_Skill
            Else
                varSkillSetting = CS_Axis_AI_Skill
            End If
            ' Setting 6 keeps the mission's Skill. Setting 4, or 5 for classes starting with "P",
            ' rolls a random level, and 5 for other classes keeps the mission's Skill. Any other
            ' value is used directly as the level.
            If varSkillSetting = 6 Then 'use .mis
                varSkillSetting = thisFlight.Skill
            ElseIf varSkillSetting = 4 Or (varSkillSetting = 5 And Left(thisFlight.Object_Class, 1) = "P") Then 'initial player flight, skill given by realism meter
                ' The odds are 20% novice, 40% average, 30% veteran and 10% ace; for example, Rnd
                ' 0.65 falls in [0.6, 0.9) and gives 2.
                dblRnd = Rnd()
                If dblRnd < 0.2 Then 'novice
                    varSkillSetting = 0
                ElseIf dblRnd < 0.6 Then 'average
                    varSkillSetting = 1
                ElseIf dblRnd < 0.9 Then 'veteran
                    varSkillSetting = 2
                Else 'ace
                    varSkillSetting = 3
                End If
            ElseIf varSkillSetting = 5 Then 'use .mis
                varSkillSetting = thisFlight.Skill
            End If
            thisFlight.Skill = varSkillSetting
            thisFlight.Skill0 = varSkillSetting
            thisFlight.Skill1 = varSkillSetting
            thisFlight.Skill2 = varSkillSetting
            thisFlight.Skill3 = varSkillSetting
        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subSetSkill: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Sub

    '---------------------------------------------------
    ' subSetMorale
    ' --------------------------------------------------
    Public Sub subSetMorale(ByRef thisUnit As SE_Unit)
        Try
            Dim strCountry As String
            ' Without fuel tracking, morale is fixed at MORALE_EXCELLENT. With it, the side's
            ' initial morale applies, and nationalities other than "r" or "g" keep their existing
            ' morale.
            If CS_Track_Fuel_Consumption = 0 Then
                thisUnit.Morale = MORALE_EXCELLENT
            Else
                strCountry = thisUnit.Nationality
                If strCountry = "r" Then
                    thisUnit.Morale = CS_Initial_Allied_Morale
                ElseIf strCountry = "g" Then
                    thisUnit.Morale = CS_Initial_Axis_Morale
                End If
            End If
        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subSetMorale: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Sub

    '---------------------------------------------------
    ' subSetRecon
    ' --------------------------------------------------
    Public Sub subSetRecon(ByRef thisUnit As SE_Unit)
        Try
            ' Randomize reseeds the generator from the timer on every call.
            Randomize()
            Dim varIntel As Integer
            ' With dynamic recon, a "g" flight is revealed with a chance of
            ' CS_Initial_Campaign_Intelligence_Allied percent, and an "r" flight with the Axis
            ' value; for example, 25 gives a 25% chance. Unrevealed flights get 0, and without
            ' dynamic recon every flight gets 100.
            If CS_Dynamic_Reconnaissance = 1 Then
                If thisUnit.Nationality = "g" And Rnd() < (CS_Initial_Campaign_Intelligence_Allied / 100) Then
                    ' A separate Rnd draw sets the level, and CInt rounds it, so it runs from 0 to
                    ' 100.
                    varIntel = CInt(100 * Rnd())
                ElseIf thisUnit.Nationality = "r" And Rnd() < (CS_Initial_Campaign_Intelligence_Axis / 100) Then
                    varIntel = CInt(100 * Rnd())
                Else
                    varIntel = 0
                End If
            Else
                varIntel = 100
            End If
            thisUnit.Recon = varIntel
        Catch excError As Exception
            MessageBox("modMissionAnalyzer.subSetRecon: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical)
        End Try
    End Sub
End Module
