''' <summary>Issue "modUtilities": the rules the builder and the analyzer rest on.</summary>
Public Class UtilitiesTests
    <Fact>
    Public Sub SequenceNumbersRoundTripAndSortAsTheDates()
        Dim dates() As Date = {#10/2/1942#, #12/31/1941 11:59:00 PM#, #6/15/1942 1:00:00 PM#, #1/1/1942#, #9/30/1942 11:00:00 PM#, #6/15/1942 9:05:00 AM#}
        Assert.Equal("194108230900", DT2SN(#8/23/1941 9:00:00 AM#))
        Assert.Equal(#6/15/1942 1:00:00 PM#, SN2DT(DT2SN(#6/15/1942 1:00:59 PM#)))
        For Each d As Date In dates
            Assert.Matches("^\d{12}$", DT2SN(d))
            Assert.Equal(d, SN2DT(DT2SN(d)))
        Next
        Dim bySN As List(Of Date) = dates.OrderBy(Function(d) DT2SN(d), StringComparer.Ordinal).ToList()
        Assert.Equal(dates.OrderBy(Function(d) d).ToList(), bySN)
    End Sub

    ''' <summary>strPad writes every number field of the template's lines back as the file has it.</summary>
    <Fact>
    Public Sub PaddedNumbersReproduceTheTemplatesLines()
        Dim lines() As String = IO.File.ReadAllLines(RepoPath("tests/data/template/TestCampaign.mis"))
        Dim stationary() As String = Split(Trim(lines.First(Function(l) l.Contains("0_Static vehicles.artillery"))), " ")
        Dim road() As String = Split(Trim(lines(Array.IndexOf(lines, "[1_Chief_Road]") + 1)), " ")
        For Each field As String In {stationary(3), stationary(4), stationary(5), road(0), road(1), road(2)}
            Assert.Equal(field, strPad(field))
            Assert.Equal(field, strPad(CDbl(field)))
        Next
        Assert.Equal("1234.50", strPad(1234.5))
        Assert.Equal("-0.25", strPad(-0.254))
    End Sub

    ''' <summary>
    ''' The analyzer takes the heading of a move (modMissionAnalyzer.7.vb:243) and reads a stationary
    ''' line's field 5 as it stands; the builder writes it with strPad. The convention of
    ''' basMissionBuilder.20.vb:246-252: 0 south, 90 west, 180 north, 270 east, stored plus 360.
    ''' </summary>
    <Theory>
    <InlineData(0.0, 1000.0, 540.0, 0.0)>
    <InlineData(1000.0, 0.0, 630.0, 90.0)>
    <InlineData(0.0, -1000.0, 360.0, 180.0)>
    <InlineData(-1000.0, 0.0, 450.0, 270.0)>
    Public Sub HeadingsOfAStationaryLineFollowTheCampaignConvention(dx As Double, dy As Double, heading As Double, bearing As Double)
        Dim line As String = "  0_Static vehicles.artillery.Artillery$61K 1 " & strPad(24000) & " " & strPad(24000) & " " & strPad(dblConvertAtan2Angle(Math.Atan2(dy, dx))) & " 0.0 0"
        Dim z As String = Split(Trim(line), " ")(5)
        Assert.Equal(strPad(heading), z)
        Assert.Equal(bearing, dblConvertFBAngle(z), 6)
        Assert.Equal(heading, dblConvertBearing(bearing), 6)
        Assert.Equal(dblConvertAtan2Angle(Math.Atan2(-dy, -dx)), dblReverseFBAngle(z), 6)
        ' subPlaceArtilleryFurniture (basMissionBuilder.16.vb:331) turns the unit's local x axis by
        ' 90 - bearing: it must point where the unit faces.
        Dim theta As Double = Math.PI * (90 - dblConvertFBAngle(z)) / 180
        Assert.Equal(dx / 1000, Math.Cos(theta), 6)
        Assert.Equal(dy / 1000, Math.Sin(theta), 6)
    End Sub

    <Theory>
    <InlineData("r", 1, "Allied")>
    <InlineData("G", 2, "Axis")>
    <InlineData("n", 0, "Neutral")>
    Public Sub SidesMapBetweenLetterArmyAndAlignment(letter As String, army As Integer, alignment As String)
        Assert.Equal(army, intNationality(letter))
        Assert.Equal(LCase(letter), strNationality(army))
        Assert.Equal(LCase(letter), strNationality(CStr(army)))
        Assert.Equal(alignment, strAlignment(letter))
    End Sub

    <Fact>
    Public Sub DistanceIsStraightLineInMapMetres()
        Assert.Equal(5000.0, dblGetDistance(24000, 24000, 27000, 28000), 6)
        Assert.Equal(5000.0, dblGetDistance("27000.00", "28000.00", "24000.00", "24000.00"), 6)
    End Sub
End Class
