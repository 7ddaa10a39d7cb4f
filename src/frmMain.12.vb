' Part of the main form that turns the settings controls into stored values and keeps their labels
' in step with them. Each scrollbar handler clamps the control's value into a fixed range, stores
' it in a CS_ field and passes the same clamped value to a helper that rewrites the matching
' caption, so the label always shows what was stored. Checkbox Click handlers map Checked onto the
' two toggled members, and the radar master switch then enables or disables the six side-specific
' radar boxes. A timer tick writes a block for the tree's selected node. Option Strict Off lets
' NumericUpDown Decimal values and toggled members be assigned and compared without explicit
' conversions.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Max Assets"

    ''' <summary>
    ''' Only an upper cap of 200 is applied; the lower end comes from the scrollbar's own Minimum.
    ''' For example, a value of 250 is stored and shown as 200, while 37 passes through unchanged.
    ''' </summary>
    Private Sub scrollAxisAirMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollAxisAirMax.ValueChanged

        CS_Playability_Air_Axis = System.Math.Min(200, scrollAxisAirMax.Value)
        setAxisAirMaxText(CS_Playability_Air_Axis)

    End Sub

    ''' <summary>
    ''' Called with the already clamped field value, so the caption matches CS_Playability_Air_Axis
    ''' rather than the raw scrollbar position.
    ''' </summary>
    Private Sub setAxisAirMaxText(ByVal intValue As Integer)

        txtAxisAirMax.Text = "Limit of Axis Aircraft Flying per Mission = " & intValue

    End Sub

    ''' <summary>
    ''' Same 200 cap as the air limit; the field is written before the caption so both carry the
    ''' capped number.
    ''' </summary>
    Private Sub scrollAxisGroundMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollAxisGroundMax.ValueChanged

        CS_Playability_Ground_Axis = System.Math.Min(200, scrollAxisGroundMax.Value)
        setAxisGroundMaxText(CS_Playability_Ground_Axis)

    End Sub

    Private Sub setAxisGroundMaxText(ByVal intValue As Integer)

        txtAxisGroundMax.Text = "Limit of Axis Platoons Moving per Mission = " & intValue

    End Sub

    ''' <summary>
    ''' Same 200 cap and order as the other Axis limits, applied to the sea value.
    ''' </summary>
    Private Sub scrollAxisSeaMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollAxisSeaMax.ValueChanged

        CS_Playability_Sea_Axis = System.Math.Min(200, scrollAxisSeaMax.Value)
        setAxisSeaMaxText(CS_Playability_Sea_Axis)

    End Sub

    Private Sub setAxisSeaMaxText(ByVal intValue As Integer)

        txtAxisSeaMax.Text = "Limit of Axis Flotillas Moving per Mission = " & intValue

    End Sub

#End Region

#Region "Wreckage Rate"

    ''' <summary>
    ''' Caps the percentage at 100, so a value of 130 is stored and shown as 100; there is no lower
    ''' clamp here.
    ''' </summary>
    Private Sub scrollWreckageRate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollWreckageRate.ValueChanged

        CS_Wreckage_Rate = Math.Min(100, scrollWreckageRate.Value)
        setWreckageRateText(CS_Wreckage_Rate)

    End Sub

    ''' <summary>
    ''' The integer is placed straight into the sentence as a whole percentage, with no scaling.
    ''' </summary>
    Private Sub setWreckageRateText(ByVal intRate As Integer)

        txtWreckageRate.Text = "Wreckage Rate: " & intRate & "% of wreckage objects will be placed"

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every tick of the timer and passes the selected node's Index, which is its position
    ''' among its siblings, not across the whole tree. TreeView.SelectedNode must be set whenever
    ''' the timer is running, because a Nothing selection makes the Index access throw.
    ''' </summary>
    Private Sub timeSEOWBlock_Event(ByVal sender As Object, ByVal e As System.EventArgs) Handles timeSEOWBlock.Tick
        subWriteSEOWBlock(TreeView.SelectedNode.Index)

    End Sub

    ''' <summary>
    ''' Handled on Click rather than CheckedChanged, so only user clicks (or PerformClick) update
    ''' the field; code that sets Checked directly must also set CS_Best_Performance_Ceiling itself.
    ''' With AutoCheck, Checked already holds the new state when Click is raised.
    ''' </summary>
    Private Sub chkBestPerfCeiling_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBestPerfCeiling.Click

        Select Case chkBestPerfCeiling.Checked

            Case False
                CS_Best_Performance_Ceiling = toggled.toggledDown
            Case True
                CS_Best_Performance_Ceiling = toggled.toggledUp
        End Select

        ' The caption is refreshed from the stored field, so the text follows the toggled value
        ' just written.
        Call setBestPerfCeilingText(CS_Best_Performance_Ceiling)

    End Sub

    ''' <summary>
    ''' Only the two toggled members change the caption; any other integer falls through both cases
    ''' and leaves the current text as it is.
    ''' </summary>
    Private Sub setBestPerfCeilingText(ByVal intCeiling As Integer)

        Select Case intCeiling
            Case toggled.toggledDown 'do not use best climb altitude
                chkBestPerfCeiling.Text = "Use Maximum Service Ceilings"
            Case toggled.toggledUp 'use best

                chkBestPerfCeiling.Text = "Use Maximum Speed Altitudes for Ceilings"

        End Select

    End Sub

    ''' <summary>
    ''' Same Click pattern: unchecked stores toggledDown and checked stores toggledUp, with no
    ''' caption to update.
    ''' </summary>
    Private Sub chkHumanReconSupply_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHumanReconSupply.Click

        Select Case chkHumanReconSupply.Checked

            Case False
                CS_Human_Recon_Supply_Flights = toggled.toggledDown
            Case True
                CS_Human_Recon_Supply_Flights = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Only the field is updated; nothing else on the form reacts to this box here.
    ''' </summary>
    Private Sub chkDelayedFlights_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDelayedFlights.Click

        Select Case chkDelayedFlights.Checked

            Case False
                CS_Delayed_Flights = toggled.toggledDown
            Case True
                CS_Delayed_Flights = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' NumericUpDown.Value is a Decimal with no clamping here, so the allowed range is whatever
    ''' Minimum and Maximum the control has.
    ''' </summary>
    Private Sub numMissionLength_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numMissionLength.ValueChanged

        CS_Mission_Length = numMissionLength.Value

    End Sub

#Region "Mission Duration"

    ''' <summary>
    ''' Refresh forces the label to repaint at once rather than waiting for the message loop, so the
    ''' text keeps up while the scrollbar is being dragged.
    ''' </summary>
    Private Sub setTextDurationGroundAllied(ByVal intval As Integer)

        txtDurationGroundAllied.Text = "Maximum planned duration of Allied ground/sea missions = " & intval & " minutes"
        txtDurationGroundAllied.Refresh()

    End Sub

    Private Sub setTextDurationAirAllied(ByVal intval As Integer)

        txtDurationAirAllied.Text = "Maximum planned duration of Allied air missions = " & intval & " minutes"
        txtDurationAirAllied.Refresh()

    End Sub

    ''' <summary>
    ''' Clamps to 10..1440, so 5 becomes 10, 2000 becomes 1440 and 90 stays 90. The caption and the
    ''' field both take the same clamped intval, so they cannot disagree.
    ''' </summary>
    Private Sub scrollDurationGroundAllied_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollGroundDurationAllied.ValueChanged
        'values are 10 to 1440 minutes (one day)

        Dim intval As Integer = Min(1440, Max(10, scrollGroundDurationAllied.Value))

        Call setTextDurationGroundAllied(intval)
        CS_Duration_Ground_Allied = intval

    End Sub

    ''' <summary>
    ''' Same 10..1440 clamp as the ground duration; the caption is written before the field, but
    ''' both use intval.
    ''' </summary>
    Private Sub scrollDurationAirAllied_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollAirDurationAllied.ValueChanged
        'values are 10 to 1440 minutes (one day)

        Dim intval As Integer = Min(1440, Max(10, scrollAirDurationAllied.Value))

        Call setTextDurationAirAllied(intval)
        CS_Duration_Air_Allied = intval

    End Sub

    ''' <summary>
    ''' Mirrors the Allied ground caption for the Axis side, with an immediate repaint.
    ''' </summary>
    Private Sub setTextDurationGroundAxis(ByVal intval As Integer)

        txtDurationGroundAxis.Text = "Maximum planned duration of Axis ground/sea missions = " & intval & " minutes"
        txtDurationGroundAxis.Refresh()

    End Sub

    Private Sub setTextDurationAirAxis(ByVal intval As Integer)

        txtDurationAirAxis.Text = "Maximum planned duration of Axis air missions = " & intval & " minutes"
        txtDurationAirAxis.Refresh()

    End Sub

    ''' <summary>
    ''' Axis ground duration, clamped to 10..1440 in the same way as the Allied handlers.
    ''' </summary>
    Private Sub scrollDurationGroundAxis_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollGroundDurationAxis.ValueChanged
        'values are 10 to 1440 minutes (one day)

        Dim intval As Integer = Min(1440, Max(10, scrollGroundDurationAxis.Value))

        Call setTextDurationGroundAxis(intval)
        CS_Duration_Ground_Axis = intval

    End Sub

    ''' <summary>
    ''' Axis air duration, with the same clamp and the same caption-then-field order.
    ''' </summary>
    Private Sub scrollDurationAirAxis_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollAirDurationAxis.ValueChanged
        'values are 10 to 1440 minutes (one day)

        Dim intval As Integer = Min(1440, Max(10, scrollAirDurationAxis.Value))

        Call setTextDurationAirAxis(intval)
        CS_Duration_Air_Axis = intval

    End Sub

#End Region

#Region "Idle Consumption"

    ''' <summary>
    ''' The idle rates are kept in tenths of a percent, so the clamp to 0..1000 covers 0% to 100%.
    ''' The field is stored first and its value is handed to the caption helper.
    ''' </summary>
    Private Sub scrollIdleAircraftUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleAircraftUse.ValueChanged

        CS_Idle_Aircraft_Use = Min(1000, Max(0, scrollIdleAircraftUse.Value))
        setTextIdleAircraftUse(CS_Idle_Aircraft_Use)

    End Sub

    ''' <summary>
    ''' The / operator gives a Double, so a stored 25 is shown as 2.5% rather than being cut down to
    ''' 2; 1000 is shown as 100.
    ''' </summary>
    Private Sub setTextIdleAircraftUse(ByVal intval As Integer)

        txtIdleAircraft.Text = "Idle Aircraft Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleAircraft.Refresh()

    End Sub

    ''' <summary>
    ''' Armour rate, stored in tenths of a percent and clamped to 0..1000 like the aircraft rate.
    ''' </summary>
    Private Sub scrollIdleArmourUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleArmourUse.ValueChanged

        CS_Idle_Armour_Use = Min(1000, Max(0, scrollIdleArmourUse.Value))
        setTextIdleArmourUse(CS_Idle_Armour_Use)

    End Sub

    Private Sub setTextIdleArmourUse(ByVal intval As Integer)

        txtIdleArmour.Text = "Idle Armour Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleArmour.Refresh()

    End Sub

    ''' <summary>
    ''' Artillery rate, with the same 0..1000 clamp in tenths of a percent.
    ''' </summary>
    Private Sub scrollIdleArtilleryUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleArtilleryUse.ValueChanged

        CS_Idle_Artillery_Use = Min(1000, Max(0, scrollIdleArtilleryUse.Value))
        setTextIdleArtilleryUse(CS_Idle_Artillery_Use)

    End Sub

    Private Sub setTextIdleArtilleryUse(ByVal intval As Integer)

        txtIdleArtillery.Text = "Idle Artillery Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleArtillery.Refresh()

    End Sub

    ''' <summary>
    ''' Engineer rate; a scrollbar value of 7 is stored as 7 and displayed as 0.7%.
    ''' </summary>
    Private Sub scrollIdleEngineerUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleEngineerUse.ValueChanged

        CS_Idle_Engineer_Use = Min(1000, Max(0, scrollIdleEngineerUse.Value))
        setTextIdleEngineerUse(CS_Idle_Engineer_Use)

    End Sub

    Private Sub setTextIdleEngineerUse(ByVal intval As Integer)

        txtIdleEngineer.Text = "Idle Engineer Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleEngineer.Refresh()

    End Sub

    ''' <summary>
    ''' The handler name says Shipping but it is wired to scrollIdleShipUse; the value goes to
    ''' CS_Idle_Shipping_Use.
    ''' </summary>
    Private Sub scrollIdleShippingUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleShipUse.ValueChanged

        CS_Idle_Shipping_Use = Min(1000, Max(0, scrollIdleShipUse.Value))
        setTextIdleShippingUse(CS_Idle_Shipping_Use)

    End Sub

    Private Sub setTextIdleShippingUse(ByVal intval As Integer)

        txtIdleShipping.Text = "Idle Shipping Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleShipping.Refresh()

    End Sub

    ''' <summary>
    ''' Vehicle rate, with the same clamp and the same tenths-of-a-percent display.
    ''' </summary>
    Private Sub scrollIdleVehicleUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollIdleVehicleUse.ValueChanged

        CS_Idle_Vehicle_Use = Min(1000, Max(0, scrollIdleVehicleUse.Value))
        setTextIdleVehicleUse(CS_Idle_Vehicle_Use)

    End Sub

    Private Sub setTextIdleVehicleUse(ByVal intval As Integer)

        txtIdleVehicle.Text = "Idle Vehicle Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleVehicle.Refresh()

    End Sub

    ''' <summary>
    ''' Default rate, wired to scrollDefaultIdleUse and using the same 0..1000 range.
    ''' </summary>
    Private Sub scrollIdleDefaultUse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollDefaultIdleUse.ValueChanged

        CS_Idle_Default_Use = Min(1000, Max(0, scrollDefaultIdleUse.Value))
        setTextIdleDefaultUse(CS_Idle_Default_Use)

    End Sub

    Private Sub setTextIdleDefaultUse(ByVal intval As Integer)

        txtIdleDefault.Text = "Idle Default Consumption Rate: " & intval / 10 & "% of fuel capacity per mission."
        txtIdleDefault.Refresh()

    End Sub

#End Region

    ''' <summary>
    ''' Click-driven toggle: only user clicks update CS_Heavy_Rail_Freight, not code that sets
    ''' Checked directly.
    ''' </summary>
    Private Sub chkHeavyRailFreight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHeavyRailFreight.Click

        Select Case chkHeavyRailFreight.Checked

            Case False
                CS_Heavy_Rail_Freight = toggled.toggledDown
            Case True
                CS_Heavy_Rail_Freight = toggled.toggledUp
        End Select

    End Sub

    ''' <summary>
    ''' Stores toggledUp or toggledDown for CS_HSFX_Mod based on the post-click Checked state.
    ''' </summary>
    Private Sub chkHSFX_Mod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHSFX_Mod.Click

        Select Case chkHSFX_Mod.Checked

            Case False
                CS_HSFX_Mod = toggled.toggledDown
            Case True
                CS_HSFX_Mod = toggled.toggledUp

        End Select
    End Sub

    ''' <summary>
    ''' Same two-state mapping, applied to CS_Furniture.
    ''' </summary>
    Private Sub chkFurniture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFurniture.Click

        Select Case chkFurniture.Checked

            Case False
                CS_Furniture = toggled.toggledDown
            Case True
                CS_Furniture = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Same two-state mapping, applied to CS_CCCI_Restriction.
    ''' </summary>
    Private Sub chkCCCIRestriction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCCCIRestriction.Click

        Select Case chkCCCIRestriction.Checked

            Case False
                CS_CCCI_Restriction = toggled.toggledDown
            Case True
                CS_CCCI_Restriction = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Stores the NumericUpDown value without any range check; bounds come only from the control.
    ''' </summary>
    Private Sub numHostX_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles numHostX.ValueChanged

        CS_Host_X = numHostX.Value

    End Sub

    ''' <summary>
    ''' Stored the same way as the X value, unclamped and implicitly converted.
    ''' </summary>
    Private Sub numHostY_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles numHostY.ValueChanged

        CS_Host_Y = numHostY.Value

    End Sub

#Region "Radar"

    ''' <summary>
    ''' The field must be written before enableRadarSettings runs, because that method reads
    ''' CS_Radar rather than the checkbox.
    ''' </summary>
    Private Sub chkRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRadar.Click

        Select Case chkRadar.Checked

            Case False
                CS_Radar = toggled.toggledDown
            Case True
                CS_Radar = toggled.toggledUp

        End Select

        enableRadarSettings()

    End Sub

    ''' <summary>
    ''' Only the field changes here; whether this box can be clicked at all is decided by
    ''' enableRadarSettings.
    ''' </summary>
    Private Sub chkAlliedGroundRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlliedGroundRadar.Click

        Select Case chkAlliedGroundRadar.Checked

            Case False
                CS_Radar_Ground_Allied = toggled.toggledDown
            Case True
                CS_Radar_Ground_Allied = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Allied ship radar flag, stored the same way as the ground flag.
    ''' </summary>
    Private Sub chkAlliedShipRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlliedShipRadar.Click

        Select Case chkAlliedShipRadar.Checked

            Case False
                CS_Radar_Ship_Allied = toggled.toggledDown
            Case True
                CS_Radar_Ship_Allied = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Handles chkAlliedIFF and stores its state in CS_Radar_IFF_Allied.
    ''' </summary>
    Private Sub chkAlliedIFFRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlliedIFF.Click

        Select Case chkAlliedIFF.Checked

            Case False
                CS_Radar_IFF_Allied = toggled.toggledDown
            Case True
                CS_Radar_IFF_Allied = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Axis ground radar flag, set on click like its Allied counterpart.
    ''' </summary>
    Private Sub chkAxisGroundRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAxisGroundRadar.Click

        Select Case chkAxisGroundRadar.Checked

            Case False
                CS_Radar_Ground_Axis = toggled.toggledDown
            Case True
                CS_Radar_Ground_Axis = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Axis ship radar flag, following the same Click mapping.
    ''' </summary>
    Private Sub chkAxisShipRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAxisShipRadar.Click

        Select Case chkAxisShipRadar.Checked

            Case False
                CS_Radar_Ship_Axis = toggled.toggledDown
            Case True
                CS_Radar_Ship_Axis = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Handles chkAxisIFF and stores its state in CS_Radar_IFF_Axis.
    ''' </summary>
    Private Sub chkAxisIFFRadar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAxisIFF.Click

        Select Case chkAxisIFF.Checked

            Case False
                CS_Radar_IFF_Axis = toggled.toggledDown
            Case True
                CS_Radar_IFF_Axis = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Changes only the Enabled state of the six side-specific boxes; their Checked values and
    ''' CS_Radar_* fields are kept as they were when radar is turned off. A CS_Radar value other
    ''' than the two toggled members leaves the boxes unchanged.
    ''' </summary>
    Private Sub enableRadarSettings()

        Select Case CS_Radar

            Case toggled.toggledDown
                chkAlliedGroundRadar.Enabled = False
                chkAlliedShipRadar.Enabled = False
                chkAlliedIFF.Enabled = False
                chkAxisGroundRadar.Enabled = False
                chkAxisShipRadar.Enabled = False
                chkAxisIFF.Enabled = False
            Case toggled.toggledUp
                chkAlliedGroundRadar.Enabled = True
                chkAlliedShipRadar.Enabled = True
                chkAlliedIFF.Enabled = True
                chkAxisGroundRadar.Enabled = True
                chkAxisShipRadar.Enabled = True
                chkAxisIFF.Enabled = True

        End Select

    End Sub

#End Region


    ''' <summary>
    ''' The lower bound is 1, not 0, so a scrollbar at 0 is stored and shown as 1% and the upper
    ''' bound caps at 100.
    ''' </summary>
    Private Sub scrollRunwayLights_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollRunwayLights.ValueChanged

        CS_Runway_Lights = Max(1, Min(100, scrollRunwayLights.Value))
        setRunwayLightsText(CS_Runway_Lights)

    End Sub

    ''' <summary>
    ''' Shows the stored percentage as is; no Refresh is called, unlike the duration and idle
    ''' captions.
    ''' </summary>
    Private Sub setRunwayLightsText(ByVal intRunwayLights As Integer)

        lblRunwayLights.Text = "Airbase Load Reduction : Deploy " & intRunwayLights & "% of runway lights"

    End Sub

    ''' <summary>
    ''' Two-state mapping for CS_Ace_Charisma, updated only on click.
    ''' </summary>
    Private Sub chkAceCharisma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAceCharisma.Click

        Select Case chkAceCharisma.Checked

            Case False
                CS_Ace_Charisma = toggled.toggledDown
            Case True
                CS_Ace_Charisma = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Two-state mapping for CS_Create_Supply_Points, updated only on click.
    ''' </summary>
    Private Sub chkCreateSupplyPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCreateSupplyPoints.Click

        Select Case chkCreateSupplyPoints.Checked

            Case False
                CS_Create_Supply_Points = toggled.toggledDown
            Case True
                CS_Create_Supply_Points = toggled.toggledUp

        End Select

    End Sub

#Region "Enemy Proximity"

    ''' <summary>
    ''' Clamps to 0..10000 metres, so 12000 is stored as 10000; the caption is then written from the
    ''' stored field.
    ''' </summary>
    Private Sub scrollEnemyProximity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollEnemyProximity.ValueChanged

        CS_Enemy_Proximity = Min(10000, Max(0, scrollEnemyProximity.Value))
        setTextEnemyProximity(CS_Enemy_Proximity)

    End Sub

    ''' <summary>
    ''' Repaints at once so the distance text follows the scrollbar while it is dragged.
    ''' </summary>
    Private Sub setTextEnemyProximity(ByVal intval As Integer)

        lblEnemyProximity.Text = "Minimum Enemy Proximity for Relocation " & intval & " metres."
        lblEnemyProximity.Refresh()

    End Sub

#End Region

    ''' <summary>
    ''' Two-state mapping for CS_Landing_Penalties, run only on user clicks.
    ''' </summary>
    Private Sub chkLandingPenalties_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLandingPenalties.Click

        Select Case chkLandingPenalties.Checked

            Case False
                CS_Landing_Penalties = toggled.toggledDown
            Case True
                CS_Landing_Penalties = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Allied production lock, stored separately from the Axis lock below.
    ''' </summary>
    Private Sub chkLockProductionAllied_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLockProductionAllied.Click

        Select Case chkLockProductionAllied.Checked

            Case False
                CS_Lock_Production_Allied = toggled.toggledDown
            Case True
                CS_Lock_Production_Allied = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Axis production lock; it does not affect the Allied field or box.
    ''' </summary>
    Private Sub chkLockProductionAxis_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLockProductionAxis.Click

        Select Case chkLockProductionAxis.Checked

            Case False
                CS_Lock_Production_Axis = toggled.toggledDown
            Case True
                CS_Lock_Production_Axis = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Two-state mapping for CS_Lock_Dissolve.
    ''' </summary>
    Private Sub chkLockDissolve_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLockDissolve.Click

        Select Case chkLockDissolve.Checked

            Case False
                CS_Lock_Dissolve = toggled.toggledDown
            Case True
                CS_Lock_Dissolve = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Two-state mapping for CS_Forward_Supply.
    ''' </summary>
    Private Sub chkForwardSupply_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkForwardSupply.Click

        Select Case chkForwardSupply.Checked

            Case False
                CS_Forward_Supply = toggled.toggledDown
            Case True
                CS_Forward_Supply = toggled.toggledUp

        End Select

    End Sub

    ''' <summary>
    ''' Two-state mapping for CS_Coop_Mod_Slot, following the same Click pattern as the other
    ''' toggles.
    ''' </summary>
    Private Sub chkCoopModSlot_ClickByVal(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCoopModSlot.Click

        Select Case chkCoopModSlot.Checked

            Case False
                CS_Coop_Mod_Slot = toggled.toggledDown
            Case True
                CS_Coop_Mod_Slot = toggled.toggledUp

        End Select

    End Sub

End Class
