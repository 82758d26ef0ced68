Partial Class EditNodeForm
    Inherits FUTURE.EditRunEntityForm

    Friend WithEvents otherNetworkCheck As CheckBox
    Friend WithEvents BasicDataGroupBox As GroupBox
    Friend WithEvents pf1_uptime As TextBox
    Friend WithEvents pf1_activecheck As CheckBox
    Friend WithEvents pf1_name As TextBox
    Friend WithEvents ParentNodeComboBox As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents pf1_network As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents SettingsTab As TabPage
    Friend WithEvents RemarksTab As TabPage
    Friend WithEvents RemarksTextBox As TextBox
    Friend WithEvents SplitTabPage As TabPage
    Friend WithEvents ConversionTabPage As TabPage
    Friend WithEvents CarryThroughGroupBox As GroupBox
    Friend WithEvents FractionNotesLabel As Label
    Friend WithEvents OilCarryThroughTextBox As TextBox
    Friend WithEvents GasCarryThroughTextBox As TextBox
    Friend WithEvents OilFractionLabel As Label
    Friend WithEvents WaterFractionLabel As Label
    Friend WithEvents WaterCarryThroughTextBox As TextBox
    Friend WithEvents GasFractionLabel As Label
    Friend WithEvents FixedFractionsRadioButton As RadioButton
    Friend WithEvents VariableFractionsRadioButton As RadioButton
    Friend WithEvents gridConversionFactors As FUTURE.EvvezoDataGridView
    Friend WithEvents lablMassBalancePrmpt As Label
    Friend WithEvents lblMassBalanceField As Label
    Friend WithEvents KeyNodeCheckBox As CheckBox
    Friend WithEvents ConversionCheckBox As CheckBox
    Friend WithEvents SingleVariableFractionRadioButton As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents StepParentLabel As Label
    Friend WithEvents UdfCarryThroughTextBox As TextBox
    Friend WithEvents UdfFractionLabel As Label
    Friend WithEvents StepParentComboBox As ComboBox
    Friend WithEvents Label29 As Label
    Friend WithEvents UptimeGroupBox As GroupBox
    Friend WithEvents IndependentUptimeRadioButton As RadioButton
    Friend WithEvents DependentUptimeRadioButton As RadioButton
    Friend WithEvents ConstraintsTabPage As TabPage
    Friend WithEvents ConstraintsGroupBox As GroupBox
    Friend WithEvents Label19 As Label
    Friend WithEvents H2SLabel As Label
    Friend WithEvents H2SFractionTextBox As TextBox
    Friend WithEvents CO2FractionTextBox As TextBox
    Friend WithEvents CO2Label As Label
    Friend WithEvents ConstraintsFromActivitiesGroupBox As GroupBox
    Friend WithEvents ShowPlannedChangesButton As Button
    Friend WithEvents ShowCurbsButton As Button
    Friend WithEvents CalendarOrOperatingDaysGroupBox As GroupBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        AbandonmentGasRateTextBox = New TextBox : AbandonmentOilRateTextBox = New TextBox : AbandonmentGasRateUnitsLabel = New Label
        AbandonmentOilRateUnitsLabel = New Label : AbandonmentGasRateLabel = New Label : AbandonmentOilRateLabel = New Label
        AbandonmentGorTextBox = New TextBox : AbandonmentWaterCutTextBox = New TextBox : AbandonmentGorUnitsLabel = New Label : units6 = New Label
        AbandonmentGORLabel = New Label : AbandonmentCutLabel = New Label : GasLiftTargetTGLRbox = New TextBox : GasLiftTargetTGLRUnitsLabel = New Label
        GasLiftTargetTGLRLabel = New Label : powerInfoLabel = New Label : fuelGasUnitsLabel = New Label : fuelGasTextBox = New TextBox
        fuelOilUnitsLabel = New Label : fuelOilTextBox = New TextBox : GeneratesPowerCheckBox = New CheckBox : UptimeFromSplitRadioButton = New RadioButton
        otherNetworkCheck = New CheckBox : BasicDataGroupBox = New GroupBox : pf1_uptime = New TextBox : pf1_activecheck = New CheckBox : pf1_name = New TextBox
        ParentNodeComboBox = New ComboBox : Label4 = New Label : pf1_network = New Label : Label1 = New Label : Label3 = New Label : TabControl1 = New TabControl
        SettingsTab = New TabPage : RemarksTab = New TabPage : RemarksTextBox = New TextBox : SplitTabPage = New TabPage : ConversionTabPage = New TabPage
        CarryThroughGroupBox = New GroupBox : FractionNotesLabel = New Label : OilCarryThroughTextBox = New TextBox : GasCarryThroughTextBox = New TextBox
        OilFractionLabel = New Label : WaterFractionLabel = New Label : WaterCarryThroughTextBox = New TextBox : GasFractionLabel = New Label
        FixedFractionsRadioButton = New RadioButton : VariableFractionsRadioButton = New RadioButton : gridConversionFactors = New EvvezoDataGridView
        lablMassBalancePrmpt = New Label : lblMassBalanceField = New Label : KeyNodeCheckBox = New CheckBox : ConversionCheckBox = New CheckBox
        SingleVariableFractionRadioButton = New RadioButton : Label6 = New Label : StepParentLabel = New Label : UdfCarryThroughTextBox = New TextBox
        UdfFractionLabel = New Label : StepParentComboBox = New ComboBox : Label29 = New Label : UptimeGroupBox = New GroupBox
        IndependentUptimeRadioButton = New RadioButton : DependentUptimeRadioButton = New RadioButton : ConstraintsTabPage = New TabPage
        ConstraintsGroupBox = New GroupBox : Label19 = New Label : H2SLabel = New Label : H2SFractionTextBox = New TextBox : CO2FractionTextBox = New TextBox
        CO2Label = New Label : ConstraintsFromActivitiesGroupBox = New GroupBox : ShowPlannedChangesButton = New Button : ShowCurbsButton = New Button
        CalendarOrOperatingDaysGroupBox = New GroupBox : OperatingDayConstraintsRadioButton = New RadioButton
        CalendarDayConstraintsRadioButton = New RadioButton : Label14 = New Label : UdfConstraintTextBox = New TextBox : UdfLabel = New Label
        MinimumConstraintsRadioButton = New RadioButton : EqualitiesConstraintsRadioButton = New RadioButton : MaximumConstraintsRadioButton = New RadioButton
        pf1_units6 = New Label : _pf1_maxrates_6 = New TextBox : Label15 = New Label : _pf1_maxrates_1 = New TextBox : pf1_units5 = New Label
        pf1_units4 = New Label : pf1_units3 = New Label : pf1_units2 = New Label : pf1_units1 = New Label : _pf1_maxrates_4 = New TextBox : Label8 = New Label
        _pf1_maxrates_3 = New TextBox : Label10 = New Label : _pf1_maxrates_2 = New TextBox : _pf1_maxrates_5 = New TextBox : Label11 = New Label
        Label12 = New Label : Label13 = New Label : CoordinatesGroupBox = New GroupBox : xCoordinateBox = New TextBox : Label5 = New Label : Label7 = New Label
        yCoordinateBox = New TextBox : Label9 = New Label : Label37 = New Label : Label36 = New Label : WaterCutConstraintTextBox = New TextBox
        PgorConstraintUnitsLabel = New Label : TgorConstraintUnitsLabel = New Label : Label40 = New Label : Label41 = New Label
        PgorConstraintTextBox = New TextBox : Label42 = New Label : TgorConstraintTextBox = New TextBox : Label43 = New Label : UdfUnitsLabel = New Label
        DiagramTabPage = New TabPage : DiagramPropertiesEditor = New EvvezoPictogramUserEditControl : PressureTabPage = New TabPage
        VFPInputGroupBox = New GroupBox : PressureResidualUnitsLabel = New Label : Label34 = New Label : PressureResidualTextBox = New TextBox
        ConstraintScalingGroupBox = New GroupBox : Label35 = New Label : Label33 = New Label : FractionAtZeroPressureTextBox = New TextBox : Label32 = New Label
        ReferencePressureTextBox = New TextBox : ReferencePressureLabel = New Label : ConstraintScalingCheckBox = New CheckBox : Label28 = New Label
        PipeEndPressureIsMinRadioButton = New RadioButton : PipeEndPressureIsEqualityRadioButton = New RadioButton
        PipeEndPressureIsMaxRadioButton = New RadioButton : PipeEndPressureTextBox = New TextBox : PipeEndPressureUnitsLabel = New Label
        PipelineLinearCoefficentsGroupBox = New GroupBox : dBHP_dTHPLabel = New Label : dBHP_dOilRateLabel = New Label : dBHP_dWaterRateLabel = New Label
        dBHP_dGasRateLabel = New Label : BHPconstantLabel = New Label : dBHP_dGasRateTextBox = New TextBox : dBHP_dWaterRateTextBox = New TextBox
        Label18 = New Label : dBHP_dOilRateTextBox = New TextBox : Label20 = New Label : BHPconstantTextBox = New TextBox : Label21 = New Label
        dBHP_dTHPTextBox = New TextBox : Label22 = New Label : Label23 = New Label : FprDataCheckBox = New CheckBox
        ControllablePressureDropCheckBox = New CheckBox : PipelineNameLabel = New Label : Label2 = New Label : PressureLimitGroupBox = New GroupBox
        Label31 = New Label : ManifoldPressureIsMinRadioButton = New RadioButton : ManifoldPressureIsEqualityRadioButton = New RadioButton
        ManifoldPressureIsMaxRadioButton = New RadioButton : ManifoldPressureTextBox = New TextBox : ManifoldPressureUnitsLabel = New Label
        tubingNameTextBox = New TextBox : tubingNameBrowseButton = New Button : PCalcLinearOption = New RadioButton : PCalcVFPTableOption = New RadioButton
        Label25 = New Label : Label24 = New Label : PCalcSelectionFlowLayoutPanel = New FlowLayoutPanel : PCalcHeadTableOption = New RadioButton
        PCalcRatioTableOption = New RadioButton : LiquidHeadDGV = New EvvezoDataGridView : GasCompressionDGV = New EvvezoDataGridView
        CalculatePressuresCheckBox = New CheckBox : PCalcGroupBox = New GroupBox : Panel2 = New Panel : Panel1 = New Panel
        LiqRateColumn = New DataGridViewTextBoxColumn : PressureHeadColumn = New DataGridViewTextBoxColumn : GasRateColumn = New DataGridViewTextBoxColumn
        CompressionRatioColumn = New DataGridViewTextBoxColumn : SalesTabPage = New TabPage : SalesAllocationMethodGroupBox = New GroupBox
        AllocationCategoryComboBox = New ComboBox : Label17 = New Label : SalesAllocationByFlowFromWellToNodeRadioButton = New RadioButton
        SalesAllocationByWellHeadRatesRadioButton = New RadioButton : SalesObjectiveGroupBox = New GroupBox : salesPowerCostTextBox = New TextBox
        salesUDFValueTextBox = New TextBox : salesOilValueTextBox = New TextBox : salesWaterValueTextBox = New TextBox : salesGasValueTextBox = New TextBox
        salesGHGCostTextBox = New TextBox : Label50 = New Label : Label49 = New Label : Label48 = New Label : Label47 = New Label : Label46 = New Label
        _Label45_0 = New Label : Labl4 = New Label : LiftGasMethodGroupBox = New GroupBox : LiftGasFromWellsRadioButton = New RadioButton
        LiftGasCompressorRadioButton = New RadioButton : LiftGasSupplyCheckBox = New CheckBox : injGasUnitLabel = New Label
        injGasConstraintTextBox = New TextBox : Label53 = New Label : injWaterUnitLabel = New Label : Label51 = New Label
        injWaterConstraintTextBox = New TextBox : PowerConstraintUnitsLabel = New Label : powerConstraintTextBox = New TextBox : Label44 = New Label
        GHGConstraintUnitsLabel = New Label : GHGConstraintTextBox = New TextBox : Label38 = New Label : salesGhgCostUnitsLabel = New Label
        salesPowerCostUnitsLabel = New Label : salesUDFValueUnitLabel = New Label : salesGasValueUnitLabel = New Label : salesWaterValueUnitLabel = New Label
        salesOilValueUnitLabel = New Label : GHGfromGasUnitLabel = New Label : Label52 = New Label : GHGfromOilTextBox = New TextBox : Label54 = New Label
        GHGfromGasTextBox = New TextBox : GHGfromOilUnitLabel = New Label : GHGSourceCheckBox = New CheckBox : Label26 = New Label
        IsSalesPointCheckBox = New CheckBox : colGas = New DataGridViewTextBoxColumn : colOil = New DataGridViewTextBoxColumn
        Water = New DataGridViewTextBoxColumn : colUdf = New DataGridViewTextBoxColumn : PowerTabPage = New TabPage : powerUsedGroupBox = New GroupBox
        powerForLiftGasTextBox = New TextBox : Label45 = New Label : powerForLiftGasUnitsLabel = New Label : powerForInjGasTextBox = New TextBox
        powerBaseLoadTextBox = New TextBox : powerForInjWaterTextBox = New TextBox : powerForOilTextBox = New TextBox : PowerForWaterTextBox = New TextBox
        powerForTotalGasTextBox = New TextBox : powerForInjGasUnitsLabel = New Label : Label57 = New Label : Label60 = New Label : Label61 = New Label
        Label62 = New Label : Label63 = New Label : Label64 = New Label : powerForInjWaterUnitsLabel = New Label : powerForTotalGasUnitsLabel = New Label
        powerForWaterUnitsLabel = New Label : powerForOilUnitsLabel = New Label : powerBaseLoadUnitsLabel = New Label : PowerGenerationGroupBox = New GroupBox
        fuelOilLabel = New Label : fuelGasLabel = New Label : Label30 = New Label : SpecifyGHGValuesRadioButton = New RadioButton
        CalculateGHGFromCompositionRadioButton = New RadioButton : GHGEmissionValuesPanel = New Panel : ShowOtherLinksButton = New Button
        LinkDescriptionLabel = New Label : LinksCountLabel = New Label : AbandonmentGroupBox = New GroupBox : NetworkNameLabel = New Label
        CurbCountLabel = New Label : PlannedChangeCountLabel = New Label : ReversibleStepParentFlowCheckBox = New CheckBox
        ReversibleParentFlowCheckBox = New CheckBox : WellCountGroupBox = New GroupBox : Label27 = New Label : Label16 = New Label
        MaxWellCountTextBox = New TextBox : CurrentWellCountLabel = New Label : LiftGasUsedUnitsLabel = New Label : LiftGasUsedTextBox = New TextBox
        Label55 = New Label : TwoParentUptimeGroupBox = New GroupBox : UptimeMaximumRadioButton = New RadioButton : UptimeMinimumRadioButton = New RadioButton
        SuspendLayout()
        TabControl1.TabPages.AddRange({SettingsTab, ConstraintsTabPage, SplitTabPage, ConversionTabPage, PressureTabPage, SalesTabPage, PowerTabPage, DiagramTabPage, RemarksTab})
        For Each pg As TabPage In TabControl1.TabPages : pg.AutoScroll = True : pg.UseVisualStyleBackColor = True : Next
        SettingsTab.Text = "Settings" : ConstraintsTabPage.Text = "Constraints" : SplitTabPage.Text = "Split" : ConversionTabPage.Text = "Conversion" : PressureTabPage.Text = "Pressure"
        SalesTabPage.Text = "Sales" : PowerTabPage.Text = "Power and GHG" : DiagramTabPage.Text = "Diagram" : RemarksTab.Text = "Remarks"
        pf1_name.Width = 170
        DesignerLayout.Row(BasicDataGroupBox, Label1, "Name", pf1_name, Nothing, pf1_activecheck, "Active")
        DesignerLayout.Row(BasicDataGroupBox, Label6, "Network", NetworkNameLabel, Nothing)
        DesignerLayout.Row(BasicDataGroupBox, pf1_network, Nothing)
        DesignerLayout.Row(BasicDataGroupBox, Label3, "Parent node", ParentNodeComboBox, Nothing, ReversibleParentFlowCheckBox, "Reversible flow")
        DesignerLayout.Row(BasicDataGroupBox, StepParentLabel, "Step-parent node", StepParentComboBox, Nothing, ReversibleStepParentFlowCheckBox, "Reversible flow")
        DesignerLayout.Row(BasicDataGroupBox, otherNetworkCheck, "Show nodes of other networks")
        DesignerLayout.Row(BasicDataGroupBox, Label4, "Uptime (fraction)", pf1_uptime, Nothing)
        DesignerLayout.Row(UptimeGroupBox, IndependentUptimeRadioButton, "Independent of parent", DependentUptimeRadioButton, "Dependent on parent")
        DesignerLayout.Row(TwoParentUptimeGroupBox, UptimeFromSplitRadioButton, "From split", UptimeMaximumRadioButton, "Maximum of parents", UptimeMinimumRadioButton, "Minimum of parents")
        DesignerLayout.Row(LiftGasMethodGroupBox, LiftGasFromWellsRadioButton, "From wells", LiftGasCompressorRadioButton, "From compressor")
        DesignerLayout.Row(CoordinatesGroupBox, Label5, "X", xCoordinateBox, Nothing, Label7, "Y", yCoordinateBox, Nothing, Label9, "(map position)")
        DesignerLayout.Row(SettingsTab, KeyNodeCheckBox, "Key node", IsSalesPointCheckBox, "Sales point", LiftGasSupplyCheckBox, "Lift gas supply", GHGSourceCheckBox, "GHG source")
        DesignerLayout.Row(SettingsTab, LinkDescriptionLabel, "Links from production:", LinksCountLabel, "No additional links", ShowOtherLinksButton, "Show links...")
        DesignerLayout.Stack(SettingsTab, BasicDataGroupBox, "Basic data", UptimeGroupBox, "Uptime", TwoParentUptimeGroupBox, "Uptime with two parents", LiftGasMethodGroupBox, "Lift gas method", CoordinatesGroupBox, "Coordinates")
        DesignerLayout.Row(CalendarOrOperatingDaysGroupBox, CalendarDayConstraintsRadioButton, "Calendar-day rates", OperatingDayConstraintsRadioButton, "Operating-day rates")
        DesignerLayout.Row(ConstraintsGroupBox, Label19, "(leave blank for no constraint)")
        DesignerLayout.Row(ConstraintsGroupBox, Label14, "Constraint type", MaximumConstraintsRadioButton, "Maximum", EqualitiesConstraintsRadioButton, "Equality", MinimumConstraintsRadioButton, "Minimum")
        DesignerLayout.Row(ConstraintsGroupBox, CalendarOrOperatingDaysGroupBox, "Rates are")
        DesignerLayout.Row(ConstraintsGroupBox, Label13, "Oil rate", _pf1_maxrates_1, Nothing, pf1_units1, "stb/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label12, "Water rate", _pf1_maxrates_2, Nothing, pf1_units2, "stb/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label10, "Liquid rate", _pf1_maxrates_3, Nothing, pf1_units3, "stb/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label8, "Total gas rate", _pf1_maxrates_4, Nothing, pf1_units4, "kscf/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label11, "Lift gas rate", _pf1_maxrates_5, Nothing, pf1_units5, "kscf/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label15, "Produced gas rate", _pf1_maxrates_6, Nothing, pf1_units6, "kscf/day")
        DesignerLayout.Row(ConstraintsGroupBox, UdfLabel, "UDF rate", UdfConstraintTextBox, Nothing, UdfUnitsLabel, Nothing)
        DesignerLayout.Row(ConstraintsGroupBox, Label53, "Gas injection rate", injGasConstraintTextBox, Nothing, injGasUnitLabel, "kscf/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label51, "Water injection rate", injWaterConstraintTextBox, Nothing, injWaterUnitLabel, "stb/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label44, "Power", powerConstraintTextBox, Nothing, PowerConstraintUnitsLabel, "kW")
        DesignerLayout.Row(ConstraintsGroupBox, Label38, "GHG emissions", GHGConstraintTextBox, Nothing, GHGConstraintUnitsLabel, "t/day")
        DesignerLayout.Row(ConstraintsGroupBox, Label55, "Lift gas used", LiftGasUsedTextBox, Nothing, LiftGasUsedUnitsLabel, "kscf/day")
        DesignerLayout.Row(ConstraintsGroupBox, GasLiftTargetTGLRLabel, "Gas lift target TGLR", GasLiftTargetTGLRbox, Nothing, GasLiftTargetTGLRUnitsLabel, "kscf/stb")
        DesignerLayout.Row(ConstraintsGroupBox, Label36, "Maximum water cut", WaterCutConstraintTextBox, Nothing, Label37, "fraction")
        DesignerLayout.Row(ConstraintsGroupBox, Label40, "Maximum produced GOR", PgorConstraintTextBox, Nothing, PgorConstraintUnitsLabel, "kscf/stb")
        DesignerLayout.Row(ConstraintsGroupBox, Label41, "Maximum total GOR", TgorConstraintTextBox, Nothing, TgorConstraintUnitsLabel, "kscf/stb")
        DesignerLayout.Row(ConstraintsGroupBox, H2SLabel, "Maximum H2S fraction", H2SFractionTextBox, Nothing, Label42, "fraction")
        DesignerLayout.Row(ConstraintsGroupBox, CO2Label, "Maximum CO2 fraction", CO2FractionTextBox, Nothing, Label43, "fraction")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentOilRateLabel, "Minimum oil rate", AbandonmentOilRateTextBox, Nothing, AbandonmentOilRateUnitsLabel, "stb/day")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentGasRateLabel, "Minimum gas rate", AbandonmentGasRateTextBox, Nothing, AbandonmentGasRateUnitsLabel, "kscf/day")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentGORLabel, "Maximum GOR", AbandonmentGorTextBox, Nothing, AbandonmentGorUnitsLabel, "kscf/stb")
        DesignerLayout.Row(AbandonmentGroupBox, AbandonmentCutLabel, "Maximum water cut", AbandonmentWaterCutTextBox, Nothing, units6, "fraction")
        DesignerLayout.Row(WellCountGroupBox, Label27, "Current well count", CurrentWellCountLabel, "0")
        DesignerLayout.Row(WellCountGroupBox, Label16, "Maximum well count", MaxWellCountTextBox, Nothing)
        DesignerLayout.Row(ConstraintsFromActivitiesGroupBox, ShowCurbsButton, "Curbs...", CurbCountLabel, "0 curbs")
        DesignerLayout.Row(ConstraintsFromActivitiesGroupBox, ShowPlannedChangesButton, "Planned changes...", PlannedChangeCountLabel, "0 planned changes")
        DesignerLayout.Stack(ConstraintsTabPage, ConstraintsGroupBox, "Constraints", AbandonmentGroupBox, "Abandonment", WellCountGroupBox, "Well count", ConstraintsFromActivitiesGroupBox, "Constraints from activities")
        DesignerLayout.Row(CarryThroughGroupBox, FixedFractionsRadioButton, "Fixed fractions", VariableFractionsRadioButton, "Variable fractions", SingleVariableFractionRadioButton, "Single variable fraction")
        DesignerLayout.Row(CarryThroughGroupBox, OilFractionLabel, "Oil Fraction", OilCarryThroughTextBox, Nothing)
        DesignerLayout.Row(CarryThroughGroupBox, GasFractionLabel, "Gas Fraction", GasCarryThroughTextBox, Nothing)
        DesignerLayout.Row(CarryThroughGroupBox, WaterFractionLabel, "Water Fraction", WaterCarryThroughTextBox, Nothing)
        DesignerLayout.Row(CarryThroughGroupBox, UdfFractionLabel, "UDF Fraction", UdfCarryThroughTextBox, Nothing)
        DesignerLayout.Row(CarryThroughGroupBox, FractionNotesLabel, "(Specify values between zero and one.)")
        DesignerLayout.Row(SplitTabPage, Label29, "Fractions of the flow carried through to the step-parent node")
        DesignerLayout.Stack(SplitTabPage, CarryThroughGroupBox, "Carry-through to step-parent")
        gridConversionFactors.Columns.AddRange({colGas, colOil, Water, colUdf}) : gridConversionFactors.AllowUserToAddRows = False : gridConversionFactors.Size = New Size(520, 200)
        colGas.HeaderText = "To gas" : colOil.HeaderText = "To oil" : Water.HeaderText = "To water" : colUdf.HeaderText = "To UDF"
        DesignerLayout.Row(ConversionTabPage, ConversionCheckBox, "Convert fluids at this node")
        DesignerLayout.Row(ConversionTabPage, gridConversionFactors, Nothing)
        DesignerLayout.Row(ConversionTabPage, lablMassBalancePrmpt, "Gas mass out / mass in", lblMassBalanceField, Nothing)
        DesignerLayout.Row(PCalcSelectionFlowLayoutPanel, PCalcVFPTableOption, "VFP table", PCalcLinearOption, "Linear coefficients", PCalcHeadTableOption, "Liquid head table", PCalcRatioTableOption, "Compression ratio table")
        PCalcSelectionFlowLayoutPanel.AutoSize = True : PCalcSelectionFlowLayoutPanel.Size = PCalcSelectionFlowLayoutPanel.PreferredSize
        PCalcLinearOption.Checked = True
        tubingNameTextBox.Width = 260
        DesignerLayout.Row(VFPInputGroupBox, PipelineNameLabel, "Pipeline", tubingNameTextBox, Nothing, tubingNameBrowseButton, "Browse...")
        DesignerLayout.Row(VFPInputGroupBox, FprDataCheckBox, "Report flow-pressure data", Label2, "VFP table gives inlet pressure from outlet pressure and rates")
        DesignerLayout.Row(VFPInputGroupBox, Label34, "Maximum pressure residual", PressureResidualTextBox, Nothing, PressureResidualUnitsLabel, "psi")
        DesignerLayout.Row(PipelineLinearCoefficentsGroupBox, Label18, "Constant", BHPconstantTextBox, Nothing, BHPconstantLabel, "psia")
        DesignerLayout.Row(PipelineLinearCoefficentsGroupBox, Label20, "d(inlet P)/d(outlet P)", dBHP_dTHPTextBox, Nothing, dBHP_dTHPLabel, "psi/psi")
        DesignerLayout.Row(PipelineLinearCoefficentsGroupBox, Label21, "d(inlet P)/d(oil rate)", dBHP_dOilRateTextBox, Nothing, dBHP_dOilRateLabel, "psi/(stb/day)")
        DesignerLayout.Row(PipelineLinearCoefficentsGroupBox, Label22, "d(inlet P)/d(water rate)", dBHP_dWaterRateTextBox, Nothing, dBHP_dWaterRateLabel, "psi/(stb/day)")
        DesignerLayout.Row(PipelineLinearCoefficentsGroupBox, Label23, "d(inlet P)/d(gas rate)", dBHP_dGasRateTextBox, Nothing, dBHP_dGasRateLabel, "psi/(kscf/day)")
        LiquidHeadDGV.Columns.AddRange({LiqRateColumn, PressureHeadColumn}) : GasCompressionDGV.Columns.AddRange({GasRateColumn, CompressionRatioColumn})
        LiqRateColumn.HeaderText = "Liquid rate" : PressureHeadColumn.HeaderText = "Pressure head" : GasRateColumn.HeaderText = "Gas rate" : CompressionRatioColumn.HeaderText = "Compression ratio"
        Panel1.Size = New Size(300, 160) : Panel2.Size = New Size(300, 160)
        DesignerLayout.DockIn(Panel1, DockStyle.Fill, LiquidHeadDGV)
        DesignerLayout.DockIn(Panel2, DockStyle.Fill, GasCompressionDGV)
        DesignerLayout.Row(PCalcGroupBox, Label24, "Calculate inlet pressure from")
        DesignerLayout.Row(PCalcGroupBox, PCalcSelectionFlowLayoutPanel, Nothing)
        DesignerLayout.Row(PCalcGroupBox, VFPInputGroupBox, "VFP table input")
        DesignerLayout.Row(PCalcGroupBox, PipelineLinearCoefficentsGroupBox, "Linear coefficients")
        DesignerLayout.Row(PCalcGroupBox, Label25, "Rate and pressure table")
        DesignerLayout.Row(PCalcGroupBox, Panel1, Nothing, Panel2, Nothing)
        DesignerLayout.Row(PCalcGroupBox, Label28, "Pipe end pressure", PipeEndPressureTextBox, Nothing, PipeEndPressureUnitsLabel, "psia")
        DesignerLayout.Row(PCalcGroupBox, PipeEndPressureIsMaxRadioButton, "Maximum", PipeEndPressureIsEqualityRadioButton, "Equality", PipeEndPressureIsMinRadioButton, "Minimum")
        DesignerLayout.Row(PressureLimitGroupBox, Label31, "Manifold pressure", ManifoldPressureTextBox, Nothing, ManifoldPressureUnitsLabel, "psia")
        DesignerLayout.Row(PressureLimitGroupBox, ManifoldPressureIsMaxRadioButton, "Maximum", ManifoldPressureIsEqualityRadioButton, "Equality", ManifoldPressureIsMinRadioButton, "Minimum")
        DesignerLayout.Row(ConstraintScalingGroupBox, ConstraintScalingCheckBox, "Scale rate constraints with pressure")
        DesignerLayout.Row(ConstraintScalingGroupBox, Label35, "Reference pressure", ReferencePressureTextBox, Nothing, ReferencePressureLabel, "psia")
        DesignerLayout.Row(ConstraintScalingGroupBox, Label33, "Fraction at zero pressure", FractionAtZeroPressureTextBox, Nothing, Label32, "fraction")
        DesignerLayout.Row(PressureTabPage, CalculatePressuresCheckBox, "Calculate pressures", ControllablePressureDropCheckBox, "Controllable pressure drop")
        DesignerLayout.Stack(PressureTabPage, PCalcGroupBox, "Pressure calculation", PressureLimitGroupBox, "Manifold pressure limit", ConstraintScalingGroupBox, "Constraint scaling")
        DesignerLayout.Row(SalesObjectiveGroupBox, _Label45_0, "Gas value", salesGasValueTextBox, Nothing, salesGasValueUnitLabel, "per kscf")
        DesignerLayout.Row(SalesObjectiveGroupBox, Label47, "Oil value", salesOilValueTextBox, Nothing, salesOilValueUnitLabel, "per stb")
        DesignerLayout.Row(SalesObjectiveGroupBox, Label46, "Water value", salesWaterValueTextBox, Nothing, salesWaterValueUnitLabel, "per stb")
        DesignerLayout.Row(SalesObjectiveGroupBox, Label48, "UDF value", salesUDFValueTextBox, Nothing, salesUDFValueUnitLabel, Nothing)
        DesignerLayout.Row(SalesObjectiveGroupBox, Label49, "Power cost", salesPowerCostTextBox, Nothing, salesPowerCostUnitsLabel, "per kWh")
        DesignerLayout.Row(SalesObjectiveGroupBox, Label50, "GHG cost", salesGHGCostTextBox, Nothing, salesGhgCostUnitsLabel, "per t")
        DesignerLayout.Row(SalesObjectiveGroupBox, Labl4, "(values of fluids sold at this node)")
        DesignerLayout.Row(SalesAllocationMethodGroupBox, SalesAllocationByWellHeadRatesRadioButton, "By well-head rates", SalesAllocationByFlowFromWellToNodeRadioButton, "By flow from well to node")
        DesignerLayout.Row(SalesAllocationMethodGroupBox, Label17, "Allocation category", AllocationCategoryComboBox, Nothing)
        DesignerLayout.Row(SalesTabPage, Label26, "Objective-function values used when this node is a sales point")
        DesignerLayout.Stack(SalesTabPage, SalesObjectiveGroupBox, "Sales objective", SalesAllocationMethodGroupBox, "Sales allocation")
        DesignerLayout.Row(powerUsedGroupBox, Label45, "Base load", powerBaseLoadTextBox, Nothing, powerBaseLoadUnitsLabel, "kW")
        DesignerLayout.Row(powerUsedGroupBox, Label57, "Per oil rate", powerForOilTextBox, Nothing, powerForOilUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label60, "Per water rate", PowerForWaterTextBox, Nothing, powerForWaterUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label61, "Per total gas rate", powerForTotalGasTextBox, Nothing, powerForTotalGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Row(powerUsedGroupBox, Label62, "Per lift gas rate", powerForLiftGasTextBox, Nothing, powerForLiftGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Row(powerUsedGroupBox, Label63, "Per injected water rate", powerForInjWaterTextBox, Nothing, powerForInjWaterUnitsLabel, "kW per stb/day")
        DesignerLayout.Row(powerUsedGroupBox, Label64, "Per injected gas rate", powerForInjGasTextBox, Nothing, powerForInjGasUnitsLabel, "kW per kscf/day")
        DesignerLayout.Row(PowerGenerationGroupBox, GeneratesPowerCheckBox, "Generates power")
        DesignerLayout.Row(PowerGenerationGroupBox, fuelGasLabel, "Fuel gas", fuelGasTextBox, Nothing, fuelGasUnitsLabel, "kscf/day per kW")
        DesignerLayout.Row(PowerGenerationGroupBox, fuelOilLabel, "Fuel oil", fuelOilTextBox, Nothing, fuelOilUnitsLabel, "l/kWh")
        DesignerLayout.Row(PowerGenerationGroupBox, powerInfoLabel, "Fuel used per unit of power generated", Label30, Nothing)
        DesignerLayout.Row(GHGEmissionValuesPanel, Label52, "GHG from gas", GHGfromGasTextBox, Nothing, GHGfromGasUnitLabel, "t per kscf")
        DesignerLayout.Row(GHGEmissionValuesPanel, Label54, "GHG from oil", GHGfromOilTextBox, Nothing, GHGfromOilUnitLabel, "t per stb")
        DesignerLayout.Row(PowerTabPage, SpecifyGHGValuesRadioButton, "Specify GHG emission values", CalculateGHGFromCompositionRadioButton, "Calculate GHG from composition")
        DesignerLayout.Stack(PowerTabPage, GHGEmissionValuesPanel, Nothing, powerUsedGroupBox, "Power used", PowerGenerationGroupBox, "Power generation")
        DesignerLayout.DockIn(DiagramTabPage, DockStyle.Fill, DiagramPropertiesEditor)
        RemarksTextBox.Multiline = True : RemarksTextBox.ScrollBars = ScrollBars.Vertical
        DesignerLayout.DockIn(RemarksTab, DockStyle.Fill, RemarksTextBox)
        DesignerLayout.DockIn(Me, DockStyle.Fill, TabControl1)
        TabControl1.BringToFront()
        ClientSize = New Size(1000, 700) : Name = "EditNodeForm" : Text = "Edit Node"
        ResumeLayout(False)
        DesignerLayout.NameAll(Me)
    End Sub

End Class
