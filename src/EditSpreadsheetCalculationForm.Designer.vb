<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditSpreadsheetCalculationForm
    Inherits EditRunEntityForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SaveToFileCheckBox = New System.Windows.Forms.CheckBox()
        Me.DateOrientationGroupBox = New System.Windows.Forms.GroupBox()
        Me.DatesInA_ColumnRadioButton = New System.Windows.Forms.RadioButton()
        Me.DatesInA_RowRadioBox = New System.Windows.Forms.RadioButton()
        Me.SuccessiveGroupBox = New System.Windows.Forms.GroupBox()
        Me.SuccessiveRowsRadioButton = New System.Windows.Forms.RadioButton()
        Me.OriginalCellsRadioButton = New System.Windows.Forms.RadioButton()
        Me.DateInputGroupBox = New System.Windows.Forms.GroupBox()
        Me.DatesRangeBrowseButton = New System.Windows.Forms.Button()
        Me.SpreadsheetDatesTextBox = New System.Windows.Forms.TextBox()
        Me.UcDateIntervalStep1 = New FUTURE.ucDateIntervalStep()
        Me.EveryReportStepOption = New System.Windows.Forms.RadioButton()
        Me.SpecifyDatesOption = New System.Windows.Forms.RadioButton()
        Me.DatesFromSpreadsheetOption = New System.Windows.Forms.RadioButton()
        Me.DbSpreadsheetTextBox = New System.Windows.Forms.TextBox()
        Me.ExcelBrowseButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CalculationNameTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SdgvWriteInput = New FUTURE.EvvezoDataGridView()
        Me.NameOfInput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RangeOfInput = New FUTURE.DataGridViewTextBoxBrowseColumn()
        Me.TypeOfInput = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Entity = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Remarks = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteItemsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.SdgvReadOutput = New FUTURE.EvvezoDataGridView()
        Me.NameOfOutput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RangeOfOutput = New FUTURE.DataGridViewTextBoxBrowseColumn()
        Me.TypeOfOutput = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.RemarksForOutput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.DateOrientationGroupBox.SuspendLayout()
        Me.SuccessiveGroupBox.SuspendLayout()
        Me.DateInputGroupBox.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.SdgvWriteInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.SdgvReadOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(3, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(893, 486)
        Me.TabControl1.TabIndex = 25
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.SaveToFileCheckBox)
        Me.TabPage1.Controls.Add(Me.DateOrientationGroupBox)
        Me.TabPage1.Controls.Add(Me.SuccessiveGroupBox)
        Me.TabPage1.Controls.Add(Me.DateInputGroupBox)
        Me.TabPage1.Controls.Add(Me.DbSpreadsheetTextBox)
        Me.TabPage1.Controls.Add(Me.ExcelBrowseButton)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.CalculationNameTextBox)
        Me.TabPage1.Controls.Add(Me.DescriptionTextBox)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(885, 458)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SaveToFileCheckBox
        '
        Me.SaveToFileCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveToFileCheckBox.AutoSize = True
        Me.SaveToFileCheckBox.Location = New System.Drawing.Point(542, 182)
        Me.SaveToFileCheckBox.Name = "SaveToFileCheckBox"
        Me.SaveToFileCheckBox.Size = New System.Drawing.Size(325, 19)
        Me.SaveToFileCheckBox.TabIndex = 59
        Me.SaveToFileCheckBox.Text = "Save filled-in spreadsheet after calculations (in Database)"
        Me.SaveToFileCheckBox.UseVisualStyleBackColor = True
        '
        'DateOrientationGroupBox
        '
        Me.DateOrientationGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateOrientationGroupBox.Controls.Add(Me.DatesInA_ColumnRadioButton)
        Me.DateOrientationGroupBox.Controls.Add(Me.DatesInA_RowRadioBox)
        Me.DateOrientationGroupBox.Location = New System.Drawing.Point(578, 331)
        Me.DateOrientationGroupBox.Name = "DateOrientationGroupBox"
        Me.DateOrientationGroupBox.Size = New System.Drawing.Size(289, 123)
        Me.DateOrientationGroupBox.TabIndex = 58
        Me.DateOrientationGroupBox.TabStop = False
        Me.DateOrientationGroupBox.Text = "Orientation of Spreadsheet"
        '
        'DatesInA_ColumnRadioButton
        '
        Me.DatesInA_ColumnRadioButton.Location = New System.Drawing.Point(15, 61)
        Me.DatesInA_ColumnRadioButton.Name = "DatesInA_ColumnRadioButton"
        Me.DatesInA_ColumnRadioButton.Size = New System.Drawing.Size(254, 47)
        Me.DatesInA_ColumnRadioButton.TabIndex = 1
        Me.DatesInA_ColumnRadioButton.Text = "Dates in a Column (Profiles have Oil, Gas, Water etc in successive columns)"
        Me.DatesInA_ColumnRadioButton.UseVisualStyleBackColor = True
        '
        'DatesInA_RowRadioBox
        '
        Me.DatesInA_RowRadioBox.Checked = True
        Me.DatesInA_RowRadioBox.Location = New System.Drawing.Point(15, 19)
        Me.DatesInA_RowRadioBox.Name = "DatesInA_RowRadioBox"
        Me.DatesInA_RowRadioBox.Size = New System.Drawing.Size(254, 47)
        Me.DatesInA_RowRadioBox.TabIndex = 0
        Me.DatesInA_RowRadioBox.TabStop = True
        Me.DatesInA_RowRadioBox.Text = "Dates in a Row (Profiles have Oil, Gas, Water etc in successive rows)"
        Me.DatesInA_RowRadioBox.UseVisualStyleBackColor = True
        '
        'SuccessiveGroupBox
        '
        Me.SuccessiveGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SuccessiveGroupBox.Controls.Add(Me.SuccessiveRowsRadioButton)
        Me.SuccessiveGroupBox.Controls.Add(Me.OriginalCellsRadioButton)
        Me.SuccessiveGroupBox.Location = New System.Drawing.Point(578, 215)
        Me.SuccessiveGroupBox.Name = "SuccessiveGroupBox"
        Me.SuccessiveGroupBox.Size = New System.Drawing.Size(289, 110)
        Me.SuccessiveGroupBox.TabIndex = 57
        Me.SuccessiveGroupBox.TabStop = False
        Me.SuccessiveGroupBox.Text = "At Each Successive Date of Write/Read"
        '
        'SuccessiveRowsRadioButton
        '
        Me.SuccessiveRowsRadioButton.Location = New System.Drawing.Point(15, 65)
        Me.SuccessiveRowsRadioButton.Name = "SuccessiveRowsRadioButton"
        Me.SuccessiveRowsRadioButton.Size = New System.Drawing.Size(268, 31)
        Me.SuccessiveRowsRadioButton.TabIndex = 1
        Me.SuccessiveRowsRadioButton.Text = "Use Successive Rows/Columns For Write/Read"
        Me.SuccessiveRowsRadioButton.UseVisualStyleBackColor = True
        '
        'OriginalCellsRadioButton
        '
        Me.OriginalCellsRadioButton.Checked = True
        Me.OriginalCellsRadioButton.Location = New System.Drawing.Point(15, 29)
        Me.OriginalCellsRadioButton.Name = "OriginalCellsRadioButton"
        Me.OriginalCellsRadioButton.Size = New System.Drawing.Size(245, 28)
        Me.OriginalCellsRadioButton.TabIndex = 0
        Me.OriginalCellsRadioButton.TabStop = True
        Me.OriginalCellsRadioButton.Text = "Use Original Cells For Write/Read"
        Me.OriginalCellsRadioButton.UseVisualStyleBackColor = True
        '
        'DateInputGroupBox
        '
        Me.DateInputGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateInputGroupBox.Controls.Add(Me.DatesRangeBrowseButton)
        Me.DateInputGroupBox.Controls.Add(Me.SpreadsheetDatesTextBox)
        Me.DateInputGroupBox.Controls.Add(Me.UcDateIntervalStep1)
        Me.DateInputGroupBox.Controls.Add(Me.EveryReportStepOption)
        Me.DateInputGroupBox.Controls.Add(Me.SpecifyDatesOption)
        Me.DateInputGroupBox.Controls.Add(Me.DatesFromSpreadsheetOption)
        Me.DateInputGroupBox.Location = New System.Drawing.Point(9, 207)
        Me.DateInputGroupBox.Name = "DateInputGroupBox"
        Me.DateInputGroupBox.Size = New System.Drawing.Size(563, 247)
        Me.DateInputGroupBox.TabIndex = 56
        Me.DateInputGroupBox.TabStop = False
        Me.DateInputGroupBox.Text = "Dates for Excel Write/Read"
        '
        'DatesRangeBrowseButton
        '
        Me.DatesRangeBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatesRangeBrowseButton.Location = New System.Drawing.Point(477, 55)
        Me.DatesRangeBrowseButton.Name = "DatesRangeBrowseButton"
        Me.DatesRangeBrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.DatesRangeBrowseButton.TabIndex = 47
        Me.DatesRangeBrowseButton.Text = "Browse..."
        Me.DatesRangeBrowseButton.UseVisualStyleBackColor = True
        '
        'SpreadsheetDatesTextBox
        '
        Me.SpreadsheetDatesTextBox.Location = New System.Drawing.Point(226, 57)
        Me.SpreadsheetDatesTextBox.Name = "SpreadsheetDatesTextBox"
        Me.SpreadsheetDatesTextBox.Size = New System.Drawing.Size(245, 23)
        Me.SpreadsheetDatesTextBox.TabIndex = 46
        '
        'UcDateIntervalStep1
        '
        Me.UcDateIntervalStep1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcDateIntervalStep1.Location = New System.Drawing.Point(115, 93)
        Me.UcDateIntervalStep1.Name = "UcDateIntervalStep1"
        Me.UcDateIntervalStep1.Size = New System.Drawing.Size(437, 146)
        Me.UcDateIntervalStep1.TabIndex = 45
        '
        'EveryReportStepOption
        '
        Me.EveryReportStepOption.Checked = True
        Me.EveryReportStepOption.Location = New System.Drawing.Point(13, 21)
        Me.EveryReportStepOption.Name = "EveryReportStepOption"
        Me.EveryReportStepOption.Size = New System.Drawing.Size(220, 27)
        Me.EveryReportStepOption.TabIndex = 3
        Me.EveryReportStepOption.TabStop = True
        Me.EveryReportStepOption.Text = "Every FUTURES Calculation Step"
        Me.EveryReportStepOption.UseVisualStyleBackColor = True
        '
        'SpecifyDatesOption
        '
        Me.SpecifyDatesOption.Enabled = False
        Me.SpecifyDatesOption.Location = New System.Drawing.Point(13, 93)
        Me.SpecifyDatesOption.Name = "SpecifyDatesOption"
        Me.SpecifyDatesOption.Size = New System.Drawing.Size(96, 25)
        Me.SpecifyDatesOption.TabIndex = 2
        Me.SpecifyDatesOption.Text = "Specify dates"
        Me.SpecifyDatesOption.UseVisualStyleBackColor = True
        '
        'DatesFromSpreadsheetOption
        '
        Me.DatesFromSpreadsheetOption.Location = New System.Drawing.Point(13, 54)
        Me.DatesFromSpreadsheetOption.Name = "DatesFromSpreadsheetOption"
        Me.DatesFromSpreadsheetOption.Size = New System.Drawing.Size(265, 25)
        Me.DatesFromSpreadsheetOption.TabIndex = 0
        Me.DatesFromSpreadsheetOption.Text = "Use dates from Spreadsheet Range"
        Me.DatesFromSpreadsheetOption.UseVisualStyleBackColor = True
        '
        'DbSpreadsheetTextBox
        '
        Me.DbSpreadsheetTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DbSpreadsheetTextBox.Location = New System.Drawing.Point(106, 138)
        Me.DbSpreadsheetTextBox.Name = "DbSpreadsheetTextBox"
        Me.DbSpreadsheetTextBox.Size = New System.Drawing.Size(654, 23)
        Me.DbSpreadsheetTextBox.TabIndex = 10
        '
        'ExcelBrowseButton
        '
        Me.ExcelBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelBrowseButton.Location = New System.Drawing.Point(766, 136)
        Me.ExcelBrowseButton.Name = "ExcelBrowseButton"
        Me.ExcelBrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.ExcelBrowseButton.TabIndex = 2
        Me.ExcelBrowseButton.Text = "Browse..."
        Me.ExcelBrowseButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 77)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Spreadsheet (previously loaded into FUTURES database)"
        '
        'CalculationNameTextBox
        '
        Me.CalculationNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CalculationNameTextBox.Location = New System.Drawing.Point(106, 5)
        Me.CalculationNameTextBox.Name = "CalculationNameTextBox"
        Me.CalculationNameTextBox.Size = New System.Drawing.Size(735, 23)
        Me.CalculationNameTextBox.TabIndex = 6
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(106, 31)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(735, 80)
        Me.DescriptionTextBox.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Description:"
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.SdgvWriteInput)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(885, 458)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Write Data To Excel Cells"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SdgvWriteInput
        '
        Me.SdgvWriteInput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SdgvWriteInput.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SdgvWriteInput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SdgvWriteInput.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameOfInput, Me.RangeOfInput, Me.TypeOfInput, Me.Entity, Me.Value, Me.Remarks})
        Me.SdgvWriteInput.ContextMenuStrip = Me.ContextMenuStrip1
        Me.SdgvWriteInput.IsBuiltInContextMenuEnabled = False
        Me.SdgvWriteInput.Location = New System.Drawing.Point(9, 6)
        Me.SdgvWriteInput.Name = "SdgvWriteInput"
        Me.SdgvWriteInput.Size = New System.Drawing.Size(867, 437)
        Me.SdgvWriteInput.TabIndex = 30
        '
        'NameOfInput
        '
        Me.NameOfInput.HeaderText = "Name"
        Me.NameOfInput.Name = "NameOfInput"
        '
        'RangeOfInput
        '
        Me.RangeOfInput.BrowseButtonType = FUTURE.DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseExcelRange
        Me.RangeOfInput.HeaderText = "Excel Range"
        Me.RangeOfInput.Name = "RangeOfInput"
        Me.RangeOfInput.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RangeOfInput.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'TypeOfInput
        '
        Me.TypeOfInput.HeaderText = "Type"
        Me.TypeOfInput.Name = "TypeOfInput"
        '
        'Entity
        '
        Me.Entity.HeaderText = "Well, Node, Reservoir or Field"
        Me.Entity.Name = "Entity"
        '
        'Value
        '
        Me.Value.HeaderText = "Value (for Constants)"
        Me.Value.Name = "Value"
        '
        'Remarks
        '
        Me.Remarks.HeaderText = "Remarks"
        Me.Remarks.Name = "Remarks"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.AddItemToolStripMenuItem, Me.DeleteItemsToolStripMenuItem, Me.ToolStripSeparator3})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(151, 60)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(147, 6)
        '
        'AddItemToolStripMenuItem
        '
        Me.AddItemToolStripMenuItem.Name = "AddItemToolStripMenuItem"
        Me.AddItemToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.AddItemToolStripMenuItem.Text = "Add New Item"
        '
        'DeleteItemsToolStripMenuItem
        '
        Me.DeleteItemsToolStripMenuItem.Name = "DeleteItemsToolStripMenuItem"
        Me.DeleteItemsToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.DeleteItemsToolStripMenuItem.Text = "Delete Item(s)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(147, 6)
        '
        'TabPage3
        '
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.Controls.Add(Me.SdgvReadOutput)
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(885, 458)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Read Data From Excel Cells"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'SdgvReadOutput
        '
        Me.SdgvReadOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SdgvReadOutput.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SdgvReadOutput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SdgvReadOutput.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameOfOutput, Me.RangeOfOutput, Me.TypeOfOutput, Me.RemarksForOutput})
        Me.SdgvReadOutput.ContextMenuStrip = Me.ContextMenuStrip1
        Me.SdgvReadOutput.IsBuiltInContextMenuEnabled = False
        Me.SdgvReadOutput.Location = New System.Drawing.Point(9, 11)
        Me.SdgvReadOutput.Name = "SdgvReadOutput"
        Me.SdgvReadOutput.Size = New System.Drawing.Size(867, 437)
        Me.SdgvReadOutput.TabIndex = 31
        '
        'NameOfOutput
        '
        Me.NameOfOutput.HeaderText = "Name"
        Me.NameOfOutput.Name = "NameOfOutput"
        '
        'RangeOfOutput
        '
        Me.RangeOfOutput.BrowseButtonType = FUTURE.DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseExcelRange
        Me.RangeOfOutput.HeaderText = "Excel Range"
        Me.RangeOfOutput.Name = "RangeOfOutput"
        Me.RangeOfOutput.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RangeOfOutput.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'TypeOfOutput
        '
        Me.TypeOfOutput.HeaderText = "Type"
        Me.TypeOfOutput.Name = "TypeOfOutput"
        '
        'RemarksForOutput
        '
        Me.RemarksForOutput.HeaderText = "Remarks"
        Me.RemarksForOutput.Name = "RemarksForOutput"
        '
        'EditSpreadsheetCalculationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(896, 554)
        Me.Controls.Add(Me.TabControl1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "EditSpreadsheetCalculationForm"
        Me.Controls.SetChildIndex(Me.TabControl1, 0)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.DateOrientationGroupBox.ResumeLayout(False)
        Me.SuccessiveGroupBox.ResumeLayout(False)
        Me.DateInputGroupBox.ResumeLayout(False)
        Me.DateInputGroupBox.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.SdgvWriteInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.SdgvReadOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ExcelBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CalculationNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DbSpreadsheetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents SuccessiveGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SuccessiveRowsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OriginalCellsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DateInputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UcDateIntervalStep1 As FUTURE.ucDateIntervalStep
    Friend WithEvents EveryReportStepOption As System.Windows.Forms.RadioButton
    Friend WithEvents SpecifyDatesOption As System.Windows.Forms.RadioButton
    Friend WithEvents DatesFromSpreadsheetOption As System.Windows.Forms.RadioButton
    Friend WithEvents DateOrientationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DatesInA_RowRadioBox As System.Windows.Forms.RadioButton
    Friend WithEvents DatesInA_ColumnRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SdgvWriteInput As FUTURE.EvvezoDataGridView
    Friend WithEvents InputName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameOfInputColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RangeOfInputColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeOfInputColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents SdgvReadOutput As FUTURE.EvvezoDataGridView
    Friend WithEvents SaveToFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SpreadsheetDatesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameOfInput As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RangeOfInput As FUTURE.DataGridViewTextBoxBrowseColumn
    Friend WithEvents TypeOfInput As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Entity As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Remarks As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameOfOutput As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RangeOfOutput As FUTURE.DataGridViewTextBoxBrowseColumn
    Friend WithEvents TypeOfOutput As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents RemarksForOutput As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatesRangeBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteItemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

End Class
