Partial Class EditReservoirForm
    Inherits FUTURE.EditRunEntityForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditReservoirForm))
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me.MainDataTab = New System.Windows.Forms.TabPage
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.TableModelGroupBox = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.resEntityNameCombo = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.viewChartButton = New System.Windows.Forms.Button
        Me.tableRunNameBox = New System.Windows.Forms.TextBox
        Me.tableBrowse = New System.Windows.Forms.Button
        Me.tableLookupFrame = New System.Windows.Forms.GroupBox
        Me.DateIndexVariableOption = New System.Windows.Forms.RadioButton
        Me.gasIndexVariableOption = New System.Windows.Forms.RadioButton
        Me.oilIndexVariableOption = New System.Windows.Forms.RadioButton
        Me.runStartFrame = New System.Windows.Forms.GroupBox
        Me.SetJoinHistToPredStartButton = New System.Windows.Forms.Button
        Me.PointInHistoryLabel = New System.Windows.Forms.Label
        Me.JoinHistoryDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.JoinHistoryCumText = New System.Windows.Forms.TextBox
        Me.JoinHistoryCumUnitsLabel = New System.Windows.Forms.Label
        Me.JoinCumLabel = New System.Windows.Forms.Label
        Me.PointInTableLabel = New System.Windows.Forms.Label
        Me.JoinDateLabel = New System.Windows.Forms.Label
        Me.JoinTableDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.TableJoinStandardRadioButton = New System.Windows.Forms.RadioButton
        Me.TableJoinSpecifiedRadioButton = New System.Windows.Forms.RadioButton
        Me.JoinTableCumText = New System.Windows.Forms.TextBox
        Me.JoinTableCumUnitsLabel = New System.Windows.Forms.Label
        Me.DeclineModelGroupBox = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.equationCombo = New System.Windows.Forms.ComboBox
        Me.res_bsw = New System.Windows.Forms.TextBox
        Me.res_plateau = New System.Windows.Forms.TextBox
        Me.res_techres = New System.Windows.Forms.TextBox
        Me.res_c = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.res_b = New System.Windows.Forms.TextBox
        Me.Label_area_units = New System.Windows.Forms.Label
        Me.res_a = New System.Windows.Forms.TextBox
        Me.res_area = New System.Windows.Forms.TextBox
        Me.Label_area = New System.Windows.Forms.Label
        Me.Label_a = New System.Windows.Forms.Label
        Me.Label_b = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label_c = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ProductionModelGroupBox = New System.Windows.Forms.GroupBox
        Me.NoneOptionButton = New System.Windows.Forms.RadioButton
        Me.DeclineOptionButton = New System.Windows.Forms.RadioButton
        Me.TableOptionButton = New System.Windows.Forms.RadioButton
        Me.PressureCalculationGroupBox = New System.Windows.Forms.GroupBox
        Me.PressuresFromTableRadioButton = New System.Windows.Forms.RadioButton
        Me.MaterialBalanceRadioButton = New System.Windows.Forms.RadioButton
        Me.reservesPressDepText = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.AddFieldButton = New System.Windows.Forms.Button
        Me.FieldNameLabel = New System.Windows.Forms.Label
        Me.HCFieldComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.res_name = New System.Windows.Forms.TextBox
        Me.VolsAndPropsTab = New System.Windows.Forms.TabPage
        Me.Label31 = New System.Windows.Forms.Label
        Me.matBalCgrLabel = New System.Windows.Forms.Label
        Me.matBalCgr = New System.Windows.Forms.TextBox
        Me.SpecifyGIIPGroupBox = New System.Windows.Forms.GroupBox
        Me.inputGIIPoption = New System.Windows.Forms.RadioButton
        Me.inputFGIIPoption = New System.Windows.Forms.RadioButton
        Me.SGIIPvalueLabel = New System.Windows.Forms.Label
        Me.GIIPunitsLabel = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.GIIPTextBox = New System.Windows.Forms.TextBox
        Me.FGIIPunitsLabel = New System.Windows.Forms.Label
        Me.Label51 = New System.Windows.Forms.Label
        Me.FGIIPTextBox = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.SGIIPunitsLabel = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.matbalfreegasliqratio = New System.Windows.Forms.TextBox
        Me.matbalporecompressibility = New System.Windows.Forms.TextBox
        Me.matbaloilcompressibility = New System.Windows.Forms.TextBox
        Me.matbalbubble = New System.Windows.Forms.TextBox
        Me.matbalgor = New System.Windows.Forms.TextBox
        Me.matbaloilfvf = New System.Windows.Forms.TextBox
        Me.matbalinitrespress = New System.Windows.Forms.TextBox
        Me.matbalrestemp = New System.Windows.Forms.TextBox
        Me.matbalwater = New System.Windows.Forms.TextBox
        Me.matbaloil = New System.Windows.Forms.TextBox
        Me.ObjectiveTab = New System.Windows.Forms.TabPage
        Me.Label34 = New System.Windows.Forms.Label
        Me.GasInjectionValueBox = New System.Windows.Forms.TextBox
        Me.WaterInjectionValueBox = New System.Windows.Forms.TextBox
        Me.resoilvalue = New System.Windows.Forms.TextBox
        Me.reswatervalue = New System.Windows.Forms.TextBox
        Me.resgasvalue = New System.Windows.Forms.TextBox
        Me.resliftgascost = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me._Label45_0 = New System.Windows.Forms.Label
        Me.Labl4 = New System.Windows.Forms.Label
        Me.CompositionTab = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.LabelOilGravity = New System.Windows.Forms.Label
        Me.GasCompositionFrame = New System.Windows.Forms.GroupBox
        Me.CalculateSGButton = New System.Windows.Forms.Button
        Me.EstimatedGasCompCheck = New System.Windows.Forms.CheckBox
        Me.CorrelationButton = New System.Windows.Forms.Button
        Me.SpecGrav_Text = New System.Windows.Forms.TextBox
        Me.H2S_Text = New System.Windows.Forms.TextBox
        Me.N2_Text = New System.Windows.Forms.TextBox
        Me.CO2_Text = New System.Windows.Forms.TextBox
        Me._GasC_Text_6 = New System.Windows.Forms.TextBox
        Me._GasC_Text_5 = New System.Windows.Forms.TextBox
        Me._GasC_Text_4 = New System.Windows.Forms.TextBox
        Me._GasC_Text_3 = New System.Windows.Forms.TextBox
        Me._GasC_Text_2 = New System.Windows.Forms.TextBox
        Me._GasC_Text_1 = New System.Windows.Forms.TextBox
        Me._GasC_Text_0 = New System.Windows.Forms.TextBox
        Me.OtherGasLabel = New System.Windows.Forms.Label
        Me._Gas_C_Label_11 = New System.Windows.Forms.Label
        Me._Gas_C_Label_10 = New System.Windows.Forms.Label
        Me._Gas_C_Label_9 = New System.Windows.Forms.Label
        Me._Gas_C_Label_8 = New System.Windows.Forms.Label
        Me._Gas_C_Label_7 = New System.Windows.Forms.Label
        Me._Gas_C_Label_6 = New System.Windows.Forms.Label
        Me._Gas_C_Label_5 = New System.Windows.Forms.Label
        Me._Gas_C_Label_4 = New System.Windows.Forms.Label
        Me._Gas_C_Label_3 = New System.Windows.Forms.Label
        Me._Gas_C_Label_2 = New System.Windows.Forms.Label
        Me._Gas_C_Label_1 = New System.Windows.Forms.Label
        Me._Gas_C_Label_0 = New System.Windows.Forms.Label
        Me.OilGravityText = New System.Windows.Forms.TextBox
        Me.DiagramTab = New System.Windows.Forms.TabPage
        Me.DiagramPropertiesEditor = New FUTURE.EvvezoPictogramUserEditControl
        Me.RemarksTab = New System.Windows.Forms.TabPage
        Me.RemarksTextBox = New System.Windows.Forms.TextBox
        Me.SSTab1.SuspendLayout()
        Me.MainDataTab.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TableModelGroupBox.SuspendLayout()
        Me.tableLookupFrame.SuspendLayout()
        Me.runStartFrame.SuspendLayout()
        Me.DeclineModelGroupBox.SuspendLayout()
        Me.ProductionModelGroupBox.SuspendLayout()
        Me.PressureCalculationGroupBox.SuspendLayout()
        Me.VolsAndPropsTab.SuspendLayout()
        Me.SpecifyGIIPGroupBox.SuspendLayout()
        Me.ObjectiveTab.SuspendLayout()
        Me.CompositionTab.SuspendLayout()
        Me.GasCompositionFrame.SuspendLayout()
        Me.DiagramTab.SuspendLayout()
        Me.RemarksTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.MainDataTab)
        Me.SSTab1.Controls.Add(Me.VolsAndPropsTab)
        Me.SSTab1.Controls.Add(Me.ObjectiveTab)
        Me.SSTab1.Controls.Add(Me.CompositionTab)
        Me.SSTab1.Controls.Add(Me.DiagramTab)
        Me.SSTab1.Controls.Add(Me.RemarksTab)
        Me.SSTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(0, 41)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(645, 816)
        Me.SSTab1.TabIndex = 0
        '
        'MainDataTab
        '
        Me.MainDataTab.AutoScroll = True
        Me.MainDataTab.Controls.Add(Me.FlowLayoutPanel1)
        Me.MainDataTab.Controls.Add(Me.ProductionModelGroupBox)
        Me.MainDataTab.Controls.Add(Me.PressureCalculationGroupBox)
        Me.MainDataTab.Controls.Add(Me.AddFieldButton)
        Me.MainDataTab.Controls.Add(Me.FieldNameLabel)
        Me.MainDataTab.Controls.Add(Me.HCFieldComboBox)
        Me.MainDataTab.Controls.Add(Me.Label1)
        Me.MainDataTab.Controls.Add(Me.res_name)
        Me.MainDataTab.Location = New System.Drawing.Point(4, 22)
        Me.MainDataTab.Name = "MainDataTab"
        Me.MainDataTab.Size = New System.Drawing.Size(637, 790)
        Me.MainDataTab.TabIndex = 0
        Me.MainDataTab.Text = "Main Data"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.Controls.Add(Me.TableModelGroupBox)
        Me.FlowLayoutPanel1.Controls.Add(Me.DeclineModelGroupBox)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 318)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(622, 469)
        Me.FlowLayoutPanel1.TabIndex = 43
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'TableModelGroupBox
        '
        Me.TableModelGroupBox.Controls.Add(Me.Label21)
        Me.TableModelGroupBox.Controls.Add(Me.resEntityNameCombo)
        Me.TableModelGroupBox.Controls.Add(Me.Label20)
        Me.TableModelGroupBox.Controls.Add(Me.viewChartButton)
        Me.TableModelGroupBox.Controls.Add(Me.tableRunNameBox)
        Me.TableModelGroupBox.Controls.Add(Me.tableBrowse)
        Me.TableModelGroupBox.Controls.Add(Me.tableLookupFrame)
        Me.TableModelGroupBox.Controls.Add(Me.runStartFrame)
        Me.TableModelGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.TableModelGroupBox.Name = "TableModelGroupBox"
        Me.TableModelGroupBox.Size = New System.Drawing.Size(594, 424)
        Me.TableModelGroupBox.TabIndex = 41
        Me.TableModelGroupBox.TabStop = False
        Me.TableModelGroupBox.Text = "Table Model"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(8, 25)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(98, 15)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Name of Spectre:"
        '
        'resEntityNameCombo
        '
        Me.resEntityNameCombo.BackColor = System.Drawing.SystemColors.Window
        Me.resEntityNameCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.resEntityNameCombo.Location = New System.Drawing.Point(112, 53)
        Me.resEntityNameCombo.Name = "resEntityNameCombo"
        Me.resEntityNameCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.resEntityNameCombo.Size = New System.Drawing.Size(308, 23)
        Me.resEntityNameCombo.TabIndex = 10
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(17, 56)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(89, 15)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Name of Entity:"
        '
        'viewChartButton
        '
        Me.viewChartButton.AutoSize = True
        Me.viewChartButton.Location = New System.Drawing.Point(426, 51)
        Me.viewChartButton.Name = "viewChartButton"
        Me.viewChartButton.Size = New System.Drawing.Size(72, 25)
        Me.viewChartButton.TabIndex = 38
        Me.viewChartButton.Text = "View chart"
        Me.viewChartButton.UseVisualStyleBackColor = True
        '
        'tableRunNameBox
        '
        Me.tableRunNameBox.AcceptsReturn = True
        Me.tableRunNameBox.BackColor = System.Drawing.SystemColors.Window
        Me.tableRunNameBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tableRunNameBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tableRunNameBox.Location = New System.Drawing.Point(112, 22)
        Me.tableRunNameBox.MaxLength = 0
        Me.tableRunNameBox.Name = "tableRunNameBox"
        Me.tableRunNameBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tableRunNameBox.Size = New System.Drawing.Size(308, 23)
        Me.tableRunNameBox.TabIndex = 7
        '
        'tableBrowse
        '
        Me.tableBrowse.AutoSize = True
        Me.tableBrowse.Location = New System.Drawing.Point(426, 20)
        Me.tableBrowse.Name = "tableBrowse"
        Me.tableBrowse.Size = New System.Drawing.Size(72, 25)
        Me.tableBrowse.TabIndex = 8
        Me.tableBrowse.Text = "Browse..."
        Me.tableBrowse.UseVisualStyleBackColor = True
        '
        'tableLookupFrame
        '
        Me.tableLookupFrame.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLookupFrame.Controls.Add(Me.DateIndexVariableOption)
        Me.tableLookupFrame.Controls.Add(Me.gasIndexVariableOption)
        Me.tableLookupFrame.Controls.Add(Me.oilIndexVariableOption)
        Me.tableLookupFrame.Location = New System.Drawing.Point(6, 95)
        Me.tableLookupFrame.Name = "tableLookupFrame"
        Me.tableLookupFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tableLookupFrame.Size = New System.Drawing.Size(575, 96)
        Me.tableLookupFrame.TabIndex = 14
        Me.tableLookupFrame.TabStop = False
        Me.tableLookupFrame.Text = "Table look-up done on"
        '
        'DateIndexVariableOption
        '
        Me.DateIndexVariableOption.AutoSize = True
        Me.DateIndexVariableOption.BackColor = System.Drawing.SystemColors.Control
        Me.DateIndexVariableOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DateIndexVariableOption.Location = New System.Drawing.Point(6, 72)
        Me.DateIndexVariableOption.Name = "DateIndexVariableOption"
        Me.DateIndexVariableOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateIndexVariableOption.Size = New System.Drawing.Size(49, 19)
        Me.DateIndexVariableOption.TabIndex = 2
        Me.DateIndexVariableOption.TabStop = True
        Me.DateIndexVariableOption.Text = "Date"
        Me.DateIndexVariableOption.UseVisualStyleBackColor = False
        '
        'gasIndexVariableOption
        '
        Me.gasIndexVariableOption.AutoSize = True
        Me.gasIndexVariableOption.BackColor = System.Drawing.SystemColors.Control
        Me.gasIndexVariableOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gasIndexVariableOption.Location = New System.Drawing.Point(6, 47)
        Me.gasIndexVariableOption.Name = "gasIndexVariableOption"
        Me.gasIndexVariableOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gasIndexVariableOption.Size = New System.Drawing.Size(161, 19)
        Me.gasIndexVariableOption.TabIndex = 1
        Me.gasIndexVariableOption.TabStop = True
        Me.gasIndexVariableOption.Text = "Cumulative produced gas"
        Me.gasIndexVariableOption.UseVisualStyleBackColor = False
        '
        'oilIndexVariableOption
        '
        Me.oilIndexVariableOption.AutoSize = True
        Me.oilIndexVariableOption.BackColor = System.Drawing.SystemColors.Control
        Me.oilIndexVariableOption.Checked = True
        Me.oilIndexVariableOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.oilIndexVariableOption.Location = New System.Drawing.Point(6, 22)
        Me.oilIndexVariableOption.Name = "oilIndexVariableOption"
        Me.oilIndexVariableOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oilIndexVariableOption.Size = New System.Drawing.Size(102, 19)
        Me.oilIndexVariableOption.TabIndex = 0
        Me.oilIndexVariableOption.TabStop = True
        Me.oilIndexVariableOption.Text = "Cumulative oil"
        Me.oilIndexVariableOption.UseVisualStyleBackColor = False
        '
        'runStartFrame
        '
        Me.runStartFrame.AutoSize = True
        Me.runStartFrame.BackColor = System.Drawing.SystemColors.Control
        Me.runStartFrame.Controls.Add(Me.SetJoinHistToPredStartButton)
        Me.runStartFrame.Controls.Add(Me.PointInHistoryLabel)
        Me.runStartFrame.Controls.Add(Me.JoinHistoryDateTimePicker)
        Me.runStartFrame.Controls.Add(Me.JoinHistoryCumText)
        Me.runStartFrame.Controls.Add(Me.JoinHistoryCumUnitsLabel)
        Me.runStartFrame.Controls.Add(Me.JoinCumLabel)
        Me.runStartFrame.Controls.Add(Me.PointInTableLabel)
        Me.runStartFrame.Controls.Add(Me.JoinDateLabel)
        Me.runStartFrame.Controls.Add(Me.JoinTableDateTimePicker)
        Me.runStartFrame.Controls.Add(Me.TableJoinStandardRadioButton)
        Me.runStartFrame.Controls.Add(Me.TableJoinSpecifiedRadioButton)
        Me.runStartFrame.Controls.Add(Me.JoinTableCumText)
        Me.runStartFrame.Controls.Add(Me.JoinTableCumUnitsLabel)
        Me.runStartFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.runStartFrame.Location = New System.Drawing.Point(6, 198)
        Me.runStartFrame.Name = "runStartFrame"
        Me.runStartFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.runStartFrame.Size = New System.Drawing.Size(575, 211)
        Me.runStartFrame.TabIndex = 15
        Me.runStartFrame.TabStop = False
        Me.runStartFrame.Text = "Join of Table to History"
        '
        'SetJoinHistToPredStartButton
        '
        Me.SetJoinHistToPredStartButton.Location = New System.Drawing.Point(363, 164)
        Me.SetJoinHistToPredStartButton.Name = "SetJoinHistToPredStartButton"
        Me.SetJoinHistToPredStartButton.Size = New System.Drawing.Size(196, 25)
        Me.SetJoinHistToPredStartButton.TabIndex = 60
        Me.SetJoinHistToPredStartButton.Text = "Set to Start of Prediction"
        Me.SetJoinHistToPredStartButton.UseVisualStyleBackColor = True
        '
        'PointInHistoryLabel
        '
        Me.PointInHistoryLabel.BackColor = System.Drawing.SystemColors.Control
        Me.PointInHistoryLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PointInHistoryLabel.Location = New System.Drawing.Point(380, 69)
        Me.PointInHistoryLabel.Name = "PointInHistoryLabel"
        Me.PointInHistoryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PointInHistoryLabel.Size = New System.Drawing.Size(94, 23)
        Me.PointInHistoryLabel.TabIndex = 59
        Me.PointInHistoryLabel.Text = "Point in History"
        Me.PointInHistoryLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'JoinHistoryDateTimePicker
        '
        Me.JoinHistoryDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.JoinHistoryDateTimePicker.Location = New System.Drawing.Point(363, 123)
        Me.JoinHistoryDateTimePicker.Name = "JoinHistoryDateTimePicker"
        Me.JoinHistoryDateTimePicker.Size = New System.Drawing.Size(142, 23)
        Me.JoinHistoryDateTimePicker.TabIndex = 58
        Me.JoinHistoryDateTimePicker.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'JoinHistoryCumText
        '
        Me.JoinHistoryCumText.AcceptsReturn = True
        Me.JoinHistoryCumText.BackColor = System.Drawing.SystemColors.Window
        Me.JoinHistoryCumText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.JoinHistoryCumText.Enabled = False
        Me.JoinHistoryCumText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.JoinHistoryCumText.Location = New System.Drawing.Point(363, 95)
        Me.JoinHistoryCumText.MaxLength = 0
        Me.JoinHistoryCumText.Name = "JoinHistoryCumText"
        Me.JoinHistoryCumText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinHistoryCumText.Size = New System.Drawing.Size(142, 23)
        Me.JoinHistoryCumText.TabIndex = 57
        Me.JoinHistoryCumText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'JoinHistoryCumUnitsLabel
        '
        Me.JoinHistoryCumUnitsLabel.AutoSize = True
        Me.JoinHistoryCumUnitsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.JoinHistoryCumUnitsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JoinHistoryCumUnitsLabel.Location = New System.Drawing.Point(511, 98)
        Me.JoinHistoryCumUnitsLabel.Name = "JoinHistoryCumUnitsLabel"
        Me.JoinHistoryCumUnitsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinHistoryCumUnitsLabel.Size = New System.Drawing.Size(48, 15)
        Me.JoinHistoryCumUnitsLabel.TabIndex = 56
        Me.JoinHistoryCumUnitsLabel.Text = "MM stb"
        Me.JoinHistoryCumUnitsLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'JoinCumLabel
        '
        Me.JoinCumLabel.BackColor = System.Drawing.SystemColors.Control
        Me.JoinCumLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JoinCumLabel.Location = New System.Drawing.Point(30, 98)
        Me.JoinCumLabel.Name = "JoinCumLabel"
        Me.JoinCumLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinCumLabel.Size = New System.Drawing.Size(94, 23)
        Me.JoinCumLabel.TabIndex = 55
        Me.JoinCumLabel.Text = "Cumulative"
        Me.JoinCumLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PointInTableLabel
        '
        Me.PointInTableLabel.BackColor = System.Drawing.SystemColors.Control
        Me.PointInTableLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PointInTableLabel.Location = New System.Drawing.Point(147, 69)
        Me.PointInTableLabel.Name = "PointInTableLabel"
        Me.PointInTableLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PointInTableLabel.Size = New System.Drawing.Size(94, 23)
        Me.PointInTableLabel.TabIndex = 54
        Me.PointInTableLabel.Text = "Point in Table"
        Me.PointInTableLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'JoinDateLabel
        '
        Me.JoinDateLabel.BackColor = System.Drawing.SystemColors.Control
        Me.JoinDateLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JoinDateLabel.Location = New System.Drawing.Point(25, 129)
        Me.JoinDateLabel.Name = "JoinDateLabel"
        Me.JoinDateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinDateLabel.Size = New System.Drawing.Size(94, 14)
        Me.JoinDateLabel.TabIndex = 53
        Me.JoinDateLabel.Text = "or specify  Date"
        Me.JoinDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'JoinTableDateTimePicker
        '
        Me.JoinTableDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.JoinTableDateTimePicker.Location = New System.Drawing.Point(130, 123)
        Me.JoinTableDateTimePicker.Name = "JoinTableDateTimePicker"
        Me.JoinTableDateTimePicker.Size = New System.Drawing.Size(142, 23)
        Me.JoinTableDateTimePicker.TabIndex = 52
        Me.JoinTableDateTimePicker.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'TableJoinStandardRadioButton
        '
        Me.TableJoinStandardRadioButton.AutoSize = True
        Me.TableJoinStandardRadioButton.BackColor = System.Drawing.SystemColors.Control
        Me.TableJoinStandardRadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TableJoinStandardRadioButton.Location = New System.Drawing.Point(6, 22)
        Me.TableJoinStandardRadioButton.Name = "TableJoinStandardRadioButton"
        Me.TableJoinStandardRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableJoinStandardRadioButton.Size = New System.Drawing.Size(389, 19)
        Me.TableJoinStandardRadioButton.TabIndex = 51
        Me.TableJoinStandardRadioButton.Text = "Standard method (beginning of Table joins History at matching date)"
        Me.TableJoinStandardRadioButton.UseVisualStyleBackColor = False
        '
        'TableJoinSpecifiedRadioButton
        '
        Me.TableJoinSpecifiedRadioButton.AutoSize = True
        Me.TableJoinSpecifiedRadioButton.BackColor = System.Drawing.SystemColors.Control
        Me.TableJoinSpecifiedRadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TableJoinSpecifiedRadioButton.Location = New System.Drawing.Point(6, 47)
        Me.TableJoinSpecifiedRadioButton.Name = "TableJoinSpecifiedRadioButton"
        Me.TableJoinSpecifiedRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableJoinSpecifiedRadioButton.Size = New System.Drawing.Size(122, 19)
        Me.TableJoinSpecifiedRadioButton.TabIndex = 48
        Me.TableJoinSpecifiedRadioButton.Text = "Specify join points"
        Me.TableJoinSpecifiedRadioButton.UseVisualStyleBackColor = False
        '
        'JoinTableCumText
        '
        Me.JoinTableCumText.AcceptsReturn = True
        Me.JoinTableCumText.BackColor = System.Drawing.SystemColors.Window
        Me.JoinTableCumText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.JoinTableCumText.Enabled = False
        Me.JoinTableCumText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.JoinTableCumText.Location = New System.Drawing.Point(130, 95)
        Me.JoinTableCumText.MaxLength = 0
        Me.JoinTableCumText.Name = "JoinTableCumText"
        Me.JoinTableCumText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinTableCumText.Size = New System.Drawing.Size(142, 23)
        Me.JoinTableCumText.TabIndex = 50
        Me.JoinTableCumText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'JoinTableCumUnitsLabel
        '
        Me.JoinTableCumUnitsLabel.AutoSize = True
        Me.JoinTableCumUnitsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.JoinTableCumUnitsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JoinTableCumUnitsLabel.Location = New System.Drawing.Point(278, 98)
        Me.JoinTableCumUnitsLabel.Name = "JoinTableCumUnitsLabel"
        Me.JoinTableCumUnitsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JoinTableCumUnitsLabel.Size = New System.Drawing.Size(48, 15)
        Me.JoinTableCumUnitsLabel.TabIndex = 49
        Me.JoinTableCumUnitsLabel.Text = "MM stb"
        Me.JoinTableCumUnitsLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DeclineModelGroupBox
        '
        Me.DeclineModelGroupBox.Controls.Add(Me.Label12)
        Me.DeclineModelGroupBox.Controls.Add(Me.equationCombo)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_bsw)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_plateau)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_techres)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_c)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label16)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_b)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label_area_units)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_a)
        Me.DeclineModelGroupBox.Controls.Add(Me.res_area)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label_area)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label_a)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label_b)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label10)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label_c)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label9)
        Me.DeclineModelGroupBox.Controls.Add(Me.Label8)
        Me.DeclineModelGroupBox.Location = New System.Drawing.Point(3, 433)
        Me.DeclineModelGroupBox.Name = "DeclineModelGroupBox"
        Me.DeclineModelGroupBox.Size = New System.Drawing.Size(594, 267)
        Me.DeclineModelGroupBox.TabIndex = 42
        Me.DeclineModelGroupBox.TabStop = False
        Me.DeclineModelGroupBox.Text = "Decline Model"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(96, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(96, 15)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Decline equation"
        '
        'equationCombo
        '
        Me.equationCombo.BackColor = System.Drawing.SystemColors.Window
        Me.equationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.equationCombo.Items.AddRange(New Object() {"Exponential", "Hyperbolic", "Harmonic", "C-curve"})
        Me.equationCombo.Location = New System.Drawing.Point(198, 22)
        Me.equationCombo.Name = "equationCombo"
        Me.equationCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.equationCombo.Size = New System.Drawing.Size(175, 23)
        Me.equationCombo.TabIndex = 17
        '
        'res_bsw
        '
        Me.res_bsw.AcceptsReturn = True
        Me.res_bsw.Location = New System.Drawing.Point(198, 109)
        Me.res_bsw.MaxLength = 0
        Me.res_bsw.Name = "res_bsw"
        Me.res_bsw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_bsw.Size = New System.Drawing.Size(175, 23)
        Me.res_bsw.TabIndex = 24
        '
        'res_plateau
        '
        Me.res_plateau.AcceptsReturn = True
        Me.res_plateau.Location = New System.Drawing.Point(198, 80)
        Me.res_plateau.MaxLength = 0
        Me.res_plateau.Name = "res_plateau"
        Me.res_plateau.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_plateau.Size = New System.Drawing.Size(175, 23)
        Me.res_plateau.TabIndex = 22
        '
        'res_techres
        '
        Me.res_techres.AcceptsReturn = True
        Me.res_techres.Location = New System.Drawing.Point(198, 51)
        Me.res_techres.MaxLength = 0
        Me.res_techres.Name = "res_techres"
        Me.res_techres.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_techres.Size = New System.Drawing.Size(175, 23)
        Me.res_techres.TabIndex = 19
        '
        'res_c
        '
        Me.res_c.AcceptsReturn = True
        Me.res_c.Location = New System.Drawing.Point(198, 196)
        Me.res_c.MaxLength = 0
        Me.res_c.Name = "res_c"
        Me.res_c.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_c.Size = New System.Drawing.Size(175, 23)
        Me.res_c.TabIndex = 30
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(379, 54)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(48, 15)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "MM stb"
        '
        'res_b
        '
        Me.res_b.AcceptsReturn = True
        Me.res_b.Location = New System.Drawing.Point(198, 167)
        Me.res_b.MaxLength = 0
        Me.res_b.Name = "res_b"
        Me.res_b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_b.Size = New System.Drawing.Size(175, 23)
        Me.res_b.TabIndex = 28
        '
        'Label_area_units
        '
        Me.Label_area_units.AutoSize = True
        Me.Label_area_units.BackColor = System.Drawing.SystemColors.Control
        Me.Label_area_units.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_area_units.Location = New System.Drawing.Point(379, 228)
        Me.Label_area_units.Name = "Label_area_units"
        Me.Label_area_units.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_area_units.Size = New System.Drawing.Size(38, 15)
        Me.Label_area_units.TabIndex = 33
        Me.Label_area_units.Text = "km^2"
        '
        'res_a
        '
        Me.res_a.AcceptsReturn = True
        Me.res_a.Location = New System.Drawing.Point(198, 138)
        Me.res_a.MaxLength = 0
        Me.res_a.Name = "res_a"
        Me.res_a.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_a.Size = New System.Drawing.Size(175, 23)
        Me.res_a.TabIndex = 26
        '
        'res_area
        '
        Me.res_area.AcceptsReturn = True
        Me.res_area.Location = New System.Drawing.Point(198, 225)
        Me.res_area.MaxLength = 0
        Me.res_area.Name = "res_area"
        Me.res_area.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_area.Size = New System.Drawing.Size(175, 23)
        Me.res_area.TabIndex = 32
        '
        'Label_area
        '
        Me.Label_area.AutoSize = True
        Me.Label_area.BackColor = System.Drawing.SystemColors.Control
        Me.Label_area.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_area.Location = New System.Drawing.Point(161, 228)
        Me.Label_area.Name = "Label_area"
        Me.Label_area.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_area.Size = New System.Drawing.Size(31, 15)
        Me.Label_area.TabIndex = 31
        Me.Label_area.Text = "Area"
        '
        'Label_a
        '
        Me.Label_a.AutoSize = True
        Me.Label_a.Location = New System.Drawing.Point(179, 141)
        Me.Label_a.Name = "Label_a"
        Me.Label_a.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_a.Size = New System.Drawing.Size(13, 15)
        Me.Label_a.TabIndex = 25
        Me.Label_a.Text = "a"
        '
        'Label_b
        '
        Me.Label_b.AutoSize = True
        Me.Label_b.Location = New System.Drawing.Point(178, 170)
        Me.Label_b.Name = "Label_b"
        Me.Label_b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_b.Size = New System.Drawing.Size(14, 15)
        Me.Label_b.TabIndex = 27
        Me.Label_b.Text = "b"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(77, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(115, 15)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Initial BSW (fraction)"
        '
        'Label_c
        '
        Me.Label_c.AutoSize = True
        Me.Label_c.Location = New System.Drawing.Point(179, 199)
        Me.Label_c.Name = "Label_c"
        Me.Label_c.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_c.Size = New System.Drawing.Size(13, 15)
        Me.Label_c.TabIndex = 29
        Me.Label_c.Text = "c"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(28, 83)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(164, 15)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Fraction of reserves in plateau"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(87, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(105, 15)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Technical Reserves"
        '
        'ProductionModelGroupBox
        '
        Me.ProductionModelGroupBox.Controls.Add(Me.NoneOptionButton)
        Me.ProductionModelGroupBox.Controls.Add(Me.DeclineOptionButton)
        Me.ProductionModelGroupBox.Controls.Add(Me.TableOptionButton)
        Me.ProductionModelGroupBox.Location = New System.Drawing.Point(8, 67)
        Me.ProductionModelGroupBox.Name = "ProductionModelGroupBox"
        Me.ProductionModelGroupBox.Size = New System.Drawing.Size(592, 99)
        Me.ProductionModelGroupBox.TabIndex = 40
        Me.ProductionModelGroupBox.TabStop = False
        Me.ProductionModelGroupBox.Text = "Production Model"
        '
        'NoneOptionButton
        '
        Me.NoneOptionButton.AutoSize = True
        Me.NoneOptionButton.Location = New System.Drawing.Point(6, 72)
        Me.NoneOptionButton.Name = "NoneOptionButton"
        Me.NoneOptionButton.Size = New System.Drawing.Size(275, 19)
        Me.NoneOptionButton.TabIndex = 2
        Me.NoneOptionButton.TabStop = True
        Me.NoneOptionButton.Text = "None (each well has its own production model)"
        Me.NoneOptionButton.UseVisualStyleBackColor = True
        '
        'DeclineOptionButton
        '
        Me.DeclineOptionButton.AutoSize = True
        Me.DeclineOptionButton.Location = New System.Drawing.Point(6, 47)
        Me.DeclineOptionButton.Name = "DeclineOptionButton"
        Me.DeclineOptionButton.Size = New System.Drawing.Size(101, 19)
        Me.DeclineOptionButton.TabIndex = 1
        Me.DeclineOptionButton.TabStop = True
        Me.DeclineOptionButton.Text = "Decline Model"
        Me.DeclineOptionButton.UseVisualStyleBackColor = True
        '
        'TableOptionButton
        '
        Me.TableOptionButton.AutoSize = True
        Me.TableOptionButton.Location = New System.Drawing.Point(6, 22)
        Me.TableOptionButton.Name = "TableOptionButton"
        Me.TableOptionButton.Size = New System.Drawing.Size(159, 19)
        Me.TableOptionButton.TabIndex = 0
        Me.TableOptionButton.TabStop = True
        Me.TableOptionButton.Text = "Table (eg from simulator)"
        Me.TableOptionButton.UseVisualStyleBackColor = True
        '
        'PressureCalculationGroupBox
        '
        Me.PressureCalculationGroupBox.Controls.Add(Me.PressuresFromTableRadioButton)
        Me.PressureCalculationGroupBox.Controls.Add(Me.MaterialBalanceRadioButton)
        Me.PressureCalculationGroupBox.Controls.Add(Me.reservesPressDepText)
        Me.PressureCalculationGroupBox.Controls.Add(Me.Label3)
        Me.PressureCalculationGroupBox.Controls.Add(Me.Label13)
        Me.PressureCalculationGroupBox.Location = New System.Drawing.Point(8, 172)
        Me.PressureCalculationGroupBox.Name = "PressureCalculationGroupBox"
        Me.PressureCalculationGroupBox.Size = New System.Drawing.Size(592, 127)
        Me.PressureCalculationGroupBox.TabIndex = 39
        Me.PressureCalculationGroupBox.TabStop = False
        Me.PressureCalculationGroupBox.Text = "Reservoir Pressure Calculation"
        '
        'PressuresFromTableRadioButton
        '
        Me.PressuresFromTableRadioButton.AutoSize = True
        Me.PressuresFromTableRadioButton.Location = New System.Drawing.Point(6, 47)
        Me.PressuresFromTableRadioButton.Name = "PressuresFromTableRadioButton"
        Me.PressuresFromTableRadioButton.Size = New System.Drawing.Size(312, 19)
        Me.PressuresFromTableRadioButton.TabIndex = 1
        Me.PressuresFromTableRadioButton.TabStop = True
        Me.PressuresFromTableRadioButton.Text = "From Table look-up (requires Table Production Model)"
        Me.PressuresFromTableRadioButton.UseVisualStyleBackColor = True
        '
        'MaterialBalanceRadioButton
        '
        Me.MaterialBalanceRadioButton.AutoSize = True
        Me.MaterialBalanceRadioButton.Checked = True
        Me.MaterialBalanceRadioButton.Location = New System.Drawing.Point(6, 22)
        Me.MaterialBalanceRadioButton.Name = "MaterialBalanceRadioButton"
        Me.MaterialBalanceRadioButton.Size = New System.Drawing.Size(310, 19)
        Me.MaterialBalanceRadioButton.TabIndex = 0
        Me.MaterialBalanceRadioButton.TabStop = True
        Me.MaterialBalanceRadioButton.Text = "From Material Balance (using Volumes and Properties)"
        Me.MaterialBalanceRadioButton.UseVisualStyleBackColor = True
        '
        'reservesPressDepText
        '
        Me.reservesPressDepText.AcceptsReturn = True
        Me.reservesPressDepText.BackColor = System.Drawing.SystemColors.Window
        Me.reservesPressDepText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.reservesPressDepText.Location = New System.Drawing.Point(181, 87)
        Me.reservesPressDepText.MaxLength = 0
        Me.reservesPressDepText.Name = "reservesPressDepText"
        Me.reservesPressDepText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.reservesPressDepText.Size = New System.Drawing.Size(116, 23)
        Me.reservesPressDepText.TabIndex = 35
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 82)
        Me.Label3.MaximumSize = New System.Drawing.Size(174, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(170, 30)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Reserves pressure dependency (1/R . dR/dP)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(303, 90)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(115, 15)
        Me.Label13.TabIndex = 36
        Me.Label13.Text = "Fraction per 1000 psi"
        '
        'AddFieldButton
        '
        Me.AddFieldButton.AutoSize = True
        Me.AddFieldButton.Location = New System.Drawing.Point(434, 35)
        Me.AddFieldButton.Name = "AddFieldButton"
        Me.AddFieldButton.Size = New System.Drawing.Size(72, 25)
        Me.AddFieldButton.TabIndex = 37
        Me.AddFieldButton.Text = "New Field"
        Me.AddFieldButton.UseVisualStyleBackColor = True
        '
        'FieldNameLabel
        '
        Me.FieldNameLabel.AutoSize = True
        Me.FieldNameLabel.Location = New System.Drawing.Point(79, 40)
        Me.FieldNameLabel.Name = "FieldNameLabel"
        Me.FieldNameLabel.Size = New System.Drawing.Size(35, 15)
        Me.FieldNameLabel.TabIndex = 2
        Me.FieldNameLabel.Text = "Field:"
        '
        'HCFieldComboBox
        '
        Me.HCFieldComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCFieldComboBox.FormattingEnabled = True
        Me.HCFieldComboBox.Location = New System.Drawing.Point(120, 38)
        Me.HCFieldComboBox.Name = "HCFieldComboBox"
        Me.HCFieldComboBox.Size = New System.Drawing.Size(308, 23)
        Me.HCFieldComboBox.Sorted = True
        Me.HCFieldComboBox.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(72, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(42, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'res_name
        '
        Me.res_name.AcceptsReturn = True
        Me.res_name.BackColor = System.Drawing.SystemColors.Window
        Me.res_name.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.res_name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.res_name.Location = New System.Drawing.Point(120, 12)
        Me.res_name.MaxLength = 0
        Me.res_name.Name = "res_name"
        Me.res_name.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.res_name.Size = New System.Drawing.Size(308, 23)
        Me.res_name.TabIndex = 1
        Me.res_name.Text = "Reservoir1"
        '
        'VolsAndPropsTab
        '
        Me.VolsAndPropsTab.AutoScroll = True
        Me.VolsAndPropsTab.BackColor = System.Drawing.SystemColors.Control
        Me.VolsAndPropsTab.Controls.Add(Me.Label31)
        Me.VolsAndPropsTab.Controls.Add(Me.matBalCgrLabel)
        Me.VolsAndPropsTab.Controls.Add(Me.matBalCgr)
        Me.VolsAndPropsTab.Controls.Add(Me.SpecifyGIIPGroupBox)
        Me.VolsAndPropsTab.Controls.Add(Me.SGIIPvalueLabel)
        Me.VolsAndPropsTab.Controls.Add(Me.GIIPunitsLabel)
        Me.VolsAndPropsTab.Controls.Add(Me.Label53)
        Me.VolsAndPropsTab.Controls.Add(Me.GIIPTextBox)
        Me.VolsAndPropsTab.Controls.Add(Me.FGIIPunitsLabel)
        Me.VolsAndPropsTab.Controls.Add(Me.Label51)
        Me.VolsAndPropsTab.Controls.Add(Me.FGIIPTextBox)
        Me.VolsAndPropsTab.Controls.Add(Me.Label24)
        Me.VolsAndPropsTab.Controls.Add(Me.Label17)
        Me.VolsAndPropsTab.Controls.Add(Me.Label18)
        Me.VolsAndPropsTab.Controls.Add(Me.Label19)
        Me.VolsAndPropsTab.Controls.Add(Me.Label25)
        Me.VolsAndPropsTab.Controls.Add(Me.Label26)
        Me.VolsAndPropsTab.Controls.Add(Me.Label27)
        Me.VolsAndPropsTab.Controls.Add(Me.Label28)
        Me.VolsAndPropsTab.Controls.Add(Me.Label29)
        Me.VolsAndPropsTab.Controls.Add(Me.Label30)
        Me.VolsAndPropsTab.Controls.Add(Me.SGIIPunitsLabel)
        Me.VolsAndPropsTab.Controls.Add(Me.Label32)
        Me.VolsAndPropsTab.Controls.Add(Me.Label33)
        Me.VolsAndPropsTab.Controls.Add(Me.Label35)
        Me.VolsAndPropsTab.Controls.Add(Me.Label36)
        Me.VolsAndPropsTab.Controls.Add(Me.Label37)
        Me.VolsAndPropsTab.Controls.Add(Me.Label38)
        Me.VolsAndPropsTab.Controls.Add(Me.Label39)
        Me.VolsAndPropsTab.Controls.Add(Me.Label40)
        Me.VolsAndPropsTab.Controls.Add(Me.Label41)
        Me.VolsAndPropsTab.Controls.Add(Me.Label42)
        Me.VolsAndPropsTab.Controls.Add(Me.Label43)
        Me.VolsAndPropsTab.Controls.Add(Me.Label44)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalfreegasliqratio)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalporecompressibility)
        Me.VolsAndPropsTab.Controls.Add(Me.matbaloilcompressibility)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalbubble)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalgor)
        Me.VolsAndPropsTab.Controls.Add(Me.matbaloilfvf)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalinitrespress)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalrestemp)
        Me.VolsAndPropsTab.Controls.Add(Me.matbalwater)
        Me.VolsAndPropsTab.Controls.Add(Me.matbaloil)
        Me.VolsAndPropsTab.Location = New System.Drawing.Point(4, 24)
        Me.VolsAndPropsTab.Name = "VolsAndPropsTab"
        Me.VolsAndPropsTab.Size = New System.Drawing.Size(192, 72)
        Me.VolsAndPropsTab.TabIndex = 1
        Me.VolsAndPropsTab.Text = "Volumes and Properties"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(67, 254)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(192, 15)
        Me.Label31.TabIndex = 45
        Me.Label31.Text = "Initial CGR (vapour in reservoir gas)"
        '
        'matBalCgrLabel
        '
        Me.matBalCgrLabel.AutoSize = True
        Me.matBalCgrLabel.BackColor = System.Drawing.SystemColors.Control
        Me.matBalCgrLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.matBalCgrLabel.Location = New System.Drawing.Point(359, 254)
        Me.matBalCgrLabel.Name = "matBalCgrLabel"
        Me.matBalCgrLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matBalCgrLabel.Size = New System.Drawing.Size(49, 15)
        Me.matBalCgrLabel.TabIndex = 44
        Me.matBalCgrLabel.Text = "kscf/stb"
        '
        'matBalCgr
        '
        Me.matBalCgr.AcceptsReturn = True
        Me.matBalCgr.Location = New System.Drawing.Point(272, 251)
        Me.matBalCgr.MaxLength = 0
        Me.matBalCgr.Name = "matBalCgr"
        Me.matBalCgr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matBalCgr.Size = New System.Drawing.Size(81, 23)
        Me.matBalCgr.TabIndex = 43
        '
        'SpecifyGIIPGroupBox
        '
        Me.SpecifyGIIPGroupBox.AutoSize = True
        Me.SpecifyGIIPGroupBox.Controls.Add(Me.inputGIIPoption)
        Me.SpecifyGIIPGroupBox.Controls.Add(Me.inputFGIIPoption)
        Me.SpecifyGIIPGroupBox.Location = New System.Drawing.Point(424, 52)
        Me.SpecifyGIIPGroupBox.Name = "SpecifyGIIPGroupBox"
        Me.SpecifyGIIPGroupBox.Size = New System.Drawing.Size(102, 94)
        Me.SpecifyGIIPGroupBox.TabIndex = 42
        Me.SpecifyGIIPGroupBox.TabStop = False
        Me.SpecifyGIIPGroupBox.Text = "User inputs"
        '
        'inputGIIPoption
        '
        Me.inputGIIPoption.AutoSize = True
        Me.inputGIIPoption.Location = New System.Drawing.Point(13, 53)
        Me.inputGIIPoption.Name = "inputGIIPoption"
        Me.inputGIIPoption.Size = New System.Drawing.Size(46, 19)
        Me.inputGIIPoption.TabIndex = 1
        Me.inputGIIPoption.Text = "GIIP"
        Me.inputGIIPoption.UseVisualStyleBackColor = True
        '
        'inputFGIIPoption
        '
        Me.inputFGIIPoption.AutoSize = True
        Me.inputFGIIPoption.Checked = True
        Me.inputFGIIPoption.Location = New System.Drawing.Point(13, 25)
        Me.inputFGIIPoption.Name = "inputFGIIPoption"
        Me.inputFGIIPoption.Size = New System.Drawing.Size(52, 19)
        Me.inputFGIIPoption.TabIndex = 0
        Me.inputFGIIPoption.TabStop = True
        Me.inputFGIIPoption.Text = "FGIIP"
        Me.inputFGIIPoption.UseVisualStyleBackColor = True
        '
        'SGIIPvalueLabel
        '
        Me.SGIIPvalueLabel.AutoSize = True
        Me.SGIIPvalueLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SGIIPvalueLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SGIIPvalueLabel.Location = New System.Drawing.Point(273, 48)
        Me.SGIIPvalueLabel.Name = "SGIIPvalueLabel"
        Me.SGIIPvalueLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SGIIPvalueLabel.Size = New System.Drawing.Size(22, 15)
        Me.SGIIPvalueLabel.TabIndex = 41
        Me.SGIIPvalueLabel.Text = "0.0"
        '
        'GIIPunitsLabel
        '
        Me.GIIPunitsLabel.AutoSize = True
        Me.GIIPunitsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.GIIPunitsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GIIPunitsLabel.Location = New System.Drawing.Point(359, 100)
        Me.GIIPunitsLabel.Name = "GIIPunitsLabel"
        Me.GIIPunitsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GIIPunitsLabel.Size = New System.Drawing.Size(29, 15)
        Me.GIIPunitsLabel.TabIndex = 40
        Me.GIIPunitsLabel.Text = "Bscf"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.BackColor = System.Drawing.SystemColors.Control
        Me.Label53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label53.Location = New System.Drawing.Point(90, 100)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(169, 15)
        Me.Label53.TabIndex = 38
        Me.Label53.Text = "GIIP (total gas initially in place)"
        '
        'GIIPTextBox
        '
        Me.GIIPTextBox.AcceptsReturn = True
        Me.GIIPTextBox.Location = New System.Drawing.Point(272, 97)
        Me.GIIPTextBox.MaxLength = 0
        Me.GIIPTextBox.Name = "GIIPTextBox"
        Me.GIIPTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GIIPTextBox.Size = New System.Drawing.Size(81, 23)
        Me.GIIPTextBox.TabIndex = 39
        '
        'FGIIPunitsLabel
        '
        Me.FGIIPunitsLabel.AutoSize = True
        Me.FGIIPunitsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FGIIPunitsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FGIIPunitsLabel.Location = New System.Drawing.Point(359, 75)
        Me.FGIIPunitsLabel.Name = "FGIIPunitsLabel"
        Me.FGIIPunitsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FGIIPunitsLabel.Size = New System.Drawing.Size(29, 15)
        Me.FGIIPunitsLabel.TabIndex = 37
        Me.FGIIPunitsLabel.Text = "Bscf"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label51.Location = New System.Drawing.Point(88, 75)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(171, 15)
        Me.Label51.TabIndex = 35
        Me.Label51.Text = "FGIIP (free gas initially in place)"
        '
        'FGIIPTextBox
        '
        Me.FGIIPTextBox.AcceptsReturn = True
        Me.FGIIPTextBox.Location = New System.Drawing.Point(272, 72)
        Me.FGIIPTextBox.MaxLength = 0
        Me.FGIIPTextBox.Name = "FGIIPTextBox"
        Me.FGIIPTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FGIIPTextBox.Size = New System.Drawing.Size(81, 23)
        Me.FGIIPTextBox.TabIndex = 36
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(359, 358)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(49, 15)
        Me.Label24.TabIndex = 34
        Me.Label24.Text = "kscf/stb"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(359, 334)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(0, 15)
        Me.Label17.TabIndex = 31
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(359, 333)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(70, 15)
        Me.Label18.TabIndex = 30
        Me.Label18.Text = "V/V per psia"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(359, 306)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(69, 15)
        Me.Label19.TabIndex = 27
        Me.Label19.Text = "v/V per psia"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(359, 280)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(28, 15)
        Me.Label25.TabIndex = 24
        Me.Label25.Text = "psia"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(359, 228)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(49, 15)
        Me.Label26.TabIndex = 21
        Me.Label26.Text = "kscf/stb"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(359, 202)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(39, 15)
        Me.Label27.TabIndex = 18
        Me.Label27.Text = "rb/stb"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(359, 177)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(28, 15)
        Me.Label28.TabIndex = 15
        Me.Label28.Text = "psia"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(359, 152)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(36, 15)
        Me.Label29.TabIndex = 12
        Me.Label29.Text = "deg F"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(359, 126)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(48, 15)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "MM stb"
        '
        'SGIIPunitsLabel
        '
        Me.SGIIPunitsLabel.AutoSize = True
        Me.SGIIPunitsLabel.Location = New System.Drawing.Point(359, 48)
        Me.SGIIPunitsLabel.Name = "SGIIPunitsLabel"
        Me.SGIIPunitsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SGIIPunitsLabel.Size = New System.Drawing.Size(29, 15)
        Me.SGIIPunitsLabel.TabIndex = 6
        Me.SGIIPunitsLabel.Text = "Bscf"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(359, 24)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(45, 15)
        Me.Label32.TabIndex = 3
        Me.Label32.Text = "MMstb"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(75, 358)
        Me.Label33.MaximumSize = New System.Drawing.Size(201, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(184, 30)
        Me.Label33.TabIndex = 32
        Me.Label33.Text = "Equilibrium Free Gas:Liquid Ratio (optional)"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(145, 333)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(114, 15)
        Me.Label35.TabIndex = 28
        Me.Label35.Text = "Pore compressibility"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(65, 306)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(194, 15)
        Me.Label36.TabIndex = 25
        Me.Label36.Text = "Oil compressibility above bubble pt"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(105, 280)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(154, 15)
        Me.Label37.TabIndex = 22
        Me.Label37.Text = "Initial bubble point pressure"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(150, 228)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(109, 15)
        Me.Label38.TabIndex = 19
        Me.Label38.Text = "Initial solution GOR"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(183, 202)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(76, 15)
        Me.Label39.TabIndex = 16
        Me.Label39.Text = "Initial Oil FVF"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(128, 177)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(131, 15)
        Me.Label40.TabIndex = 13
        Me.Label40.Text = "Initial reservoir pressure"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(136, 152)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(123, 15)
        Me.Label41.TabIndex = 10
        Me.Label41.Text = "Reservoir temperature"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(103, 126)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(156, 15)
        Me.Label42.TabIndex = 7
        Me.Label42.Text = "WIIP (water initially in place)"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(65, 48)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(194, 15)
        Me.Label43.TabIndex = 4
        Me.Label43.Text = "SGIIP (solution gas initially in place)"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(109, 24)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(150, 15)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "STOIIP (oil initially in place)"
        '
        'matbalfreegasliqratio
        '
        Me.matbalfreegasliqratio.AcceptsReturn = True
        Me.matbalfreegasliqratio.Location = New System.Drawing.Point(272, 355)
        Me.matbalfreegasliqratio.MaxLength = 0
        Me.matbalfreegasliqratio.Name = "matbalfreegasliqratio"
        Me.matbalfreegasliqratio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalfreegasliqratio.Size = New System.Drawing.Size(81, 23)
        Me.matbalfreegasliqratio.TabIndex = 33
        '
        'matbalporecompressibility
        '
        Me.matbalporecompressibility.AcceptsReturn = True
        Me.matbalporecompressibility.Location = New System.Drawing.Point(272, 329)
        Me.matbalporecompressibility.MaxLength = 0
        Me.matbalporecompressibility.Name = "matbalporecompressibility"
        Me.matbalporecompressibility.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalporecompressibility.Size = New System.Drawing.Size(81, 23)
        Me.matbalporecompressibility.TabIndex = 29
        '
        'matbaloilcompressibility
        '
        Me.matbaloilcompressibility.AcceptsReturn = True
        Me.matbaloilcompressibility.Location = New System.Drawing.Point(272, 303)
        Me.matbaloilcompressibility.MaxLength = 0
        Me.matbaloilcompressibility.Name = "matbaloilcompressibility"
        Me.matbaloilcompressibility.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbaloilcompressibility.Size = New System.Drawing.Size(81, 23)
        Me.matbaloilcompressibility.TabIndex = 26
        '
        'matbalbubble
        '
        Me.matbalbubble.AcceptsReturn = True
        Me.matbalbubble.Location = New System.Drawing.Point(272, 277)
        Me.matbalbubble.MaxLength = 0
        Me.matbalbubble.Name = "matbalbubble"
        Me.matbalbubble.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalbubble.Size = New System.Drawing.Size(81, 23)
        Me.matbalbubble.TabIndex = 23
        '
        'matbalgor
        '
        Me.matbalgor.AcceptsReturn = True
        Me.matbalgor.Location = New System.Drawing.Point(272, 225)
        Me.matbalgor.MaxLength = 0
        Me.matbalgor.Name = "matbalgor"
        Me.matbalgor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalgor.Size = New System.Drawing.Size(81, 23)
        Me.matbalgor.TabIndex = 20
        '
        'matbaloilfvf
        '
        Me.matbaloilfvf.AcceptsReturn = True
        Me.matbaloilfvf.Location = New System.Drawing.Point(271, 199)
        Me.matbaloilfvf.MaxLength = 0
        Me.matbaloilfvf.Name = "matbaloilfvf"
        Me.matbaloilfvf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbaloilfvf.Size = New System.Drawing.Size(81, 23)
        Me.matbaloilfvf.TabIndex = 17
        '
        'matbalinitrespress
        '
        Me.matbalinitrespress.AcceptsReturn = True
        Me.matbalinitrespress.Location = New System.Drawing.Point(272, 174)
        Me.matbalinitrespress.MaxLength = 0
        Me.matbalinitrespress.Name = "matbalinitrespress"
        Me.matbalinitrespress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalinitrespress.Size = New System.Drawing.Size(81, 23)
        Me.matbalinitrespress.TabIndex = 14
        '
        'matbalrestemp
        '
        Me.matbalrestemp.AcceptsReturn = True
        Me.matbalrestemp.Location = New System.Drawing.Point(272, 149)
        Me.matbalrestemp.MaxLength = 0
        Me.matbalrestemp.Name = "matbalrestemp"
        Me.matbalrestemp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalrestemp.Size = New System.Drawing.Size(81, 23)
        Me.matbalrestemp.TabIndex = 11
        '
        'matbalwater
        '
        Me.matbalwater.AcceptsReturn = True
        Me.matbalwater.Location = New System.Drawing.Point(272, 123)
        Me.matbalwater.MaxLength = 0
        Me.matbalwater.Name = "matbalwater"
        Me.matbalwater.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbalwater.Size = New System.Drawing.Size(81, 23)
        Me.matbalwater.TabIndex = 8
        '
        'matbaloil
        '
        Me.matbaloil.AcceptsReturn = True
        Me.matbaloil.Location = New System.Drawing.Point(272, 21)
        Me.matbaloil.MaxLength = 0
        Me.matbaloil.Name = "matbaloil"
        Me.matbaloil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matbaloil.Size = New System.Drawing.Size(81, 23)
        Me.matbaloil.TabIndex = 2
        '
        'ObjectiveTab
        '
        Me.ObjectiveTab.AutoScroll = True
        Me.ObjectiveTab.BackColor = System.Drawing.SystemColors.Control
        Me.ObjectiveTab.Controls.Add(Me.Label34)
        Me.ObjectiveTab.Controls.Add(Me.GasInjectionValueBox)
        Me.ObjectiveTab.Controls.Add(Me.WaterInjectionValueBox)
        Me.ObjectiveTab.Controls.Add(Me.resoilvalue)
        Me.ObjectiveTab.Controls.Add(Me.reswatervalue)
        Me.ObjectiveTab.Controls.Add(Me.resgasvalue)
        Me.ObjectiveTab.Controls.Add(Me.resliftgascost)
        Me.ObjectiveTab.Controls.Add(Me.Label50)
        Me.ObjectiveTab.Controls.Add(Me.Label49)
        Me.ObjectiveTab.Controls.Add(Me.Label48)
        Me.ObjectiveTab.Controls.Add(Me.Label47)
        Me.ObjectiveTab.Controls.Add(Me.Label46)
        Me.ObjectiveTab.Controls.Add(Me._Label45_0)
        Me.ObjectiveTab.Controls.Add(Me.Labl4)
        Me.ObjectiveTab.Location = New System.Drawing.Point(4, 24)
        Me.ObjectiveTab.Name = "ObjectiveTab"
        Me.ObjectiveTab.Size = New System.Drawing.Size(192, 72)
        Me.ObjectiveTab.TabIndex = 2
        Me.ObjectiveTab.Text = "Objective function"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(308, 194)
        Me.Label34.MaximumSize = New System.Drawing.Size(154, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(152, 60)
        Me.Label34.TabIndex = 13
        Me.Label34.Text = "This should be the net cost of providing the lift gas i.e. do not include the valu" & _
            "e of gas if it is recovered later."
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GasInjectionValueBox
        '
        Me.GasInjectionValueBox.AcceptsReturn = True
        Me.GasInjectionValueBox.Location = New System.Drawing.Point(224, 151)
        Me.GasInjectionValueBox.MaxLength = 0
        Me.GasInjectionValueBox.Name = "GasInjectionValueBox"
        Me.GasInjectionValueBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GasInjectionValueBox.Size = New System.Drawing.Size(65, 23)
        Me.GasInjectionValueBox.TabIndex = 9
        '
        'WaterInjectionValueBox
        '
        Me.WaterInjectionValueBox.AcceptsReturn = True
        Me.WaterInjectionValueBox.Location = New System.Drawing.Point(224, 127)
        Me.WaterInjectionValueBox.MaxLength = 0
        Me.WaterInjectionValueBox.Name = "WaterInjectionValueBox"
        Me.WaterInjectionValueBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WaterInjectionValueBox.Size = New System.Drawing.Size(65, 23)
        Me.WaterInjectionValueBox.TabIndex = 7
        '
        'resoilvalue
        '
        Me.resoilvalue.AcceptsReturn = True
        Me.resoilvalue.Location = New System.Drawing.Point(224, 52)
        Me.resoilvalue.MaxLength = 0
        Me.resoilvalue.Name = "resoilvalue"
        Me.resoilvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.resoilvalue.Size = New System.Drawing.Size(65, 23)
        Me.resoilvalue.TabIndex = 1
        '
        'reswatervalue
        '
        Me.reswatervalue.AcceptsReturn = True
        Me.reswatervalue.Location = New System.Drawing.Point(224, 76)
        Me.reswatervalue.MaxLength = 0
        Me.reswatervalue.Name = "reswatervalue"
        Me.reswatervalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.reswatervalue.Size = New System.Drawing.Size(65, 23)
        Me.reswatervalue.TabIndex = 3
        '
        'resgasvalue
        '
        Me.resgasvalue.AcceptsReturn = True
        Me.resgasvalue.Location = New System.Drawing.Point(224, 100)
        Me.resgasvalue.MaxLength = 0
        Me.resgasvalue.Name = "resgasvalue"
        Me.resgasvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.resgasvalue.Size = New System.Drawing.Size(65, 23)
        Me.resgasvalue.TabIndex = 5
        '
        'resliftgascost
        '
        Me.resliftgascost.AcceptsReturn = True
        Me.resliftgascost.Location = New System.Drawing.Point(224, 212)
        Me.resliftgascost.MaxLength = 0
        Me.resliftgascost.Name = "resliftgascost"
        Me.resliftgascost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.resliftgascost.Size = New System.Drawing.Size(65, 23)
        Me.resliftgascost.TabIndex = 11
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(33, 325)
        Me.Label50.MaximumSize = New System.Drawing.Size(416, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(0, 15)
        Me.Label50.TabIndex = 12
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(36, 151)
        Me.Label49.Name = "Label49"
        Me.Label49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label49.Size = New System.Drawing.Size(163, 15)
        Me.Label49.TabIndex = 8
        Me.Label49.Text = "Gas injection value (per Mscf)"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(36, 127)
        Me.Label48.Name = "Label48"
        Me.Label48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label48.Size = New System.Drawing.Size(165, 15)
        Me.Label48.TabIndex = 6
        Me.Label48.Text = "Water injection value (per stb)"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(36, 52)
        Me.Label47.Name = "Label47"
        Me.Label47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label47.Size = New System.Drawing.Size(100, 15)
        Me.Label47.TabIndex = 0
        Me.Label47.Text = "Oil value (per stb)"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(36, 76)
        Me.Label46.Name = "Label46"
        Me.Label46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label46.Size = New System.Drawing.Size(178, 15)
        Me.Label46.TabIndex = 2
        Me.Label46.Text = "Water production value (per stb)"
        '
        '_Label45_0
        '
        Me._Label45_0.AutoSize = True
        Me._Label45_0.Location = New System.Drawing.Point(36, 100)
        Me._Label45_0.Name = "_Label45_0"
        Me._Label45_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label45_0.Size = New System.Drawing.Size(176, 15)
        Me._Label45_0.TabIndex = 4
        Me._Label45_0.Text = "Gas production value (per Mscf)"
        '
        'Labl4
        '
        Me.Labl4.AutoSize = True
        Me.Labl4.Location = New System.Drawing.Point(36, 212)
        Me.Labl4.Name = "Labl4"
        Me.Labl4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labl4.Size = New System.Drawing.Size(122, 15)
        Me.Labl4.TabIndex = 10
        Me.Labl4.Text = "Lift gas cost (per kscf)"
        '
        'CompositionTab
        '
        Me.CompositionTab.AutoScroll = True
        Me.CompositionTab.Controls.Add(Me.Label4)
        Me.CompositionTab.Controls.Add(Me.LabelOilGravity)
        Me.CompositionTab.Controls.Add(Me.GasCompositionFrame)
        Me.CompositionTab.Controls.Add(Me.OilGravityText)
        Me.CompositionTab.Location = New System.Drawing.Point(4, 24)
        Me.CompositionTab.Name = "CompositionTab"
        Me.CompositionTab.Size = New System.Drawing.Size(192, 72)
        Me.CompositionTab.TabIndex = 3
        Me.CompositionTab.Text = "Composition"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 13)
        Me.Label4.MaximumSize = New System.Drawing.Size(454, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(451, 30)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Note - From the main menu, choose ""View / Settings for current model"" and ensure t" & _
            "hat the ""Track composition"" option is selected."
        '
        'LabelOilGravity
        '
        Me.LabelOilGravity.Location = New System.Drawing.Point(41, 519)
        Me.LabelOilGravity.Name = "LabelOilGravity"
        Me.LabelOilGravity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOilGravity.Size = New System.Drawing.Size(197, 30)
        Me.LabelOilGravity.TabIndex = 3
        Me.LabelOilGravity.Text = "Oil gravity at surface conditions" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(degrees API)"
        Me.LabelOilGravity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GasCompositionFrame
        '
        Me.GasCompositionFrame.AutoSize = True
        Me.GasCompositionFrame.Controls.Add(Me.CalculateSGButton)
        Me.GasCompositionFrame.Controls.Add(Me.EstimatedGasCompCheck)
        Me.GasCompositionFrame.Controls.Add(Me.CorrelationButton)
        Me.GasCompositionFrame.Controls.Add(Me.SpecGrav_Text)
        Me.GasCompositionFrame.Controls.Add(Me.H2S_Text)
        Me.GasCompositionFrame.Controls.Add(Me.N2_Text)
        Me.GasCompositionFrame.Controls.Add(Me.CO2_Text)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_6)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_5)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_4)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_3)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_2)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_1)
        Me.GasCompositionFrame.Controls.Add(Me._GasC_Text_0)
        Me.GasCompositionFrame.Controls.Add(Me.OtherGasLabel)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_11)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_10)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_9)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_8)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_7)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_6)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_5)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_4)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_3)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_2)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_1)
        Me.GasCompositionFrame.Controls.Add(Me._Gas_C_Label_0)
        Me.GasCompositionFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GasCompositionFrame.Location = New System.Drawing.Point(8, 50)
        Me.GasCompositionFrame.Name = "GasCompositionFrame"
        Me.GasCompositionFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GasCompositionFrame.Size = New System.Drawing.Size(484, 462)
        Me.GasCompositionFrame.TabIndex = 2
        Me.GasCompositionFrame.TabStop = False
        Me.GasCompositionFrame.Text = "Gas composition"
        '
        'CalculateSGButton
        '
        Me.CalculateSGButton.AutoSize = True
        Me.CalculateSGButton.Location = New System.Drawing.Point(48, 394)
        Me.CalculateSGButton.Name = "CalculateSGButton"
        Me.CalculateSGButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CalculateSGButton.Size = New System.Drawing.Size(182, 46)
        Me.CalculateSGButton.TabIndex = 24
        Me.CalculateSGButton.Text = "Calculate SG from composition"
        Me.CalculateSGButton.UseVisualStyleBackColor = True
        '
        'EstimatedGasCompCheck
        '
        Me.EstimatedGasCompCheck.BackColor = System.Drawing.SystemColors.Control
        Me.EstimatedGasCompCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EstimatedGasCompCheck.Location = New System.Drawing.Point(244, 192)
        Me.EstimatedGasCompCheck.Name = "EstimatedGasCompCheck"
        Me.EstimatedGasCompCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EstimatedGasCompCheck.Size = New System.Drawing.Size(224, 42)
        Me.EstimatedGasCompCheck.TabIndex = 15
        Me.EstimatedGasCompCheck.Text = "C1, ... C7+ from estimations, not measured data"
        Me.EstimatedGasCompCheck.UseVisualStyleBackColor = False
        '
        'CorrelationButton
        '
        Me.CorrelationButton.Location = New System.Drawing.Point(33, 191)
        Me.CorrelationButton.Name = "CorrelationButton"
        Me.CorrelationButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CorrelationButton.Size = New System.Drawing.Size(192, 42)
        Me.CorrelationButton.TabIndex = 14
        Me.CorrelationButton.Text = "Estimate approximate C1, ... C7+ from specific gravity"
        Me.CorrelationButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CorrelationButton.UseVisualStyleBackColor = True
        '
        'SpecGrav_Text
        '
        Me.SpecGrav_Text.AcceptsReturn = True
        Me.SpecGrav_Text.BackColor = System.Drawing.SystemColors.Window
        Me.SpecGrav_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SpecGrav_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SpecGrav_Text.Location = New System.Drawing.Point(244, 363)
        Me.SpecGrav_Text.MaxLength = 0
        Me.SpecGrav_Text.Name = "SpecGrav_Text"
        Me.SpecGrav_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpecGrav_Text.Size = New System.Drawing.Size(224, 23)
        Me.SpecGrav_Text.TabIndex = 26
        '
        'H2S_Text
        '
        Me.H2S_Text.AcceptsReturn = True
        Me.H2S_Text.BackColor = System.Drawing.SystemColors.Window
        Me.H2S_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.H2S_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.H2S_Text.Location = New System.Drawing.Point(244, 288)
        Me.H2S_Text.MaxLength = 0
        Me.H2S_Text.Name = "H2S_Text"
        Me.H2S_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.H2S_Text.Size = New System.Drawing.Size(224, 23)
        Me.H2S_Text.TabIndex = 21
        '
        'N2_Text
        '
        Me.N2_Text.AcceptsReturn = True
        Me.N2_Text.BackColor = System.Drawing.SystemColors.Window
        Me.N2_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N2_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N2_Text.Location = New System.Drawing.Point(244, 264)
        Me.N2_Text.MaxLength = 0
        Me.N2_Text.Name = "N2_Text"
        Me.N2_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N2_Text.Size = New System.Drawing.Size(224, 23)
        Me.N2_Text.TabIndex = 19
        '
        'CO2_Text
        '
        Me.CO2_Text.AcceptsReturn = True
        Me.CO2_Text.BackColor = System.Drawing.SystemColors.Window
        Me.CO2_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CO2_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CO2_Text.Location = New System.Drawing.Point(244, 240)
        Me.CO2_Text.MaxLength = 0
        Me.CO2_Text.Name = "CO2_Text"
        Me.CO2_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CO2_Text.Size = New System.Drawing.Size(224, 23)
        Me.CO2_Text.TabIndex = 17
        '
        '_GasC_Text_6
        '
        Me._GasC_Text_6.AcceptsReturn = True
        Me._GasC_Text_6.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_6.Location = New System.Drawing.Point(244, 168)
        Me._GasC_Text_6.MaxLength = 0
        Me._GasC_Text_6.Name = "_GasC_Text_6"
        Me._GasC_Text_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_6.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_6.TabIndex = 13
        '
        '_GasC_Text_5
        '
        Me._GasC_Text_5.AcceptsReturn = True
        Me._GasC_Text_5.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_5.Location = New System.Drawing.Point(244, 144)
        Me._GasC_Text_5.MaxLength = 0
        Me._GasC_Text_5.Name = "_GasC_Text_5"
        Me._GasC_Text_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_5.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_5.TabIndex = 11
        '
        '_GasC_Text_4
        '
        Me._GasC_Text_4.AcceptsReturn = True
        Me._GasC_Text_4.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_4.Location = New System.Drawing.Point(244, 120)
        Me._GasC_Text_4.MaxLength = 0
        Me._GasC_Text_4.Name = "_GasC_Text_4"
        Me._GasC_Text_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_4.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_4.TabIndex = 9
        '
        '_GasC_Text_3
        '
        Me._GasC_Text_3.AcceptsReturn = True
        Me._GasC_Text_3.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_3.Location = New System.Drawing.Point(244, 96)
        Me._GasC_Text_3.MaxLength = 0
        Me._GasC_Text_3.Name = "_GasC_Text_3"
        Me._GasC_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_3.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_3.TabIndex = 7
        '
        '_GasC_Text_2
        '
        Me._GasC_Text_2.AcceptsReturn = True
        Me._GasC_Text_2.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_2.Location = New System.Drawing.Point(244, 72)
        Me._GasC_Text_2.MaxLength = 0
        Me._GasC_Text_2.Name = "_GasC_Text_2"
        Me._GasC_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_2.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_2.TabIndex = 5
        '
        '_GasC_Text_1
        '
        Me._GasC_Text_1.AcceptsReturn = True
        Me._GasC_Text_1.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_1.Location = New System.Drawing.Point(244, 48)
        Me._GasC_Text_1.MaxLength = 0
        Me._GasC_Text_1.Name = "_GasC_Text_1"
        Me._GasC_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_1.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_1.TabIndex = 3
        '
        '_GasC_Text_0
        '
        Me._GasC_Text_0.AcceptsReturn = True
        Me._GasC_Text_0.BackColor = System.Drawing.SystemColors.Window
        Me._GasC_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._GasC_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._GasC_Text_0.Location = New System.Drawing.Point(244, 24)
        Me._GasC_Text_0.MaxLength = 0
        Me._GasC_Text_0.Name = "_GasC_Text_0"
        Me._GasC_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._GasC_Text_0.Size = New System.Drawing.Size(224, 23)
        Me._GasC_Text_0.TabIndex = 1
        '
        'OtherGasLabel
        '
        Me.OtherGasLabel.AutoSize = True
        Me.OtherGasLabel.BackColor = System.Drawing.SystemColors.Control
        Me.OtherGasLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OtherGasLabel.Location = New System.Drawing.Point(244, 327)
        Me.OtherGasLabel.Name = "OtherGasLabel"
        Me.OtherGasLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OtherGasLabel.Size = New System.Drawing.Size(28, 15)
        Me.OtherGasLabel.TabIndex = 23
        Me.OtherGasLabel.Text = "1.00"
        '
        '_Gas_C_Label_11
        '
        Me._Gas_C_Label_11.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_11.Location = New System.Drawing.Point(24, 319)
        Me._Gas_C_Label_11.Name = "_Gas_C_Label_11"
        Me._Gas_C_Label_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_11.Size = New System.Drawing.Size(206, 30)
        Me._Gas_C_Label_11.TabIndex = 22
        Me._Gas_C_Label_11.Text = "Other non-hydrocarbon components" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(mole frac" & _
            "tion, calculated)"
        Me._Gas_C_Label_11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_Gas_C_Label_10
        '
        Me._Gas_C_Label_10.AutoSize = True
        Me._Gas_C_Label_10.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_10.Location = New System.Drawing.Point(64, 366)
        Me._Gas_C_Label_10.Name = "_Gas_C_Label_10"
        Me._Gas_C_Label_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_10.Size = New System.Drawing.Size(166, 15)
        Me._Gas_C_Label_10.TabIndex = 25
        Me._Gas_C_Label_10.Text = "Specific gravity (relative to air)"
        '
        '_Gas_C_Label_9
        '
        Me._Gas_C_Label_9.AutoSize = True
        Me._Gas_C_Label_9.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_9.Location = New System.Drawing.Point(166, 291)
        Me._Gas_C_Label_9.Name = "_Gas_C_Label_9"
        Me._Gas_C_Label_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_9.Size = New System.Drawing.Size(64, 15)
        Me._Gas_C_Label_9.TabIndex = 20
        Me._Gas_C_Label_9.Text = "H2S (ppm)"
        '
        '_Gas_C_Label_8
        '
        Me._Gas_C_Label_8.AutoSize = True
        Me._Gas_C_Label_8.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_8.Location = New System.Drawing.Point(126, 267)
        Me._Gas_C_Label_8.Name = "_Gas_C_Label_8"
        Me._Gas_C_Label_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_8.Size = New System.Drawing.Size(104, 15)
        Me._Gas_C_Label_8.TabIndex = 18
        Me._Gas_C_Label_8.Text = "N2 (mole fraction)"
        '
        '_Gas_C_Label_7
        '
        Me._Gas_C_Label_7.AutoSize = True
        Me._Gas_C_Label_7.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_7.Location = New System.Drawing.Point(118, 243)
        Me._Gas_C_Label_7.Name = "_Gas_C_Label_7"
        Me._Gas_C_Label_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_7.Size = New System.Drawing.Size(112, 15)
        Me._Gas_C_Label_7.TabIndex = 16
        Me._Gas_C_Label_7.Text = "CO2 (mole fraction)"
        '
        '_Gas_C_Label_6
        '
        Me._Gas_C_Label_6.AutoSize = True
        Me._Gas_C_Label_6.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_6.Location = New System.Drawing.Point(119, 168)
        Me._Gas_C_Label_6.Name = "_Gas_C_Label_6"
        Me._Gas_C_Label_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_6.Size = New System.Drawing.Size(111, 15)
        Me._Gas_C_Label_6.TabIndex = 12
        Me._Gas_C_Label_6.Text = "C7+ (mole fraction)"
        '
        '_Gas_C_Label_5
        '
        Me._Gas_C_Label_5.AutoSize = True
        Me._Gas_C_Label_5.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_5.Location = New System.Drawing.Point(127, 144)
        Me._Gas_C_Label_5.Name = "_Gas_C_Label_5"
        Me._Gas_C_Label_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_5.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_5.TabIndex = 10
        Me._Gas_C_Label_5.Text = "C6 (mole fraction)"
        '
        '_Gas_C_Label_4
        '
        Me._Gas_C_Label_4.AutoSize = True
        Me._Gas_C_Label_4.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_4.Location = New System.Drawing.Point(127, 120)
        Me._Gas_C_Label_4.Name = "_Gas_C_Label_4"
        Me._Gas_C_Label_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_4.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_4.TabIndex = 8
        Me._Gas_C_Label_4.Text = "C5 (mole fraction)"
        '
        '_Gas_C_Label_3
        '
        Me._Gas_C_Label_3.AutoSize = True
        Me._Gas_C_Label_3.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_3.Location = New System.Drawing.Point(127, 96)
        Me._Gas_C_Label_3.Name = "_Gas_C_Label_3"
        Me._Gas_C_Label_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_3.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_3.TabIndex = 6
        Me._Gas_C_Label_3.Text = "C4 (mole fraction)"
        '
        '_Gas_C_Label_2
        '
        Me._Gas_C_Label_2.AutoSize = True
        Me._Gas_C_Label_2.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_2.Location = New System.Drawing.Point(127, 72)
        Me._Gas_C_Label_2.Name = "_Gas_C_Label_2"
        Me._Gas_C_Label_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_2.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_2.TabIndex = 4
        Me._Gas_C_Label_2.Text = "C3 (mole fraction)"
        '
        '_Gas_C_Label_1
        '
        Me._Gas_C_Label_1.AutoSize = True
        Me._Gas_C_Label_1.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_1.Location = New System.Drawing.Point(127, 48)
        Me._Gas_C_Label_1.Name = "_Gas_C_Label_1"
        Me._Gas_C_Label_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_1.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_1.TabIndex = 2
        Me._Gas_C_Label_1.Text = "C2 (mole fraction)"
        '
        '_Gas_C_Label_0
        '
        Me._Gas_C_Label_0.AutoSize = True
        Me._Gas_C_Label_0.BackColor = System.Drawing.SystemColors.Control
        Me._Gas_C_Label_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Gas_C_Label_0.Location = New System.Drawing.Point(127, 24)
        Me._Gas_C_Label_0.Name = "_Gas_C_Label_0"
        Me._Gas_C_Label_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Gas_C_Label_0.Size = New System.Drawing.Size(103, 15)
        Me._Gas_C_Label_0.TabIndex = 0
        Me._Gas_C_Label_0.Text = "C1 (mole fraction)"
        '
        'OilGravityText
        '
        Me.OilGravityText.AcceptsReturn = True
        Me.OilGravityText.BackColor = System.Drawing.SystemColors.Window
        Me.OilGravityText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OilGravityText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OilGravityText.Location = New System.Drawing.Point(255, 524)
        Me.OilGravityText.MaxLength = 0
        Me.OilGravityText.Name = "OilGravityText"
        Me.OilGravityText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OilGravityText.Size = New System.Drawing.Size(221, 23)
        Me.OilGravityText.TabIndex = 0
        '
        'DiagramTab
        '
        Me.DiagramTab.BackColor = System.Drawing.SystemColors.Control
        Me.DiagramTab.Controls.Add(Me.DiagramPropertiesEditor)
        Me.DiagramTab.Location = New System.Drawing.Point(4, 24)
        Me.DiagramTab.Name = "DiagramTab"
        Me.DiagramTab.Size = New System.Drawing.Size(192, 72)
        Me.DiagramTab.TabIndex = 6
        Me.DiagramTab.Text = "Diagram"
        '
        'DiagramPropertiesEditor
        '
        Me.DiagramPropertiesEditor.AutoScroll = True
        Me.DiagramPropertiesEditor.AutoSize = True
        Me.DiagramPropertiesEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagramPropertiesEditor.Location = New System.Drawing.Point(0, 0)
        Me.DiagramPropertiesEditor.Margin = New System.Windows.Forms.Padding(3, 50, 3, 3)
        Me.DiagramPropertiesEditor.MinimumSize = New System.Drawing.Size(350, 125)
        Me.DiagramPropertiesEditor.Name = "DiagramPropertiesEditor"
        Me.DiagramPropertiesEditor.PictogramPropsDisplayed = Nothing
        Me.DiagramPropertiesEditor.Size = New System.Drawing.Size(350, 125)
        Me.DiagramPropertiesEditor.TabIndex = 0
        '
        'RemarksTab
        '
        Me.RemarksTab.BackColor = System.Drawing.SystemColors.Control
        Me.RemarksTab.Controls.Add(Me.RemarksTextBox)
        Me.RemarksTab.Location = New System.Drawing.Point(4, 24)
        Me.RemarksTab.Name = "RemarksTab"
        Me.RemarksTab.Size = New System.Drawing.Size(192, 72)
        Me.RemarksTab.TabIndex = 5
        Me.RemarksTab.Text = "Remarks"
        '
        'RemarksTextBox
        '
        Me.RemarksTextBox.AcceptsReturn = True
        Me.RemarksTextBox.AcceptsTab = True
        Me.RemarksTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RemarksTextBox.Location = New System.Drawing.Point(0, 0)
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(192, 72)
        Me.RemarksTextBox.TabIndex = 0
        '
        'EditReservoirForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(645, 906)
        Me.Controls.Add(Me.SSTab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.Name = "EditReservoirForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Edit Reservoir Properties"
        Me.Controls.SetChildIndex(Me.SSTab1, 0)
        Me.SSTab1.ResumeLayout(False)
        Me.MainDataTab.ResumeLayout(False)
        Me.MainDataTab.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.TableModelGroupBox.ResumeLayout(False)
        Me.TableModelGroupBox.PerformLayout()
        Me.tableLookupFrame.ResumeLayout(False)
        Me.tableLookupFrame.PerformLayout()
        Me.runStartFrame.ResumeLayout(False)
        Me.runStartFrame.PerformLayout()
        Me.DeclineModelGroupBox.ResumeLayout(False)
        Me.DeclineModelGroupBox.PerformLayout()
        Me.ProductionModelGroupBox.ResumeLayout(False)
        Me.ProductionModelGroupBox.PerformLayout()
        Me.PressureCalculationGroupBox.ResumeLayout(False)
        Me.PressureCalculationGroupBox.PerformLayout()
        Me.VolsAndPropsTab.ResumeLayout(False)
        Me.VolsAndPropsTab.PerformLayout()
        Me.SpecifyGIIPGroupBox.ResumeLayout(False)
        Me.SpecifyGIIPGroupBox.PerformLayout()
        Me.ObjectiveTab.ResumeLayout(False)
        Me.ObjectiveTab.PerformLayout()
        Me.CompositionTab.ResumeLayout(False)
        Me.CompositionTab.PerformLayout()
        Me.GasCompositionFrame.ResumeLayout(False)
        Me.GasCompositionFrame.PerformLayout()
        Me.DiagramTab.ResumeLayout(False)
        Me.DiagramTab.PerformLayout()
        Me.RemarksTab.ResumeLayout(False)
        Me.RemarksTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
