''' <summary>
''' Class for editing properties of a network Node.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class EditNodeForm
    Inherits EditRunEntityForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Radio buttons that share a parent container uncheck each other automatically, but nothing
    ''' forces one of them to be checked. Code that reads this pair must allow for neither being
    ''' set. Switching from one to the other raises CheckedChanged twice: once on the button losing
    ''' its check and once on the button gaining it.
    ''' </summary>
    Friend WithEvents OperatingDayConstraintsRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Because this button and the one above are WithEvents fields, any method that names either of
    ''' them in a Handles clause is attached when the field is assigned. It is detached again if the
    ''' field is later set to another control or to Nothing.
    ''' </summary>
    Friend WithEvents CalendarDayConstraintsRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Nothing in this declaration ties this label to any other control. Only the number in its
    ''' name sets it apart from its siblings, so renaming it means changing every reference to that
    ''' exact name.
    ''' </summary>
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' A TextBox holds only a string, so any numeric use of this value needs parsing, and the
    ''' reader has to decide what a blank or non-numeric entry means. Setting Text from code raises
    ''' TextChanged just as typing does.
    ''' </summary>
    Friend WithEvents UdfConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UdfLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' These three buttons act as one exclusive set only if they share a parent. If they sat in the
    ''' same container as the two day-based buttons above, all five would behave as one group, and
    ''' checking any one would clear the other four.
    ''' </summary>
    Friend WithEvents MinimumConstraintsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EqualitiesConstraintsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MaximumConstraintsRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A Label only displays text. The unit shown here does not convert or check the number in the
    ''' text box next to it.
    ''' </summary>
    Friend WithEvents pf1_units6 As System.Windows.Forms.Label
    ''' <summary>
    ''' The six _pf1_maxrates_ boxes are separate fields, not an array, so code that walks them by
    ''' number needs its own list of them. Their suffixes run from 1 to 6 but are declared out of
    ''' order: 6, 1, 4, 3, 2, 5.
    ''' </summary>
    Friend WithEvents _pf1_maxrates_6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Like the other numbered labels, this one is found only by its exact name, which says nothing
    ''' about the control it sits beside.
    ''' </summary>
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents _pf1_maxrates_1 As System.Windows.Forms.TextBox
    Friend WithEvents pf1_units5 As System.Windows.Forms.Label
    Friend WithEvents pf1_units4 As System.Windows.Forms.Label
    Friend WithEvents pf1_units3 As System.Windows.Forms.Label
    Friend WithEvents pf1_units2 As System.Windows.Forms.Label
    Friend WithEvents pf1_units1 As System.Windows.Forms.Label
    Friend WithEvents _pf1_maxrates_4 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents _pf1_maxrates_3 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents _pf1_maxrates_2 As System.Windows.Forms.TextBox
    Friend WithEvents _pf1_maxrates_5 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' A GroupBox is a container, so radio buttons placed directly in it form their own exclusive
    ''' group, separate from buttons in any other container.
    ''' </summary>
    Friend WithEvents CoordinatesGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The coordinate is held as text. If it is parsed with the current culture, a decimal
    ''' separator written for another culture may be read differently or rejected.
    ''' </summary>
    Friend WithEvents xCoordinateBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents yCoordinateBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents WaterCutConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PgorConstraintUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents TgorConstraintUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents PgorConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents TgorConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents UdfUnitsLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Controls on a TabPage belong to that page's Controls collection. Moving one to another page
    ''' changes its parent, and with it which radio buttons it is grouped with.
    ''' </summary>
    Friend WithEvents DiagramTabPage As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This editor is typed as its own class, so any handler bound to it through Handles must match
    ''' the signature of an event that class declares. Changing the field's type can break those
    ''' bindings at compile time.
    ''' </summary>
    Friend WithEvents DiagramPropertiesEditor As EvvezoPictogramUserEditControl
    Friend WithEvents PressureTabPage As System.Windows.Forms.TabPage
    Friend WithEvents VFPInputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PressureResidualUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents PressureResidualTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConstraintScalingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents FractionAtZeroPressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ReferencePressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReferencePressureLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Checked gives only True or False unless ThreeState is turned on. With ThreeState, CheckState
    ''' can also be Indeterminate while Checked still reports True, so code that must tell the three
    ''' apart has to read CheckState.
    ''' </summary>
    Friend WithEvents ConstraintScalingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    ''' <summary>
    ''' This min, equality and max trio stays a separate choice only while it has its own parent.
    ''' The manifold trio further down needs the same separation, or checking a button in one trio
    ''' would clear the other.
    ''' </summary>
    Friend WithEvents PipeEndPressureIsMinRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PipeEndPressureIsEqualityRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PipeEndPressureIsMaxRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PipeEndPressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PipeEndPressureUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents PipelineLinearCoefficentsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents dBHP_dTHPLabel As System.Windows.Forms.Label
    Friend WithEvents dBHP_dOilRateLabel As System.Windows.Forms.Label
    Friend WithEvents dBHP_dWaterRateLabel As System.Windows.Forms.Label
    Friend WithEvents dBHP_dGasRateLabel As System.Windows.Forms.Label
    Friend WithEvents BHPconstantLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend access lets any code in the same assembly read or replace this box, so its value may
    ''' be set from outside the form as well as by the user.
    ''' </summary>
    Friend WithEvents dBHP_dGasRateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dBHP_dWaterRateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents dBHP_dOilRateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents BHPconstantTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents dBHP_dTHPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents FprDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ControllablePressureDropCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PipelineNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PressureLimitGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    ''' <summary>
    ''' As with the pipe-end trio, at most one of these three can be checked at a time if they share
    ''' a parent, and it is possible for none of them to be checked.
    ''' </summary>
    Friend WithEvents ManifoldPressureIsMinRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ManifoldPressureIsEqualityRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ManifoldPressureIsMaxRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ManifoldPressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ManifoldPressureUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents tubingNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents tubingNameBrowseButton As System.Windows.Forms.Button
    Friend WithEvents PCalcLinearOption As System.Windows.Forms.RadioButton
    Friend WithEvents PCalcVFPTableOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    ''' <summary>
    ''' A FlowLayoutPanel places its children one after another in the order of its Controls
    ''' collection. For any option buttons placed in it, the order in which they are added sets the
    ''' order in which they appear.
    ''' </summary>
    Friend WithEvents PCalcSelectionFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PCalcHeadTableOption As System.Windows.Forms.RadioButton
    Friend WithEvents PCalcRatioTableOption As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Both grids are typed to the same grid class, so one handler can be bound to events of both
    ''' by listing the two fields in its Handles clause.
    ''' </summary>
    Friend WithEvents LiquidHeadDGV As EvvezoDataGridView
    Friend WithEvents GasCompressionDGV As EvvezoDataGridView
    Friend WithEvents CalculatePressuresCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PCalcGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Declaring grid columns as fields lets code refer to them by name instead of by index.
    ''' Reordering the columns in a grid then does not change which column that code reads.
    ''' </summary>
    Friend WithEvents LiqRateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A DataGridViewColumn can belong to only one DataGridView at a time. Adding a column that is
    ''' already in one grid to a second grid throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents PressureHeadColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GasRateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CompressionRatioColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Like the other tab pages, this page is a container. Its child controls are enabled or hidden
    ''' together when the page itself is.
    ''' </summary>
    Friend WithEvents SalesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SalesAllocationMethodGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' When no item is chosen, SelectedIndex is -1 and SelectedItem is Nothing, so code reading
    ''' this box must handle that case before using the selection.
    ''' </summary>
    Friend WithEvents AllocationCategoryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' With only two buttons in a shared parent, checking one clears the other. Before either is
    ''' set, both can still read False.
    ''' </summary>
    Friend WithEvents SalesAllocationByFlowFromWellToNodeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SalesAllocationByWellHeadRatesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SalesObjectiveGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Each value box is a separate TextBox field, so code that handles all six in turn needs its
    ''' own list of them, as with the rate boxes above.
    ''' </summary>
    Friend WithEvents salesPowerCostTextBox As System.Windows.Forms.TextBox
    Friend WithEvents salesUDFValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents salesOilValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents salesWaterValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents salesGasValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents salesGHGCostTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents _Label45_0 As System.Windows.Forms.Label
    Friend WithEvents Labl4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting Enabled to False on a GroupBox disables every control inside it. Their Checked
    ''' values are kept, so code reading them still sees the last choice.
    ''' </summary>
    Friend WithEvents LiftGasMethodGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LiftGasFromWellsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LiftGasCompressorRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A CheckBox does not clear other check boxes in the same container, so this one can be
    ''' checked together with any other check box on the form.
    ''' </summary>
    Friend WithEvents LiftGasSupplyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents injGasUnitLabel As System.Windows.Forms.Label
    Friend WithEvents injGasConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents injWaterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents injWaterConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PowerConstraintUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents GHGConstraintUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents GHGConstraintTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents salesGhgCostUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents salesPowerCostUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents salesUDFValueUnitLabel As System.Windows.Forms.Label
    Friend WithEvents salesGasValueUnitLabel As System.Windows.Forms.Label
    Friend WithEvents salesWaterValueUnitLabel As System.Windows.Forms.Label
    Friend WithEvents salesOilValueUnitLabel As System.Windows.Forms.Label
    Friend WithEvents GHGfromGasUnitLabel As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents GHGfromOilTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents GHGfromGasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GHGfromOilUnitLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' This check box changes state independently of the radio buttons near it. Only radio buttons
    ''' that share a parent affect each other.
    ''' </summary>
    Friend WithEvents GHGSourceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents IsSalesPointCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' As with the columns above, these column fields keep code tied to the column itself rather
    ''' than to its position. The one named Water, unlike its neighbours, has no col prefix, and any
    ''' code that refers to it uses that exact name.
    ''' </summary>
    Friend WithEvents colGas As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The Value of each cell in a text column is an Object. A new or cleared cell can hold Nothing
    ''' or DBNull, which code converting cells to numbers must allow for.
    ''' </summary>
    Friend WithEvents colOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Water As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUdf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PowerTabPage As System.Windows.Forms.TabPage
    Friend WithEvents powerUsedGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Each power box parses on its own, so one bad entry does not stop the others being read. Code
    ''' that reads them in a batch has to decide whether a single failure rejects the whole group.
    ''' </summary>
    Friend WithEvents powerForLiftGasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents powerForLiftGasUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerForInjGasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents powerBaseLoadTextBox As System.Windows.Forms.TextBox
    Friend WithEvents powerForInjWaterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents powerForOilTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This field's name starts with a capital letter, unlike the other power boxes. VB names are
    ''' not case-sensitive, so code may refer to it with either casing.
    ''' </summary>
    Friend WithEvents PowerForWaterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents powerForTotalGasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents powerForInjGasUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents powerForInjWaterUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerForTotalGasUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerForWaterUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerForOilUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents powerBaseLoadUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents PowerGenerationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents fuelOilLabel As System.Windows.Forms.Label
    Friend WithEvents fuelGasLabel As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    ''' <summary>
    ''' Checking this button clears the one below only if both share a parent. Each raises
    ''' CheckedChanged when its state flips, so a handler on both sees two calls for one click.
    ''' </summary>
    Friend WithEvents SpecifyGHGValuesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CalculateGHGFromCompositionRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Hiding or disabling this panel applies to every control inside it at once, and it restores
    ''' their earlier states when shown or enabled again.
    ''' </summary>
    Friend WithEvents GHGEmissionValuesPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' A method joined to Click through Handles on this WithEvents field runs each time the button
    ''' is pressed.
    ''' </summary>
    Friend WithEvents ShowOtherLinksButton As System.Windows.Forms.Button
    Friend WithEvents LinkDescriptionLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' A label's Text is a string, so a count shown here must be converted to text when set, and
    ''' read back with parsing if ever needed as a number.
    ''' </summary>
    Friend WithEvents LinksCountLabel As System.Windows.Forms.Label
    Friend WithEvents AbandonmentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NetworkNameLabel As System.Windows.Forms.Label
    Friend WithEvents CurbCountLabel As System.Windows.Forms.Label
    Friend WithEvents PlannedChangeCountLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' These two check boxes are independent, so both can be checked at the same time.
    ''' </summary>
    Friend WithEvents ReversibleStepParentFlowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReversibleParentFlowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WellCountGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' A count entered here is text. Integer.TryParse rejects a fractional entry such as 2.5 and
    ''' any value larger than Integer.MaxValue, returning False instead of throwing.
    ''' </summary>
    Friend WithEvents MaxWellCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentWellCountLabel As System.Windows.Forms.Label
    Friend WithEvents LiftGasUsedUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents LiftGasUsedTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents TwoParentUptimeGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' With two buttons sharing a parent, checking one clears the other. Until either is set, both
    ''' read False.
    ''' </summary>
    Friend WithEvents UptimeMaximumRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UptimeMinimumRadioButton As System.Windows.Forms.RadioButton

#Region "Fields"
    ''' <summary>
    ''' Boolean fields start as False, so until some code sets this flag, any handler that tests it
    ''' acts as if set-up has finished. It is Private to a Partial class, so every file that makes
    ''' up EditNodeForm shares this one field, and no other class can see it.
    ''' </summary>
    Private m_Initialising As Boolean
#End Region ' Fields

End Class
