' Edits two text forms of a mission: a CRLF-separated waypoint list, trimmed when a flight aborts,
' and the shared strActiveAirbases string of name:nation:flag^ entries. The airbase routine finds
' the Airbases row on strThisMissionMap whose landing or takeoff point matches the coordinates,
' then adds or updates that base's entry. Both routines show any error in a message box and do not
' rethrow.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module basMissionBuilder
	
    Private Sub subMakeAbortingMission(ByRef strFlightWaypoints As String, ByVal isAborting As Boolean)
		'PURPOSE: Replaces all waypoint actions (other than
		'the first waypoint and last waypoint) with NORMFLY if the
		'flight has aborted
		Dim strFlightWaypointArray() As String
		Dim strTemp As String
		Dim i As Integer
		
		Try
			
			If Not isAborting Then Exit Sub
			
			strFlightWaypointArray = Split(strFlightWaypoints, "" & vbCrLf)
			
			strTemp = ""
			
			' With a list ending in CRLF, Split leaves an empty last element, so six lines give
			' UBound 6 and a bound of Min(4, 5) - 1 = 3; only the first four lines are kept, with
			' GATTACK changed to NORMFLY.
			For i = 0 To System.Math.Min(4, UBound(strFlightWaypointArray) - LBound(strFlightWaypointArray) - 1) - 1
				
				strTemp = strTemp & Replace(strFlightWaypointArray(i), "GATTACK", "NORMFLY") & vbCrLf
				
			Next i
			
			'Add the landing waypoint
			strTemp = strTemp & strFlightWaypointArray(UBound(strFlightWaypointArray) - LBound(strFlightWaypointArray) - 1) & vbCrLf
			
			strFlightWaypoints = strTemp
			
		Catch ex As Exception
			Call MessageBox("basMissionBuilder.subMakeAbortingMission: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		End Try
		
    End Sub

    Private Sub subAddActiveAirbase(ByVal item As Integer, ByVal dblX As Double, ByVal dblY As Double, ByVal strNation As String, ByVal isMissionScheduled As Boolean)
		
		Dim rsUnitTypes As New Recordset
		Dim strText As String
		Dim intPos As Integer
		Dim strSQL As String
		Dim strSearchText As String
		
		Try
			
			strSQL = "SELECT * FROM Airbases WHERE Map = '" & Replace(strThisMissionMap, "'", "''") & "' AND " & _
					 "((Landing_X = " & dblX & " AND Landing_Y = " & dblY & ") OR (Takeoff_X = " & dblX & " AND Takeoff_Y = " & dblY & "))"
			
			Call openDBRecordset(item, rsUnitTypes, strSQL)
			
			If Not rsUnitTypes.EOF Then
				
				' The ^ prefix makes matches start only at entry boundaries. A base that is absent
				' is appended only when no mission is scheduled; otherwise the existing
				' name:nation: entry is rewritten, and an entry under another nation stays
				' unchanged.
				If InStr("^" & strActiveAirbases, "^" & rsUnitTypes.Fields("Airbase_Name").Value & ":") <= 0 And Not isMissionScheduled Then
					strActiveAirbases = strActiveAirbases & rsUnitTypes.Fields("Airbase_Name").Value & ":" & strNation & ":" & isMissionScheduled & "^"
				Else
					
					strSearchText = rsUnitTypes.Fields("Airbase_Name").Value & ":" & strNation & ":"
					
					'Find the entry that starts with "name:nation:" and rewrite its flag
					'(up to its closing "^") with the required value
					
					intPos = InStr("^" & strActiveAirbases, "^" & strSearchText)
					
					If intPos > 0 Then
						
						strText = Mid(strActiveAirbases, intPos)
						strText = Left(strText, InStr(strText, "^"))
						
						' intPos in the ^-prefixed string equals the entry's start in the
						' original, so the old entry is replaced in place with True or False.
						strActiveAirbases = Left(strActiveAirbases, intPos - 1) & strSearchText & isMissionScheduled & "^" & Mid(strActiveAirbases, intPos + Len(strText))
						
					End If
					
				End If
				
			End If
			
			rsUnitTypes.Close()
			
		Catch ex As Exception
			Call MessageBox("basMissionBuilder.subAddActiveAirbase: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
		End Try
		
    End Sub

End Module
