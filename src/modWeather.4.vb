' Keeps one campaign sector's hourly weather table filled ahead of the campaign clock and rates
' the outlook for the next day. Rows stored after CampaignDate are loaded into 72-slot parallel
' arrays, one set for each of the Actual, Axis and Allied views of each quantity. The last loaded
' hour is handed to subDailyWeather, whose 24 returned hours are appended both to the arrays and
' to the table. The Axis and Allied arrays are then scanned in sliding 6-hour and 24-hour windows,
' and Forecast turns each window into outlook text that is written back with UPDATE commands.
' Option Strict Off lets the late-bound recordset field values be assigned straight into the typed
' arrays.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Public Module modWeather

    ''' <summary>
    ''' Extends a sector's weather by 24 hourly records past the last one stored after CampaignDate,
    ''' unless the stored ones already reach 48 hours past CampaignDate, then recomputes the four
    ''' outlook strings for the first 24 hours after CampaignDate. Array
    ''' slot i always stands for the hour CampaignDate + (i + 1). Each INSERT and UPDATE runs as its
    ''' own command, so rows written before a failure stay in the table.
    ''' </summary>
    Public Sub subIncrementWeather(ByVal item As Integer, ByVal strSector As String, ByVal CampaignDate As Date)

        '**************************************************************
        'This Sub calculates subsequent weather records
        '**************************************************************
        Dim rsTempWeather As New ADODB.Recordset
        ' Slots 0 to 71. At most 48 stored rows, or 47 plus 24 generated rows, fill indices 0 to
        ' 70, and the outlook windows read up to index 46.
        Dim strSeqNum(71) As String
        ' Text form of CampaignDate from DT2SN, used as a lower bound in the SELECT. The strict
        ' ">" there keeps the CampaignDate hour itself out of the arrays.
        Dim strForeSequence As String
        Dim strSQL As String
        ' Sector name with each single quote doubled, so it can sit inside the quoted SQL literals
        ' of the SELECT, the INSERTs and the UPDATEs.
        Dim strSectorSQL As String
        ' The Actual arrays are loaded, extended and inserted, but no outlook is computed from
        ' them.
        Dim intVisibility(71) As Integer
        Dim intCloudBase(71) As Integer
        Dim intWindSpeed(71) As Integer
        Dim intWindDirection(71) As Integer
        Dim intWindGust(71) As Integer
        Dim intTurbulence(71) As Integer
        ' Axis view of each quantity. Visibility, wind speed, wind direction and gust feed the
        ' Axis outlooks; cloud base and turbulence are only carried into the INSERT.
        Dim AxisVis(71) As Integer
        Dim AxisCB(71) As Integer
        Dim AxisWS(71) As Integer
        Dim AxisWD(71) As Integer
        Dim AxisWG(71) As Integer
        Dim AxisWT(71) As Integer
        ' Allied view, laid out and used exactly like the Axis arrays.
        Dim AlliedVis(71) As Integer
        Dim AlliedCB(71) As Integer
        Dim AlliedWS(71) As Integer
        Dim AlliedWD(71) As Integer
        Dim AlliedWG(71) As Integer
        Dim AlliedWT(71) As Integer
        ' The Next arrays have 24 slots, all starting at -99, which are handed to subDailyWeather.
        ' Slot y of each array is read back as the values for the y-th new hour, so a slot left at
        ' -99 is stored as -99.
        Dim NextVis() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextCB() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextWS() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextWD() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextWG() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextWT() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisVis() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisCB() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisWS() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisWD() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisWG() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAxisWT() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedVis() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedCB() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedWS() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedWD() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedWG() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        Dim NextAlliedWT() As Integer = {-99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99, -99}
        ' Outlook strings by slot. Values loaded from the table are replaced for slots 0 to 23
        ' before anything is written back.
        Dim AxisOut6hr(71) As String
        Dim AxisOut24hr(71) As String
        Dim AlliedOut6hr(71) As String
        Dim AlliedOut24hr(71) As String
        ' Index of the last loaded row, and so of the hour the new day continues from. It is F -
        ' 1.
        Dim intLastRecord As Integer
        ' Count of rows loaded. It stays 48 after a full read, and that is what the append loop
        ' tests to skip the new day.
        Dim F As Integer
        Dim x As Integer
        Dim y As Integer

        ' For each measure and side there is a slot-y value (Short), plus the average, minimum and
        ' maximum of the 6-hour and 24-hour windows starting at slot y. All of these are reset for
        ' every y in the outlook loop.
        Dim intAxisVisShort As Integer
        Dim dblAxisVisAverage6 As Double
        Dim intAxisVisMin6 As Integer
        Dim intAxisVisMax6 As Integer
        Dim dblAxisVisAverage24 As Double
        Dim intAxisVisMin24 As Integer
        Dim intAxisVisMax24 As Integer

        Dim intAxisWSShort As Integer
        Dim dblAxisWSAverage6 As Double
        Dim dblAxisWSMin6 As Double
        Dim dblAxisWSMax6 As Double
        Dim dblAxisWSAverage24 As Double
        Dim dblAxisWSMin24 As Double
        Dim dblAxisWSMax24 As Double

        Dim intAxisWDShort As Integer
        Dim dblAxisWDAverage6 As Double
        Dim dblAxisWDMin6 As Double
        Dim dblAxisWDMax6 As Double
        Dim dblAxisWDAverage24 As Double
        Dim dblAxisWDMin24 As Double
        Dim dblAxisWDMax24 As Double

        Dim intAxisWGShort As Integer
        Dim dblAxisWGAverage6 As Double
        Dim dblAxisWGMin6 As Double
        Dim dblAxisWGMax6 As Double
        Dim dblAxisWGAverage24 As Double
        Dim dblAxisWGMin24 As Double
        Dim dblAxisWGMax24 As Double

        Dim intAlliedVisShort As Integer
        Dim dblAlliedVisAverage6 As Double
        Dim intAlliedVisMin6 As Integer
        Dim intAlliedVisMax6 As Integer
        Dim dblAlliedVisAverage24 As Double
        Dim intAlliedVisMin24 As Integer
        Dim intAlliedVisMax24 As Integer

        Dim intAlliedWSShort As Integer
        Dim dblAlliedWSAverage6 As Double
        Dim dblAlliedWSMin6 As Double
        Dim dblAlliedWSMax6 As Double
        Dim dblAlliedWSAverage24 As Double
        Dim dblAlliedWSMin24 As Double
        Dim dblAlliedWSMax24 As Double

        Dim intAlliedWDShort As Integer
        Dim dblAlliedWDAverage6 As Double
        Dim dblAlliedWDMin6 As Double
        Dim dblAlliedWDMax6 As Double
        Dim dblAlliedWDAverage24 As Double
        Dim dblAlliedWDMin24 As Double
        Dim dblAlliedWDMax24 As Double

        Dim intAlliedWGShort As Integer
        Dim dblAlliedWGAverage6 As Double
        Dim dblAlliedWGMin6 As Double
        Dim dblAlliedWGMax6 As Double
        Dim dblAlliedWGAverage24 As Double
        Dim dblAlliedWGMin24 As Double
        Dim dblAlliedWGMax24 As Double
        ' Every database step runs inside this Try, so a failure at any point stops the rest and
        ' reports through the Catch. Commands already executed are not undone.
        Try

            strSectorSQL = Replace(strSector, "'", "''")
            ' The SELECT compares and orders Sequence_Number as text. The hours come back in time
            ' order only if DT2SN strings sort the way their dates do.
            strForeSequence = DT2SN(CampaignDate)
            strSQL = "SELECT * FROM Sector_Weather WHERE Campaign_Sector = '" & strSectorSQL & "' AND Sequence_Number > '" & strForeSequence & "' ORDER BY Sequence_Number"
            Call openDBRecordset(item, rsTempWeather, strSQL)
            ' F doubles as the write index for each loaded row.
            F = 0
            ' Reads at most 48 rows, starting with the hour after CampaignDate. With fewer, the last
            ' row read is the last row in the table, and the new day is appended after it.
            Do Until rsTempWeather.EOF Or F > 47
                ' Each field value is converted as it is assigned into a typed array. A Null in
                ' any of these columns fails that conversion and ends in the Catch.
                strSeqNum(F) = rsTempWeather.Fields("Sequence_Number").Value
                intVisibility(F) = rsTempWeather.Fields("Actual_Visibility").Value
                intCloudBase(F) = rsTempWeather.Fields("Actual_CloudBase").Value
                intWindSpeed(F) = rsTempWeather.Fields("Actual_WindSpeed").Value
                intWindDirection(F) = rsTempWeather.Fields("Actual_WindDirection").Value
                intWindGust(F) = rsTempWeather.Fields("Actual_WindGust").Value
                intTurbulence(F) = rsTempWeather.Fields("Actual_WindTurbulence").Value
                AxisVis(F) = rsTempWeather.Fields("Axis_Visibility").Value
                AxisCB(F) = rsTempWeather.Fields("Axis_CloudBase").Value
                AxisWS(F) = rsTempWeather.Fields("Axis_WindSpeed").Value
                AxisWD(F) = rsTempWeather.Fields("Axis_WindDirection").Value
                AxisWG(F) = rsTempWeather.Fields("Axis_WindGust").Value
                AxisWT(F) = rsTempWeather.Fields("Axis_WindTurbulence").Value
                AlliedVis(F) = rsTempWeather.Fields("Allied_Visibility").Value
                AlliedCB(F) = rsTempWeather.Fields("Allied_CloudBase").Value
                AlliedWS(F) = rsTempWeather.Fields("Allied_WindSpeed").Value
                AlliedWD(F) = rsTempWeather.Fields("Allied_WindDirection").Value
                AlliedWG(F) = rsTempWeather.Fields("Allied_WindGust").Value
                AlliedWT(F) = rsTempWeather.Fields("Allied_WindTurbulence").Value
                AxisOut6hr(F) = rsTempWeather.Fields("Axis_Outlook_6hr").Value
                AxisOut24hr(F) = rsTempWeather.Fields("Axis_Outlook_24hr").Value
                AlliedOut6hr(F) = rsTempWeather.Fields("Allied_Outlook_6hr").Value
                AlliedOut24hr(F) = rsTempWeather.Fields("Allied_Outlook_24hr").Value
                rsTempWeather.MoveNext()
                F = F + 1
            Loop
            ' If no row exists after CampaignDate, F is 0 and this becomes -1. The strSeqNum(-1)
            ' access on the next statement then throws, and nothing is written.
            intLastRecord = F - 1
            rsTempWeather.Close()
            ' Setting the recordset to Nothing here makes the Catch skip its Close when a later
            ' step fails.
            rsTempWeather = Nothing

            ' The new day starts from the last loaded hour only: its sequence number and its
            ' Actual values. The Axis and Allied values of that hour are not passed.
            subDailyWeather(strSeqNum(intLastRecord), intVisibility(intLastRecord), intCloudBase(intLastRecord), intWindSpeed(intLastRecord), intWindDirection(intLastRecord), intWindGust(intLastRecord), intTurbulence(intLastRecord), _
            NextVis, NextCB, NextWS, NextWD, NextWG, NextWT, _
            NextAxisVis, NextAxisCB, NextAxisWS, NextAxisWD, NextAxisWG, NextAxisWT, _
            NextAlliedVis, NextAlliedCB, NextAlliedWS, NextAlliedWD, NextAlliedWG, NextAlliedWT)

            ' New hours go to slots intLastRecord + 1 through intLastRecord + 24. The highest
            ' possible is slot 70, reached when 47 rows were loaded.
            For y = 0 To 23
                ' 48 rows read reach the day after tomorrow already: no new day.
                If F > 47 Then Exit For
                ' Slot i is hour i + 1, so slot intLastRecord + y + 1 is hour intLastRecord + y +
                ' 2. For example, with 30 rows loaded, intLastRecord is 29 and y = 0 fills slot 30
                ' with the hour CampaignDate + 31.
                strSeqNum(intLastRecord + y + 1) = DT2SN(DateAdd(DateInterval.Hour, intLastRecord + y + 2, CampaignDate))
                intVisibility(intLastRecord + y + 1) = NextVis(y)
                intCloudBase(intLastRecord + y + 1) = NextCB(y)
                intWindSpeed(intLastRecord + y + 1) = NextWS(y)
                intWindDirection(intLastRecord + y + 1) = NextWD(y)
                intWindGust(intLastRecord + y + 1) = NextWG(y)
                intTurbulence(intLastRecord + y + 1) = NextWT(y)
                AxisVis(intLastRecord + y + 1) = NextAxisVis(y)
                AxisCB(intLastRecord + y + 1) = NextAxisCB(y)
                AxisWS(intLastRecord + y + 1) = NextAxisWS(y)
                AxisWD(intLastRecord + y + 1) = NextAxisWD(y)
                AxisWG(intLastRecord + y + 1) = NextAxisWG(y)
                AxisWT(intLastRecord + y + 1) = NextAxisWT(y)
                AlliedVis(intLastRecord + y + 1) = NextAlliedVis(y)
                AlliedCB(intLastRecord + y + 1) = NextAlliedCB(y)
                AlliedWS(intLastRecord + y + 1) = NextAlliedWS(y)
                AlliedWD(intLastRecord + y + 1) = NextAlliedWD(y)
                AlliedWG(intLastRecord + y + 1) = NextAlliedWG(y)
                AlliedWT(intLastRecord + y + 1) = NextAlliedWT(y)
                ' New rows are saved with all four outlooks set to 'undefined'. The UPDATE loop
                ' below only replaces outlooks for the first 24 hours after CampaignDate. Rows
                ' beyond that keep 'undefined' until a later call reaches them.
                strSQL = "INSERT INTO Sector_Weather (" _
                        & "Campaign_Sector, " _
                        & "Sequence_Number, " _
                        & "Actual_Visibility, " _
                        & "Actual_CloudBase, " _
                        & "Actual_WindSpeed, " _
                        & "Actual_WindDirection, " _
                        & "Actual_WindGust, " _
                        & "Actual_WindTurbulence, " _
                        & "Axis_Visibility, " _
                        & "Axis_CloudBase, " _
                        & "Axis_WindSpeed, " _
                        & "Axis_WindDirection, " _
                        & "Axis_WindGust, " _
                        & "Axis_WindTurbulence, " _
                        & "Allied_Visibility, " _
                        & "Allied_CloudBase, " _
                        & "Allied_WindSpeed, " _
                        & "Allied_WindDirection, " _
                        & "Allied_WindGust, " _
                        & "Allied_WindTurbulence, " _
                        & "Axis_Outlook_6hr, " _
                        & "Axis_Outlook_24hr, " _
                        & "Allied_Outlook_6hr, " _
                        & "Allied_Outlook_24hr) " _
                        & "VALUES (" _
                        & "'" + strSectorSQL _
                        & "', '" & strSeqNum(intLastRecord + y + 1) _
                        & "', '" & intVisibility(intLastRecord + y + 1) _
                        & "', '" & CBAT(intCloudBase(intLastRecord + y + 1)) _
                        & "', '" & intWindSpeed(intLastRecord + y + 1) _
                        & "', '" & intWindDirection(intLastRecord + y + 1) _
                        & "', '" & intWindGust(intLastRecord + y + 1) _
                        & "', '" & intTurbulence(intLastRecord + y + 1) _
                        & "', '" & AxisVis(intLastRecord + y + 1) _
                        & "', '" & CBAT(AxisCB(intLastRecord + y + 1)) _
                        & "', '" & AxisWS(intLastRecord + y + 1) _
                        & "', '" & AxisWD(intLastRecord + y + 1) _
                        & "', '" & AxisWG(intLastRecord + y + 1) _
                        & "', '" & AxisWT(intLastRecord + y + 1) _
                        & "', '" & AlliedVis(intLastRecord + y + 1) _
                        & "', '" & CBAT(AlliedCB(intLastRecord + y + 1)) _
                        & "', '" & AlliedWS(intLastRecord + y + 1) _
                        & "', '" & AlliedWD(intLastRecord + y + 1) _
                        & "', '" & AlliedWG(intLastRecord + y + 1) _
                        & "', '" & AlliedWT(intLastRecord + y + 1) _
                        & "', " & "'undefined', 'undefined','undefined','undefined')"
                ' The row is inserted as soon as it is built, one command per hour. A failure part
                ' way through leaves only the earlier hours of the new day in the table.
                ExecuteDBCommand(item, strSQL, True)

            Next y

            ' Advances the shared progress bar one step per call. DoEvents lets the window process
            ' pending messages so the form stays responsive between sectors.
            ProgressBarPerformStep()
            System.Windows.Forms.Application.DoEvents()

            '*************evaluating outlook************************
            For y = 0 To 23

                'Axis visibility
                intAxisVisShort = AxisVis(y)
                ' Minimums start at 99 and maximums at -99, and only a value past that seed
                ' replaces it. If every value in a window is 99 or more, the minimum reported is
                ' still 99. Likewise, if every value is -99 or less, the maximum stays -99.
                dblAxisVisAverage6 = 0
                intAxisVisMin6 = 99
                intAxisVisMax6 = -99
                dblAxisVisAverage24 = 0
                intAxisVisMin24 = 99
                intAxisVisMax24 = -99

                'Axis wind speed
                intAxisWSShort = AxisWS(y)
                dblAxisWSAverage6 = 0
                dblAxisWSMin6 = 99
                dblAxisWSMax6 = -99
                dblAxisWSAverage24 = 0
                dblAxisWSMin24 = 99
                dblAxisWSMax24 = -99

                'Axis wind direction
                intAxisWDShort = AxisWD(y)
                dblAxisWDAverage6 = 0
                dblAxisWDMin6 = 99
                dblAxisWDMax6 = -99
                dblAxisWDAverage24 = 0
                dblAxisWDMin24 = 99
                dblAxisWDMax24 = -99

                'Axis wind gust
                intAxisWGShort = AxisWG(y)
                dblAxisWGAverage6 = 0
                dblAxisWGMin6 = 99
                dblAxisWGMax6 = -99
                dblAxisWGAverage24 = 0
                dblAxisWGMin24 = 99
                dblAxisWGMax24 = -99

                'Allied visibility
                intAlliedVisShort = AlliedVis(y)
                dblAlliedVisAverage6 = 0
                intAlliedVisMin6 = 99
                intAlliedVisMax6 = -99
                dblAlliedVisAverage24 = 0
                intAlliedVisMin24 = 99
                intAlliedVisMax24 = -99

                'Allied wind speed
                intAlliedWSShort = AlliedWS(y)
                dblAlliedWSAverage6 = 0
                dblAlliedWSMin6 = 99
                dblAlliedWSMax6 = -99
                dblAlliedWSAverage24 = 0
                dblAlliedWSMin24 = 99
                dblAlliedWSMax24 = -99

                'Allied wind direction
                intAlliedWDShort = AlliedWD(y)
                dblAlliedWDAverage6 = 0
                dblAlliedWDMin6 = 99
                dblAlliedWDMax6 = -99
                dblAlliedWDAverage24 = 0
                dblAlliedWDMin24 = 99
                dblAlliedWDMax24 = -99

                'Allied wind gust
                intAlliedWGShort = AlliedWG(y)
                dblAlliedWGAverage6 = 0
                dblAlliedWGMin6 = 99
                dblAlliedWGMax6 = -99
                dblAlliedWGAverage24 = 0
                dblAlliedWGMin24 = 99
                dblAlliedWGMax24 = -99

                'weighting to first 6 hours*************************
                For x = 0 To 5
                    ' The 6-hour window is slots y to y + 5, so it reaches slot 28 at y = 23. All
                    ' of those slots are filled whenever at least one row was loaded.
                    dblAxisVisAverage6 = (dblAxisVisAverage6 + AxisVis(y + x))
                    If AxisVis(y + x) < intAxisVisMin6 Then
                        intAxisVisMin6 = AxisVis(y + x)
                    End If
                    If AxisVis(y + x) > intAxisVisMax6 Then
                        intAxisVisMax6 = AxisVis(y + x)
                    End If

                    dblAxisWSAverage6 = (dblAxisWSAverage6 + AxisWS(y + x))
                    If AxisWS(y + x) < dblAxisWSMin6 Then
                        dblAxisWSMin6 = AxisWS(y + x)
                    End If
                    If AxisWS(y + x) > dblAxisWSMax6 Then
                        dblAxisWSMax6 = AxisWS(y + x)
                    End If

                    dblAxisWDAverage6 = (dblAxisWDAverage6 + AxisWD(y + x))
                    If AxisWD(y + x) < dblAxisWDMin6 Then
                        dblAxisWDMin6 = AxisWD(y + x)
                    End If
                    If AxisWD(y + x) > dblAxisWDMax6 Then
                        dblAxisWDMax6 = AxisWD(y + x)
                    End If

                    dblAxisWGAverage6 = (dblAxisWGAverage6 + AxisWG(y + x))
                    If AxisWG(y + x) < dblAxisWGMin6 Then
                        dblAxisWGMin6 = AxisWG(y + x)
                    End If
                    If AxisWG(y + x) > dblAxisWGMax6 Then
                        dblAxisWGMax6 = AxisWG(y + x)
                    End If

                    dblAlliedVisAverage6 = (dblAlliedVisAverage6 + AlliedVis(y + x))
                    If AlliedVis(y + x) < intAlliedVisMin6 Then
                        intAlliedVisMin6 = AlliedVis(y + x)
                    End If
                    If AlliedVis(y + x) > intAlliedVisMax6 Then
                        intAlliedVisMax6 = AlliedVis(y + x)
                    End If

                    dblAlliedWSAverage6 = (dblAlliedWSAverage6 + AlliedWS(y + x))
                    If AlliedWS(y + x) < dblAlliedWSMin6 Then
                        dblAlliedWSMin6 = AlliedWS(y + x)
                    End If
                    If AlliedWS(y + x) > dblAlliedWSMax6 Then
                        dblAlliedWSMax6 = AlliedWS(y + x)
                    End If

                    dblAlliedWDAverage6 = (dblAlliedWDAverage6 + AlliedWD(y + x))
                    If AlliedWD(y + x) < dblAlliedWDMin6 Then
                        dblAlliedWDMin6 = AlliedWD(y + x)
                    End If
                    If AlliedWD(y + x) > dblAlliedWDMax6 Then
                        dblAlliedWDMax6 = AlliedWD(y + x)
                    End If

                    dblAlliedWGAverage6 = (dblAlliedWGAverage6 + AlliedWG(y + x))
                    If AlliedWG(y + x) < dblAlliedWGMin6 Then
                        dblAlliedWGMin6 = AlliedWG(y + x)
                    End If
                    If AlliedWG(y + x) > dblAlliedWGMax6 Then
                        dblAlliedWGMax6 = AlliedWG(y + x)
                    End If

                Next x
                ' The sums are always divided by the fixed window length. For example, Axis
                ' visibility 4, 5, 6, 6, 5, 4 sums to 30, giving an average of 5.0, a minimum of 4
                ' and a maximum of 6.
                dblAxisVisAverage6 = (dblAxisVisAverage6 / 6)
                dblAxisWSAverage6 = (dblAxisWSAverage6 / 6)
                dblAxisWDAverage6 = (dblAxisWDAverage6 / 6)
                dblAxisWGAverage6 = (dblAxisWGAverage6 / 6)
                dblAlliedVisAverage6 = (dblAlliedVisAverage6 / 6)
                dblAlliedWSAverage6 = (dblAlliedWSAverage6 / 6)
                dblAlliedWDAverage6 = (dblAlliedWDAverage6 / 6)
                dblAlliedWGAverage6 = (dblAlliedWGAverage6 / 6)

                'full 24 hours*************************
                For x = 0 To 23
                    ' The window covers slots y to y + 23, which reaches slot 46 at y = 23. Slots
                    ' are filled through intLastRecord + 24, or through slot 47 when 48 rows were
                    ' read. When fewer than 23 rows were read, the highest slots still hold the
                    ' Integer default of 0, and that 0 enters the sums and extremes.
                    dblAxisVisAverage24 = (dblAxisVisAverage24 + AxisVis(y + x))
                    ' Extremes over the 24-hour window use the same 99 and -99 seeds as the 6-hour
                    ' ones.
                    If AxisVis(y + x) < intAxisVisMin24 Then
                        intAxisVisMin24 = AxisVis(y + x)
                    End If
                    If AxisVis(y + x) > intAxisVisMax24 Then
                        intAxisVisMax24 = AxisVis(y + x)
                    End If

                    dblAxisWSAverage24 = (dblAxisWSAverage24 + AxisWS(y + x))
                    If AxisWS(y + x) < dblAxisWSMin24 Then
                        dblAxisWSMin24 = AxisWS(y + x)
                    End If
                    If AxisWS(y + x) > dblAxisWSMax24 Then
                        dblAxisWSMax24 = AxisWS(y + x)
                    End If

                    dblAxisWDAverage24 = (dblAxisWDAverage24 + AxisWD(y + x))
                    If AxisWD(y + x) < dblAxisWDMin24 Then
                        dblAxisWDMin24 = AxisWD(y + x)
                    End If
                    If AxisWD(y + x) > dblAxisWDMax24 Then
                        dblAxisWDMax24 = AxisWD(y + x)
                    End If

                    dblAxisWGAverage24 = (dblAxisWGAverage24 + AxisWG(y + x))
                    If AxisWG(y + x) < dblAxisWGMin24 Then
                        dblAxisWGMin24 = AxisWG(y + x)
                    End If
                    If AxisWG(y + x) > dblAxisWGMax24 Then
                        dblAxisWGMax24 = AxisWG(y + x)
                    End If

                    dblAlliedVisAverage24 = (dblAlliedVisAverage24 + AlliedVis(y + x))
                    If AlliedVis(y + x) < intAlliedVisMin24 Then
                        intAlliedVisMin24 = AlliedVis(y + x)
                    End If
                    If AlliedVis(y + x) > intAlliedVisMax24 Then
                        intAlliedVisMax24 = AlliedVis(y + x)
                    End If

                    dblAlliedWSAverage24 = (dblAlliedWSAverage24 + AlliedWS(y + x))
                    If AlliedWS(y + x) < dblAlliedWSMin24 Then
                        dblAlliedWSMin24 = AlliedWS(y + x)
                    End If
                    If AlliedWS(y + x) > dblAlliedWSMax24 Then
                        dblAlliedWSMax24 = AlliedWS(y + x)
                    End If

                    dblAlliedWDAverage24 = (dblAlliedWDAverage24 + AlliedWD(y + x))
                    If AlliedWD(y + x) < dblAlliedWDMin24 Then
                        dblAlliedWDMin24 = AlliedWD(y + x)
                    End If
                    If AlliedWD(y + x) > dblAlliedWDMax24 Then
                        dblAlliedWDMax24 = AlliedWD(y + x)
                    End If

                    dblAlliedWGAverage24 = (dblAlliedWGAverage24 + AlliedWG(y + x))
                    If AlliedWG(y + x) < dblAlliedWGMin24 Then
                        dblAlliedWGMin24 = AlliedWG(y + x)
                    End If
                    If AlliedWG(y + x) > dblAlliedWGMax24 Then
                        dblAlliedWGMax24 = AlliedWG(y + x)
                    End If

                Next x
                ' Like the 6-hour averages, these always divide by 24, including any zero-filled
                ' slots counted in the sum.
                dblAxisVisAverage24 = (dblAxisVisAverage24 / 24)
                dblAxisWSAverage24 = (dblAxisWSAverage24 / 24)
                dblAxisWDAverage24 = (dblAxisWDAverage24 / 24)
                dblAxisWGAverage24 = (dblAxisWGAverage24 / 24)
                dblAlliedVisAverage24 = (dblAlliedVisAverage24 / 24)
                dblAlliedWSAverage24 = (dblAlliedWSAverage24 / 24)
                dblAlliedWDAverage24 = (dblAlliedWDAverage24 / 24)
                dblAlliedWGAverage24 = (dblAlliedWGAverage24 / 24)


                'forecasting weather here****************************

                AxisOut6hr(y) = Forecast(intAxisVisShort, dblAxisVisAverage6, intAxisVisMin6, intAxisVisMax6, intAxisWSShort, dblAxisWSAverage6, dblAxisWSMin6, dblAxisWSMax6, intAxisWDShort, dblAxisWDAverage6, dblAxisWDMin6, dblAxisWDMax6, intAxisWGShort, dblAxisWGAverage6, dblAxisWGMin6, dblAxisWGMax6)

                ' The 6-hour and 24-hour calls for a side pass the same slot-y values and differ
                ' only in the window statistics. Cloud base and turbulence are not part of any
                ' outlook.
                AxisOut24hr(y) = Forecast(intAxisVisShort, dblAxisVisAverage24, intAxisVisMin24, intAxisVisMax24, intAxisWSShort, dblAxisWSAverage24, dblAxisWSMin24, dblAxisWSMax24, intAxisWDShort, dblAxisWDAverage24, dblAxisWDMin24, dblAxisWDMax24, intAxisWGShort, dblAxisWGAverage24, dblAxisWGMin24, dblAxisWGMax24)

                ' The Allied outlooks are built from the Allied arrays alone, with the same window
                ' pattern as the Axis ones.
                AlliedOut6hr(y) = Forecast(intAlliedVisShort, dblAlliedVisAverage6, intAlliedVisMin6, intAlliedVisMax6, intAlliedWSShort, dblAlliedWSAverage6, dblAlliedWSMin6, dblAlliedWSMax6, intAlliedWDShort, dblAlliedWDAverage6, dblAlliedWDMin6, dblAlliedWDMax6, intAlliedWGShort, dblAlliedWGAverage6, dblAlliedWGMin6, dblAlliedWGMax6)

                AlliedOut24hr(y) = Forecast(intAlliedVisShort, dblAlliedVisAverage24, intAlliedVisMin24, intAlliedVisMax24, intAlliedWSShort, dblAlliedWSAverage24, dblAlliedWSMin24, dblAlliedWSMax24, intAlliedWDShort, dblAlliedWDAverage24, dblAlliedWDMin24, dblAlliedWDMax24, intAlliedWGShort, dblAlliedWGAverage24, dblAlliedWGMin24, dblAlliedWGMax24)

                ' Targets the row for hour y + 1, which is the row loaded or inserted for slot y.
                ' That row exists whenever at least one row was loaded, because 24 more hours
                ' always follow the last loaded one. All four outlook columns of that hour are
                ' overwritten together.
                strSQL = "UPDATE Sector_Weather SET Axis_Outlook_6hr = '" & AxisOut6hr(y) & "', Axis_Outlook_24hr = '" & AxisOut24hr(y) & "', Allied_Outlook_6hr = '" & AlliedOut6hr(y) & "', Allied_Outlook_24hr = '" & AlliedOut24hr(y) & "' WHERE Campaign_Sector = '" & strSectorSQL & "' AND Sequence_Number = '" & DT2SN(DateAdd(DateInterval.Hour, y + 1, CampaignDate)) & "';"
                ExecuteDBCommand(item, strSQL, True)

            Next y


            Exit Sub

        Catch ex As Exception
            ' Err.Number and Err.Description here describe the caught exception. 16 is passed
            ' through to the project's MessageBox helper unchanged.
            MessageBox("modWeather.subIncrementWeather: " & Err.Number & " " & Err.Description, 16)
            ' State is above 0 only while the recordset is open. This is the case only if the
            ' failure happened during the SELECT or the read loop, because the normal path closes
            ' it and sets it to Nothing.
            If rsTempWeather IsNot Nothing AndAlso rsTempWeather.State > 0 Then rsTempWeather.Close()
        End Try

    End Sub


End Module
