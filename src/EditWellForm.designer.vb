Partial Class EditWellForm
    Inherits FUTURE.EditRunEntityForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents wf1_activecheck As System.Windows.Forms.CheckBox
    Public WithEvents wf1_par As System.Windows.Forms.ComboBox
    Public WithEvents wf1_res As System.Windows.Forms.ComboBox
    Public WithEvents wf1_name As System.Windows.Forms.TextBox
    Public WithEvents wf1_uptime As System.Windows.Forms.TextBox
    Public WithEvents wf2_opt_res As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_gas As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_decline As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_table As System.Windows.Forms.RadioButton
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents waterCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents gasCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents oilCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents readCumsFromHistCheck As System.Windows.Forms.CheckBox
    Public WithEvents waterCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents gasCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents oilCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents otherNetworkCheck As System.Windows.Forms.CheckBox
    Public WithEvents BasicSettingsTab As System.Windows.Forms.TabPage
    Public WithEvents wf1_weight As System.Windows.Forms.TextBox
    Public WithEvents TableJoinSpecifiedRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents JoinTableCumText As System.Windows.Forms.TextBox
    Public WithEvents JoinTableCumUnitsLabel As System.Windows.Forms.Label
    Public WithEvents tableJoinFrame As System.Windows.Forms.GroupBox
    Public WithEvents tableEntityNameCombo As System.Windows.Forms.ComboBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents TableTabPage As System.Windows.Forms.TabPage
    Public WithEvents b_rateTextBox As System.Windows.Forms.TextBox
    Public WithEvents a_rateTextBox As System.Windows.Forms.TextBox
    Public WithEvents plateauEnd_RateTextBox As System.Windows.Forms.TextBox
    Public WithEvents cumOilAtRateStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents CutOffOption_Rate As System.Windows.Forms.RadioButton
    Public WithEvents NoCutOffsOption_Rate As System.Windows.Forms.RadioButton
    Public WithEvents Frame8 As System.Windows.Forms.GroupBox
    Public WithEvents optionCcurveRate As System.Windows.Forms.RadioButton
    Public WithEvents optionHarmonicRate As System.Windows.Forms.RadioButton
    Public WithEvents optionHyperbolicRate As System.Windows.Forms.RadioButton
    Public WithEvents optionExponentialRate As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        declineFGLRframe = New GroupBox : _SSTab1_GasTabPage = New TabPage : ChartsTabPage = New TabPage : tableRunNameBox = New TextBox
        tableBrowse = New Button : SSTab1 = New TabControl : Label43 = New Label : gasBreakStartUnitsLabel = New Label : viewChartButton = New Button
        gasRateDeclineFrame = New GroupBox : urOrDeclineGasRateTextBox = New TextBox : optionGasExponentialRate = New RadioButton
        optionGasHyperbolicRate = New RadioButton : optionGasHarmonicRate = New RadioButton : optionGasCcurveRate = New RadioButton : Frame9 = New GroupBox
        NoCutOffsOption_GasRate = New RadioButton : CutOffOption_GasRate = New RadioButton : cumGasAtRateStartTextBox = New TextBox
        plateauEnd_GasRateTextBox = New TextBox : a_GasRateTextBox = New TextBox : b_GasRateTextBox = New TextBox : gasUrOrDeclineLabel = New Label
        GasReservesRateLabel = New Label : cumGasAtRateStartLabel = New Label : plateauEnd_GasRateLabel = New Label : Label45 = New Label : Label44 = New Label
        gasBreakStartTextBox = New TextBox : optionGorTrend = New RadioButton : AddReservoirButton = New Button : ProjectsComboBox = New ComboBox
        ProjectLabel = New Label : _SSTab1_TabPage5 = New TabPage : RemarksTextBox = New TextBox : ConstantPIOption = New RadioButton
        OilRateStartOptionBox = New GroupBox : OilRateAtDeclineStartTextBox = New TextBox : OilRateStartHonorLastWellTest = New RadioButton
        OilRateStartHonorLastHistorical = New RadioButton : OilRateStartUserSpecified = New RadioButton : WcStartOptionBox = New GroupBox
        WcStartHonorLastWellTest = New RadioButton : WcStartHonorLastHistorical = New RadioButton : WcStartUserSpecified = New RadioButton
        WcAtStartTextBox = New TextBox : GasRateStartOptionBox = New GroupBox : GasRateStartHonorLastWellTest = New RadioButton
        GasRateStartHonorLastHistorical = New RadioButton : GasRateStartUserSpecified = New RadioButton : GasRateAtDeclineStartTextBox = New TextBox
        SplitContainer1 = New SplitContainer : RateChartContainer = New Label : PZChartContainer = New Label : FGLRChartContainer = New Label
        RateCumChartContainer = New Label : WcCumChartContainer = New Label : UndockChartButton = New Button : EditChartButton = New Button
        SplitContainer2 = New SplitContainer : SplitContainer3 = New SplitContainer : EnlargeButton1 = New Button : EnlargeButton2 = New Button
        SplitContainer4 = New SplitContainer : EnlargeButton3 = New Button : EnlargeButton4 = New Button : UndockButton1 = New Button
        UndockButton2 = New Button : UndockButton3 = New Button : UndockButton4 = New Button : TableTypeGroupBox = New GroupBox
        AdjustableTableRadioButton = New RadioButton : SpectreTableRadioButton = New RadioButton : Label10 = New Label : AdjustableTablePointsBox = New TextBox
        dgvAdjTable = New EvvezoDataGridView : honourTableShutInPeriodsCheckBox = New CheckBox : ConstraintsTab = New TabPage : Frame2 = New GroupBox
        _wf1_maxrates_6 = New TextBox : maxProdGasLabel = New Label : wf1_units6 = New Label : GasLiftTargetTGLRbox = New TextBox : _wf1_maxrates_1 = New TextBox
        _wf1_maxrates_5 = New TextBox : _wf1_maxrates_2 = New TextBox : _wf1_maxrates_3 = New TextBox : _wf1_maxrates_4 = New TextBox
        GasLiftTargetTGLRUnitsLabel = New Label : PlateauEnd_RateLabel = New Label : Label31 = New Label : Label27 = New Label : PlateauEnd_CutLabel = New Label
        gorAtStartFrame = New GroupBox : gorAtEndLabel = New Label : wf1_units8 = New Label : equilFGLRunits = New Label : wf1_units7 = New Label
        UdfWaterWeightUnitsLabel = New Label : UdfOilWeightUnitsLabel = New Label : UdfLiftGasWeightUnitsLabel = New Label
        UdfProdGasWeightUnitsLabel = New Label : JoinHistoryCumUnitsLabel = New Label : JoinCumLabel = New Label : GasLiftTargetTGLRLabel = New Label
        maxOilRateLabel = New Label : maxWaterRateLabel = New Label : maxLiquidRateLabel = New Label : maxTotalGasLabel = New Label : maxLiftGasLabel = New Label
        wf1_units5 = New Label : wf1_units4 = New Label : wf1_units3 = New Label : wf1_units2 = New Label : wf1_units1 = New Label
        TGLRrequirementGroupBox = New GroupBox : TGLRonlyBelowMaxRadioButton = New RadioButton : TGLRalwaysRadioButton = New RadioButton
        DateColumn = New DataGridViewTextBoxColumn : Xvals = New DataGridViewTextBoxColumn : MainFluidRate = New DataGridViewTextBoxColumn
        LiquidRate = New DataGridViewTextBoxColumn : GOR = New DataGridViewTextBoxColumn : WC = New DataGridViewTextBoxColumn
        AdjustableTableBehaviorButton = New Button : ProjectGroupInfoLabel = New Label : ProjectGroupOverridingComboBox = New ComboBox
        PressureConstraintGroupBox = New GroupBox : wf1_pi = New TextBox : PIunitsLabel = New Label : PI_label = New Label
        ControllablePressureDropCheckBox = New CheckBox : DrillingGroupBox = New GroupBox : OnstreamDateLabel = New Label : CostTextBox = New TextBox
        OnstreamDatePicker = New DateTimePicker : CostLabel = New Label : CashFlowComboBox = New ComboBox : Label11 = New Label : currencyComboBox = New ComboBox
        Label12 = New Label : IncrementGroupBox = New GroupBox : IncrementToReservoirRadioButton = New RadioButton
        IncrementToNodeDirectWellsRadioButton = New RadioButton : IncrementToNodeAllWellsRadioButton = New RadioButton
        TableJoinStandardRadioButton = New RadioButton : BhpLimitTextBox = New TextBox : BhpLimitLabel = New Label : BhpLimitUnitsLabel = New Label
        InitialOptionsGroupBox = New GroupBox : EnterOnPlateauRadioButton = New RadioButton : EnterPredictionStartRadioButton = New RadioButton
        InitialOptionsGroupBox_Gas = New GroupBox : EnterOnPlateauRadioButton_Gas = New RadioButton : EnterPredictionStartRadioButton_Gas = New RadioButton
        TableLookupGroupBox1 = New GroupBox : TableLookupByGasOption = New RadioButton : TableLookupByOilOption = New RadioButton
        IncrementToLowerWellsWithSameReservoirRadioButton = New RadioButton : IncrementToSameParentNodeAndSameReservoirRadioButton = New RadioButton
        ProfileTypeGroupBox = New GroupBox : ProfileType_Increment_RadioButton = New RadioButton : ProfileType_Infill_RadioButton = New RadioButton
        ProfileType_Simple_RadioButton = New RadioButton : CalculateThpCheckBox = New CheckBox : ThpLimitsUnitsLabel = New Label : ThpLimitTextBox = New TextBox
        ThpLimitLabel = New Label : CgrWgrAtStartGroupBox = New GroupBox : WgrAtStartTextBox = New TextBox : CgrAtStartTextBox = New TextBox
        WgrAtStartLabel = New Label : CgrAtStartLabel = New Label : IncrementToSingleWellComboBox = New ComboBox
        IncrementToSingleWellRadioButton = New RadioButton : ContentContainer = New Panel : TableLookupByOpDaysOption = New RadioButton
        JoinTableDateTimePicker = New DateTimePicker : JoinDateLabel = New Label : AbandonmentGroupBox = New GroupBox : AbandonmentGasRateTextBox = New TextBox
        AbandonmentOilRateTextBox = New TextBox : AbandonmentGasRateUnitsLabel = New Label : AbandonmentOilRateUnitsLabel = New Label
        AbandonmentGasRateLabel = New Label : AbandonmentOilRateLabel = New Label : wf1_gor = New TextBox : wf1_watercut = New TextBox : units7 = New Label
        units6 = New Label : AbandonmentGORLabel = New Label : AbandonmentCutLabel = New Label : LiquidRateAtEndGroupBox = New GroupBox
        LiquidRateAtEndTextBox = New TextBox : LiquidRateAtStartGroupBox = New GroupBox : LiquidRateAtStartLastWelltestRadioButton = New RadioButton
        LiquidRateAtStartLastHistoricalRadioButton = New RadioButton : LiquidRateAtStartUserSpecifiedRadioButton = New RadioButton
        LiquidRateAtStartTextBox = New TextBox : GppFactorsGroupBox = New GroupBox : InflowEquationGroupBox = New GroupBox : GppRadioButton = New RadioButton
        LinearInflowRadioButton = New RadioButton : PointInHistoryLabel = New Label : JoinHistoryCumText = New TextBox : Gpp_F_TextBox = New TextBox
        Gpp_A_TextBox = New TextBox : Gpp_F_UnitsLabel = New Label : Gpp_A_UnitLabel = New Label : Gpp_F_Label = New Label : Gpp_A_Label = New Label
        CgrWgrStartOptionWellTestRadioButton = New RadioButton : CgrWgrStartOptionHistoricalsRadioButton = New RadioButton
        CgrWgrStartUserSpecifiedRadioButton = New RadioButton : CgrWgrAtEndGroupBox = New GroupBox : WgrAtEndTextBox = New TextBox
        CgrAtEndTextBox = New TextBox : WgrAtEndLabel = New Label : CgrAtEndLabel = New Label : tubingNameBrowseButton = New Button
        tubingNameTextBox = New TextBox : FprDataCheckBox = New CheckBox : gorAtStartTextBox = New TextBox : gorAtStartLabel = New Label
        rateDeclineWithLiquidTrendRadioButton = New RadioButton : DeclineRateOrUrGroupBox = New GroupBox : EnterDeclineRateRadioButton = New RadioButton
        EnterUrRadioButton = New RadioButton : DeclineFitComboBox = New ComboBox : CalculateInflowParametersButton = New Button
        PrimaryControlGroupBox = New GroupBox : PrimaryControlByPressuresRadioButton = New RadioButton : PrimaryControlByRatesRadioButton = New RadioButton
        AutoScaleOnWellChangeCheckBox = New CheckBox : ActivityGroupBox = New GroupBox : ActivityGroupLinkComboBox = New ComboBox
        ActivityGroupComboBox = New ComboBox : ActivityGroupLagTextBox = New TextBox : LagLabel = New Label : PressureDatumShiftUnitsLabel = New Label
        PressureDatumShiftTextBox = New TextBox : PressureDatumShiftLabel = New Label : PointInTableLabel = New Label : PressuresTabPage = New TabPage
        LinearInflowGroupBox = New GroupBox : THPGroupBox = New GroupBox : LocalReservoirGroupBox = New GroupBox : PResFromTHPOption = New RadioButton
        PResFromBHPOption = New RadioButton : PResFromReservoirOption = New RadioButton : FlowLayoutPanel1 = New FlowLayoutPanel
        CalculateLinearInflowParametersButton = New Button : FlowLayoutPanel2 = New FlowLayoutPanel : ResDatumShiftGroupBox = New GroupBox
        VFPInputGroupBox = New GroupBox : PipelineNameLabel = New Label : Label6 = New Label : PowerTabPage = New TabPage : powerUsedGroupBox = New GroupBox
        powerForLiftGasTextBox = New TextBox : Label5 = New Label : powerForLiftGasUnitsLabel = New Label : powerForInjGasTextBox = New TextBox
        powerBaseLoadTextBox = New TextBox : powerForInjWaterTextBox = New TextBox : powerForOilTextBox = New TextBox : PowerForWaterTextBox = New TextBox
        powerForTotalGasTextBox = New TextBox : powerForInjGasUnitsLabel = New Label : Label20 = New Label : Label22 = New Label : Label25 = New Label
        Label29 = New Label : Label30 = New Label : Label32 = New Label : powerForInjWaterUnitsLabel = New Label : powerForTotalGasUnitsLabel = New Label
        powerForWaterUnitsLabel = New Label : powerForOilUnitsLabel = New Label : powerBaseLoadUnitsLabel = New Label : MainChartBottomPanel = New Panel
        SwapCurvesWithScenarioCheckBox = New CheckBox : urOrDeclineRateTextBox = New TextBox : optionExponentialCut = New RadioButton
        optionHyperbolicCut = New RadioButton : optionHarmonicCut = New RadioButton : optionCcurveCut = New RadioButton : cutDeclineFrame = New GroupBox
        gorAtStartUserSpecifiedOption = New RadioButton : gorAtStartLastWellTestOption = New RadioButton : gorAtStartLastHistoricalOption = New RadioButton
        optionGasDecline = New RadioButton : optionFGLR = New RadioButton : wellCountTextBox = New TextBox : wellCountLabel = New Label : Frame4 = New GroupBox
        ValueMultiplierTextBox = New TextBox : ValueMultiplierLabel = New Label : reservesMultiplierTextBox = New TextBox : ratesMultiplierTextbox = New TextBox
        ReservesMultiplierLabel = New Label : RatesMultiplierLabel = New Label : UdfWaterWeightTextBox = New TextBox : UdfOilWeightTextBox = New TextBox
        Label13 = New Label : Label19 = New Label : UdfLiftGasWeightTextBox = New TextBox : UdfPGasWeightTextBox = New TextBox : Label26 = New Label
        Label28 = New Label : Label3 = New Label : Label2 = New Label : Label1 = New Label : Label18 = New Label : wf1_activecheck = New CheckBox
        wf1_par = New ComboBox : wf1_res = New ComboBox : wf1_name = New TextBox : wf1_uptime = New TextBox : wf2_opt_res = New RadioButton
        wf2_opt_gas = New RadioButton : wf2_opt_decline = New RadioButton : wf2_opt_table = New RadioButton : Frame5 = New GroupBox
        waterCumAtStartTextBox = New TextBox : gasCumAtStartTextBox = New TextBox : oilCumAtStartTextBox = New TextBox : readCumsFromHistCheck = New CheckBox
        waterCumAtStartLabel = New Label : gasCumAtStartLabel = New Label : oilCumAtStartLabel = New Label : Frame6 = New GroupBox
        otherNetworkCheck = New CheckBox : BasicSettingsTab = New TabPage : wf1_weight = New TextBox : TableJoinSpecifiedRadioButton = New RadioButton
        JoinTableCumText = New TextBox : JoinTableCumUnitsLabel = New Label : tableJoinFrame = New GroupBox : tableEntityNameCombo = New ComboBox
        Label21 = New Label : Label7 = New Label : Label38 = New Label : Label17 = New Label : Label15 = New Label : TableTabPage = New TabPage
        b_rateTextBox = New TextBox : a_rateTextBox = New TextBox : plateauEnd_RateTextBox = New TextBox : cumOilAtRateStartTextBox = New TextBox
        CutOffOption_Rate = New RadioButton : NoCutOffsOption_Rate = New RadioButton : Frame8 = New GroupBox : optionCcurveRate = New RadioButton
        optionHarmonicRate = New RadioButton : optionHyperbolicRate = New RadioButton : optionExponentialRate = New RadioButton : Label37 = New Label
        Label36 = New Label : ReservesEtcRateLabel = New Label : OilUrOrDeclineRateLabel = New Label : rateDeclineFrame = New GroupBox
        urOrDeclineCutTextBox = New TextBox : NoCutOffsOption_Cut = New RadioButton : CutOffOption_Cut = New RadioButton : Frame1 = New GroupBox
        cumOilAtCutStartTextBox = New TextBox : plateauEnd_CutTextBox = New TextBox : a_cutTextBox = New TextBox : b_cutTextBox = New TextBox
        OilUrOrDeclineCutLabel = New Label : reservesEtcCutLabel = New Label : Label24 = New Label : Label23 = New Label
        twoDeclineCurvesRadioButton = New RadioButton : cutDeclineWithLiquidTrendRadioButton = New RadioButton : LiquidCalculationTypeFrame = New GroupBox
        _SSTab1_OilDeclineTabPage = New TabPage : gorAtEndTextBox = New TextBox : gorTrendFrame = New GroupBox : wf1_gasbreakthrough = New TextBox
        equilFGLRbox = New TextBox : wf1_freeglr = New TextBox : Label16 = New Label : Label35 = New Label : Label9 = New Label
        FGLRparametersFrame = New GroupBox : ShowCurbsButton = New Button : ShowPlannedChangesButton = New Button : GroupBox1 = New GroupBox
        CurbCountLabel = New Label : PlannedChangeCountLabel = New Label : MultipliersTabPage = New TabPage : UdfWeightsGroupBox = New GroupBox
        OilDensityGroupBox = New GroupBox : dDensity_dCumUnitsLabel = New Label : OriginalOilDensityUnitsLabel = New Label : dDensity_dCumTextBox = New TextBox
        dDensity_dCumLabel = New Label : OriginalOilDensityTextBox = New TextBox : OriginalOilDensityLabel = New Label : ProjectGroupLabel = New Label
        WorkSequenceLabel = New Label : SpectreTablePanel = New Panel : AdjustableTablePanel = New Panel : FlowLayoutPanel3 = New FlowLayoutPanel
        Panel1 = New Panel : ProjectFromActivityGroupLabel = New Label : JoinHistoryDateTimePicker = New DateTimePicker
        SetJoinHistToPredStartButton = New Button : TableLookupByInjectionWater = New RadioButton : TableLookupByInjectionGas = New RadioButton
        SuspendLayout()
        SSTab1.TabPages.AddRange({BasicSettingsTab, ConstraintsTab, TableTabPage, _SSTab1_OilDeclineTabPage, _SSTab1_GasTabPage, PressuresTabPage, ChartsTabPage, MultipliersTabPage, PowerTabPage, _SSTab1_TabPage5})
        For Each pg As TabPage In SSTab1.TabPages : pg.AutoScroll = True : pg.UseVisualStyleBackColor = True : Next
        BasicSettingsTab.Text = "Basic settings" : ConstraintsTab.Text = "Constraints" : TableTabPage.Text = "Table" : _SSTab1_OilDeclineTabPage.Text = "Oil decline" : _SSTab1_GasTabPage.Text = "Gas decline"
        PressuresTabPage.Text = "Pressures" : ChartsTabPage.Text = "Charts" : MultipliersTabPage.Text = "Multipliers" : PowerTabPage.Text = "Power" : _SSTab1_TabPage5.Text = "Remarks"
        wf1_name.Width = 170
        DesignerLayout.Row(BasicSettingsTab, Label1, "Name", wf1_name, Nothing, wf1_activecheck, "Active")
        DesignerLayout.Row(BasicSettingsTab, Label2, "Reservoir", wf1_res, Nothing, AddReservoirButton, "New reservoir...")
        DesignerLayout.Row(BasicSettingsTab, Label3, "Parent node", wf1_par, Nothing, otherNetworkCheck, "Show nodes of other networks")
        DesignerLayout.Row(BasicSettingsTab, Label18, "Uptime (fraction)", wf1_uptime, Nothing)
        DesignerLayout.Row(BasicSettingsTab, Label7, "Share of reservoir production", wf1_weight, Nothing, Label38, "fraction")
        DesignerLayout.Row(BasicSettingsTab, ProjectLabel, "Project", ProjectsComboBox, Nothing)
        DesignerLayout.Row(BasicSettingsTab, ProjectGroupLabel, "Project group", ProjectGroupOverridingComboBox, Nothing, ProjectGroupInfoLabel, "Overrides the project's group")
        DesignerLayout.Row(BasicSettingsTab, WorkSequenceLabel, Nothing)
        DesignerLayout.Row(BasicSettingsTab, ProjectFromActivityGroupLabel, Nothing)
        DesignerLayout.Row(Frame5, wf2_opt_decline, "Decline curves")
        DesignerLayout.Row(Frame5, wf2_opt_table, "Table")
        DesignerLayout.Row(Frame5, wf2_opt_res, "Reservoir (material balance)")
        DesignerLayout.Row(Frame5, wf2_opt_gas, "Gas well decline")
        DesignerLayout.Row(Frame5, ConstantPIOption, "Constant PI")
        DesignerLayout.Row(Frame6, readCumsFromHistCheck, "Read from historical data")
        DesignerLayout.Row(Frame6, oilCumAtStartLabel, "Oil (MM stb)", oilCumAtStartTextBox, Nothing)
        DesignerLayout.Row(Frame6, gasCumAtStartLabel, "Total gas (Bscf)", gasCumAtStartTextBox, Nothing)
        DesignerLayout.Row(Frame6, waterCumAtStartLabel, "Water (MM stb)", waterCumAtStartTextBox, Nothing)
        DesignerLayout.Row(ProfileTypeGroupBox, ProfileType_Simple_RadioButton, "Simple", ProfileType_Infill_RadioButton, "Infill", ProfileType_Increment_RadioButton, "Increment")
        DesignerLayout.Row(IncrementGroupBox, IncrementToReservoirRadioButton, "All wells of the reservoir")
        DesignerLayout.Row(IncrementGroupBox, IncrementToNodeDirectWellsRadioButton, "Wells directly under the parent node")
        DesignerLayout.Row(IncrementGroupBox, IncrementToNodeAllWellsRadioButton, "All wells under the parent node")
        DesignerLayout.Row(IncrementGroupBox, IncrementToLowerWellsWithSameReservoirRadioButton, "Lower wells with the same reservoir")
        DesignerLayout.Row(IncrementGroupBox, IncrementToSameParentNodeAndSameReservoirRadioButton, "Wells with the same parent node and reservoir")
        DesignerLayout.Row(IncrementGroupBox, IncrementToSingleWellRadioButton, "Single well", IncrementToSingleWellComboBox, Nothing)
        DesignerLayout.Row(DrillingGroupBox, OnstreamDateLabel, "Onstream date", OnstreamDatePicker, Nothing)
        DesignerLayout.Row(DrillingGroupBox, CostLabel, "Cost", CostTextBox, Nothing)
        DesignerLayout.Row(DrillingGroupBox, Label11, "Cash flow", CashFlowComboBox, Nothing)
        DesignerLayout.Row(DrillingGroupBox, Label12, "Currency", currencyComboBox, Nothing)
        DesignerLayout.Row(ActivityGroupBox, ActivityGroupComboBox, Nothing, ActivityGroupLinkComboBox, Nothing)
        DesignerLayout.Row(ActivityGroupBox, LagLabel, "Lag (days)", ActivityGroupLagTextBox, Nothing)
        DesignerLayout.Row(GroupBox1, ShowCurbsButton, "Curbs...", CurbCountLabel, "0 curbs")
        DesignerLayout.Row(GroupBox1, ShowPlannedChangesButton, "Planned changes...", PlannedChangeCountLabel, "0 planned changes")
        DesignerLayout.Stack(BasicSettingsTab, Frame5, "Production model", Frame6, "Cumulatives at start of prediction", ProfileTypeGroupBox, "Profile type", IncrementGroupBox, "Increment applies to", DrillingGroupBox, "Drilling", ActivityGroupBox, "Activity group", GroupBox1, "Curbs and planned changes")
        DesignerLayout.Row(Frame2, maxOilRateLabel, "Maximum oil rate", _wf1_maxrates_1, Nothing, wf1_units1, "stb/day")
        DesignerLayout.Row(Frame2, maxWaterRateLabel, "Maximum water rate", _wf1_maxrates_2, Nothing, wf1_units2, "stb/day")
        DesignerLayout.Row(Frame2, maxLiquidRateLabel, "Maximum liquid rate", _wf1_maxrates_3, Nothing, wf1_units3, "stb/day")
        DesignerLayout.Row(Frame2, maxTotalGasLabel, "Maximum total gas rate", _wf1_maxrates_4, Nothing, wf1_units4, "kscf/day")
        DesignerLayout.Row(Frame2, maxLiftGasLabel, "Maximum lift gas rate", _wf1_maxrates_5, Nothing, wf1_units5, "kscf/day")
        DesignerLayout.Row(Frame2, maxProdGasLabel, "Maximum produced gas rate", _wf1_maxrates_6, Nothing, wf1_units6, "kscf/day")
        DesignerLayout.Row(Frame2, GasLiftTargetTGLRLabel, "Gas lift target TGLR", GasLiftTargetTGLRbox, Nothing, GasLiftTargetTGLRUnitsLabel, "kscf/stb")
        DesignerLayout.Row(TGLRrequirementGroupBox, TGLRalwaysRadioButton, "Always meet target TGLR", TGLRonlyBelowMaxRadioButton, "Only below maximum lift gas")
        DesignerLayout.Row(PressureConstraintGroupBox, BhpLimitLabel, "Minimum BHP", BhpLimitTextBox, Nothing, BhpLimitUnitsLabel, "psia")
        DesignerLayout.Row(PressureConstraintGroupBox, ThpLimitLabel, "Minimum THP", ThpLimitTextBox, Nothing, ThpLimitsUnitsLabel, "psia")
        DesignerLayout.Row(PressureConstraintGroupBox, CalculateThpCheckBox, "Calculate THP", ControllablePressureDropCheckBox, "Controllable pressure drop")
        DesignerLayout.Row(PrimaryControlGroupBox, PrimaryControlByRatesRadioButton, "By rates", PrimaryControlByPressuresRadioButton, "By pressures")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentOilRateLabel, "Minimum oil rate", AbandonmentOilRateTextBox, Nothing, AbandonmentOilRateUnitsLabel, "stb/day")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentGasRateLabel, "Minimum gas rate", AbandonmentGasRateTextBox, Nothing, AbandonmentGasRateUnitsLabel, "kscf/day")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentCutLabel, "Maximum water cut", wf1_watercut, Nothing, units6, "fraction")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentGORLabel, "Maximum GOR", wf1_gor, Nothing, units7, "kscf/stb")
        DesignerLayout.Stack(ConstraintsTab, Frame2, "Maximum rates", TGLRrequirementGroupBox, "Target TGLR requirement", PressureConstraintGroupBox, "Pressure constraints", PrimaryControlGroupBox, "Primary control", AbandonmentGroupBox, "Abandonment")
        DesignerLayout.Row(TableTabPage, Label15, "Table run", tableRunNameBox, Nothing, tableBrowse, "Browse...", viewChartButton, "View chart")
        DesignerLayout.Row(TableTabPage, Label17, "Name of entity", tableEntityNameCombo, Nothing)
        DesignerLayout.Row(TableTabPage, Label21, "For well using its own production table")
        DesignerLayout.Row(TableTypeGroupBox, SpectreTableRadioButton, "Table from a run", AdjustableTableRadioButton, "Adjustable table")
        DesignerLayout.Row(TableLookupGroupBox1, TableLookupByOilOption, "Cumulative oil", TableLookupByGasOption, "Cumulative gas", TableLookupByOpDaysOption, "Cumulative operating days")
        DesignerLayout.Row(TableLookupGroupBox1, TableLookupByInjectionWater, "Cumulative injected water", TableLookupByInjectionGas, "Cumulative injected gas")
        DesignerLayout.Row(tableJoinFrame, TableJoinStandardRadioButton, "Standard method (beginning of table joins history at matching date)")
        DesignerLayout.Row(tableJoinFrame, TableJoinSpecifiedRadioButton, "Specify join points")
        DesignerLayout.Row(tableJoinFrame, PointInTableLabel, "Point in table")
        DesignerLayout.Row(tableJoinFrame, JoinCumLabel, "Cumulative oil", JoinTableCumText, Nothing, JoinTableCumUnitsLabel, "MM stb")
        DesignerLayout.Row(tableJoinFrame, JoinDateLabel, "or specify date", JoinTableDateTimePicker, Nothing)
        DesignerLayout.Row(tableJoinFrame, PointInHistoryLabel, "Point in history", JoinHistoryCumText, Nothing, JoinHistoryCumUnitsLabel, "MM stb")
        DesignerLayout.Row(tableJoinFrame, JoinHistoryDateTimePicker, Nothing, SetJoinHistToPredStartButton, "Set to start of prediction")
        DesignerLayout.Row(SpectreTablePanel, honourTableShutInPeriodsCheckBox, "Honour shut-in periods of the table")
        DesignerLayout.Stack(SpectreTablePanel, TableLookupGroupBox1, "Table look-up done on", tableJoinFrame, "Join of table to history")
        dgvAdjTable.Columns.AddRange({DateColumn, Xvals, MainFluidRate, LiquidRate, GOR, WC})
        DateColumn.HeaderText = "Date" : Xvals.HeaderText = "Cumulative" : MainFluidRate.HeaderText = "Oil rate" : LiquidRate.HeaderText = "Liquid rate" : GOR.HeaderText = "GOR" : WC.HeaderText = "Water cut"
        dgvAdjTable.AllowUserToAddRows = False
        Panel1.Size = New Size(560, 300) : DesignerLayout.DockIn(Panel1, DockStyle.Fill, dgvAdjTable)
        DesignerLayout.Row(AdjustableTablePanel, Label10, "Number of points", AdjustableTablePointsBox, Nothing, AdjustableTableBehaviorButton, "Behaviour...")
        DesignerLayout.Row(AdjustableTablePanel, Panel1, Nothing)
        FlowLayoutPanel3.AutoSize = True : FlowLayoutPanel3.Controls.AddRange({SpectreTablePanel, AdjustableTablePanel}) : FlowLayoutPanel3.Size = FlowLayoutPanel3.PreferredSize
        DesignerLayout.Stack(TableTabPage, TableTypeGroupBox, "Table type", FlowLayoutPanel3, Nothing)
        DesignerLayout.Row(LiquidCalculationTypeFrame, twoDeclineCurvesRadioButton, "Independent water-cut and oil-rate declines")
        DesignerLayout.Row(LiquidCalculationTypeFrame, cutDeclineWithLiquidTrendRadioButton, "Water-cut decline with liquid-rate trend")
        DesignerLayout.Row(LiquidCalculationTypeFrame, rateDeclineWithLiquidTrendRadioButton, "Oil-rate decline with liquid-rate trend")
        DesignerLayout.Row(Frame1, NoCutOffsOption_Cut, "No cut-offs", CutOffOption_Cut, "Cut-offs")
        DesignerLayout.Row(WcStartOptionBox, WcStartHonorLastWellTest, "Honour last well test")
        DesignerLayout.Row(WcStartOptionBox, WcStartHonorLastHistorical, "Honour last historical")
        DesignerLayout.Row(WcStartOptionBox, WcStartUserSpecified, "User specified", WcAtStartTextBox, Nothing)
        DesignerLayout.Row(cutDeclineFrame, optionExponentialCut, "Exponential", optionHyperbolicCut, "Hyperbolic", optionHarmonicCut, "Harmonic", optionCcurveCut, "C-curve")
        DesignerLayout.Row(cutDeclineFrame, Frame1, "Cut-offs")
        DesignerLayout.Row(cutDeclineFrame, WcStartOptionBox, "Water cut at start")
        DesignerLayout.Row(cutDeclineFrame, OilUrOrDeclineCutLabel, "Oil ultimate recovery (UR) to 100% water-cut (MM stb)")
        DesignerLayout.Row(cutDeclineFrame, urOrDeclineCutTextBox, Nothing)
        DesignerLayout.Row(cutDeclineFrame, reservesEtcCutLabel, "Reserves")
        DesignerLayout.Row(cutDeclineFrame, Label31, "Cum oil at plateau start (MM stb)", cumOilAtCutStartTextBox, Nothing)
        DesignerLayout.Row(cutDeclineFrame, PlateauEnd_CutLabel, "Cum oil at plateau end (MM stb)", plateauEnd_CutTextBox, Nothing)
        DesignerLayout.Row(cutDeclineFrame, Label24, "a", a_cutTextBox, Nothing, Label23, "b", b_cutTextBox, Nothing)
        DesignerLayout.Row(Frame8, NoCutOffsOption_Rate, "No cut-offs", CutOffOption_Rate, "Cut-offs")
        DesignerLayout.Row(OilRateStartOptionBox, OilRateStartHonorLastWellTest, "Honour last well test")
        DesignerLayout.Row(OilRateStartOptionBox, OilRateStartHonorLastHistorical, "Honour last historical")
        DesignerLayout.Row(OilRateStartOptionBox, OilRateStartUserSpecified, "User specified", OilRateAtDeclineStartTextBox, Nothing)
        DesignerLayout.Row(rateDeclineFrame, optionExponentialRate, "Exponential", optionHyperbolicRate, "Hyperbolic", optionHarmonicRate, "Harmonic", optionCcurveRate, "C-curve")
        DesignerLayout.Row(rateDeclineFrame, Frame8, "Cut-offs")
        DesignerLayout.Row(rateDeclineFrame, OilRateStartOptionBox, "Oil rate at start")
        DesignerLayout.Row(rateDeclineFrame, OilUrOrDeclineRateLabel, "Oil-rate nominal Decline Rate (d) at prediction start (fraction per year)")
        DesignerLayout.Row(rateDeclineFrame, urOrDeclineRateTextBox, Nothing)
        DesignerLayout.Row(rateDeclineFrame, ReservesEtcRateLabel, "Reserves")
        DesignerLayout.Row(rateDeclineFrame, Label27, "Cum oil at plateau start (MM stb)", cumOilAtRateStartTextBox, Nothing)
        DesignerLayout.Row(rateDeclineFrame, PlateauEnd_RateLabel, "Cum oil at plateau end (MM stb)", plateauEnd_RateTextBox, Nothing)
        DesignerLayout.Row(rateDeclineFrame, Label37, "a", a_rateTextBox, Nothing, Label36, "b", b_rateTextBox, Nothing)
        DesignerLayout.Row(LiquidRateAtStartGroupBox, LiquidRateAtStartLastWelltestRadioButton, "Honour last well test")
        DesignerLayout.Row(LiquidRateAtStartGroupBox, LiquidRateAtStartLastHistoricalRadioButton, "Honour last historical")
        DesignerLayout.Row(LiquidRateAtStartGroupBox, LiquidRateAtStartUserSpecifiedRadioButton, "User specified", LiquidRateAtStartTextBox, Nothing)
        DesignerLayout.Row(LiquidRateAtEndGroupBox, LiquidRateAtEndTextBox, Nothing)
        DesignerLayout.Row(InitialOptionsGroupBox, EnterOnPlateauRadioButton, "Enter values on plateau")
        DesignerLayout.Row(InitialOptionsGroupBox, EnterPredictionStartRadioButton, "Enter values at prediction start")
        DeclineFitComboBox.Width = 260
        DesignerLayout.Row(DeclineRateOrUrGroupBox, EnterUrRadioButton, "Ultimate recovery (UR)", EnterDeclineRateRadioButton, "Decline rate")
        DesignerLayout.Row(DeclineRateOrUrGroupBox, DeclineFitComboBox, Nothing)
        DeclineFitComboBox.Items.AddRange({"Manually fit declines", "Autofit declines to historical data", "Autofit declines to welltest data"})
        DesignerLayout.Row(declineFGLRframe, optionGorTrend, "GOR trend", optionFGLR, "Free gas:liquid ratio trend", optionGasDecline, "Gas decline")
        DesignerLayout.Row(gorAtStartFrame, gorAtStartLastWellTestOption, "Honour last well test")
        DesignerLayout.Row(gorAtStartFrame, gorAtStartLastHistoricalOption, "Honour last historical")
        DesignerLayout.Row(gorAtStartFrame, gorAtStartUserSpecifiedOption, "User specified")
        DesignerLayout.Row(gorAtStartFrame, gorAtStartLabel, "GOR (kscf/stb)", gorAtStartTextBox, Nothing)
        DesignerLayout.Row(gorTrendFrame, gorAtStartFrame, "GOR at prediction start")
        DesignerLayout.Row(gorTrendFrame, gorAtEndLabel, "GOR at Oil UR (kscf/stb)", gorAtEndTextBox, Nothing)
        DesignerLayout.Row(gorTrendFrame, Label43, "Gas breakthrough at cum oil", gasBreakStartTextBox, Nothing, gasBreakStartUnitsLabel, "MM stb")
        DesignerLayout.Row(FGLRparametersFrame, Label16, "Cum oil at gas breakthrough", wf1_gasbreakthrough, Nothing, wf1_units8, "MM stb")
        DesignerLayout.Row(FGLRparametersFrame, Label9, "Free gas:liquid ratio", wf1_freeglr, Nothing, wf1_units7, "kscf/stb")
        DesignerLayout.Row(FGLRparametersFrame, Label35, "Equilibrium free-gas:liquid ratio (leave blank for well to converge to reservoir)")
        DesignerLayout.Row(FGLRparametersFrame, equilFGLRbox, Nothing, equilFGLRunits, "kscf/stb")
        DesignerLayout.Col(_SSTab1_OilDeclineTabPage, LiquidCalculationTypeFrame, "Liquid calculation", cutDeclineFrame, "Water-cut decline", rateDeclineFrame, "Oil-rate decline", LiquidRateAtStartGroupBox, "Liquid rate at start", LiquidRateAtEndGroupBox, "Liquid rate at oil UR")
        DesignerLayout.Col(_SSTab1_OilDeclineTabPage, InitialOptionsGroupBox, "Initial conditions", declineFGLRframe, "Gas calculation", gorTrendFrame, "GOR trend", FGLRparametersFrame, "Free gas:liquid ratio parameters")
        DesignerLayout.Row(Frame9, NoCutOffsOption_GasRate, "No cut-offs", CutOffOption_GasRate, "Cut-offs")
        DesignerLayout.Row(GasRateStartOptionBox, GasRateStartHonorLastWellTest, "Honour last well test")
        DesignerLayout.Row(GasRateStartOptionBox, GasRateStartHonorLastHistorical, "Honour last historical")
        DesignerLayout.Row(GasRateStartOptionBox, GasRateStartUserSpecified, "User specified", GasRateAtDeclineStartTextBox, Nothing)
        DesignerLayout.Row(gasRateDeclineFrame, optionGasExponentialRate, "Exponential", optionGasHyperbolicRate, "Hyperbolic", optionGasHarmonicRate, "Harmonic", optionGasCcurveRate, "C-curve")
        DesignerLayout.Row(gasRateDeclineFrame, Frame9, "Cut-offs")
        DesignerLayout.Row(gasRateDeclineFrame, GasRateStartOptionBox, "Gas rate at start")
        DesignerLayout.Row(gasRateDeclineFrame, gasUrOrDeclineLabel, "Gas-rate nominal Decline Rate (d) at prediction start (fraction per year)")
        DesignerLayout.Row(gasRateDeclineFrame, urOrDeclineGasRateTextBox, Nothing)
        DesignerLayout.Row(gasRateDeclineFrame, GasReservesRateLabel, "Reserves")
        DesignerLayout.Row(gasRateDeclineFrame, cumGasAtRateStartLabel, "Cumulative gas at start of decline curve plateau (Bscf)")
        DesignerLayout.Row(gasRateDeclineFrame, cumGasAtRateStartTextBox, Nothing)
        DesignerLayout.Row(gasRateDeclineFrame, plateauEnd_GasRateLabel, "Cum gas at plateau end (Bscf)", plateauEnd_GasRateTextBox, Nothing)
        DesignerLayout.Row(gasRateDeclineFrame, Label45, "a", a_GasRateTextBox, Nothing, Label44, "b", b_GasRateTextBox, Nothing)
        DesignerLayout.Row(CgrWgrAtStartGroupBox, CgrWgrStartOptionWellTestRadioButton, "Honour last well test")
        DesignerLayout.Row(CgrWgrAtStartGroupBox, CgrWgrStartOptionHistoricalsRadioButton, "Honour last historical")
        DesignerLayout.Row(CgrWgrAtStartGroupBox, CgrWgrStartUserSpecifiedRadioButton, "User specified")
        DesignerLayout.Row(CgrWgrAtStartGroupBox, CgrAtStartLabel, "OGR (stb/MMscf)", CgrAtStartTextBox, Nothing)
        DesignerLayout.Row(CgrWgrAtStartGroupBox, WgrAtStartLabel, "WGR (stb/MMscf)", WgrAtStartTextBox, Nothing)
        DesignerLayout.Row(CgrWgrAtEndGroupBox, CgrAtEndLabel, "OGR (stb/MMscf)", CgrAtEndTextBox, Nothing)
        DesignerLayout.Row(CgrWgrAtEndGroupBox, WgrAtEndLabel, "WGR (stb/MMscf)", WgrAtEndTextBox, Nothing)
        DesignerLayout.Row(InitialOptionsGroupBox_Gas, EnterOnPlateauRadioButton_Gas, "Enter values on plateau")
        DesignerLayout.Row(InitialOptionsGroupBox_Gas, EnterPredictionStartRadioButton_Gas, "Enter values at prediction start")
        DesignerLayout.Col(_SSTab1_GasTabPage, gasRateDeclineFrame, "Gas-rate decline")
        DesignerLayout.Col(_SSTab1_GasTabPage, InitialOptionsGroupBox_Gas, "Initial conditions", CgrWgrAtStartGroupBox, "OGR and WGR at start", CgrWgrAtEndGroupBox, "OGR and WGR at gas UR")
        DeclineRateOrUrGroupBox.Text = "Enter" : _SSTab1_OilDeclineTabPage.Controls.Add(DeclineRateOrUrGroupBox)
        DeclineRateOrUrGroupBox.Location = New Point(Math.Max(InitialOptionsGroupBox.Right, InitialOptionsGroupBox_Gas.Right) + 6, InitialOptionsGroupBox.Top)
        DesignerLayout.Row(InflowEquationGroupBox, LinearInflowRadioButton, "Linear (productivity index)", GppRadioButton, "Gas pseudo-pressure")
        DesignerLayout.Row(LinearInflowGroupBox, PI_label, "Productivity index", wf1_pi, Nothing, PIunitsLabel, "stb/day/psi")
        DesignerLayout.Row(LinearInflowGroupBox, CalculateLinearInflowParametersButton, "Calculate from well test...")
        DesignerLayout.Row(GppFactorsGroupBox, Gpp_A_Label, "A", Gpp_A_TextBox, Nothing, Gpp_A_UnitLabel, "(psi².day)/(cp.kscf)")
        DesignerLayout.Row(GppFactorsGroupBox, Gpp_F_Label, "F", Gpp_F_TextBox, Nothing, Gpp_F_UnitsLabel, "(psi².day²)/(cp.(kscf)²)")
        DesignerLayout.Row(GppFactorsGroupBox, CalculateInflowParametersButton, "Calculate from well tests...")
        FlowLayoutPanel1.AutoSize = True : FlowLayoutPanel1.Controls.AddRange({LinearInflowGroupBox, GppFactorsGroupBox}) : FlowLayoutPanel1.Size = FlowLayoutPanel1.PreferredSize
        LinearInflowGroupBox.Text = "Linear inflow" : GppFactorsGroupBox.Text = "Gas pseudo-pressure factors"
        DesignerLayout.Row(LocalReservoirGroupBox, PResFromReservoirOption, "Reservoir", PResFromBHPOption, "From BHP", PResFromTHPOption, "From THP")
        DesignerLayout.Row(ResDatumShiftGroupBox, PressureDatumShiftLabel, "Pressure datum shift", PressureDatumShiftTextBox, Nothing, PressureDatumShiftUnitsLabel, "psi")
        FlowLayoutPanel2.AutoSize = True : FlowLayoutPanel2.Controls.AddRange({LocalReservoirGroupBox, ResDatumShiftGroupBox}) : FlowLayoutPanel2.Size = FlowLayoutPanel2.PreferredSize
        LocalReservoirGroupBox.Text = "Local reservoir pressure" : ResDatumShiftGroupBox.Text = "Reservoir datum shift"
        tubingNameTextBox.Width = 260
        DesignerLayout.Row(VFPInputGroupBox, PipelineNameLabel, "Tubing (VFP table)", tubingNameTextBox, Nothing, tubingNameBrowseButton, "Browse...")
        DesignerLayout.Row(VFPInputGroupBox, FprDataCheckBox, "Report flow-pressure data", Label6, "Tubing performance relates THP to BHP")
        DesignerLayout.Row(THPGroupBox, VFPInputGroupBox, "Tubing")
        DesignerLayout.Stack(PressuresTabPage, InflowEquationGroupBox, "Inflow equation", FlowLayoutPanel1, Nothing, FlowLayoutPanel2, Nothing, THPGroupBox, "Tubing head pressure")
        SplitContainer1.Size = New Size(1000, 600) : SplitContainer1.SplitterDistance = 580 : SplitContainer1.FixedPanel = FixedPanel.Panel2
        SplitContainer2.Size = New Size(416, 600) : SplitContainer2.SplitterDistance = 298
        SplitContainer3.Size = New Size(416, 298) : SplitContainer3.SplitterDistance = 206 : SplitContainer4.Size = New Size(416, 298) : SplitContainer4.SplitterDistance = 206
        DesignerLayout.DockIn(MainChartBottomPanel, DockStyle.Right, EditChartButton, UndockChartButton)
        EditChartButton.Text = "Edit chart..."
        UndockChartButton.Text = "Undock"
        DesignerLayout.DockIn(MainChartBottomPanel, DockStyle.Left, AutoScaleOnWellChangeCheckBox, SwapCurvesWithScenarioCheckBox)
        AutoScaleOnWellChangeCheckBox.Text = "Auto-scale on change of well"
        SwapCurvesWithScenarioCheckBox.Text = "Swap curves with scenario change"
        For Each c As Control In MainChartBottomPanel.Controls : c.AutoSize = True : Next
        MainChartBottomPanel.Height = 30
        DesignerLayout.DockIn(SplitContainer1.Panel1, DockStyle.Fill, RateChartContainer)
        DesignerLayout.DockIn(SplitContainer1.Panel1, DockStyle.Bottom, MainChartBottomPanel)
        For Each b In {EnlargeButton1, EnlargeButton2, EnlargeButton3, EnlargeButton4} : b.Text = "Enlarge" : b.SetBounds(2, 2, 60, 23) : Next
        For Each b In {UndockButton1, UndockButton2, UndockButton3, UndockButton4} : b.Text = "Undock" : b.SetBounds(64, 2, 60, 23) : Next
        SplitContainer3.Panel1.Controls.AddRange({EnlargeButton1, UndockButton1}) : SplitContainer3.Panel2.Controls.AddRange({EnlargeButton2, UndockButton2})
        SplitContainer4.Panel1.Controls.AddRange({EnlargeButton3, UndockButton3}) : SplitContainer4.Panel2.Controls.AddRange({EnlargeButton4, UndockButton4})
        DesignerLayout.DockIn(SplitContainer3.Panel1, DockStyle.Fill, WcCumChartContainer)
        DesignerLayout.DockIn(SplitContainer3.Panel2, DockStyle.Fill, RateCumChartContainer)
        DesignerLayout.DockIn(SplitContainer4.Panel1, DockStyle.Fill, PZChartContainer)
        DesignerLayout.DockIn(SplitContainer4.Panel2, DockStyle.Fill, FGLRChartContainer)
        DesignerLayout.DockIn(SplitContainer2.Panel1, DockStyle.Fill, SplitContainer3)
        DesignerLayout.DockIn(SplitContainer2.Panel2, DockStyle.Fill, SplitContainer4)
        DesignerLayout.DockIn(SplitContainer1.Panel2, DockStyle.Fill, SplitContainer2)
        SplitContainer2.Orientation = Orientation.Horizontal
        DesignerLayout.DockIn(ChartsTabPage, DockStyle.Fill, SplitContainer1)
        DesignerLayout.Row(Frame4, RatesMultiplierLabel, "Rates multiplier", ratesMultiplierTextbox, Nothing)
        DesignerLayout.Row(Frame4, ReservesMultiplierLabel, "Reserves multiplier", reservesMultiplierTextBox, Nothing)
        DesignerLayout.Row(Frame4, ValueMultiplierLabel, "Value multiplier", ValueMultiplierTextBox, Nothing)
        DesignerLayout.Row(Frame4, wellCountLabel, "Well count contribution", wellCountTextBox, Nothing)
        DesignerLayout.Row(UdfWeightsGroupBox, Label13, "Oil", UdfOilWeightTextBox, Nothing, UdfOilWeightUnitsLabel, "per stb")
        DesignerLayout.Row(UdfWeightsGroupBox, Label19, "Water", UdfWaterWeightTextBox, Nothing, UdfWaterWeightUnitsLabel, "per stb")
        DesignerLayout.Row(UdfWeightsGroupBox, Label26, "Lift gas", UdfLiftGasWeightTextBox, Nothing, UdfLiftGasWeightUnitsLabel, "per kscf")
        DesignerLayout.Row(UdfWeightsGroupBox, Label28, "Produced gas", UdfPGasWeightTextBox, Nothing, UdfProdGasWeightUnitsLabel, "per kscf")
        DesignerLayout.Row(OilDensityGroupBox, OriginalOilDensityLabel, "Original oil density", OriginalOilDensityTextBox, Nothing, OriginalOilDensityUnitsLabel, "deg API")
        DesignerLayout.Row(OilDensityGroupBox, dDensity_dCumLabel, "Change of density with cumulative", dDensity_dCumTextBox, Nothing, dDensity_dCumUnitsLabel, "deg API / MM stb")
        DesignerLayout.Stack(MultipliersTabPage, Frame4, "Multipliers", UdfWeightsGroupBox, "User-defined function weights", OilDensityGroupBox, "Oil density")
        DesignerLayout.Row(powerUsedGroupBox, Label5, "Base load", powerBaseLoadTextBox, Nothing, powerBaseLoadUnitsLabel, "kW")
        DesignerLayout.Row(powerUsedGroupBox, Label20, "Per oil rate", powerForOilTextBox, Nothing, powerForOilUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label22, "Per water rate", PowerForWaterTextBox, Nothing, powerForWaterUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label25, "Per total gas rate", powerForTotalGasTextBox, Nothing, powerForTotalGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Row(powerUsedGroupBox, Label29, "Per lift gas rate", powerForLiftGasTextBox, Nothing, powerForLiftGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Row(powerUsedGroupBox, Label30, "Per injected water rate", powerForInjWaterTextBox, Nothing, powerForInjWaterUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label32, "Per injected gas rate", powerForInjGasTextBox, Nothing, powerForInjGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Stack(PowerTabPage, powerUsedGroupBox, "Power used")
        RemarksTextBox.Multiline = True : RemarksTextBox.ScrollBars = ScrollBars.Vertical
        DesignerLayout.DockIn(_SSTab1_TabPage5, DockStyle.Fill, RemarksTextBox)
        DesignerLayout.DockIn(ContentContainer, DockStyle.Fill, SSTab1)
        DesignerLayout.DockIn(Me, DockStyle.Fill, ContentContainer)
        ContentContainer.BringToFront()
        ClientSize = New Size(1000, 720) : Name = "EditWellForm" : Text = "Edit Well"
        ResumeLayout(False)
        DesignerLayout.NameAll(Me)
    End Sub

End Class
