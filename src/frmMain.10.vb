' Event handlers of the main form copy the user's choices from controls into campaign settings.
' Most choices go into module-level CS_ variables as 0/1 flags or small integers. Some go into the
' User entry of the database selected in TreeView, and the selected node's Index is used as the
' index into User. Nearly every handler exits at once while lockAllEvenement is True, so code that
' fills controls can set it to keep those writes out of the settings. Leaving a tab re-checks and
' refreshes the selected profile, and entering a tab runs that tab's availability check and
' refresh.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Imports JRO
Imports Microsoft.VisualBasic.FileIO
Imports ADODB
Imports System

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the tab actually changes and never sets e.Cancel, so leaving a tab is never
    ''' blocked. Every call reads TreeView.SelectedNode.Index, so a tree node must be selected
    ''' whenever the tab control changes tab.
    ''' </summary>
    Private Sub TabCO_Deselecting(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabCO.Deselecting

        ' The error search runs first with True and the current message text, so the enable,
        ' connection, icon, label and campaign-setting updates that follow all run after it.
        SearchIfThereAreErrorsAndPostMessage(TreeView.SelectedNode.Index, True, TextBoxMes.Text)

        setEnabledOrDisabledTabs(TreeView.SelectedNode.Index)
        refreshConnectionText(TreeView.SelectedNode.Index)

        getIconTreeView(TreeView.SelectedNode.Index)

        treeViewModifLibItem(TreeView.SelectedNode.Index)

        subUpdateCampaignSettings(TreeView.SelectedNode.Index)

    End Sub

    ''' <summary>
    ''' Selected fires after the switch is done, so SelectedTab is already the new tab and its Name
    ''' picks the refresh to run.
    ''' </summary>
    Private Sub TabCO_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabCO.Selected
        refreshCurrentTab(TreeView.SelectedNode.Index, TabCO.SelectedTab.Name)
    End Sub

    ''' <summary>
    ''' Dispatches on the tab's Name compared with the LIB_TAB_ constants, and a name that matches
    ''' none does nothing. The flight mode, environments, ground movement and playability tabs all
    ''' share the same isPossibleInGameParam check.
    ''' </summary>
    Private Sub refreshCurrentTab(ByVal item As Integer, ByVal selectedTab As String)

        Select Case selectedTab
            Case LIB_TAB_GENERATE
                isPossibleGenerate(item)
                refreshInfoInTabGenerate(item)
                RefreshCmdButtons(item)
                refreshMenuItems(item)
                ' And is not short-circuiting, so User(item) is read even when the generate tab is
                ' disabled. Focus goes to txtHost only on an enabled tab of a campaign that has
                ' not been initialized yet.
                If TabCO.Controls(LIB_TAB_GENERATE).Enabled And User(item).IsCampaignInitialized = False Then
                    txtHost.Focus()
                End If
            Case LIB_TAB_DATABASE
                isPossibleDatabase(item)
                refreshInfoInTabDatabase(item)
            Case LIB_TAB_FILESANDMISC
                isPossibleFileAndMisc(item)
                refreshInfoInTabFileAndMisc(item)
            Case LIB_TAB_CAMPAIGNMODE
                isPossibleCampaignParam(item)
            Case LIB_TAB_FLIGHTMODE
                isPossibleInGameParam(item)
            Case LIB_TAB_TERRITORIALCONTROL
                isPossibleTerritorialParam(item)
            Case LIB_TAB_ENVIRONMENTS
                isPossibleInGameParam(item)
            Case LIB_TAB_GROUNDMOVEMENT
                isPossibleInGameParam(item)
            Case LIB_TAB_PLAYABILITY
                isPossibleInGameParam(item)
            Case LIB_TAB_REMOTE
                isPossibleRemoteFunction(item)
            Case LIB_TAB_STAT
                isPossibleStat(item)
            Case LIB_TAB_CLOCK
                ' When the clock cannot be advanced, the first tab is selected instead. SelectTab
                ' raises Deselecting and Selected again, so the refresh for tab 0 runs in turn.
                If isPossibleAdvanceClock(item) = False Then
                    TabCO.SelectTab(0)
                End If

        End Select

    End Sub

#Region "ScrollBar management"

    ''' <summary>
    ''' Maps the three track positions to CS_Auto_Bridge_Repair. 0 means no repair and hides the
    ''' repair-time text and scroll, 1 means automatic repair, and 2 means engineers only. Moving
    ''' the track to 2, for example, shows the time controls, sets the label to the engineers-only
    ''' text and stores 2.
    ''' </summary>
    Private Sub trackBridgeRepair_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBridgeRepair.ValueChanged
        If lockAllEvenement = True Then Exit Sub

        If trackBridgeRepair.Value = 0 Then
            txtBridgeRepairTime.Visible = False
            scrollBridgeRepairTime.Visible = False
            lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_NoRepairTxt
            CtrlRefresh(lblBridgeRepairMode)
            CS_Auto_Bridge_Repair = 0
        ElseIf trackBridgeRepair.Value = 1 Then
            txtBridgeRepairTime.Visible = True
            scrollBridgeRepairTime.Visible = True
            lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_AutomaticRepairTxt
            CtrlRefresh(lblBridgeRepairMode)
            CS_Auto_Bridge_Repair = 1
        ElseIf trackBridgeRepair.Value = 2 Then
            txtBridgeRepairTime.Visible = True
            scrollBridgeRepairTime.Visible = True
            lblBridgeRepairMode.Text = BRIDGE_REPAIR_VALUE_OnlyEngineersRepairTxt
            CtrlRefresh(lblBridgeRepairMode)
            CS_Auto_Bridge_Repair = 2
        End If

        ' Runs after the branch with the stored value. If the track ever held a value outside 0 to
        ' 2, no branch would match and the previous CS_Auto_Bridge_Repair would be passed.
        setBridgeRepairModeText(CS_Auto_Bridge_Repair)
    End Sub

#End Region

#Region "CheckBox management"

    ''' <summary>
    ''' Unchecking always hides the four initial-intelligence controls. Checking shows them only
    ''' while the selected campaign is not initialized, and after initialization they keep whatever
    ''' visibility they had. CS_Dynamic_Reconnaissance follows the box in both cases.
    ''' </summary>
    Private Sub chkDynamicRecon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDynamicRecon.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkDynamicRecon.Checked = False Then
            txtInitialIntelligenceAllied.Visible = False
            scrollInitialIntelligenceAllied.Visible = False
            txtInitialIntelligenceAxis.Visible = False
            scrollInitialIntelligenceAxis.Visible = False
        Else
            If (chkDynamicRecon.Checked) And (User(TreeView.SelectedNode.Index).IsCampaignInitialized = False) Then
                txtInitialIntelligenceAllied.Visible = True
                scrollInitialIntelligenceAllied.Visible = True
                txtInitialIntelligenceAxis.Visible = True
                scrollInitialIntelligenceAxis.Visible = True
            End If

        End If

        If chkDynamicRecon.Checked = True Then
            CS_Dynamic_Reconnaissance = 1
        Else
            CS_Dynamic_Reconnaissance = 0
        End If

    End Sub

    ''' <summary>
    ''' Compression, MySQL transactions, extended inserts, RU properties and log overwrite are
    ''' stored per database in the selected User entry, not in CS_ variables. Switching profiles
    ''' therefore keeps a separate value for each one.
    ''' </summary>
    Private Sub chkUseCompression_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseCompression.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkUseCompression = chkUseCompression.Checked
    End Sub

    Private Sub chkUseMySQLTransactions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseMySQLTransactions.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkUseMySQLTransactions = chkUseMySQLTransactions.Checked
    End Sub

    Private Sub chkUseExtendedInserts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseExtendedInserts.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkUseExtendedInserts = chkUseExtendedInserts.Checked
    End Sub


    ''' <summary>
    ''' Unlike the per-database options, the splash screen choice goes into a single
    ''' ViewSplashScreen value shared by all profiles.
    ''' </summary>
    Private Sub chkSplashScreen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSplashScreen.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        ViewSplashScreen = chkSplashScreen.Checked
    End Sub

    Private Sub chkRUProperties_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRUProperties.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkRUProperties = chkRUProperties.Checked
    End Sub

    Private Sub chkOverWriteLog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverWriteLog.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkOverWriteLog = chkOverWriteLog.Checked
    End Sub

    ''' <summary>
    ''' Each checkbox handler of this form stores 1 when checked and 0 when unchecked. The value
    ''' goes into the CS_ variable of the same topic and is read later wherever campaign settings
    ''' are used.
    ''' </summary>
    Private Sub chkLoadAtFullStrength_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadAtFullStrength.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkLoadAtFullStrength.Checked = True Then
            CS_Load_At_Full_Strength = 1
        Else
            CS_Load_At_Full_Strength = 0
        End If
    End Sub

    ''' <summary>
    ''' Fog of war is written twice: once into the selected profile's User entry and once into
    ''' CS_Fog_Of_War, so both hold the same choice.
    ''' </summary>
    Private Sub chkFogOfWar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFogOfWar.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkFogOfWar = chkFogOfWar.Checked

        If (chkFogOfWar.Checked) Then
            CS_Fog_Of_War = 1
        Else
            CS_Fog_Of_War = 0
        End If

    End Sub

    Private Sub chkAircraftCapture_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAircraftCapture.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkAircraftCapture.Checked = True Then
            CS_Aircraft_Capture = 1
        Else
            CS_Aircraft_Capture = 0
        End If
    End Sub

    Private Sub chkPlaneRefit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPlaneRefit.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkPlaneRefit.Checked = True Then
            CS_Plane_Refit_Delays = 1
        Else
            CS_Plane_Refit_Delays = 0
        End If
    End Sub

    ''' <summary>
    ''' Like fog of war, automatic industrial repair is stored in the profile and in
    ''' CS_Auto_Industrial_Repair. The repair-time text and scroll are shown only while repair is
    ''' on.
    ''' </summary>
    Private Sub chkAutoIndustrialRepair_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoIndustrialRepair.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        User(TreeView.SelectedNode.Index).chkAutoIndustrialRepair = chkAutoIndustrialRepair.Checked

        If chkAutoIndustrialRepair.Checked = False Then
            txtIndustrialRepairTime.Visible = False
            scrollIndustrialRepairTime.Visible = False
            CS_Auto_Industrial_Repair = 0
        ElseIf chkAutoIndustrialRepair.Checked = True Then
            txtIndustrialRepairTime.Visible = True
            scrollIndustrialRepairTime.Visible = True
            CS_Auto_Industrial_Repair = 1
        End If
    End Sub

    Private Sub chkTemporaryAirbases_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTemporaryAirbases.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkTemporaryAirbases.Checked = True Then
            CS_Temporary_Airbases = 1
        Else
            CS_Temporary_Airbases = 0
        End If
    End Sub

    Private Sub chkTruncateSeaMissions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTruncateSeaMissions.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkTruncateSeaMissions.Checked = True Then
            CS_Truncate_Sea_Missions = 1
        Else
            CS_Truncate_Sea_Missions = 0
        End If
    End Sub

    Private Sub chkTruncateGroundMissions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTruncateGroundMissions.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkTruncateGroundMissions.Checked = True Then
            CS_Truncate_Ground_Missions = 1
        Else
            CS_Truncate_Ground_Missions = 0
        End If
    End Sub

    Private Sub chkTOUnderFire_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTOUnderFire.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkTOUnderFire.Checked = True Then
            CS_Takeoff_Under_Fire = 1
        Else
            CS_Takeoff_Under_Fire = 0
        End If
    End Sub

    Private Sub chkDisembarkationDelay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisembarkationDelay.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkDisembarkationDelay.Checked = True Then
            CS_Disembarkation_Delay = 1
        Else
            CS_Disembarkation_Delay = 0
        End If
    End Sub

    ''' <summary>
    ''' Turning fuel tracking on shows the three fuel groups. The supply production controls appear
    ''' only when CS_Factory_Production is 1. Turning it off hides the supply scrolls and texts
    ''' whatever CS_Factory_Production is, while chkFactoryProductionGroups keeps its current
    ''' visibility.
    ''' </summary>
    Private Sub chkFuelConsumption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFuelConsumption.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkFuelConsumption.Checked = True Then
            CS_Track_Fuel_Consumption = 1
            groupFuelMultiplier.Visible = True
            groupFuelInitials.Visible = True
            groupIdleUsage.Visible = True
            If CS_Factory_Production = 1 Then
                chkFactoryProductionGroups.Visible = True
                scrollAlliedSupplyProduction.Visible = True
                txtAlliedSupplyProductionRate.Visible = True
                scrollAxisSupplyProduction.Visible = True
                txtAxisSupplyProductionRate.Visible = True
            End If
        Else
            CS_Track_Fuel_Consumption = 0
            groupFuelMultiplier.Visible = False
            groupFuelInitials.Visible = False
            groupIdleUsage.Visible = False
            scrollAlliedSupplyProduction.Visible = False
            txtAlliedSupplyProductionRate.Visible = False
            scrollAxisSupplyProduction.Visible = False
            txtAxisSupplyProductionRate.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' From here the handlers are wired to Click, not CheckedChanged. Click is raised when the user
    ''' toggles the box, not when Checked is set in code, and with the default AutoCheck, Checked
    ''' already holds the new state when it fires.
    ''' </summary>
    Private Sub chkHostSeat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHostSeat.Click
        If lockAllEvenement = True Then Exit Sub

        If chkHostSeat.Checked = True Then
            ' A host seat needs an aircraft and an alignment, so their domain controls and labels
            ' are shown only while the seat is enabled.
            CS_Create_Host_Seat = 1
            domainHostAircraft.Visible = True
            lblHostAircraft.Visible = True
            domainHostAlignment.Visible = True
            lblHostAlignment.Visible = True
        Else
            CS_Create_Host_Seat = 0
            domainHostAircraft.Visible = False
            lblHostAircraft.Visible = False
            domainHostAlignment.Visible = False
            lblHostAlignment.Visible = False
        End If
    End Sub

    Private Sub chkAlliedRadioSilence_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlliedRadioSilence.Click
        If lockAllEvenement = True Then Exit Sub

        If chkAlliedRadioSilence.Checked = True Then
            CS_Allied_Radio_Silence = 1
        Else
            CS_Allied_Radio_Silence = 0
        End If
    End Sub

    Private Sub chkAxisRadioSilence_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAxisRadioSilence.Click
        If lockAllEvenement = True Then Exit Sub

        If chkAxisRadioSilence.Checked = True Then
            CS_Axis_Radio_Silence = 1
        Else
            CS_Axis_Radio_Silence = 0
        End If
    End Sub

    Private Sub chkEscortAirStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEscortAirStart.Click
        If lockAllEvenement = True Then Exit Sub

        If chkEscortAirStart.Checked = True Then
            CS_Air_Starts_For_Escorts = 1
        Else
            CS_Air_Starts_For_Escorts = 0
        End If
    End Sub

    Private Sub chkTempAirbaseAirStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTempAirbaseAirStart.Click
        If lockAllEvenement = True Then Exit Sub

        If chkTempAirbaseAirStart.Checked = True Then
            CS_Temporary_Airbases_AirStart = 1
        Else
            CS_Temporary_Airbases_AirStart = 0
        End If
    End Sub

    Private Sub chkGliderAirStarts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGliderAirStarts.Click
        If lockAllEvenement = True Then Exit Sub

        If chkGliderAirStarts.Checked = True Then
            CS_Glider_AirStart = 1
        Else
            CS_Glider_AirStart = 0
        End If
    End Sub

    Private Sub chkEnforceLandings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnforceLandings.Click
        If lockAllEvenement = True Then Exit Sub

        If chkEnforceLandings.Checked = True Then
            CS_Enforce_Landings = 1
        Else
            CS_Enforce_Landings = 0
        End If
    End Sub

    Private Sub chkNoOffmapAllied_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoOffmapAllied.Click
        If lockAllEvenement = True Then Exit Sub

        If chkNoOffmapAllied.Checked = True Then
            CS_No_OffMap_Destinations_Allied = 1
        Else
            CS_No_OffMap_Destinations_Allied = 0
        End If
    End Sub

    Private Sub chkNoOffmapAxis_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoOffmapAxis.Click
        If lockAllEvenement = True Then Exit Sub

        If chkNoOffmapAxis.Checked = True Then
            CS_No_OffMap_Destinations_Axis = 1
        Else
            CS_No_OffMap_Destinations_Axis = 0
        End If
    End Sub

    Private Sub chkFixedLoadouts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFixedLoadouts.Click
        If lockAllEvenement = True Then Exit Sub

        If chkFixedLoadouts.Checked = True Then
            CS_Fixed_Loadouts = 1
        Else
            CS_Fixed_Loadouts = 0
        End If
    End Sub


    Private Sub chkBurningWreckageAir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBurningWreckageAir.Click
        If lockAllEvenement = True Then Exit Sub

        If chkBurningWreckageAir.Checked = True Then
            CS_Burning_Wreckage_Air = 1
        Else
            CS_Burning_Wreckage_Air = 0
        End If
    End Sub

    Private Sub chkBurningWreckageGround_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBurningWreckageGround.Click
        If lockAllEvenement = True Then Exit Sub

        If chkBurningWreckageGround.Checked = True Then
            CS_Burning_Wreckage_Ground = 1
        Else
            CS_Burning_Wreckage_Ground = 0
        End If
    End Sub

    Private Sub chkBurningWreckageSea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBurningWreckageSea.Click
        If lockAllEvenement = True Then Exit Sub

        If chkBurningWreckageSea.Checked = True Then
            CS_Burning_Wreckage_Sea = 1
        Else
            CS_Burning_Wreckage_Sea = 0
        End If
    End Sub


    Private Sub chkBurningWreckageInfrastructure_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBurningWreckageInfrastructure.Click
        If lockAllEvenement = True Then Exit Sub

        If chkBurningWreckageInfrastructure.Checked = True Then
            CS_Burning_Wreckage_Infrastructure = 1
        Else
            CS_Burning_Wreckage_Infrastructure = 0
        End If
    End Sub

    ''' <summary>
    ''' Pilot loss labels and scrolls for both sides are shown only while costs are in use.
    ''' CS_Use_Costs mirrors the box.
    ''' </summary>
    Private Sub chkUseCosts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseCosts.CheckedChanged
        If lockAllEvenement = True Then Exit Sub

        If chkUseCosts.Checked = True Then
            CS_Use_Costs = 1
            lblPilotLossAllied.Visible = True
            scrollPilotLossAllied.Visible = True
            lblPilotLossAxis.Visible = True
            scrollPilotLossAxis.Visible = True
        Else
            CS_Use_Costs = 0
            lblPilotLossAllied.Visible = False
            scrollPilotLossAllied.Visible = False
            lblPilotLossAxis.Visible = False
            scrollPilotLossAxis.Visible = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Updates the button caption and the status line that previews the clock change. The start
    ''' time is the mission date plus MisTime plus CS_Mission_Length hours. For example, MisTime
    ''' "14:00" with a mission length of 2 and a track value of 3 reads "from 16:00 ... to 19:00" on
    ''' the mission date, rolling into the next day when the hours pass midnight.
    ''' </summary>
    Private Sub trkAdvanceClock_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkAdvanceClock.ValueChanged
        Dim dateTimeOfSelectedMission As Date
        Dim dateTimeWithhoutAdvance As Date
        Dim lengthWord As String

        Try
            ' Only values above 1 get the plural suffix, so 1 reads "hour" and 2 reads "hours". A
            ' value of 0 also reads "hour", but the button is disabled then.
            If trkAdvanceClock.Value > 1 Then lengthWord = "s" Else lengthWord = ""
            cmdDoAdvanceClock.Text = "Advance Clock by " & trkAdvanceClock.Value & " hour" & lengthWord

            If trkAdvanceClock.Value = 0 Then
                cmdDoAdvanceClock.Enabled = False
                txtStatus.Text = ""
            Else
                cmdDoAdvanceClock.Enabled = True

                ' For a String, <> Nothing is also False for an empty string, so a blank MisTime
                ' clears the status line instead of reaching the conversions.
                If User(TreeView.SelectedNode.Index).MisTime <> Nothing Then
                    ' MisTime has its ":" replaced by "." and is read as a number of hours.
                    ' MisDate goes through CDate, so text that cannot be converted throws into the
                    ' Catch below.
                    dateTimeWithhoutAdvance = DateAdd(DateInterval.Hour, CDbl(Replace(User(TreeView.SelectedNode.Index).MisTime, ":", ".")) + CS_Mission_Length, CDate(User(TreeView.SelectedNode.Index).MisDate))
                    dateTimeOfSelectedMission = DateAdd(DateInterval.Hour, trkAdvanceClock.Value, dateTimeWithhoutAdvance)
                    txtStatus.Text = "Advance clock from " & Format(dateTimeWithhoutAdvance, "HH:mm on d MMM yyyy") & " to " _
                                        & Format(dateTimeOfSelectedMission, "HH:mm on d MMM yyyy")
                Else
                    txtStatus.Text = ""
                End If
            End If

            CtrlRefresh(txtStatus)

        Catch ex As Exception
            ' Any failure in the preview is reported in a critical message box instead of being
            ' raised, and the caption set above stays in place.
            MessageBox("frmAdvanceClock.trkAdvanceClock_Change: " & Err.Number & " " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Both flush buttons act only on the database of the currently selected tree node.
    ''' </summary>
    Private Sub cmdFlushDatabaseOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFlushDatabaseOK.Click
        FlushDatabase(TreeView.SelectedNode.Index)
    End Sub

    Private Sub cmdFlushIP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFlushIP.Click
        FlushIP(TreeView.SelectedNode.Index)
    End Sub

    ''' <summary>
    ''' Adds the sector and the cycle status to the label passed ByRef. This happens only for an
    ''' initialized campaign whose status is not empty once every "undefined" is removed. For
    ''' example, sector "S" with status "Running" appends TREEVIEW_SEPARATOR &amp; "S - (Running)",
    ''' while status "undefined" appends nothing.
    ''' </summary>
    Private Sub treeViewBuildLibItem(ByVal item As Integer, ByRef strLibItem As String, _
                                     ByVal libSector As String, ByVal libCycleStatus As String)

        If User(item).IsCampaignInitialized = True Then
            If Len(Replace(libCycleStatus, "undefined", "")) <> 0 Then
                strLibItem = strLibItem & TREEVIEW_SEPARATOR & libSector & " - (" & libCycleStatus & ")"
            End If
        End If

    End Sub

    Private Sub chkAdvanceClockRefit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAdvanceClockRefit.CheckedChanged
    End Sub

    Private Sub chkMaintainRecon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMaintainRecon.CheckedChanged
    End Sub

    ''' <summary>
    ''' Lets the user choose, through the Shell folder browser owned by this window, where the
    ''' command line log file for the selected database goes. Cancelling returns Nothing and leaves
    ''' both the text box and the profile unchanged.
    ''' </summary>
    Private Sub CmdForCmdLineLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdForCmdLineLogFile.Click

        Dim dialogGetFolder As New OpenFileDialog
        Dim appShell As Shell32.Shell
        Dim fileItem As Shell32.Folder

        Try

            appShell = New Shell32.Shell

            fileItem = appShell.BrowseForFolder(Me.Handle.ToInt32, "Select a Folder to store command line log file for current database", 1)

            If Not fileItem Is Nothing Then
                ' The chosen path is written to the text box and to the selected profile's
                ' txtFolderLogFileCommandLine, so the two stay in step.
                TxtCmdLineFolder.Text = fileItem.Items.Item.Path
                User(TreeView.SelectedNode.Index).txtFolderLogFileCommandLine = TxtCmdLineFolder.Text
            End If

        Catch ex As Exception
            ' Errors from the Shell component or from reading the path are shown as a warning, and
            ' the previous folder is kept.
            MessageBox("frmMain.CmdForCmdLineLogFile_Click: " & Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation)
        End Try

    End Sub


    Private Sub AddDbItem()
        Dim item As Integer

        CursorHourGlass()

        ' The new database entry is added to the configuration file before its section is loaded
        ' and its tree node is built.
        ListAddDbItemInConfigFile()

        ' The new entry goes one past the current upper bound of User. OpenAndLoadOneDbSection has
        ' to make User reach this index before AddAndBuildDatabaseItem reads User(item). With no
        ' profile loaded, the new one takes the default entry 0 and the selected empty node.
        item = VB.UBound(User) + 1
        If User(0).ProfileCode = "" Then
            item = 0
            ' The tree is emptied so the first real profile's node gets index 0, because tree node
            ' indexes are used directly as User indexes. With profiles already at User(0) to
            ' User(2), for example, item becomes 3 and the tree is kept.
            TreeView.Nodes.Clear()
        End If
        OpenAndLoadOneDbSection(item)
        AddAndBuildDatabaseItem(item)
        ' Only the very first profile is selected automatically. Later additions leave the current
        ' selection alone.
        If item = 0 Then TreeView.SelectedNode = TreeView.Nodes(0)

        CursorDefault()

    End Sub

    ''' <summary>
    ''' Requires the tree to hold exactly item nodes beforehand, so that the node added here lands
    ''' at Nodes(item). The index is also used as the node key, and the profile code becomes its
    ''' text.
    ''' </summary>
    Private Sub AddAndBuildDatabaseItem(ByVal item As Integer)
        ' Called with False, where tab deselection passes True.
        SearchIfThereAreErrorsAndPostMessage(item, False, TextBoxMes.Text)
        TreeView.Nodes.Add(CStr(item), User(item).ProfileCode)
        ' The node's Text property is passed ByRef. VB copies the property in and writes the
        ' changed label back after the call, which is how the sector and status reach the tree.
        treeViewBuildLibItem(item, TreeView.Nodes(item).Text, User(item).strLoadedSector, _
                            Replace(User(item).StrCycleStatus, "undefined", ""))
        getIconTreeView(item)
    End Sub

    ''' <summary>
    ''' The menu item and the add button share AddDbItem, so both add a database the same way.
    ''' </summary>
    Private Sub MenuAddDbItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAddDbItem.Click
        AddDbItem()
    End Sub

    Private Sub cmdAddDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddDB.Click
        AddDbItem()
    End Sub

    Private Sub cmdRemoveDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemoveDB.Click
        MessageBox("This function is not yet operational - the selected database is unchanged.", vbInformation)
    End Sub

    Private Sub MenuOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOptions.Click

        ' The close box sets no tag, so the one of the last OK or Apply must not count.
        frmOptions.Tag = "CMD_FALSE"
        frmOptions.ShowDialog()

        ' Any tag other than CMD_FALSE means the options were accepted, so they are saved. Only
        ' CMD_APPLY also pushes them into the open tabs.
        If frmOptions.Tag = "CMD_FALSE" Then Exit Sub

        'retrieve variables
        SaveOptionSectionWithOpenFile()

        If frmOptions.Tag = "CMD_APPLY" Then
            ' Setting Checked below raises CheckedChanged. Unless lockAllEvenement is True, the
            ' handlers for compression, transactions, extended inserts, log overwrite and RU
            ' properties then write these values into the selected database's User entry. The tabs
            ' are first filled from that entry, so a control still showing another value raises it.
            Call refreshInfoInTabDatabase(TreeView.SelectedNode.Index)
            Call refreshInfoInTabFileAndMisc(TreeView.SelectedNode.Index)
            ' The MySQL server, login, password and port from the options replace what the
            ' database tab shows for the selected profile.
            txtMySQLServer.Text = OptionMySQLServer
            txtMySQLLogin.Text = OptionMySQLLogin
            txtMySQLPassword.Text = OptionMySQLPassword
            txtMySQLPort.Text = OptionMySQLPort
            chkUseCompression.Checked = OptionChkCompression
            chkUseMySQLTransactions.Checked = OptionChkMySQLTransactions
            chkUseExtendedInserts.Checked = OptionChkExtendedInserts
            txtLogFileLocation.Text = OptionLogFileGameLocation
            chkOverWriteLog.Checked = OptionChkOverWriteLogFileGame
            chkRUProperties.Checked = OptionChkRUProperties
            txtMissionFolder.Text = OptionMisGameFolder
            TxtCmdLineFolder.Text = OptionFolderLogFileCmdLine
            ' Assigning the same value back raises CheckedChanged, whose handler stores
            ' ViewSplashScreen again unless lockAllEvenement is True.
            chkSplashScreen.Checked = ViewSplashScreen
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next have no lockAllEvenement check. Because they are wired to Click,
    ''' setting Checked in code does not run them.
    ''' </summary>
    Private Sub chkSkins_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkins.Click
        If chkSkins.Checked = True Then
            CS_Use_Skins = 1
        Else
            CS_Use_Skins = 0
        End If
    End Sub

    Private Sub chkPilotInterrogations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPilotInterrogations.Click
        If chkPilotInterrogations.Checked = True Then
            CS_Captured_Pilot_Interrogations = 1
        Else
            CS_Captured_Pilot_Interrogations = 0
        End If
    End Sub

    ''' <summary>
    ''' Copies the combo's index into CS_CGM_Armour_Allied. Indexes 0 to 3 are stored as they are,
    ''' and anything else, including -1 when nothing is selected, becomes 0. SelectedIndexChanged
    ''' also fires when the index is set in code, and there is no lockAllEvenement check here.
    ''' </summary>
    Private Sub comboCGMArmourAllied_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMArmourAllied.SelectedIndexChanged
        Select Case comboCGMArmourAllied.SelectedIndex
            Case 0
                CS_CGM_Armour_Allied = 0
            Case 1
                CS_CGM_Armour_Allied = 1
            Case 2
                CS_CGM_Armour_Allied = 2
            Case 3
                CS_CGM_Armour_Allied = 3
            Case Else
                CS_CGM_Armour_Allied = 0
        End Select
    End Sub

    ''' <summary>
    ''' Same 0 to 3 mapping for Allied infantry; selecting the third entry, index 2, stores 2.
    ''' </summary>
    Private Sub comboCGMInfantryAllied_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMInfantryAllied.SelectedIndexChanged
        Select Case comboCGMInfantryAllied.SelectedIndex
            Case 0
                CS_CGM_Infantry_Allied = 0
            Case 1
                CS_CGM_Infantry_Allied = 1
            Case 2
                CS_CGM_Infantry_Allied = 2
            Case 3
                CS_CGM_Infantry_Allied = 3
            Case Else
                CS_CGM_Infantry_Allied = 0
        End Select
    End Sub

    ''' <summary>
    ''' Allied columns use the same mapping, with -1 falling back to 0.
    ''' </summary>
    Private Sub comboCGMColumnAllied_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMColumnAllied.SelectedIndexChanged
        Select Case comboCGMColumnAllied.SelectedIndex
            Case 0
                CS_CGM_Column_Allied = 0
            Case 1
                CS_CGM_Column_Allied = 1
            Case 2
                CS_CGM_Column_Allied = 2
            Case 3
                CS_CGM_Column_Allied = 3
            Case Else
                CS_CGM_Column_Allied = 0
        End Select
    End Sub

    ''' <summary>
    ''' The last Allied combo covers the remaining unit types and follows the same rule.
    ''' </summary>
    Private Sub comboCGMOtherAllied_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMOtherAllied.SelectedIndexChanged
        Select Case comboCGMOtherAllied.SelectedIndex
            Case 0
                CS_CGM_Other_Allied = 0
            Case 1
                CS_CGM_Other_Allied = 1
            Case 2
                CS_CGM_Other_Allied = 2
            Case 3
                CS_CGM_Other_Allied = 3
            Case Else
                CS_CGM_Other_Allied = 0
        End Select
    End Sub

    ''' <summary>
    ''' The Axis combos mirror the four Allied ones, each writing its own CS_CGM_..._Axis value with
    ''' the same mapping and the same fallback to 0.
    ''' </summary>
    Private Sub comboCGMArmourAxis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMArmourAxis.SelectedIndexChanged
        Select Case comboCGMArmourAxis.SelectedIndex
            Case 0
                CS_CGM_Armour_Axis = 0
            Case 1
                CS_CGM_Armour_Axis = 1
            Case 2
                CS_CGM_Armour_Axis = 2
            Case 3
                CS_CGM_Armour_Axis = 3
            Case Else
                CS_CGM_Armour_Axis = 0
        End Select
    End Sub

    Private Sub comboCGMInfantryAxis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMInfantryAxis.SelectedIndexChanged
        Select Case comboCGMInfantryAxis.SelectedIndex
            Case 0
                CS_CGM_Infantry_Axis = 0
            Case 1
                CS_CGM_Infantry_Axis = 1
            Case 2
                CS_CGM_Infantry_Axis = 2
            Case 3
                CS_CGM_Infantry_Axis = 3
            Case Else
                CS_CGM_Infantry_Axis = 0
        End Select
    End Sub

    ''' <summary>
    ''' Selecting the fourth entry, index 3, stores 3. Clearing the selection gives index -1, which
    ''' stores 0.
    ''' </summary>
    Private Sub comboCGMColumnAxis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMColumnAxis.SelectedIndexChanged
        Select Case comboCGMColumnAxis.SelectedIndex
            Case 0
                CS_CGM_Column_Axis = 0
            Case 1
                CS_CGM_Column_Axis = 1
            Case 2
                CS_CGM_Column_Axis = 2
            Case 3
                CS_CGM_Column_Axis = 3
            Case Else
                CS_CGM_Column_Axis = 0
        End Select
    End Sub
End Class
