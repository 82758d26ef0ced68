<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportToExcel
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportToExcel))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CheckBoxGasComp = New System.Windows.Forms.CheckBox
		Me.OptionProducedGas = New System.Windows.Forms.RadioButton
		Me.OptionTotalGas = New System.Windows.Forms.RadioButton
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.OptionMetricUnit = New System.Windows.Forms.RadioButton
		Me.OptionFieldUnit = New System.Windows.Forms.RadioButton
		Me.ColorConventionFrame = New System.Windows.Forms.GroupBox
		Me.OptionOilGreen = New System.Windows.Forms.RadioButton
		Me.OptionOilRed = New System.Windows.Forms.RadioButton
		Me.CheckBoxPressure = New System.Windows.Forms.CheckBox
		Me.CheckBoxIW = New System.Windows.Forms.CheckBox
		Me.CheckBoxIG = New System.Windows.Forms.CheckBox
		Me.CheckBoxLG = New System.Windows.Forms.CheckBox
		Me.CheckBoxOil = New System.Windows.Forms.CheckBox
		Me.browseDBaseButton2 = New System.Windows.Forms.Button
		Me.DBBox2 = New System.Windows.Forms.TextBox
		Me.browse1 = New System.Windows.Forms.Button
		Me.browseDBaseButton = New System.Windows.Forms.Button
		Me.CancelButton_Renamed = New System.Windows.Forms.Button
		Me.CommandButtonOK = New System.Windows.Forms.Button
		Me.DBBox = New System.Windows.Forms.TextBox
		Me.WorkbookTextBox = New System.Windows.Forms.TextBox
		Me.CheckBoxBSW = New System.Windows.Forms.CheckBox
		Me.CheckBoxGOR = New System.Windows.Forms.CheckBox
		Me.CheckBoxWater = New System.Windows.Forms.CheckBox
		Me.CheckBoxGas = New System.Windows.Forms.CheckBox
		Me.CheckBoxCum = New System.Windows.Forms.CheckBox
		Me.CheckBoxRates = New System.Windows.Forms.CheckBox
		Me.FrameGraphType = New System.Windows.Forms.GroupBox
		Me.OptionButtonDoublePr = New System.Windows.Forms.RadioButton
		Me.OptionButtonSinglePr = New System.Windows.Forms.RadioButton
		Me.OptionButtonStack = New System.Windows.Forms.RadioButton
		Me.DB2Label = New System.Windows.Forms.Label
		Me.LabelSecondWell = New System.Windows.Forms.Label
		Me.LabelSecondRun = New System.Windows.Forms.Label
		Me.LabelFirstWell = New System.Windows.Forms.Label
		Me.LabelFirstRun = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.BrowseRunsButton = New System.Windows.Forms.Button
		Me.RunSelectedTextBox = New System.Windows.Forms.TextBox
		Me.RunSelectedTextBox2 = New System.Windows.Forms.TextBox
		Me.BrowseRunsButton2 = New System.Windows.Forms.Button
		Me.UseHistoricalsCheckBox = New System.Windows.Forms.CheckBox
		Me.EvvezoListTable1 = New FUTURE.EvvezoListTable
		Me.EvvezoListTable2 = New FUTURE.EvvezoListTable
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Frame3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.ColorConventionFrame.SuspendLayout()
		Me.FrameGraphType.SuspendLayout()
		CType(Me.EvvezoListTable1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EvvezoListTable2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CheckBoxGasComp
		'
		Me.CheckBoxGasComp.AutoSize = True
		Me.CheckBoxGasComp.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxGasComp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxGasComp.Enabled = False
		Me.CheckBoxGasComp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxGasComp.Location = New System.Drawing.Point(495, 102)
		Me.CheckBoxGasComp.Name = "CheckBoxGasComp"
		Me.CheckBoxGasComp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxGasComp.Size = New System.Drawing.Size(105, 17)
		Me.CheckBoxGasComp.TabIndex = 44
		Me.CheckBoxGasComp.Text = "Gas Composition"
		Me.CheckBoxGasComp.UseVisualStyleBackColor = False
		'
		'OptionProducedGas
		'
		Me.OptionProducedGas.AutoSize = True
		Me.OptionProducedGas.BackColor = System.Drawing.SystemColors.Control
		Me.OptionProducedGas.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionProducedGas.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionProducedGas.Location = New System.Drawing.Point(70, 24)
		Me.OptionProducedGas.Name = "OptionProducedGas"
		Me.OptionProducedGas.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionProducedGas.Size = New System.Drawing.Size(71, 17)
		Me.OptionProducedGas.TabIndex = 43
		Me.OptionProducedGas.TabStop = True
		Me.OptionProducedGas.Text = "Produced"
		Me.OptionProducedGas.UseVisualStyleBackColor = False
		'
		'OptionTotalGas
		'
		Me.OptionTotalGas.AutoSize = True
		Me.OptionTotalGas.BackColor = System.Drawing.SystemColors.Control
		Me.OptionTotalGas.Checked = True
		Me.OptionTotalGas.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionTotalGas.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionTotalGas.Location = New System.Drawing.Point(6, 24)
		Me.OptionTotalGas.Name = "OptionTotalGas"
		Me.OptionTotalGas.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionTotalGas.Size = New System.Drawing.Size(49, 17)
		Me.OptionTotalGas.TabIndex = 42
		Me.OptionTotalGas.TabStop = True
		Me.OptionTotalGas.Text = "Total"
		Me.OptionTotalGas.UseVisualStyleBackColor = False
		'
		'Frame3
		'
		Me.Frame3.AutoSize = True
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.OptionTotalGas)
		Me.Frame3.Controls.Add(Me.OptionProducedGas)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(463, 152)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(164, 65)
		Me.Frame3.TabIndex = 41
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Gas"
		'
		'Frame2
		'
		Me.Frame2.AutoSize = True
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.OptionMetricUnit)
		Me.Frame2.Controls.Add(Me.OptionFieldUnit)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 152)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(159, 65)
		Me.Frame2.TabIndex = 36
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Units for the plot"
		'
		'OptionMetricUnit
		'
		Me.OptionMetricUnit.AutoSize = True
		Me.OptionMetricUnit.BackColor = System.Drawing.SystemColors.Control
		Me.OptionMetricUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionMetricUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionMetricUnit.Location = New System.Drawing.Point(72, 24)
		Me.OptionMetricUnit.Name = "OptionMetricUnit"
		Me.OptionMetricUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionMetricUnit.Size = New System.Drawing.Size(54, 17)
		Me.OptionMetricUnit.TabIndex = 40
		Me.OptionMetricUnit.TabStop = True
		Me.OptionMetricUnit.Text = "Metric"
		Me.OptionMetricUnit.UseVisualStyleBackColor = False
		'
		'OptionFieldUnit
		'
		Me.OptionFieldUnit.AutoSize = True
		Me.OptionFieldUnit.BackColor = System.Drawing.SystemColors.Control
		Me.OptionFieldUnit.Checked = True
		Me.OptionFieldUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionFieldUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionFieldUnit.Location = New System.Drawing.Point(8, 24)
		Me.OptionFieldUnit.Name = "OptionFieldUnit"
		Me.OptionFieldUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionFieldUnit.Size = New System.Drawing.Size(47, 17)
		Me.OptionFieldUnit.TabIndex = 39
		Me.OptionFieldUnit.TabStop = True
		Me.OptionFieldUnit.Text = "Field"
		Me.OptionFieldUnit.UseVisualStyleBackColor = False
		'
		'ColorConventionFrame
		'
		Me.ColorConventionFrame.AutoSize = True
		Me.ColorConventionFrame.BackColor = System.Drawing.SystemColors.Control
		Me.ColorConventionFrame.Controls.Add(Me.OptionOilGreen)
		Me.ColorConventionFrame.Controls.Add(Me.OptionOilRed)
		Me.ColorConventionFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorConventionFrame.Location = New System.Drawing.Point(196, 152)
		Me.ColorConventionFrame.Name = "ColorConventionFrame"
		Me.ColorConventionFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorConventionFrame.Size = New System.Drawing.Size(238, 73)
		Me.ColorConventionFrame.TabIndex = 35
		Me.ColorConventionFrame.TabStop = False
		Me.ColorConventionFrame.Text = "Color convention"
		'
		'OptionOilGreen
		'
		Me.OptionOilGreen.BackColor = System.Drawing.SystemColors.Control
		Me.OptionOilGreen.Checked = True
		Me.OptionOilGreen.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionOilGreen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionOilGreen.Location = New System.Drawing.Point(117, 19)
		Me.OptionOilGreen.Name = "OptionOilGreen"
		Me.OptionOilGreen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionOilGreen.Size = New System.Drawing.Size(113, 35)
		Me.OptionOilGreen.TabIndex = 38
		Me.OptionOilGreen.TabStop = True
		Me.OptionOilGreen.Text = "Oil-Green  Gas-Red"
		Me.OptionOilGreen.UseVisualStyleBackColor = False
		'
		'OptionOilRed
		'
		Me.OptionOilRed.BackColor = System.Drawing.SystemColors.Control
		Me.OptionOilRed.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionOilRed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionOilRed.Location = New System.Drawing.Point(6, 19)
		Me.OptionOilRed.Name = "OptionOilRed"
		Me.OptionOilRed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionOilRed.Size = New System.Drawing.Size(113, 35)
		Me.OptionOilRed.TabIndex = 37
		Me.OptionOilRed.TabStop = True
		Me.OptionOilRed.Text = "Oil-Red   Gas-Green"
		Me.OptionOilRed.UseVisualStyleBackColor = False
		'
		'CheckBoxPressure
		'
		Me.CheckBoxPressure.AutoSize = True
		Me.CheckBoxPressure.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxPressure.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxPressure.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxPressure.Location = New System.Drawing.Point(256, 102)
		Me.CheckBoxPressure.Name = "CheckBoxPressure"
		Me.CheckBoxPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxPressure.Size = New System.Drawing.Size(72, 17)
		Me.CheckBoxPressure.TabIndex = 33
		Me.CheckBoxPressure.Text = "Pressures"
		Me.CheckBoxPressure.UseVisualStyleBackColor = False
		'
		'CheckBoxIW
		'
		Me.CheckBoxIW.AutoSize = True
		Me.CheckBoxIW.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxIW.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxIW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxIW.Location = New System.Drawing.Point(496, 64)
		Me.CheckBoxIW.Name = "CheckBoxIW"
		Me.CheckBoxIW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxIW.Size = New System.Drawing.Size(98, 17)
		Me.CheckBoxIW.TabIndex = 32
		Me.CheckBoxIW.Text = "Injection Water"
		Me.CheckBoxIW.UseVisualStyleBackColor = False
		'
		'CheckBoxIG
		'
		Me.CheckBoxIG.AutoSize = True
		Me.CheckBoxIG.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxIG.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxIG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxIG.Location = New System.Drawing.Point(496, 40)
		Me.CheckBoxIG.Name = "CheckBoxIG"
		Me.CheckBoxIG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxIG.Size = New System.Drawing.Size(88, 17)
		Me.CheckBoxIG.TabIndex = 31
		Me.CheckBoxIG.Text = "Injection Gas"
		Me.CheckBoxIG.UseVisualStyleBackColor = False
		'
		'CheckBoxLG
		'
		Me.CheckBoxLG.AutoSize = True
		Me.CheckBoxLG.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxLG.Checked = True
		Me.CheckBoxLG.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxLG.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxLG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxLG.Location = New System.Drawing.Point(496, 16)
		Me.CheckBoxLG.Name = "CheckBoxLG"
		Me.CheckBoxLG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxLG.Size = New System.Drawing.Size(62, 17)
		Me.CheckBoxLG.TabIndex = 30
		Me.CheckBoxLG.Text = "Lift Gas"
		Me.CheckBoxLG.UseVisualStyleBackColor = False
		'
		'CheckBoxOil
		'
		Me.CheckBoxOil.AutoSize = True
		Me.CheckBoxOil.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxOil.Checked = True
		Me.CheckBoxOil.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxOil.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxOil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxOil.Location = New System.Drawing.Point(384, 16)
		Me.CheckBoxOil.Name = "CheckBoxOil"
		Me.CheckBoxOil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxOil.Size = New System.Drawing.Size(38, 17)
		Me.CheckBoxOil.TabIndex = 29
		Me.CheckBoxOil.Text = "Oil"
		Me.CheckBoxOil.UseVisualStyleBackColor = False
		'
		'browseDBaseButton2
		'
		Me.browseDBaseButton2.BackColor = System.Drawing.SystemColors.Control
		Me.browseDBaseButton2.Cursor = System.Windows.Forms.Cursors.Default
		Me.browseDBaseButton2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.browseDBaseButton2.Location = New System.Drawing.Point(568, 464)
		Me.browseDBaseButton2.Name = "browseDBaseButton2"
		Me.browseDBaseButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.browseDBaseButton2.Size = New System.Drawing.Size(70, 25)
		Me.browseDBaseButton2.TabIndex = 27
		Me.browseDBaseButton2.Text = "Browse..."
		Me.browseDBaseButton2.UseVisualStyleBackColor = False
		'
		'DBBox2
		'
		Me.DBBox2.AcceptsReturn = True
		Me.DBBox2.BackColor = System.Drawing.SystemColors.Window
		Me.DBBox2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DBBox2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DBBox2.Location = New System.Drawing.Point(135, 467)
		Me.DBBox2.MaxLength = 0
		Me.DBBox2.Name = "DBBox2"
		Me.DBBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DBBox2.Size = New System.Drawing.Size(422, 20)
		Me.DBBox2.TabIndex = 26
		'
		'browse1
		'
		Me.browse1.BackColor = System.Drawing.SystemColors.Control
		Me.browse1.Cursor = System.Windows.Forms.Cursors.Default
		Me.browse1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.browse1.Location = New System.Drawing.Point(568, 230)
		Me.browse1.Name = "browse1"
		Me.browse1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.browse1.Size = New System.Drawing.Size(70, 25)
		Me.browse1.TabIndex = 23
		Me.browse1.Text = "Browse..."
		Me.browse1.UseVisualStyleBackColor = False
		'
		'browseDBaseButton
		'
		Me.browseDBaseButton.BackColor = System.Drawing.SystemColors.Control
		Me.browseDBaseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.browseDBaseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.browseDBaseButton.Location = New System.Drawing.Point(568, 277)
		Me.browseDBaseButton.Name = "browseDBaseButton"
		Me.browseDBaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.browseDBaseButton.Size = New System.Drawing.Size(70, 25)
		Me.browseDBaseButton.TabIndex = 22
		Me.browseDBaseButton.Text = "Browse..."
		Me.browseDBaseButton.UseVisualStyleBackColor = False
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.AutoSize = True
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelButton_Renamed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(319, 658)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
		Me.CancelButton_Renamed.TabIndex = 15
		Me.CancelButton_Renamed.Text = "Cancel"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'CommandButtonOK
		'
		Me.CommandButtonOK.AutoSize = True
		Me.CommandButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.CommandButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.CommandButtonOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CommandButtonOK.Location = New System.Drawing.Point(216, 658)
		Me.CommandButtonOK.Name = "CommandButtonOK"
		Me.CommandButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CommandButtonOK.Size = New System.Drawing.Size(81, 25)
		Me.CommandButtonOK.TabIndex = 14
		Me.CommandButtonOK.Text = "OK"
		Me.CommandButtonOK.UseVisualStyleBackColor = False
		'
		'DBBox
		'
		Me.DBBox.AcceptsReturn = True
		Me.DBBox.BackColor = System.Drawing.SystemColors.Window
		Me.DBBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DBBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DBBox.Location = New System.Drawing.Point(135, 279)
		Me.DBBox.MaxLength = 0
		Me.DBBox.Name = "DBBox"
		Me.DBBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DBBox.Size = New System.Drawing.Size(422, 20)
		Me.DBBox.TabIndex = 11
		'
		'WorkbookTextBox
		'
		Me.WorkbookTextBox.AcceptsReturn = True
		Me.WorkbookTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.WorkbookTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.WorkbookTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.WorkbookTextBox.Location = New System.Drawing.Point(135, 232)
		Me.WorkbookTextBox.MaxLength = 0
		Me.WorkbookTextBox.Name = "WorkbookTextBox"
		Me.WorkbookTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.WorkbookTextBox.Size = New System.Drawing.Size(422, 20)
		Me.WorkbookTextBox.TabIndex = 10
		'
		'CheckBoxBSW
		'
		Me.CheckBoxBSW.AutoSize = True
		Me.CheckBoxBSW.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxBSW.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxBSW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxBSW.Location = New System.Drawing.Point(422, 102)
		Me.CheckBoxBSW.Name = "CheckBoxBSW"
		Me.CheckBoxBSW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxBSW.Size = New System.Drawing.Size(51, 17)
		Me.CheckBoxBSW.TabIndex = 9
		Me.CheckBoxBSW.Text = "BSW"
		Me.CheckBoxBSW.UseVisualStyleBackColor = False
		'
		'CheckBoxGOR
		'
		Me.CheckBoxGOR.AutoSize = True
		Me.CheckBoxGOR.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxGOR.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxGOR.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxGOR.Location = New System.Drawing.Point(350, 102)
		Me.CheckBoxGOR.Name = "CheckBoxGOR"
		Me.CheckBoxGOR.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxGOR.Size = New System.Drawing.Size(50, 17)
		Me.CheckBoxGOR.TabIndex = 8
		Me.CheckBoxGOR.Text = "GOR"
		Me.CheckBoxGOR.UseVisualStyleBackColor = False
		'
		'CheckBoxWater
		'
		Me.CheckBoxWater.AutoSize = True
		Me.CheckBoxWater.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxWater.Checked = True
		Me.CheckBoxWater.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxWater.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxWater.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxWater.Location = New System.Drawing.Point(384, 64)
		Me.CheckBoxWater.Name = "CheckBoxWater"
		Me.CheckBoxWater.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxWater.Size = New System.Drawing.Size(55, 17)
		Me.CheckBoxWater.TabIndex = 7
		Me.CheckBoxWater.Text = "Water"
		Me.CheckBoxWater.UseVisualStyleBackColor = False
		'
		'CheckBoxGas
		'
		Me.CheckBoxGas.AutoSize = True
		Me.CheckBoxGas.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxGas.Checked = True
		Me.CheckBoxGas.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxGas.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxGas.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxGas.Location = New System.Drawing.Point(384, 40)
		Me.CheckBoxGas.Name = "CheckBoxGas"
		Me.CheckBoxGas.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxGas.Size = New System.Drawing.Size(45, 17)
		Me.CheckBoxGas.TabIndex = 6
		Me.CheckBoxGas.Text = "Gas"
		Me.CheckBoxGas.UseVisualStyleBackColor = False
		'
		'CheckBoxCum
		'
		Me.CheckBoxCum.AutoSize = True
		Me.CheckBoxCum.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxCum.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxCum.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxCum.Location = New System.Drawing.Point(256, 40)
		Me.CheckBoxCum.Name = "CheckBoxCum"
		Me.CheckBoxCum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxCum.Size = New System.Drawing.Size(83, 17)
		Me.CheckBoxCum.TabIndex = 5
		Me.CheckBoxCum.Text = "Cumulatives"
		Me.CheckBoxCum.UseVisualStyleBackColor = False
		'
		'CheckBoxRates
		'
		Me.CheckBoxRates.AutoSize = True
		Me.CheckBoxRates.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBoxRates.Checked = True
		Me.CheckBoxRates.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxRates.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBoxRates.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBoxRates.Location = New System.Drawing.Point(256, 16)
		Me.CheckBoxRates.Name = "CheckBoxRates"
		Me.CheckBoxRates.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBoxRates.Size = New System.Drawing.Size(54, 17)
		Me.CheckBoxRates.TabIndex = 4
		Me.CheckBoxRates.Text = "Rates"
		Me.CheckBoxRates.UseVisualStyleBackColor = False
		'
		'FrameGraphType
		'
		Me.FrameGraphType.AutoSize = True
		Me.FrameGraphType.BackColor = System.Drawing.SystemColors.Control
		Me.FrameGraphType.Controls.Add(Me.Label2)
		Me.FrameGraphType.Controls.Add(Me.Label1)
		Me.FrameGraphType.Controls.Add(Me.OptionButtonDoublePr)
		Me.FrameGraphType.Controls.Add(Me.OptionButtonSinglePr)
		Me.FrameGraphType.Controls.Add(Me.OptionButtonStack)
		Me.FrameGraphType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameGraphType.Location = New System.Drawing.Point(8, 9)
		Me.FrameGraphType.Name = "FrameGraphType"
		Me.FrameGraphType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameGraphType.Size = New System.Drawing.Size(219, 119)
		Me.FrameGraphType.TabIndex = 0
		Me.FrameGraphType.TabStop = False
		Me.FrameGraphType.Text = "Graph Type"
		'
		'OptionButtonDoublePr
		'
		Me.OptionButtonDoublePr.AutoSize = True
		Me.OptionButtonDoublePr.BackColor = System.Drawing.SystemColors.Control
		Me.OptionButtonDoublePr.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionButtonDoublePr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButtonDoublePr.Location = New System.Drawing.Point(6, 77)
		Me.OptionButtonDoublePr.Name = "OptionButtonDoublePr"
		Me.OptionButtonDoublePr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionButtonDoublePr.Size = New System.Drawing.Size(91, 17)
		Me.OptionButtonDoublePr.TabIndex = 3
		Me.OptionButtonDoublePr.TabStop = True
		Me.OptionButtonDoublePr.Text = "Double Profile"
		Me.OptionButtonDoublePr.UseVisualStyleBackColor = False
		'
		'OptionButtonSinglePr
		'
		Me.OptionButtonSinglePr.AutoSize = True
		Me.OptionButtonSinglePr.BackColor = System.Drawing.SystemColors.Control
		Me.OptionButtonSinglePr.Checked = True
		Me.OptionButtonSinglePr.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionButtonSinglePr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButtonSinglePr.Location = New System.Drawing.Point(6, 50)
		Me.OptionButtonSinglePr.Name = "OptionButtonSinglePr"
		Me.OptionButtonSinglePr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionButtonSinglePr.Size = New System.Drawing.Size(91, 17)
		Me.OptionButtonSinglePr.TabIndex = 2
		Me.OptionButtonSinglePr.TabStop = True
		Me.OptionButtonSinglePr.Text = "Single Profiles"
		Me.OptionButtonSinglePr.UseVisualStyleBackColor = False
		'
		'OptionButtonStack
		'
		Me.OptionButtonStack.BackColor = System.Drawing.SystemColors.Control
		Me.OptionButtonStack.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptionButtonStack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButtonStack.Location = New System.Drawing.Point(6, 19)
		Me.OptionButtonStack.Name = "OptionButtonStack"
		Me.OptionButtonStack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptionButtonStack.Size = New System.Drawing.Size(153, 25)
		Me.OptionButtonStack.TabIndex = 1
		Me.OptionButtonStack.TabStop = True
		Me.OptionButtonStack.Text = "Stacked Area Plots"
		Me.OptionButtonStack.UseVisualStyleBackColor = False
		'
		'DB2Label
		'
		Me.DB2Label.BackColor = System.Drawing.SystemColors.Control
		Me.DB2Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.DB2Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DB2Label.Location = New System.Drawing.Point(13, 470)
		Me.DB2Label.Name = "DB2Label"
		Me.DB2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DB2Label.Size = New System.Drawing.Size(111, 20)
		Me.DB2Label.TabIndex = 25
		Me.DB2Label.Text = "Second Database"
		'
		'LabelSecondWell
		'
		Me.LabelSecondWell.AutoSize = True
		Me.LabelSecondWell.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSecondWell.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSecondWell.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSecondWell.Location = New System.Drawing.Point(12, 541)
		Me.LabelSecondWell.Name = "LabelSecondWell"
		Me.LabelSecondWell.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSecondWell.Size = New System.Drawing.Size(106, 13)
		Me.LabelSecondWell.TabIndex = 21
		Me.LabelSecondWell.Text = "Select Second Entity"
		'
		'LabelSecondRun
		'
		Me.LabelSecondRun.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSecondRun.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSecondRun.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSecondRun.Location = New System.Drawing.Point(14, 506)
		Me.LabelSecondRun.Name = "LabelSecondRun"
		Me.LabelSecondRun.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSecondRun.Size = New System.Drawing.Size(101, 17)
		Me.LabelSecondRun.TabIndex = 20
		Me.LabelSecondRun.Text = "Second Run"
		'
		'LabelFirstWell
		'
		Me.LabelFirstWell.AutoSize = True
		Me.LabelFirstWell.BackColor = System.Drawing.SystemColors.Control
		Me.LabelFirstWell.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelFirstWell.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelFirstWell.Location = New System.Drawing.Point(12, 344)
		Me.LabelFirstWell.Name = "LabelFirstWell"
		Me.LabelFirstWell.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelFirstWell.Size = New System.Drawing.Size(74, 26)
		Me.LabelFirstWell.TabIndex = 19
		Me.LabelFirstWell.Text = "Select Entities" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'LabelFirstRun
		'
		Me.LabelFirstRun.AutoSize = True
		Me.LabelFirstRun.BackColor = System.Drawing.SystemColors.Control
		Me.LabelFirstRun.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelFirstRun.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelFirstRun.Location = New System.Drawing.Point(13, 314)
		Me.LabelFirstRun.Name = "LabelFirstRun"
		Me.LabelFirstRun.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelFirstRun.Size = New System.Drawing.Size(64, 13)
		Me.LabelFirstRun.TabIndex = 18
		Me.LabelFirstRun.Text = "Source Run"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(11, 283)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(90, 13)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "Source Database"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(13, 236)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(104, 13)
		Me.Label6.TabIndex = 16
		Me.Label6.Text = "Excel File to Save to"
		'
		'BrowseRunsButton
		'
		Me.BrowseRunsButton.BackColor = System.Drawing.SystemColors.Control
		Me.BrowseRunsButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.BrowseRunsButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BrowseRunsButton.Location = New System.Drawing.Point(568, 308)
		Me.BrowseRunsButton.Name = "BrowseRunsButton"
		Me.BrowseRunsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BrowseRunsButton.Size = New System.Drawing.Size(70, 25)
		Me.BrowseRunsButton.TabIndex = 45
		Me.BrowseRunsButton.Text = "Browse..."
		Me.BrowseRunsButton.UseVisualStyleBackColor = False
		'
		'RunSelectedTextBox
		'
		Me.RunSelectedTextBox.AcceptsReturn = True
		Me.RunSelectedTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.RunSelectedTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RunSelectedTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RunSelectedTextBox.Location = New System.Drawing.Point(135, 310)
		Me.RunSelectedTextBox.MaxLength = 0
		Me.RunSelectedTextBox.Name = "RunSelectedTextBox"
		Me.RunSelectedTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RunSelectedTextBox.Size = New System.Drawing.Size(422, 20)
		Me.RunSelectedTextBox.TabIndex = 46
		'
		'RunSelectedTextBox2
		'
		Me.RunSelectedTextBox2.AcceptsReturn = True
		Me.RunSelectedTextBox2.BackColor = System.Drawing.SystemColors.Window
		Me.RunSelectedTextBox2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RunSelectedTextBox2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RunSelectedTextBox2.Location = New System.Drawing.Point(135, 503)
		Me.RunSelectedTextBox2.MaxLength = 0
		Me.RunSelectedTextBox2.Name = "RunSelectedTextBox2"
		Me.RunSelectedTextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RunSelectedTextBox2.Size = New System.Drawing.Size(422, 20)
		Me.RunSelectedTextBox2.TabIndex = 47
		'
		'BrowseRunsButton2
		'
		Me.BrowseRunsButton2.BackColor = System.Drawing.SystemColors.Control
		Me.BrowseRunsButton2.Cursor = System.Windows.Forms.Cursors.Default
		Me.BrowseRunsButton2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BrowseRunsButton2.Location = New System.Drawing.Point(568, 500)
		Me.BrowseRunsButton2.Name = "BrowseRunsButton2"
		Me.BrowseRunsButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BrowseRunsButton2.Size = New System.Drawing.Size(70, 25)
		Me.BrowseRunsButton2.TabIndex = 45
		Me.BrowseRunsButton2.Text = "Browse..."
		Me.BrowseRunsButton2.UseVisualStyleBackColor = False
		'
		'UseHistoricalsCheckBox
		'
		Me.UseHistoricalsCheckBox.Location = New System.Drawing.Point(14, 574)
		Me.UseHistoricalsCheckBox.MaximumSize = New System.Drawing.Size(100, 0)
		Me.UseHistoricalsCheckBox.Name = "UseHistoricalsCheckBox"
		Me.UseHistoricalsCheckBox.Size = New System.Drawing.Size(100, 58)
		Me.UseHistoricalsCheckBox.TabIndex = 48
		Me.UseHistoricalsCheckBox.Text = "Use Historicals as second entity"
		Me.UseHistoricalsCheckBox.UseVisualStyleBackColor = True
		'
		'EvvezoListTable1
		'
		Me.EvvezoListTable1.AllowUserToAddRows = False
		Me.EvvezoListTable1.AllowUserToDeleteRows = False
		Me.EvvezoListTable1.AllowUserToResizeRows = False
		Me.EvvezoListTable1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
		Me.EvvezoListTable1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.EvvezoListTable1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.EvvezoListTable1.Location = New System.Drawing.Point(135, 344)
		Me.EvvezoListTable1.MinimumSize = New System.Drawing.Size(422, 100)
		Me.EvvezoListTable1.Name = "EvvezoListTable1"
		Me.EvvezoListTable1.ReadOnly = True
		Me.EvvezoListTable1.RowHeadersVisible = False
		Me.EvvezoListTable1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.EvvezoListTable1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.EvvezoListTable1.Size = New System.Drawing.Size(422, 110)
		Me.EvvezoListTable1.TabIndex = 49
		'
		'EvvezoListTable2
		'
		Me.EvvezoListTable2.AllowUserToAddRows = False
		Me.EvvezoListTable2.AllowUserToDeleteRows = False
		Me.EvvezoListTable2.AllowUserToResizeRows = False
		Me.EvvezoListTable2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
		Me.EvvezoListTable2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.EvvezoListTable2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.EvvezoListTable2.Location = New System.Drawing.Point(135, 541)
		Me.EvvezoListTable2.MultiSelect = False
		Me.EvvezoListTable2.Name = "EvvezoListTable2"
		Me.EvvezoListTable2.ReadOnly = True
		Me.EvvezoListTable2.RowHeadersVisible = False
		Me.EvvezoListTable2.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.EvvezoListTable2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.EvvezoListTable2.Size = New System.Drawing.Size(422, 102)
		Me.EvvezoListTable2.TabIndex = 50
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(103, 52)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(98, 13)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "one entity per chart"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(103, 77)
		Me.Label2.MaximumSize = New System.Drawing.Size(90, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(78, 26)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "two entities on one chart"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(12, 370)
		Me.Label4.MaximumSize = New System.Drawing.Size(100, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(94, 39)
		Me.Label4.TabIndex = 4
		Me.Label4.Text = "Use 'Ctrl' and mouse for multiple selection"
		'
		'frmExportToExcel
		'
		Me.AcceptButton = Me.CommandButtonOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.AutoScroll = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CancelButton_Renamed
		Me.ClientSize = New System.Drawing.Size(662, 694)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.EvvezoListTable2)
		Me.Controls.Add(Me.EvvezoListTable1)
		Me.Controls.Add(Me.UseHistoricalsCheckBox)
		Me.Controls.Add(Me.RunSelectedTextBox2)
		Me.Controls.Add(Me.RunSelectedTextBox)
		Me.Controls.Add(Me.BrowseRunsButton2)
		Me.Controls.Add(Me.BrowseRunsButton)
		Me.Controls.Add(Me.CheckBoxGasComp)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.ColorConventionFrame)
		Me.Controls.Add(Me.CheckBoxPressure)
		Me.Controls.Add(Me.CheckBoxIW)
		Me.Controls.Add(Me.CheckBoxIG)
		Me.Controls.Add(Me.CheckBoxLG)
		Me.Controls.Add(Me.CheckBoxOil)
		Me.Controls.Add(Me.browseDBaseButton2)
		Me.Controls.Add(Me.DBBox2)
		Me.Controls.Add(Me.browse1)
		Me.Controls.Add(Me.browseDBaseButton)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.CommandButtonOK)
		Me.Controls.Add(Me.DBBox)
		Me.Controls.Add(Me.WorkbookTextBox)
		Me.Controls.Add(Me.CheckBoxBSW)
		Me.Controls.Add(Me.CheckBoxGOR)
		Me.Controls.Add(Me.CheckBoxWater)
		Me.Controls.Add(Me.CheckBoxGas)
		Me.Controls.Add(Me.CheckBoxCum)
		Me.Controls.Add(Me.CheckBoxRates)
		Me.Controls.Add(Me.FrameGraphType)
		Me.Controls.Add(Me.DB2Label)
		Me.Controls.Add(Me.LabelSecondWell)
		Me.Controls.Add(Me.LabelSecondRun)
		Me.Controls.Add(Me.LabelFirstWell)
		Me.Controls.Add(Me.LabelFirstRun)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label6)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmExportToExcel"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "Export charts and data to Excel"
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.ColorConventionFrame.ResumeLayout(False)
		Me.FrameGraphType.ResumeLayout(False)
		Me.FrameGraphType.PerformLayout()
		CType(Me.EvvezoListTable1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EvvezoListTable2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Friend WithEvents UseHistoricalsCheckBox As System.Windows.Forms.CheckBox
	Friend WithEvents EvvezoListTable1 As EvvezoListTable
	Friend WithEvents EvvezoListTable2 As EvvezoListTable
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CheckBoxGasComp As System.Windows.Forms.CheckBox
	Public WithEvents OptionProducedGas As System.Windows.Forms.RadioButton
	Public WithEvents OptionTotalGas As System.Windows.Forms.RadioButton
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents OptionMetricUnit As System.Windows.Forms.RadioButton
	Public WithEvents OptionFieldUnit As System.Windows.Forms.RadioButton
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents OptionOilGreen As System.Windows.Forms.RadioButton
	Public WithEvents OptionOilRed As System.Windows.Forms.RadioButton
	Public WithEvents ColorConventionFrame As System.Windows.Forms.GroupBox
	Public WithEvents CheckBoxPressure As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxIW As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxIG As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxLG As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxOil As System.Windows.Forms.CheckBox
	Public WithEvents browseDBaseButton2 As System.Windows.Forms.Button
	Public WithEvents DBBox2 As System.Windows.Forms.TextBox
	Public WithEvents browse1 As System.Windows.Forms.Button
	Public WithEvents browseDBaseButton As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents CommandButtonOK As System.Windows.Forms.Button
	Public WithEvents DBBox As System.Windows.Forms.TextBox
	Public WithEvents WorkbookTextBox As System.Windows.Forms.TextBox
	Public WithEvents CheckBoxBSW As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxGOR As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxWater As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxGas As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxCum As System.Windows.Forms.CheckBox
	Public WithEvents CheckBoxRates As System.Windows.Forms.CheckBox
	Public WithEvents OptionButtonDoublePr As System.Windows.Forms.RadioButton
	Public WithEvents OptionButtonSinglePr As System.Windows.Forms.RadioButton
	Public WithEvents OptionButtonStack As System.Windows.Forms.RadioButton
	Public WithEvents FrameGraphType As System.Windows.Forms.GroupBox
	Public WithEvents DB2Label As System.Windows.Forms.Label
	Public WithEvents LabelSecondWell As System.Windows.Forms.Label
	Public WithEvents LabelSecondRun As System.Windows.Forms.Label
	Public WithEvents LabelFirstWell As System.Windows.Forms.Label
	Public WithEvents LabelFirstRun As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents BrowseRunsButton As System.Windows.Forms.Button
	Public WithEvents RunSelectedTextBox As System.Windows.Forms.TextBox
	Public WithEvents RunSelectedTextBox2 As System.Windows.Forms.TextBox
	Public WithEvents BrowseRunsButton2 As System.Windows.Forms.Button
	Public WithEvents Label6 As System.Windows.Forms.Label
#End Region 
End Class
