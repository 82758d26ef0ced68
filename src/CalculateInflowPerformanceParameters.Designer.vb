<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CalculateInflowPerformanceParameters
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ReferencePressureTextBox = New System.Windows.Forms.TextBox()
        Me.RefPressureLabel = New System.Windows.Forms.Label()
        Me.RefPressureUnitsLabel = New System.Windows.Forms.Label()
        Me.ResultsLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.khAndSkinRadioButton = New System.Windows.Forms.RadioButton()
        Me.RateAndBhpRadioButton = New System.Windows.Forms.RadioButton()
        Me.RateAndThpRadioButton = New System.Windows.Forms.RadioButton()
        Me.C_and_n_RadioButton = New System.Windows.Forms.RadioButton()
        Me.PressureSquaredRadioButton = New System.Windows.Forms.RadioButton()
        Me.PressureSquaredGroupBox = New System.Windows.Forms.GroupBox()
        Me.F_units_Label = New System.Windows.Forms.Label()
        Me.A_units_Label = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F_TextBox = New System.Windows.Forms.TextBox()
        Me.A_TextBox = New System.Windows.Forms.TextBox()
        Me.C_and_n_GroupBox = New System.Windows.Forms.GroupBox()
        Me.C_units_Label = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.n_TextBox = New System.Windows.Forms.TextBox()
        Me.C_TextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RequirdRateGroupBox = New System.Windows.Forms.GroupBox()
        Me.WaterRateTextBox = New System.Windows.Forms.TextBox()
        Me.WaterRateUnitsLabel = New System.Windows.Forms.Label()
        Me.WaterRateLabel = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.OilRateTextBox = New System.Windows.Forms.TextBox()
        Me.OilRateUnitsLabel = New System.Windows.Forms.Label()
        Me.OilRateLabel = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.LiftGasRateTextBox = New System.Windows.Forms.TextBox()
        Me.LiftGasRateUnitsLabel = New System.Windows.Forms.Label()
        Me.LiftGasRateLabel = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.ReservoirPressureUnitsLabel = New System.Windows.Forms.Label()
        Me.ReservoirPressureLabel = New System.Windows.Forms.Label()
        Me.ReservoirPressureTextBox = New System.Windows.Forms.TextBox()
        Me.ProdGasRateTextBox = New System.Windows.Forms.TextBox()
        Me.ProdGasRateUnitsLabel = New System.Windows.Forms.Label()
        Me.ProdGasRateLabel = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.KhGroupBox = New System.Windows.Forms.GroupBox()
        Me.oilOrGasViscosityUnitsLabel = New System.Windows.Forms.Label()
        Me.oilOrGasViscosityLabel = New System.Windows.Forms.Label()
        Me.oilOrGasViscosityTextBox = New System.Windows.Forms.TextBox()
        Me.hUnitsLabel = New System.Windows.Forms.Label()
        Me.skinLabel = New System.Windows.Forms.Label()
        Me.SkinTextBox = New System.Windows.Forms.TextBox()
        Me.kUnitsLabel = New System.Windows.Forms.Label()
        Me.hLabel = New System.Windows.Forms.Label()
        Me.kLabel = New System.Windows.Forms.Label()
        Me.hTextBox = New System.Windows.Forms.TextBox()
        Me.kTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PressureSquaredGroupBox.SuspendLayout()
        Me.C_and_n_GroupBox.SuspendLayout()
        Me.RequirdRateGroupBox.SuspendLayout()
        Me.KhGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(679, 523)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'ReferencePressureTextBox
        '
        Me.ReferencePressureTextBox.Location = New System.Drawing.Point(143, 79)
        Me.ReferencePressureTextBox.Name = "ReferencePressureTextBox"
        Me.ReferencePressureTextBox.Size = New System.Drawing.Size(132, 23)
        Me.ReferencePressureTextBox.TabIndex = 3
        '
        'RefPressureLabel
        '
        Me.RefPressureLabel.AutoSize = True
        Me.RefPressureLabel.Location = New System.Drawing.Point(25, 82)
        Me.RefPressureLabel.Name = "RefPressureLabel"
        Me.RefPressureLabel.Size = New System.Drawing.Size(106, 15)
        Me.RefPressureLabel.TabIndex = 6
        Me.RefPressureLabel.Text = "Reference Pressure"
        '
        'RefPressureUnitsLabel
        '
        Me.RefPressureUnitsLabel.AutoSize = True
        Me.RefPressureUnitsLabel.Location = New System.Drawing.Point(281, 82)
        Me.RefPressureUnitsLabel.Name = "RefPressureUnitsLabel"
        Me.RefPressureUnitsLabel.Size = New System.Drawing.Size(28, 15)
        Me.RefPressureUnitsLabel.TabIndex = 9
        Me.RefPressureUnitsLabel.Text = "psia"
        '
        'ResultsLabel
        '
        Me.ResultsLabel.Location = New System.Drawing.Point(17, 453)
        Me.ResultsLabel.Name = "ResultsLabel"
        Me.ResultsLabel.Size = New System.Drawing.Size(374, 58)
        Me.ResultsLabel.TabIndex = 10
        Me.ResultsLabel.Text = "Nothing (you need to supply values to all relevant parameters)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.khAndSkinRadioButton)
        Me.GroupBox1.Controls.Add(Me.RateAndBhpRadioButton)
        Me.GroupBox1.Controls.Add(Me.RateAndThpRadioButton)
        Me.GroupBox1.Controls.Add(Me.C_and_n_RadioButton)
        Me.GroupBox1.Controls.Add(Me.PressureSquaredRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(761, 54)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calculate from"
        '
        'khAndSkinRadioButton
        '
        Me.khAndSkinRadioButton.AutoSize = True
        Me.khAndSkinRadioButton.Location = New System.Drawing.Point(635, 19)
        Me.khAndSkinRadioButton.Name = "khAndSkinRadioButton"
        Me.khAndSkinRadioButton.Size = New System.Drawing.Size(91, 19)
        Me.khAndSkinRadioButton.TabIndex = 4
        Me.khAndSkinRadioButton.Text = "k, h and skin"
        Me.khAndSkinRadioButton.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.khAndSkinRadioButton.UseVisualStyleBackColor = True
        '
        'RateAndBhpRadioButton
        '
        Me.RateAndBhpRadioButton.AutoSize = True
        Me.RateAndBhpRadioButton.Location = New System.Drawing.Point(162, 19)
        Me.RateAndBhpRadioButton.Name = "RateAndBhpRadioButton"
        Me.RateAndBhpRadioButton.Size = New System.Drawing.Size(144, 19)
        Me.RateAndBhpRadioButton.TabIndex = 3
        Me.RateAndBhpRadioButton.Text = "Required rate and BHP"
        Me.RateAndBhpRadioButton.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.RateAndBhpRadioButton.UseVisualStyleBackColor = True
        '
        'RateAndThpRadioButton
        '
        Me.RateAndThpRadioButton.AutoSize = True
        Me.RateAndThpRadioButton.Checked = True
        Me.RateAndThpRadioButton.Location = New System.Drawing.Point(21, 19)
        Me.RateAndThpRadioButton.Name = "RateAndThpRadioButton"
        Me.RateAndThpRadioButton.Size = New System.Drawing.Size(143, 19)
        Me.RateAndThpRadioButton.TabIndex = 2
        Me.RateAndThpRadioButton.TabStop = True
        Me.RateAndThpRadioButton.Text = "Required rate and THP"
        Me.RateAndThpRadioButton.UseVisualStyleBackColor = True
        '
        'C_and_n_RadioButton
        '
        Me.C_and_n_RadioButton.AutoSize = True
        Me.C_and_n_RadioButton.Location = New System.Drawing.Point(432, 19)
        Me.C_and_n_RadioButton.Name = "C_and_n_RadioButton"
        Me.C_and_n_RadioButton.Size = New System.Drawing.Size(205, 19)
        Me.C_and_n_RadioButton.TabIndex = 1
        Me.C_and_n_RadioButton.Text = "C and n (Rawlins and Schelllhardt)"
        Me.C_and_n_RadioButton.UseVisualStyleBackColor = True
        '
        'PressureSquaredRadioButton
        '
        Me.PressureSquaredRadioButton.AutoSize = True
        Me.PressureSquaredRadioButton.Location = New System.Drawing.Point(312, 19)
        Me.PressureSquaredRadioButton.Name = "PressureSquaredRadioButton"
        Me.PressureSquaredRadioButton.Size = New System.Drawing.Size(117, 19)
        Me.PressureSquaredRadioButton.TabIndex = 0
        Me.PressureSquaredRadioButton.Text = "Pressure-Squared"
        Me.PressureSquaredRadioButton.UseVisualStyleBackColor = True
        '
        'PressureSquaredGroupBox
        '
        Me.PressureSquaredGroupBox.Controls.Add(Me.F_units_Label)
        Me.PressureSquaredGroupBox.Controls.Add(Me.A_units_Label)
        Me.PressureSquaredGroupBox.Controls.Add(Me.Label2)
        Me.PressureSquaredGroupBox.Controls.Add(Me.Label1)
        Me.PressureSquaredGroupBox.Controls.Add(Me.F_TextBox)
        Me.PressureSquaredGroupBox.Controls.Add(Me.A_TextBox)
        Me.PressureSquaredGroupBox.Location = New System.Drawing.Point(19, 294)
        Me.PressureSquaredGroupBox.Name = "PressureSquaredGroupBox"
        Me.PressureSquaredGroupBox.Size = New System.Drawing.Size(371, 117)
        Me.PressureSquaredGroupBox.TabIndex = 12
        Me.PressureSquaredGroupBox.TabStop = False
        Me.PressureSquaredGroupBox.Text = "Pressure Squared Parameters"
        '
        'F_units_Label
        '
        Me.F_units_Label.AutoSize = True
        Me.F_units_Label.Location = New System.Drawing.Point(261, 48)
        Me.F_units_Label.Name = "F_units_Label"
        Me.F_units_Label.Size = New System.Drawing.Size(102, 15)
        Me.F_units_Label.TabIndex = 14
        Me.F_units_Label.Text = "psia.day2 / (kscf2)"
        '
        'A_units_Label
        '
        Me.A_units_Label.AutoSize = True
        Me.A_units_Label.Location = New System.Drawing.Point(261, 22)
        Me.A_units_Label.Name = "A_units_Label"
        Me.A_units_Label.Size = New System.Drawing.Size(90, 15)
        Me.A_units_Label.TabIndex = 13
        Me.A_units_Label.Text = "psia.day / (kscf)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 15)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "F (non-Darcy flow)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 15)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "A (Darcy flow)"
        '
        'F_TextBox
        '
        Me.F_TextBox.Location = New System.Drawing.Point(123, 45)
        Me.F_TextBox.Name = "F_TextBox"
        Me.F_TextBox.Size = New System.Drawing.Size(132, 23)
        Me.F_TextBox.TabIndex = 10
        '
        'A_TextBox
        '
        Me.A_TextBox.Location = New System.Drawing.Point(123, 19)
        Me.A_TextBox.Name = "A_TextBox"
        Me.A_TextBox.Size = New System.Drawing.Size(132, 23)
        Me.A_TextBox.TabIndex = 9
        '
        'C_and_n_GroupBox
        '
        Me.C_and_n_GroupBox.Controls.Add(Me.C_units_Label)
        Me.C_and_n_GroupBox.Controls.Add(Me.Label8)
        Me.C_and_n_GroupBox.Controls.Add(Me.Label9)
        Me.C_and_n_GroupBox.Controls.Add(Me.n_TextBox)
        Me.C_and_n_GroupBox.Controls.Add(Me.C_TextBox)
        Me.C_and_n_GroupBox.Enabled = False
        Me.C_and_n_GroupBox.Location = New System.Drawing.Point(434, 294)
        Me.C_and_n_GroupBox.Name = "C_and_n_GroupBox"
        Me.C_and_n_GroupBox.Size = New System.Drawing.Size(371, 86)
        Me.C_and_n_GroupBox.TabIndex = 13
        Me.C_and_n_GroupBox.TabStop = False
        Me.C_and_n_GroupBox.Text = "C and n Parameters"
        '
        'C_units_Label
        '
        Me.C_units_Label.AutoSize = True
        Me.C_units_Label.Location = New System.Drawing.Point(261, 22)
        Me.C_units_Label.Name = "C_units_Label"
        Me.C_units_Label.Size = New System.Drawing.Size(119, 15)
        Me.C_units_Label.TabIndex = 13
        Me.C_units_Label.Text = "kscf / (day.(psia)^2n)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(14, 15)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "n"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(15, 15)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "C"
        '
        'n_TextBox
        '
        Me.n_TextBox.Location = New System.Drawing.Point(123, 47)
        Me.n_TextBox.Name = "n_TextBox"
        Me.n_TextBox.Size = New System.Drawing.Size(132, 23)
        Me.n_TextBox.TabIndex = 10
        '
        'C_TextBox
        '
        Me.C_TextBox.Location = New System.Drawing.Point(123, 19)
        Me.C_TextBox.Name = "C_TextBox"
        Me.C_TextBox.Size = New System.Drawing.Size(132, 23)
        Me.C_TextBox.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 427)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 15)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Result of conversion"
        '
        'RequirdRateGroupBox
        '
        Me.RequirdRateGroupBox.Controls.Add(Me.WaterRateTextBox)
        Me.RequirdRateGroupBox.Controls.Add(Me.WaterRateUnitsLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.WaterRateLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.TextBox4)
        Me.RequirdRateGroupBox.Controls.Add(Me.OilRateTextBox)
        Me.RequirdRateGroupBox.Controls.Add(Me.OilRateUnitsLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.OilRateLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.TextBox6)
        Me.RequirdRateGroupBox.Controls.Add(Me.LiftGasRateTextBox)
        Me.RequirdRateGroupBox.Controls.Add(Me.LiftGasRateUnitsLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.LiftGasRateLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.TextBox3)
        Me.RequirdRateGroupBox.Controls.Add(Me.ReservoirPressureUnitsLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.ReservoirPressureLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.ReservoirPressureTextBox)
        Me.RequirdRateGroupBox.Controls.Add(Me.ProdGasRateTextBox)
        Me.RequirdRateGroupBox.Controls.Add(Me.ProdGasRateUnitsLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.ProdGasRateLabel)
        Me.RequirdRateGroupBox.Controls.Add(Me.TextBox2)
        Me.RequirdRateGroupBox.Location = New System.Drawing.Point(19, 108)
        Me.RequirdRateGroupBox.Name = "RequirdRateGroupBox"
        Me.RequirdRateGroupBox.Size = New System.Drawing.Size(371, 171)
        Me.RequirdRateGroupBox.TabIndex = 15
        Me.RequirdRateGroupBox.TabStop = False
        Me.RequirdRateGroupBox.Text = "Required Rates"
        '
        'WaterRateTextBox
        '
        Me.WaterRateTextBox.Location = New System.Drawing.Point(124, 49)
        Me.WaterRateTextBox.Name = "WaterRateTextBox"
        Me.WaterRateTextBox.Size = New System.Drawing.Size(132, 23)
        Me.WaterRateTextBox.TabIndex = 29
        '
        'WaterRateUnitsLabel
        '
        Me.WaterRateUnitsLabel.AutoSize = True
        Me.WaterRateUnitsLabel.Location = New System.Drawing.Point(262, 52)
        Me.WaterRateUnitsLabel.Name = "WaterRateUnitsLabel"
        Me.WaterRateUnitsLabel.Size = New System.Drawing.Size(73, 15)
        Me.WaterRateUnitsLabel.TabIndex = 28
        Me.WaterRateUnitsLabel.Text = "stb / op. day"
        '
        'WaterRateLabel
        '
        Me.WaterRateLabel.AutoSize = True
        Me.WaterRateLabel.Location = New System.Drawing.Point(6, 52)
        Me.WaterRateLabel.Name = "WaterRateLabel"
        Me.WaterRateLabel.Size = New System.Drawing.Size(38, 15)
        Me.WaterRateLabel.TabIndex = 27
        Me.WaterRateLabel.Text = "Water"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(124, 49)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(132, 23)
        Me.TextBox4.TabIndex = 26
        '
        'OilRateTextBox
        '
        Me.OilRateTextBox.Location = New System.Drawing.Point(124, 19)
        Me.OilRateTextBox.Name = "OilRateTextBox"
        Me.OilRateTextBox.Size = New System.Drawing.Size(132, 23)
        Me.OilRateTextBox.TabIndex = 25
        '
        'OilRateUnitsLabel
        '
        Me.OilRateUnitsLabel.AutoSize = True
        Me.OilRateUnitsLabel.Location = New System.Drawing.Point(262, 22)
        Me.OilRateUnitsLabel.Name = "OilRateUnitsLabel"
        Me.OilRateUnitsLabel.Size = New System.Drawing.Size(73, 15)
        Me.OilRateUnitsLabel.TabIndex = 24
        Me.OilRateUnitsLabel.Text = "stb / op. day"
        '
        'OilRateLabel
        '
        Me.OilRateLabel.AutoSize = True
        Me.OilRateLabel.Location = New System.Drawing.Point(6, 22)
        Me.OilRateLabel.Name = "OilRateLabel"
        Me.OilRateLabel.Size = New System.Drawing.Size(22, 15)
        Me.OilRateLabel.TabIndex = 23
        Me.OilRateLabel.Text = "Oil"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(124, 19)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(132, 23)
        Me.TextBox6.TabIndex = 22
        '
        'LiftGasRateTextBox
        '
        Me.LiftGasRateTextBox.Location = New System.Drawing.Point(124, 108)
        Me.LiftGasRateTextBox.Name = "LiftGasRateTextBox"
        Me.LiftGasRateTextBox.Size = New System.Drawing.Size(132, 23)
        Me.LiftGasRateTextBox.TabIndex = 21
        '
        'LiftGasRateUnitsLabel
        '
        Me.LiftGasRateUnitsLabel.AutoSize = True
        Me.LiftGasRateUnitsLabel.Location = New System.Drawing.Point(262, 111)
        Me.LiftGasRateUnitsLabel.Name = "LiftGasRateUnitsLabel"
        Me.LiftGasRateUnitsLabel.Size = New System.Drawing.Size(78, 15)
        Me.LiftGasRateUnitsLabel.TabIndex = 20
        Me.LiftGasRateUnitsLabel.Text = "kscf / op. day"
        '
        'LiftGasRateLabel
        '
        Me.LiftGasRateLabel.AutoSize = True
        Me.LiftGasRateLabel.Location = New System.Drawing.Point(6, 111)
        Me.LiftGasRateLabel.Name = "LiftGasRateLabel"
        Me.LiftGasRateLabel.Size = New System.Drawing.Size(46, 15)
        Me.LiftGasRateLabel.TabIndex = 19
        Me.LiftGasRateLabel.Text = "Lift Gas"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(124, 108)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(132, 23)
        Me.TextBox3.TabIndex = 18
        '
        'ReservoirPressureUnitsLabel
        '
        Me.ReservoirPressureUnitsLabel.AutoSize = True
        Me.ReservoirPressureUnitsLabel.Location = New System.Drawing.Point(262, 142)
        Me.ReservoirPressureUnitsLabel.Name = "ReservoirPressureUnitsLabel"
        Me.ReservoirPressureUnitsLabel.Size = New System.Drawing.Size(28, 15)
        Me.ReservoirPressureUnitsLabel.TabIndex = 17
        Me.ReservoirPressureUnitsLabel.Text = "psia"
        '
        'ReservoirPressureLabel
        '
        Me.ReservoirPressureLabel.AutoSize = True
        Me.ReservoirPressureLabel.Location = New System.Drawing.Point(6, 142)
        Me.ReservoirPressureLabel.Name = "ReservoirPressureLabel"
        Me.ReservoirPressureLabel.Size = New System.Drawing.Size(102, 15)
        Me.ReservoirPressureLabel.TabIndex = 16
        Me.ReservoirPressureLabel.Text = "Reservoir Pressure"
        '
        'ReservoirPressureTextBox
        '
        Me.ReservoirPressureTextBox.Location = New System.Drawing.Point(124, 139)
        Me.ReservoirPressureTextBox.Name = "ReservoirPressureTextBox"
        Me.ReservoirPressureTextBox.Size = New System.Drawing.Size(132, 23)
        Me.ReservoirPressureTextBox.TabIndex = 15
        '
        'ProdGasRateTextBox
        '
        Me.ProdGasRateTextBox.Location = New System.Drawing.Point(124, 78)
        Me.ProdGasRateTextBox.Name = "ProdGasRateTextBox"
        Me.ProdGasRateTextBox.Size = New System.Drawing.Size(132, 23)
        Me.ProdGasRateTextBox.TabIndex = 14
        '
        'ProdGasRateUnitsLabel
        '
        Me.ProdGasRateUnitsLabel.AutoSize = True
        Me.ProdGasRateUnitsLabel.Location = New System.Drawing.Point(262, 81)
        Me.ProdGasRateUnitsLabel.Name = "ProdGasRateUnitsLabel"
        Me.ProdGasRateUnitsLabel.Size = New System.Drawing.Size(78, 15)
        Me.ProdGasRateUnitsLabel.TabIndex = 13
        Me.ProdGasRateUnitsLabel.Text = "kscf / op. day"
        '
        'ProdGasRateLabel
        '
        Me.ProdGasRateLabel.AutoSize = True
        Me.ProdGasRateLabel.Location = New System.Drawing.Point(6, 81)
        Me.ProdGasRateLabel.Name = "ProdGasRateLabel"
        Me.ProdGasRateLabel.Size = New System.Drawing.Size(80, 15)
        Me.ProdGasRateLabel.TabIndex = 11
        Me.ProdGasRateLabel.Text = "Produced Gas"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(124, 78)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(132, 23)
        Me.TextBox2.TabIndex = 9
        '
        'KhGroupBox
        '
        Me.KhGroupBox.Controls.Add(Me.oilOrGasViscosityUnitsLabel)
        Me.KhGroupBox.Controls.Add(Me.oilOrGasViscosityLabel)
        Me.KhGroupBox.Controls.Add(Me.oilOrGasViscosityTextBox)
        Me.KhGroupBox.Controls.Add(Me.hUnitsLabel)
        Me.KhGroupBox.Controls.Add(Me.skinLabel)
        Me.KhGroupBox.Controls.Add(Me.SkinTextBox)
        Me.KhGroupBox.Controls.Add(Me.kUnitsLabel)
        Me.KhGroupBox.Controls.Add(Me.hLabel)
        Me.KhGroupBox.Controls.Add(Me.kLabel)
        Me.KhGroupBox.Controls.Add(Me.hTextBox)
        Me.KhGroupBox.Controls.Add(Me.kTextBox)
        Me.KhGroupBox.Enabled = False
        Me.KhGroupBox.Location = New System.Drawing.Point(434, 108)
        Me.KhGroupBox.Name = "KhGroupBox"
        Me.KhGroupBox.Size = New System.Drawing.Size(371, 135)
        Me.KhGroupBox.TabIndex = 16
        Me.KhGroupBox.TabStop = False
        Me.KhGroupBox.Text = "k, h and skin (using standard values for rw, inertial resistance etc)"
        '
        'oilOrGasViscosityUnitsLabel
        '
        Me.oilOrGasViscosityUnitsLabel.AutoSize = True
        Me.oilOrGasViscosityUnitsLabel.Location = New System.Drawing.Point(261, 104)
        Me.oilOrGasViscosityUnitsLabel.Name = "oilOrGasViscosityUnitsLabel"
        Me.oilOrGasViscosityUnitsLabel.Size = New System.Drawing.Size(20, 15)
        Me.oilOrGasViscosityUnitsLabel.TabIndex = 19
        Me.oilOrGasViscosityUnitsLabel.Text = "cp"
        '
        'oilOrGasViscosityLabel
        '
        Me.oilOrGasViscosityLabel.AutoSize = True
        Me.oilOrGasViscosityLabel.Location = New System.Drawing.Point(5, 104)
        Me.oilOrGasViscosityLabel.Name = "oilOrGasViscosityLabel"
        Me.oilOrGasViscosityLabel.Size = New System.Drawing.Size(71, 15)
        Me.oilOrGasViscosityLabel.TabIndex = 18
        Me.oilOrGasViscosityLabel.Text = "Oil Viscosity"
        '
        'oilOrGasViscosityTextBox
        '
        Me.oilOrGasViscosityTextBox.Location = New System.Drawing.Point(123, 101)
        Me.oilOrGasViscosityTextBox.Name = "oilOrGasViscosityTextBox"
        Me.oilOrGasViscosityTextBox.Size = New System.Drawing.Size(132, 23)
        Me.oilOrGasViscosityTextBox.TabIndex = 17
        '
        'hUnitsLabel
        '
        Me.hUnitsLabel.AutoSize = True
        Me.hUnitsLabel.Location = New System.Drawing.Point(261, 50)
        Me.hUnitsLabel.Name = "hUnitsLabel"
        Me.hUnitsLabel.Size = New System.Drawing.Size(15, 15)
        Me.hUnitsLabel.TabIndex = 16
        Me.hUnitsLabel.Text = "ft"
        '
        'skinLabel
        '
        Me.skinLabel.AutoSize = True
        Me.skinLabel.Location = New System.Drawing.Point(5, 76)
        Me.skinLabel.Name = "skinLabel"
        Me.skinLabel.Size = New System.Drawing.Size(93, 15)
        Me.skinLabel.TabIndex = 15
        Me.skinLabel.Text = "Mechanical Skin"
        '
        'SkinTextBox
        '
        Me.SkinTextBox.Location = New System.Drawing.Point(123, 73)
        Me.SkinTextBox.Name = "SkinTextBox"
        Me.SkinTextBox.Size = New System.Drawing.Size(132, 23)
        Me.SkinTextBox.TabIndex = 14
        '
        'kUnitsLabel
        '
        Me.kUnitsLabel.AutoSize = True
        Me.kUnitsLabel.Location = New System.Drawing.Point(261, 22)
        Me.kUnitsLabel.Name = "kUnitsLabel"
        Me.kUnitsLabel.Size = New System.Drawing.Size(26, 15)
        Me.kUnitsLabel.TabIndex = 13
        Me.kUnitsLabel.Text = "mD"
        '
        'hLabel
        '
        Me.hLabel.AutoSize = True
        Me.hLabel.Location = New System.Drawing.Point(5, 50)
        Me.hLabel.Name = "hLabel"
        Me.hLabel.Size = New System.Drawing.Size(115, 15)
        Me.hLabel.TabIndex = 12
        Me.hLabel.Text = "Perforated Length, h"
        '
        'kLabel
        '
        Me.kLabel.AutoSize = True
        Me.kLabel.Location = New System.Drawing.Point(5, 22)
        Me.kLabel.Name = "kLabel"
        Me.kLabel.Size = New System.Drawing.Size(85, 15)
        Me.kLabel.TabIndex = 11
        Me.kLabel.Text = "Permeability, k"
        '
        'hTextBox
        '
        Me.hTextBox.Location = New System.Drawing.Point(123, 47)
        Me.hTextBox.Name = "hTextBox"
        Me.hTextBox.Size = New System.Drawing.Size(132, 23)
        Me.hTextBox.TabIndex = 10
        '
        'kTextBox
        '
        Me.kTextBox.Location = New System.Drawing.Point(123, 19)
        Me.kTextBox.Name = "kTextBox"
        Me.kTextBox.Size = New System.Drawing.Size(132, 23)
        Me.kTextBox.TabIndex = 9
        '
        'CalculateInflowPerformanceParameters
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(837, 564)
        Me.Controls.Add(Me.KhGroupBox)
        Me.Controls.Add(Me.RequirdRateGroupBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.C_and_n_GroupBox)
        Me.Controls.Add(Me.PressureSquaredGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ResultsLabel)
        Me.Controls.Add(Me.RefPressureUnitsLabel)
        Me.Controls.Add(Me.RefPressureLabel)
        Me.Controls.Add(Me.ReferencePressureTextBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "CalculateInflowPerformanceParameters"
        Me.Text = "Calculate Inflow Parameters"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PressureSquaredGroupBox.ResumeLayout(False)
        Me.PressureSquaredGroupBox.PerformLayout()
        Me.C_and_n_GroupBox.ResumeLayout(False)
        Me.C_and_n_GroupBox.PerformLayout()
        Me.RequirdRateGroupBox.ResumeLayout(False)
        Me.RequirdRateGroupBox.PerformLayout()
        Me.KhGroupBox.ResumeLayout(False)
        Me.KhGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents ReferencePressureTextBox As TextBox
    Friend WithEvents RefPressureLabel As Label
    Friend WithEvents RefPressureUnitsLabel As Label
    Friend WithEvents ResultsLabel As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents C_and_n_RadioButton As RadioButton
    Friend WithEvents PressureSquaredRadioButton As RadioButton
    Friend WithEvents PressureSquaredGroupBox As GroupBox
    Friend WithEvents F_units_Label As Label
    Friend WithEvents A_units_Label As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents F_TextBox As TextBox
    Friend WithEvents A_TextBox As TextBox
    Friend WithEvents C_and_n_GroupBox As GroupBox
    Friend WithEvents C_units_Label As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents n_TextBox As TextBox
    Friend WithEvents C_TextBox As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents RateAndThpRadioButton As RadioButton
    Friend WithEvents RequirdRateGroupBox As GroupBox
    Friend WithEvents ProdGasRateUnitsLabel As Label
    Friend WithEvents ProdGasRateLabel As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents ProdGasRateTextBox As TextBox
    Friend WithEvents RateAndBhpRadioButton As RadioButton
    Friend WithEvents khAndSkinRadioButton As RadioButton
    Friend WithEvents KhGroupBox As GroupBox
    Friend WithEvents hUnitsLabel As Label
    Friend WithEvents skinLabel As Label
    Friend WithEvents SkinTextBox As TextBox
    Friend WithEvents kUnitsLabel As Label
    Friend WithEvents hLabel As Label
    Friend WithEvents kLabel As Label
    Friend WithEvents hTextBox As TextBox
    Friend WithEvents kTextBox As TextBox
    Friend WithEvents oilOrGasViscosityUnitsLabel As Label
    Friend WithEvents oilOrGasViscosityLabel As Label
    Friend WithEvents oilOrGasViscosityTextBox As TextBox
    Friend WithEvents ReservoirPressureUnitsLabel As Label
    Friend WithEvents ReservoirPressureLabel As Label
    Friend WithEvents ReservoirPressureTextBox As TextBox
    Friend WithEvents LiftGasRateTextBox As TextBox
    Friend WithEvents LiftGasRateUnitsLabel As Label
    Friend WithEvents LiftGasRateLabel As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents WaterRateTextBox As TextBox
    Friend WithEvents WaterRateUnitsLabel As Label
    Friend WithEvents WaterRateLabel As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents OilRateTextBox As TextBox
    Friend WithEvents OilRateUnitsLabel As Label
    Friend WithEvents OilRateLabel As Label
    Friend WithEvents TextBox6 As TextBox

End Class
