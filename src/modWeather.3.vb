Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Module modWeather


    ''' <summary>
    ''' Writes the weather rows for one sector. It writes the starting row at CampaignDate, one row
    ''' for each remaining hour of that day, and 24 rows for the next day. It then writes 6-hour and
    ''' 24-hour outlooks for each side on the rest-of-day rows. item indexes User() and is passed to
    ''' every ExecuteDBCommand call. strSector is escaped for SQL here but passed to
    ''' subIncrementWeather as given.
    ''' </summary>
    Private Sub subInitializeWeather(ByVal item As Integer, ByVal strSector As String, ByVal CampaignDate As Date, ByVal InitialVisibility As Integer, ByVal InitialCloudBase As String, ByVal InitialWindSpeed As Integer, ByVal InitialWindDirection As String, ByVal InitialWindGust As Integer, ByVal InitialWindTurbulence As Integer)

        'both axis and allied share same initial conditions

        Dim ActualInitialVis(23) As Integer : ActualInitialVis(0) = -99 : ActualInitialVis(1) = -99 : ActualInitialVis(2) = -99 : ActualInitialVis(3) = -99 : ActualInitialVis(4) = -99 : ActualInitialVis(5) = -99
        ' Every hourly slot in these arrays starts at -99, so any slot left unfilled is written as
        ' -99. In the writes below, Initial index i goes to the row CampaignDate + (i + 1) hours,
        ' and Next index i goes to hour i of the following day.
        ActualInitialVis(6) = -99 : ActualInitialVis(7) = -99 : ActualInitialVis(8) = -99 : ActualInitialVis(9) = -99 : ActualInitialVis(10) = -99 : ActualInitialVis(11) = -99
        ' In Visual Basic, Dim X(23) declares 24 elements, indexes 0 to 23. The six assignments on
        ' each of the four lines per array cover all 24 slots, one slot for each hour of a day.
        ActualInitialVis(12) = -99 : ActualInitialVis(13) = -99 : ActualInitialVis(14) = -99 : ActualInitialVis(15) = -99 : ActualInitialVis(16) = -99 : ActualInitialVis(17) = -99
        ActualInitialVis(18) = -99 : ActualInitialVis(19) = -99 : ActualInitialVis(20) = -99 : ActualInitialVis(21) = -99 : ActualInitialVis(22) = -99 : ActualInitialVis(23) = -99
        ' ActualInitialCloudBase is Integer, although InitialCloudBase arrives as a String. The
        ' starting row inserts the caller's text. Every row built from this array, or from the
        ' other cloud base arrays, passes each value through CBAT before it goes into the SQL.
        Dim ActualInitialCloudBase(23) As Integer : ActualInitialCloudBase(0) = -99 : ActualInitialCloudBase(1) = -99 : ActualInitialCloudBase(2) = -99 : ActualInitialCloudBase(3) = -99 : ActualInitialCloudBase(4) = -99 : ActualInitialCloudBase(5) = -99
        ActualInitialCloudBase(6) = -99 : ActualInitialCloudBase(7) = -99 : ActualInitialCloudBase(8) = -99 : ActualInitialCloudBase(9) = -99 : ActualInitialCloudBase(10) = -99 : ActualInitialCloudBase(11) = -99
        ActualInitialCloudBase(12) = -99 : ActualInitialCloudBase(13) = -99 : ActualInitialCloudBase(14) = -99 : ActualInitialCloudBase(15) = -99 : ActualInitialCloudBase(16) = -99 : ActualInitialCloudBase(17) = -99
        ActualInitialCloudBase(18) = -99 : ActualInitialCloudBase(19) = -99 : ActualInitialCloudBase(20) = -99 : ActualInitialCloudBase(21) = -99 : ActualInitialCloudBase(22) = -99 : ActualInitialCloudBase(23) = -99
        ' The wind speed arrays are indexed the same way as visibility. Index i of every Initial
        ' array therefore describes the same hour, and one i can pull a whole row out of them.
        Dim ActualInitialWindSpeed(23) As Integer : ActualInitialWindSpeed(0) = -99 : ActualInitialWindSpeed(1) = -99 : ActualInitialWindSpeed(2) = -99 : ActualInitialWindSpeed(3) = -99 : ActualInitialWindSpeed(4) = -99 : ActualInitialWindSpeed(5) = -99
        ActualInitialWindSpeed(6) = -99 : ActualInitialWindSpeed(7) = -99 : ActualInitialWindSpeed(8) = -99 : ActualInitialWindSpeed(9) = -99 : ActualInitialWindSpeed(10) = -99 : ActualInitialWindSpeed(11) = -99
        ActualInitialWindSpeed(12) = -99 : ActualInitialWindSpeed(13) = -99 : ActualInitialWindSpeed(14) = -99 : ActualInitialWindSpeed(15) = -99 : ActualInitialWindSpeed(16) = -99 : ActualInitialWindSpeed(17) = -99
        ActualInitialWindSpeed(18) = -99 : ActualInitialWindSpeed(19) = -99 : ActualInitialWindSpeed(20) = -99 : ActualInitialWindSpeed(21) = -99 : ActualInitialWindSpeed(22) = -99 : ActualInitialWindSpeed(23) = -99
        ' These arrays hold wind direction as Integer, while the caller passes
        ' InitialWindDirection as text. Only the starting row inserts that text directly, through
        ' its escaped copy.
        Dim ActualInitialWindDirection(23) As Integer : ActualInitialWindDirection(0) = -99 : ActualInitialWindDirection(1) = -99 : ActualInitialWindDirection(2) = -99 : ActualInitialWindDirection(3) = -99 : ActualInitialWindDirection(4) = -99 : ActualInitialWindDirection(5) = -99
        ActualInitialWindDirection(6) = -99 : ActualInitialWindDirection(7) = -99 : ActualInitialWindDirection(8) = -99 : ActualInitialWindDirection(9) = -99 : ActualInitialWindDirection(10) = -99 : ActualInitialWindDirection(11) = -99
        ActualInitialWindDirection(12) = -99 : ActualInitialWindDirection(13) = -99 : ActualInitialWindDirection(14) = -99 : ActualInitialWindDirection(15) = -99 : ActualInitialWindDirection(16) = -99 : ActualInitialWindDirection(17) = -99
        ActualInitialWindDirection(18) = -99 : ActualInitialWindDirection(19) = -99 : ActualInitialWindDirection(20) = -99 : ActualInitialWindDirection(21) = -99 : ActualInitialWindDirection(22) = -99 : ActualInitialWindDirection(23) = -99
        ' Gust values from the Axis and Allied arrays feed the SixHr gust series. The Actual gust
        ' array is only written to the table and never reaches a forecast window.
        Dim ActualInitialWindGust(23) As Integer : ActualInitialWindGust(0) = -99 : ActualInitialWindGust(1) = -99 : ActualInitialWindGust(2) = -99 : ActualInitialWindGust(3) = -99 : ActualInitialWindGust(4) = -99 : ActualInitialWindGust(5) = -99
        ActualInitialWindGust(6) = -99 : ActualInitialWindGust(7) = -99 : ActualInitialWindGust(8) = -99 : ActualInitialWindGust(9) = -99 : ActualInitialWindGust(10) = -99 : ActualInitialWindGust(11) = -99
        ActualInitialWindGust(12) = -99 : ActualInitialWindGust(13) = -99 : ActualInitialWindGust(14) = -99 : ActualInitialWindGust(15) = -99 : ActualInitialWindGust(16) = -99 : ActualInitialWindGust(17) = -99
        ActualInitialWindGust(18) = -99 : ActualInitialWindGust(19) = -99 : ActualInitialWindGust(20) = -99 : ActualInitialWindGust(21) = -99 : ActualInitialWindGust(22) = -99 : ActualInitialWindGust(23) = -99
        ' Turbulence is written into every row, but it is never copied into any SixHr array.
        ' Forecast receives no turbulence argument, so no outlook depends on it.
        Dim ActualInitialWindTurbulence(23) As Integer : ActualInitialWindTurbulence(0) = -99 : ActualInitialWindTurbulence(1) = -99 : ActualInitialWindTurbulence(2) = -99 : ActualInitialWindTurbulence(3) = -99 : ActualInitialWindTurbulence(4) = -99 : ActualInitialWindTurbulence(5) = -99
        ActualInitialWindTurbulence(6) = -99 : ActualInitialWindTurbulence(7) = -99 : ActualInitialWindTurbulence(8) = -99 : ActualInitialWindTurbulence(9) = -99 : ActualInitialWindTurbulence(10) = -99 : ActualInitialWindTurbulence(11) = -99
        ActualInitialWindTurbulence(12) = -99 : ActualInitialWindTurbulence(13) = -99 : ActualInitialWindTurbulence(14) = -99 : ActualInitialWindTurbulence(15) = -99 : ActualInitialWindTurbulence(16) = -99 : ActualInitialWindTurbulence(17) = -99
        ActualInitialWindTurbulence(18) = -99 : ActualInitialWindTurbulence(19) = -99 : ActualInitialWindTurbulence(20) = -99 : ActualInitialWindTurbulence(21) = -99 : ActualInitialWindTurbulence(22) = -99 : ActualInitialWindTurbulence(23) = -99
        ' The Next arrays receive the following day's hours from the second subDailyWeather call.
        ' Index i is hour i of that day. The next-day loop reads all 24 slots, so all 24 are
        ' written to the table.
        Dim ActualNextVis(23) As Integer : ActualNextVis(0) = -99 : ActualNextVis(1) = -99 : ActualNextVis(2) = -99 : ActualNextVis(3) = -99 : ActualNextVis(4) = -99 : ActualNextVis(5) = -99
        ActualNextVis(6) = -99 : ActualNextVis(7) = -99 : ActualNextVis(8) = -99 : ActualNextVis(9) = -99 : ActualNextVis(10) = -99 : ActualNextVis(11) = -99
        ActualNextVis(12) = -99 : ActualNextVis(13) = -99 : ActualNextVis(14) = -99 : ActualNextVis(15) = -99 : ActualNextVis(16) = -99 : ActualNextVis(17) = -99
        ActualNextVis(18) = -99 : ActualNextVis(19) = -99 : ActualNextVis(20) = -99 : ActualNextVis(21) = -99 : ActualNextVis(22) = -99 : ActualNextVis(23) = -99
        ' Next-day cloud base is passed through CBAT when inserted, as on the rest-of-day rows. It
        ' is not copied into the SixHr series.
        Dim ActualNextCloudBase(23) As Integer : ActualNextCloudBase(0) = -99 : ActualNextCloudBase(1) = -99 : ActualNextCloudBase(2) = -99 : ActualNextCloudBase(3) = -99 : ActualNextCloudBase(4) = -99 : ActualNextCloudBase(5) = -99
        ActualNextCloudBase(6) = -99 : ActualNextCloudBase(7) = -99 : ActualNextCloudBase(8) = -99 : ActualNextCloudBase(9) = -99 : ActualNextCloudBase(10) = -99 : ActualNextCloudBase(11) = -99
        ActualNextCloudBase(12) = -99 : ActualNextCloudBase(13) = -99 : ActualNextCloudBase(14) = -99 : ActualNextCloudBase(15) = -99 : ActualNextCloudBase(16) = -99 : ActualNextCloudBase(17) = -99
        ActualNextCloudBase(18) = -99 : ActualNextCloudBase(19) = -99 : ActualNextCloudBase(20) = -99 : ActualNextCloudBase(21) = -99 : ActualNextCloudBase(22) = -99 : ActualNextCloudBase(23) = -99
        Dim ActualNextWindSpeed(23) As Integer : ActualNextWindSpeed(0) = -99 : ActualNextWindSpeed(1) = -99 : ActualNextWindSpeed(2) = -99 : ActualNextWindSpeed(3) = -99 : ActualNextWindSpeed(4) = -99 : ActualNextWindSpeed(5) = -99
        ActualNextWindSpeed(6) = -99 : ActualNextWindSpeed(7) = -99 : ActualNextWindSpeed(8) = -99 : ActualNextWindSpeed(9) = -99 : ActualNextWindSpeed(10) = -99 : ActualNextWindSpeed(11) = -99
        ActualNextWindSpeed(12) = -99 : ActualNextWindSpeed(13) = -99 : ActualNextWindSpeed(14) = -99 : ActualNextWindSpeed(15) = -99 : ActualNextWindSpeed(16) = -99 : ActualNextWindSpeed(17) = -99
        ActualNextWindSpeed(18) = -99 : ActualNextWindSpeed(19) = -99 : ActualNextWindSpeed(20) = -99 : ActualNextWindSpeed(21) = -99 : ActualNextWindSpeed(22) = -99 : ActualNextWindSpeed(23) = -99
        Dim ActualNextWindDirection(23) As Integer : ActualNextWindDirection(0) = -99 : ActualNextWindDirection(1) = -99 : ActualNextWindDirection(2) = -99 : ActualNextWindDirection(3) = -99 : ActualNextWindDirection(4) = -99 : ActualNextWindDirection(5) = -99
        ActualNextWindDirection(6) = -99 : ActualNextWindDirection(7) = -99 : ActualNextWindDirection(8) = -99 : ActualNextWindDirection(9) = -99 : ActualNextWindDirection(10) = -99 : ActualNextWindDirection(11) = -99
        ActualNextWindDirection(12) = -99 : ActualNextWindDirection(13) = -99 : ActualNextWindDirection(14) = -99 : ActualNextWindDirection(15) = -99 : ActualNextWindDirection(16) = -99 : ActualNextWindDirection(17) = -99
        ActualNextWindDirection(18) = -99 : ActualNextWindDirection(19) = -99 : ActualNextWindDirection(20) = -99 : ActualNextWindDirection(21) = -99 : ActualNextWindDirection(22) = -99 : ActualNextWindDirection(23) = -99
        Dim ActualNextWindGust(23) As Integer : ActualNextWindGust(0) = -99 : ActualNextWindGust(1) = -99 : ActualNextWindGust(2) = -99 : ActualNextWindGust(3) = -99 : ActualNextWindGust(4) = -99 : ActualNextWindGust(5) = -99
        ActualNextWindGust(6) = -99 : ActualNextWindGust(7) = -99 : ActualNextWindGust(8) = -99 : ActualNextWindGust(9) = -99 : ActualNextWindGust(10) = -99 : ActualNextWindGust(11) = -99
        ActualNextWindGust(12) = -99 : ActualNextWindGust(13) = -99 : ActualNextWindGust(14) = -99 : ActualNextWindGust(15) = -99 : ActualNextWindGust(16) = -99 : ActualNextWindGust(17) = -99
        ActualNextWindGust(18) = -99 : ActualNextWindGust(19) = -99 : ActualNextWindGust(20) = -99 : ActualNextWindGust(21) = -99 : ActualNextWindGust(22) = -99 : ActualNextWindGust(23) = -99
        Dim ActualNextWindTurbulence(23) As Integer : ActualNextWindTurbulence(0) = -99 : ActualNextWindTurbulence(1) = -99 : ActualNextWindTurbulence(2) = -99 : ActualNextWindTurbulence(3) = -99 : ActualNextWindTurbulence(4) = -99 : ActualNextWindTurbulence(5) = -99
        ActualNextWindTurbulence(6) = -99 : ActualNextWindTurbulence(7) = -99 : ActualNextWindTurbulence(8) = -99 : ActualNextWindTurbulence(9) = -99 : ActualNextWindTurbulence(10) = -99 : ActualNextWindTurbulence(11) = -99
        ActualNextWindTurbulence(12) = -99 : ActualNextWindTurbulence(13) = -99 : ActualNextWindTurbulence(14) = -99 : ActualNextWindTurbulence(15) = -99 : ActualNextWindTurbulence(16) = -99 : ActualNextWindTurbulence(17) = -99
        ActualNextWindTurbulence(18) = -99 : ActualNextWindTurbulence(19) = -99 : ActualNextWindTurbulence(20) = -99 : ActualNextWindTurbulence(21) = -99 : ActualNextWindTurbulence(22) = -99 : ActualNextWindTurbulence(23) = -99
        ' The Axis arrays are the only source of the Axis SixHr series. The Axis outlooks
        ' therefore depend on these values and never on the Actual columns.
        Dim AxisInitialVis(23) As Integer : AxisInitialVis(0) = -99 : AxisInitialVis(1) = -99 : AxisInitialVis(2) = -99 : AxisInitialVis(3) = -99 : AxisInitialVis(4) = -99 : AxisInitialVis(5) = -99
        AxisInitialVis(6) = -99 : AxisInitialVis(7) = -99 : AxisInitialVis(8) = -99 : AxisInitialVis(9) = -99 : AxisInitialVis(10) = -99 : AxisInitialVis(11) = -99
        AxisInitialVis(12) = -99 : AxisInitialVis(13) = -99 : AxisInitialVis(14) = -99 : AxisInitialVis(15) = -99 : AxisInitialVis(16) = -99 : AxisInitialVis(17) = -99
        AxisInitialVis(18) = -99 : AxisInitialVis(19) = -99 : AxisInitialVis(20) = -99 : AxisInitialVis(21) = -99 : AxisInitialVis(22) = -99 : AxisInitialVis(23) = -99
        Dim AxisInitialCloudBase(23) As Integer : AxisInitialCloudBase(0) = -99 : AxisInitialCloudBase(1) = -99 : AxisInitialCloudBase(2) = -99 : AxisInitialCloudBase(3) = -99 : AxisInitialCloudBase(4) = -99 : AxisInitialCloudBase(5) = -99
        AxisInitialCloudBase(6) = -99 : AxisInitialCloudBase(7) = -99 : AxisInitialCloudBase(8) = -99 : AxisInitialCloudBase(9) = -99 : AxisInitialCloudBase(10) = -99 : AxisInitialCloudBase(11) = -99
        AxisInitialCloudBase(12) = -99 : AxisInitialCloudBase(13) = -99 : AxisInitialCloudBase(14) = -99 : AxisInitialCloudBase(15) = -99 : AxisInitialCloudBase(16) = -99 : AxisInitialCloudBase(17) = -99
        AxisInitialCloudBase(18) = -99 : AxisInitialCloudBase(19) = -99 : AxisInitialCloudBase(20) = -99 : AxisInitialCloudBase(21) = -99 : AxisInitialCloudBase(22) = -99 : AxisInitialCloudBase(23) = -99
        Dim AxisInitialWindSpeed(23) As Integer : AxisInitialWindSpeed(0) = -99 : AxisInitialWindSpeed(1) = -99 : AxisInitialWindSpeed(2) = -99 : AxisInitialWindSpeed(3) = -99 : AxisInitialWindSpeed(4) = -99 : AxisInitialWindSpeed(5) = -99
        AxisInitialWindSpeed(6) = -99 : AxisInitialWindSpeed(7) = -99 : AxisInitialWindSpeed(8) = -99 : AxisInitialWindSpeed(9) = -99 : AxisInitialWindSpeed(10) = -99 : AxisInitialWindSpeed(11) = -99
        AxisInitialWindSpeed(12) = -99 : AxisInitialWindSpeed(13) = -99 : AxisInitialWindSpeed(14) = -99 : AxisInitialWindSpeed(15) = -99 : AxisInitialWindSpeed(16) = -99 : AxisInitialWindSpeed(17) = -99
        AxisInitialWindSpeed(18) = -99 : AxisInitialWindSpeed(19) = -99 : AxisInitialWindSpeed(20) = -99 : AxisInitialWindSpeed(21) = -99 : AxisInitialWindSpeed(22) = -99 : AxisInitialWindSpeed(23) = -99
        Dim AxisInitialWindDirection(23) As Integer : AxisInitialWindDirection(0) = -99 : AxisInitialWindDirection(1) = -99 : AxisInitialWindDirection(2) = -99 : AxisInitialWindDirection(3) = -99 : AxisInitialWindDirection(4) = -99 : AxisInitialWindDirection(5) = -99
        AxisInitialWindDirection(6) = -99 : AxisInitialWindDirection(7) = -99 : AxisInitialWindDirection(8) = -99 : AxisInitialWindDirection(9) = -99 : AxisInitialWindDirection(10) = -99 : AxisInitialWindDirection(11) = -99
        AxisInitialWindDirection(12) = -99 : AxisInitialWindDirection(13) = -99 : AxisInitialWindDirection(14) = -99 : AxisInitialWindDirection(15) = -99 : AxisInitialWindDirection(16) = -99 : AxisInitialWindDirection(17) = -99
        AxisInitialWindDirection(18) = -99 : AxisInitialWindDirection(19) = -99 : AxisInitialWindDirection(20) = -99 : AxisInitialWindDirection(21) = -99 : AxisInitialWindDirection(22) = -99 : AxisInitialWindDirection(23) = -99
        Dim AxisInitialWindGust(23) As Integer : AxisInitialWindGust(0) = -99 : AxisInitialWindGust(1) = -99 : AxisInitialWindGust(2) = -99 : AxisInitialWindGust(3) = -99 : AxisInitialWindGust(4) = -99 : AxisInitialWindGust(5) = -99
        AxisInitialWindGust(6) = -99 : AxisInitialWindGust(7) = -99 : AxisInitialWindGust(8) = -99 : AxisInitialWindGust(9) = -99 : AxisInitialWindGust(10) = -99 : AxisInitialWindGust(11) = -99
        AxisInitialWindGust(12) = -99 : AxisInitialWindGust(13) = -99 : AxisInitialWindGust(14) = -99 : AxisInitialWindGust(15) = -99 : AxisInitialWindGust(16) = -99 : AxisInitialWindGust(17) = -99
        AxisInitialWindGust(18) = -99 : AxisInitialWindGust(19) = -99 : AxisInitialWindGust(20) = -99 : AxisInitialWindGust(21) = -99 : AxisInitialWindGust(22) = -99 : AxisInitialWindGust(23) = -99
        Dim AxisInitialWindTurbulence(23) As Integer : AxisInitialWindTurbulence(0) = -99 : AxisInitialWindTurbulence(1) = -99 : AxisInitialWindTurbulence(2) = -99 : AxisInitialWindTurbulence(3) = -99 : AxisInitialWindTurbulence(4) = -99 : AxisInitialWindTurbulence(5) = -99
        AxisInitialWindTurbulence(6) = -99 : AxisInitialWindTurbulence(7) = -99 : AxisInitialWindTurbulence(8) = -99 : AxisInitialWindTurbulence(9) = -99 : AxisInitialWindTurbulence(10) = -99 : AxisInitialWindTurbulence(11) = -99
        AxisInitialWindTurbulence(12) = -99 : AxisInitialWindTurbulence(13) = -99 : AxisInitialWindTurbulence(14) = -99 : AxisInitialWindTurbulence(15) = -99 : AxisInitialWindTurbulence(16) = -99 : AxisInitialWindTurbulence(17) = -99
        AxisInitialWindTurbulence(18) = -99 : AxisInitialWindTurbulence(19) = -99 : AxisInitialWindTurbulence(20) = -99 : AxisInitialWindTurbulence(21) = -99 : AxisInitialWindTurbulence(22) = -99 : AxisInitialWindTurbulence(23) = -99
        ' AxisNext values are appended to the SixHr series after the rest-of-day hours. This lets
        ' an Axis window that starts late in the campaign day reach into the next day.
        Dim AxisNextVis(23) As Integer : AxisNextVis(0) = -99 : AxisNextVis(1) = -99 : AxisNextVis(2) = -99 : AxisNextVis(3) = -99 : AxisNextVis(4) = -99 : AxisNextVis(5) = -99
        AxisNextVis(6) = -99 : AxisNextVis(7) = -99 : AxisNextVis(8) = -99 : AxisNextVis(9) = -99 : AxisNextVis(10) = -99 : AxisNextVis(11) = -99
        AxisNextVis(12) = -99 : AxisNextVis(13) = -99 : AxisNextVis(14) = -99 : AxisNextVis(15) = -99 : AxisNextVis(16) = -99 : AxisNextVis(17) = -99
        AxisNextVis(18) = -99 : AxisNextVis(19) = -99 : AxisNextVis(20) = -99 : AxisNextVis(21) = -99 : AxisNextVis(22) = -99 : AxisNextVis(23) = -99
        Dim AxisNextCloudBase(23) As Integer : AxisNextCloudBase(0) = -99 : AxisNextCloudBase(1) = -99 : AxisNextCloudBase(2) = -99 : AxisNextCloudBase(3) = -99 : AxisNextCloudBase(4) = -99 : AxisNextCloudBase(5) = -99
        AxisNextCloudBase(6) = -99 : AxisNextCloudBase(7) = -99 : AxisNextCloudBase(8) = -99 : AxisNextCloudBase(9) = -99 : AxisNextCloudBase(10) = -99 : AxisNextCloudBase(11) = -99
        AxisNextCloudBase(12) = -99 : AxisNextCloudBase(13) = -99 : AxisNextCloudBase(14) = -99 : AxisNextCloudBase(15) = -99 : AxisNextCloudBase(16) = -99 : AxisNextCloudBase(17) = -99
        AxisNextCloudBase(18) = -99 : AxisNextCloudBase(19) = -99 : AxisNextCloudBase(20) = -99 : AxisNextCloudBase(21) = -99 : AxisNextCloudBase(22) = -99 : AxisNextCloudBase(23) = -99
        Dim AxisNextWindSpeed(23) As Integer : AxisNextWindSpeed(0) = -99 : AxisNextWindSpeed(1) = -99 : AxisNextWindSpeed(2) = -99 : AxisNextWindSpeed(3) = -99 : AxisNextWindSpeed(4) = -99 : AxisNextWindSpeed(5) = -99
        AxisNextWindSpeed(6) = -99 : AxisNextWindSpeed(7) = -99 : AxisNextWindSpeed(8) = -99 : AxisNextWindSpeed(9) = -99 : AxisNextWindSpeed(10) = -99 : AxisNextWindSpeed(11) = -99
        AxisNextWindSpeed(12) = -99 : AxisNextWindSpeed(13) = -99 : AxisNextWindSpeed(14) = -99 : AxisNextWindSpeed(15) = -99 : AxisNextWindSpeed(16) = -99 : AxisNextWindSpeed(17) = -99
        AxisNextWindSpeed(18) = -99 : AxisNextWindSpeed(19) = -99 : AxisNextWindSpeed(20) = -99 : AxisNextWindSpeed(21) = -99 : AxisNextWindSpeed(22) = -99 : AxisNextWindSpeed(23) = -99
        Dim AxisNextWindDirection(23) As Integer : AxisNextWindDirection(0) = -99 : AxisNextWindDirection(1) = -99 : AxisNextWindDirection(2) = -99 : AxisNextWindDirection(3) = -99 : AxisNextWindDirection(4) = -99 : AxisNextWindDirection(5) = -99
        AxisNextWindDirection(6) = -99 : AxisNextWindDirection(7) = -99 : AxisNextWindDirection(8) = -99 : AxisNextWindDirection(9) = -99 : AxisNextWindDirection(10) = -99 : AxisNextWindDirection(11) = -99
        AxisNextWindDirection(12) = -99 : AxisNextWindDirection(13) = -99 : AxisNextWindDirection(14) = -99 : AxisNextWindDirection(15) = -99 : AxisNextWindDirection(16) = -99 : AxisNextWindDirection(17) = -99
        AxisNextWindDirection(18) = -99 : AxisNextWindDirection(19) = -99 : AxisNextWindDirection(20) = -99 : AxisNextWindDirection(21) = -99 : AxisNextWindDirection(22) = -99 : AxisNextWindDirection(23) = -99
        Dim AxisNextWindGust(23) As Integer : AxisNextWindGust(0) = -99 : AxisNextWindGust(1) = -99 : AxisNextWindGust(2) = -99 : AxisNextWindGust(3) = -99 : AxisNextWindGust(4) = -99 : AxisNextWindGust(5) = -99
        AxisNextWindGust(6) = -99 : AxisNextWindGust(7) = -99 : AxisNextWindGust(8) = -99 : AxisNextWindGust(9) = -99 : AxisNextWindGust(10) = -99 : AxisNextWindGust(11) = -99
        AxisNextWindGust(12) = -99 : AxisNextWindGust(13) = -99 : AxisNextWindGust(14) = -99 : AxisNextWindGust(15) = -99 : AxisNextWindGust(16) = -99 : AxisNextWindGust(17) = -99
        AxisNextWindGust(18) = -99 : AxisNextWindGust(19) = -99 : AxisNextWindGust(20) = -99 : AxisNextWindGust(21) = -99 : AxisNextWindGust(22) = -99 : AxisNextWindGust(23) = -99
        Dim AxisNextWindTurbulence(23) As Integer : AxisNextWindTurbulence(0) = -99 : AxisNextWindTurbulence(1) = -99 : AxisNextWindTurbulence(2) = -99 : AxisNextWindTurbulence(3) = -99 : AxisNextWindTurbulence(4) = -99 : AxisNextWindTurbulence(5) = -99
        AxisNextWindTurbulence(6) = -99 : AxisNextWindTurbulence(7) = -99 : AxisNextWindTurbulence(8) = -99 : AxisNextWindTurbulence(9) = -99 : AxisNextWindTurbulence(10) = -99 : AxisNextWindTurbulence(11) = -99
        AxisNextWindTurbulence(12) = -99 : AxisNextWindTurbulence(13) = -99 : AxisNextWindTurbulence(14) = -99 : AxisNextWindTurbulence(15) = -99 : AxisNextWindTurbulence(16) = -99 : AxisNextWindTurbulence(17) = -99
        AxisNextWindTurbulence(18) = -99 : AxisNextWindTurbulence(19) = -99 : AxisNextWindTurbulence(20) = -99 : AxisNextWindTurbulence(21) = -99 : AxisNextWindTurbulence(22) = -99 : AxisNextWindTurbulence(23) = -99
        ' The Allied arrays mirror the Axis ones and are filled by the same subDailyWeather calls
        ' through separate argument positions. The two sides therefore keep separate series even
        ' though both start from the caller's initial values.
        Dim AlliedInitialVis(23) As Integer : AlliedInitialVis(0) = -99 : AlliedInitialVis(1) = -99 : AlliedInitialVis(2) = -99 : AlliedInitialVis(3) = -99 : AlliedInitialVis(4) = -99 : AlliedInitialVis(5) = -99
        AlliedInitialVis(6) = -99 : AlliedInitialVis(7) = -99 : AlliedInitialVis(8) = -99 : AlliedInitialVis(9) = -99 : AlliedInitialVis(10) = -99 : AlliedInitialVis(11) = -99
        AlliedInitialVis(12) = -99 : AlliedInitialVis(13) = -99 : AlliedInitialVis(14) = -99 : AlliedInitialVis(15) = -99 : AlliedInitialVis(16) = -99 : AlliedInitialVis(17) = -99
        AlliedInitialVis(18) = -99 : AlliedInitialVis(19) = -99 : AlliedInitialVis(20) = -99 : AlliedInitialVis(21) = -99 : AlliedInitialVis(22) = -99 : AlliedInitialVis(23) = -99
        Dim AlliedInitialCloudBase(23) As Integer : AlliedInitialCloudBase(0) = -99 : AlliedInitialCloudBase(1) = -99 : AlliedInitialCloudBase(2) = -99 : AlliedInitialCloudBase(3) = -99 : AlliedInitialCloudBase(4) = -99 : AlliedInitialCloudBase(5) = -99
        AlliedInitialCloudBase(6) = -99 : AlliedInitialCloudBase(7) = -99 : AlliedInitialCloudBase(8) = -99 : AlliedInitialCloudBase(9) = -99 : AlliedInitialCloudBase(10) = -99 : AlliedInitialCloudBase(11) = -99
        AlliedInitialCloudBase(12) = -99 : AlliedInitialCloudBase(13) = -99 : AlliedInitialCloudBase(14) = -99 : AlliedInitialCloudBase(15) = -99 : AlliedInitialCloudBase(16) = -99 : AlliedInitialCloudBase(17) = -99
        AlliedInitialCloudBase(18) = -99 : AlliedInitialCloudBase(19) = -99 : AlliedInitialCloudBase(20) = -99 : AlliedInitialCloudBase(21) = -99 : AlliedInitialCloudBase(22) = -99 : AlliedInitialCloudBase(23) = -99
        Dim AlliedInitialWindSpeed(23) As Integer : AlliedInitialWindSpeed(0) = -99 : AlliedInitialWindSpeed(1) = -99 : AlliedInitialWindSpeed(2) = -99 : AlliedInitialWindSpeed(3) = -99 : AlliedInitialWindSpeed(4) = -99 : AlliedInitialWindSpeed(5) = -99
        AlliedInitialWindSpeed(6) = -99 : AlliedInitialWindSpeed(7) = -99 : AlliedInitialWindSpeed(8) = -99 : AlliedInitialWindSpeed(9) = -99 : AlliedInitialWindSpeed(10) = -99 : AlliedInitialWindSpeed(11) = -99
        AlliedInitialWindSpeed(12) = -99 : AlliedInitialWindSpeed(13) = -99 : AlliedInitialWindSpeed(14) = -99 : AlliedInitialWindSpeed(15) = -99 : AlliedInitialWindSpeed(16) = -99 : AlliedInitialWindSpeed(17) = -99
        AlliedInitialWindSpeed(18) = -99 : AlliedInitialWindSpeed(19) = -99 : AlliedInitialWindSpeed(20) = -99 : AlliedInitialWindSpeed(21) = -99 : AlliedInitialWindSpeed(22) = -99 : AlliedInitialWindSpeed(23) = -99
        Dim AlliedInitialWindDirection(23) As Integer : AlliedInitialWindDirection(0) = -99 : AlliedInitialWindDirection(1) = -99 : AlliedInitialWindDirection(2) = -99 : AlliedInitialWindDirection(3) = -99 : AlliedInitialWindDirection(4) = -99 : AlliedInitialWindDirection(5) = -99
        AlliedInitialWindDirection(6) = -99 : AlliedInitialWindDirection(7) = -99 : AlliedInitialWindDirection(8) = -99 : AlliedInitialWindDirection(9) = -99 : AlliedInitialWindDirection(10) = -99 : AlliedInitialWindDirection(11) = -99
        AlliedInitialWindDirection(12) = -99 : AlliedInitialWindDirection(13) = -99 : AlliedInitialWindDirection(14) = -99 : AlliedInitialWindDirection(15) = -99 : AlliedInitialWindDirection(16) = -99 : AlliedInitialWindDirection(17) = -99
        AlliedInitialWindDirection(18) = -99 : AlliedInitialWindDirection(19) = -99 : AlliedInitialWindDirection(20) = -99 : AlliedInitialWindDirection(21) = -99 : AlliedInitialWindDirection(22) = -99 : AlliedInitialWindDirection(23) = -99
        Dim AlliedInitialWindGust(23) As Integer : AlliedInitialWindGust(0) = -99 : AlliedInitialWindGust(1) = -99 : AlliedInitialWindGust(2) = -99 : AlliedInitialWindGust(3) = -99 : AlliedInitialWindGust(4) = -99 : AlliedInitialWindGust(5) = -99
        AlliedInitialWindGust(6) = -99 : AlliedInitialWindGust(7) = -99 : AlliedInitialWindGust(8) = -99 : AlliedInitialWindGust(9) = -99 : AlliedInitialWindGust(10) = -99 : AlliedInitialWindGust(11) = -99
        AlliedInitialWindGust(12) = -99 : AlliedInitialWindGust(13) = -99 : AlliedInitialWindGust(14) = -99 : AlliedInitialWindGust(15) = -99 : AlliedInitialWindGust(16) = -99 : AlliedInitialWindGust(17) = -99
        AlliedInitialWindGust(18) = -99 : AlliedInitialWindGust(19) = -99 : AlliedInitialWindGust(20) = -99 : AlliedInitialWindGust(21) = -99 : AlliedInitialWindGust(22) = -99 : AlliedInitialWindGust(23) = -99
        Dim AlliedInitialWindTurbulence(23) As Integer : AlliedInitialWindTurbulence(0) = -99 : AlliedInitialWindTurbulence(1) = -99 : AlliedInitialWindTurbulence(2) = -99 : AlliedInitialWindTurbulence(3) = -99 : AlliedInitialWindTurbulence(4) = -99 : AlliedInitialWindTurbulence(5) = -99
        AlliedInitialWindTurbulence(6) = -99 : AlliedInitialWindTurbulence(7) = -99 : AlliedInitialWindTurbulence(8) = -99 : AlliedInitialWindTurbulence(9) = -99 : AlliedInitialWindTurbulence(10) = -99 : AlliedInitialWindTurbulence(11) = -99
        AlliedInitialWindTurbulence(12) = -99 : AlliedInitialWindTurbulence(13) = -99 : AlliedInitialWindTurbulence(14) = -99 : AlliedInitialWindTurbulence(15) = -99 : AlliedInitialWindTurbulence(16) = -99 : AlliedInitialWindTurbulence(17) = -99
        AlliedInitialWindTurbulence(18) = -99 : AlliedInitialWindTurbulence(19) = -99 : AlliedInitialWindTurbulence(20) = -99 : AlliedInitialWindTurbulence(21) = -99 : AlliedInitialWindTurbulence(22) = -99 : AlliedInitialWindTurbulence(23) = -99
        ' AlliedNext values continue the Allied SixHr series after index BackHours - 1, exactly as
        ' the Axis next-day values continue theirs.
        Dim AlliedNextVis(23) As Integer : AlliedNextVis(0) = -99 : AlliedNextVis(1) = -99 : AlliedNextVis(2) = -99 : AlliedNextVis(3) = -99 : AlliedNextVis(4) = -99 : AlliedNextVis(5) = -99
        AlliedNextVis(6) = -99 : AlliedNextVis(7) = -99 : AlliedNextVis(8) = -99 : AlliedNextVis(9) = -99 : AlliedNextVis(10) = -99 : AlliedNextVis(11) = -99
        AlliedNextVis(12) = -99 : AlliedNextVis(13) = -99 : AlliedNextVis(14) = -99 : AlliedNextVis(15) = -99 : AlliedNextVis(16) = -99 : AlliedNextVis(17) = -99
        AlliedNextVis(18) = -99 : AlliedNextVis(19) = -99 : AlliedNextVis(20) = -99 : AlliedNextVis(21) = -99 : AlliedNextVis(22) = -99 : AlliedNextVis(23) = -99
        Dim AlliedNextCloudBase(23) As Integer : AlliedNextCloudBase(0) = -99 : AlliedNextCloudBase(1) = -99 : AlliedNextCloudBase(2) = -99 : AlliedNextCloudBase(3) = -99 : AlliedNextCloudBase(4) = -99 : AlliedNextCloudBase(5) = -99
        AlliedNextCloudBase(6) = -99 : AlliedNextCloudBase(7) = -99 : AlliedNextCloudBase(8) = -99 : AlliedNextCloudBase(9) = -99 : AlliedNextCloudBase(10) = -99 : AlliedNextCloudBase(11) = -99
        AlliedNextCloudBase(12) = -99 : AlliedNextCloudBase(13) = -99 : AlliedNextCloudBase(14) = -99 : AlliedNextCloudBase(15) = -99 : AlliedNextCloudBase(16) = -99 : AlliedNextCloudBase(17) = -99
        AlliedNextCloudBase(18) = -99 : AlliedNextCloudBase(19) = -99 : AlliedNextCloudBase(20) = -99 : AlliedNextCloudBase(21) = -99 : AlliedNextCloudBase(22) = -99 : AlliedNextCloudBase(23) = -99
        Dim AlliedNextWindSpeed(23) As Integer : AlliedNextWindSpeed(0) = -99 : AlliedNextWindSpeed(1) = -99 : AlliedNextWindSpeed(2) = -99 : AlliedNextWindSpeed(3) = -99 : AlliedNextWindSpeed(4) = -99 : AlliedNextWindSpeed(5) = -99
        AlliedNextWindSpeed(6) = -99 : AlliedNextWindSpeed(7) = -99 : AlliedNextWindSpeed(8) = -99 : AlliedNextWindSpeed(9) = -99 : AlliedNextWindSpeed(10) = -99 : AlliedNextWindSpeed(11) = -99
        AlliedNextWindSpeed(12) = -99 : AlliedNextWindSpeed(13) = -99 : AlliedNextWindSpeed(14) = -99 : AlliedNextWindSpeed(15) = -99 : AlliedNextWindSpeed(16) = -99 : AlliedNextWindSpeed(17) = -99
        AlliedNextWindSpeed(18) = -99 : AlliedNextWindSpeed(19) = -99 : AlliedNextWindSpeed(20) = -99 : AlliedNextWindSpeed(21) = -99 : AlliedNextWindSpeed(22) = -99 : AlliedNextWindSpeed(23) = -99
        Dim AlliedNextWindDirection(23) As Integer : AlliedNextWindDirection(0) = -99 : AlliedNextWindDirection(1) = -99 : AlliedNextWindDirection(2) = -99 : AlliedNextWindDirection(3) = -99 : AlliedNextWindDirection(4) = -99 : AlliedNextWindDirection(5) = -99
        AlliedNextWindDirection(6) = -99 : AlliedNextWindDirection(7) = -99 : AlliedNextWindDirection(8) = -99 : AlliedNextWindDirection(9) = -99 : AlliedNextWindDirection(10) = -99 : AlliedNextWindDirection(11) = -99
        AlliedNextWindDirection(12) = -99 : AlliedNextWindDirection(13) = -99 : AlliedNextWindDirection(14) = -99 : AlliedNextWindDirection(15) = -99 : AlliedNextWindDirection(16) = -99 : AlliedNextWindDirection(17) = -99
        AlliedNextWindDirection(18) = -99 : AlliedNextWindDirection(19) = -99 : AlliedNextWindDirection(20) = -99 : AlliedNextWindDirection(21) = -99 : AlliedNextWindDirection(22) = -99 : AlliedNextWindDirection(23) = -99
        Dim AlliedNextWindGust(23) As Integer : AlliedNextWindGust(0) = -99 : AlliedNextWindGust(1) = -99 : AlliedNextWindGust(2) = -99 : AlliedNextWindGust(3) = -99 : AlliedNextWindGust(4) = -99 : AlliedNextWindGust(5) = -99
        AlliedNextWindGust(6) = -99 : AlliedNextWindGust(7) = -99 : AlliedNextWindGust(8) = -99 : AlliedNextWindGust(9) = -99 : AlliedNextWindGust(10) = -99 : AlliedNextWindGust(11) = -99
        AlliedNextWindGust(12) = -99 : AlliedNextWindGust(13) = -99 : AlliedNextWindGust(14) = -99 : AlliedNextWindGust(15) = -99 : AlliedNextWindGust(16) = -99 : AlliedNextWindGust(17) = -99
        AlliedNextWindGust(18) = -99 : AlliedNextWindGust(19) = -99 : AlliedNextWindGust(20) = -99 : AlliedNextWindGust(21) = -99 : AlliedNextWindGust(22) = -99 : AlliedNextWindGust(23) = -99
        ' This group completes 36 arrays of 24 slots. They cover three column sets, Actual, Axis
        ' and Allied, six quantities, and two day blocks, Initial and Next.
        Dim AlliedNextWindTurbulence(23) As Integer : AlliedNextWindTurbulence(0) = -99 : AlliedNextWindTurbulence(1) = -99 : AlliedNextWindTurbulence(2) = -99 : AlliedNextWindTurbulence(3) = -99 : AlliedNextWindTurbulence(4) = -99 : AlliedNextWindTurbulence(5) = -99
        AlliedNextWindTurbulence(6) = -99 : AlliedNextWindTurbulence(7) = -99 : AlliedNextWindTurbulence(8) = -99 : AlliedNextWindTurbulence(9) = -99 : AlliedNextWindTurbulence(10) = -99 : AlliedNextWindTurbulence(11) = -99
        AlliedNextWindTurbulence(12) = -99 : AlliedNextWindTurbulence(13) = -99 : AlliedNextWindTurbulence(14) = -99 : AlliedNextWindTurbulence(15) = -99 : AlliedNextWindTurbulence(16) = -99 : AlliedNextWindTurbulence(17) = -99
        AlliedNextWindTurbulence(18) = -99 : AlliedNextWindTurbulence(19) = -99 : AlliedNextWindTurbulence(20) = -99 : AlliedNextWindTurbulence(21) = -99 : AlliedNextWindTurbulence(22) = -99 : AlliedNextWindTurbulence(23) = -99
        ' These arrays hold one continuous hourly series. It covers the rest of the campaign day,
        ' then the 24 next-day hours. At most 23 + 24 = 47 of the 72 slots are filled. The
        ' forecast loops read no further than index BackHours + 22.
        Dim SixHrAxisVis(71), SixHrAxisWS(71), SixHrAxisWD(71), SixHrAxisGust(71), SixHrAlliedVis(71), SixHrAlliedWS(71), SixHrAlliedWD(71), SixHrAlliedGust(71) As Integer

        ' i walks the hours in each loop. In the rest-of-day loops it is also the SixHr index of
        ' that hour, because j starts at 0 alongside it.
        Dim i As Integer
        ' j is the next free slot in the SixHr arrays. It is set to 0 once and only ever
        ' incremented, so it runs through the rest-of-day hours and then the next-day hours.
        Dim j As Integer
        ' k is the offset inside a forecast window, 0 to 5 for the 6-hour window and 0 to 23 for
        ' the 24-hour one. It is added to i to index the SixHr arrays.
        Dim k As Integer

        ' dtTemp holds the date and time of the row being inserted or updated. It is recomputed
        ' from CampaignDate on each pass rather than stepped from its previous value, so each
        ' value depends only on CampaignDate and that pass's offset.
        Dim dtTemp As Date
        ' strCommand holds SQL text. On the MySQL path of the next-day loop it grows across passes
        ' into one multi-row INSERT, so nothing inside that loop may reassign it on that path.
        Dim strCommand As String
        ' SN is the sequence number of the row being written, produced by DT2SN. Together with the
        ' sector text, it is the key each UPDATE uses to find its row.
        Dim SN As String
        ' The same escaped sector text goes into every INSERT and UPDATE here. Each row and its
        ' later outlook UPDATE therefore match on identical sector text.
        Dim strSectorSQL As String
        ' The cloud base text is escaped once here. The escaped copy is reused for all three
        ' column sets of the starting row.
        Dim strCloudBaseSQL As String
        Dim strWindDirectionSQL As String

        ' CurrTime is only an intermediate string, used to pull the hour out of CampaignDate.
        Dim CurrTime As String
        ' CurrentHour is Double and BackHours is Integer. Because the hour is a whole number, the
        ' Double result of the BackHours arithmetic converts to Integer with no rounding under
        ' Option Strict Off.
        Dim CurrentHour As Double
        ' BackHours drives everything after the first insert. It sets the number of rest-of-day
        ' rows, the hour offset of the next-day rows, where the next-day block starts in the SixHr
        ' arrays, and whether subIncrementWeather runs at the end.
        Dim BackHours As Integer

        ' Every DateAdd steps in whole hours. The minutes and seconds of CampaignDate therefore
        ' carry into every sequence number, so a 14:30 start gives rows at 15:30, 16:30 and so on.
        Dim dtInterval As DateInterval = DateInterval.Hour

        ' Every database step and helper call runs inside this Try. An exception from any of them
        ' skips all remaining steps and goes straight to the Catch.
        Try
            ' Doubling single quotes keeps the sector, cloud base and wind direction text from
            ' ending the SQL string literals early. The numeric parameters are not escaped.
            strSectorSQL = Replace(strSector, "'", "''")
            ' The escaped cloud base and wind direction are used only in the starting row. Later
            ' rows take numeric values from the arrays, so they need no escaped copy.
            strCloudBaseSQL = Replace(InitialCloudBase, "'", "''")
            strWindDirectionSQL = Replace(InitialWindDirection, "'", "''")

            ' The starting row's key is also used by the UPDATE near the end, which marks that
            ' row's outlooks as 'Initialized'.
            SequenceNumber = DT2SN(CampaignDate)

            ' The "HH" pattern gives a two-digit 24-hour hour, so the text before the first colon
            ' is always 00 to 23. For example, "09:05:00" gives 9.
            CurrTime = Format(CampaignDate, "HH:mm:ss")
            ' The hour is taken as the text before the first colon of the 24-hour "HH" format. For
            ' example, "14:30:00" gives 14.
            CurrentHour = CInt(Left(CurrTime, InStr(CurrTime, ":") - 1))

            ' BackHours is the number of whole hours left in the campaign day after the current
            ' one, from 0 to 23. For example, a start at 14:30 gives 24 - 14 - 1 = 9 hours, 15:30
            ' through 23:30. A start at 23:xx gives 0.
            BackHours = 24.0# - CurrentHour - 1.0#

            ' All three sets of columns, Actual, Axis and Allied, get the same starting values, so
            ' the two sides begin from identical conditions.
            strCommand = "INSERT INTO Sector_Weather (Campaign_Sector, Sequence_Number, Actual_Visibility, Actual_CloudBase, " & _
                "Actual_WindSpeed, Actual_WindDirection, Actual_WindGust, Actual_WindTurbulence, " & _
                "Axis_Visibility, Axis_CloudBase, Axis_WindSpeed, Axis_WindDirection, Axis_WindGust, Axis_WindTurbulence, " & _
                "Allied_Visibility, Allied_CloudBase, Allied_WindSpeed, Allied_WindDirection, Allied_WindGust, " & _
                "Allied_WindTurbulence, Axis_Outlook_6hr, Axis_Outlook_24hr, Allied_Outlook_6hr, Allied_Outlook_24hr) " & _
                "VALUES ('" & strSectorSQL & "', '" & SequenceNumber & "', '" & InitialVisibility & "', '" & strCloudBaseSQL & "', " & _
                "'" & InitialWindSpeed & "', '" & strWindDirectionSQL & "', '" & InitialWindGust & "', '" & InitialWindTurbulence & "', " & _
                "'" & InitialVisibility & "', '" & strCloudBaseSQL & "', '" & InitialWindSpeed & "', '" & strWindDirectionSQL & "', '" & InitialWindGust & "', '" & InitialWindTurbulence & "', " & _
                "'" & InitialVisibility & "', '" & strCloudBaseSQL & "', '" & InitialWindSpeed & "', '" & strWindDirectionSQL & "', '" & InitialWindGust & "', '" & InitialWindTurbulence & "', " & _
                "'undefined', 'undefined','undefined','undefined');"
            ' The starting row is inserted first and on its own, with 'undefined' in its four
            ' outlook columns. The UPDATE near the end finds this row by SequenceNumber, so the
            ' row has to exist before that step.
            Call ExecuteDBCommand(item, strCommand, True)

            ' Fills the Initial arrays from the starting conditions. Only the first BackHours
            ' entries are written, by the loop below.
            Call subDailyWeather(SequenceNumber, InitialVisibility, InitialCloudBase, InitialWindSpeed, InitialWindDirection, InitialWindGust, InitialWindTurbulence, ActualInitialVis, ActualInitialCloudBase, ActualInitialWindSpeed, ActualInitialWindDirection, ActualInitialWindGust, ActualInitialWindTurbulence, AxisInitialVis, AxisInitialCloudBase, AxisInitialWindSpeed, AxisInitialWindDirection, AxisInitialWindGust, AxisInitialWindTurbulence, AlliedInitialVis, AlliedInitialCloudBase, AlliedInitialWindSpeed, AlliedInitialWindDirection, AlliedInitialWindGust, AlliedInitialWindTurbulence)

            ' BackHours + 1 hours after CampaignDate falls in hour 0 of the following day. For
            ' example, a 14:30 start with BackHours 9 adds 10 hours to give 00:30.
            dtTemp = DateAdd(dtInterval, BackHours + 1.0#, CampaignDate)

            'fill in the first hours back till end of day
            j = 0
            ' When BackHours is 0, this loop does not run and no rest-of-day rows are written. Row
            ' i goes to CampaignDate + (i + 1) hours.
            For i = 0 To BackHours - 1

                dtTemp = DateAdd(dtInterval, i + 1.0#, CampaignDate)
                ' Each rest-of-day row gets its own sequence number from its own hour. For a 14:30
                ' start, i = 0 is 15:30 and i = 8 is 23:30.
                SN = DT2SN(dtTemp)

                'so will now have undefined for Axis and Allied forecast for first 6 hours
                strCommand = "INSERT INTO Sector_Weather (Campaign_Sector, Sequence_Number, Actual_Visibility, Actual_CloudBase, " & _
                    "Actual_WindSpeed, Actual_WindDirection, Actual_WindGust, Actual_WindTurbulence, " & _
                    "Axis_Visibility, Axis_CloudBase, Axis_WindSpeed, Axis_WindDirection, Axis_WindGust, Axis_WindTurbulence, " & _
                    "Allied_Visibility, Allied_CloudBase, Allied_WindSpeed, Allied_WindDirection, Allied_WindGust, " & _
                    "Allied_WindTurbulence, Axis_Outlook_6hr, Axis_Outlook_24hr, Allied_Outlook_6hr, Allied_Outlook_24hr) " & _
                    "VALUES ('" & strSectorSQL & "', '" & SN & "', '" & ActualInitialVis(i) & "', '" & CBAT(ActualInitialCloudBase(i)) & "', " & _
                    "'" & ActualInitialWindSpeed(i) & "', '" & ActualInitialWindDirection(i) & "', '" & ActualInitialWindGust(i) & "', '" & ActualInitialWindTurbulence(i) & "', " & _
                    "'" & AxisInitialVis(i) & "', '" & CBAT(AxisInitialCloudBase(i)) & "', '" & AxisInitialWindSpeed(i) & "', '" & AxisInitialWindDirection(i) & "', '" & AxisInitialWindGust(i) & "', '" & AxisInitialWindTurbulence(i) & "', " & _
                    "'" & AlliedInitialVis(i) & "', '" & CBAT(AlliedInitialCloudBase(i)) & "', '" & AlliedInitialWindSpeed(i) & "', '" & AlliedInitialWindDirection(i) & "', '" & AlliedInitialWindGust(i) & "', '" & AlliedInitialWindTurbulence(i) & "', " & _
                    "'undefined', 'undefined','undefined','undefined');"
                ' On every provider, rest-of-day rows are inserted one statement at a time. Only
                ' the next-day block is batched, and only for MySQL.
                Call ExecuteDBCommand(item, strCommand, True)

                'storing away the values to calc 6 hr and 24 hr forcast below
                SixHrAxisVis(j) = AxisInitialVis(i)
                ' Only visibility, wind speed, wind direction and gust are copied, for Axis and
                ' Allied. Cloud base, turbulence and all Actual values never reach the SixHr
                ' arrays, so each side's outlooks are built from these four series.
                SixHrAxisWS(j) = AxisInitialWindSpeed(i)
                ' Wind direction is stored as the Integer from the Axis array, not as the caller's
                ' text, so the window sums and bounds work on numbers.
                SixHrAxisWD(j) = AxisInitialWindDirection(i)
                SixHrAxisGust(j) = AxisInitialWindGust(i)
                ' Allied values go into separate arrays at the same index j, so position j holds
                ' the same hour for both sides.
                SixHrAlliedVis(j) = AlliedInitialVis(i)
                SixHrAlliedWS(j) = AlliedInitialWindSpeed(i)
                SixHrAlliedWD(j) = AlliedInitialWindDirection(i)
                SixHrAlliedGust(j) = AlliedInitialWindGust(i)
                ' j is not reset before the next-day loop. The next-day values therefore follow
                ' straight on at index BackHours, with no gap, and the windows below can run
                ' across midnight.
                j = j + 1
            Next i
            'do indvl SN's for the the latest weather date time
            If BackHours = 0 Then  'current time is the last hour of the day
                ' With BackHours 0, CampaignDate is itself the day's last hour. The next day is
                ' therefore seeded straight from the starting conditions.
                SN = DT2SN(CampaignDate)
                ' Both subDailyWeather calls fill the Next arrays before the next-day loop reads
                ' them. If the calls were moved after that loop, every next-day row would be
                ' written from the -99 starting values.
                Call subDailyWeather(SN, InitialVisibility, InitialCloudBase, InitialWindSpeed, InitialWindDirection, InitialWindGust, InitialWindTurbulence, ActualNextVis, ActualNextCloudBase, ActualNextWindSpeed, ActualNextWindDirection, ActualNextWindGust, ActualNextWindTurbulence, AxisNextVis, AxisNextCloudBase, AxisNextWindSpeed, AxisNextWindDirection, AxisNextWindGust, AxisNextWindTurbulence, AlliedNextVis, AlliedNextCloudBase, AlliedNextWindSpeed, AlliedNextWindDirection, AlliedNextWindGust, AlliedNextWindTurbulence)
            Else
                ' Here dtTemp still holds the value set on the loop's last pass, CampaignDate plus
                ' BackHours hours, which is hour 23 of the campaign day. Both branches therefore
                ' give subDailyWeather a sequence number for the day's last hour.
                SN = DT2SN(dtTemp)
                ' When BackHours > 0, only visibility is carried into the next day. It comes from
                ' the last hour written above, index BackHours - 1, which is hour 23 of the
                ' campaign day. Cloud base, wind and turbulence start again from the initial
                ' values. The index is valid because this branch runs only when BackHours is at
                ' least 1.
                Call subDailyWeather(SN, CStr(ActualInitialVis(BackHours - 1)), InitialCloudBase, InitialWindSpeed, InitialWindDirection, InitialWindGust, InitialWindTurbulence, ActualNextVis, ActualNextCloudBase, ActualNextWindSpeed, ActualNextWindDirection, ActualNextWindGust, ActualNextWindTurbulence, AxisNextVis, AxisNextCloudBase, AxisNextWindSpeed, AxisNextWindDirection, AxisNextWindGust, AxisNextWindTurbulence, AlliedNextVis, AlliedNextCloudBase, AlliedNextWindSpeed, AlliedNextWindDirection, AlliedNextWindGust, AlliedNextWindTurbulence)
            End If
            'do the next 24 hours for both
            If User(item).DatabaseProvider = "mysql" Then
                ' For MySQL, all 24 next-day rows are collected into one INSERT and executed once
                ' after the loop. Other providers get 24 separate single-row INSERTs.
                strCommand = "INSERT INTO Sector_Weather (Campaign_Sector, Sequence_Number, Actual_Visibility, Actual_CloudBase, " & _
                "Actual_WindSpeed, Actual_WindDirection, Actual_WindGust, Actual_WindTurbulence, " & _
                "Axis_Visibility, Axis_CloudBase, Axis_WindSpeed, Axis_WindDirection, Axis_WindGust, Axis_WindTurbulence, " & _
                "Allied_Visibility, Allied_CloudBase, Allied_WindSpeed, Allied_WindDirection, Allied_WindGust, " & _
                "Allied_WindTurbulence, Axis_Outlook_6hr, Axis_Outlook_24hr, Allied_Outlook_6hr, Allied_Outlook_24hr) " & _
                "VALUES "
            End If

            ' This loop makes 24 passes whatever the start hour. Each call therefore writes the
            ' starting row, BackHours rest-of-day rows and 24 next-day rows, 1 + BackHours + 24 in
            ' all. A 14:30 start gives 34 rows.
            For i = 0 To 23

                ' Next-day index i maps to CampaignDate plus i + BackHours + 1 hours, which is
                ' hour i of the following day. For example, with a 14:30 start and BackHours 9, i
                ' = 0 adds 10 hours to give 00:30, and i = 23 gives 23:30.
                dtTemp = DateAdd(dtInterval, i + BackHours + 1.0#, CampaignDate)
                ' SN is computed before the provider test, so both the MySQL path and the
                ' single-row path write the same key for hour i.
                SN = DT2SN(dtTemp)

                'so will now have undefined for Axis and Allied forecast for first 6 hours
                If User(item).DatabaseProvider = "mysql" Then
                    ' Each row ends with a comma so the next row can be appended. The final comma
                    ' is removed after the loop.
                    strCommand = strCommand & "('" & strSectorSQL & "', '" & SN & "', '" & ActualNextVis(i) & "', '" & CBAT(ActualNextCloudBase(i)) & "', " & _
                        "'" & ActualNextWindSpeed(i) & "', '" & ActualNextWindDirection(i) & "', '" & ActualNextWindGust(i) & "', '" & ActualNextWindTurbulence(i) & "', " & _
                        "'" & AxisNextVis(i) & "', '" & CBAT(AxisNextCloudBase(i)) & "', '" & AxisNextWindSpeed(i) & "', '" & AxisNextWindDirection(i) & "', '" & AxisNextWindGust(i) & "', '" & AxisNextWindTurbulence(i) & "', " & _
                        "'" & AlliedNextVis(i) & "', '" & CBAT(AlliedNextCloudBase(i)) & "', '" & AlliedNextWindSpeed(i) & "', '" & AlliedNextWindDirection(i) & "', '" & AlliedNextWindGust(i) & "', '" & AlliedNextWindTurbulence(i) & "', " & _
                        "'undefined', 'undefined','undefined','undefined'),"
                Else
                    ' For providers other than MySQL, each hour is written and executed on its
                    ' own, so strCommand is rebuilt on every pass.
                    strCommand = "INSERT INTO Sector_Weather (Campaign_Sector, Sequence_Number, Actual_Visibility, Actual_CloudBase, " & _
                        "Actual_WindSpeed, Actual_WindDirection, Actual_WindGust, Actual_WindTurbulence, " & _
                        "Axis_Visibility, Axis_CloudBase, Axis_WindSpeed, Axis_WindDirection, Axis_WindGust, Axis_WindTurbulence, " & _
                        "Allied_Visibility, Allied_CloudBase, Allied_WindSpeed, Allied_WindDirection, Allied_WindGust, " & _
                        "Allied_WindTurbulence, Axis_Outlook_6hr, Axis_Outlook_24hr, Allied_Outlook_6hr, Allied_Outlook_24hr) " & _
                        "VALUES ('" & strSectorSQL & "', '" & SN & "', '" & ActualNextVis(i) & "', '" & CBAT(ActualNextCloudBase(i)) & "', " & _
                        "'" & ActualNextWindSpeed(i) & "', '" & ActualNextWindDirection(i) & "', '" & ActualNextWindGust(i) & "', '" & ActualNextWindTurbulence(i) & "', " & _
                        "'" & AxisNextVis(i) & "', '" & CBAT(AxisNextCloudBase(i)) & "', '" & AxisNextWindSpeed(i) & "', '" & AxisNextWindDirection(i) & "', '" & AxisNextWindGust(i) & "', '" & AxisNextWindTurbulence(i) & "', " & _
                        "'" & AlliedNextVis(i) & "', '" & CBAT(AlliedNextCloudBase(i)) & "', '" & AlliedNextWindSpeed(i) & "', '" & AlliedNextWindDirection(i) & "', '" & AlliedNextWindGust(i) & "', '" & AlliedNextWindTurbulence(i) & "', " & _
                        "'undefined', 'undefined','undefined','undefined');"
                    ' On this path each next-day row is sent as its own statement. That gives 24
                    ' ExecuteDBCommand calls inside the loop, against one call after the loop on
                    ' the MySQL path.
                    Call ExecuteDBCommand(item, strCommand, True)
                End If

                'storing away the values to calc 6 hr and 24 hr forcast below
                SixHrAxisVis(j) = AxisNextVis(i)
                ' j carries on from BackHours here, so next-day hour i lands at SixHr index
                ' BackHours + i. For BackHours 9, hour 0 of the next day sits at index 9, right
                ' after the 23:30 entry at index 8.
                SixHrAxisWS(j) = AxisNextWindSpeed(i)
                SixHrAxisWD(j) = AxisNextWindDirection(i)
                SixHrAxisGust(j) = AxisNextWindGust(i)
                ' Allied next-day values are placed at the same j as the Axis ones, keeping both
                ' series aligned hour for hour.
                SixHrAlliedVis(j) = AlliedNextVis(i)
                SixHrAlliedWS(j) = AlliedNextWindSpeed(i)
                SixHrAlliedWD(j) = AlliedNextWindDirection(i)
                SixHrAlliedGust(j) = AlliedNextWindGust(i)
                ' After this loop, j equals BackHours + 24, the number of SixHr entries holding
                ' values.
                j = j + 1
            Next i
            ' The provider test is repeated because only the MySQL path leaves a statement in
            ' strCommand that has not run. On other paths every next-day INSERT already ran inside
            ' the loop.
            If User(item).DatabaseProvider = "mysql" Then
                ' The loop always appends 24 rows, each ending in a comma. Cutting the last
                ' character therefore always removes exactly that trailing comma before the single
                ' multi-row INSERT runs.
                strCommand = Left(strCommand, Len(strCommand) - 1)
                ' On the MySQL path, this one call writes all 24 next-day rows. If an exception
                ' comes out of it, the Catch runs and neither the 'Initialized' update nor the
                ' outlook loop takes place.
                Call ExecuteDBCommand(item, strCommand, True)
            End If
            'blank out the outlook fields for initial start, will be 'Initialized' forever
            strCommand = "UPDATE Sector_Weather SET Axis_Outlook_6hr = 'Initialized', Axis_Outlook_24hr = 'Initialized', Allied_Outlook_6hr = 'Initialized', Allied_Outlook_24hr = 'Initialized' WHERE " & _
                "Campaign_Sector = '" & strSectorSQL & "' AND Sequence_Number = '" & SequenceNumber & "';"
            ' This UPDATE runs after every insert and touches only the starting row. The outlook
            ' loop below begins one hour after CampaignDate, so it never overwrites 'Initialized'.
            Call ExecuteDBCommand(item, strCommand, True)

            ' This is called once per call of this method, after all rows are inserted and the
            ' starting row is marked, and before the outlook updates begin.
            ProgressBarPerformStep()

            ' The sums are Double so that the means keep their fractions after division. The
            ' per-hour Temp values and the visibility bounds stay Integer.
            Dim AxisTempCondition, AxisTempWS, AxisTempWD, AxisTempGust As Integer
            ' The bounds for wind speed, direction and gust are Double, like the sums. They are
            ' filled from Integer SixHr entries and from the starting 99 and -99, so no value is
            ' altered by the conversion.
            Dim AxisSumVis6, AxisSumWS6, AxisMinWS6, AxisMaxWS6, AxisSumWD6, AxisMinWD6, AxisMaxWD6, AxisSumGust6, AxisMinGust6, AxisMaxGust6 As Double
            Dim AxisMinVis6, AxisMaxVis6 As Integer
            Dim AxisSumVis24, AxisSumWS24, AxisMinWS24, AxisMaxWS24, AxisSumWD24, AxisMinWD24, AxisMaxWD24, AxisSumGust24, AxisMinGust24, AxisMaxGust24 As Double
            ' Visibility bounds stay Integer because they are assigned only from Integer SixHr
            ' entries and from the starting 99 and -99.
            Dim AxisMinVis24, AxisMaxVis24 As Integer

            ' The Allied variables are declared apart from the Axis ones. Both sides' windows are
            ' accumulated in the same passes of k, and this keeps their totals and bounds from
            ' mixing.
            Dim AlliedTempCondition, AlliedTempWS, AlliedTempWD, AlliedTempGust As Integer
            ' These mirror the Axis Double declarations name for name, with Allied in place of
            ' Axis, so the Allied calls to Forecast take the same argument layout.
            Dim AlliedSumVis6, AlliedSumWS6, AlliedMinWS6, AlliedMaxWS6, AlliedSumWD6, AlliedMinWD6, AlliedMaxWD6, AlliedSumGust6, AlliedMinGust6, AlliedMaxGust6 As Double
            Dim AlliedMinVis6, AlliedMaxVis6 As Integer
            Dim AlliedSumVis24, AlliedSumWS24, AlliedMinWS24, AlliedMaxWS24, AlliedSumWD24, AlliedMinWD24, AlliedMaxWD24, AlliedSumGust24, AlliedMinGust24, AlliedMaxGust24 As Double
            Dim AlliedMinVis24, AlliedMaxVis24 As Integer

            ' The four outlook strings are rebuilt for every i and written by the UPDATE at the
            ' end of that pass.
            Dim strAxis6outlook, strAxis24outlook As String
            Dim strAllied6outlook, strAllied24outlook As String
            'fill in the first hours back (if any)
            For i = 0 To BackHours - 1

                ' This uses the same offset as the insert loop, i + 1 hours, so the UPDATE lands
                ' on the row written for this i. SixHr index i also belongs to that same hour,
                ' because j started at 0.
                dtTemp = DateAdd(dtInterval, i + 1.0#, CampaignDate)

                'setup axis
                AxisTempCondition = SixHrAxisVis(i)
                ' Sums and min/max starting values are reset for every hour i, so no window
                ' carries anything over from the previous hour's window.
                AxisSumVis6 = 0 : AxisMinVis6 = 99 : AxisMaxVis6 = -99
                ' Both window lengths are reset together. For each i, the 6-hour and 24-hour
                ' statistics therefore start from the same hour and from empty totals.
                AxisSumVis24 = 0 : AxisMinVis24 = 99 : AxisMaxVis24 = -99
                ' Each Temp value is the row's own hour, SixHr index i. That same entry is also
                ' the first sample, k = 0, of both windows.
                AxisTempWS = SixHrAxisWS(i)
                ' Wind speed gets a sum of 0 and bounds of 99 and -99, the same starting points as
                ' visibility.
                AxisSumWS6 = 0 : AxisMinWS6 = 99 : AxisMaxWS6 = -99
                AxisSumWS24 = 0 : AxisMinWS24 = 99 : AxisMaxWS24 = -99
                AxisTempWD = SixHrAxisWD(i)
                ' Direction starts from the same sum and bounds as the other series and goes
                ' through the same steps below.
                AxisSumWD6 = 0 : AxisMinWD6 = 99 : AxisMaxWD6 = -99
                AxisSumWD24 = 0 : AxisMinWD24 = 99 : AxisMaxWD24 = -99
                AxisTempGust = SixHrAxisGust(i)
                ' The gust bounds are reset here too. Without these resets, a later i would
                ' inherit the previous hour's extremes.
                AxisSumGust6 = 0 : AxisMinGust6 = 99 : AxisMaxGust6 = -99
                AxisSumGust24 = 0 : AxisMinGust24 = 99 : AxisMaxGust24 = -99
                'setup allied
                AlliedTempCondition = SixHrAlliedVis(i)
                ' The Allied resets follow the Axis pattern. The minimum starts at 99 and the
                ' maximum at -99, so the first sample below 99 becomes the minimum and the first
                ' above -99 becomes the maximum.
                AlliedSumVis6 = 0 : AlliedMinVis6 = 99 : AlliedMaxVis6 = -99
                AlliedSumVis24 = 0 : AlliedMinVis24 = 99 : AlliedMaxVis24 = -99
                AlliedTempWS = SixHrAlliedWS(i)
                ' The Allied wind speed resets mirror the Axis ones, so each side's window begins
                ' empty for every i.
                AlliedSumWS6 = 0 : AlliedMinWS6 = 99 : AlliedMaxWS6 = -99
                AlliedSumWS24 = 0 : AlliedMinWS24 = 99 : AlliedMaxWS24 = -99
                AlliedTempWD = SixHrAlliedWD(i)
                AlliedSumWD6 = 0 : AlliedMinWD6 = 99 : AlliedMaxWD6 = -99
                AlliedSumWD24 = 0 : AlliedMinWD24 = 99 : AlliedMaxWD24 = -99
                AlliedTempGust = SixHrAlliedGust(i)
                AlliedSumGust6 = 0 : AlliedMinGust6 = 99 : AlliedMaxGust6 = -99
                AlliedSumGust24 = 0 : AlliedMinGust24 = 99 : AlliedMaxGust24 = -99

                ' This 6-hour window covers SixHr(i) to SixHr(i + 5): the row's own hour and the
                ' five after it. For i = 0 that is one to six hours after CampaignDate. Any i
                ' below BackHours keeps i + 5 inside the filled entries, because the next-day
                ' block always adds 24 more.
                For k = 0 To 5
                    'setup axis
                    AxisSumVis6 = AxisSumVis6 + SixHrAxisVis(i + k)
                    ' The comparison is strict, so a tie leaves the minimum unchanged. For a
                    ' window of 4, 4, 5, 5, 6, 6, the minimum becomes 4 at k = 0 and stays there.
                    If SixHrAxisVis(i + k) < AxisMinVis6 Then
                        AxisMinVis6 = SixHrAxisVis(i + k)
                    End If
                    ' Each sample is tested against both bounds in the same pass. With the window
                    ' 4, 4, 5, 5, 6, 6, the maximum steps from 4 to 5 to 6.
                    If SixHrAxisVis(i + k) > AxisMaxVis6 Then
                        AxisMaxVis6 = SixHrAxisVis(i + k)
                    End If
                    ' Wind speed uses the same sum-and-bounds steps as visibility, at the same
                    ' index i + k.
                    AxisSumWS6 = AxisSumWS6 + SixHrAxisWS(i + k)
                    ' For speeds 3, 5, 4, 6, 2, 5, the minimum ends at 2 and the maximum at 6. The
                    ' sum of 25 later becomes a mean of about 4.17.
                    If SixHrAxisWS(i + k) < AxisMinWS6 Then
                        AxisMinWS6 = SixHrAxisWS(i + k)
                    End If
                    If SixHrAxisWS(i + k) > AxisMaxWS6 Then
                        AxisMaxWS6 = SixHrAxisWS(i + k)
                    End If
                    ' Wind direction goes through the same sum and bounds as the other series, so
                    ' its mean later is its six-sample sum divided by six.
                    AxisSumWD6 = AxisSumWD6 + SixHrAxisWD(i + k)
                    If SixHrAxisWD(i + k) < AxisMinWD6 Then
                        AxisMinWD6 = SixHrAxisWD(i + k)
                    End If
                    If SixHrAxisWD(i + k) > AxisMaxWD6 Then
                        AxisMaxWD6 = SixHrAxisWD(i + k)
                    End If
                    AxisSumGust6 = AxisSumGust6 + SixHrAxisGust(i + k)
                    ' Gust bounds are updated in the same pass. After k = 5, all four Axis series
                    ' have their sum, minimum and maximum for the window.
                    If SixHrAxisGust(i + k) < AxisMinGust6 Then
                        AxisMinGust6 = SixHrAxisGust(i + k)
                    End If
                    If SixHrAxisGust(i + k) > AxisMaxGust6 Then
                        AxisMaxGust6 = SixHrAxisGust(i + k)
                    End If
                    'setup allied
                    AlliedSumVis6 = AlliedSumVis6 + SixHrAlliedVis(i + k)
                    ' The Allied tests read the Allied SixHr arrays at the same index, so both
                    ' sides' windows cover the same six hours.
                    If SixHrAlliedVis(i + k) < AlliedMinVis6 Then
                        AlliedMinVis6 = SixHrAlliedVis(i + k)
                    End If
                    If SixHrAlliedVis(i + k) > AlliedMaxVis6 Then
                        AlliedMaxVis6 = SixHrAlliedVis(i + k)
                    End If
                    ' Allied wind speed uses the same tests, reading SixHrAlliedWS at i + k.
                    AlliedSumWS6 = AlliedSumWS6 + SixHrAlliedWS(i + k)
                    If SixHrAlliedWS(i + k) < AlliedMinWS6 Then
                        AlliedMinWS6 = SixHrAlliedWS(i + k)
                    End If
                    If SixHrAlliedWS(i + k) > AlliedMaxWS6 Then
                        AlliedMaxWS6 = SixHrAlliedWS(i + k)
                    End If
                    AlliedSumWD6 = AlliedSumWD6 + SixHrAlliedWD(i + k)
                    If SixHrAlliedWD(i + k) < AlliedMinWD6 Then
                        AlliedMinWD6 = SixHrAlliedWD(i + k)
                    End If
                    If SixHrAlliedWD(i + k) > AlliedMaxWD6 Then
                        AlliedMaxWD6 = SixHrAlliedWD(i + k)
                    End If
                    ' Allied gust is the last series in the pass. After k = 5, the Allied 6-hour
                    ' statistics are complete.
                    AlliedSumGust6 = AlliedSumGust6 + SixHrAlliedGust(i + k)
                    If SixHrAlliedGust(i + k) < AlliedMinGust6 Then
                        AlliedMinGust6 = SixHrAlliedGust(i + k)
                    End If
                    If SixHrAlliedGust(i + k) > AlliedMaxGust6 Then
                        AlliedMaxGust6 = SixHrAlliedGust(i + k)
                    End If
                Next k

                'calculate the average 'tolerant' values (6 hr)
                AxisSumVis6 = AxisSumVis6 / 6.0#
                ' From here each Sum...6 variable holds a mean rather than a total. The divisor is
                ' fixed at 6 because every window has exactly six samples. For example,
                ' visibilities 4, 4, 5, 5, 6, 6 sum to 30, giving a mean of 5.
                AxisSumWS6 = AxisSumWS6 / 6.0#
                AxisSumWD6 = AxisSumWD6 / 6.0#
                AxisSumGust6 = AxisSumGust6 / 6.0#
                ' The Allied means are taken at the same point, after the 6-hour loop finishes and
                ' before the 24-hour loop starts. The 6-hour totals are therefore final when
                ' divided, and the 24-hour sums are still at 0.
                AlliedSumVis6 = AlliedSumVis6 / 6.0#
                AlliedSumWS6 = AlliedSumWS6 / 6.0#
                AlliedSumWD6 = AlliedSumWD6 / 6.0#
                AlliedSumGust6 = AlliedSumGust6 / 6.0#

                ' This 24-hour window covers SixHr(i) to SixHr(i + 23), so it runs into the
                ' next-day entries. The highest index read is BackHours + 22. That stays below the
                ' BackHours + 24 entries filled, so every sample is a stored hour. For example,
                ' with BackHours 9 and i = 8, the window reads indexes 8 to 31.
                For k = 0 To 23
                    'setup axis
                    AxisSumVis24 = AxisSumVis24 + SixHrAxisVis(i + k)
                    ' The 24-hour window includes all six samples of the 6-hour window. Its
                    ' minimum can therefore only be at or below the 6-hour minimum, and its
                    ' maximum at or above the 6-hour maximum.
                    If SixHrAxisVis(i + k) < AxisMinVis24 Then
                        AxisMinVis24 = SixHrAxisVis(i + k)
                    End If
                    If SixHrAxisVis(i + k) > AxisMaxVis24 Then
                        AxisMaxVis24 = SixHrAxisVis(i + k)
                    End If
                    AxisSumWS24 = AxisSumWS24 + SixHrAxisWS(i + k)
                    ' Over 24 hours, if wind speed is 4 for twelve hours and 8 for twelve, the sum
                    ' is 144, the minimum 4, the maximum 8 and the mean 6.
                    If SixHrAxisWS(i + k) < AxisMinWS24 Then
                        AxisMinWS24 = SixHrAxisWS(i + k)
                    End If
                    If SixHrAxisWS(i + k) > AxisMaxWS24 Then
                        AxisMaxWS24 = SixHrAxisWS(i + k)
                    End If
                    AxisSumWD24 = AxisSumWD24 + SixHrAxisWD(i + k)
                    If SixHrAxisWD(i + k) < AxisMinWD24 Then
                        AxisMinWD24 = SixHrAxisWD(i + k)
                    End If
                    If SixHrAxisWD(i + k) > AxisMaxWD24 Then
                        AxisMaxWD24 = SixHrAxisWD(i + k)
                    End If
                    AxisSumGust24 = AxisSumGust24 + SixHrAxisGust(i + k)
                    If SixHrAxisGust(i + k) < AxisMinGust24 Then
                        AxisMinGust24 = SixHrAxisGust(i + k)
                    End If
                    If SixHrAxisGust(i + k) > AxisMaxGust24 Then
                        AxisMaxGust24 = SixHrAxisGust(i + k)
                    End If
                    'setup allied
                    AlliedSumVis24 = AlliedSumVis24 + SixHrAlliedVis(i + k)
                    ' The Allied 24-hour statistics read the same indexes, i to i + 23, as the
                    ' Axis ones.
                    If SixHrAlliedVis(i + k) < AlliedMinVis24 Then
                        AlliedMinVis24 = SixHrAlliedVis(i + k)
                    End If
                    If SixHrAlliedVis(i + k) > AlliedMaxVis24 Then
                        AlliedMaxVis24 = SixHrAlliedVis(i + k)
                    End If
                    ' Allied wind speed over 24 hours reads SixHrAlliedWS from i to i + 23 with
                    ' the same tests as the Axis series.
                    AlliedSumWS24 = AlliedSumWS24 + SixHrAlliedWS(i + k)
                    If SixHrAlliedWS(i + k) < AlliedMinWS24 Then
                        AlliedMinWS24 = SixHrAlliedWS(i + k)
                    End If
                    If SixHrAlliedWS(i + k) > AlliedMaxWS24 Then
                        AlliedMaxWS24 = SixHrAlliedWS(i + k)
                    End If
                    AlliedSumWD24 = AlliedSumWD24 + SixHrAlliedWD(i + k)
                    If SixHrAlliedWD(i + k) < AlliedMinWD24 Then
                        AlliedMinWD24 = SixHrAlliedWD(i + k)
                    End If
                    If SixHrAlliedWD(i + k) > AlliedMaxWD24 Then
                        AlliedMaxWD24 = SixHrAlliedWD(i + k)
                    End If
                    ' Allied gust completes the 24-hour pass. After k = 23, all eight 24-hour sums
                    ' and sixteen bounds are set.
                    AlliedSumGust24 = AlliedSumGust24 + SixHrAlliedGust(i + k)
                    If SixHrAlliedGust(i + k) < AlliedMinGust24 Then
                        AlliedMinGust24 = SixHrAlliedGust(i + k)
                    End If
                    If SixHrAlliedGust(i + k) > AlliedMaxGust24 Then
                        AlliedMaxGust24 = SixHrAlliedGust(i + k)
                    End If
                Next k

                'calculate the average 'tolerant' values (24 hr)
                AxisSumVis24 = AxisSumVis24 / 24.0#
                ' The Sum...24 variables now hold means over exactly 24 samples. For example, a
                ' total of 120 gives 5.
                AxisSumWS24 = AxisSumWS24 / 24.0#
                AxisSumWD24 = AxisSumWD24 / 24.0#
                AxisSumGust24 = AxisSumGust24 / 24.0#
                ' The Allied 24-hour means divide by the fixed count of 24, as the Axis ones do,
                ' because every 24-hour window reads only filled entries.
                AlliedSumVis24 = AlliedSumVis24 / 24.0#
                AlliedSumWS24 = AlliedSumWS24 / 24.0#
                AlliedSumWD24 = AlliedSumWD24 / 24.0#
                AlliedSumGust24 = AlliedSumGust24 / 24.0#

                ' Each outlook is built from the hour's own value plus the window's mean, minimum
                ' and maximum. The 6-hour and 24-hour calls differ only in the window statistics
                ' passed in.
                strAxis6outlook = Forecast(AxisTempCondition, AxisSumVis6, AxisMinVis6, AxisMaxVis6, AxisTempWS, AxisSumWS6, AxisMinWS6, AxisMaxWS6, AxisTempWD, AxisSumWD6, AxisMinWD6, AxisMaxWD6, AxisTempGust, AxisSumGust6, AxisMinGust6, AxisMaxGust6)
                ' Forecast is called four times for each hour i, once per side and window length.
                ' Each result is assigned to a String and placed straight into an outlook column
                ' by the UPDATE below.
                strAxis24outlook = Forecast(AxisTempCondition, AxisSumVis24, AxisMinVis24, AxisMaxVis24, AxisTempWS, AxisSumWS24, AxisMinWS24, AxisMaxWS24, AxisTempWD, AxisSumWD24, AxisMinWD24, AxisMaxWD24, AxisTempGust, AxisSumGust24, AxisMinGust24, AxisMaxGust24)
                ' The Allied outlooks are computed only from the Allied window statistics and the
                ' Allied hour values. No Axis value enters these two calls.
                strAllied6outlook = Forecast(AlliedTempCondition, AlliedSumVis6, AlliedMinVis6, AlliedMaxVis6, AlliedTempWS, AlliedSumWS6, AlliedMinWS6, AlliedMaxWS6, AlliedTempWD, AlliedSumWD6, AlliedMinWD6, AlliedMaxWD6, AlliedTempGust, AlliedSumGust6, AlliedMinGust6, AlliedMaxGust6)
                strAllied24outlook = Forecast(AlliedTempCondition, AlliedSumVis24, AlliedMinVis24, AlliedMaxVis24, AlliedTempWS, AlliedSumWS24, AlliedMinWS24, AlliedMaxWS24, AlliedTempWD, AlliedSumWD24, AlliedMinWD24, AlliedMaxWD24, AlliedTempGust, AlliedSumGust24, AlliedMinGust24, AlliedMaxGust24)

                ' The four outlooks are written back onto the rest-of-day row for this hour,
                ' matched by sector and sequence number. Next-day rows keep the 'undefined'
                ' outlooks they were inserted with, because this loop covers only the first
                ' BackHours rows.
                strCommand = "UPDATE Sector_Weather SET Axis_Outlook_6hr = '" & strAxis6outlook & "', Axis_Outlook_24hr = '" & strAxis24outlook & "', Allied_Outlook_6hr = '" & strAllied6outlook & "', Allied_Outlook_24hr = '" & strAllied24outlook & "' WHERE " & _
                         "Campaign_Sector = '" & strSectorSQL & "' AND Sequence_Number = '" & DT2SN(dtTemp) & "';"
                ' One UPDATE runs for each rest-of-day hour, BackHours in all. That is nine for a
                ' 14:30 start and none for a start in hour 23.
                Call ExecuteDBCommand(item, strCommand, True)

            Next i

            'simply deep copy the weather forward if last hour of the day
            If BackHours = 0 Then Call subIncrementWeather(item, strSector, CampaignDate)

        Catch ex As Exception
            ' The exception ends the method here. Rows already inserted or updated before the
            ' failure are not removed in this method.
            Call basMess.MessageBox("modWeather.subInitializeWeather: " & Err.Number & " " & Err.Description, 16)
        End Try

    End Sub


End Module
