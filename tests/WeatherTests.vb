''' <summary>Issue "Weather, supply and the clock": weather rows over midnight, a submarine's state.</summary>
<Collection("program")>
Public Class WeatherTests
    ''' <summary>
    ''' The analysis of each mission (modMissionAnalyzer.5.vb:66) from a 22:00 start over midnight;
    ''' after each, the next build reads the last start's row (subGetLastMissionMeteorology) and the
    ''' new mission's row (subGenerateMainSection), both under Sector(map). The first weather ends
    ''' at 16 Jun 23:00, so the last build's 17 Jun 00:00 row is one the extension wrote.
    ''' </summary>
    <Fact>
    Public Sub WeatherOverMidnightIsFoundByTheBuildersLookup()
        ResetDatabase("tests/data/campaign.sql")
        StartProgram()
        Dim informationals As Integer = CS_Informationals
        Try
            Ui(Sub()
                   CS_Mission_Length = 1
                   CS_Informationals = 1 ' the builder's "no weather found" is an Exclamation
                   Dim mainSection As Reflection.MethodInfo = GetType(basMissionBuilder).GetMethod("subGenerateMainSection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
                   For Each start As Date In {#6/15/1942 10:00:00 PM#, #6/15/1942 11:00:00 PM#, #6/16/1942#, #6/16/1942 11:00:00 PM#}
                       User(0).IsCampaignInitialized = (start <> #6/15/1942 10:00:00 PM#)
                       modWeather.subWeather(0, "", "TestMap", start.Hour, start)
                       basMissionBuilder.strThisMissionMap = "TestMap"
                       basMissionBuilder.dtLastMissionStart = start
                       basMissionBuilder.subGetLastMissionMeteorology(0)
                       basMissionBuilder.strThisMissionSequenceNumber = DT2SN(start.AddHours(CS_Mission_Length))
                       mainSection.Invoke(Nothing, New Object() {0})
                   Next
               End Sub)
            Assert.Empty(Messages)
            Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) - COUNT(DISTINCT Sequence_Number) FROM Sector_Weather WHERE Campaign_Sector = 'TestMap'")))
            ' one row an hour from the first start to the last row, none missing
            Dim last As Date = SN2DT(CStr(Scalar("SELECT MAX(Sequence_Number) FROM Sector_Weather")))
            Assert.Equal("194206152200", Scalar("SELECT MIN(Sequence_Number) FROM Sector_Weather"))
            Assert.Equal(CInt((last - #6/15/1942 10:00:00 PM#).TotalHours) + 1, CInt(Scalar("SELECT COUNT(*) FROM Sector_Weather")))
        Finally
            CS_Informationals = informationals
            QuitProgram()
        End Try
    End Sub

    ''' <summary>
    ''' subResupplyUnit (modSupply.vb:440-451): a submerged submarine out of fuel is written back as
    ''' its surfaced type; one with fuel stays submerged; surfacing a surfaced one (the analyzer's
    ''' damaged submarine, modMissionAnalyzer.2.vb:527) changes nothing.
    ''' </summary>
    <Fact>
    Public Sub SubmergedSubmarineOutOfFuelSurfaces()
        ResetDatabase("tests/data/campaign.sql")
        Mysql("INSERT INTO ObjMissionData (Mission_Name, Obj_Group_Name, Obj_Type, Quantity) VALUES ('M1', 'gSSU005', 'U7_Sub', 1), ('M1', 'gSSU006', 'U7_Sub', 1);")
        StartProgram()
        Dim trackFuel As Integer = CS_Track_Fuel_Consumption
        Try
            Ui(Sub()
                   CS_Track_Fuel_Consumption = 1
                   basMissionBuilder.strLastMissionName = "M1"
                   modSupply.subResupplyUnit(0, "gSSU005", "U7_Sub", "gSSU005", "SSU", 100, 1, "g", "70000", "20000", 0, 1000, 0)
                   modSupply.subResupplyUnit(0, "gSSU006", "U7_Sub", "gSSU006", "SSU", 100, 1, "g", "70000", "20000", 500, 1000, 0)
                   Assert.Equal("U7_Srf", modSupply.strSurfacedSub("U7_Srf"))
               End Sub)
            Assert.Empty(Messages)
            Assert.Equal("U7_Srf", Scalar("SELECT Obj_Type FROM ObjMissionData WHERE Obj_Group_Name = 'gSSU005'"))
            Assert.Equal("U7_Sub", Scalar("SELECT Obj_Type FROM ObjMissionData WHERE Obj_Group_Name = 'gSSU006'"))
        Finally
            CS_Track_Fuel_Consumption = trackFuel
            QuitProgram()
        End Try
    End Sub
End Class
