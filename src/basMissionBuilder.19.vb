Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module basMissionBuilder
    'UPGRADE_NOTE: Declaration of variable strLastMissionName was moved to module scope. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0979EAE7-D4C4-41C9-AA24-BA4FFF255DC0"'
    'UPGRADE_NOTE: Declaration of variable strThisMissionMap was moved to module scope. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0979EAE7-D4C4-41C9-AA24-BA4FFF255DC0"'
    'UPGRADE_NOTE: Declaration of variable rsUnits was moved to module scope. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0979EAE7-D4C4-41C9-AA24-BA4FFF255DC0"'

    Sub subFindLocation(ByVal dblDisplacement As Double, ByVal X1 As String, ByVal Y1 As String, _
                        ByVal X2 As String, ByVal Y2 As String, _
                        ByRef X As String, ByRef Y As String)
        ' NOTE: THIS IS A DUPLICATE CODE FROM ipw_3D_2D.bas. USED TO AVOID
        ' CIRCULAR REFERENCE BETWEEN THOSE MODULES.
        Dim rad As Double

        Try
            ' Determine if there is no displacement on the line.
            If (Math.Abs(CDbl(X1) - CDbl(X2)) < 1 And Math.Abs(CDbl(Y1) - CDbl(Y2)) < 1) Or _
               dblDisplacement < 1 Then
                ' Segments shorter than 1 unit on both axes, and displacements under 1, return the
                ' start point as given.
                X = X1
                Y = Y1
                Exit Sub
            End If

            ' Handle special cases first to avoid divide by zero and overflow expressions.
            If X1 = X2 And CDbl(Y2) > CDbl(Y1) Then
                ' The axis-aligned tests compare the coordinate strings, so "5" and "5.0" are not
                ' treated as equal here.
                rad = Math.PI / 2
            ElseIf X1 = X2 And CDbl(Y2) < CDbl(Y1) Then
                rad = -Math.PI / 2
            ElseIf Y1 = Y2 And CDbl(X2) > CDbl(X1) Then
                rad = 0
            ElseIf Y1 = Y2 And CDbl(X2) < CDbl(X1) Then
                rad = -Math.PI
            ElseIf X1 = X2 And Y1 = Y2 Then
                MsgBox("basMissionBuilder.subFindLocation: zero length line segment!")
            Else
                ' Atan2 uses the signs of both differences, so the heading is right in every
                ' quadrant. Example: (0,0) toward (300,400) with displacement 100 gives X = 60, Y
                ' = 80.
                rad = Math.Atan2(CDbl(Y2) - CDbl(Y1), CDbl(X2) - CDbl(X1))
            End If

            ' The displacement is not limited to the segment length, so the point can land beyond
            ' (X2,Y2). Results are rounded to 2 decimals.
            X = strPad(Math.Round(CDbl(X1) + dblDisplacement * Math.Cos(rad), 2))
            Y = strPad(Math.Round(CDbl(Y1) + dblDisplacement * Math.Sin(rad), 2))
        Catch ex As Exception
            MessageBox("basMissionBuilder.subFindLocation: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    ' Subroutine to calculate unit's ending strength and create an action
    ' in ActionData for the unit where or how the losses occurred.
    Sub subAllocateLosses(ByVal item As Integer, ByRef intUnitStrength As Integer)
        Dim X1, Y1 As Double
        Dim rsLosses, rsDispositions As New ADODB.Recordset
        Dim strSuccessfulAttacker, strEvent As String
        Dim strDateLC As String
        Dim strSQL As String

        Try
            ' Restore location to each obj*'s original start point since
            ' this routine is called prior to any locations changing.
            intUnitStrength = rsUnits.Fields("Quantity").Value
            ' If no loss rows are found, these start coordinates are what a zero-strength unit is
            ' written back with.
            X1 = rsUnits.Fields("Start_X_Axis").Value
            Y1 = rsUnits.Fields("Start_Y_Axis").Value

            ' Adjust the unit's ending strength based on destroyed elements
            ' reported in the AAR.
            strSQL = "SELECT * FROM ActionData WHERE Mission = '" & _
                        Replace(strLastMissionName, "'", "''") & "' AND " & _
                        "Obj1Group = '" & Replace("" & rsUnits.Fields("Obj_Group_Name").Value, "'", "''") & "' AND " & _
                        "(Event = 'destroyed by' OR Event = 'shot down by' OR " & _
                        "Event = 'crashed' OR Event = 'killed' OR Event = 'sunk' OR Event = 'sank')"
            ' Each matching AAR row counts as one lost element. The event, attacker, time and
            ' position are overwritten on every pass, so only the last row returned is kept for
            ' the destroy update.
            openDBRecordset(item, rsLosses, strSQL)
            Do While Not rsLosses.EOF
                intUnitStrength = intUnitStrength - 1

                strEvent = rsLosses.Fields("Event").Value
                strSuccessfulAttacker = rsLosses.Fields("Obj2").Value
                strDateLC = rsLosses.Fields("EventTime").Value
                X1 = rsLosses.Fields("X_Axis").Value
                Y1 = rsLosses.Fields("Y_Axis").Value
                rsLosses.MoveNext()
            Loop

            ' Close the recordset.
            rsLosses.Close()

            ' Adjust the unit's ending strength based on prior losses by this
            ' unit reported in an OMD.
            strSQL = "SELECT * FROM ObjMissionDisposition WHERE Mission = '" & _
                        Replace(strLastMissionName, "'", "''") & "' AND " & _
                        "ObjGroup = '" & Replace("" & rsUnits.Fields("Obj_Group_Name").Value, "'", "''") & "' AND " & _
                        "(Disposition = 'destroyed by' OR Disposition = 'shot down by' OR " & _
                        "Disposition = 'crashed' OR Disposition = 'sunk' OR Disposition = 'sank')"
            ' These rows are read after the AAR rows, so if any exist their last row replaces the
            ' AAR event, time and position. The attacker is always recorded as "landscape", and
            ' 'killed' is not counted here.
            openDBRecordset(item, rsDispositions, strSQL)
            Do While Not rsDispositions.EOF
                intUnitStrength = intUnitStrength - 1

                strEvent = rsDispositions.Fields("Disposition").Value
                strSuccessfulAttacker = "landscape"
                strDateLC = rsDispositions.Fields("EventTime").Value
                X1 = rsDispositions.Fields("X_Axis").Value
                Y1 = rsDispositions.Fields("Y_Axis").Value
                rsDispositions.MoveNext()
            Loop

            ' Close the ObjMissionDisposition recordset.
            rsDispositions.Close()

            ' Update ending unit strength.
            intUnitStrength = Max(0, intUnitStrength)
            ' A destroyed unit is moved to the position of its last recorded loss, and its fuel
            ' and freight fuel are zeroed with its quantity.
            If intUnitStrength = 0 Then
                ' Destroy this unit.
                strSQL = "UPDATE ObjMissionData SET Start_X_Axis = " & CStr(X1) & ", " & _
                            "Start_Y_Axis = " & CStr(Y1) & ", " & _
                            "Quantity = 0, Fuel = 0, Fuel_Freight = 0 " & _
                            "WHERE Obj_Group_Name = '" & Replace("" & rsUnits.Fields("Obj_Group_Name").Value, "'", "''") & "' AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                ExecuteDBCommand(item, strSQL, True)

                ' This is also handled by Destroyed Unit Management in subDestroyFreight.
                ' Restoring here as some destroy messages are getting lost otherwise.
                ' Targeting mixed formations can leave freight on board despite the unit's destruction.
                If rsUnits.Fields("Transport_Capacity").Value > 0 Then
                    ' Freight is destroyed only for units that can carry it, using the last loss's
                    ' event, attacker, time and position.
                    subDestroyFreight(item, rsUnits.Fields("Obj_Group_Name").Value, X1, Y1, strEvent, strSuccessfulAttacker, strLastMissionName, strDateLC, 1)
                End If
            Else
                ' Update unit strength.
                If intUnitStrength < rsUnits.Fields("Quantity").Value Then
                    ' Strength is clamped at 0 and only ever decreases, so this writes only when
                    ' at least one loss was counted; an unchanged unit's row is left untouched.
                    strSQL = "UPDATE ObjMissionData SET Quantity = " & CStr(intUnitStrength) & " " & _
                                "WHERE Obj_Group_Name = '" & Replace("" & rsUnits.Fields("Obj_Group_Name").Value, "'", "''") & "' AND " & _
                                "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
                    ExecuteDBCommand(item, strSQL, True)
                End If
            End If

            ' The morale check runs for both destroyed and surviving transmitters; it gets the
            ' position of the last loss, or the start point if there were none.
            If CS_Track_Fuel_Consumption = 1 And rsUnits.Fields("Object_Class").Value = "VAMR" Then
                subAMRMoraleCheck(item, intUnitStrength, X1, Y1)
            End If
        Catch ex As Exception
            MessageBox("basMissionBuilder.subAllocateLosses: " & Err.Number & " " & Err.Description, 16)
        Finally
            If rsLosses IsNot Nothing AndAlso rsLosses.State > 0 Then rsLosses.Close()
            If rsDispositions IsNot Nothing AndAlso rsDispositions.State > 0 Then rsDispositions.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one UPDATE template with ZZZZ for the morale step and MMMM for its bound, then fills
    ''' them in. Only units of the transmitter's nationality in this mission whose start point is
    ''' within the straight-line radius are changed.
    ''' </summary>
    Private Sub subAMRMoraleCheck(ByVal item As Integer, ByVal intUnitStrength As Integer, ByVal dblX As Double, ByVal dblY As Double)
        Dim strSQL, strShortAMRMessage As String
        Dim dblMoraleThreshold, MoraleChangeProbability, dblRndNum As Double
        Dim my_rs As New ADODB.Recordset
        Dim bolUpdated As Boolean

        ' Establish parameters.
        dblMoraleThreshold = 100000  ' Meters.
        ' A surviving transmitter has a 1 in 10 chance per check of lifting morale, drawn from
        ' Rnd().
        MoraleChangeProbability = 0.1

        Try
            bolUpdated = False

            ' The provider must match "mysql" or "msaccess" exactly, because the two dialects need
            ' different square-root and power syntax.
            If User(item).DatabaseProvider = "mysql" Then
                ' MySQL.
                strSQL = "UPDATE ObjMissionData SET Morale=MoraleZZZZ WHERE Sqrt(POWER(Start_X_Axis - " & CStr(dblX) & ",2) + " & _
                            "POWER(Start_Y_Axis - " & CStr(dblY) & ",2)) <" & _
                            Format(dblMoraleThreshold, "#######.0") & " AND " & _
                            "Obj_Nationality = '" & Replace("" & rsUnits.Fields("Obj_Nationality").Value, "'", "''") & "' AND " & _
                            "MoraleMMMM AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
            ElseIf User(item).DatabaseProvider = "msaccess" Then
                ' Access.
                strSQL = "UPDATE ObjMissionData SET Morale=MoraleZZZZ WHERE Sqr((Start_X_Axis - " & CStr(dblX) & ")^2 + " & _
                            "(Start_Y_Axis - " & CStr(dblY) & ")^2) <" & _
                            Format(dblMoraleThreshold, "#######.0") & " AND " & _
                            "Obj_Nationality = '" & Replace("" & rsUnits.Fields("Obj_Nationality").Value, "'", "''") & "' AND " & _
                            "MoraleMMMM AND " & _
                            "Mission_Name = '" & Replace(strLastMissionName, "'", "''") & "'"
            End If

            ' What if obj can target AMRs and the enemy destroys all AMRs for the
            ' purpose of decreasing the morale of allied units in range of the AMRs?
            If intUnitStrength = 0 Then
                ' Destruction lowers morale by 1 only for units above MORALE_DESPERATE, so a unit
                ' already at that level is not lowered further.
                strSQL = Replace(strSQL, "ZZZZ", "-1")

                strSQL = Replace(strSQL, "MMMM", ">" & MORALE_DESPERATE)
                bolUpdated = True

                ' Nationality "R" takes the Allies verbose name and every other value takes the
                ' Axis name. The 100000 m radius is shown as "100.0 km".
                If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
                    ' Russian text.
                    strShortAMRMessage = "Destruction of radio broadcaster " & rsUnits.Fields("Unit_Name").Value & " (" & rsUnits.Fields("Verbose_Names_Allies").Value & _
                                            ") has reduced combat forces morale within " & Format(dblMoraleThreshold / 1000, "#######.0") & " km of the transmitter."
                Else
                    ' Generic mode is AXIS.
                    strShortAMRMessage = "Destruction of radio broadcaster " & rsUnits.Fields("Unit_Name").Value & " (" & rsUnits.Fields("Verbose_Names_Axis").Value & _
                                            ") has reduced combat forces morale within " & Format(dblMoraleThreshold / 1000, "#######.0") & " km of the transmitter."
                End If
                ' Send OMS campaign event notification to the opposing player(s).
                subCampaignNotice(item, strThisMissionMap, strLastMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, strShortAMRMessage)
            Else
                dblRndNum = Rnd()

                If dblRndNum < MoraleChangeProbability Then
                    ' AMR has survived to continue its broadcast and boost morale further.
                    strSQL = Replace(strSQL, "ZZZZ", "+1")

                    ' The lift is capped the same way: only units below MORALE_EXCELLENT gain 1.
                    strSQL = Replace(strSQL, "MMMM", "<" & MORALE_EXCELLENT)
                    bolUpdated = True

                    If UCase(rsUnits.Fields("Obj_Nationality").Value) = "R" Then
                        ' Russian text.
                        strShortAMRMessage = "Public radio broadcasts by " & rsUnits.Fields("Unit_Name").Value & " (" & rsUnits.Fields("Verbose_Names_Allies").Value & _
                            ") have lifted combat forces morale within " & Format(dblMoraleThreshold / 1000, "#######.0") & " km of the transmitter."
                    Else
                        ' Generic mode is AXIS.
                        strShortAMRMessage = "Public radio broadcasts by " & rsUnits.Fields("Unit_Name").Value & " (" & rsUnits.Fields("Verbose_Names_Axis").Value & _
                            ") have lifted combat forces morale within " & Format(dblMoraleThreshold / 1000, "#######.0") & " km of the transmitter."
                    End If
                    ' Send OMS campaign event notification to the opposing player(s).
                    subCampaignNotice(item, strThisMissionMap, strLastMissionSequenceNumber, rsUnits.Fields("Obj_Nationality").Value, strShortAMRMessage)
                End If
            End If

            ' The command runs only after both placeholders have been replaced; without a
            ' replacement the template still holds ZZZZ and MMMM and would not be valid SQL.
            If bolUpdated Then ExecuteDBCommand(item, strSQL, True)
        Catch ex As Exception
            MessageBox("basMissionBuilder.subAMRMoraleCheck: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

End Module
