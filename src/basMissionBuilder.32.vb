' Places one rocket artillery group into the mission being built, working from the current row of
' the shared rsUnits recordset and the group's entry in hashRocketPar. For an "Independent" group,
' each member gets one line in strMissionRockets. Types without "air" in Obj_Type also get convoy
' vehicles in strMissionStationary. Members with a usable target add nearby industrial city
' sectors to hashTargetSuburb and to the per-side target text. Each placed object is recorded in
' Unit_Name_Mapping, either at once or by appending to strSQLUNM for a batched insert. The shared
' counters intRocket and intStatic are advanced so generated names stay unique across calls.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module basMissionBuilder

    ''' <summary>
    ''' A positive dblOrientation replaces the group's stored Start_Orientation. Zero or a negative
    ''' value falls back to the stored value, so an explicit heading of 0 cannot be forced this way.
    ''' </summary>
    Private Sub subMakeRocket(ByVal item As Integer, ByVal intFirstMemberIndex As Integer, ByVal dblOrientation As Double)


        '************************************************************************************
        '** Name: MakeRocket                            **
        '** Description: Does all calculations required to establish where artillery units  **
        '** are deployed                                                                    **
        '************************************************************************************

        Dim tmpSQL As String
        Dim dblTempAngle As Double, Arcdist As Double
        Dim i As Integer, intDTreshold As Integer, intRnd As Integer, intQuantity As Integer
        Dim blnNoFuel As Boolean
        Dim rsVehicle As Recordset, rsTargetSuburb As Recordset
        Dim NewUnit As String, strUnit As String, strMemberX As String, strMemberY As String, strMemberOrientation As String
        Dim strAlliedConvoy As String, strAxisConvoy As String, strLine_B As String
        Dim TempLine As String = ""
        Dim Z As Integer = 0
        Dim strNation As String = ""
        Dim strStartKey As String = ""
        Dim XPosEnemy As String = "", YPosEnemy As String = ""
        Dim strLine_C As String = ""
        Dim strTempLW As String, strGroupName As String, tmpTargetSuburbKey As String
        Dim tmpTargetSuburb As SE_TargetSuburb
        Dim rocket_par_key As String, rocket_par As SE_Rocket

        'Breakdown threshold and the vehicle to be used will depend on obtype of group
        strLine_B = ""

        ' Both recordsets are created once and reused for every member. Each one is closed after
        ' its loop so the same object can be opened again on the next pass.
        rsVehicle = New Recordset
        rsTargetSuburb = New Recordset

        Try

            ' Obj_Type serves two purposes: it is the key into hashRocketPar, and it is the object
            ' type written into every rocket line.
            rocket_par_key = rsUnits("Obj_Type").Value
            strGroupName = rsUnits("Obj_Group_Name").Value
            intQuantity = rsUnits("Quantity").Value

            'Get rocket parameters from Hash
            If hashRocketPar.ContainsKey(rocket_par_key) Then
                rocket_par = hashRocketPar(rocket_par_key)
            Else
                ' Leaving here skips the Catch block, so intRocket is not advanced and the next
                ' group starts from the same name number.
                basMess.MessageBox("No rocket parameters found for unit " & strGroupName, vbOKOnly + vbCritical + vbApplicationModal)
                Exit Sub
            End If

            'initialise VB random number generator
            Randomize()

            ' Only groups marked "Independent" are placed. Any other group produces no lines and
            ' leaves intRocket unchanged.
            If rsUnits("Transporting_Group").Value = "Independent" Then

                strNation = intNationality(rsUnits("Obj_Nationality").Value)

                ' The threshold is a percentage compared against Rnd()*100. A rate of 5 breaks
                ' roughly one member in twenty, and the 0 used for other nationality codes never
                ' triggers a breakdown.
                If rsUnits("Obj_Nationality").Value = "r" Then

                    intDTreshold = CS_Allied_Vehicle_Breakdown_Rate
                ElseIf rsUnits("Obj_Nationality").Value = "g" Then

                    intDTreshold = CS_Axis_Vehicle_Breakdown_Rate
                Else
                    intDTreshold = 0
                End If

                If (dblOrientation > 0) Then
                    strLine_C = strPad(dblOrientation)
                Else
                    strLine_C = strPad(rsUnits("Start_Orientation").Value)
                End If

                ' Assigning to an Integer rounds the product. With Uncertainty 10 and Rnd 0.37,
                ' 3.7 becomes 4 and is written as "4.0". The value is drawn once and shared by
                ' every member of the group.
                intRnd = Rnd() * rocket_par.Uncertainty
                strLine_B = intRnd & ".0"
                ' The key built from padded start coordinates counts the groups that share a start
                ' point: the first gets 0 and each later one adds 1. That count is what
                ' subSetInitialWaypoint receives.
                strStartKey = strPad(rsUnits("Start_X_Axis").Value) & "|" & strPad(rsUnits("Start_Y_Axis").Value)
                If Not (hashSurfaceStart.ContainsKey(strStartKey)) Then
                    hashSurfaceStart(strStartKey) = 0
                Else
                    hashSurfaceStart(strStartKey) += 1
                End If
                ' The coordinates stay as strings. dblGetDistance and CDbl convert them wherever
                ' numbers are needed.
                Dim x1, y1, x2, y2 As String

                x1 = rsUnits("Start_X_Axis").Value
                y1 = rsUnits("Start_Y_Axis").Value
                x2 = rsUnits("GAttack_X_Axis").Value
                y2 = rsUnits("GAttack_Y_Axis").Value


                'Load_Period specifies the length of time needed for the unit to reload and fire again
                'Capacity is the number of times the unit can fire until it reloads again
                'Launch uncertainty specifies the amount of uncertainty in seconds that is used
                'when simulating the shell shooting from the launch tube of the artillery unit (the initial
                'time just after launching)

                Arcdist = dblGetDistance(x1, y1, x2, y2)

                subSetInitialWaypoint(hashSurfaceStart(strStartKey), x1, y1)


                ' There is one pass per member. Z is the index given to subDisperseUnit and the
                ' offset from intRocket used for the name: with intRocket 12 and Quantity 3, the
                ' members become 12_Rocket, 13_Rocket and 14_Rocket. A Quantity of 0 places
                ' nothing.
                Do While Z <> intQuantity

                    strTempLW = CStr(intRocket + Z) & "_Rocket"

                    ' These are reset to the group start before each call. Whatever values
                    ' subDisperseUnit leaves in them are then written as the member's position.
                    XPosEnemy = x1
                    YPosEnemy = y1
                    subDisperseUnit(XPosEnemy, YPosEnemy, strLine_C, Z, CStr(rsUnits("Object_Class").Value))

                    ' Any one of five conditions marks the member unusable: a random breakdown,
                    ' Fuel of 0 or less, a launch distance outside the Min_Range to Max_Range
                    ' window, or a target with both coordinates under 1 in magnitude, which is
                    ' treated as no target. For example, with limits 1000 and 8000, a distance of
                    ' 9000 sets this to True.
                    blnNoFuel = (Rnd() * 100.0 < intDTreshold) Or (rsUnits("Fuel").Value <= 0) Or (Arcdist < rocket_par.Min_Range) Or (Arcdist > rocket_par.Max_Range) Or (Math.Abs(CDbl(x2)) < 1 And Math.Abs(CDbl(y2)) < 1)

                    ' The no-target test is already part of blnNoFuel, so this branch runs exactly
                    ' when blnNoFuel is False.
                    If Not (Math.Abs(CDbl(x2)) < 1 And Math.Abs(CDbl(y2)) < 1) And Not blnNoFuel Then

                        ' A targeted line adds the target X and Y after capacity and load period.
                        ' The untargeted line below stops at load period.
                        TempLine = "  " & strTempLW & " " & rocket_par_key & " " & strNation & " " & strPad(XPosEnemy) & " " & strPad(YPosEnemy) & " " & strPad(strLine_C) & " " & strLine_B & " " & rocket_par.Capacity & " " & rocket_par.Load_Period & " " & strPad(rsUnits("GAttack_X_Axis").Value) & " " & strPad(rsUnits("GAttack_Y_Axis").Value) & vbCrLf

                        dblTempAngle = dblConvertAtan2Angle(System.Math.Atan2(rsUnits("GAttack_Y_Axis").Value - CDbl(YPosEnemy), rsUnits("GAttack_X_Axis").Value - CDbl(XPosEnemy)))

                        'Optimise target suburbs for available information -
                        'add information on city sector targets
                        If modCfg.User(item).DatabaseProvider = "mysql" Then
                            ' The query keeps installations on the current map that lie strictly
                            ' within dblBarrageRadius of the target point. Single quotes in the
                            ' map name are doubled.
                            tmpSQL = "SELECT City, Sector FROM Industrial_Installations " & _
                                "WHERE SQRT(POWER(IA_X - " & CStr(rsUnits("GAttack_X_Axis").Value) & ",2) + " & _
                                "POWER(IA_Y - " & CStr(rsUnits("GAttack_Y_Axis").Value) & ",2)) < " & dblBarrageRadius & " " & _
                                "AND Map = '" & Replace(strThisMissionMap, "'", "''") & "' " & _
                                "GROUP BY City, Sector ORDER BY SQRT(POWER(IA_X - " & CStr(rsUnits("GAttack_X_Axis").Value) & _
                                ",2) + POWER(IA_Y - " & CStr(rsUnits("GAttack_Y_Axis").Value) & ",2));"
                        ElseIf modCfg.User(item).DatabaseProvider = "msaccess" Then
                            tmpSQL = "SELECT DISTINCT City, Sector FROM Industrial_Installations " & _
                                "WHERE SQR((IA_X - " & CStr(rsUnits("GAttack_X_Axis").Value) & ")^2 + " & _
                                "(IA_Y - " & CStr(rsUnits("GAttack_Y_Axis").Value) & ")^2) < " & dblBarrageRadius & " " & _
                                "AND Map = '" & Replace(strThisMissionMap, "'", "''") & "' ORDER BY City, Sector;"
                        End If

                        openDBRecordset(item, rsTargetSuburb, tmpSQL)

                        ' Each sector returned is stored in hashTargetSuburb only on its first
                        ' appearance. It is appended to a side's target text only when InStr
                        ' cannot already find "City Sector" there.
                        Do While Not rsTargetSuburb.EOF

                            tmpTargetSuburb.City = rsTargetSuburb("City").Value
                            tmpTargetSuburb.Sector = rsTargetSuburb("Sector").Value
                            tmpTargetSuburbKey = tmpTargetSuburb.City & "|" & tmpTargetSuburb.Sector

                            If Not hashTargetSuburb.ContainsKey(tmpTargetSuburbKey) Then
                                hashTargetSuburb(tmpTargetSuburbKey) = tmpTargetSuburb
                            End If

                            ' The nationality is upper-cased before comparison, so "r" and "R"
                            ' both feed strTargetsRed, while "g" and "G" feed strTargetsBlue.
                            If (UCase(rsUnits("Obj_Nationality").Value) = "R" And InStr(strTargetsRed, tmpTargetSuburb.City & " " & tmpTargetSuburb.Sector) <= 0) Then
                                strTargetsRed = strTargetsRed + "  " + tmpTargetSuburb.City + " " + tmpTargetSuburb.Sector + "\n"
                            End If

                            If (UCase(rsUnits("Obj_Nationality").Value) = "G" And InStr(strTargetsBlue, tmpTargetSuburb.City & " " & tmpTargetSuburb.Sector) <= 0) Then
                                strTargetsBlue = strTargetsBlue + "  " + tmpTargetSuburb.City + " " + tmpTargetSuburb.Sector + "\n"
                            End If

                            rsTargetSuburb.MoveNext()

                        Loop

                        rsTargetSuburb.Close()

                    Else

                        TempLine = "  " & strTempLW & " " & rocket_par_key & " " & strNation & " " & strPad(XPosEnemy) & " " & strPad(YPosEnemy) & " " & strPad(strLine_C) & " " & strLine_B & " " & rocket_par.Capacity & " " & rocket_par.Load_Period & vbCrLf
                        ' This relies on Option Strict Off to convert the padded orientation
                        ' string into a Double.
                        dblTempAngle = strLine_C

                        ' Only range or no-target failures clear the stored target to 0,0. That
                        ' value then satisfies the under-1 test on later runs. A random breakdown
                        ' or empty fuel leaves the target in ObjMissionData.
                        If Arcdist < rocket_par.Min_Range Or Arcdist > rocket_par.Max_Range Or (Math.Abs(CDbl(x2)) < 1 And Math.Abs(CDbl(y2)) < 1) Then

                            tmpSQL = "UPDATE ObjMissionData SET GAttack_X_Axis = 0,GAttack_Y_Axis = 0 WHERE Mission_Name = '" & Replace(strThisMissionName, "'", "''") & "' AND " & _
                                  "Obj_Group_Name = '" & Replace(CStr(rsUnits("Obj_Group_Name").Value), "'", "''") & "';"

                            ExecuteDBCommand(item, tmpSQL, True)

                        End If

                    End If

                    ' The line is appended whether or not the member got a target.
                    strMissionRockets = strMissionRockets & TempLine

                    'Add unit data to new unit name mapping database table.
                    If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                        strSQLUNM &= "('" & Replace(CStr(rsUnits("Obj_Group_Name").Value), "'", "''") & "', '" & strTempLW & "', '" & Replace(CStr(rsUnits("Obj_Nationality").Value), "'", "''") & _
                            "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis'),"
                    Else
                        tmpSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & _
                                Replace(CStr(rsUnits("Obj_Group_Name").Value), "'", "''") & "', '" & strTempLW & "', '" & _
                                Replace(CStr(rsUnits("Obj_Nationality").Value), "'", "''") & "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"

                        ExecuteDBCommand(item, tmpSQL, True)

                    End If

                    'deploy stationary members
                    If InStr(rocket_par_key, "air") <= 0 Then

                        Select Case strDominantAllied
                            Case "Russia", "Poland", "Romania", "Hungary", "Slovakia", "Finland"
                                strAlliedConvoy = "RussiaCarsColumnA"
                            Case Else
                                strAlliedConvoy = "USACarsColumnA"
                        End Select

                        Select Case strDominantAxis
                            Case "Japan", "Australia", "New Zealand"
                                strAxisConvoy = "JapanCarsColumnA"
                            Case Else
                                strAxisConvoy = "GermanyCarsColumnA"
                        End Select

                        ' Only "G" uses the Axis convoy; every other nationality code uses the
                        ' Allied one. Rows are also filtered by CS_HSFX_Mod.
                        If UCase(rsUnits("Obj_Nationality").Value) = "G" Then
                            tmpSQL = "SELECT * FROM Convoys_Vehicles WHERE ObjType = '" & strAxisConvoy & "' AND History_SFX=" & CS_HSFX_Mod & ";"
                        Else
                            tmpSQL = "SELECT * FROM Convoys_Vehicles WHERE ObjType = '" & strAlliedConvoy & "' AND History_SFX=" & CS_HSFX_Mod & ";"
                        End If

                        openDBRecordset(item, rsVehicle, tmpSQL)

                        ' Number_Vehicles and the numbered Stationary_Member_i fields are read
                        ' from the first row returned. i counts from 1 up to and including
                        ' Number_Vehicles.
                        i = 1
                        Do While i <= rsVehicle("Number_Vehicles").Value

                            strUnit = rsVehicle("Stationary_Member_" & i).Value

                            ' Member names containing "Artillery$" get the artillery prefix; all
                            ' other names get the stationary prefix.
                            If InStr(strUnit, "Artillery$") > 0 Then
                                strUnit = "vehicles.artillery." & strUnit
                            Else
                                strUnit = "vehicles.stationary." & strUnit
                            End If

                            strMemberX = XPosEnemy
                            strMemberY = YPosEnemy
                            ' Each vehicle is dispersed from the rocket member's final position,
                            ' using vehicle index i and class "VMI".
                            subDisperseUnit(strMemberX, strMemberY, strLine_C, i, "VMI")

                            ' The vehicle faces the member's heading, converted by
                            ' dblConvertFBAngle, plus a random spread from -65 up to +65 degrees,
                            ' taken Mod 360. For example, a heading of 90 with an offset of +40
                            ' gives 130 before dblConvertBearing.
                            strMemberOrientation = dblConvertBearing((dblConvertFBAngle(strLine_C) + (Rnd() * 130.0 - 65.0)) Mod 360)

                            ' A vehicle is written only if it ends up at least 80 from the rocket
                            ' member. i advances only in that case, so a placement that lands too
                            ' close is redone for the same index with a fresh dispersal.
                            If dblGetDistance(XPosEnemy, YPosEnemy, strMemberX, strMemberY) >= 80.0 Then

                                NewUnit = intStatic & "_Static"
                                TempLine = "  " & NewUnit & " " & strUnit & " " & strNation & " " & strPad(strMemberX) & " " & strPad(strMemberY) & " " & strPad(strMemberOrientation) & " " & "0.0"

                                ' The breakdown roll is made again for each vehicle, independent
                                ' of the rocket member's roll.
                                blnNoFuel = (Rnd() * 100.0 < intDTreshold) Or (rsUnits("Fuel").Value <= 0)

                                If Not blnNoFuel Then
                                    ' The range written for artillery depends on
                                    ' CS_Artillery_Range: 100 writes Engagement_Range, 0 writes
                                    ' FPS_Range, and any other value scales Engagement_Range by
                                    ' that percentage. For example, 50 with a range of 2000 writes
                                    ' 1000.
                                    If CS_Artillery_Range = 100 And InStr(strUnit, "Artillery$") > 0 Then
                                        TempLine = TempLine & " " & rsUnits("Engagement_Range").Value & vbCrLf
                                    ElseIf CS_Artillery_Range = 0 And InStr(strUnit, "Artillery$") > 0 Then
                                        TempLine = TempLine & " " & rsUnits("FPS_Range").Value & vbCrLf
                                    ElseIf InStr(strUnit, "Artillery$") > 0 Then
                                        TempLine = TempLine & " " & CInt(CS_Artillery_Range * rsUnits("Engagement_Range").Value / 100) & vbCrLf
                                    Else
                                        TempLine &= vbCrLf
                                    End If
                                Else
                                    ' A broken-down artillery piece becomes a stationary object
                                    ' with the same suffix and no range field.
                                    TempLine = Replace(TempLine, "vehicles.artillery.Artillery$", "vehicles.stationary.Stationary$")
                                    TempLine &= vbCrLf
                                End If

                                strMissionStationary &= TempLine
                                ' intStatic is the shared counter behind the "_Static" names and
                                ' is advanced once per written vehicle.
                                intStatic = intStatic + 1

                                If modCfg.User(item).DatabaseProvider = "mysql" And modCfg.User(item).chkUseExtendedInserts Then
                                    strSQLUNM &= "('" & Replace(CStr(rsUnits("Obj_Group_Name").Value), "'", "''") & "', '" & NewUnit & "', '" & Replace(CStr(rsUnits("Obj_Nationality").Value), "'", "''") & _
                                        "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis'),"
                                Else
                                    tmpSQL = "INSERT INTO Unit_Name_Mapping (Unit_Name,InGame_Name,Nationality,Theatre,Mission) VALUES ('" & _
                                            Replace(CStr(rsUnits("Obj_Group_Name").Value), "'", "''") & "', '" & NewUnit & "', '" & _
                                            Replace(CStr(rsUnits("Obj_Nationality").Value), "'", "''") & "', '" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', '" & Replace(strThisMissionName, "'", "''") & ".mis')"

                                    ExecuteDBCommand(item, tmpSQL, True)

                                End If

                                i = i + 1

                            End If

                        Loop

                        ' Closing here lets the next member's pass reopen rsVehicle with the same
                        ' query.
                        rsVehicle.Close()

                    End If

                    Z = Z + 1

                Loop

                ' This is reached only after every member is placed. After an exception,
                ' intRocket is advanced in the Catch block instead.
                intRocket = intRocket + intQuantity

            End If

        Catch ex As Exception
            basMess.MessageBox("basMissionBuilder.subMakeRocket: " & Err.Number & " " & Err.Description, vbOKOnly + vbCritical + vbApplicationModal)
            ' Members already appended to strMissionRockets before the error keep their names, and
            ' the next group starts after the whole block.
            intRocket = intRocket + intQuantity
        End Try

    End Sub

End Module
