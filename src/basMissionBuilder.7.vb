Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module basMissionBuilder
	
    Private Sub subSubtractIdleUse(ByVal item As Integer, ByVal strGroup As String, ByVal strNation As String, ByVal strClass As String, ByVal strTransportingGroup As String, ByVal intQuantity As Integer, ByVal strX As String, ByVal strY As String, ByVal intIdleUse As Integer, ByVal intFuelRemaining As Integer)
        '********
        '* this subroutine adjusts idle airborne aircraft fuel or the air units supply
        '* the strTransportingGroup is "Independent" for aircraft
        '* dblIdleFuelUse = intTime * sngHourlyFuelUse * intQuantity
        Dim intLocation As Integer
        Dim rs As New Recordset
        Dim strSQL, strBase As String
        Try
            If strTransportingGroup <> "Independent" Then
                ' Units carried by another group charge the transporter's fuel. The charge is
                ' quantity times idle use, so 4 x 25 removes 100.
                strSQL = "UPDATE ObjMissionData SET Fuel = Fuel - " & CStr(intQuantity * intIdleUse) & " WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND Obj_Group_Name = '" & strSQLquote(strTransportingGroup) & "';"
                Call ExecuteDBCommand(item, strSQL, True)
            Else 'independent aircraft
                ' Class codes starting with "P" are aircraft and draw idle fuel from the nearest
                ' airbase.
                If VB.Left(strClass, 1) = "P" Then 'idle planes subtract fuel from their base
                    strBase = strAirbaseName(item, strThisMap, CDbl(strX), CDbl(strY), intLocation)
                    ' A positive location selects that airbase's holding. Otherwise the map's
                    ' off-map reserve pays.
                    If intLocation > 0 Then 'subtract from airbase fuel holding
                        strSQL = "UPDATE Airbases SET Fuel_Holding = Fuel_Holding - " & CStr(intQuantity * intIdleUse) & " WHERE Map = '" & strSQLquote(strThisMap) & "' AND Airbase_Name = '" & strSQLquote(strBase) & "';"
                    Else 'from off-map suply
                        ' Allied reserves are the default. Nation "G", in either case, switches
                        ' the charge to the Axis reserve.
                        strSQL = "UPDATE OffMap_Supply_Reserves SET Allied_OffMap_Reserves = Allied_OffMap_Reserves - " & CStr(intQuantity * intIdleUse) & " WHERE Map = '" & strSQLquote(strThisMap) & "';"
                        If UCase(strNation) = "G" Then
                            strSQL = "UPDATE OffMap_Supply_Reserves SET Axis_OffMap_Reserves = Axis_OffMap_Reserves - " & CStr(intQuantity * intIdleUse) & " WHERE Map = '" & strSQLquote(strThisMap) & "';"
                        End If
                    End If
                    Call ExecuteDBCommand(item, strSQL, True)
                Else 'file ships  as needed
                    ' Ships get their remaining fuel written directly rather than having idle use
                    ' subtracted.
                    strSQL = "UPDATE ObjMissionData SET Fuel = " & CStr(intFuelRemaining) & " WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND Obj_Group_Name = '" & strSQLquote(strGroup) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            End If
        Catch ex As System.Exception
            ' Errors are reported and not rethrown, so the caller carries on with the next unit.
            Call MessageBox("basMissionBuilder.subSubtractIdleUse: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub subUpdateParkedAircraftRecon(ByVal item As Integer, ByVal intDuration As Integer)
        '* this subroutine uses a parked aircraft self recon to analyze recon points for an aircraft that remains on it's airbase for the duration of the action period
        Dim strSQL As String
        Dim rs As New Recordset
        Try
            If CS_Dynamic_Reconnaissance = 1 Then
                ' The prefix match on the group name plus the _Static filter means only units
                ' placed as static objects get self recon.
                strSQL = "SELECT * FROM Unit_Name_Mapping WHERE Mission = '" & strSQLquote(strLastMissionName) & "' AND " & _
                            "Unit_Name LIKE '" & strSQLquote(rsUnits.Fields("Obj_Group_Name").Value) & "%' AND " & _
                            "InStr(InGame_Name,'_Static') > 0 "
                Call openDBRecordset(item, rs, strSQL)
                If Not rs.EOF Then
                    ' The start position is passed as both first and last point, so the observer
                    ' separation is zero. Every recon point is then measured from the parked
                    ' position over the window 0 to intDuration.
                    Call subAnalyzeEnemyReconPoint(item, 0, intDuration, CStr(rsUnits.Fields("Start_X_Axis").Value), CStr(rsUnits.Fields("Start_Y_Axis").Value), CStr(rsUnits.Fields("Start_X_Axis").Value), CStr(rsUnits.Fields("Start_Y_Axis").Value))
                End If
                rs.Close()
            End If
        Catch ex As System.Exception
            Call MessageBox("basMissionBuilder.subUpdateParkedAircraftRecon: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub

    Private Sub subAnalyzeEnemyReconPoint(ByVal item As Integer, ByVal intFirstTime As Integer, ByVal intLastTime As Integer, ByVal strXFirst As String, ByVal strYFirst As String, ByVal strXLast As String, ByVal strYLast As String)
        '******
        '* This subroutine processes recon point strings for enemy at-sea units identified by this side to set the recon parameter in the ObjMissionData
        '* A normal recon point report supplies the time at which an enemy was sighted for 2 significant values of time during the mission.  The routine needs the
        '* intFirstTime and intLastTime option values to specify the fraction of duration used to interpolate the enemy position at the recon event.  In most cases,
        '* these will be zero and the duration of the mission.  In the case of a parked aircraft airmissile, the first time will be zero and the last time will be the action period
        Dim dblEnemySpeed, dblEnemySeparation, dblObserverSeparation, dblCloudTransmission, dblDaylightTransmission, dblReconRange As Double
        Dim intReconGain, intLastRecon, intThreshold, i As Integer
        Dim rs As New Recordset
        Dim rs2 As New Recordset
        Dim rs3 As New Recordset
        Dim strLocation, strSQL, strType, strPilot, strClass, thisEvent, strCurrentClimate, strEventDescr, strMsg, strAlign, strOwn As String
        Try
            '* enable a simple switch from parametric to the dynamic mechanism
            If CS_Dynamic_Reconnaissance = 1 Then
                strAlign = rsUnits.Fields("Obj_Nationality").Value
                ' The distance the observed unit moved between its first and last positions. The
                ' enemy position is interpolated along this track.
                dblObserverSeparation = dblGetDistance(strXFirst, strYFirst, strXLast, strYLast)
                strSQL = "SELECT * FROM Mission_Recon WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' " & _
                    "AND Recon_Success = 1"
                ' rsReconPoints is module level and is reopened and closed by each call.
                Call openDBRecordset(item, rsReconPoints, strSQL)
                Do While Not rsReconPoints.EOF
                    'reduce each recon point to an equivalent gain
                    If UCase(rsReconPoints.Fields("Nationality").Value) <> UCase(strAlign) _
                    And rsReconPoints.Fields("Recon_ETA").Value >= intFirstTime _
                    And rsReconPoints.Fields("Recon_ETA").Value <= intLastTime Then
                        dblReconRange = dblReconRadius(rsReconPoints.Fields("Recon_Alt").Value) 'range of a single recon point
                        'adjust range of detection for PSE aircraft
                        strSQL = "SELECT Object_Specifications.Object_Class " & _
                            "FROM Object_Specifications, ObjMissionData WHERE " & _
                            "ObjMissionData.Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND " & _
                            "ObjMissionData.Obj_Group_Name = '" & strSQLquote(rsReconPoints.Fields("Recon_Unit").Value) & "' AND " & _
                            "ObjMissionData.Obj_Type=Object_Specifications.Object_Type"
                        Call openDBRecordset(item, rs3, strSQL)
                        If Not rs3.EOF Then
                            Select Case rs3.Fields("Object_Class").Value
                                Case "PSE"
                                    ' PSE recon aircraft see three times as far.
                                    dblReconRange = 3 * dblReconRange
                            End Select
                        End If
                        rs3.Close()
                        'position of enemy at the recon event
                        dblEnemySeparation = dblObserverSeparation * CDbl(rsReconPoints.Fields("Recon_ETA").Value - intFirstTime) / (intLastTime - intFirstTime)
                        Call subFindLocation(dblEnemySeparation, strXFirst, strYFirst, strXLast, strYLast, strLocation, strPilot)
                        ' dblEnemySpeed holds the distance from the interpolated enemy position to
                        ' the recon point. That distance is then compared against the recon range.
                        dblEnemySpeed = CDbl(dblGetDistance(strLocation, strPilot, rsReconPoints.Fields("Recon_X").Value, rsReconPoints.Fields("Recon_Y").Value))
                        'has the recon point been observed?
                        If dblEnemySpeed <= dblReconRange Then
                            intReconGain = getReconIncrementFromAir(dblEnemySpeed, rsReconPoints.Fields("Recon_Alt").Value)
                            strSQL = "SELECT * FROM ObjMissionData WHERE Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND " & _
                                "Obj_Group_Name = '" & strSQLquote(rsUnits.Fields("Obj_Group_Name").Value) & "'"
                            Call openDBRecordset(item, rs, strSQL)
                            ' The previous percent is read before the update because the threshold
                            ' test below needs the starting value.
                            intLastRecon = rs.Fields("Recon_Percent").Value
                            ' The sum is capped at 100 here and floored at 0 when written.
                            intThreshold = CInt(Min(100, intLastRecon + intReconGain)) 'should never exceed 100%
                            rs.Close()
                            strSQL = "UPDATE ObjMissionData SET Recon_Percent = " & CStr(Math.Max(0, intThreshold)) & " WHERE " & _
                                "Mission_Name = '" & strSQLquote(strLastMissionName) & "' AND " & _
                                "Obj_Group_Name = '" & strSQLquote(rsUnits.Fields("Obj_Group_Name").Value) & "'"
                            Call ExecuteDBCommand(item, strSQL, True)
                            '* record the campaign detection event if it crosses a threshold
                            strEventDescr = strReconThresholdEvent(intLastRecon, intReconGain)
                            If strEventDescr <> RECONNOTHRESHOLD Then
                                'pilot name
                                strOwn = strGetPilotByAircraft(rsReconPoints.Fields("Recon_Unit").Value & "0")
                                If strOwn = "AI" Then
                                    strOwn = " flight "
                                Else
                                    strOwn = " pilot " & strOwn & " of "
                                End If
                                'build message
                                strType = DT2SN(dtLastMissionStart)
                                strClass = Format(DateAdd(DateInterval.Second, CDbl(rsReconPoints.Fields("Recon_ETA").Value), dtLastMissionStart), "dd MMM yyyy HH:mm:ss")
                                strMsg = "Photo at " & strClass & " :: " & strAlignment(rsReconPoints.Fields("Nationality").Value) & strOwn & Affiliation(item, rsReconPoints.Fields("Recon_Unit").Value, "P", rsReconPoints.Fields("Nationality").Value) & " gained " & strEventDescr & " on " & strReconID(Math.Max(0, intThreshold)) & " near location (" & Math.Round(rsReconPoints.Fields("Recon_X").Value) & ", " & Math.Round(rsReconPoints.Fields("Recon_Y").Value) & ")."
                                ' The notice text is cut to 254 characters.
                                Call subTrackCampaignNotice(item, strThisMissionMap, strType, rsReconPoints.Fields("Nationality").Value, Left(strMsg, 254))
                            End If
                        End If
                    End If
                    rsReconPoints.MoveNext()
                Loop
                rsReconPoints.Close()
            End If
        Catch ex As System.Exception
            Call MessageBox("basMissionBuilder.subAnalyzeEnemyReconPoint: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Sub
	
	Private Function strReconThresholdEvent(ByVal intStartRecon As Integer, ByVal intReconGain As Integer) As String
		'******
		'* function returns an event string for thresholds passed by dynamic recon accumulation, if any
		Try
			strReconThresholdEvent = RECONNOTHRESHOLD
			' Only a crossing of RECONTHRESHOLDFULLID returns RECONAFFILIATION. The lower
			' crossings and a start already past full ID return RECONNOTHRESHOLD, so no notice is
			' posted for them. For example, with full ID at 70, a start of 60 and gain 15 reaches
			' 75 and crosses.
			If intStartRecon > RECONTHRESHOLDFULLID Then
				strReconThresholdEvent = RECONNOTHRESHOLD
			ElseIf intStartRecon < RECONTHRESHOLDFULLID And intStartRecon + intReconGain >= RECONTHRESHOLDFULLID Then
				strReconThresholdEvent = RECONAFFILIATION
			ElseIf intStartRecon < RECONTHRESHOLDNOID And intStartRecon + intReconGain >= RECONTHRESHOLDNOID Then
				strReconThresholdEvent = RECONNOTHRESHOLD
			ElseIf intStartRecon < RECONTHRESHOLDNOTARGET And intStartRecon + intReconGain >= RECONTHRESHOLDNOTARGET Then
				strReconThresholdEvent = RECONNOTHRESHOLD
			End If
		Catch ex As System.Exception
			Call MessageBox("basMissionBuilder.strReconThresholdEvent: " & Err.Number & " " & Err.Description, 16)
		End Try
	End Function
	
	Private Function strReconID(ByVal intRecon As Integer) As String
		'******
		'* function returns a string detailing the currently identifiable enemy wing or FPQ corp
		Dim intPuncLocation As Integer
		Dim strUnit, strAlign, strClass, strCore, strGroup, strType As String
		Dim intQuantity As Integer
		Dim strGroupName As String
		Try
			'* determine the name for the airborne (or at sea) plane at this recon event
			If rsUnits.EOF Then
				strReconID = "an enemy unit"
				Exit Function
			End If
			strUnit = rsUnits.Fields("Unit_Name").Value
			strAlign = rsUnits.Fields("Obj_Nationality").Value
			strClass = rsUnits.Fields("Object_Class").Value
			Select Case VB.Left(strClass, 1)
				Case "S"
					strType = "naval"
				Case "P"
					strType = "air"
				Case Else
					strType = "ground"
			End Select
			strGroup = rsUnits.Fields("Role_Description").Value
			'remove ugly text from role description
			intPuncLocation = InStr(strGroup, ":")
			If intPuncLocation > 0 Then
				' Keeps only the text after the first colon, so "CAP: Fighter Sweep" becomes
				' "fighter sweep".
				strGroup = LCase(Trim(Mid(strGroup, intPuncLocation + 1)))
			Else
				strGroup = LCase(strGroup)
			End If
			intQuantity = rsUnits.Fields("Quantity").Value
			' Nation "G", in either case, selects the Axis names.
			If UCase(strAlign) = "G" Then
				strGroupName = rsUnits.Fields("Verbose_Names_Axis").Value
			Else
				strGroupName = rsUnits.Fields("Verbose_Names_Allies").Value
			End If
			'* ID based on the given recon detection threshold value
			Select Case intRecon
				Case Is >= RECONTHRESHOLDFULLID
					strReconID = "enemy " & strGroup & " unit " & strUnit & " (" & intQuantity & " x " & strGroupName & ")"
				Case Is >= RECONTHRESHOLDNOID
					strReconID = "an enemy " & strGroup & " unit (" & strGroupName & ")"
				Case Else
					strReconID = "an unidentified enemy " & strType & " unit"
			End Select
			' The text is encoded because it is embedded in a notice message.
			strReconID = strEncodeQ(strReconID)
		Catch ex As System.Exception
			Call MessageBox("basMissionBuilder.strReconID: " & Err.Number & " " & Err.Description, 16)
		End Try
	End Function
	
	Private Function dblReconRadius(ByVal dblAltitude As Double) As Double
		'*****
		'* the capability of detecting enemy units is determined by the altitude by which such detection occurs
		Try
			' The radius scales linearly with altitude, clamped between the minimum and maximum
			' radius. For example, scale 2 at altitude 1000 gives 2000 before clamping.
			dblReconRadius = Max(dblMinReconRadius, Min(dblMaxReconRadius, dblReconRadiusScale * dblAltitude))
		Catch ex As System.Exception
            Call MessageBox("basMissionBuilder.dblReconRadius: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Function

    Private Function getReconIncrementFromAir(ByVal dblSeparation As Double, ByVal dblReconAltitude As Double) As Integer
        '******
        '* compute reconnaissance effectiveness factor based on currently accepted altitude, visibility and cloudbase
        Dim dblSeparationFactor, dblAlt, dblVisibility, dblCloud, dblDaylight, dblTemp As Double
        Try
            'distnace from recon point has a liner relationship 1 at point of plane to 0.5 at perifery
            dblSeparationFactor = 1 - 0.5 * dblSeparation / dblReconRadius(dblReconAltitude)
            'altitude has an exponential relationship
            dblAlt = Math.Exp(-0.2 * (dblReconAltitude - dblMinReconAltitude) / (dblMaxReconAltitude - dblMinReconAltitude))
            'visibility relationship is exponential
            dblVisibility = Math.Exp(-CDbl(intVisibility) / 5)
            'cloud-base value reduces recon effectiveness, only if vis is past unlimited setting
            dblCloud = 1
            If dblReconAltitude > intCloudBase And intVisibility > 2 Then
                dblCloud = 0.75
            End If
            'effectiveness of camera in night conditions is significantly reduced
            dblDaylight = 1
            If Not isDaylight Then
                dblDaylight = 0.3
            End If
            ' For example, a maximum gain of 40 with only the altitude factor 0.82 below 1 gives
            ' 32.8, which rounds to 33.
            dblTemp = intMaximumReconGain * dblSeparationFactor * dblAlt * dblVisibility * dblCloud * dblDaylight
            getReconIncrementFromAir = Math.Max(0, CInt(dblTemp))
        Catch ex As System.Exception
            Call MessageBox("basMissionBuilder.getReconIncrementFromAir: " & Err.Number & " " & Err.Description, 16)
        End Try
    End Function
	
	Private Sub subUpdateBridgeDamageFromEvents(ByVal item As Integer)
		'******
		'* This subroutine updates the destroyed bridge structures based upon recorded FalconEngine events
		'* The old CS-DICE had the AI attack damaged bridges and this totally messed-up the attack routines
		'* rather than addressing that problem directly it will be solved by having the groudn attack module record the event, but the result will be abstracted at this level.
		Dim rs As New Recordset
		Dim strEvent As String
		Try
			strEvent = "SELECT * FROM ActionData WHERE " & _
				"((Mission = '" & strSQLquote(strLastMissionName) & "')) AND " & _
				"((Obj1 LIKE 'Bridge%'))"
			Call openDBRecordset(item, rs, strEvent)
			Do While Not rs.EOF
				'* update the destroyed bridge structure
				strEvent = "UPDATE Bridges SET Obj_State = 100 " & _
				  "WHERE ((Map = '" & strSQLquote(strThisMissionMap) & "')) AND ((Obj_Name = " & CInt(rs.Fields("Obj1").Value.SubString(6)) & ")" & _
				  ")"
				Call ExecuteDBCommand(item, strEvent, True)
				rs.MoveNext()
			Loop
			rs.Close()
		Catch ex As System.Exception
			Call MessageBox("basMissionBuilder.subUpdateBridgeDamageFromEvents: " & Err.Number & " " & Err.Description, 16)
		End Try
	End Sub
End Module
