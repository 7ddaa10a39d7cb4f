' Declares the value-type records that carry mission-analysis data (crews, regiments, divisions,
' pilots, airframes, combined units, installations, ships and units), plus three database routines
' that run during analysis. subGetVanquished fills the module-level strVanquishedUnits with a
' pipe-separated list built from two queries. subLoadCoopModSlot reads the rest of srMissionMA and
' writes directive lines to Coop_Mod_Slot. subScanPartialIndustrialDamage walks hashInstallation
' and inserts a 'destroyed by' ActionData row for each installation whose old plus new damage
' reaches 100 but which is not flagged destroyed. All three rely on StrMissionName and on state
' set up by the caller.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module modMissionAnalyzer

    ''' <summary>
    ''' Every field here is a String, including the X and Y coordinates, so callers must convert
    ''' before doing any arithmetic.
    ''' </summary>
    Structure AICrewCapture
        Dim CrewMember As String
        Dim Flight As String
        Dim EventTime As String
        Dim X As String
        Dim Y As String
    End Structure
    Structure AICrewDisposition
        Dim Air_Regiment As String
        Dim Airframe_Index As String
        Dim Airframe_Type As String
        Dim Airframe_Class As String
        Dim Crew_Index As Integer
        Dim Skill As Integer
        Dim Alignment As String
        Dim Disposition As String
        Dim EventTime As String
        Dim X As Integer
        Dim Y As Integer
    End Structure
    Structure Air_Regiment
        Dim Name As String
        Dim Verbose As String
        Dim Alignment As String
        Dim Country As String
        Dim Country_ID As String
        Dim Role As String
    End Structure
    Structure Air_Regiment_Structure
        Dim Country As String
        Dim Country_ID As String
        Dim Squadron_Short As String
        Dim Flight_Short As String
    End Structure
    Structure Army_Division
        Dim Name As String
        Dim Type As String
        Dim Country As String
        Dim Alignment As String
        Dim CountryID As String
    End Structure
    ''' <summary>
    ''' The E_ and F_ fields are parallel counters over the same eight categories (Air, StaticAir,
    ''' Tank, Car, Artillery, AAA, Wagon, Ship), so a change to one set needs the matching change to
    ''' the other.
    ''' </summary>
    Structure Pilot_Record
        Dim Pilot_Name As String
        Dim Pilot_Aircraft As String
        Dim inControl As Boolean
        Dim Pilot_Seat As String
        Dim Raw_Seat As String
        Dim Pilot_Status As String
        Dim EventTime As String
        Dim FBScore As Integer
        Dim E_Air As Integer
        Dim E_StaticAir As Integer
        Dim E_Tank As Integer
        Dim E_Car As Integer
        Dim E_Artillery As Integer
        Dim E_AAA As Integer
        Dim E_Wagon As Integer
        Dim E_Ship As Integer
        Dim F_Air As Integer
        Dim F_StaticAir As Integer
        Dim F_Tank As Integer
        Dim F_Car As Integer
        Dim F_Artillery As Integer
        Dim F_AAA As Integer
        Dim F_Wagon As Integer
        Dim F_Ship As Integer
        Dim Bullets As Integer
        Dim BulletsHit As Integer
        Dim BulletsHitAir As Integer
        Dim Rockets As Integer
        Dim RocketsHit As Integer
        Dim Bombs As Integer
        Dim BombsHit As Integer
    End Structure
    Structure SE_AirframeCapture
        Dim Airframe_Name As String
        Dim isDriveable As Boolean
        Dim X As Double
        Dim Y As Double
        Dim Time As String
        Dim PilotSeat As String
    End Structure
    ''' <summary>
    ''' This is a fixed layout of sixteen Member slots and sixteen UNM slots. Code holding more than
    ''' sixteen entries has nowhere to put them.
    ''' </summary>
    Structure SE_CombinedUnit
        Dim Group As String
        Dim Type As String
        Dim CUClass As String
        Dim Nation As String
        Dim MaxStrength As Integer
        Dim CurrentStrength As Integer
        Dim Member1 As String
        Dim Member2 As String
        Dim Member3 As String
        Dim Member4 As String
        Dim Member5 As String
        Dim Member6 As String
        Dim Member7 As String
        Dim Member8 As String
        Dim Member9 As String
        Dim Member10 As String
        Dim Member11 As String
        Dim Member12 As String
        Dim Member13 As String
        Dim Member14 As String
        Dim Member15 As String
        Dim Member16 As String
        Dim UNM1 As String
        Dim UNM2 As String
        Dim UNM3 As String
        Dim UNM4 As String
        Dim UNM5 As String
        Dim UNM6 As String
        Dim UNM7 As String
        Dim UNM8 As String
        Dim UNM9 As String
        Dim UNM10 As String
        Dim UNM11 As String
        Dim UNM12 As String
        Dim UNM13 As String
        Dim UNM14 As String
        Dim UNM15 As String
        Dim UNM16 As String
    End Structure
    ''' <summary>
    ''' Damage_Old and Damage_New are summed in subScanPartialIndustrialDamage and tested against
    ''' 100.
    ''' </summary>
    Structure SE_Installation
        Dim Name As String
        Dim Type As String
        Dim Damage_Old As Integer 'Prior Damage%
        Dim Damage_New As Integer 'Current Damage%
        Dim Holding As String
        Dim Production_Points As Integer
        Dim Antagonist As String
        Dim AntagonistGroup As String
        Dim X As Integer
        Dim Y As Integer
        Dim Clock As String
        Dim isDestroyed As Boolean
    End Structure
    Structure SE_MaxSpeedProfile
        Dim Name As String
        Dim TypeCode As String
        Dim strElapsedTime As String
        Dim strMaxSpeed As String
        Dim strX As String
        Dim strY As String
    End Structure
    Structure SE_Ship_Damage_Events
        Dim Group_Name As String
        Dim Ship_Type As String
        Dim Ship_Class As String
        Dim ChunkEvents As String
        Dim LastAntagonist As String
        Dim LastAntagonistGroup As String
        Dim LastHitX As Integer
        Dim LastHitY As Integer
    End Structure
    Structure SE_Transporter
        Dim Name As String
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Capacity As Integer
    End Structure
    Structure SE_Unit
        Dim Fuel As Integer
        Dim Fuel_Capacity As Integer
        Dim Fuel_Freight As Integer
        Dim Morale As Integer
        Dim Nationality As String
        Dim Object_Group_Name As String
        Dim Object_Type As String
        Dim Verbose_Type As String
        Dim Object_Class As String
        Dim OnlyAI As Integer
        Dim Parent As String
        Dim Transporting_Group As String
        Dim Quantity As Integer
        Dim Recon As Integer
        Dim Refueling As Integer
        Dim RefuelingTime As Integer
        Dim Penalty As Integer
        Dim Penalty0 As Integer
        Dim Penalty0Log As String
        Dim Penalty1 As Integer
        Dim Penalty1Log As String
        Dim Penalty2 As Integer
        Dim Penalty2Log As String
        Dim Penalty3 As Integer
        Dim Penalty3Log As String
        Dim Skill As Integer
        Dim Skill0 As Integer
        Dim Skill1 As Integer
        Dim Skill2 As Integer
        Dim Skill3 As Integer
        Dim Skin As String
        Dim Unit_Name As String
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim TargetX As Double 'Vessels
        Dim TargetY As Double 'Vessels
        Dim ShipDamage As Double 'AFs, Vessels
        Dim Hull1Damage As Double 'AFs, Vessels
        Dim Hull2Damage As Double 'AFs, Vessels
        Dim Hull3Damage As Double 'AFs, Vessels
        Dim GunDamage As Double
        Dim isDestroyed As Boolean
        Dim Speed As Double 'Vessels
        Dim Range As Double 'Vessels
    End Structure

    ''' <summary>
    ''' item is passed straight through to openDBRecordset. One Recordset object is reused for both
    ''' queries.
    ''' </summary>
    Private Sub subGetVanquished(ByVal item As Object)
        Dim rsMA04 As New Recordset
        Dim strSQL As String

        Try
            ' Clearing the list first keeps a repeated call from appending to the previous
            ' mission's list.
            strVanquishedUnits = ""

            'Planes and Vehicles
            strSQL = "SELECT Obj1 FROM ActionData WHERE Mission='" & strSQLquote(StrMissionName) & "' AND (Event='shot down by' OR Event='destroyed by');"
            Call openDBRecordset(item, rsMA04, strSQL)
            Do While rsMA04.EOF = False
                ' Every value is followed by "|", so rows A and B give "A|B|" with a trailing
                ' separator. An object that appears in several kill rows is listed several times.
                ' No rows leaves an empty string.
                strVanquishedUnits &= rsMA04.Fields("Obj1").Value & "|"
                rsMA04.MoveNext()
            Loop
            ' The recordset must be closed before the same object is opened again for the vessel
            ' query.
            rsMA04.Close()

            'Vessels
            strSQL = "SELECT Obj FROM ObjMissionDisposition WHERE Mission='" & strSQLquote(StrMissionName) & "' AND Disposition='Crashed';"
            Call openDBRecordset(item, rsMA04, strSQL)
            Do While rsMA04.EOF = False
                strVanquishedUnits &= rsMA04.Fields("Obj").Value & "|"
                rsMA04.MoveNext()
            Loop
            rsMA04.Close()
        Catch ex As Exception
            ' The report uses Err rather than ex. Any rows appended before the failure stay in
            ' strVanquishedUnits.
            Call MessageBox("modMissionAnalyzer.subGetVanquished: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The strLine argument is overwritten on the first read, so the value passed in is never used.
    ''' Reading starts wherever srMissionMA currently stands and runs to the end of the stream.
    ''' </summary>
    Private Sub subLoadCoopModSlot(ByVal item As Integer, ByVal strLine As String)
        Dim strSQL As String

        Try
            Do While srMissionMA.EndOfStream = False
                strLine = srMissionMA.ReadLine
                ' The UCase and InStr test match a case-insensitive "R " at the very start of the
                ' line. "r north" matches, but "R" alone or a line with a leading space does not.
                If InStr(UCase(strLine), "R ") = 1 Then
                    ' The stored text is the whole trimmed line, prefix included. The UPDATE has
                    ' no WHERE clause, so it sets the column on every row, and with several R
                    ' lines the last one read is kept.
                    strSQL = "UPDATE Coop_Mod_Slot SET Allied_Directive= '" & strSQLquote(Trim(strLine)) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)
                ElseIf InStr(UCase(strLine), "B ") = 1 Then
                    ' This branch is the B-prefixed counterpart of the one above and writes
                    ' Axis_Directive in the same way.
                    strSQL = "UPDATE Coop_Mod_Slot SET Axis_Directive= '" & strSQLquote(Trim(strLine)) & "';"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            Loop
        Catch ex As Exception
            Call MessageBox("modMissionAnalyzer.subLoadCoopModSlot: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub subScanPartialIndustrialDamage(ByVal item As Integer, ByRef isValid As Boolean)
        Dim rsMA11 As New Recordset
        Dim strInstallationCode As String
        Dim strSQL As String
        Dim myEnumerator As IDictionaryEnumerator
        Dim Installation As SE_Installation

        Try
            ' A Hashtable enumerator gives no defined order, so the inserted rows can appear in
            ' any order.
            myEnumerator = hashInstallation.GetEnumerator()
            While myEnumerator.MoveNext
                strInstallationCode = myEnumerator.Key
                ' SE_Installation is a structure, so this is a copy, and changes to Installation
                ' would not reach hashInstallation.
                Installation = myEnumerator.Value
                ' With Damage_Old 60 and Damage_New 45 the sum is 105, which qualifies. With 60
                ' and 30 it does not. The antagonist must be at least two characters long.
                ' Installations already flagged isDestroyed are skipped.
                If Installation.Damage_Old + Installation.Damage_New >= 100 And Len(Installation.Antagonist) > 1 And Not Installation.isDestroyed Then
                    ' The row names the object "INF_" plus the table key, with group
                    ' "Infrastructure" and the antagonist as Obj2. X and Y are integers written
                    ' into quoted literals without strSQLquote.
                    strSQL = "INSERT INTO ActionData (Obj1, Obj1Group, Event, Obj2, Obj2Group, Mission, Y_Axis, X_Axis, EventTime) VALUES ('" & strSQLquote("INF_" & strInstallationCode) & "', '" & strSQLquote("Infrastructure") & "', 'destroyed by', '" & strSQLquote(Installation.Antagonist) & "', '" & strSQLquote(Installation.AntagonistGroup) & "', '" & strSQLquote(StrMissionName) & "', '" & Installation.Y & "', '" & Installation.X & "', '" & strSQLquote(Installation.Clock) & "')"
                    Call ExecuteDBCommand(item, strSQL, True)
                End If
            End While
        Catch ex As Exception
            ' Inserts made before an error stay in the database, because no rollback happens here.
            Call MessageBox("modMissionAnalyzer.subScanPartialIndustrialDamage: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
