Imports Microsoft.VisualBasic.ControlChars

Partial Class EditWellForm
    Inherits EditRunEntityForm

    Public WithEvents PlateauEnd_RateLabel As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label27 As Label
    Public WithEvents PlateauEnd_CutLabel As Label
    Public WithEvents gorAtStartFrame As GroupBox
    Public WithEvents gorAtEndLabel As Label
    Public WithEvents wf1_units8 As Label
    Public WithEvents equilFGLRunits As Label
    Public WithEvents wf1_units7 As Label
    Public WithEvents UdfWaterWeightUnitsLabel As Label
    Public WithEvents UdfOilWeightUnitsLabel As Label
    Public WithEvents UdfLiftGasWeightUnitsLabel As Label
    Public WithEvents UdfProdGasWeightUnitsLabel As Label
    Public WithEvents JoinHistoryCumUnitsLabel As Label
    Public WithEvents JoinCumLabel As Label

#Region "Set up form labels"

    Private Sub SetUpReservoirComboBox()
        ' Clearing first lets this run again, after the checkbox changes, without listing names
        ' twice.
        wf1_res.Items.Clear()
        Dim oneRes As Reservoir
        For Each oneRes In MyModelEntity.ParentModel.Reservoirs
            wf1_res.Items.Add(oneRes.Name)
        Next
        wf1_res.Text = GUIWellSegment.ParentReservoir.Name 'no need to se enabled = false
        PResFromReservoirOption.Text = "from Reservoir (" & GUIWellSegment.ParentReservoir.Name & ")"
    End Sub

    Private Sub SetUpParentNodeComboBox()
        wf1_par.Items.Clear()
        ' Base nodes are left out of both lists. When checked, every network in the model is
        ' listed, including the well's own, and a name used in several networks appears once for
        ' each of them.
        If otherNetworkCheck.CheckState = CheckState.Unchecked Then
            Dim oneNode As Node
            For Each oneNode In GUIWellSegment.ParentNetwork.Nodes
                If Not oneNode.NodeTypeIsBase Then wf1_par.Items.Add(oneNode.Name)
            Next
        Else
            Dim otherNetwork As Network
            For Each otherNetwork In MyModelEntity.ParentModel.Networks
                Dim oneNode As Node
                For Each oneNode In otherNetwork.Nodes
                    If Not oneNode.NodeTypeIsBase Then wf1_par.Items.Add(oneNode.Name)
                Next
            Next
        End If
        ' With the box unchecked, only the well's own network is listed, so a parent node from
        ' another network would be shown here without being one of the list items.
        wf1_par.Text = GUIWellSegment.ParentNode.Name
    End Sub

    ''' <summary>
    ''' The caption depends only on the profile type. Types other than Infill and Increment leave
    ''' the box with an empty caption.
    ''' </summary>
    Private Sub UpdateIncrementGroupLabel()
        'The group box is renamed (from "reinstate well" default
        Select Case GUIWellSegment.ProfileType
            Case Well.ProfileTypes.Infill
                IncrementGroupBox.Text = "Take acceleration from"
            Case Well.ProfileTypes.Increment
                IncrementGroupBox.Text = "Add incremental profile to"
            'When production isn't really a profile doesn't make sense.
            Case Else
                IncrementGroupBox.Text = ""
        End Select
    End Sub

    Private Sub UpdateLabelsForNetworkType()
        ' Any network type other than ftPrimary is labelled as injection, with maximum rather than
        ' minimum pressure limits.
        If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            PI_label.Text = "Productivity index"
            BhpLimitLabel.Text = "Minimum BHP"
            ThpLimitLabel.Text = "Minimum THP"
            Frame5.Text = "Type of production model"
            Label21.Text = "For well using its own production table"
            If UnitsLabel.IsMetric Then
                Xvals.HeaderText = "Cumulative Oil (MM sm³)"
                MainFluidRate.HeaderText = "Oil Rate (sm³/day)"
                LiquidRate.HeaderText = "Liquid Rate (sm³/day)"
                GOR.HeaderText = "GOR (ksm³/sm³)"
            Else
                Xvals.HeaderText = "Cumulative Oil (MM stb)"
                MainFluidRate.HeaderText = "Oil Rate (stb/day)"
                LiquidRate.HeaderText = "Liquid Rate (stb/day)"
                GOR.HeaderText = "GOR (kscf/stb)"
            End If
        Else
            PI_label.Text = "Injectivity index"
            BhpLimitLabel.Text = "Maximum BHP"
            ThpLimitLabel.Text = "Maximum THP"
            Frame5.Text = "Type of injection model"
            Label21.Text = "For well using its own injection table"

            'Injection table is in m3 or f3 for INJ GAS, water is sm3 (imperial stb).
            If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                If UnitsLabel.IsMetric Then
                    Xvals.HeaderText = "Cumulative Inj Water  (MM sm³)"
                    MainFluidRate.HeaderText = "Inj Water Rate (sm³/day)"
                Else
                    Xvals.HeaderText = "Cumulative Inj Water (MM stb)"
                    MainFluidRate.HeaderText = "Inj Water Rate (stb/day)"
                End If
            Else
                If UnitsLabel.IsMetric Then
                    Xvals.HeaderText = "Cumulative Inj Gas (Bsm³)"
                    MainFluidRate.HeaderText = "Inj Gas Rate (ksm³/day)"
                Else
                    Xvals.HeaderText = "Cumulative Inj Gas (Bscf)"
                    MainFluidRate.HeaderText = "Inj Gas Rate (kscf/day)"
                End If
            End If
        End If

        ' Any TableIndexVariables value not handled here throws, so a new index variable must get
        ' a case or this form fails when it sets up its labels.
        Select Case DataWellSegment.ProductionModel.Table.IndexVariable
            ' Produced and injected gas tables share the gas volume unit; oil and water tables
            ' share the liquid volume unit.
            Case TableIndexVariables.ftProdGas, TableIndexVariables.ftInjectionGas
                JoinCumLabel.Text = "Cumulative gas"
                JoinTableCumUnitsLabel.Text = UnitsLabel.GasVolume
            Case TableIndexVariables.ftOil
                JoinCumLabel.Text = "Cumulative oil"
                JoinTableCumUnitsLabel.Text = UnitsLabel.LiqVolume
            Case TableIndexVariables.ftInjectionWater
                JoinCumLabel.Text = "Cumulative water"
                JoinTableCumUnitsLabel.Text = UnitsLabel.LiqVolume
            Case TableIndexVariables.ftOperatingDays
                JoinCumLabel.Text = "Cum. operating days"
                JoinTableCumUnitsLabel.Text = "Days"
            Case Else
                Throw New FUTUREException("Unexpected type of table index variable - " _
                & DataWellSegment.ProductionModel.Table.IndexVariable.ToString & ". " _
                & "Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End Select
        ' This copies the join-table unit, so it must stay after the Select that sets it.
        JoinHistoryCumUnitsLabel.Text = JoinTableCumUnitsLabel.Text

    End Sub
    ''' <summary>
    ''' One user setting drives both the oil and the gas radio buttons, together with the matching
    ''' start-of-decline captions.
    ''' </summary>
    Private Sub SetDeclineStartDisplayPreferencesFromMySettings()
        If FUTURE.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
            Me.EnterOnPlateauRadioButton.Checked = True
            Me.EnterOnPlateauRadioButton_Gas.Checked = True
            Me.WcStartOptionBox.Text = "Water-cut on plateau (fraction)"
            Me.OilRateStartOptionBox.Text = "Oil rate on plateau - " & Me.UnitsLabel.LiqRateInChart
            Me.GasRateStartOptionBox.Text = "Gas rate on plateau - " & Me.UnitsLabel.GasRateInChart
            Me.LiquidRateAtStartGroupBox.Text = "Liquid rate on plateau - " & Me.UnitsLabel.LiqRateInChart
            Me.CgrWgrAtStartGroupBox.Text = "Oil- and Water-Gas Ratios (OGR, WGR) on plateau"
            Me.gorAtStartFrame.Text = "GOR on plateau"
        Else  'InputForDeclinesIsOnPredictionStartNotPlateau
            Me.EnterPredictionStartRadioButton.Checked = True
            Me.EnterPredictionStartRadioButton_Gas.Checked = True
            Me.WcStartOptionBox.Text = "Water-cut at prediction start (fraction)"
            Me.OilRateStartOptionBox.Text = "Oil rate at prediction start - " & Me.UnitsLabel.LiqRateInChart
            Me.GasRateStartOptionBox.Text = "Gas rate at prediction start - " & Me.UnitsLabel.GasRateInChart
            Me.LiquidRateAtStartGroupBox.Text = "Liquid rate at prediction start - " & Me.UnitsLabel.LiqRateInChart
            Me.CgrWgrAtStartGroupBox.Text = "Oil- and Water-Gas Ratios (OGR, WGR) at prediction start"
            Me.gorAtStartFrame.Text = "GOR at prediction start"
        End If ' DefaultInputForDeclinesIsOnPlateauNotPredictionStart
        ' The liquid rate at UR caption does not depend on the plateau or prediction-start choice.
        Me.LiquidRateAtEndGroupBox.Text = "Liquid rate at UR - " & Me.UnitsLabel.LiqRateInChart
    End Sub

    Private Sub UpdateFormLabels()

        ' The literal default fluid name gets a generic caption. Any other name is shown in the
        ' caption.
        If GUIWellSegment.ParentModel.UdfName = "UserDefinedFluid" Then
            UdfWeightsGroupBox.Text = "Calculation of User-Defined Fluid"
        Else
            UdfWeightsGroupBox.Text = "Calculation of " & GUIWellSegment.ParentModel.UdfName & " (user-defined fluid)"
        End If
        With GUIWellSegment.ParentModel
            ' Oil and water share the liquid weight unit; produced and lift gas share the gas
            ' weight unit.
            UdfOilWeightUnitsLabel.Text = .UdfLiquidWeightUnitsString
            UdfWaterWeightUnitsLabel.Text = .UdfLiquidWeightUnitsString
            UdfProdGasWeightUnitsLabel.Text = .UdfGasWeightUnitsString
            UdfLiftGasWeightUnitsLabel.Text = .UdfGasWeightUnitsString
        End With

        Select Case GUIWellSegment.ParentNetwork.NetworkType
        End Select

        If UnitsLabel.IsMetric Then
            Gpp_A_UnitLabel.Text = "(bar².day)/(cp.ksm³)"
            Gpp_F_UnitsLabel.Text = "(bar².day²)/(cp.(ksm³)²)"

            ' The datum shift is a pressure difference, so it has no "a" suffix. The BHP and THP
            ' limits are absolute pressures (bara, psia).
            PressureDatumShiftUnitsLabel.Text = "bar"
            BhpLimitUnitsLabel.Text = "bara"
            ThpLimitsUnitsLabel.Text = "bara"

            ' Metric density is kg/sm³, but oilfield uses deg API. API gravity rises as density
            ' falls, so a density trend per cumulative volume has the opposite sense in the two
            ' systems.
            OriginalOilDensityUnitsLabel.Text = "kg/sm³"
            dDensity_dCumUnitsLabel.Text = "kg/sm³ per MM sm³"

            oilCumAtStartLabel.Text = "Oil (MM sm³)"
            gasCumAtStartLabel.Text = "Total gas (Bsm³)"
            waterCumAtStartLabel.Text = "Water (MM sm³)"
            'This gives some hint to the units when rate is zero.
            wf1_units1.Text = "sm³/day"
            wf1_units2.Text = "sm³/day"
            wf1_units3.Text = "sm³/day"
            wf1_units4.Text = "ksm³/day"
            wf1_units5.Text = "ksm³/day"
            wf1_units6.Text = "ksm³/day"
            AbandonmentOilRateUnitsLabel.Text = "sm³/day"
            AbandonmentGasRateUnitsLabel.Text = "ksm³/day"
            units7.Text = "ksm³/sm³"
            GasLiftTargetTGLRUnitsLabel.Text = "ksm³/sm³"
            wf1_units7.Text = "ksm³/sm³"
            equilFGLRunits.Text = "ksm³/sm³"
            gasBreakStartUnitsLabel.Text = "MM sm³"
            wf1_units8.Text = "MM sm³"

            Label27.Text = "Cum oil at plateau start (MM sm³)"
            PlateauEnd_CutLabel.Text = "Cum oil at plateau end (MM sm³)"
            Label31.Text = "Cum oil at plateau start (MM sm³)"
            PlateauEnd_RateLabel.Text = "Cum oil at plateau end (MM sm³)"

            cumGasAtRateStartLabel.Text = "Cumulative gas at start of decline curve plateau (B sm³)"
            plateauEnd_GasRateLabel.Text = "Cum gas at plateau end (B sm³)"

            ' These overwrite the oil and gas rate captions set by
            ' SetDeclineStartDisplayPreferencesFromMySettings with "prediction start" wording,
            ' whatever that setting is. Whichever of the two routines runs later decides the
            ' caption.
            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                OilRateStartOptionBox.Text = "Oil-rate at prediction start (sm³ per calender day)"
                GasRateStartOptionBox.Text = "Gas-rate at prediction start (ksm³ per calender day)"
            Else
                OilRateStartOptionBox.Text = "Oil-rate at prediction start (sm³ per operating day)"
                GasRateStartOptionBox.Text = "Gas-rate at prediction start (ksm³ per operating day)"
            End If
            gorAtStartLabel.Text = "GOR (ksm³/sm³)"
            gorAtEndLabel.Text = "GOR at Oil UR (ksm³/sm³)"
            ' Metric OGR and WGR are per ksm³ of gas, while the oilfield values are per MMscf.
            ' That is a thousand times the kscf used for oilfield gas rates.
            CgrAtStartLabel.Text = "OGR (sm³/ksm³)"
            WgrAtStartLabel.Text = "WGR (sm³/ksm³)"
            CgrAtEndLabel.Text = "OGR (sm³/ksm³)"
            WgrAtEndLabel.Text = "WGR (sm³/ksm³)"

        Else 'not metric
            Gpp_A_UnitLabel.Text = "(psi².day)/(cp.kscf)"
            Gpp_F_UnitsLabel.Text = "(psi².day²)/(cp.(kscf)²)"

            PressureDatumShiftUnitsLabel.Text = "psi"
            BhpLimitUnitsLabel.Text = "psia"
            ThpLimitsUnitsLabel.Text = "psia"

            oilCumAtStartLabel.Text = "Oil (MM stb)"
            gasCumAtStartLabel.Text = "Total gas (Bscf)"
            waterCumAtStartLabel.Text = "Water (MM stb)"

            OriginalOilDensityUnitsLabel.Text = "deg API"
            dDensity_dCumUnitsLabel.Text = "deg API / MM stb"

            wf1_units1.Text = "stb/day"
            wf1_units2.Text = "stb/day"
            wf1_units3.Text = "stb/day"
            wf1_units4.Text = "kscf/day"
            wf1_units5.Text = "kscf/day"
            wf1_units6.Text = "kscf/day"
            AbandonmentOilRateUnitsLabel.Text = "stb/day"
            AbandonmentGasRateUnitsLabel.Text = "kscf/day"
            units7.Text = "kscf/stb"
            GasLiftTargetTGLRUnitsLabel.Text = "kscf/stb"
            wf1_units7.Text = "kscf/stb"
            equilFGLRunits.Text = "kscf/stb"
            gasBreakStartUnitsLabel.Text = "MM stb"
            wf1_units8.Text = "MM stb"

            Label27.Text = "Cum oil at plateau start (MM stb)"
            PlateauEnd_CutLabel.Text = "Cum oil at plateau end (MM stb)"
            Label31.Text = "Cum oil at plateau start (MM stb)"
            PlateauEnd_RateLabel.Text = "Cum oil at plateau end (MM stb)"

            cumGasAtRateStartLabel.Text = "Cumulative gas at start of decline curve plateau (Bscf)"
            plateauEnd_GasRateLabel.Text = "Cum gas at plateau end (Bscf)"

            ' Same overwrite of the rate captions as in the metric branch.
            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                OilRateStartOptionBox.Text = "Oil-rate at prediction start (stb per calender day)"
                GasRateStartOptionBox.Text = "Gas-rate at prediction start (kscf per calender day)"
            Else
                OilRateStartOptionBox.Text = "Oil-rate at prediction start (stb per operating day)"
                GasRateStartOptionBox.Text = "Gas-rate at prediction start (kscf per operating day)"
            End If
            gorAtStartLabel.Text = "GOR (kscf/stb)"
            gorAtEndLabel.Text = "GOR at Oil UR (kscf/stb)"

            CgrAtStartLabel.Text = "OGR (stb/MMscf)"
            WgrAtStartLabel.Text = "WGR (stb/MMscf)"
            CgrAtEndLabel.Text = "OGR (stb/MMscf)"
            WgrAtEndLabel.Text = "WGR (stb/MMscf)"
        End If

        ' Power units come from UnitsLabel in both unit systems, so they are set after the
        ' metric/oilfield branch rather than inside it.
        With UnitsLabel
            powerBaseLoadUnitsLabel.Text = .PowerRate
            powerForOilUnitsLabel.Text = .PowerPerLiquidRate
            powerForWaterUnitsLabel.Text = .PowerPerLiquidRate
            powerForTotalGasUnitsLabel.Text = .PowerPerGasRate
            powerForLiftGasUnitsLabel.Text = .PowerPerGasRate
            powerForInjWaterUnitsLabel.Text = .PowerPerLiquidRate
            powerForInjGasUnitsLabel.Text = .PowerPerGasRate
        End With

    End Sub

    ''' <summary>
    ''' The box's existing text is replaced by a fixed placeholder, and the box is disabled so it
    ''' cannot be edited.
    ''' </summary>
    Private Sub SetTextBoxUnchangeable(ByRef BoxToSet As TextBox)
        BoxToSet.Text = "<Not changeable>"
        BoxToSet.Enabled = False
    End Sub

#End Region

End Class
