' Part of the main form: it copies the campaign settings held in the CS_ variables into the form's
' controls, and runs mission analysis from two buttons. refreshAllControlWithCSValues first fills
' the CS_ values, either from factory defaults or by loading the chosen campaign's settings. It
' then writes each value to its control and shows or hides dependent controls from the on/off
' flags. Both click handlers check the selected tree entry and call launchAnalyze, which analyzes
' the mission and may purge. They then refresh the error messages, web service, tabs and tree
' label for that entry. The User array, indexed by the tree node's position, is the per-campaign
' state they share.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.IO
Imports ADODB
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the CS_ settings for campaign item and mirrors them into every settings control. Each
    ''' scroll bar, track bar, numeric box and combo takes its CS_ value unchanged. Each checkbox is
    ''' ticked when its flag is non-zero. Most scroll bars are followed by a set...Text call that
    ''' redraws their caption. Groups of dependent controls are made visible only when their
    ''' governing flag equals exactly 1.
    ''' </summary>
    Private Sub refreshAllControlWithCSValues(ByVal item As Integer, ByVal withDefaultValue As Boolean)
        Try
            ' True resets the CS_ values to factory defaults and skips any loading for item.
            If withDefaultValue Then
                Call subFactoryDefaultCampaignSettings()
            Else
                ' Settings are loaded directly when item has no database connection, or has one
                ' but no campaign in it. Or and And evaluate every operand, so all three checks
                ' run each time.
                If (Not IsDbConnectExist(item)) Or (IsDbConnectExist(item) And Not IsDbCampaignExist(item)) Then
                    Call subLoadCampaignSettings(item)
                ElseIf OpenDBConnection(item) And DbConnectionProvided() Then
                    Call subLoadCampaignSettings(item)
                End If
            End If

            ' Setting Value outside a control's Minimum..Maximum raises
            ' ArgumentOutOfRangeException. That jumps to the Catch, so every control after the
            ' failing one keeps its previous value.
            trackSkillAllied.Value = CS_Allied_AI_Skill
            setAlliedSkillLabelText(CS_Allied_AI_Skill)

            trackSkillAxis.Value = CS_Axis_AI_Skill
            setAxisSkillLabelText(CS_Axis_AI_Skill)

            ' Any non-zero value ticks a box. The visibility blocks further down test for exactly
            ' 1, so a stored 2 ticks the box but leaves its dependent controls hidden.
            chkLoadAtFullStrength.Checked = CS_Load_At_Full_Strength <> 0

            scrollArtilleryRange.Value = CS_Artillery_Range

            chkAircraftCapture.Checked = CS_Aircraft_Capture <> 0

            scrollControlRadius.Value = CS_Control_Radius
            numControlPlatoons.Value = CS_Control_Platoons
            numControlVehicles.Value = CS_Control_Vehicles
            numControlRegInfantry.Value = CS_Control_Infantry
            numControlMechInfantry.Value = CS_Control_MechInfantry
            numControlArmour.Value = CS_Control_Armour
            numControlArtillery.Value = CS_Control_Artillery

            scrollNavalROF.Value = CS_Naval_Rate_Of_Fire
            Call setNavalROFText(CS_Naval_Rate_Of_Fire)

            chkHostSeat.Checked = CS_Create_Host_Seat <> 0

            ' Each combo is matched by the text built from the stored code. If LastIndexOf finds
            ' no item it returns -1, and SelectedIndex = -1 clears the selection rather than
            ' failing.
            domainHostAircraft.SelectedIndex = domainHostAircraft.Items.LastIndexOf(VerboseAircraftFromHost(CS_Host_Aircraft))
            domainHostAlignment.SelectedIndex = domainHostAlignment.Items.LastIndexOf(VerboseAlignmentFromAlignment(CS_Host_Alignment))

            numHostX.Value = CS_Host_X
            numHostY.Value = CS_Host_Y

            ' The aircraft, alignment and X/Y location controls are meaningful only when a host
            ' seat is created, so they appear only for the value 1.
            If CS_Create_Host_Seat = 1 Then
                domainHostAircraft.Visible = True
                lblHostAircraft.Visible = True
                domainHostAlignment.Visible = True
                lblHostAlignment.Visible = True
                lblHostLocation.Visible = True
                numHostX.Visible = True
                numHostY.Visible = True
            Else
                domainHostAircraft.Visible = False
                lblHostAircraft.Visible = False
                domainHostAlignment.Visible = False
                lblHostAlignment.Visible = False
                lblHostLocation.Visible = False
                numHostX.Visible = False
                numHostY.Visible = False
            End If

            chkAlliedRadioSilence.Checked = CS_Allied_Radio_Silence <> 0

            chkAxisRadioSilence.Checked = CS_Axis_Radio_Silence <> 0

            chkEnforceLandings.Checked = CS_Enforce_Landings <> 0

            chkNoOffmapAllied.Checked = CS_No_OffMap_Destinations_Allied <> 0

            chkNoOffmapAxis.Checked = CS_No_OffMap_Destinations_Axis <> 0

            chkBurningWreckageAir.Checked = CS_Burning_Wreckage_Air <> 0

            chkBurningWreckageGround.Checked = CS_Burning_Wreckage_Ground <> 0

            chkBurningWreckageSea.Checked = CS_Burning_Wreckage_Sea <> 0

            chkBurningWreckageInfrastructure.Checked = CS_Burning_Wreckage_Infrastructure <> 0

            chkPlaneRefit.Checked = CS_Plane_Refit_Delays <> 0

            chkFogOfWar.Checked = CS_Fog_Of_War <> 0

            chkEscortAirStart.Checked = CS_Air_Starts_For_Escorts <> 0

            scrollBarrageBalloons.Value = CS_Barrage_Balloons
            Call setBarrageBalloonsText(CS_Barrage_Balloons)

            ' Bridge repair mode is a three-position setting. Both caption helpers run before
            ' visibility is decided, so the text is current even while hidden.
            trackBridgeRepair.Value = CS_Auto_Bridge_Repair
            scrollBridgeRepairTime.Value = CS_Bridge_Repair_Time
            Call setBridgeRepairTimeText(CS_Bridge_Repair_Time)
            Call setBridgeRepairModeText(CS_Auto_Bridge_Repair)
            ' Modes 1 and 2 both show the repair time controls. Mode 0, or any other value, hides
            ' them.
            If CS_Auto_Bridge_Repair = 1 Then
                scrollBridgeRepairTime.Visible = True
                txtBridgeRepairTime.Visible = True
            ElseIf CS_Auto_Bridge_Repair = 2 Then
                scrollBridgeRepairTime.Visible = True
                txtBridgeRepairTime.Visible = True
            Else
                scrollBridgeRepairTime.Visible = False
                txtBridgeRepairTime.Visible = False
            End If

            chkAutoIndustrialRepair.Checked = CS_Auto_Industrial_Repair <> 0

            scrollIndustrialRepairTime.Value = CS_Industrial_Repair_Time
            Call setIndustrialRepairTimeText(CS_Industrial_Repair_Time)
            ' The repair time stays loaded in the scroll bar even while hidden, so switching auto
            ' repair on later shows the stored time.
            If CS_Auto_Industrial_Repair = 1 Then
                scrollIndustrialRepairTime.Visible = True
                txtIndustrialRepairTime.Visible = True
            Else
                scrollIndustrialRepairTime.Visible = False
                txtIndustrialRepairTime.Visible = False
            End If

            chkDynamicRecon.Checked = CS_Dynamic_Reconnaissance <> 0

            scrollInitialIntelligenceAxis.Value = CS_Initial_Campaign_Intelligence_Axis
            Call setInitialIntelligenceAxisText(CS_Initial_Campaign_Intelligence_Axis)
            scrollInitialIntelligenceAllied.Value = CS_Initial_Campaign_Intelligence_Allied
            Call setInitialIntelligenceAlliedText(CS_Initial_Campaign_Intelligence_Allied)
            ' Both sides' initial intelligence controls are tied to the single dynamic
            ' reconnaissance flag.
            If CS_Dynamic_Reconnaissance = 1 Then
                scrollInitialIntelligenceAxis.Visible = True
                txtInitialIntelligenceAxis.Visible = True
                scrollInitialIntelligenceAllied.Visible = True
                txtInitialIntelligenceAllied.Visible = True
            Else
                scrollInitialIntelligenceAxis.Visible = False
                txtInitialIntelligenceAxis.Visible = False
                scrollInitialIntelligenceAllied.Visible = False
                txtInitialIntelligenceAllied.Visible = False
            End If

            chkFixedLoadouts.Checked = CS_Fixed_Loadouts <> 0

            chkGliderAirStarts.Checked = CS_Glider_AirStart <> 0

            scrollAlliedVehicleBreakdown.Value = CS_Allied_Vehicle_Breakdown_Rate
            Call setAlliedVehicleBreakdownText(CS_Allied_Vehicle_Breakdown_Rate)

            scrollAxisVehicleBreakdown.Value = CS_Axis_Vehicle_Breakdown_Rate
            Call setAxisVehicleBreakdownText(CS_Axis_Vehicle_Breakdown_Rate)

            scrollAircraftParking.Value = CS_Aircraft_Parking_Rate
            Call setAircraftParkingText(CS_Aircraft_Parking_Rate)

            chkDisembarkationDelay.Checked = CS_Disembarkation_Delay <> 0

            chkFuelConsumption.Checked = CS_Track_Fuel_Consumption <> 0

            scrollGlobalFuelConsumptionMultiplier.Value = CS_Global_Fuel_Consumption_Multiplier

            scrollAlliedFuelReserves.Value = CS_Initial_Allied_Fuel_Reserves
            scrollAlliedUnitFuelLoad.Value = CS_Initial_Allied_Unit_Fuel_Load
            scrollAlliedInfrastructureLoad.Value = CS_Initial_Allied_Infrastructure_Fuel_Load

            scrollAxisFuelReserves.Value = CS_Initial_Axis_Fuel_Reserves
            scrollAxisUnitFuelLoad.Value = CS_Initial_Axis_Unit_Fuel_Load
            scrollAxisInfrastructureLoad.Value = CS_Initial_Axis_Infrastructure_Fuel_Load

            scrollNeutralInfrastructureLoad.Value = CS_Initial_Neutral_Infrastructure_Fuel_Load

            ' Supply production controls depend on two flags, fuel tracking and factory
            ' production. They end up visible only when both are 1. This block hides them whenever
            ' fuel tracking is off, and the factory block further down repeats the test.
            If CS_Track_Fuel_Consumption = 1 Then
                groupFuelMultiplier.Visible = True
                groupFuelInitials.Visible = True
                groupIdleUsage.Visible = True
                If CS_Factory_Production = 1 Then
                    chkFactoryProductionGroups.Visible = True
                    scrollAlliedSupplyProduction.Visible = True
                    txtAlliedSupplyProductionRate.Visible = True
                    scrollAxisSupplyProduction.Visible = True
                    txtAxisSupplyProductionRate.Visible = True
                Else
                    chkFactoryProductionGroups.Visible = False
                    scrollAlliedSupplyProduction.Visible = False
                    txtAlliedSupplyProductionRate.Visible = False
                    scrollAxisSupplyProduction.Visible = False
                    txtAxisSupplyProductionRate.Visible = False
                End If
            Else
                groupFuelMultiplier.Visible = False
                groupFuelInitials.Visible = False
                groupIdleUsage.Visible = False
                scrollAlliedSupplyProduction.Visible = False
                txtAlliedSupplyProductionRate.Visible = False
                scrollAxisSupplyProduction.Visible = False
                txtAxisSupplyProductionRate.Visible = False
            End If


            chkUploadFiles.Checked = CS_Upload_Files <> 0

            chkTruncateSeaMissions.Checked = CS_Truncate_Sea_Missions <> 0

            chkTruncateGroundMissions.Checked = CS_Truncate_Ground_Missions <> 0

            chkTemporaryAirbases.Checked = CS_Temporary_Airbases <> 0

            chkTempAirbaseAirStart.Checked = CS_Temporary_Airbases_AirStart <> 0

            chkTOUnderFire.Checked = CS_Takeoff_Under_Fire <> 0

            chkUseCosts.Checked = CS_Use_Costs <> 0
            ' Only the pilot loss controls' visibility is set here. Their values and captions are
            ' written further down, after the CGM settings.
            If CS_Use_Costs = 1 Then
                scrollPilotLossAllied.Visible = True
                lblPilotLossAllied.Visible = True
                scrollPilotLossAxis.Visible = True
                lblPilotLossAxis.Visible = True
            Else
                scrollPilotLossAllied.Visible = False
                lblPilotLossAllied.Visible = False
                scrollPilotLossAxis.Visible = False
                lblPilotLossAxis.Visible = False
            End If

            chkBestPerfCeiling.Checked = CS_Best_Performance_Ceiling <> 0
            Call setBestPerfCeilingText(CS_Best_Performance_Ceiling)

            chkHumanReconSupply.Checked = CS_Human_Recon_Supply_Flights

            chkSkins.Checked = CS_Use_Skins <> 0

            ' The stored numbers are used directly as item positions in the CGM combos. So a value
            ' of 0 selects the first entry, and a value at or past the item count raises an
            ' exception.
            comboCGMArmourAllied.SelectedIndex = CS_CGM_Armour_Allied
            comboCGMColumnAllied.SelectedIndex = CS_CGM_Column_Allied
            comboCGMInfantryAllied.SelectedIndex = CS_CGM_Infantry_Allied
            comboCGMOtherAllied.SelectedIndex = CS_CGM_Other_Allied
            comboCGMArmourAxis.SelectedIndex = CS_CGM_Armour_Axis
            comboCGMColumnAxis.SelectedIndex = CS_CGM_Column_Axis
            comboCGMInfantryAxis.SelectedIndex = CS_CGM_Infantry_Axis
            comboCGMOtherAxis.SelectedIndex = CS_CGM_Other_Axis

            scrollCGMMaxWPAllied.Value = CS_CGM_Maximum_Waypoints_Allied
            Call setCGMMaxWPTextAllied(CS_CGM_Maximum_Waypoints_Allied)

            scrollCGMMaxWPAxis.Value = CS_CGM_Maximum_Waypoints_Axis
            Call setCGMMaxWPTextAxis(CS_CGM_Maximum_Waypoints_Axis)

            chkPilotInterrogations.Checked = CS_Captured_Pilot_Interrogations <> 0

            scrollPilotLossAllied.Value = CS_Pilot_Loss_Penalty_Allied
            ' The caption is built inline rather than by a helper, e.g. a penalty of 5 gives "...
            ' Allied Pilot Loss = 5 points".
            lblPilotLossAllied.Text = "... Allied Pilot Loss = " & CStr(CS_Pilot_Loss_Penalty_Allied) & " points"

            scrollPilotLossAxis.Value = CS_Pilot_Loss_Penalty_Axis
            lblPilotLossAxis.Text = "... Axis Pilot Loss = " & CStr(CS_Pilot_Loss_Penalty_Axis) & " points"

            chkFactoryProduction.Checked = CS_Factory_Production <> 0
            chkFactoryProductionGroups.Checked = CS_Factory_Production_Groups <> 0

            scrollAlliedFactoryProduction.Value = CS_Factory_Production_Rate_Allied
            Call setFactoryProductionText(HOST_ALIGNMENT_Allied, CS_Factory_Production_Rate_Allied)

            scrollAxisFactoryProduction.Value = CS_Factory_Production_Rate_Axis
            Call setFactoryProductionText(HOST_ALIGNMENT_Axis, CS_Factory_Production_Rate_Axis)

            scrollFactoryProductionMode.Value = CS_Factory_Production_Mode
            Call setFactoryProductionModeText(CS_Factory_Production_Mode)

            scrollAlliedSupplyProduction.Value = CS_Supply_Production_Rate_Allied
            Call setAlliedSupplyProductionText(CS_Supply_Production_Rate_Allied)

            scrollAxisSupplyProduction.Value = CS_Supply_Production_Rate_Axis
            Call setAxisSupplyProductionText(CS_Supply_Production_Rate_Axis)

            ' This block decides the factory production controls. It also re-applies the supply
            ' production rule: fuel=1 and factory=1 shows them; fuel=0 and factory=1 leaves them
            ' hidden from the fuel block; factory=0 hides them regardless of fuel.
            If CS_Factory_Production = 1 Then
                chkFactoryProductionGroups.Visible = True
                scrollAlliedFactoryProduction.Visible = True
                txtAlliedFactoryProduction.Visible = True
                scrollAxisFactoryProduction.Visible = True
                txtAxisFactoryProduction.Visible = True
                txtProductionMode.Visible = True
                If CS_Track_Fuel_Consumption = 1 Then
                    scrollAlliedSupplyProduction.Visible = True
                    txtAlliedSupplyProductionRate.Visible = True
                    scrollAxisSupplyProduction.Visible = True
                    txtAxisSupplyProductionRate.Visible = True
                End If
            Else
                scrollAlliedFactoryProduction.Visible = False
                chkFactoryProductionGroups.Visible = False
                txtAlliedFactoryProduction.Visible = False
                scrollAlliedSupplyProduction.Visible = False
                txtAlliedSupplyProductionRate.Visible = False
                scrollAxisFactoryProduction.Visible = False
                txtAxisFactoryProduction.Visible = False
                scrollAxisSupplyProduction.Visible = False
                txtAxisSupplyProductionRate.Visible = False
                txtProductionMode.Visible = False
            End If

            scrollAircraftBreakdownAllied.Value = CS_Aircraft_Breakdown_Rate_Allied
            Call setAircraftBreakdownText(HOST_ALIGNMENT_Allied, CS_Aircraft_Breakdown_Rate_Allied)

            scrollAircraftBreakdownAxis.Value = CS_Aircraft_Breakdown_Rate_Axis
            Call setAircraftBreakdownText(HOST_ALIGNMENT_Axis, CS_Aircraft_Breakdown_Rate_Axis)

            scrollAlliedFlightFuelLimit.Value = CS_Flight_Fuel_Limit_Allied
            Call setFlightFuelLimitText(HOST_ALIGNMENT_Allied, CS_Flight_Fuel_Limit_Allied)

            scrollAxisFlightFuelLimit.Value = CS_Flight_Fuel_Limit_Axis
            Call setFlightFuelLimitText(HOST_ALIGNMENT_Axis, CS_Flight_Fuel_Limit_Axis)

            scrollFrontLines.Value = CS_Front_Lines
            Call setFrontLinesText(CS_Front_Lines)

            scrollGlobalReconDecay.Value = CS_Global_Recon_Decay_Rate

            scrollReconA.Value = CS_Recon_Rate_A
            scrollReconE.Value = CS_Recon_Rate_E
            scrollReconI.Value = CS_Recon_Rate_I
            scrollReconP.Value = CS_Recon_Rate_P
            scrollReconR.Value = CS_Recon_Rate_R
            scrollReconS.Value = CS_Recon_Rate_S
            scrollReconT.Value = CS_Recon_Rate_T
            scrollReconV.Value = CS_Recon_Rate_V
            Call setGlobalReconDecayText(CS_Global_Recon_Decay_Rate)

            chkInformationals.Checked = CS_Informationals <> 0

            ' The scroll bar works in tenths of the weight, so a weight of 2.5 sets the bar to 25,
            ' while the label shows the unscaled 2.5.
            scrollSupplyUnitWeight.Value = CInt(10 * CS_Supply_Unit_Weight)
            lblSupplyUnitWeight.Text = "Supply Conversion Factor: " & CS_Supply_Unit_Weight & " litres transported per Freight Point"


            scrollAlliedMorale.Value = CS_Initial_Allied_Morale
            Call setAlliedMoraleText(CS_Initial_Allied_Morale)
            scrollAxisMorale.Value = CS_Initial_Axis_Morale
            Call setAxisMoraleText(CS_Initial_Axis_Morale)

            chkAllTargets.Checked = CS_All_Targets_Live <> 0

            Call setAllTargetsText(CS_All_Targets_Live)

            scrollAlliedAirMax.Value = CS_Playability_Air_Allied
            Call setAlliedAirMaxText(CS_Playability_Air_Allied)
            scrollAlliedGroundMax.Value = CS_Playability_Ground_Allied
            Call setAlliedGroundMaxText(CS_Playability_Ground_Allied)
            scrollAlliedSeaMax.Value = CS_Playability_Sea_Allied
            Call setAlliedSeaMaxText(CS_Playability_Sea_Allied)
            scrollAxisAirMax.Value = CS_Playability_Air_Axis
            Call setAxisAirMaxText(CS_Playability_Air_Axis)
            scrollAxisGroundMax.Value = CS_Playability_Ground_Axis
            Call setAxisGroundMaxText(CS_Playability_Ground_Axis)
            scrollAxisSeaMax.Value = CS_Playability_Sea_Axis
            Call setAxisSeaMaxText(CS_Playability_Sea_Axis)

            scrollWreckageRate.Value = CS_Wreckage_Rate
            Call setWreckageRateText(CS_Wreckage_Rate)

            chkDelayedFlights.Checked = CS_Delayed_Flights <> 0

            chkHeavyRailFreight.Checked = CS_Heavy_Rail_Freight <> 0

            chkHSFX_Mod.Checked = CS_HSFX_Mod <> 0

            numMissionLength.Value = CS_Mission_Length
            scrollAirDurationAllied.Value = CS_Duration_Air_Allied
            Call setTextDurationAirAllied(CS_Duration_Air_Allied)
            scrollGroundDurationAllied.Value = CS_Duration_Ground_Allied
            Call setTextDurationGroundAllied(CS_Duration_Ground_Allied)
            scrollAirDurationAxis.Value = CS_Duration_Air_Axis
            Call setTextDurationAirAxis(CS_Duration_Air_Axis)
            scrollGroundDurationAxis.Value = CS_Duration_Ground_Axis
            Call setTextDurationGroundAxis(CS_Duration_Ground_Axis)

            scrollIdleAircraftUse.Value = CS_Idle_Aircraft_Use
            Call setTextIdleAircraftUse(CS_Idle_Aircraft_Use)
            scrollIdleArmourUse.Value = CS_Idle_Armour_Use
            Call setTextIdleArmourUse(CS_Idle_Armour_Use)
            scrollIdleArtilleryUse.Value = CS_Idle_Artillery_Use
            Call setTextIdleArtilleryUse(CS_Idle_Artillery_Use)
            scrollIdleEngineerUse.Value = CS_Idle_Engineer_Use
            Call setTextIdleEngineerUse(CS_Idle_Engineer_Use)
            scrollIdleShipUse.Value = CS_Idle_Shipping_Use
            Call setTextIdleShippingUse(CS_Idle_Shipping_Use)
            scrollIdleVehicleUse.Value = CS_Idle_Vehicle_Use
            Call setTextIdleVehicleUse(CS_Idle_Vehicle_Use)
            scrollDefaultIdleUse.Value = CS_Idle_Default_Use
            Call setTextIdleDefaultUse(CS_Idle_Default_Use)

            chkFurniture.Checked = CS_Furniture <> 0

            chkCCCIRestriction.Checked = CS_CCCI_Restriction <> 0

            chkRadar.Checked = CS_Radar <> 0

            chkAlliedGroundRadar.Checked = CS_Radar_Ground_Allied <> 0

            chkAlliedShipRadar.Checked = CS_Radar_Ship_Allied <> 0

            chkAlliedIFF.Checked = CS_Radar_IFF_Allied <> 0

            chkAxisGroundRadar.Checked = CS_Radar_Ground_Axis <> 0

            chkAxisShipRadar.Checked = CS_Radar_Ship_Axis <> 0

            chkAxisIFF.Checked = CS_Radar_IFF_Axis <> 0

            ' Called only after all seven radar checkboxes have been assigned from their CS_
            ' values.
            Call enableRadarSettings()

            scrollRunwayLights.Value = CS_Runway_Lights
            Call setRunwayLightsText(CS_Runway_Lights)

            chkAceCharisma.Checked = CS_Ace_Charisma <> 0

            chkCreateSupplyPoints.Checked = CS_Create_Supply_Points <> 0

            scrollEnemyProximity.Value = CS_Enemy_Proximity
            Call setTextEnemyProximity(CS_Enemy_Proximity)

            chkLandingPenalties.Checked = CS_Landing_Penalties <> 0

            chkLockProductionAllied.Checked = CS_Lock_Production_Allied <> 0

            chkLockProductionAxis.Checked = CS_Lock_Production_Axis <> 0

            chkForwardSupply.Checked = CS_Forward_Supply <> 0

            chkLockDissolve.Checked = CS_Lock_Dissolve <> 0

            chkCoopModSlot.Checked = CS_Coop_Mod_Slot <> 0

            ' Text settings are copied as is, with no range check, so they cannot raise the range
            ' exceptions the scroll bars can.
            txtAutoArchiveFolder.Text = CS_Auto_Archive_Folder
            txtWebService.Text = CS_Web_Service_URL

            ' Once the campaign is initialized, restoring factory defaults is no longer offered.
            If User(item).IsCampaignInitialized Then
                cmdRestoreDefaults.Enabled = False
            Else
                cmdRestoreDefaults.Enabled = True
            End If
            Call FormRefresh(Me)

        Catch ex As Exception
            ' In a VB Catch block the Err object carries the caught exception, so its number and
            ' description are shown. The refresh then stops where it failed.
            Call MessageBox(("frmMain.refreshAllControlWithCSValues: " & Err.Number & " " & Err.Description), MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Trims the host and theatre names to 50 characters, then runs subAnalyzeMission for item on
    ''' form frm. After a successful analysis it purges, unless the selected tree entry's cycle
    ''' status is "Initialized". isSuccessful is filled by subAnalyzeMission. The return value is
    ''' True when no exception occurred, independent of whether the analysis itself succeeded.
    ''' </summary>
    Private Function launchAnalyze(ByRef frm As System.Windows.Forms.Form, ByVal item As Integer, ByRef isSuccessful As Boolean) As Boolean

        launchAnalyze = False
        Try
            ' VB.Left returns the whole string when it is shorter than 50, so only longer names
            ' are cut. The host text goes through TxtHostTxt, while the theatre is written back
            ' into User(item) directly.
            Call TxtHostTxt(VB.Left(User(item).TxtHost, 50), False)
            User(item).TxtTheatre = VB.Left(User(item).TxtTheatre, 50)
            Call FormRefresh(Me)
            ' isSuccessful is passed on ByRef, so the caller's variable receives the analysis
            ' result.
            Call subAnalyzeMission(frm, item, isSuccessful)
            Call FormRefresh(Me)
            ' The status tested here comes from the node selected in the tree, not from item. The
            ' two are the same when called from the handlers below, which pass that node's index.
            If isSuccessful And User(TreeView.SelectedNode.Index).StrCycleStatus <> "Initialized" Then
                Call subPurge(item)
            End If

            Call FormRefresh(Me)
            ' Reached only when every step above ran without an exception. The Catch exits with
            ' the initial False.
            launchAnalyze = True

        Catch ex As System.Exception
            Call MessageBox(("frmMain.launchAnalyze: " & Err.Number & " " & Err.Description), MsgBoxStyle.Exclamation)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Imports a log for a campaign that is not yet initialized, by loading its template files and
    ''' analyzing. For an initialized campaign it only posts a status message and returns, so none
    ''' of the follow-up refresh steps at the end run on that path.
    ''' </summary>
    Private Sub cmdImportLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImportLog.Click
        Dim isAnalyzeSuccessful As Boolean

        ' Stops before any cursor or state change when the selected entry cannot be imported or
        ' analyzed.
        If Not isPossibleImportOrAnalyze(TreeView.SelectedNode.Index) Then Exit Sub
        If User(TreeView.SelectedNode.Index).IsCampaignInitialized Then
            StatusLabelTxt("Processing log file " & strFileName, False)
            Exit Sub
        Else
            ' If the template file names cannot be resolved, the handler leaves before the
            ' hourglass cursor is set, so no cursor reset is needed.
            If Not getCampaignTemplateAbsFileNames(TreeView.SelectedNode.Index) Then Exit Sub
            CursorHourGlass()
            Try
                ' Shows only the part after the last "/": for "maps/x/camp.mis" InStrRev gives 7
                ' and Mid from 8 yields "camp.mis". With no "/", InStrRev is 0 and the whole name
                ' is shown.
                StatusLabelTxt("Loading campaign template " & Mid(strMissionTemplateFileName, InStrRev(strMissionTemplateFileName, "/") + 1), False)
                Call FormRefresh(Me)
                launchAnalyze(Me, TreeView.SelectedNode.Index, isAnalyzeSuccessful)

            Catch ex As Exception
                Call MessageBox(("frmMain.cmdImportLog_Click: " & Err.Number & " " & Err.Description), MsgBoxStyle.Exclamation)
            End Try
        End If

        ' These follow-up steps run after the Try whether or not the analysis succeeded or threw.
        ' The cursor is therefore always restored once it was set to the hourglass.
        Call SearchIfThereAreErrorsAndPostMessage(TreeView.SelectedNode.Index, True, TextBoxMes.Text)
        ' The web service reports MisDate/MisTime, which the search above loads from the new
        ' campaign. isAnalyzeSuccessful is not checked, so this also runs after a failed analysis.
        Call isExecuteWebService(TreeView.SelectedNode.Index)
        Call setEnabledOrDisabledTabs(TreeView.SelectedNode.Index)
        Call refreshCurrentTab(TreeView.SelectedNode.Index, TabCO.SelectedTab.Name)
        Call treeViewModifLibItem(TreeView.SelectedNode.Index)
        Call CursorDefault()
    End Sub

    ''' <summary>
    ''' Runs the analysis for the selected campaign whether or not it is initialized, then performs
    ''' the same follow-up refresh as the import handler.
    ''' </summary>
    Private Sub cmdAnalyzeLastMission_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnalyzeLastMission.Click
        Dim isAnalyzeSuccessful As Boolean

        ' The button is disabled for the whole run so a second click cannot start another
        ' analysis. Both exit paths re-enable it.
        cmdAnalyzeLastMission.Enabled = False
        If Not isPossibleImportOrAnalyze(TreeView.SelectedNode.Index) Then
            cmdAnalyzeLastMission.Enabled = True
            Exit Sub
        End If

        CursorHourGlass()
        Try
            ' The status message is only posted for an initialized campaign. Analysis runs in both
            ' cases.
            If User(TreeView.SelectedNode.Index).IsCampaignInitialized Then
                StatusLabelTxt("Processing log file " & strFileName, False)
            End If

            launchAnalyze(Me, TreeView.SelectedNode.Index, isAnalyzeSuccessful)

        Catch ex As Exception
            Call MessageBox(("frmMain.cmdAnalyzeLastMission_Click: " & Err.Number & " " & Err.Description), MsgBoxStyle.Exclamation)
        End Try

        ' Runs even if launchAnalyze threw, so error messages, web service, tabs and the tree
        ' label are refreshed for the selected entry after every attempt.
        Call SearchIfThereAreErrorsAndPostMessage(TreeView.SelectedNode.Index, True, TextBoxMes.Text)
        Call isExecuteWebService(TreeView.SelectedNode.Index)
        Call setEnabledOrDisabledTabs(TreeView.SelectedNode.Index)
        Call refreshCurrentTab(TreeView.SelectedNode.Index, TabCO.SelectedTab.Name)
        Call treeViewModifLibItem(TreeView.SelectedNode.Index)
        Call CursorDefault()
        ' Re-enabled last, after the cursor is reset, so the button is clickable again only once
        ' all refresh steps are done.
        cmdAnalyzeLastMission.Enabled = True
    End Sub

End Class
