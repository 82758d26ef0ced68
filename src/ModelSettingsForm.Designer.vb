Partial Class ModelSettingsForm
    Inherits EditNonEntityInModelForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents nextStepOption As System.Windows.Forms.RadioButton
    Public WithEvents extraCalcStepsOption As System.Windows.Forms.RadioButton
    Public WithEvents newWellsDateFrame As System.Windows.Forms.GroupBox
    Public WithEvents CalenderDayOption As System.Windows.Forms.RadioButton
    Public WithEvents OperatingDayOption As System.Windows.Forms.RadioButton
    Public WithEvents DeclinePlotFrame As System.Windows.Forms.GroupBox
    Public WithEvents TrackCompositionCheck As System.Windows.Forms.CheckBox
    Public WithEvents start_cancel As System.Windows.Forms.Button
    Public WithEvents start_ok As System.Windows.Forms.Button
    Public WithEvents start_units As System.Windows.Forms.ComboBox
    Public WithEvents start_description As System.Windows.Forms.TextBox
    Public WithEvents start_name As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents InteractiveB_checkbox As System.Windows.Forms.CheckBox
    Public WithEvents wellTestsCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents LinearInterpGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents LinearOilRateRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents LinearLiquidRateRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents tableRatesCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents CurrencyUnitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UcDateIntervalStep1 As ucDateIntervalStep
    Friend WithEvents HistSpectreNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HistSpectreBrowseButton As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WellTestSpectreNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WellTestSpectreBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents extraReportStepsOption As System.Windows.Forms.RadioButton
    Public WithEvents ProfilesFormatGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents CompressedOption As System.Windows.Forms.RadioButton
    Public WithEvents UncompressedOption As System.Windows.Forms.RadioButton
    Friend WithEvents UserFluidGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents udfNameTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents udfTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TimeStepTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DeclineChartsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OthersTabPage As System.Windows.Forms.TabPage
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents LinearSolverGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents EvvezoSimplexRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents HighsSimplexRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents HighsInteriorPointRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GasToOilEquivalentTextBox As TextBox
    Public WithEvents Label10 As Label
    Public WithEvents GasToOilEquivalentLabel As Label
    Public WithEvents Label1 As Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.newWellsDateFrame = New System.Windows.Forms.GroupBox()
        Me.extraReportStepsOption = New System.Windows.Forms.RadioButton()
        Me.nextStepOption = New System.Windows.Forms.RadioButton()
        Me.extraCalcStepsOption = New System.Windows.Forms.RadioButton()
        Me.DeclinePlotFrame = New System.Windows.Forms.GroupBox()
        Me.CalenderDayOption = New System.Windows.Forms.RadioButton()
        Me.OperatingDayOption = New System.Windows.Forms.RadioButton()
        Me.TrackCompositionCheck = New System.Windows.Forms.CheckBox()
        Me.start_cancel = New System.Windows.Forms.Button()
        Me.start_ok = New System.Windows.Forms.Button()
        Me.start_units = New System.Windows.Forms.ComboBox()
        Me.start_description = New System.Windows.Forms.TextBox()
        Me.start_name = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.InteractiveB_checkbox = New System.Windows.Forms.CheckBox()
        Me.wellTestsCheckBox = New System.Windows.Forms.CheckBox()
        Me.LinearInterpGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LinearOilRateRadioButton = New System.Windows.Forms.RadioButton()
        Me.LinearLiquidRateRadioButton = New System.Windows.Forms.RadioButton()
        Me.tableRatesCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CurrencyUnitsComboBox = New System.Windows.Forms.ComboBox()
        Me.HistSpectreNameTextBox = New System.Windows.Forms.TextBox()
        Me.HistSpectreBrowseButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WellTestSpectreNameTextBox = New System.Windows.Forms.TextBox()
        Me.WellTestSpectreBrowseButton = New System.Windows.Forms.Button()
        Me.UcDateIntervalStep1 = New ucDateIntervalStep()
        Me.ProfilesFormatGroupBox = New System.Windows.Forms.GroupBox()
        Me.CompressedOption = New System.Windows.Forms.RadioButton()
        Me.UncompressedOption = New System.Windows.Forms.RadioButton()
        Me.UserFluidGroupBox = New System.Windows.Forms.GroupBox()
        Me.udfTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.udfNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TimeStepTabPage = New System.Windows.Forms.TabPage()
        Me.DeclineChartsTabPage = New System.Windows.Forms.TabPage()
        Me.OthersTabPage = New System.Windows.Forms.TabPage()
        Me.GasToOilEquivalentTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LinearSolverGroupBox = New System.Windows.Forms.GroupBox()
        Me.HighsInteriorPointRadioButton = New System.Windows.Forms.RadioButton()
        Me.EvvezoSimplexRadioButton = New System.Windows.Forms.RadioButton()
        Me.HighsSimplexRadioButton = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GasToOilEquivalentLabel = New System.Windows.Forms.Label()
        Me.newWellsDateFrame.SuspendLayout()
        Me.DeclinePlotFrame.SuspendLayout()
        Me.LinearInterpGroupBox.SuspendLayout()
        Me.ProfilesFormatGroupBox.SuspendLayout()
        Me.UserFluidGroupBox.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TimeStepTabPage.SuspendLayout()
        Me.DeclineChartsTabPage.SuspendLayout()
        Me.OthersTabPage.SuspendLayout()
        Me.LinearSolverGroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'newWellsDateFrame
        '
        Me.newWellsDateFrame.Controls.Add(Me.extraReportStepsOption)
        Me.newWellsDateFrame.Controls.Add(Me.nextStepOption)
        Me.newWellsDateFrame.Controls.Add(Me.extraCalcStepsOption)
        Me.newWellsDateFrame.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.newWellsDateFrame.Location = New System.Drawing.Point(3, 281)
        Me.newWellsDateFrame.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.newWellsDateFrame.Name = "newWellsDateFrame"
        Me.newWellsDateFrame.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.newWellsDateFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newWellsDateFrame.Size = New System.Drawing.Size(464, 87)
        Me.newWellsDateFrame.TabIndex = 1
        Me.newWellsDateFrame.TabStop = False
        Me.newWellsDateFrame.Text = "New Wells / Modifications occurring in the middle of a time step"
        '
        'extraReportStepsOption
        '
        Me.extraReportStepsOption.AutoSize = True
        Me.extraReportStepsOption.Location = New System.Drawing.Point(6, 62)
        Me.extraReportStepsOption.Name = "extraReportStepsOption"
        Me.extraReportStepsOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.extraReportStepsOption.Size = New System.Drawing.Size(137, 19)
        Me.extraReportStepsOption.TabIndex = 2
        Me.extraReportStepsOption.TabStop = True
        Me.extraReportStepsOption.Text = "Use extra report steps"
        '
        'nextStepOption
        '
        Me.nextStepOption.AutoSize = True
        Me.nextStepOption.Checked = True
        Me.nextStepOption.Location = New System.Drawing.Point(6, 16)
        Me.nextStepOption.Name = "nextStepOption"
        Me.nextStepOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nextStepOption.Size = New System.Drawing.Size(183, 19)
        Me.nextStepOption.TabIndex = 0
        Me.nextStepOption.TabStop = True
        Me.nextStepOption.Text = "Start at beginning of next step"
        '
        'extraCalcStepsOption
        '
        Me.extraCalcStepsOption.AutoSize = True
        Me.extraCalcStepsOption.Location = New System.Drawing.Point(6, 39)
        Me.extraCalcStepsOption.Name = "extraCalcStepsOption"
        Me.extraCalcStepsOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.extraCalcStepsOption.Size = New System.Drawing.Size(163, 19)
        Me.extraCalcStepsOption.TabIndex = 1
        Me.extraCalcStepsOption.TabStop = True
        Me.extraCalcStepsOption.Text = "Use extra calculation steps"
        '
        'DeclinePlotFrame
        '
        Me.DeclinePlotFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeclinePlotFrame.Controls.Add(Me.CalenderDayOption)
        Me.DeclinePlotFrame.Controls.Add(Me.OperatingDayOption)
        Me.DeclinePlotFrame.Location = New System.Drawing.Point(9, 6)
        Me.DeclinePlotFrame.Name = "DeclinePlotFrame"
        Me.DeclinePlotFrame.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.DeclinePlotFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeclinePlotFrame.Size = New System.Drawing.Size(455, 68)
        Me.DeclinePlotFrame.TabIndex = 0
        Me.DeclinePlotFrame.TabStop = False
        Me.DeclinePlotFrame.Text = "Decline chart rates"
        '
        'CalenderDayOption
        '
        Me.CalenderDayOption.AutoSize = True
        Me.CalenderDayOption.Location = New System.Drawing.Point(6, 39)
        Me.CalenderDayOption.Name = "CalenderDayOption"
        Me.CalenderDayOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CalenderDayOption.Size = New System.Drawing.Size(174, 19)
        Me.CalenderDayOption.TabIndex = 1
        Me.CalenderDayOption.TabStop = True
        Me.CalenderDayOption.Text = "Production per calender day"
        '
        'OperatingDayOption
        '
        Me.OperatingDayOption.AutoSize = True
        Me.OperatingDayOption.Checked = True
        Me.OperatingDayOption.Location = New System.Drawing.Point(6, 16)
        Me.OperatingDayOption.Name = "OperatingDayOption"
        Me.OperatingDayOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OperatingDayOption.Size = New System.Drawing.Size(180, 19)
        Me.OperatingDayOption.TabIndex = 0
        Me.OperatingDayOption.TabStop = True
        Me.OperatingDayOption.Text = "Production per operating day"
        '
        'TrackCompositionCheck
        '
        Me.TrackCompositionCheck.AutoSize = True
        Me.TrackCompositionCheck.Location = New System.Drawing.Point(9, 168)
        Me.TrackCompositionCheck.Name = "TrackCompositionCheck"
        Me.TrackCompositionCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TrackCompositionCheck.Size = New System.Drawing.Size(151, 19)
        Me.TrackCompositionCheck.TabIndex = 2
        Me.TrackCompositionCheck.Text = "Track fluid composition"
        '
        'start_cancel
        '
        Me.start_cancel.AutoSize = True
        Me.start_cancel.Location = New System.Drawing.Point(90, 3)
        Me.start_cancel.Name = "start_cancel"
        Me.start_cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.start_cancel.Size = New System.Drawing.Size(81, 25)
        Me.start_cancel.TabIndex = 1
        Me.start_cancel.Text = "Cancel"
        '
        'start_ok
        '
        Me.start_ok.AutoSize = True
        Me.start_ok.Location = New System.Drawing.Point(3, 3)
        Me.start_ok.Name = "start_ok"
        Me.start_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.start_ok.Size = New System.Drawing.Size(81, 25)
        Me.start_ok.TabIndex = 0
        Me.start_ok.Text = "OK"
        '
        'start_units
        '
        Me.start_units.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.start_units.Items.AddRange(New Object() {"Metric", "Field"})
        Me.start_units.Location = New System.Drawing.Point(117, 177)
        Me.start_units.Name = "start_units"
        Me.start_units.Size = New System.Drawing.Size(218, 23)
        Me.start_units.TabIndex = 6
        '
        'start_description
        '
        Me.start_description.AcceptsReturn = True
        Me.start_description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.start_description.Location = New System.Drawing.Point(117, 38)
        Me.start_description.MaxLength = 0
        Me.start_description.Multiline = True
        Me.start_description.Name = "start_description"
        Me.start_description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.start_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.start_description.Size = New System.Drawing.Size(373, 73)
        Me.start_description.TabIndex = 1
        Me.start_description.Text = "description"
        '
        'start_name
        '
        Me.start_name.AcceptsReturn = True
        Me.start_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.start_name.Location = New System.Drawing.Point(117, 12)
        Me.start_name.MaxLength = 0
        Me.start_name.Name = "start_name"
        Me.start_name.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.start_name.Size = New System.Drawing.Size(373, 23)
        Me.start_name.TabIndex = 0
        Me.start_name.Text = "run name"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(77, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(34, 15)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Units"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(44, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(72, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(39, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InteractiveB_checkbox
        '
        Me.InteractiveB_checkbox.AutoSize = True
        Me.InteractiveB_checkbox.Location = New System.Drawing.Point(9, 154)
        Me.InteractiveB_checkbox.Name = "InteractiveB_checkbox"
        Me.InteractiveB_checkbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InteractiveB_checkbox.Size = New System.Drawing.Size(164, 19)
        Me.InteractiveB_checkbox.TabIndex = 2
        Me.InteractiveB_checkbox.Text = "Allow dragging of Arps 'b'"
        '
        'wellTestsCheckBox
        '
        Me.wellTestsCheckBox.AutoSize = True
        Me.wellTestsCheckBox.Location = New System.Drawing.Point(9, 177)
        Me.wellTestsCheckBox.Name = "wellTestsCheckBox"
        Me.wellTestsCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.wellTestsCheckBox.Size = New System.Drawing.Size(195, 19)
        Me.wellTestsCheckBox.TabIndex = 3
        Me.wellTestsCheckBox.Text = "Show well tests in decline charts"
        '
        'LinearInterpGroupBox
        '
        Me.LinearInterpGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinearInterpGroupBox.Controls.Add(Me.Label6)
        Me.LinearInterpGroupBox.Controls.Add(Me.LinearOilRateRadioButton)
        Me.LinearInterpGroupBox.Controls.Add(Me.LinearLiquidRateRadioButton)
        Me.LinearInterpGroupBox.Location = New System.Drawing.Point(9, 80)
        Me.LinearInterpGroupBox.Name = "LinearInterpGroupBox"
        Me.LinearInterpGroupBox.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.LinearInterpGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearInterpGroupBox.Size = New System.Drawing.Size(455, 68)
        Me.LinearInterpGroupBox.TabIndex = 1
        Me.LinearInterpGroupBox.TabStop = False
        Me.LinearInterpGroupBox.Text = "Adjustable Tables of Oil, Liquid Rate vs Cumulative Oil"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(180, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(157, 15)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = " (NB - quadratic for Oil Rate)"
        '
        'LinearOilRateRadioButton
        '
        Me.LinearOilRateRadioButton.AutoSize = True
        Me.LinearOilRateRadioButton.Checked = True
        Me.LinearOilRateRadioButton.Location = New System.Drawing.Point(6, 16)
        Me.LinearOilRateRadioButton.Name = "LinearOilRateRadioButton"
        Me.LinearOilRateRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearOilRateRadioButton.Size = New System.Drawing.Size(166, 19)
        Me.LinearOilRateRadioButton.TabIndex = 0
        Me.LinearOilRateRadioButton.TabStop = True
        Me.LinearOilRateRadioButton.Text = "Linear intervals for Oil Rate"
        '
        'LinearLiquidRateRadioButton
        '
        Me.LinearLiquidRateRadioButton.AutoSize = True
        Me.LinearLiquidRateRadioButton.Location = New System.Drawing.Point(6, 39)
        Me.LinearLiquidRateRadioButton.Name = "LinearLiquidRateRadioButton"
        Me.LinearLiquidRateRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearLiquidRateRadioButton.Size = New System.Drawing.Size(184, 19)
        Me.LinearLiquidRateRadioButton.TabIndex = 1
        Me.LinearLiquidRateRadioButton.TabStop = True
        Me.LinearLiquidRateRadioButton.Text = "Linear intervals for Liquid Rate"
        '
        'tableRatesCheckBox
        '
        Me.tableRatesCheckBox.AutoSize = True
        Me.tableRatesCheckBox.Location = New System.Drawing.Point(9, 191)
        Me.tableRatesCheckBox.Name = "tableRatesCheckBox"
        Me.tableRatesCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tableRatesCheckBox.Size = New System.Drawing.Size(346, 19)
        Me.tableRatesCheckBox.TabIndex = 3
        Me.tableRatesCheckBox.Text = "Primary well control is always 'Rates from Production Model'"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 209)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(96, 15)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Default Currency"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CurrencyUnitsComboBox
        '
        Me.CurrencyUnitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurrencyUnitsComboBox.Location = New System.Drawing.Point(117, 206)
        Me.CurrencyUnitsComboBox.Name = "CurrencyUnitsComboBox"
        Me.CurrencyUnitsComboBox.Size = New System.Drawing.Size(218, 23)
        Me.CurrencyUnitsComboBox.TabIndex = 7
        '
        'HistSpectreNameTextBox
        '
        Me.HistSpectreNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistSpectreNameTextBox.Location = New System.Drawing.Point(117, 117)
        Me.HistSpectreNameTextBox.Name = "HistSpectreNameTextBox"
        Me.HistSpectreNameTextBox.Size = New System.Drawing.Size(302, 23)
        Me.HistSpectreNameTextBox.TabIndex = 2
        '
        'HistSpectreBrowseButton
        '
        Me.HistSpectreBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistSpectreBrowseButton.Location = New System.Drawing.Point(425, 115)
        Me.HistSpectreBrowseButton.Name = "HistSpectreBrowseButton"
        Me.HistSpectreBrowseButton.Size = New System.Drawing.Size(65, 23)
        Me.HistSpectreBrowseButton.TabIndex = 3
        Me.HistSpectreBrowseButton.Text = "Browse..."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 120)
        Me.Label4.MaximumSize = New System.Drawing.Size(129, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(99, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Historical Spectre"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 147)
        Me.Label5.MaximumSize = New System.Drawing.Size(129, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(98, 15)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Well-Test Spectre"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WellTestSpectreNameTextBox
        '
        Me.WellTestSpectreNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WellTestSpectreNameTextBox.Location = New System.Drawing.Point(117, 143)
        Me.WellTestSpectreNameTextBox.Name = "WellTestSpectreNameTextBox"
        Me.WellTestSpectreNameTextBox.Size = New System.Drawing.Size(302, 23)
        Me.WellTestSpectreNameTextBox.TabIndex = 4
        '
        'WellTestSpectreBrowseButton
        '
        Me.WellTestSpectreBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WellTestSpectreBrowseButton.Location = New System.Drawing.Point(425, 143)
        Me.WellTestSpectreBrowseButton.Name = "WellTestSpectreBrowseButton"
        Me.WellTestSpectreBrowseButton.Size = New System.Drawing.Size(65, 23)
        Me.WellTestSpectreBrowseButton.TabIndex = 5
        Me.WellTestSpectreBrowseButton.Text = "Browse..."
        '
        'UcDateIntervalStep1
        '
        Me.UcDateIntervalStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcDateIntervalStep1.Location = New System.Drawing.Point(3, 3)
        Me.UcDateIntervalStep1.Name = "UcDateIntervalStep1"
        Me.UcDateIntervalStep1.Size = New System.Drawing.Size(464, 278)
        Me.UcDateIntervalStep1.TabIndex = 0
        '
        'ProfilesFormatGroupBox
        '
        Me.ProfilesFormatGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfilesFormatGroupBox.Controls.Add(Me.CompressedOption)
        Me.ProfilesFormatGroupBox.Controls.Add(Me.UncompressedOption)
        Me.ProfilesFormatGroupBox.Location = New System.Drawing.Point(9, 6)
        Me.ProfilesFormatGroupBox.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ProfilesFormatGroupBox.Name = "ProfilesFormatGroupBox"
        Me.ProfilesFormatGroupBox.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ProfilesFormatGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProfilesFormatGroupBox.Size = New System.Drawing.Size(455, 67)
        Me.ProfilesFormatGroupBox.TabIndex = 0
        Me.ProfilesFormatGroupBox.TabStop = False
        Me.ProfilesFormatGroupBox.Text = "Format of Profiles written to database"
        '
        'CompressedOption
        '
        Me.CompressedOption.AutoSize = True
        Me.CompressedOption.Checked = True
        Me.CompressedOption.Location = New System.Drawing.Point(6, 16)
        Me.CompressedOption.Name = "CompressedOption"
        Me.CompressedOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompressedOption.Size = New System.Drawing.Size(131, 19)
        Me.CompressedOption.TabIndex = 0
        Me.CompressedOption.TabStop = True
        Me.CompressedOption.Text = "Compressed (faster)"
        '
        'UncompressedOption
        '
        Me.UncompressedOption.AutoSize = True
        Me.UncompressedOption.Location = New System.Drawing.Point(6, 39)
        Me.UncompressedOption.Name = "UncompressedOption"
        Me.UncompressedOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UncompressedOption.Size = New System.Drawing.Size(272, 19)
        Me.UncompressedOption.TabIndex = 1
        Me.UncompressedOption.TabStop = True
        Me.UncompressedOption.Text = "Uncompressed (easier for external SQL queries)"
        '
        'UserFluidGroupBox
        '
        Me.UserFluidGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserFluidGroupBox.Controls.Add(Me.udfTypeComboBox)
        Me.UserFluidGroupBox.Controls.Add(Me.Label9)
        Me.UserFluidGroupBox.Controls.Add(Me.udfNameTextBox)
        Me.UserFluidGroupBox.Controls.Add(Me.Label8)
        Me.UserFluidGroupBox.Location = New System.Drawing.Point(9, 76)
        Me.UserFluidGroupBox.Name = "UserFluidGroupBox"
        Me.UserFluidGroupBox.Size = New System.Drawing.Size(455, 86)
        Me.UserFluidGroupBox.TabIndex = 1
        Me.UserFluidGroupBox.TabStop = False
        Me.UserFluidGroupBox.Text = "User-Defined Fluid (e.g. Power-gas requirement)"
        '
        'udfTypeComboBox
        '
        Me.udfTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.udfTypeComboBox.FormattingEnabled = True
        Me.udfTypeComboBox.Items.AddRange(New Object() {"Gas", "Liquid", "Other"})
        Me.udfTypeComboBox.Location = New System.Drawing.Point(126, 48)
        Me.udfTypeComboBox.Name = "udfTypeComboBox"
        Me.udfTypeComboBox.Size = New System.Drawing.Size(127, 23)
        Me.udfTypeComboBox.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 51)
        Me.Label9.MaximumSize = New System.Drawing.Size(129, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(114, 15)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Fluid type (for units)"
        '
        'udfNameTextBox
        '
        Me.udfNameTextBox.Location = New System.Drawing.Point(126, 19)
        Me.udfNameTextBox.Name = "udfNameTextBox"
        Me.udfNameTextBox.Size = New System.Drawing.Size(127, 23)
        Me.udfNameTextBox.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(69, 22)
        Me.Label8.MaximumSize = New System.Drawing.Size(129, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(39, 15)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Name"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TimeStepTabPage)
        Me.TabControl1.Controls.Add(Me.DeclineChartsTabPage)
        Me.TabControl1.Controls.Add(Me.OthersTabPage)
        Me.TabControl1.Location = New System.Drawing.Point(12, 247)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(478, 399)
        Me.TabControl1.TabIndex = 9
        '
        'TimeStepTabPage
        '
        Me.TimeStepTabPage.Controls.Add(Me.UcDateIntervalStep1)
        Me.TimeStepTabPage.Controls.Add(Me.newWellsDateFrame)
        Me.TimeStepTabPage.Location = New System.Drawing.Point(4, 24)
        Me.TimeStepTabPage.Name = "TimeStepTabPage"
        Me.TimeStepTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TimeStepTabPage.Size = New System.Drawing.Size(470, 371)
        Me.TimeStepTabPage.TabIndex = 0
        Me.TimeStepTabPage.Text = "Time Step Options"
        '
        'DeclineChartsTabPage
        '
        Me.DeclineChartsTabPage.Controls.Add(Me.LinearInterpGroupBox)
        Me.DeclineChartsTabPage.Controls.Add(Me.DeclinePlotFrame)
        Me.DeclineChartsTabPage.Controls.Add(Me.InteractiveB_checkbox)
        Me.DeclineChartsTabPage.Controls.Add(Me.wellTestsCheckBox)
        Me.DeclineChartsTabPage.Location = New System.Drawing.Point(4, 24)
        Me.DeclineChartsTabPage.Name = "DeclineChartsTabPage"
        Me.DeclineChartsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DeclineChartsTabPage.Size = New System.Drawing.Size(470, 371)
        Me.DeclineChartsTabPage.TabIndex = 1
        Me.DeclineChartsTabPage.Text = "Decline Chart Options"
        '
        'OthersTabPage
        '
        Me.OthersTabPage.Controls.Add(Me.GasToOilEquivalentLabel)
        Me.OthersTabPage.Controls.Add(Me.GasToOilEquivalentTextBox)
        Me.OthersTabPage.Controls.Add(Me.Label10)
        Me.OthersTabPage.Controls.Add(Me.LinearSolverGroupBox)
        Me.OthersTabPage.Controls.Add(Me.ProfilesFormatGroupBox)
        Me.OthersTabPage.Controls.Add(Me.UserFluidGroupBox)
        Me.OthersTabPage.Controls.Add(Me.TrackCompositionCheck)
        Me.OthersTabPage.Controls.Add(Me.tableRatesCheckBox)
        Me.OthersTabPage.Location = New System.Drawing.Point(4, 24)
        Me.OthersTabPage.Name = "OthersTabPage"
        Me.OthersTabPage.Size = New System.Drawing.Size(470, 371)
        Me.OthersTabPage.TabIndex = 2
        Me.OthersTabPage.Text = "User-Defined Fluid & Other Options"
        '
        'GasToOilEquivalentTextBox
        '
        Me.GasToOilEquivalentTextBox.Location = New System.Drawing.Point(135, 337)
        Me.GasToOilEquivalentTextBox.Name = "GasToOilEquivalentTextBox"
        Me.GasToOilEquivalentTextBox.Size = New System.Drawing.Size(127, 23)
        Me.GasToOilEquivalentTextBox.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 337)
        Me.Label10.MaximumSize = New System.Drawing.Size(129, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(119, 30)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Gas to Oil Equivalent (for uptime)"
        '
        'LinearSolverGroupBox
        '
        Me.LinearSolverGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinearSolverGroupBox.Controls.Add(Me.HighsInteriorPointRadioButton)
        Me.LinearSolverGroupBox.Controls.Add(Me.EvvezoSimplexRadioButton)
        Me.LinearSolverGroupBox.Controls.Add(Me.HighsSimplexRadioButton)
        Me.LinearSolverGroupBox.Location = New System.Drawing.Point(3, 228)
        Me.LinearSolverGroupBox.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.LinearSolverGroupBox.Name = "LinearSolverGroupBox"
        Me.LinearSolverGroupBox.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.LinearSolverGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearSolverGroupBox.Size = New System.Drawing.Size(455, 102)
        Me.LinearSolverGroupBox.TabIndex = 4
        Me.LinearSolverGroupBox.TabStop = False
        Me.LinearSolverGroupBox.Text = "Linear Solver Algorithm"
        '
        'HighsInteriorPointRadioButton
        '
        Me.HighsInteriorPointRadioButton.AutoSize = True
        Me.HighsInteriorPointRadioButton.Location = New System.Drawing.Point(6, 69)
        Me.HighsInteriorPointRadioButton.Name = "HighsInteriorPointRadioButton"
        Me.HighsInteriorPointRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HighsInteriorPointRadioButton.Size = New System.Drawing.Size(191, 19)
        Me.HighsInteriorPointRadioButton.TabIndex = 2
        Me.HighsInteriorPointRadioButton.TabStop = True
        Me.HighsInteriorPointRadioButton.Text = "HiGHS Interior Point (balanced)"
        '
        'EvvezoSimplexRadioButton
        '
        Me.EvvezoSimplexRadioButton.AutoSize = True
        Me.EvvezoSimplexRadioButton.Checked = True
        Me.EvvezoSimplexRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.EvvezoSimplexRadioButton.Name = "EvvezoSimplexRadioButton"
        Me.EvvezoSimplexRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EvvezoSimplexRadioButton.Size = New System.Drawing.Size(209, 19)
        Me.EvvezoSimplexRadioButton.TabIndex = 0
        Me.EvvezoSimplexRadioButton.TabStop = True
        Me.EvvezoSimplexRadioButton.Text = "Evvezo Neumaier Simplex (robust)"
        '
        'HighsSimplexRadioButton
        '
        Me.HighsSimplexRadioButton.AutoSize = True
        Me.HighsSimplexRadioButton.Location = New System.Drawing.Point(6, 44)
        Me.HighsSimplexRadioButton.Name = "HighsSimplexRadioButton"
        Me.HighsSimplexRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HighsSimplexRadioButton.Size = New System.Drawing.Size(134, 19)
        Me.HighsSimplexRadioButton.TabIndex = 1
        Me.HighsSimplexRadioButton.TabStop = True
        Me.HighsSimplexRadioButton.Text = "HiGHS Simplex (fast)"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.start_ok, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.start_cancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(164, 652)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(174, 31)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'GasToOilEquivalentLabel
        '
        Me.GasToOilEquivalentLabel.AutoSize = True
        Me.GasToOilEquivalentLabel.Location = New System.Drawing.Point(268, 340)
        Me.GasToOilEquivalentLabel.MaximumSize = New System.Drawing.Size(129, 0)
        Me.GasToOilEquivalentLabel.Name = "GasToOilEquivalentLabel"
        Me.GasToOilEquivalentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GasToOilEquivalentLabel.Size = New System.Drawing.Size(49, 15)
        Me.GasToOilEquivalentLabel.TabIndex = 7
        Me.GasToOilEquivalentLabel.Text = "kscf/stb"
        '
        'ModelSettingsForm
        '
        Me.AcceptButton = Me.start_ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.start_cancel
        Me.ClientSize = New System.Drawing.Size(502, 695)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.WellTestSpectreNameTextBox)
        Me.Controls.Add(Me.CurrencyUnitsComboBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.WellTestSpectreBrowseButton)
        Me.Controls.Add(Me.start_units)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.HistSpectreNameTextBox)
        Me.Controls.Add(Me.HistSpectreBrowseButton)
        Me.Controls.Add(Me.start_description)
        Me.Controls.Add(Me.start_name)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(391, 574)
        Me.Name = "ModelSettingsForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Model settings"
        Me.newWellsDateFrame.ResumeLayout(False)
        Me.newWellsDateFrame.PerformLayout()
        Me.DeclinePlotFrame.ResumeLayout(False)
        Me.DeclinePlotFrame.PerformLayout()
        Me.LinearInterpGroupBox.ResumeLayout(False)
        Me.LinearInterpGroupBox.PerformLayout()
        Me.ProfilesFormatGroupBox.ResumeLayout(False)
        Me.ProfilesFormatGroupBox.PerformLayout()
        Me.UserFluidGroupBox.ResumeLayout(False)
        Me.UserFluidGroupBox.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TimeStepTabPage.ResumeLayout(False)
        Me.DeclineChartsTabPage.ResumeLayout(False)
        Me.DeclineChartsTabPage.PerformLayout()
        Me.OthersTabPage.ResumeLayout(False)
        Me.OthersTabPage.PerformLayout()
        Me.LinearSolverGroupBox.ResumeLayout(False)
        Me.LinearSolverGroupBox.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
