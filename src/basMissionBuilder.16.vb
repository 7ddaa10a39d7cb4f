' Places decorative emplacement objects, such as trenches, sandbags, boxes and radios, around one
' placed unit, chosen by the unit's class code and by case-insensitive substrings of its object
' name. One random draw decides whether the unit gets anything and which layout it gets. An
' optional main emplacement and a list of extra objects are each given their offsets and heading
' with subRotate2D, using the unit's converted heading, then moved to the unit's position. Each
' one is appended as a line to the shared strMissionBuildings under a name taken from the shared
' intBuilding counter, and that name is recorded for Unit_Name_Mapping.
Partial Module basMissionBuilder

    '--- Variables for mission and object building

    Public Sub subPlaceArtilleryFurniture(ByVal item As Integer, ByVal strObject As String, ByVal strClass As String, ByVal strX As String, ByVal strY As String, ByVal strZ As String, ByVal intNation As Integer)

        ' Any exception is reported in a message box. Lines and mapping rows written before the
        ' failure are kept, and intBuilding keeps the increments it has already made.
        Try

            Dim count As Integer
            Dim randr As Double
            Dim angle, thisangle As Double

            ' These four lists run in parallel: entry i of each describes one extra object by
            ' name, x offset, y offset and heading. Every branch that goes on to placement ends
            ' the name list with an empty entry, which the placement loop skips.
            Dim arrayObjects As New ArrayList
            Dim arrayXOffset As New ArrayList
            Dim arrayYOffset As New ArrayList
            Dim arrayZOffset As New ArrayList
            Dim name As String
            Dim strSQL As String

            Dim unitX, unitY, unitZ As Double

            Dim strWinter As String
            Dim strSeason As String

            ' isWinterScenery only adds the "W" suffix to the trench and box-cover names, so
            ' "House$46GunTrench" becomes "House$46GunTrenchW" in winter.
            If isWinterScenery Then
                strWinter = "W"
                strSeason = "winter"
            Else
                strWinter = ""
                strSeason = "summer"
            End If

            Dim strUnitHealth As String

            Dim strParameterName As String
            Dim strParameterValue As String = Nothing

            ' Every line written by this routine uses "1" as its health field.
            strUnitHealth = "1"

            Randomize()
            ' Rnd returns a value in [0, 1). One draw decides the exit tests and main choices for
            ' this unit. An optional extra object placed after an exit test takes its own draw,
            ' since the first draw is already known to be past that exit.
            randr = Rnd()

            ' strZ carries the unit's heading, not a height. It is converted once here, and the
            ' converted angle is used for the main object and for every extra object.
            thisangle = CDbl(strZ)
            angle = dblConvertFBAngle(thisangle)

            ' The class code picks the layout. Any class not listed leaves through Case Else, so
            ' nothing is written and no mapping row is added.
            Select Case strClass
                Case "AAA"
                    ' InStr on the upper-cased name makes this a case-insensitive substring test.
                    ' A name that matches both this test and the "MM"/"ZENIT" test takes this
                    ' first branch.
                    If InStr(UCase(strObject), "BALLOON") >= 1 Or InStr(UCase(strObject), "SEARCHLIGHT") >= 1 Then
                        strParameterName = "DIRECTION"
                        strParameterValue = DT_Sandbags_Round
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 0.0
                        ' About 40% of balloon and searchlight units also get a box stack 4 units
                        ' out on both axes.
                        If randr < 0.4 Then
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(4.0)
                            arrayYOffset.Add(4.0)
                            arrayZOffset.Add(0.0)
                        End If
                        ' This empty entry marks the end of the list, and the loop stops one entry
                        ' before it.
                        arrayObjects.Add("")
                    ElseIf InStr(UCase(strObject), "MM") >= 1 Or InStr(UCase(strObject), "ZENIT") >= 1 Then
                        strParameterName = "DIRECTION"
                        strParameterValue = "House$46GunTrench" & strWinter
                        ' The trench is set 3 units back along x with heading 180, so it sits
                        ' behind the gun and faces the other way.
                        unitX = -3.0
                        unitY = 0.0
                        unitZ = 180.0
                        If randr < 0.7 Then
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(-3.35)
                            arrayYOffset.Add(6.8)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46JuBoxes")
                            arrayXOffset.Add(-7.31)
                            arrayYOffset.Add(-8.45)
                            arrayZOffset.Add(0.0)
                        Else
                            arrayObjects.Add("House$46GRBoxes")
                            arrayXOffset.Add(0.58)
                            arrayYOffset.Add(-6.47)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46Radio")
                            arrayXOffset.Add(-7.66)
                            arrayYOffset.Add(-5.64)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46BoxCoverMed" & strWinter)
                            arrayXOffset.Add(-10.2)
                            arrayYOffset.Add(7.73)
                            arrayZOffset.Add(0.0)
                        End If
                        arrayObjects.Add("")
                    Else
                        ' Other AAA units leave here when the draw is below 0.75, so roughly one
                        ' in four gets furniture. For example, a draw of 0.9 goes on and places
                        ' the round sandbags.
                        If randr < 0.75 Then
                            Exit Sub
                        End If
                        strParameterName = "DIRECTION"
                        strParameterValue = DT_Sandbags_Round
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 0.0
                        If Rnd() < 0.6 Then
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(-0.79)
                            arrayYOffset.Add(-4.36)
                            arrayZOffset.Add(0.0)
                        End If
                        arrayObjects.Add("")
                    End If

                ' Every AAT unit gets the AT trench. The draw only chooses between the
                ' three-object layout (below 0.7) and the two-object layout.
                Case "AAT"
                    strParameterName = "DIRECTION"
                    strParameterValue = "House$46ATTrench2"
                    unitX = -2.0
                    unitY = 0.0
                    unitZ = 180.0
                    If randr < 0.7 Then
                        arrayObjects.Add(DT_Sandbags_Wall)
                        arrayXOffset.Add(1.02)
                        arrayYOffset.Add(-5.03)
                        arrayZOffset.Add(0.0)
                        arrayObjects.Add("House$46LWBoxes")
                        arrayXOffset.Add(-1.28)
                        arrayYOffset.Add(-3.8)
                        arrayZOffset.Add(0.0)
                        arrayObjects.Add("House$46JuBoxes")
                        arrayXOffset.Add(-0.27)
                        arrayYOffset.Add(-4.63)
                        arrayZOffset.Add(0.0)
                    Else
                        arrayObjects.Add(DT_Sandbags_Wall)
                        arrayXOffset.Add(1.02)
                        arrayYOffset.Add(9.48)
                        arrayZOffset.Add(0.0)
                        arrayObjects.Add("House$46GRBoxes")
                        arrayXOffset.Add(-5.31)
                        arrayYOffset.Add(11.47)
                        arrayZOffset.Add(0.0)
                    End If
                    arrayObjects.Add("")

                Case "ART"
                    ' BUNKER is tested first, so any ART name that contains it gets nothing, even
                    ' if it also contains BALLOON or ROCKET.
                    If InStr(UCase(strObject), "BUNKER") >= 1 Then
                        Exit Sub
                    ElseIf InStr(UCase(strObject), "BALLOON") >= 1 Then
                        ' An empty main-object value means no main emplacement is written; only
                        ' the extra objects below are placed.
                        strParameterName = "RANDOM"
                        strParameterValue = ""
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 0.0
                        If randr < 0.7 Then
                            arrayObjects.Add(DT_Sandbags_Wall)
                            arrayXOffset.Add(10.06)
                            arrayYOffset.Add(0.0)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(7.35)
                            arrayYOffset.Add(0.0)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46Radio")
                            arrayXOffset.Add(7.35)
                            arrayYOffset.Add(3.35)
                            arrayZOffset.Add(0.0)
                        Else
                            arrayObjects.Add(DT_Sandbags_Wall)
                            arrayXOffset.Add(10.06)
                            arrayYOffset.Add(0.0)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46LWBoxes")
                            arrayXOffset.Add(7.35)
                            arrayYOffset.Add(0.0)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46Radio")
                            arrayXOffset.Add(7.35)
                            arrayYOffset.Add(3.35)
                            arrayZOffset.Add(0.0)
                        End If
                        arrayObjects.Add("")

                    ElseIf InStr(UCase(strObject), "KATYUSHA") >= 1 Or InStr(UCase(strObject), "ROCKET") >= 1 Then

                        ' Rocket launchers go on only when the draw is 0.65 or above, about 35% of
                        ' them. Those that go on always get the sandbag wall and the box stack,
                        ' with no main object.
                        If randr < 0.65 Then
                            Exit Sub
                        End If
                        strParameterName = "DIRECTION"
                        strParameterValue = ""
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 0.0
                        arrayObjects.Add(DT_Sandbags_Wall)
                        arrayXOffset.Add(10.06)
                        arrayYOffset.Add(0.0)
                        arrayZOffset.Add(0.0)
                        arrayObjects.Add("House$46GRBoxes")
                        arrayXOffset.Add(-6.5)
                        arrayYOffset.Add(-6.75)
                        arrayZOffset.Add(0.0)
                        If Rnd() < 0.2 Then
                            arrayObjects.Add("House$46JuBoxes")
                            arrayXOffset.Add(-0.8)
                            arrayYOffset.Add(4.25)
                            arrayZOffset.Add(0.0)
                        End If
                        arrayObjects.Add("")

                    Else
                        strParameterName = "DIRECTION"
                        strParameterValue = "House$46GunTrench" & strWinter
                        unitX = -3.0
                        unitY = 0.0
                        unitZ = 180.0
                        arrayObjects.Add("House$46GRBoxes")
                        arrayXOffset.Add(-10.21)
                        arrayYOffset.Add(6.37)
                        arrayZOffset.Add(0.0)

                        ' Every remaining ART gun gets the trench and one box stack. A draw below
                        ' 0.3 adds two more objects; otherwise three more are added.
                        If randr < 0.3 Then
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(-7.21)
                            arrayYOffset.Add(-6.37)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46BoxCoverMed" & strWinter)
                            arrayXOffset.Add(-12.91)
                            arrayYOffset.Add(8.5)
                            arrayZOffset.Add(0.0)
                        Else
                            arrayObjects.Add("House$46JuBoxes")
                            arrayXOffset.Add(-6.21)
                            arrayYOffset.Add(-6.37)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(-12.91)
                            arrayYOffset.Add(8.5)
                            arrayZOffset.Add(0.0)
                            arrayObjects.Add("House$46Radio")
                            arrayXOffset.Add(-10.89)
                            arrayYOffset.Add(-8.4)
                            arrayZOffset.Add(0.0)
                        End If
                        arrayObjects.Add("")
                    End If

                Case "VRI"
                    ' "MG" is a plain substring test, so any VRI name containing those letters
                    ' takes this branch. Only draws of 0.85 or above, about 15%, go on to
                    ' placement.
                    If InStr(UCase(strObject), "MG") >= 1 Or InStr(UCase(strObject), "DSHK") >= 1 Or InStr(UCase(strObject), "MAXIME") >= 1 Then
                        If randr < 0.85 Then
                            Exit Sub
                        End If
                        strParameterName = "DIRECTION"
                        strParameterValue = DT_Sandbags_Round
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 0.0
                        arrayObjects.Add("House$46TRBoxes")
                        arrayXOffset.Add(-4.5)
                        arrayYOffset.Add(-0.75)
                        arrayZOffset.Add(0.0)
                        If Rnd() < 0.2 Then
                            arrayObjects.Add("House$46TRBoxes")
                            arrayXOffset.Add(-0.8)
                            arrayYOffset.Add(4.25)
                            arrayZOffset.Add(0.0)
                        End If

                    Else
                        If randr < 0.75 Then
                            Exit Sub
                        End If
                        ' Only the main-object value is written out, so this trench is placed even
                        ' though no parameter name is set here.
                        strParameterValue = "House$46MGTrench"
                        unitX = 0.0
                        unitY = 0.0
                        unitZ = 180.0
                        arrayObjects.Add("House$46TRBoxes")
                        arrayXOffset.Add(-1.5)
                        arrayYOffset.Add(3.75)
                        arrayZOffset.Add(0.0)
                    End If
                    arrayObjects.Add("")

                ' strParameterValue is still Nothing on this path, so no main object is written
                ' and only this one object is placed. The third figure, 120, is its heading.
                Case "VDB", "VNDB"
                    arrayObjects.Add("House$ToiletS_01")
                    arrayXOffset.Add(21.5)
                    arrayYOffset.Add(-13.75)
                    arrayZOffset.Add(120.0)
                    arrayObjects.Add("")

                Case "VAMR"
                    arrayObjects.Add("House$IndustrialFactoryHouse2")
                    arrayXOffset.Add(61.5)
                    arrayYOffset.Add(43.75)
                    arrayZOffset.Add(90.0)
                    arrayObjects.Add("")

                Case Else
                    Exit Sub
            End Select

            ' In Visual Basic, Len of Nothing or of an empty string is 0. Classes and branches
            ' with no main emplacement therefore skip this whole block.
            If Len(strParameterValue) > 0 Then

                ' Names come from the shared counter: if intBuilding is 12, this object is
                ' "12_bld" and the counter moves to 13. The same sequence is continued by the
                ' extra objects below.
                name = CStr(intBuilding) & "_bld"
                ' The angle passed is in radians, found as π·(90 − angle)/180. A converted angle
                ' of 90 gives 0, and an angle of 0 gives π/2. The same expression is used for the
                ' extra objects.
                subRotate2D(unitX, unitY, unitZ, Math.PI * (90 - angle) / 180)

                ' The unit's position is added only after subRotate2D has been called, so the
                ' offsets are taken as relative to the unit rather than to the map.
                unitX = unitX + CDbl(strX)
                unitY = unitY + CDbl(strY)

                ' Each line holds two leading spaces, then the name, the object, the health, x, y
                ' and the heading. All three numbers are passed through strPad.
                strLine = "  " & name & " " & strParameterValue & " " & strUnitHealth & " " & strPad(unitX) & " " & strPad(unitY) & " " & strPad(unitZ) & vbNewLine
                strMissionBuildings = strMissionBuildings & strLine
                intBuilding = intBuilding + 1

                ' Insert Unit name into mapping table for later use
                If (modCfg.User(item).DatabaseProvider = "mysql") And modCfg.User(item).chkUseExtendedInserts Then
                    ' With MySQL extended inserts, each row is only added as a value tuple with a
                    ' trailing comma to the shared strSQLUNM, and no command is run here. In both
                    ' paths, apostrophes in the theatre and mission names are doubled so they stay
                    ' inside the quoted SQL strings.
                    strSQLUNM = strSQLUNM & _
                    "(" & "'" & "INF_HOUSE" & "', " & _
                    "'" & name & "', " & _
                    "'n'" & ", " & _
                    "'" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', " & _
                    "'" & Replace(strThisMissionName, "'", "''") & ".mis'" & "),"
                Else
                    ' Otherwise a separate INSERT is run at once for this object. It uses the
                    ' fixed unit name INF_HOUSE and nationality 'n', and appends ".mis" to the
                    ' mission name.
                    strSQL = _
                    "INSERT INTO Unit_Name_Mapping " & _
                    "(Unit_Name,InGame_Name,Nationality,Theatre,Mission)" & _
                    " VALUES (" & _
                    "'" & "INF_HOUSE" & "', " & _
                        "'" & name & "', " & _
                        "'" & "n" & "', " & _
                        "'" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', " & _
                        "'" & Replace(strThisMissionName, "'", "''") & ".mis'" & _
                    ")"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            End If

            ' The upper bound Count − 2 stops before the empty end entry. When the name list holds
            ' only that entry, the bound is −1 and the loop does not run.
            For count = 0 To arrayObjects.Count - 2 Step 1
                name = CStr(intBuilding) & "_bld"

                ' Translate object rotation and position from DT to FB coordinates
                subRotate2D(arrayXOffset(count), arrayYOffset(count), arrayZOffset(count), Math.PI * (90 - angle) / 180)

                ' The stored offsets are overwritten in place with map positions, after
                ' subRotate2D has been called on them, so each list entry is used once and then
                ' left holding the final value.
                arrayXOffset(count) = arrayXOffset(count) + CDbl(strX)
                arrayYOffset(count) = arrayYOffset(count) + CDbl(strY)
                ' The heading written here is the stored z entry after subRotate2D has been called
                ' on it. It is not offset by the unit's position the way x and y are.
                strLine = "  " & name & " " & arrayObjects(count) & " " & strUnitHealth & " " & strPad(CDbl(arrayXOffset(count))) & " " & strPad(CDbl(arrayYOffset(count))) & " " & strPad(CDbl(arrayZOffset(count))) & vbNewLine
                strMissionBuildings = strMissionBuildings & strLine

                ' The counter goes up once per written object, so every line from this routine
                ' gets a different number.
                intBuilding = intBuilding + 1

                ' Insert Unit name into mapping table for later use
                If (modCfg.User(item).DatabaseProvider = "mysql") And modCfg.User(item).chkUseExtendedInserts Then
                    ' This builds the same tuple as for the main object, so both kinds of object
                    ' end up in the mapping under the same INF_HOUSE unit name.
                    strSQLUNM = strSQLUNM & _
                    "(" & "'" & "INF_HOUSE" & "', " & _
                        "'" & name & "', " & _
                        "'" & "n" & "', " & _
                        "'" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', " & _
                        "'" & Replace(strThisMissionName, "'", "''") & ".mis'" & "),"
                Else
                    strSQL = _
                    "INSERT INTO Unit_Name_Mapping " & _
                    "(Unit_Name,InGame_Name,Nationality,Theatre,Mission)" & _
                    " VALUES (" & _
                    "'" & "INF_HOUSE" & "', " & _
                        "'" & name & "', " & _
                        "'" & "n" & "', " & _
                        "'" & Replace(modCfg.User(item).TxtTheatre, "'", "''") & "', " & _
                        "'" & Replace(strThisMissionName, "'", "''") & ".mis'" & _
                    ")"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            Next

Proc_Exit:
            Exit Sub

        Catch ex As Exception
            ' The message gives the routine's name with the error number and description, so the
            ' source of the failure can be found from the dialog.
            Call MessageBox("basMissionBuilder.subPlaceArtilleryFurniture: " & CStr(Err.Number) & " " & Err.Description, vbCritical)
        End Try
    End Sub

End Module
