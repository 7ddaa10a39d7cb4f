''' <summary>Campaign settings: load, save and factory defaults.</summary>
<Collection("program")>
Public Class CampaignSettingsTests

    ''' <summary>
    ''' Runs with a second profile so that switching profiles in the tree can trigger the save; the
    ''' assertions then read the database directly, and again after a full restart, to show that the
    ''' values persist.
    ''' </summary>
    <Fact>
    Public Sub SettingChangedOnScreenIsSavedBySwitchingProfilesAndSurvivesARestart()
        ResetDatabase("tests/data/campaign.sql")
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   ' Adding a database gives the tree the second node that the switch at the end
                   ' of this block needs.
                   main.MenuAddDbItem.PerformClick()          ' Tools > Add database: a second profile
                   main.chkTOUnderFire.Checked = False
                   main.scrollArtilleryRange.Value = 60
                   main.chkFogOfWar.Checked = True
                   ' The list holds verbose names, but the stored value checked below is the short
                   ' HOST_AIRCRAFT_Radar_Late code, so the save maps one to the other.
                   main.domainHostAircraft.SelectedIndex = main.domainHostAircraft.Items.IndexOf(frmMain.HOST_AIRCRAFT_VERBOSE_Radar_Late)
                   ' The apostrophe makes the saved SQL carry a quote character, and the text must
                   ' come back exactly as typed.
                   main.txtAutoArchiveFolder.Text = "C:\Pilots' Archive"
                   main.txtWebService.Text = "http://127.0.0.1:8080/report"
                   ' Selecting the other profile and then coming back is the only step here that
                   ' writes the settings before the database is read.
                   main.TreeView.SelectedNode = main.TreeView.Nodes(1)
                   main.TreeView.SelectedNode = main.TreeView.Nodes(0)
               End Sub)
            Assert.Equal(0, CInt(Scalar("SELECT Takeoff_Under_Fire FROM Commander_System")))
            Assert.Equal(60, CInt(Scalar("SELECT Artillery_Range FROM Commander_System")))
            Assert.Equal(frmMain.HOST_AIRCRAFT_Radar_Late, Scalar("SELECT Host_Aircraft FROM Commander_System"))
            Assert.Equal("C:\Pilots' Archive", Scalar("SELECT Auto_Archive_Folder FROM Commander_System"))
            Assert.Empty(Messages)
            ' QuitProgram drops the default form instance and resets RunBy, so StartProgram runs a
            ' fresh Load that reads everything back from storage.
            QuitProgram()
            main = StartProgram()
            Ui(Sub()
                   Assert.False(main.chkTOUnderFire.Checked)
                   Assert.Equal(60, main.scrollArtilleryRange.Value)
                   Assert.Equal(frmMain.HOST_AIRCRAFT_VERBOSE_Radar_Late, main.domainHostAircraft.SelectedItem)
                   Assert.True(User(0).chkFogOfWar)
                   ' what subPurge and isExecuteWebService read
                   Assert.Equal("C:\Pilots' Archive", CS_Auto_Archive_Folder)
                   Assert.Equal("http://127.0.0.1:8080/report", CS_Web_Service_URL)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub

    <Fact>
    Public Sub RestoreFactoryDefaultGivesEveryControlAValueInRange()
        ResetDatabase("tests/data/campaign.sql")
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   main.chkTOUnderFire.Checked = False
                   main.scrollAircraftBreakdownAllied.Value = 12
                   main.TabCO.SelectedTab = main.CampaignMode
                   main.cmdRestoreDefaults.PerformClick()
                   Assert.True(main.chkTOUnderFire.Checked)
                   Assert.Equal(10, main.scrollAircraftBreakdownAllied.Value)
                   Assert.Equal(frmMain.HOST_AIRCRAFT_VERBOSE_109Z, main.domainHostAircraft.SelectedItem)   ' the list's first entry
                   ' Declared first and assigned next, so the lambda can call itself through the
                   ' variable for nested controls.
                   Dim walk As Action(Of Control) = Nothing
                   walk = Sub(c As Control)
                              ' a scroll bar's reachable values end at Maximum - LargeChange + 1
                              Dim bar = TryCast(c, ScrollBar)
                              ' For example, Minimum 0, Maximum 109 and LargeChange 10 give a
                              ' highest reachable value of 109 - 10 + 1 = 100.
                              If bar IsNot Nothing Then Assert.InRange(bar.Value, bar.Minimum, bar.Maximum - bar.LargeChange + 1)
                              For Each child As Control In c.Controls : walk(child) : Next
                          End Sub
                   ' Starting at the form reaches scroll bars on tab pages that are not showing.
                   walk(main)
               End Sub)
            Assert.Empty(Messages)
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
