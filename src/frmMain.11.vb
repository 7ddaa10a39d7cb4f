' Event handlers for the campaign-settings controls on the main form. Each scrollbar, checkbox,
' combo or domain handler turns its control's value into a CS_ setting, usually clamped to a fixed
' range. It then calls a matching set...Text helper that rebuilds the label from the stored value,
' not from the raw control value. A set of Select Case functions converts between internal
' aircraft and alignment codes and their verbose display strings. When no case matches, those
' functions return Nothing, the default for String. The factory production checkbox shows or hides
' the production controls as a group, and the recon labels depend on each other because every
' class label embeds the global decay rate.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Maps the combo's index straight onto CS_CGM_Other_Axis for indices 0 to 3. SelectedIndex is
    ''' -1 when nothing is selected, and that case, like any index above 3, falls back to 0.
    ''' </summary>
    Private Sub comboCGMOtherAxis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCGMOtherAxis.SelectedIndexChanged
        Dim intI As Integer = comboCGMOtherAxis.SelectedIndex

        If intI = 0 Then
            CS_CGM_Other_Axis = 0
        ElseIf intI = 1 Then
            CS_CGM_Other_Axis = 1
        ElseIf intI = 2 Then
            CS_CGM_Other_Axis = 2
        ElseIf intI = 3 Then
            CS_CGM_Other_Axis = 3
        Else
            CS_CGM_Other_Axis = 0
        End If

    End Sub

    ''' <summary>
    ''' Refresh repaints the label at once rather than waiting for the next paint cycle, so the
    ''' number keeps pace while the scrollbar is dragged.
    ''' </summary>
    Private Sub setCGMMaxWPTextAllied(ByVal intMaxWP As Integer)
        lblCGMMaxWPAllied.Text = "Maximum number of FMB waypoints per Allied platoon = " & intMaxWP
        lblCGMMaxWPAllied.Refresh()
    End Sub

    ''' <summary>
    ''' Axis counterpart of setCGMMaxWPTextAllied; it refreshes immediately for the same reason.
    ''' </summary>
    Private Sub setCGMMaxWPTextAxis(ByVal intMaxWP As Integer)
        lblCGMMaxWPAxis.Text = "Maximum number of FMB waypoints per Axis platoon = " & intMaxWP
        lblCGMMaxWPAxis.Refresh()
    End Sub

    Private Sub scrollCGMMaxWPAllied_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollCGMMaxWPAllied.ValueChanged
        Dim intMaxWP As Integer
        ' Clamps to 10..100 before storing, so a raw value of 5 becomes 10 and 150 becomes 100.
        ' The clamped value is not written back to the scrollbar, so the bar can sit outside the
        ' range shown in the label.
        intMaxWP = System.Math.Min(100, System.Math.Max(10, scrollCGMMaxWPAllied.Value))
        setCGMMaxWPTextAllied(intMaxWP)
        CS_CGM_Maximum_Waypoints_Allied = intMaxWP
    End Sub

    Private Sub scrollCGMMaxWPAxis_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollCGMMaxWPAxis.ValueChanged
        Dim intMaxWP As Integer
        ' Same 10..100 clamp as the Allied handler; it stores only to
        ' CS_CGM_Maximum_Waypoints_Axis.
        intMaxWP = System.Math.Min(100, System.Math.Max(10, scrollCGMMaxWPAxis.Value))
        setCGMMaxWPTextAxis(intMaxWP)
        CS_CGM_Maximum_Waypoints_Axis = intMaxWP
    End Sub

    Private Sub chkFactoryProduction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFactoryProduction.Click

        ' While lockAllEvenement is True the click is ignored entirely, so neither
        ' CS_Factory_Production nor any control visibility changes.
        If lockAllEvenement = True Then
            Exit Sub
        End If

        If chkFactoryProduction.Checked Then

            ' Checking enables production (1) and reveals the mode, group and per-side rate
            ' controls.
            CS_Factory_Production = 1

            chkFactoryProductionGroups.Visible = True
            scrollFactoryProductionMode.Visible = True
            txtProductionMode.Visible = True

            scrollAlliedFactoryProduction.Visible = True
            ' Each label is rebuilt from its scrollbar's current value as it becomes visible, so
            ' it matches the bar even if the value changed while hidden.
            setFactoryProductionText(HOST_ALIGNMENT_Allied, scrollAlliedFactoryProduction.Value)
            txtAlliedFactoryProduction.Visible = True

            scrollAxisFactoryProduction.Visible = True
            setFactoryProductionText(HOST_ALIGNMENT_Axis, scrollAxisFactoryProduction.Value)
            txtAxisFactoryProduction.Visible = True

            ' The supply production controls appear only when fuel consumption tracking is 1; any
            ' other value keeps them hidden even with production on.
            If CS_Track_Fuel_Consumption = 1 Then
                scrollAlliedSupplyProduction.Visible = True
                txtAlliedSupplyProductionRate.Visible = True
                scrollAxisSupplyProduction.Visible = True
                txtAxisSupplyProductionRate.Visible = True
            Else
                scrollAlliedSupplyProduction.Visible = False
                txtAlliedSupplyProductionRate.Visible = False
                scrollAxisSupplyProduction.Visible = False
                txtAxisSupplyProductionRate.Visible = False
            End If

        ElseIf chkFactoryProduction.Checked = False Then
            ' Unchecking hides every production control, including the supply ones, whatever the
            ' fuel tracking setting is.
            CS_Factory_Production = 0

            chkFactoryProductionGroups.Visible = False
            scrollFactoryProductionMode.Visible = False
            txtProductionMode.Visible = False

            scrollAlliedFactoryProduction.Visible = False
            txtAlliedFactoryProduction.Visible = False
            scrollAlliedSupplyProduction.Visible = False
            txtAlliedSupplyProductionRate.Visible = False

            scrollAxisFactoryProduction.Visible = False
            txtAxisFactoryProduction.Visible = False
            scrollAxisSupplyProduction.Visible = False
            txtAxisSupplyProductionRate.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Any alignment other than HOST_ALIGNMENT_Allied writes the Axis label, so an unrecognised
    ''' string updates the Axis text.
    ''' </summary>
    Private Sub setFactoryProductionText(ByVal strAlignment As String, ByVal intProductionRate As Integer)
        If strAlignment = HOST_ALIGNMENT_Allied Then
            txtAlliedFactoryProduction.Text = "... " & strAlignment & " Production Rate = " & intProductionRate & " points"
        Else
            txtAxisFactoryProduction.Text = "... " & strAlignment & " Production Rate = " & intProductionRate & " points"
        End If
    End Sub

    Private Sub scrollAlliedFactoryProduction_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedFactoryProduction.ValueChanged
        ' Clamps to 0..500 and writes the result back to the scrollbar. A changed Value raises
        ' ValueChanged again once, and that second pass finds the value already in range and
        ' stops. Only the clamped value reaches CS_Factory_Production_Rate_Allied and the label.
        scrollAlliedFactoryProduction.Value = System.Math.Max(System.Math.Min(scrollAlliedFactoryProduction.Value, 500), 0)
        CS_Factory_Production_Rate_Allied = scrollAlliedFactoryProduction.Value
        setFactoryProductionText(HOST_ALIGNMENT_Allied, scrollAlliedFactoryProduction.Value)
    End Sub

    Private Sub scrollAxisFactoryProduction_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisFactoryProduction.ValueChanged
        ' Axis version of the write-back clamp; it re-enters at most once, as the Allied handler
        ' does.
        scrollAxisFactoryProduction.Value = System.Math.Max(System.Math.Min(scrollAxisFactoryProduction.Value, 500), 0)
        CS_Factory_Production_Rate_Axis = scrollAxisFactoryProduction.Value
        setFactoryProductionText(HOST_ALIGNMENT_Axis, scrollAxisFactoryProduction.Value)
    End Sub

    Private Sub chkFactoryProductionGroups_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFactoryProductionGroups.CheckedChanged
        ' Stores the checkbox as 1 or 0. It reacts to CheckedChanged, so programmatic changes also
        ' update the setting.
        If chkFactoryProductionGroups.Checked = True Then
            CS_Factory_Production_Groups = 1
        Else
            CS_Factory_Production_Groups = 0
        End If
    End Sub

    Private Sub domainHostAircraft_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles domainHostAircraft.SelectedItemChanged
        ' SelectedItem is an Object and is passed as a String under Option Strict Off. An item
        ' that matches no verbose name stores Nothing in CS_Host_Aircraft.
        CS_Host_Aircraft = HostAircraftFromVerbose(domainHostAircraft.SelectedItem)
    End Sub

    Private Sub domainHostAlignment_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles domainHostAlignment.SelectedItemChanged
        ' An unmatched verbose alignment leaves CS_Host_Alignment as Nothing, since
        ' AlignmentFromVerboseAlignment assigns no result in that case.
        CS_Host_Alignment = AlignmentFromVerboseAlignment(domainHostAlignment.SelectedItem)
    End Sub

    ''' <summary>
    ''' Translates each of seven verbose aircraft names to its host aircraft code and is the inverse
    ''' of VerboseAircraftFromHost. The empty Case Else leaves the result unassigned, so unknown
    ''' text yields Nothing.
    ''' </summary>
    Function HostAircraftFromVerbose(ByVal strVerbose As String) As String

        Select Case strVerbose
            Case HOST_AIRCRAFT_VERBOSE_109Z

                HostAircraftFromVerbose = HOST_AIRCRAFT_109Z
            Case HOST_AIRCRAFT_VERBOSE_P11

                HostAircraftFromVerbose = HOST_AIRCRAFT_P11
            Case HOST_AIRCRAFT_VERBOSE_Nate

                HostAircraftFromVerbose = HOST_AIRCRAFT_Nate
            Case HOST_AIRCRAFT_VERBOSE_Yak

                HostAircraftFromVerbose = HOST_AIRCRAFT_Yak
            Case HOST_AIRCRAFT_VERBOSE_Rufe

                HostAircraftFromVerbose = HOST_AIRCRAFT_Rufe
            Case HOST_AIRCRAFT_VERBOSE_Radar

                HostAircraftFromVerbose = HOST_AIRCRAFT_Radar
            Case HOST_AIRCRAFT_VERBOSE_Radar_Late

                HostAircraftFromVerbose = HOST_AIRCRAFT_Radar_Late

            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Reverse mapping from the seven host aircraft codes to their verbose names. An unknown code
    ''' returns Nothing rather than raising an error.
    ''' </summary>
    Function VerboseAircraftFromHost(ByVal strHost As String) As String

        Select Case strHost
            Case HOST_AIRCRAFT_109Z

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_109Z
            Case HOST_AIRCRAFT_P11

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_P11
            Case HOST_AIRCRAFT_Nate

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_Nate
            Case HOST_AIRCRAFT_Yak

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_Yak
            Case HOST_AIRCRAFT_Rufe

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_Rufe
            Case HOST_AIRCRAFT_Radar

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_Radar
            Case HOST_AIRCRAFT_Radar_Late

                VerboseAircraftFromHost = HOST_AIRCRAFT_VERBOSE_Radar_Late

            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Turns the two internal alignment codes into their verbose display forms; anything else
    ''' returns Nothing.
    ''' </summary>
    Function VerboseAlignmentFromAlignment(ByVal strAlignment As String) As String
        Select Case strAlignment
            Case HOST_ALIGNMENT_Allied
                VerboseAlignmentFromAlignment = HOST_ALIGNMENT_VERBOSE_Allied
            Case HOST_ALIGNMENT_Axis
                VerboseAlignmentFromAlignment = HOST_ALIGNMENT_VERBOSE_Axis
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Inverse of VerboseAlignmentFromAlignment, used by the alignment domain control handler to
    ''' store the internal code.
    ''' </summary>
    Function AlignmentFromVerboseAlignment(ByVal strVerboseAlignment As String) As String
        Select Case strVerboseAlignment
            Case HOST_ALIGNMENT_VERBOSE_Allied
                AlignmentFromVerboseAlignment = HOST_ALIGNMENT_Allied
            Case HOST_ALIGNMENT_VERBOSE_Axis
                AlignmentFromVerboseAlignment = HOST_ALIGNMENT_Axis
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Picks the flight constant for an alignment; any alignment other than Allied or Axis returns
    ''' Nothing.
    ''' </summary>
    Function FlightFromAlignment(ByVal strAlignment As String) As String
        Select Case strAlignment
            Case HOST_ALIGNMENT_Allied
                FlightFromAlignment = HOST_FLIGHT_Allied
            Case HOST_ALIGNMENT_Axis
                FlightFromAlignment = HOST_FLIGHT_Axis
            Case Else
        End Select
    End Function


    Private Sub scrollAircraftBreakdownAllied_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAircraftBreakdownAllied.ValueChanged
        ' Breakdown rate is a percentage clamped to 0..100. The clamped value, not the scrollbar
        ' value, feeds the label.
        CS_Aircraft_Breakdown_Rate_Allied = System.Math.Max(0, System.Math.Min(scrollAircraftBreakdownAllied.Value, 100))
        setAircraftBreakdownText(HOST_ALIGNMENT_Allied, CS_Aircraft_Breakdown_Rate_Allied)
    End Sub

    Private Sub scrollAircraftBreakdownAxis_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAircraftBreakdownAxis.ValueChanged
        CS_Aircraft_Breakdown_Rate_Axis = System.Math.Max(0, System.Math.Min(scrollAircraftBreakdownAxis.Value, 100))
        setAircraftBreakdownText(HOST_ALIGNMENT_Axis, CS_Aircraft_Breakdown_Rate_Axis)
    End Sub

    ''' <summary>
    ''' Only the two known alignments update a label; any other string leaves both labels untouched.
    ''' </summary>
    Private Sub setAircraftBreakdownText(ByVal strAlignment As String, ByVal intRate As Integer)
        Select Case strAlignment
            Case HOST_ALIGNMENT_Allied
                lblAircraftBreakdownRateAllied.Text = "Allied aircraft breakdown rate = " & intRate & "%"
            Case HOST_ALIGNMENT_Axis
                lblAircraftBreakdownRateAxis.Text = "Axis aircraft breakdown rate = " & intRate & "%"
        End Select
    End Sub


    Private Sub scrollAlliedFlightFuelLimit_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedFlightFuelLimit.ValueChanged
        ' Fuel limit is stored as a step from 0 to 9 rather than a percentage.
        CS_Flight_Fuel_Limit_Allied = System.Math.Max(0, System.Math.Min(scrollAlliedFlightFuelLimit.Value, 9))
        setFlightFuelLimitText(HOST_ALIGNMENT_Allied, CS_Flight_Fuel_Limit_Allied)
    End Sub

    Private Sub scrollAxisFlightFuelLimit_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisFlightFuelLimit.ValueChanged
        CS_Flight_Fuel_Limit_Axis = System.Math.Max(0, System.Math.Min(scrollAxisFlightFuelLimit.Value, 9))
        setFlightFuelLimitText(HOST_ALIGNMENT_Axis, CS_Flight_Fuel_Limit_Axis)
    End Sub

    Private Sub setFlightFuelLimitText(ByVal strAlignment As String, ByVal intLimit As Integer)
        Select Case strAlignment
            Case HOST_ALIGNMENT_Allied
                ' Step n is shown as (n+1)*10 percent, so 0 reads 10% and 9 reads 100%; the label
                ' never shows 0%.
                lblAlliedFlightFuelLimit.Text = "Allied flight internal fuel limit = " & (intLimit + 1) * 10 & "%"
            Case HOST_ALIGNMENT_Axis
                lblAxisFlightFuelLimit.Text = "Axis flight internal fuel limit = " & (intLimit + 1) * 10 & "%"
        End Select
    End Sub

    Private Sub scrollFrontLines_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollFrontLines.ValueChanged

        ' Clamps to the three front line modes 0..2, matching the three texts in
        ' setFrontLinesText.
        CS_Front_Lines = System.Math.Max(0, System.Math.Min(2, scrollFrontLines.Value))
        setFrontLinesText(CS_Front_Lines)

    End Sub

    Private Sub setFrontLinesText(ByVal intFrontLine As Integer)

        ' Values outside 0..2 leave the label's previous text in place.
        Select Case intFrontLine
            Case 0
                lblFrontLines.Text = "Front Lines: No front lines drawn."
            Case 1
                lblFrontLines.Text = "Front Lines: Front lines drawn only from strategic control."
            Case 2
                lblFrontLines.Text = "Front Lines: Front lines drawn from strategic and military control."
        End Select

    End Sub

    Private Sub scrollGlobalReconDecay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollGlobalReconDecay.ValueChanged

        ' Global decay rate is clamped to 0..100 percent per mission.
        CS_Global_Recon_Decay_Rate = System.Math.Max(0, System.Math.Min(100, scrollGlobalReconDecay.Value))
        setGlobalReconDecayText(CS_Global_Recon_Decay_Rate)

    End Sub

    Private Sub setGlobalReconDecayText(ByVal intDecayRate As Integer)

        ' Every class recon label includes the effective decay derived from the global rate, so
        ' all eight are rebuilt here. Without that, they would keep showing the old global rate.
        lblGlobalReconDecay.Text = "Global Recon Decay Rate = " & intDecayRate & "% per mission."
        setReconRateText("A", CS_Recon_Rate_A)
        setReconRateText("E", CS_Recon_Rate_E)
        setReconRateText("I", CS_Recon_Rate_I)
        setReconRateText("P", CS_Recon_Rate_P)
        setReconRateText("R", CS_Recon_Rate_R)
        setReconRateText("S", CS_Recon_Rate_S)
        setReconRateText("T", CS_Recon_Rate_T)
        setReconRateText("V", CS_Recon_Rate_V)

    End Sub

    Private Sub scrollReconA_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconA.ValueChanged
        ' Each class rate is stored in tenths of the global decay multiplier (0..100 means 0.0 to
        ' 10.0 times). The eight handlers differ only in the letter and the variable they use.
        CS_Recon_Rate_A = System.Math.Max(0, System.Math.Min(100, scrollReconA.Value))
        setReconRateText("A", CS_Recon_Rate_A)
    End Sub

    Private Sub scrollReconE_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconE.ValueChanged
        CS_Recon_Rate_E = System.Math.Max(0, System.Math.Min(100, scrollReconE.Value))
        setReconRateText("E", CS_Recon_Rate_E)
    End Sub

    Private Sub scrollReconI_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconI.ValueChanged
        CS_Recon_Rate_I = System.Math.Max(0, System.Math.Min(100, scrollReconI.Value))
        setReconRateText("I", CS_Recon_Rate_I)
    End Sub

    Private Sub scrollReconP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconP.ValueChanged
        CS_Recon_Rate_P = System.Math.Max(0, System.Math.Min(100, scrollReconP.Value))
        setReconRateText("P", CS_Recon_Rate_P)
    End Sub

    Private Sub scrollReconR_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconR.ValueChanged
        CS_Recon_Rate_R = System.Math.Max(0, System.Math.Min(100, scrollReconR.Value))
        setReconRateText("R", CS_Recon_Rate_R)
    End Sub

    Private Sub scrollReconS_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconS.ValueChanged
        CS_Recon_Rate_S = System.Math.Max(0, System.Math.Min(100, scrollReconS.Value))
        setReconRateText("S", CS_Recon_Rate_S)
    End Sub

    Private Sub scrollReconT_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconT.ValueChanged
        CS_Recon_Rate_T = System.Math.Max(0, System.Math.Min(100, scrollReconT.Value))
        setReconRateText("T", CS_Recon_Rate_T)
    End Sub

    Private Sub scrollReconV_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollReconV.ValueChanged
        CS_Recon_Rate_V = System.Math.Max(0, System.Math.Min(100, scrollReconV.Value))
        setReconRateText("V", CS_Recon_Rate_V)
    End Sub

    ''' <summary>
    ''' Builds one class label from the class rate and the current CS_Global_Recon_Decay_Rate, so it
    ''' must run again whenever either value changes.
    ''' </summary>
    Private Sub setReconRateText(ByVal strClass As String, ByVal intRate As Integer)

        Dim strFormat As String
        ' The "##0.0" format always gives one integer digit and one decimal, so rate 5 shows as
        ' 0.5 and rate 15 as 1.5.
        strFormat = "##0.0"
        Dim strDecay As String
        ' Effective decay = global rate * class rate / 10, rounded by CInt and clamped to 0..100.
        ' For example, global 20 with rate 15 gives 30%, and global 40 with rate 50 gives 200,
        ' which is capped to 100. CInt rounds halves to even, so 25*1/10 = 2.5 shows 2 while
        ' 25*3/10 = 7.5 shows 8.
        strDecay = " (" & System.Math.Min(100, System.Math.Max(0, CInt(CDbl(CS_Global_Recon_Decay_Rate) * CDbl(intRate) / 10))) & "% per mission)"

        ' Only the eight class letters A, E, I, P, R, S, T and V update a label; any other letter
        ' does nothing.
        Select Case strClass
            Case "A"
                lblReconA.Text = "Artillery Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "E"
                lblReconE.Text = "Engineer Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "I"
                lblReconI.Text = "Industrial Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "P"
                lblReconP.Text = "Aircraft Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "R"
                lblReconR.Text = "Railway Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "S"
                lblReconS.Text = "Ship Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "T"
                lblReconT.Text = "Armour Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
            Case "V"
                lblReconV.Text = "Vehicle Class Recon Rate = " & Format(intRate / 10, strFormat) & " times global decay rate" & strDecay
        End Select

    End Sub

    Private Sub scrollGlobalFuelConsumptionMultiplier_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollGlobalFuelConsumptionMultiplier.ValueChanged
        Dim strFormat As String

        strFormat = "##0.0"
        CS_Global_Fuel_Consumption_Multiplier = System.Math.Max(0, System.Math.Min(100, scrollGlobalFuelConsumptionMultiplier.Value))
        ' The multiplier is stored in tenths, so a stored 10 reads "1.0 times" and the 0..100
        ' range covers 0.0 to 10.0 times.
        lblGlobalFuelMultiplier.Text = "Global fuel consumption rate (" & Format(CS_Global_Fuel_Consumption_Multiplier / 10, strFormat) & " times the historical consumption rate)"
    End Sub

    Private Sub scrollAlliedFuelReserves_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedFuelReserves.ValueChanged
        ' Off-map reserves are whole litres capped at 10,000,000.
        CS_Initial_Allied_Fuel_Reserves = System.Math.Max(0, System.Math.Min(10000000, scrollAlliedFuelReserves.Value))
        lblAlliedFuelReserves.Text = "Initial Allied Fuel Reserves = " & CS_Initial_Allied_Fuel_Reserves & " litres (held off-map)"
    End Sub

    Private Sub scrollAxisFuelReserves_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisFuelReserves.ValueChanged
        CS_Initial_Axis_Fuel_Reserves = System.Math.Max(0, System.Math.Min(10000000, scrollAxisFuelReserves.Value))
        lblAxisFuelReserves.Text = "Initial Axis Fuel Reserves = " & CS_Initial_Axis_Fuel_Reserves & " litres (held off-map)"
    End Sub

    Private Sub scrollAlliedUnitFuelLoad_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedUnitFuelLoad.ValueChanged
        ' Unit fuel load is a plain percentage from 0 to 100, with no tenths scaling, unlike the
        ' infrastructure loads.
        CS_Initial_Allied_Unit_Fuel_Load = System.Math.Max(0, System.Math.Min(100, scrollAlliedUnitFuelLoad.Value))
        lblAlliedFuelLoad.Text = "Initial Allied Unit Fuel Load = " & CS_Initial_Allied_Unit_Fuel_Load & "% of capacity per unit"
    End Sub

    Private Sub scrollAxisUnitFuelLoad_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisUnitFuelLoad.ValueChanged
        CS_Initial_Axis_Unit_Fuel_Load = System.Math.Max(0, System.Math.Min(100, scrollAxisUnitFuelLoad.Value))
        lblAxisFuelLoad.Text = "Initial Axis Unit Fuel Load = " & CS_Initial_Axis_Unit_Fuel_Load & "% of capacity per unit"
    End Sub

    Private Sub scrollAxisInfrastructureLoad_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisInfrastructureLoad.ValueChanged
        ' Infrastructure loads are stored in tenths of a percent, so 0..1000 covers 0.0% to 100.0%
        ' and a stored 625 shows as 62.5%.
        CS_Initial_Axis_Infrastructure_Fuel_Load = System.Math.Max(0, System.Math.Min(1000, scrollAxisInfrastructureLoad.Value))
        lblAxisInfrastructureLoad.Text = "Initial Axis Infrastructure Fuel Load = " & Format(CS_Initial_Axis_Infrastructure_Fuel_Load / 10, "##0.0") & "% of capacity per fuel dump"
    End Sub

    Private Sub scrollAlliedInfrastructureLoad_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedInfrastructureLoad.ValueChanged
        CS_Initial_Allied_Infrastructure_Fuel_Load = System.Math.Max(0, System.Math.Min(1000, scrollAlliedInfrastructureLoad.Value))
        lblAlliedInfrastructureLoad.Text = "Initial Allied Infrastructure Fuel Load = " & Format(CS_Initial_Allied_Infrastructure_Fuel_Load / 10, "##0.0") & "% of capacity per fuel dump"
    End Sub

    Private Sub scrollNeutralInfrastructureLoad_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollNeutralInfrastructureLoad.ValueChanged
        ' Neutral dumps use the same tenths-of-a-percent scale as the Allied and Axis
        ' infrastructure loads.
        CS_Initial_Neutral_Infrastructure_Fuel_Load = System.Math.Max(0, System.Math.Min(1000, scrollNeutralInfrastructureLoad.Value))
        lblNeutralInfrastructureLoad.Text = "Initial Neutral Infrastructure Fuel Load = " & Format(CS_Initial_Neutral_Infrastructure_Fuel_Load / 10, "##0.0") & "% of capacity per fuel dump"
    End Sub

    Private Sub chkInformationals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInformationals.Click
        ' Converts the checkbox to 1 or 0. It is handled on Click, so setting Checked from code
        ' does not update CS_Informationals.
        Select Case chkInformationals.Checked
            Case False
                CS_Informationals = 0
            Case True
                CS_Informationals = 1
        End Select

    End Sub

    Private Sub scrollSupplyUnitWeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollSupplyUnitWeight.ValueChanged
        ' This value is not clamped. The "/" operator produces a fractional result, so a scrollbar
        ' value of 25 stores 2.5 litres per Freight Point.
        CS_Supply_Unit_Weight = (scrollSupplyUnitWeight.Value / 10)
        lblSupplyUnitWeight.Text = "Supply Conversion Factor: " & CS_Supply_Unit_Weight & " litres transported per Freight Point"
    End Sub

    Private Sub DCSBanner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSBanner.Click
        ' Clicking the banner returns the TabCO control to its first tab.
        TabCO.SelectTab(0)
    End Sub

    Private Sub scrollAlliedMorale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedMorale.ValueChanged
        ' Morale is stored straight from the scrollbar with no clamping. The label text comes from
        ' getMoraleText.
        CS_Initial_Allied_Morale = scrollAlliedMorale.Value
        setAlliedMoraleText(CS_Initial_Allied_Morale)
    End Sub

    Private Sub scrollAxisMorale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisMorale.ValueChanged
        CS_Initial_Axis_Morale = scrollAxisMorale.Value
        setAxisMoraleText(CS_Initial_Axis_Morale)
    End Sub

    Private Sub setAlliedMoraleText(ByVal intMorale As Integer)
        lblAlliedMorale.Text = "Initial Allied Unit Morale: " & getMoraleText(intMorale)
    End Sub

    Private Sub setAxisMoraleText(ByVal intMorale As Integer)
        lblAxisMorale.Text = "Initial Axis Unit Morale: " & getMoraleText(intMorale)
    End Sub


    Private Sub chkAllTargets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllTargets.Click
        ' Stores the checkbox as 0 or 1 and then rewrites the checkbox's own caption to describe
        ' that state.
        Select Case chkAllTargets.Checked
            Case False
                CS_All_Targets_Live = 0
            Case True
                CS_All_Targets_Live = 1
        End Select

        setAllTargetsText(CS_All_Targets_Live)

    End Sub

    Private Sub setAllTargetsText(ByVal intAllTargets As Integer)

        ' Values other than 0 and 1 leave the caption as it was.
        Select Case intAllTargets
            Case 0
                chkAllTargets.Text = "Indust. Targets: activated only by GATTACK orders"
            Case 1
                chkAllTargets.Text = "Indust. Targets: activated in ALL locations"
        End Select

    End Sub

    Private Sub scrollFactoryProductionMode_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollFactoryProductionMode.ValueChanged
        ' The mode is stored without clamping; setFactoryProductionModeText has captions only for
        ' 0 to 3.
        CS_Factory_Production_Mode = scrollFactoryProductionMode.Value
        setFactoryProductionModeText(CS_Factory_Production_Mode)
    End Sub

    Private Sub setFactoryProductionModeText(ByVal intMode As Integer)
        ' Out-of-range modes leave txtProductionMode showing its previous caption.
        Select Case intMode
            Case 0
                txtProductionMode.Text = "... Only Producing Materiel in Template"
            Case 1
                txtProductionMode.Text = "... Only Producing Active Materiel"
            Case 2
                txtProductionMode.Text = "... Only Producing Historically Available Materiel"
            Case 3
                txtProductionMode.Text = "... Unrestricted Production of Materiel"
        End Select
    End Sub

    Private Sub scrollAlliedSupplyProduction_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedSupplyProduction.ValueChanged
        ' Only an upper cap of 1000 is applied; the value is in tenths of a percent.
        CS_Supply_Production_Rate_Allied = Math.Min(scrollAlliedSupplyProduction.Value, 1000)
        setAlliedSupplyProductionText(CS_Supply_Production_Rate_Allied)
    End Sub

    Private Sub setAlliedSupplyProductionText(ByVal intValue As Integer)
        ' The "##.0" format has no forced integer digit, so a value of 5 shows as ".5%" and 1000
        ' shows as "100.0%".
        txtAlliedSupplyProductionRate.Text = "... Allied Supply Production Rate = " & Format(intValue / 10, "##.0") & "%"
    End Sub

    Private Sub scrollAxisSupplyProduction_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAxisSupplyProduction.ValueChanged
        ' Axis supply rate uses the same 1000 cap and tenths scale as the Allied rate.
        CS_Supply_Production_Rate_Axis = Math.Min(scrollAxisSupplyProduction.Value, 1000)
        setAxisSupplyProductionText(CS_Supply_Production_Rate_Axis)
    End Sub

    Private Sub setAxisSupplyProductionText(ByVal intValue As Integer)
        txtAxisSupplyProductionRate.Text = "... Axis Supply Production Rate = " & Format(intValue / 10, "##.0") & "%"
    End Sub

    Private Sub scrollAlliedAirMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedAirMax.ValueChanged
        ' Each playability limit is capped at 200 but has no lower clamp. The Allied air, ground
        ' and sea handlers follow the same store-then-label pattern.
        CS_Playability_Air_Allied = Math.Min(200, scrollAlliedAirMax.Value)
        setAlliedAirMaxText(CS_Playability_Air_Allied)
    End Sub

    Private Sub setAlliedAirMaxText(ByVal intValue As Integer)
        txtAlliedAirMax.Text = "Limit of Allied Aircraft Flying per Mission = " & intValue
    End Sub

    Private Sub scrollAlliedGroundMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedGroundMax.ValueChanged
        CS_Playability_Ground_Allied = Math.Min(200, scrollAlliedGroundMax.Value)
        setAlliedGroundMaxText(CS_Playability_Ground_Allied)
    End Sub

    Private Sub setAlliedGroundMaxText(ByVal intValue As Integer)
        txtAlliedGroundMax.Text = "Limit of Allied Platoons Moving per Mission = " & intValue
    End Sub

    Private Sub scrollAlliedSeaMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollAlliedSeaMax.ValueChanged
        ' Flotilla limit follows the same 200 cap as the air and ground limits.
        CS_Playability_Sea_Allied = Math.Min(200, scrollAlliedSeaMax.Value)
        setAlliedSeaMaxText(CS_Playability_Sea_Allied)
    End Sub

    Private Sub setAlliedSeaMaxText(ByVal intValue As Integer)
        txtAlliedSeaMax.Text = "Limit of Allied Flotillas Moving per Mission = " & intValue
    End Sub

End Class
