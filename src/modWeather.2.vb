' Builds one day of hourly weather into 24-slot arrays: a true series (the *Actual arrays) and two
' perturbed copies (the *Axis and *Allied arrays). The season picks the visibility-code limits and
' cloud band, and a random rain event, with an optional thunder hour, is written first. Anchor
' hours 0, 4, 8, 12, 16, 20 and 23 are then generated as a clamped random walk that starts from
' the caller's Last* values. The hours between anchors are linearly interpolated. Any slot of an
' *Actual array not equal to -99 is kept as given, so preset or rain-written hours steer
' everything computed after them.
Partial Public Module modWeather
    ''' <summary>
    ''' Only indices 0 to 23 of every array are read or written, so each must cover that range. In
    ''' the *Actual arrays a vc value of -99 marks an hour to fill. Every slot of the *Axis and
    ''' *Allied arrays is overwritten. LastVisibilityCode, LastCloudHeightCode, LastWindSpeed and
    ''' LastWindDirection feed only hour 0. LastWindGust and LastWindTurbulence are not read.
    ''' </summary>
    Public Sub subDailyWeather(ByVal SeqNum As String, ByVal LastVisibilityCode As Integer, ByVal LastCloudHeightCode As Double, ByVal LastWindSpeed As Double, ByVal LastWindDirection As Double, ByVal LastWindGust As Integer, ByVal LastWindTurbulence As Integer, ByRef vcActual As System.Array, ByRef ccActual As System.Array, ByRef wsActual As System.Array, ByRef wdActual As System.Array, ByRef wgActual As System.Array, ByRef wtActual As System.Array, ByRef vcAxis As System.Array, ByRef ccAxis As System.Array, ByRef wsAxis As System.Array, ByRef wdAxis As System.Array, ByRef wgAxis As System.Array, ByRef wtAxis As System.Array, ByRef vcAllied As System.Array, ByRef ccAllied As System.Array, ByRef wsAllied As System.Array, ByRef wdAllied As System.Array, ByRef wgAllied As System.Array, ByRef wtAllied As System.Array)
        Dim i As Object
        Dim WeatherEvent As Object
        Dim ThunderEvent As Object
        Dim iBefore, iAfter As Object
        Dim bStorm As Boolean
        Dim maxCC As Object
        Dim minCC As Object
        Dim hcMid As Object
        Dim hcStart As Object
        ' ihct is Integer, so assigning the fractional mid-rain hour to it rounds the value in the
        ' CInt way (half to even).
        Dim ihct As Integer
        Dim ScaleVC As Object
        Dim vcMinus As Object
        Dim vcPlus As Object
        Dim TrendVC As Object
        Dim stepVC, stepCC, stepWS, stepWD As Object
        Dim SeasonName As Object

        Try

            ' The season name picks the branch below and is passed to the rain, duration and
            ' thunder helpers.
            SeasonName = Season(SN2Month(SeqNum))
            ' InStr returning 1 means the season name begins with that text. "LateSpring...",
            ' "Summer..." and "EarlyAutumn..." names take the first branch, and every other name
            ' takes the Else branch.
            If InStr(SeasonName, "LateSpring") = 1 Or InStr(SeasonName, "Summer") = 1 Or InStr(SeasonName, "EarlyAutumn") = 1 Then
                ' In this branch vcMinus and vcPlus are both POOR, so POOR is the upper clamp on
                ' every random anchor. The cloud band is 700 to 5000. bStorm keeps its default of
                ' False.
                vcMinus = POOR
                vcPlus = POOR
                TrendVC = vTrendHot
                ScaleVC = vScaleHot
                minCC = 700
                maxCC = 5000
            Else
                ' In this branch, before rain the code uses BLIND and after rain POOR. The anchor
                ' clamp is the larger of the two. Cloud values run from 0 to 3000, and bStorm is
                ' True for every gust and turbulence call of the day.
                vcMinus = BLIND
                vcPlus = POOR
                TrendVC = vTrendCold
                ScaleVC = vScaleCold
                minCC = 0
                maxCC = 3000
                bStorm = True
            End If

            ' Randomize seeds Rnd from the system timer, so repeated calls give different days.
            Randomize()
            ' Only the exact string "yes" starts a rain event. Any other return value skips the
            ' whole rain block.
            WeatherEvent = isRainEventToday(SeasonName)

            'Setup rain event
            If WeatherEvent = "yes" Then
                'set up rain start
                hcStart = Min(Max(RainStart(SeasonName), 1), 22)
                ' hcStart is clamped to 1..22, and the duration to 1..(22 - hcStart). So the rain
                ' end hcStart + hcMid never passes 22. When hcStart is 22 the duration bound is 0,
                ' and rain covers that single hour.
                hcMid = Min(Max(RainDuration(SeasonName), 1), 22 - hcStart)
                ' The thunder check receives the clamped duration, not the raw one.
                ThunderEvent = isThunderstormToday(SeasonName, hcMid)

                'IF IT'S RAINING
                'RAIN START AND END IS NO LESS THAN AN HOUR APART
                'AND IT CONTINUES FOR NO MORE THEN 22 HOURS (+2 buffer)
                For i = hcStart To Min(23, (hcStart + hcMid))
                    ' Every hour from hcStart to hcStart + hcMid inclusive is set to RAINSNOW.
                    ' These slots no longer hold -99, so the anchor and interpolation passes leave
                    ' them alone unless RAINSNOW is itself -99.
                    vcActual(i) = RAINSNOW
                    ' 2000 * Rnd() lies in [0, 2000) and is then forced into the season band. In
                    ' the hot seasons it is never below 700. In the cold seasons the 3000 cap is
                    ' never reached.
                    ccActual(i) = Min(Max((2000.0# * Rnd()), minCC), maxCC)
                    wsActual(i) = WSfromVC(vcActual(i), ccActual(i))
                    wdActual(i) = WDfromVC(vcActual(i), ccActual(i))
                    wgActual(i) = WGfromVWS(vcActual(i), wsActual(i), bStorm)
                    wtActual(i) = WTfromVWS(vcActual(i), wsActual(i), bStorm)
                Next
                'ensure weather immeadiately before rain event is consistent with the event
                If hcStart > 0 Then
                    ' iBefore is the anchor hour (a multiple of 4) at or below the hour before
                    ' rain starts. For example, hcStart 7 gives (6 \ 4) = 1, so hour 4; hcStart 4
                    ' gives hour 0. Writing vcMinus there presets that anchor, so the walk from it
                    ' leads into the rain.
                    iBefore = Max(4 * ((hcStart - 1) \ 4), 0)
                    vcActual(iBefore) = vcMinus
                    ' CBfromV gets the season band, so the cloud value for this anchor follows the
                    ' same limits as the random anchors.
                    ccActual(iBefore) = CBfromV(vcActual(iBefore), minCC, maxCC)
                    wsActual(iBefore) = WSfromVC(vcActual(iBefore), ccActual(iBefore))
                    wdActual(iBefore) = WDfromVC(vcActual(iBefore), ccActual(iBefore))
                    wgActual(iBefore) = WGfromVWS(vcActual(iBefore), wsActual(iBefore), bStorm)
                    wtActual(iBefore) = WTfromVWS(vcActual(iBefore), wsActual(iBefore), bStorm)
                Else
                    ' hcStart is clamped to at least 1, so this branch only shows an information
                    ' message and writes nothing.
                    MessageBox("subDailyWeather: uncoded branch #1", MsgBoxStyle.Information)
                End If

                If hcStart + hcMid < 23 Then
                    ' iAfter is the next multiple of 4 past the rounded rain end, capped at 23.
                    ' For example, hcStart 7 plus hcMid 5 gives 12 / 4 = 3, so hour 16. An end of
                    ' 14 gives 3.5, which CInt rounds to 4, so hour 20.
                    iAfter = Min(4 * (CInt((hcStart + hcMid) / 4) + 1), 23)
                    vcActual(iAfter) = vcPlus
                    ccActual(iAfter) = CBfromV(vcActual(iAfter), minCC, maxCC)
                    wsActual(iAfter) = WSfromVC(vcActual(iAfter), ccActual(iAfter))
                    wdActual(iAfter) = WDfromVC(vcActual(iAfter), ccActual(iAfter))
                    wgActual(iAfter) = WGfromVWS(vcActual(iAfter), wsActual(iAfter), bStorm)
                    wtActual(iAfter) = WTfromVWS(vcActual(iAfter), wsActual(iAfter), bStorm)
                Else
                    ' With the rain end capped at 22 this test fails only in theory. It just shows
                    ' a message.
                    MessageBox("subDailyWeather: uncoded branch #2", MsgBoxStyle.Information)
                End If

                'DURING THUNDER RAIN
                If ThunderEvent = "yes" Then
                    ' Thunder is placed at the rain midpoint. For example, start 7 and duration 5
                    ' give 9.5, which rounds to hour 10 when stored in the Integer ihct.
                    ihct = Min(hcStart + hcMid / 2, 23)

                    ' This is written after the rain and its neighbours, so THUNDER replaces
                    ' RAINSNOW for that hour. Cloud is pinned to the bottom of the season band.
                    vcActual(ihct) = THUNDER
                    ccActual(ihct) = minCC
                    wsActual(ihct) = WSfromVC(vcActual(ihct), ccActual(ihct))
                    wdActual(ihct) = WDfromVC(vcActual(ihct), ccActual(ihct))
                    wgActual(ihct) = WGfromVWS(vcActual(ihct), wsActual(ihct), bStorm)
                    wtActual(ihct) = WTfromVWS(vcActual(ihct), wsActual(ihct), bStorm)

                End If
            End If

            'CORRECT EXISTING TREND
            If vcActual(0) = -99 Then
                ' Hour 0 steps from the caller's last code by CInt(ScaleVC * Rnd() - TrendVC),
                ' which spans about -TrendVC to ScaleVC - TrendVC. The result is clamped between
                ' CLEAR and the larger of vcMinus and vcPlus. A preset hour 0, for example from
                ' rain starting at hours 1 to 4, skips this block.
                vcActual(0) = Min(Max(LastVisibilityCode + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ' Cloud is weighted three quarters to yesterday's value for continuity. For
                ' example, a last value of 1000 and a CBfromV result of 2000 give 0.75 * 1000 +
                ' 0.25 * 2000 = 1250.
                ccActual(0) = 0.75 * LastCloudHeightCode + 0.25 * CBfromV(vcActual(0), minCC, maxCC)

                ' Wind speed uses the same 75/25 blend with the last speed.
                wsActual(0) = 0.75 * LastWindSpeed + 0.25 * WSfromVC(vcActual(0), ccActual(0))
                wdActual(0) = WDfromVC(vcActual(0), ccActual(0))
                ' The new direction is shifted by 360 so that it sits within 180 degrees of the
                ' last direction. The blend below then turns the short way. For example, a last
                ' direction of 350 and a new one of 10 differ by -340, so the new value becomes
                ' 370.
                If wdActual(0) - LastWindDirection > 180 Then
                    wdActual(0) -= 360
                ElseIf wdActual(0) - LastWindDirection < -180 Then
                    wdActual(0) += 360
                End If
                ' The blend keeps 80% of the new direction. Continuing the example, 0.2 * 350 +
                ' 0.8 * 370 = 366, and the check below brings that back to 6.
                wdActual(0) = 0.2 * LastWindDirection + 0.8 * wdActual(0)
                ' This undoes the 360 shift when the blend lands outside 0..360. A value of
                ' exactly 360 or 0 is left as it is.
                If wdActual(0) > 360 Then
                    wdActual(0) -= 360
                ElseIf wdActual(0) < 0 Then
                    wdActual(0) += 360
                End If
                ' Gust and turbulence are computed from the already blended hour-0 code and speed,
                ' not blended themselves.
                wgActual(0) = WGfromVWS(vcActual(0), wsActual(0), bStorm)
                wtActual(0) = WTfromVWS(vcActual(0), wsActual(0), bStorm)

            End If

            ' Each later anchor walks from the previous anchor with the same step and clamp as
            ' hour 0. The anchors must therefore be built in order 0, 4, 8, 12, 16, 20, 23. A
            ' preset anchor, such as iBefore or iAfter, becomes the base for the next one.
            If vcActual(4) = -99 Then
                vcActual(4) = Min(Max(vcActual(0) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ' Unlike hour 0, anchors from hour 4 onward take cloud and wind straight from the
                ' helpers, with no blending.
                ccActual(4) = CBfromV(vcActual(4), minCC, maxCC)

                wsActual(4) = WSfromVC(vcActual(4), ccActual(4))
                wdActual(4) = WDfromVC(vcActual(4), ccActual(4))
                wgActual(4) = WGfromVWS(vcActual(4), wsActual(4), bStorm)
                wtActual(4) = WTfromVWS(vcActual(4), wsActual(4), bStorm)
            End If

            ' Hour 8 continues the walk from hour 4, whether hour 4 was generated here or preset
            ' by the rain pass.
            If vcActual(8) = -99 Then
                vcActual(8) = Min(Max(vcActual(4) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ccActual(8) = CBfromV(vcActual(8), minCC, maxCC)

                wsActual(8) = WSfromVC(vcActual(8), ccActual(8))
                wdActual(8) = WDfromVC(vcActual(8), ccActual(8))
                wgActual(8) = WGfromVWS(vcActual(8), wsActual(8), bStorm)
                wtActual(8) = WTfromVWS(vcActual(8), wsActual(8), bStorm)
            End If

            ' Hour 12 walks from hour 8 with the same clamp, so a preset anchor at 8 shapes every
            ' later anchor.
            If vcActual(12) = -99 Then
                vcActual(12) = Min(Max(vcActual(8) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ccActual(12) = CBfromV(vcActual(12), minCC, maxCC)

                wsActual(12) = WSfromVC(vcActual(12), ccActual(12))
                wdActual(12) = WDfromVC(vcActual(12), ccActual(12))
                wgActual(12) = WGfromVWS(vcActual(12), wsActual(12), bStorm)
                wtActual(12) = WTfromVWS(vcActual(12), wsActual(12), bStorm)
            End If


            ' Hour 16 walks from hour 12 by the same rule.
            If vcActual(16) = -99 Then
                vcActual(16) = Min(Max(vcActual(12) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ccActual(16) = CBfromV(vcActual(16), minCC, maxCC)

                wsActual(16) = WSfromVC(vcActual(16), ccActual(16))
                wdActual(16) = WDfromVC(vcActual(16), ccActual(16))
                wgActual(16) = WGfromVWS(vcActual(16), wsActual(16), bStorm)
                wtActual(16) = WTfromVWS(vcActual(16), wsActual(16), bStorm)
            End If

            ' Hour 20 walks from hour 16 by the same rule.
            If vcActual(20) = -99 Then
                vcActual(20) = Min(Max(vcActual(16) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ccActual(20) = CBfromV(vcActual(20), minCC, maxCC)

                wsActual(20) = WSfromVC(vcActual(20), ccActual(20))
                wdActual(20) = WDfromVC(vcActual(20), ccActual(20))
                wgActual(20) = WGfromVWS(vcActual(20), wsActual(20), bStorm)
                wtActual(20) = WTfromVWS(vcActual(20), wsActual(20), bStorm)
            End If

            ' The last anchor is hour 23, only three hours after hour 20. This is why the final
            ' segment below divides by 3 instead of 4.
            If vcActual(23) = -99 Then
                vcActual(23) = Min(Max(vcActual(20) + CInt((ScaleVC * Rnd()) - TrendVC), CLEAR), Max(vcMinus, vcPlus))

                ccActual(23) = CBfromV(vcActual(23), minCC, maxCC)

                wsActual(23) = WSfromVC(vcActual(23), ccActual(23))
                wdActual(23) = WDfromVC(vcActual(23), ccActual(23))
                wgActual(23) = WGfromVWS(vcActual(23), wsActual(23), bStorm)
                wtActual(23) = WTfromVWS(vcActual(23), wsActual(23), bStorm)
            End If

            ' The four hours from anchor 0 to anchor 4 are filled in equal steps. For example, a
            ' cloud value of 1000 at hour 0 and 2000 at hour 4 give stepCC = 250, so hours 1 to 3
            ' get 1250, 1500 and 1750.
            stepVC = CDbl((vcActual(4) - vcActual(0)) / 4.0#)
            stepCC = CDbl((ccActual(4) - ccActual(0)) / 4.0#)
            stepWS = CDbl((wsActual(4) - wsActual(0)) / 4.0#)
            ' The direction step takes the shorter way round the circle. For example, 350 at hour
            ' 0 and 10 at hour 4 differ by -340, so stepWD = (10 - 350 + 360) / 4 = 5.
            If wdActual(4) - wdActual(0) > 180 Then
                stepWD = CDbl((wdActual(4) - wdActual(0) - 360.0#) / 4.0#)
            Else
                If wdActual(4) - wdActual(0) < -180 Then
                    stepWD = CDbl((wdActual(4) - wdActual(0) + 360.0#) / 4.0#)
                Else
                    stepWD = CDbl((wdActual(4) - wdActual(0)) / 4.0#)
                End If
            End If

            ' Only hours still at -99 are interpolated, so rain and thunder hours inside a segment
            ' keep their values. The steps still run between the two anchors and ignore those
            ' preset hours.
            If vcActual(1) = -99 Then
                vcActual(1) = CInt(vcActual(0) + stepVC)
                ccActual(1) = CInt(ccActual(0) + stepCC)
                wsActual(1) = CInt(wsActual(0) + stepWS)
                ' Continuing the example, hour 1 gets 355, hour 2 gets 360, and hour 3 gets 365,
                ' which the wrap below turns into 5.
                wdActual(1) = CInt(wdActual(0) + stepWD)
                If wdActual(1) > 360 Then
                    wdActual(1) -= 360
                Else
                    If wdActual(1) < 0 Then
                        wdActual(1) += 360
                    End If
                End If
                ' Gust and turbulence are not interpolated. Each in-between hour copies them from
                ' the segment's first anchor.
                wgActual(1) = wgActual(0)
                wtActual(1) = wtActual(0)
            End If

            If vcActual(2) = -99 Then
                ' All four quantities are rounded with CInt after adding the step. Rounded code
                ' and speed values can therefore differ from the exact linear path by up to half a
                ' unit.
                vcActual(2) = CInt(vcActual(0) + 2 * stepVC)
                ccActual(2) = CInt(ccActual(0) + 2 * stepCC)
                wsActual(2) = CInt(wsActual(0) + 2 * stepWS)
                wdActual(2) = CInt(wdActual(0) + 2 * stepWD)
                If wdActual(2) > 360 Then
                    wdActual(2) -= 360
                Else
                    If wdActual(2) < 0 Then
                        wdActual(2) += 360
                    End If
                End If
                wgActual(2) = wgActual(0)
                wtActual(2) = wtActual(0)
            End If

            If vcActual(3) = -99 Then
                vcActual(3) = CInt(vcActual(0) + 3 * stepVC)
                ccActual(3) = CInt(ccActual(0) + 3 * stepCC)
                wsActual(3) = CInt(wsActual(0) + 3 * stepWS)
                wdActual(3) = CInt(wdActual(0) + 3 * stepWD)
                If wdActual(3) > 360 Then
                    wdActual(3) -= 360
                Else
                    If wdActual(3) < 0 Then
                        wdActual(3) += 360
                    End If
                End If
                wgActual(3) = wgActual(0)
                wtActual(3) = wtActual(0)
            End If

            ' The 4 to 8 segment repeats the same scheme. Steps are recomputed from the new pair
            ' of anchors, and hours 5 to 7 copy gust and turbulence from hour 4.
            stepVC = CDbl((vcActual(8) - vcActual(4)) / 4.0#)
            stepCC = CDbl((ccActual(8) - ccActual(4)) / 4.0#)
            stepWS = CDbl((wsActual(8) - wsActual(4)) / 4.0#)
            If wdActual(8) - wdActual(4) > 180 Then
                stepWD = CDbl((wdActual(8) - wdActual(4) - 360.0#) / 4.0#)
            Else
                If wdActual(8) - wdActual(4) < -180 Then
                    stepWD = CDbl((wdActual(8) - wdActual(4) + 360.0#) / 4.0#)
                Else
                    stepWD = CDbl((wdActual(8) - wdActual(4)) / 4.0#)
                End If
            End If

            If vcActual(5) = -99 Then
                vcActual(5) = CInt(vcActual(4) + stepVC)
                ccActual(5) = CInt(ccActual(4) + stepCC)
                wsActual(5) = CInt(wsActual(4) + stepWS)
                wdActual(5) = CInt(wdActual(4) + stepWD)
                If wdActual(5) > 360 Then
                    wdActual(5) -= 360
                Else
                    If wdActual(5) < 0 Then
                        wdActual(5) += 360
                    End If
                End If
                wgActual(5) = wgActual(4)
                wtActual(5) = wtActual(4)
            End If

            If vcActual(6) = -99 Then
                vcActual(6) = CInt(vcActual(4) + 2 * stepVC)
                ccActual(6) = CInt(ccActual(4) + 2 * stepCC)
                wsActual(6) = CInt(wsActual(4) + 2 * stepWS)
                wdActual(6) = CInt(wdActual(4) + 2 * stepWD)
                If wdActual(6) > 360 Then
                    wdActual(6) -= 360
                Else
                    If wdActual(6) < 0 Then
                        wdActual(6) += 360
                    End If
                End If
                wgActual(6) = wgActual(4)
                wtActual(6) = wtActual(4)
            End If

            If vcActual(7) = -99 Then
                vcActual(7) = CInt(vcActual(4) + 3 * stepVC)
                ccActual(7) = CInt(ccActual(4) + 3 * stepCC)
                wsActual(7) = CInt(wsActual(4) + 3 * stepWS)
                wdActual(7) = CInt(wdActual(4) + 3 * stepWD)
                If wdActual(7) > 360 Then
                    wdActual(7) -= 360
                Else
                    If wdActual(7) < 0 Then
                        wdActual(7) += 360
                    End If
                End If
                wgActual(7) = wgActual(4)
                wtActual(7) = wtActual(4)
            End If

            ' The 8 to 12 segment repeats the same scheme, with hours 9 to 11 taking gust and
            ' turbulence from hour 8.
            stepVC = CDbl((vcActual(12) - vcActual(8)) / 4.0#)
            stepCC = CDbl((ccActual(12) - ccActual(8)) / 4.0#)
            stepWS = CDbl((wsActual(12) - wsActual(8)) / 4.0#)
            If wdActual(12) - wdActual(8) > 180 Then
                stepWD = CDbl((wdActual(12) - wdActual(8) - 360.0#) / 4.0#)
            Else
                If wdActual(12) - wdActual(8) < -180 Then
                    stepWD = CDbl((wdActual(12) - wdActual(8) + 360.0#) / 4.0#)
                Else
                    stepWD = CDbl((wdActual(12) - wdActual(8)) / 4.0#)
                End If
            End If

            If vcActual(9) = -99 Then
                vcActual(9) = CInt(vcActual(8) + stepVC)
                ccActual(9) = CInt(ccActual(8) + stepCC)
                wsActual(9) = CInt(wsActual(8) + stepWS)
                wdActual(9) = CInt(wdActual(8) + stepWD)
                If wdActual(9) > 360 Then
                    wdActual(9) -= 360
                Else
                    If wdActual(9) < 0 Then
                        wdActual(9) += 360
                    End If
                End If
                wgActual(9) = wgActual(8)
                wtActual(9) = wtActual(8)
            End If

            If vcActual(10) = -99 Then
                vcActual(10) = CInt(vcActual(8) + 2 * stepVC)
                ccActual(10) = CInt(ccActual(8) + 2 * stepCC)
                wsActual(10) = CInt(wsActual(8) + 2 * stepWS)
                wdActual(10) = CInt(wdActual(8) + 2 * stepWD)
                If wdActual(10) > 360 Then
                    wdActual(10) -= 360
                Else
                    If wdActual(10) < 0 Then
                        wdActual(10) += 360
                    End If
                End If
                wgActual(10) = wgActual(8)
                wtActual(10) = wtActual(8)
            End If


            If vcActual(11) = -99 Then
                vcActual(11) = CInt(vcActual(8) + 3 * stepVC)
                ccActual(11) = CInt(ccActual(8) + 3 * stepCC)
                wsActual(11) = CInt(wsActual(8) + 3 * stepWS)
                wdActual(11) = CInt(wdActual(8) + 3 * stepWD)
                If wdActual(11) > 360 Then
                    wdActual(11) -= 360
                Else
                    If wdActual(11) < 0 Then
                        wdActual(11) += 360
                    End If
                End If
                wgActual(11) = wgActual(8)
                wtActual(11) = wtActual(8)
            End If


            ' The 12 to 16 segment repeats the same scheme, with hours 13 to 15 taking gust and
            ' turbulence from hour 12.
            stepVC = CDbl((vcActual(16) - vcActual(12)) / 4.0#)
            stepCC = CDbl((ccActual(16) - ccActual(12)) / 4.0#)
            stepWS = CDbl((wsActual(16) - wsActual(12)) / 4.0#)
            If wdActual(16) - wdActual(12) > 180 Then
                stepWD = CDbl((wdActual(16) - wdActual(12) - 360.0#) / 4.0#)

            Else
                If wdActual(16) - wdActual(12) < -180 Then
                    stepWD = CDbl((wdActual(16) - wdActual(12) + 360.0#) / 4.0#)
                Else
                    stepWD = CDbl((wdActual(16) - wdActual(12)) / 4.0#)
                End If
            End If

            If vcActual(13) = -99 Then
                vcActual(13) = CInt(vcActual(12) + stepVC)
                ccActual(13) = CInt(ccActual(12) + stepCC)
                wsActual(13) = CInt(wsActual(12) + stepWS)
                wdActual(13) = CInt(wdActual(12) + stepWD)
                If wdActual(13) > 360 Then
                    wdActual(13) -= 360
                Else
                    If wdActual(13) < 0 Then
                        wdActual(13) += 360
                    End If
                End If
                wgActual(13) = wgActual(12)
                wtActual(13) = wtActual(12)
            End If


            If vcActual(14) = -99 Then
                vcActual(14) = CInt(vcActual(12) + 2 * stepVC)
                ccActual(14) = CInt(ccActual(12) + 2 * stepCC)
                wsActual(14) = CInt(wsActual(12) + 2 * stepWS)
                wdActual(14) = CInt(wdActual(12) + 2 * stepWD)
                If wdActual(14) > 360 Then
                    wdActual(14) -= 360
                Else
                    If wdActual(14) < 0 Then
                        wdActual(14) += 360
                    End If
                End If
                wgActual(14) = wgActual(12)
                wtActual(14) = wtActual(12)

            End If

            If vcActual(15) = -99 Then
                vcActual(15) = CInt(vcActual(12) + 3 * stepVC)
                ccActual(15) = CInt(ccActual(12) + 3 * stepCC)
                wsActual(15) = CInt(wsActual(12) + 3 * stepWS)
                wdActual(15) = CInt(wdActual(12) + 3 * stepWD)
                If wdActual(15) > 360 Then
                    wdActual(15) -= 360
                Else
                    If wdActual(15) < 0 Then
                        wdActual(15) += 360
                    End If
                End If
                wgActual(15) = wgActual(12)
                wtActual(15) = wtActual(12)
            End If


            ' The 16 to 20 segment repeats the same scheme, with hours 17 to 19 taking gust and
            ' turbulence from hour 16.
            stepVC = CDbl((vcActual(20) - vcActual(16)) / 4.0#)
            stepCC = CDbl((ccActual(20) - ccActual(16)) / 4.0#)
            stepWS = CDbl((wsActual(20) - wsActual(16)) / 4.0#)
            If wdActual(20) - wdActual(16) > 180 Then
                stepWD = CDbl((wdActual(20) - wdActual(16) - 360.0#) / 4.0#)
            Else
                If wdActual(20) - wdActual(16) < -180 Then
                    stepWD = CDbl((wdActual(20) - wdActual(16) + 360.0#) / 4.0#)
                Else
                    stepWD = CDbl((wdActual(20) - wdActual(16)) / 4.0#)
                End If
            End If

            If vcActual(17) = -99 Then
                vcActual(17) = CInt(vcActual(16) + stepVC)
                ccActual(17) = CInt(ccActual(16) + stepCC)
                wsActual(17) = CInt(wsActual(16) + stepWS)
                wdActual(17) = CInt(wdActual(16) + stepWD)
                If wdActual(17) > 360 Then
                    wdActual(17) -= 360
                Else
                    If wdActual(17) < 0 Then
                        wdActual(17) += 360
                    End If
                End If
                wgActual(17) = wgActual(16)
                wtActual(17) = wtActual(16)
            End If


            If vcActual(18) = -99 Then
                vcActual(18) = CInt(vcActual(16) + 2 * stepVC)
                ccActual(18) = CInt(ccActual(16) + 2 * stepCC)
                wsActual(18) = CInt(wsActual(16) + 2 * stepWS)
                wdActual(18) = CInt(wdActual(16) + 2 * stepWD)
                If wdActual(18) > 360 Then
                    wdActual(18) -= 360
                Else
                    If wdActual(18) < 0 Then
                        wdActual(18) += 360
                    End If
                End If
                wgActual(18) = wgActual(16)
                wtActual(18) = wtActual(16)
            End If


            If vcActual(19) = -99 Then
                vcActual(19) = CInt(vcActual(16) + 3 * stepVC)
                ccActual(19) = CInt(ccActual(16) + 3 * stepCC)
                wsActual(19) = CInt(wsActual(16) + 3 * stepWS)
                wdActual(19) = CInt(wdActual(16) + 3 * stepWD)
                If wdActual(19) > 360 Then
                    wdActual(19) -= 360
                Else
                    If wdActual(19) < 0 Then
                        wdActual(19) += 360
                    End If
                End If
                wgActual(19) = wgActual(16)
                wtActual(19) = wtActual(16)
            End If


            ' A divisor of 3 makes hour 20 plus 3 steps land exactly on hour 23, with the same
            ' shortest-way direction rule.
            stepVC = CDbl((vcActual(23) - vcActual(20)) / 3.0#)
            stepCC = CDbl((ccActual(23) - ccActual(20)) / 3.0#)
            stepWS = CDbl((wsActual(23) - wsActual(20)) / 3.0#)
            If wdActual(23) - wdActual(20) > 180 Then
                stepWD = CDbl((wdActual(23) - wdActual(20) - 360.0#) / 3.0#)
            Else
                If wdActual(23) - wdActual(20) < -180 Then
                    stepWD = CDbl((wdActual(23) - wdActual(20) + 360.0#) / 3.0#)
                Else
                    stepWD = CDbl((wdActual(23) - wdActual(20)) / 3.0#)
                End If
            End If

            ' Only hours 21 and 22 lie between the last two anchors. Hour 23 was set in the anchor
            ' pass.
            If vcActual(21) = -99 Then
                vcActual(21) = CInt(vcActual(20) + stepVC)
                ccActual(21) = CInt(ccActual(20) + stepCC)
                wsActual(21) = CInt(wsActual(20) + stepWS)
                wdActual(21) = CInt(wdActual(20) + stepWD)
                If wdActual(21) > 360 Then
                    wdActual(21) -= 360
                Else
                    If wdActual(21) < 0 Then
                        wdActual(21) += 360
                    End If
                End If
                wgActual(21) = wgActual(20)
                wtActual(21) = wtActual(20)
            End If


            If vcActual(22) = -99 Then
                vcActual(22) = CInt(vcActual(20) + 2 * stepVC)
                ccActual(22) = CInt(ccActual(20) + 2 * stepCC)
                wsActual(22) = CInt(wsActual(20) + 2 * stepWS)
                wdActual(22) = CInt(wdActual(20) + 2 * stepWD)
                If wdActual(22) > 360 Then
                    wdActual(22) -= 360
                Else
                    If wdActual(22) < 0 Then
                        wdActual(22) += 360
                    End If
                End If
                wgActual(22) = wgActual(20)
                wtActual(22) = wtActual(20)
            End If
            ' Each side's forecast for every hour is drawn from the finished actual series. This
            ' loop must therefore run after all interpolation.
            For i = 0 To 23
                ' Rnd() > pPredictionAxis happens with probability 1 - pPredictionAxis when that
                ' value is between 0 and 1. Such hours use the wider abnormal offset instead of
                ' the normal one.
                If Rnd() > pPredictionAxis Then ' outside prediciton range
                    ' The offset (2R + 1) * Rnd() - R lies in [-R, R + 1) for range R. The sum is
                    ' then clamped to CLEAR..THUNDER. Cloud and wind are derived again from the
                    ' perturbed code, not copied from the actual series.
                    vcAxis(i) = Min(Max(vcActual(i) + ((2 * AbnormalRangeAxis + 1) * Rnd()) - AbnormalRangeAxis, CLEAR), THUNDER)
                    ccAxis(i) = CBfromV(vcAxis(i), minCC, maxCC)
                    wsAxis(i) = WSfromVC(vcAxis(i), ccAxis(i))
                    ' The forecast direction is the actual direction plus a jitter of at most 2.5
                    ' degrees either way. No 0..360 wrap is applied to it.
                    wdAxis(i) = wdActual(i) + (5 * (Rnd() - 0.5))
                    wgAxis(i) = WGfromVWS(vcAxis(i), wsAxis(i), bStorm)
                    wtAxis(i) = WTfromVWS(vcAxis(i), wsAxis(i), bStorm)
                Else ' inside normal range
                    vcAxis(i) = Min(Max(vcActual(i) + ((2 * NormalRangeAxis + 1) * Rnd()) - NormalRangeAxis, CLEAR), THUNDER)
                    ccAxis(i) = CBfromV(vcAxis(i), minCC, maxCC)
                    wsAxis(i) = WSfromVC(vcAxis(i), ccAxis(i))
                    wdAxis(i) = wdActual(i) + (5 * (Rnd() - 0.5))
                    wgAxis(i) = WGfromVWS(vcAxis(i), wsAxis(i), bStorm)
                    wtAxis(i) = WTfromVWS(vcAxis(i), wsAxis(i), bStorm)
                End If

                ' The Allied forecast draws its own random numbers and uses its own probability
                ' and ranges. Its errors are therefore independent of the Axis forecast.
                If Rnd() > pPredictionAllied Then
                    vcAllied(i) = Min(Max(vcActual(i) + ((2 * AbnormalRangeAllied + 1) * Rnd()) - AbnormalRangeAllied, CLEAR), THUNDER)
                    ccAllied(i) = CBfromV(vcAllied(i), minCC, maxCC)
                    wsAllied(i) = WSfromVC(vcAllied(i), ccAllied(i))
                    wdAllied(i) = wdActual(i) + (5 * (Rnd() - 0.5))
                    wgAllied(i) = WGfromVWS(vcAllied(i), wsAllied(i), bStorm)
                    wtAllied(i) = WTfromVWS(vcAllied(i), wsAllied(i), bStorm)
                Else ' inside normal range
                    vcAllied(i) = Min(Max(vcActual(i) + ((2 * NormalRangeAllied + 1) * Rnd()) - NormalRangeAllied, CLEAR), THUNDER)
                    ccAllied(i) = CBfromV(vcAllied(i), minCC, maxCC)
                    wsAllied(i) = WSfromVC(vcAllied(i), ccAllied(i))
                    wdAllied(i) = wdActual(i) + (5 * (Rnd() - 0.5))
                    wgAllied(i) = WGfromVWS(vcAllied(i), wsAllied(i), bStorm)
                    wtAllied(i) = WTfromVWS(vcAllied(i), wsAllied(i), bStorm)
                End If
            Next i
        Catch ex As Exception
            ' On any exception the arrays keep whatever hours were filled before the failure, and
            ' the error number and text are shown in a critical message.
            MessageBox("modWeather.subDailyWeather: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub

End Module
