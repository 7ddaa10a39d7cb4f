Partial Public Module modWeather
    ' Weather generators for subDailyWeather, the briefing texts of gust and turbulence, and the
    ' weather step of the analysis (subWeather) that keeps Sector_Weather ahead of the next build.

    Public Function WSfromVC(ByVal vcode As Integer, ByVal cloudbase As Double) As Double
        ' here compute the wind speed (m/s) above aerodrome
        ' conditional on a) RNG(), on b) Visibility: worse visibility brings stronger wind
        Try
            ' The draw is a share of the sector's Wind_Speed_Max: CLEAR gives 0 to 0.3 of it,
            ' THUNDER 0.6 to 0.9. The cloud base does not steer it.
            WSfromVC = WindSpeedMax * Math.Min(Math.Max(0.1 * vcode + 0.3 * Rnd(), 0.0#), 1.0#)
        Catch ex As Exception
            basMess.MessageBox("modWeather.WSfromVC: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function WDfromVC(ByVal vcode As Integer, ByVal cloudbase As Double) As Double
        ' here compute the wind direction (degrees, 0 to under 360)
        ' no climate column gives a prevailing wind, so the direction is a free draw
        Try
            WDfromVC = 360.0# * Rnd()
        Catch ex As Exception
            basMess.MessageBox("modWeather.WDfromVC: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function WGfromVWS(ByVal vcode As Integer, ByVal windspeed As Double, ByVal bStorm As Boolean) As Integer
        ' here compute the gust code from visibility and wind speed
        Dim intCode() As Integer = {WINDGUSTNONE, WINDGUSTLOW, WINDGUSTMODERATE, WINDGUSTSTRONG}
        Dim intLevel As Integer = 0
        Try
            ' One step for each of the Forecast thresholds (6, 9, 12 m/s) that the speed exceeds,
            ' one more for rain and two for thunder, and one more for a cold-season storm.
            For Each dblStep As Double In {6.0#, 9.0#, 12.0#}
                If windspeed > dblStep Then intLevel += 1
            Next
            If vcode >= RAINSNOW Then intLevel += 1
            If vcode >= THUNDER Then intLevel += 1
            If bStorm And vcode >= RAINSNOW Then intLevel += 1
            intLevel = Math.Min(intLevel, 3)
            ' The sector's Wind_Gust_Max (a gust code) caps the result.
            Do While intLevel > 0 AndAlso intCode(intLevel) > WindGustMax
                intLevel -= 1
            Loop
            WGfromVWS = intCode(intLevel)
        Catch ex As Exception
            basMess.MessageBox("modWeather.WGfromVWS: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function WTfromVWS(ByVal vcode As Integer, ByVal windspeed As Double, ByVal bStorm As Boolean) As Integer
        ' here compute the turbulence code from visibility and wind speed
        Dim intCode() As Integer = {WINDTURBULENCENONE, WINDTURBULENCELOW, WINDTURBULENCEMODERATE, WINDTURBULENCESTRONG, WINDTURBULENCEVERYSTRONG}
        Dim intLevel As Integer = 0
        Try
            For Each dblStep As Double In {4.0#, 7.0#, 10.0#, 13.0#}
                If windspeed > dblStep Then intLevel += 1
            Next
            If vcode >= RAINSNOW Then intLevel += 1
            If vcode >= THUNDER Then intLevel += 1
            If bStorm And vcode >= RAINSNOW Then intLevel += 1
            intLevel = Math.Min(intLevel, 4)
            ' The sector's Wind_Turbulence_Max (a turbulence code) caps the result.
            Do While intLevel > 0 AndAlso intCode(intLevel) > WindTurbulenceMax
                intLevel -= 1
            Loop
            WTfromVWS = intCode(intLevel)
        Catch ex As Exception
            basMess.MessageBox("modWeather.WTfromVWS: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function SN2Month(ByVal SeqNum As String) As String
        ' here give the English month name of a sequence number, as Season expects it
        Try
            SN2Month = System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(SN2DT(SeqNum).Month)
        Catch ex As Exception
            basMess.MessageBox("modWeather.SN2Month: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    Public Function WGT(ByVal WindGustCode As Integer) As String
        ' here give the briefing text of a gust code
        If WindGustCode = WINDGUSTNONE Then
            WGT = "no gusts"
        ElseIf WindGustCode = WINDGUSTLOW Then
            WGT = "light gusts"
        ElseIf WindGustCode = WINDGUSTMODERATE Then
            WGT = "moderate gusts"
        ElseIf WindGustCode = WINDGUSTSTRONG Then
            WGT = "strong gusts"
        Else
            WGT = "null"
        End If
    End Function

    Public Function WTT(ByVal WindTurbulenceCode As Integer) As String
        ' here give the briefing text of a turbulence code
        If WindTurbulenceCode = WINDTURBULENCENONE Then
            WTT = "no turbulence"
        ElseIf WindTurbulenceCode = WINDTURBULENCELOW Then
            WTT = "light turbulence"
        ElseIf WindTurbulenceCode = WINDTURBULENCEMODERATE Then
            WTT = "moderate turbulence"
        ElseIf WindTurbulenceCode = WINDTURBULENCESTRONG Then
            WTT = "strong turbulence"
        ElseIf WindTurbulenceCode = WINDTURBULENCEVERYSTRONG Then
            WTT = "very strong turbulence"
        Else
            WTT = "null"
        End If
    End Function

    Public Function intTakeoffVector(ByVal item As Integer, ByVal strSector As String) As Integer
        ' No table holds a takeoff heading for a sector and RUNWAYVARIANCE is off, so every
        ' sector takes off on the default heading.
        intTakeoffVector = SECTORTAKEOFFVECTORDEFAULT
    End Function

    ''' <summary>
    ''' The weather step of the analysis. dtDate + dblHour is the start the next build reads back
    ''' from MissionData (Mis_Date + Mis_Time). A new campaign, or one with no row at that start,
    ''' gets fresh weather from the mission header; otherwise the stored weather is extended.
    ''' </summary>
    Public Sub subWeather(ByVal item As Integer, ByVal strLine As String, ByVal strMap As String, ByVal dblHour As Double, ByVal dtDate As Date)
        Dim strSector As String
        Dim dtStart As Date
        Try
            strSector = Sector(strMap)
            subLoadClimate(item, strSector)
            dtStart = DateAdd(DateInterval.Hour, dblHour, dtDate.Date)
            If Not User(item).IsCampaignInitialized OrElse Not isExtendWeather(item, strSector, dtStart) Then
                ' The weather is made anew from the start hour on.
                ExecuteDBCommand(item, "DELETE " & strSQLglob(item) & " FROM Sector_Weather WHERE Campaign_Sector = ? AND Sequence_Number >= ?;", New Object() {strSector, DT2SN(dtStart)})
                subInitializeWeather(item, strSector, dtStart, MISCLOUDTYPE, CStr(MISCLOUDHEIGHT), CInt(MISWINDSPEED), CStr(MISWINDDIRECTION), MISWINDGUST, MISWINDTURBULENCE)
            End If
        Catch ex As Exception
            basMess.MessageBox("modWeather.subWeather: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' False when the sector has no weather row at dtStart. Otherwise subIncrementWeather extends
    ''' the weather from dtStart, as the clock advance does from its 23:00 step.
    ''' </summary>
    Public Function isExtendWeather(ByVal item As Integer, ByVal strSector As String, ByVal dtStart As Date) As Boolean
        Dim rsWeather As New ADODB.Recordset
        Try
            isExtendWeather = False
            openDBRecordset(item, rsWeather, "SELECT Sequence_Number FROM Sector_Weather WHERE Campaign_Sector = ? AND Sequence_Number >= ? ORDER BY Sequence_Number", New Object() {strSector, DT2SN(dtStart)})
            If Not rsWeather.EOF Then
                If CStr(rsWeather.Fields("Sequence_Number").Value) = DT2SN(dtStart) Then
                    isExtendWeather = True
                End If
            End If
            rsWeather.Close()
            If isExtendWeather Then subIncrementWeather(item, strSector, dtStart)
        Catch ex As Exception
            basMess.MessageBox("modWeather.isExtendWeather: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

End Module
