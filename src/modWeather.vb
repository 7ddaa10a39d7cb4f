' Generates simulated weather for a campaign sector. subLoadClimate reads one row of sector
' climate parameters from the database into private module fields, and the dice-rolling functions
' then compare Rnd() draws against those fields. Season turns a month name into a season string.
' isRainEventToday, RainStart, RainDuration and isThunderstormToday pick their branch from that
' season string. Integer visibility codes drive the cloudbase draw in CBfromV, the label from VCT
' and the wording chosen by Forecast. subLoadClimate must run first; until it does, the
' probability fields stay zero, so no rain event is drawn and the cold-season thunderstorm check
' fails.
Partial Public Module modWeather
    Private CampaignMap As String
    Private SequenceNumber As String

    ''' <summary>
    ''' Per-season chance of a rain event, read from the sector climate row. Each is compared with a
    ''' Rnd() draw in [0,1), so a value of 0.25 gives "yes" on about a quarter of days.
    ''' </summary>
    Private pRainWinter As Single
    Private pRainLateWinter As Single
    Private pRainEarlySpring As Single
    Private pRainLateSpring As Single
    Private pRainSummer As Single
    Private pRainEarlyAutumn As Single
    Private pRainAutumn As Single
    Private pRainLateAutumn As Single

    ''' <summary>
    ''' Thunderstorm chances: the hot value is multiplied by the rain duration in hours, while the
    ''' cold value is used as it stands.
    ''' </summary>
    Private pThunderstormHot As Single
    Private pThunderstormCold As Single

    ''' <summary>
    ''' The visibility codes are ordered from best (0) to worst (6). Forecast relies on this numeric
    ''' order when it compares minimum, maximum and current codes, so renumbering them changes the
    ''' forecasts. They are public fields, not constants, and every comparison reads their current
    ''' values.
    ''' </summary>
    Public CLEAR As Integer = 0
    Public GOOD As Integer = 1
    Public HAZY As Integer = 2
    Public POOR As Integer = 3
    Public BLIND As Integer = 4
    Public RAINSNOW As Integer = 5
    Public THUNDER As Integer = 6

    ''' <summary>
    ''' Visibility trend, prediction chance and range settings, filled in by subLoadClimate from the
    ''' same climate row.
    ''' </summary>
    Private vTrendHot As Single
    Private vScaleHot As Single
    Private vTrendCold As Single
    Private vScaleCold As Single
    Private pPredictionAxis As Single
    Private NormalRangeAxis As Integer
    Private AbnormalRangeAxis As Integer
    Private pPredictionAllied As Single
    Private NormalRangeAllied As Integer
    Private AbnormalRangeAllied As Integer

    Private CB500 = 1
    Private CB600 = 2
    Private CB700 = 3
    Private CB800 = 4
    Private CB900 = 5
    Private CB1000 = 6
    Private CB1100 = 7
    Private CB1200 = 8
    Private CB1300 = 9
    Private CB1400 = 10
    Private CB1500 = 11

    ''' <summary>
    ''' Per-sector wind limits, also set by subLoadClimate.
    ''' </summary>
    Private WindSpeedMax As Double
    Private WindGustMax As Integer
    Private WindTurbulenceMax As Integer

    ''' <summary>
    ''' Mission weather values with their initial defaults: cloud type 0, cloud height 800, no wind,
    ''' wind direction 90.
    ''' </summary>
    Public MISCLOUDTYPE As Integer = 0
    Public MISCLOUDHEIGHT As Double = 800.0#
    Public MISWINDSPEED As Double = 0.0#
    Public MISWINDDIRECTION As Double = 90.0#
    Public MISWINDGUST As Integer = 0
    Public MISWINDTURBULENCE As Integer = 0

    ''' <summary>
    ''' Gust levels; Forecast compares average gust with the LOW and MODERATE values to choose its
    ''' wording.
    ''' </summary>
    Public WINDGUSTNONE As Integer = 0
    Public WINDGUSTLOW As Integer = 8
    Public WINDGUSTMODERATE As Integer = 10
    Public WINDGUSTSTRONG As Integer = 12

    Public WINDTURBULENCENONE As Integer = 0
    Public WINDTURBULENCELOW As Integer = 3
    Public WINDTURBULENCEMODERATE As Integer = 4
    Public WINDTURBULENCESTRONG As Integer = 5
    Public WINDTURBULENCEVERYSTRONG As Integer = 6


    ''' <summary>
    ''' Loads the climate row for a sector into the module fields. If no row matches, a message is
    ''' shown and every field keeps its previous value, or zero on the first call.
    ''' </summary>
    Public Sub subLoadClimate(ByVal item As Integer, ByVal strSector As String)
        ' here define climatic parameters

        Dim rsClimate As New ADODB.Recordset
        Try
            ' Single quotes in the sector name are doubled so that a name containing an apostrophe
            ' still gives a valid SQL string literal.
            Dim strClimate As String = "SELECT * FROM Sector_Climate WHERE (Campaign_Sector='" & Replace(strSector, "'", "''") & "')"
            openDBRecordset(item, rsClimate, strClimate)
            If rsClimate.EOF Then
                MessageBox("subLoadClimate: no climatic parameters defined for sector " & strSector, MsgBoxStyle.Information)
            Else
                pRainWinter = rsClimate.Fields("Rain_Winter").Value
                pRainLateWinter = rsClimate.Fields("Rain_LateWinter").Value
                pRainEarlySpring = rsClimate.Fields("Rain_EarlySpring").Value
                pRainLateSpring = rsClimate.Fields("Rain_LateSpring").Value
                pRainSummer = rsClimate.Fields("Rain_Summer").Value
                pRainEarlyAutumn = rsClimate.Fields("Rain_EarlyAutumn").Value
                pRainAutumn = rsClimate.Fields("Rain_Autumn").Value
                pRainLateAutumn = rsClimate.Fields("Rain_LateAutumn").Value

                pThunderstormHot = rsClimate.Fields("Thunderstorm_Hot").Value
                pThunderstormCold = rsClimate.Fields("Thunderstorm_Cold").Value

                vTrendHot = rsClimate.Fields("Vis_Trend_Hot").Value
                vScaleHot = rsClimate.Fields("Vis_Scale_Hot").Value

                vTrendCold = rsClimate.Fields("Vis_Trend_Cold").Value
                vScaleCold = rsClimate.Fields("Vis_Scale_Cold").Value

                pPredictionAxis = rsClimate.Fields("Prediction_Axis").Value
                NormalRangeAxis = rsClimate.Fields("Normal_Range_Axis").Value
                AbnormalRangeAxis = rsClimate.Fields("Abnormal_Range_Axis").Value

                pPredictionAllied = rsClimate.Fields("Prediction_Allied").Value
                NormalRangeAllied = rsClimate.Fields("Normal_Range_Allied").Value
                AbnormalRangeAllied = rsClimate.Fields("Abnormal_Range_Allied").Value

                WindSpeedMax = rsClimate.Fields("Wind_Speed_Max").Value
                WindGustMax = rsClimate.Fields("Wind_Gust_Max").Value
                WindTurbulenceMax = rsClimate.Fields("Wind_Turbulence_Max").Value
            End If
            ' An exception above skips this Close; the Finally block then closes the recordset.
            rsClimate.Close()
            rsClimate = Nothing
        Catch ex As Exception
            ' Errors are reported to the user rather than rethrown, so the caller cannot tell a
            ' failed load from a successful one.
            MessageBox("modWeather.subLoadClimate: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        Finally
            ' The recordset is closed here only if it is still open (State > 0). On the normal
            ' path it has already been set to Nothing, so this check does nothing.
            If rsClimate IsNot Nothing AndAlso rsClimate.State > 0 Then
                rsClimate.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws a cloudbase height for a visibility code, clamped to [CBMin, CBMax]. If CBMin exceeds
    ''' CBMax the result is always CBMax. The Double result is converted to Integer when it is
    ''' returned.
    ''' </summary>
    Private Function CBfromV(ByVal vcode As Integer, ByVal CBMin As Integer, ByVal CBMax As Integer) As Integer
        ' here compute cloudbase above aerodrome
        ' conditional on a) RNG(), on b) Visibility
        Try
            If vcode = CLEAR Then
                ' Clear skies ignore CBMax in the draw: the raw value lies between 500 and 5500
                ' before clamping.
                CBfromV = Min(Max((3000 + 5000 * Rnd() - 2500), CBMin), CBMax)
            ElseIf vcode = GOOD Then
                ' Worked case: with CBMax = 3000, 0.7 * 3000 = 2100, so the raw value runs from
                ' 100 to just under 3100. That range is then clamped to [CBMin, 3000].
                CBfromV = Min(Max((0.7 * CBMax + 3000 * Rnd() - 2000.0#), CBMin), CBMax)
            ElseIf vcode = HAZY Then
                CBfromV = Min(Max((0.6 * CBMax + 2000 * Rnd() - 1500.0#), CBMin), CBMax)
            ElseIf vcode = POOR Then
                CBfromV = Min(Max((0.5 * CBMax + 1500 * Rnd() - 1250.0#), CBMin), CBMax)
            ElseIf vcode = BLIND Then
                CBfromV = Min(Max((0.4 * CBMax + 1000 * Rnd() - 500.0#), CBMin), CBMax)
            ElseIf vcode = RAINSNOW Then
                CBfromV = Min(Max((0.3 * CBMax + 1000 * Rnd() - 500.0#), CBMin), CBMax)
            ElseIf vcode = THUNDER Then
                ' Worse visibility uses a smaller fraction of CBMax, so the cloudbase drawn is
                ' lower on average.
                CBfromV = Min(Max((0.2 * CBMax + 1000 * Rnd() - 500.0#), CBMin), CBMax)
            Else
                ' Codes outside 0–6 lower the base by 1300 for each unit of the code, then add a
                ' spread of ±1500 before clamping.
                CBfromV = Min(Max((CBMax - 1300 * vcode + 3000 * Rnd() - 1500), CBMin), CBMax)
            End If
        Catch ex As Exception
            ' On an exception the function returns 0 rather than a clamped value.
            MessageBox("modWeather.CBfromV: " & Err.Number & " " & Err.Description, MsgBoxStyle.Information)
        End Try
    End Function

    ''' <summary>
    ''' Maps a month name to one of the eight season strings that the rain functions expect.
    ''' InStr(...) = 1 means the input only has to start with the month name. An unrecognised month
    ''' shows a message and returns Nothing.
    ''' </summary>
    Public Function Season(ByVal strMonth As String)
        ' here compute the SOLVONEX season
        Try
            If InStr(strMonth, "January") = 1 Then
                Season = "Winter"
            ElseIf InStr(strMonth, "February") = 1 Then
                Season = "Winter"
            ElseIf InStr(strMonth, "March") = 1 Then
                Season = "LateWinter"
            ElseIf InStr(strMonth, "April") = 1 Then
                Season = "EarlySpring"
            ElseIf InStr(strMonth, "May") = 1 Then
                Season = "LateSpring"
            ElseIf InStr(strMonth, "June") = 1 Then
                Season = "Summer"
            ElseIf InStr(strMonth, "July") = 1 Then
                Season = "Summer"
            ElseIf InStr(strMonth, "August") = 1 Then
                Season = "Summer"
            ElseIf InStr(strMonth, "September") = 1 Then
                Season = "EarlyAutumn"
            ElseIf InStr(strMonth, "October") = 1 Then
                Season = "Autumn"
            ElseIf InStr(strMonth, "November") = 1 Then
                Season = "LateAutumn"
            ElseIf InStr(strMonth, "December") = 1 Then
                Season = "Winter"
            Else
                MessageBox("Season: unrecognised month " & strMonth, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MessageBox("modWeather.Season: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Returns the string "yes" or "no", not a Boolean. Each branch needs the season string to
    ''' start with that exact season name.
    ''' </summary>
    Public Function isRainEventToday(ByVal strSeason As String) As String
        ' here draw the dice on whether a rain event occurs today
        Try
            isRainEventToday = "no"
            ' "LateWinter" does not start with "Winter", so this prefix test does not catch the
            ' Late/Early variants. The same holds for "Autumn" versus "LateAutumn" further down.
            If InStr(strSeason, "Winter") = 1 Then
                If Rnd() < pRainWinter Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "LateWinter") = 1 Then
                If Rnd() < pRainLateWinter Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "EarlySpring") = 1 Then
                If Rnd() < pRainEarlySpring Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "LateSpring") = 1 Then
                If Rnd() < pRainLateSpring Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "Summer") = 1 Then
                If Rnd() < pRainSummer Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "EarlyAutumn") = 1 Then
                If Rnd() < pRainEarlyAutumn Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "Autumn") = 1 Then
                If Rnd() < pRainAutumn Then
                    isRainEventToday = "yes"
                End If
            ElseIf InStr(strSeason, "LateAutumn") = 1 Then
                If Rnd() < pRainLateAutumn Then
                    isRainEventToday = "yes"
                End If
            Else
                MessageBox("isRainEventToday: unrecognised season " & strSeason, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MessageBox("modWeather.isRainEventToday: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Draws the hour at which rain starts. CInt rounds to the nearest whole number, so 24 * Rnd()
    ''' can give any value from 0 to 24, including 24.
    ''' </summary>
    Private Function RainStart(ByVal strSeason As String)
        ' here draw the dice of the hour of the rain event start
        Try
            ' 8 is returned only when the season is not recognised.
            RainStart = 8
            If InStr(strSeason, "Winter") = 1 Then
                RainStart = CInt(24 * Rnd())
            ElseIf InStr(strSeason, "LateWinter") = 1 Then
                RainStart = CInt(24 * Rnd())
            ElseIf InStr(strSeason, "EarlySpring") = 1 Then
                RainStart = CInt(9 + 12 * Rnd())
            ElseIf InStr(strSeason, "LateSpring") = 1 Then
                RainStart = CInt(11 + 8 * Rnd())
            ElseIf InStr(strSeason, "Summer") = 1 Then
                ' The summer start hour falls between 15 and 20.
                RainStart = CInt(15 + 5 * Rnd())
            ElseIf InStr(strSeason, "EarlyAutumn") = 1 Then
                RainStart = CInt(10 + 10 * Rnd())
            ElseIf InStr(strSeason, "Autumn") = 1 Then
                RainStart = CInt(24 * Rnd())
            ElseIf InStr(strSeason, "LateAutumn") = 1 Then
                RainStart = CInt(24 * Rnd())
            Else
                MessageBox("RainStart: unrecognised season " & strSeason, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MessageBox("modWeather.RainStart: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Draws the rain duration in whole hours. Winter allows up to 8 hours, and summer only 0 to 3.
    ''' </summary>
    Private Function RainDuration(ByVal strSeason As String)
        ' here draw the dice for the rain event duration
        Try
            ' As in RainStart, the value 8 remains only for an unrecognised season.
            RainDuration = 8
            If InStr(strSeason, "Winter") = 1 Then
                RainDuration = CInt(8 * Rnd())
            ElseIf InStr(strSeason, "LateWinter") = 1 Then
                RainDuration = CInt(6 * Rnd())
            ElseIf InStr(strSeason, "EarlySpring") = 1 Then
                RainDuration = CInt(5 * Rnd())
            ElseIf InStr(strSeason, "LateSpring") = 1 Then
                RainDuration = CInt(4 * Rnd())
            ElseIf InStr(strSeason, "Summer") = 1 Then
                RainDuration = CInt(3 * Rnd())
            ElseIf InStr(strSeason, "EarlyAutumn") = 1 Then
                RainDuration = CInt(3.5 * Rnd())
            ElseIf InStr(strSeason, "Autumn") = 1 Then
                RainDuration = CInt(3.8 * Rnd())
            ElseIf InStr(strSeason, "LateAutumn") = 1 Then
                RainDuration = CInt(6 * Rnd())
            Else
                MessageBox("RainDuration: unrecognised season " & strSeason, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MessageBox("modWeather.RainDuration: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Returns "yes" or "no". The RainDuration parameter hides the RainDuration function inside
    ''' this body.
    ''' </summary>
    Private Function isThunderstormToday(ByVal strSeason As String, ByVal RainDuration As Integer)
        ' here draw the dice on whether a storm occurs today
        Try
            isThunderstormToday = "no"
            If InStr(strSeason, "Summer") = 1 Or InStr(strSeason, "EarlyAutumn") = 1 Then
                ' In hot seasons the chance grows with duration. For example, 3 hours with
                ' pThunderstormHot = 0.1 gives a 0.3 chance, and a duration of 0 never gives a
                ' storm.
                If Rnd() < RainDuration * pThunderstormHot Then
                    isThunderstormToday = "yes"
                End If
            Else
                ' Because And does not short-circuit, Rnd() is called even when the duration is 2
                ' hours or less. The random sequence therefore advances on every call.
                If Rnd() < pThunderstormCold And RainDuration > 2 Then
                    isThunderstormToday = "yes"
                End If
            End If
        Catch ex As Exception
            MessageBox("modWeather.isThunderstormToday: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Turns a visibility code into a display label. Any code outside 0–6 gives the literal text
    ''' "null".
    ''' </summary>
    Public Function VCT(ByVal VisibilityCode As Integer)
        ' here compute current prevailing visibilities above aerodrome
        '  as a function of VisibilityCode
        Try
            If VisibilityCode = CLEAR Then
                VCT = "Clear"
            ElseIf VisibilityCode = GOOD Then
                VCT = "Good"
            ElseIf VisibilityCode = HAZY Then
                VCT = "Hazy"
            ElseIf VisibilityCode = POOR Then
                VCT = "Poor"
            ElseIf VisibilityCode = BLIND Then
                VCT = "Blind"
            ElseIf VisibilityCode = RAINSNOW Then
                VCT = "Rain/Snow"
            ElseIf VisibilityCode = THUNDER Then
                VCT = "Thunder"
            Else
                VCT = "null"
            End If
        Catch ex As Exception
            MessageBox("modWeather.VCT: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function


    Public Function CBAT(ByVal CloudBaseElevationCode As Integer)
        ' here compute current cloudbase above aerodrome
        '  as a function of CloudBaseElevationCode
        Try
            ' Formats the cloudbase with one decimal place. Since the input is an Integer, the
            ' decimal is always .0 (1200 gives "1200.0").
            CBAT = Format(CloudBaseElevationCode, "####.0")
        Catch ex As Exception
            MessageBox("modWeather.CBAT: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Function


    ''' <summary>
    ''' Builds a one-line forecast from visibility and wind statistics by joining a visibility word
    ''' with a wind phrase, for example "Clearing, with light northerly winds.". In each group the
    ''' first matching test wins.
    ''' </summary>
    Public Function Forecast(ByVal VNow As Integer, ByVal VAve As Double, ByVal VMin As Integer, ByVal VMax As Integer, ByVal WSNow As Double, ByVal WSAve As Double, ByVal WSMin As Double, ByVal WSMax As Double, ByVal WDNow As Double, ByVal WDAve As Double, ByVal WDMin As Double, ByVal WDMax As Double, ByVal WGNow As Double, ByVal WGAve As Double, ByVal WGMin As Double, ByVal WGMax As Double) As Object
        Dim strVisibility As String
        Dim strWind As String

        ' here generate a forecast
        ' visibility
        ' weather prognosis
        If VMax = THUNDER Then
            strVisibility = "Storms"

        ElseIf Math.Abs(VMin - VMax) >= 5 Then
            strVisibility = "Unsettled"

        ElseIf VMin = CLEAR And VAve <= VNow Then
            strVisibility = "Fine"

        ElseIf Math.Abs(VNow - VAve) < 1.5 And Math.Abs(VNow - VMin) < 1.5 And Math.Abs(VNow - VMax) < 1.5 Then
            strVisibility = "No change"

        ElseIf VMin < VNow - 1 And VAve <= VNow Then
            strVisibility = "Clearing"

        ElseIf VMax > VNow + 1 And VAve >= VNow Then
            strVisibility = "Worsening"

        Else
            strVisibility = "No change"
        End If

        ' wind summary
        If WSMax > 12.0# Then
            strWind = ", with strong"
        ElseIf WSMax > 9.0# Then
            strWind = ", with fresh"
        ElseIf Math.Abs(WSMin - WSMax) > 6.0# Or Math.Abs(WDMin - WDMax) >= 90.0# Then
            strWind = ", with variable"
        ElseIf Math.Abs(WSMin - WSMax) < 6.0# And (WSAve < 6.0#) Then
            strWind = ", with light"
        Else
            strWind = ", with moderate"
        End If

        ' Gust wording depends only on the average gust: above 10 reads "blustery" and above 8
        ' reads "gusting".
        If WGAve > WINDGUSTMODERATE Then
            strWind = strWind & ", blustery"
        ElseIf WGAve > WINDGUSTLOW Then
            strWind = strWind & ", gusting"
        Else
            strWind = strWind & ""
        End If

        ' Direction is split into 90-degree quadrants centred on the compass points. Exactly 315
        ' falls through to westerly, and exactly 45 counts as easterly.
        If (WDAve > 315 Or WDAve < 45) Then
            strWind = strWind & " northerly winds."
        ElseIf (WDAve >= 45 And WDAve < 135) Then
            strWind = strWind & " easterly winds."
        ElseIf (WDAve >= 135 And WDAve < 225) Then
            strWind = strWind & " southerly winds."
        Else
            strWind = strWind & " westerly winds."
        End If

        Return strVisibility & strWind
    End Function


    ''' <summary>
    ''' Public take-off settings with their initial values: a default vector of 90 and runway
    ''' variance switched off.
    ''' </summary>
    Public SectorTakeoffVector As Integer
    Public SECTORTAKEOFFVECTORDEFAULT As Integer = 90
    Public RUNWAYVARIANCE As Boolean = False

End Module
