<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoadEntityPropsFromExcel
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
        Me.SourceGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExcelFileLabel = New System.Windows.Forms.Label()
        Me.ExcelFileTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseFileButton = New System.Windows.Forms.Button()
        Me.ExcelRangeLabel = New System.Windows.Forms.Label()
        Me.ExcelRangeTextBox = New System.Windows.Forms.TextBox()
        Me.SelectRangeButton = New System.Windows.Forms.Button()
        Me.HeadersCheckBox = New System.Windows.Forms.CheckBox()
        Me.DestinationGroupBox = New System.Windows.Forms.GroupBox()
        Me.EntityTypeLabel = New System.Windows.Forms.Label()
        Me.EntityTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.MetricCheckBox = New System.Windows.Forms.CheckBox()
        Me.SingleScenarioRadioButton = New System.Windows.Forms.RadioButton()
        Me.ScenarioComboBox = New System.Windows.Forms.ComboBox()
        Me.AllScenariosRadioButton = New System.Windows.Forms.RadioButton()
        Me.ScenariosInDataRadioButton = New System.Windows.Forms.RadioButton()
        Me.PreviewDataGridView = New System.Windows.Forms.DataGridView()
        Me.MappingsDataGridView = New System.Windows.Forms.DataGridView()
        Me.SourceColumnColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PropertyColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LoadTemplateButton = New System.Windows.Forms.Button()
        Me.SaveTemplateButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.SourceGroupBox.SuspendLayout()
        Me.DestinationGroupBox.SuspendLayout()
        CType(Me.PreviewDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MappingsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SourceGroupBox
        '
        Me.SourceGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceGroupBox.Controls.Add(Me.ExcelFileLabel)
        Me.SourceGroupBox.Controls.Add(Me.ExcelFileTextBox)
        Me.SourceGroupBox.Controls.Add(Me.BrowseFileButton)
        Me.SourceGroupBox.Controls.Add(Me.ExcelRangeLabel)
        Me.SourceGroupBox.Controls.Add(Me.ExcelRangeTextBox)
        Me.SourceGroupBox.Controls.Add(Me.SelectRangeButton)
        Me.SourceGroupBox.Controls.Add(Me.HeadersCheckBox)
        Me.SourceGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.SourceGroupBox.Name = "SourceGroupBox"
        Me.SourceGroupBox.Size = New System.Drawing.Size(860, 110)
        Me.SourceGroupBox.TabIndex = 0
        Me.SourceGroupBox.TabStop = False
        Me.SourceGroupBox.Text = "Excel data"
        '
        'ExcelFileLabel
        '
        Me.ExcelFileLabel.AutoSize = True
        Me.ExcelFileLabel.Location = New System.Drawing.Point(10, 25)
        Me.ExcelFileLabel.Name = "ExcelFileLabel"
        Me.ExcelFileLabel.Text = "Workbook"
        '
        'ExcelFileTextBox
        '
        Me.ExcelFileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelFileTextBox.Location = New System.Drawing.Point(100, 22)
        Me.ExcelFileTextBox.Name = "ExcelFileTextBox"
        Me.ExcelFileTextBox.Size = New System.Drawing.Size(650, 23)
        Me.ExcelFileTextBox.TabIndex = 1
        '
        'BrowseFileButton
        '
        Me.BrowseFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseFileButton.Location = New System.Drawing.Point(760, 20)
        Me.BrowseFileButton.Name = "BrowseFileButton"
        Me.BrowseFileButton.Size = New System.Drawing.Size(90, 27)
        Me.BrowseFileButton.TabIndex = 2
        Me.BrowseFileButton.Text = "Browse..."
        '
        'ExcelRangeLabel
        '
        Me.ExcelRangeLabel.AutoSize = True
        Me.ExcelRangeLabel.Location = New System.Drawing.Point(10, 55)
        Me.ExcelRangeLabel.Name = "ExcelRangeLabel"
        Me.ExcelRangeLabel.Text = "Range"
        '
        'ExcelRangeTextBox
        '
        Me.ExcelRangeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelRangeTextBox.Location = New System.Drawing.Point(100, 52)
        Me.ExcelRangeTextBox.Name = "ExcelRangeTextBox"
        Me.ExcelRangeTextBox.Size = New System.Drawing.Size(650, 23)
        Me.ExcelRangeTextBox.TabIndex = 3
        '
        'SelectRangeButton
        '
        Me.SelectRangeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectRangeButton.Location = New System.Drawing.Point(760, 50)
        Me.SelectRangeButton.Name = "SelectRangeButton"
        Me.SelectRangeButton.Size = New System.Drawing.Size(90, 27)
        Me.SelectRangeButton.TabIndex = 4
        Me.SelectRangeButton.Text = "Select..."
        '
        'HeadersCheckBox
        '
        Me.HeadersCheckBox.AutoSize = True
        Me.HeadersCheckBox.Location = New System.Drawing.Point(100, 82)
        Me.HeadersCheckBox.Name = "HeadersCheckBox"
        Me.HeadersCheckBox.TabIndex = 5
        Me.HeadersCheckBox.Text = "First row of the range holds column headers"
        '
        'DestinationGroupBox
        '
        Me.DestinationGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationGroupBox.Controls.Add(Me.EntityTypeLabel)
        Me.DestinationGroupBox.Controls.Add(Me.EntityTypeComboBox)
        Me.DestinationGroupBox.Controls.Add(Me.MetricCheckBox)
        Me.DestinationGroupBox.Controls.Add(Me.SingleScenarioRadioButton)
        Me.DestinationGroupBox.Controls.Add(Me.ScenarioComboBox)
        Me.DestinationGroupBox.Controls.Add(Me.AllScenariosRadioButton)
        Me.DestinationGroupBox.Controls.Add(Me.ScenariosInDataRadioButton)
        Me.DestinationGroupBox.Location = New System.Drawing.Point(12, 128)
        Me.DestinationGroupBox.Name = "DestinationGroupBox"
        Me.DestinationGroupBox.Size = New System.Drawing.Size(860, 110)
        Me.DestinationGroupBox.TabIndex = 6
        Me.DestinationGroupBox.TabStop = False
        Me.DestinationGroupBox.Text = "Properties to load"
        '
        'EntityTypeLabel
        '
        Me.EntityTypeLabel.AutoSize = True
        Me.EntityTypeLabel.Location = New System.Drawing.Point(10, 25)
        Me.EntityTypeLabel.Name = "EntityTypeLabel"
        Me.EntityTypeLabel.Text = "Entity type"
        '
        'EntityTypeComboBox
        '
        Me.EntityTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EntityTypeComboBox.Location = New System.Drawing.Point(100, 22)
        Me.EntityTypeComboBox.Name = "EntityTypeComboBox"
        Me.EntityTypeComboBox.Size = New System.Drawing.Size(200, 23)
        Me.EntityTypeComboBox.TabIndex = 7
        '
        'MetricCheckBox
        '
        Me.MetricCheckBox.AutoSize = True
        Me.MetricCheckBox.Location = New System.Drawing.Point(320, 24)
        Me.MetricCheckBox.Name = "MetricCheckBox"
        Me.MetricCheckBox.TabIndex = 8
        Me.MetricCheckBox.Text = "Data in metric units"
        '
        'SingleScenarioRadioButton
        '
        Me.SingleScenarioRadioButton.AutoSize = True
        Me.SingleScenarioRadioButton.Location = New System.Drawing.Point(100, 55)
        Me.SingleScenarioRadioButton.Name = "SingleScenarioRadioButton"
        Me.SingleScenarioRadioButton.TabIndex = 9
        Me.SingleScenarioRadioButton.Text = "Apply to scenario"
        '
        'ScenarioComboBox
        '
        Me.ScenarioComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScenarioComboBox.Location = New System.Drawing.Point(240, 53)
        Me.ScenarioComboBox.Name = "ScenarioComboBox"
        Me.ScenarioComboBox.Size = New System.Drawing.Size(200, 23)
        Me.ScenarioComboBox.TabIndex = 10
        '
        'AllScenariosRadioButton
        '
        Me.AllScenariosRadioButton.AutoSize = True
        Me.AllScenariosRadioButton.Location = New System.Drawing.Point(100, 82)
        Me.AllScenariosRadioButton.Name = "AllScenariosRadioButton"
        Me.AllScenariosRadioButton.TabIndex = 11
        Me.AllScenariosRadioButton.Text = "Apply to all scenarios"
        '
        'ScenariosInDataRadioButton
        '
        Me.ScenariosInDataRadioButton.AutoSize = True
        Me.ScenariosInDataRadioButton.Location = New System.Drawing.Point(320, 82)
        Me.ScenariosInDataRadioButton.Name = "ScenariosInDataRadioButton"
        Me.ScenariosInDataRadioButton.TabIndex = 12
        Me.ScenariosInDataRadioButton.Text = "Apply to the scenarios named in the data"
        '
        'PreviewDataGridView
        '
        Me.PreviewDataGridView.AllowUserToAddRows = False
        Me.PreviewDataGridView.AllowUserToDeleteRows = False
        Me.PreviewDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewDataGridView.Location = New System.Drawing.Point(12, 244)
        Me.PreviewDataGridView.Name = "PreviewDataGridView"
        Me.PreviewDataGridView.ReadOnly = True
        Me.PreviewDataGridView.Size = New System.Drawing.Size(520, 300)
        Me.PreviewDataGridView.TabIndex = 13
        '
        'MappingsDataGridView
        '
        Me.MappingsDataGridView.AllowUserToAddRows = False
        Me.MappingsDataGridView.AllowUserToDeleteRows = False
        Me.MappingsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MappingsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceColumnColumn, Me.PropertyColumn})
        Me.MappingsDataGridView.Location = New System.Drawing.Point(542, 244)
        Me.MappingsDataGridView.Name = "MappingsDataGridView"
        Me.MappingsDataGridView.RowHeadersVisible = False
        Me.MappingsDataGridView.Size = New System.Drawing.Size(330, 300)
        Me.MappingsDataGridView.TabIndex = 14
        '
        'SourceColumnColumn
        '
        Me.SourceColumnColumn.DataPropertyName = "SourceColumnName"
        Me.SourceColumnColumn.HeaderText = "Column"
        Me.SourceColumnColumn.Name = "SourceColumnColumn"
        Me.SourceColumnColumn.ReadOnly = True
        '
        'PropertyColumn
        '
        Me.PropertyColumn.DataPropertyName = "PropertyInfo"
        Me.PropertyColumn.HeaderText = "Property"
        Me.PropertyColumn.Name = "PropertyColumn"
        '
        'LoadTemplateButton
        '
        Me.LoadTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LoadTemplateButton.Location = New System.Drawing.Point(12, 556)
        Me.LoadTemplateButton.Name = "LoadTemplateButton"
        Me.LoadTemplateButton.Size = New System.Drawing.Size(120, 31)
        Me.LoadTemplateButton.TabIndex = 15
        Me.LoadTemplateButton.Text = "Load Template..."
        '
        'SaveTemplateButton
        '
        Me.SaveTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveTemplateButton.Location = New System.Drawing.Point(142, 556)
        Me.SaveTemplateButton.Name = "SaveTemplateButton"
        Me.SaveTemplateButton.Size = New System.Drawing.Size(120, 31)
        Me.SaveTemplateButton.TabIndex = 16
        Me.SaveTemplateButton.Text = "Save Template..."
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(666, 556)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(98, 31)
        Me.OKButton.TabIndex = 17
        Me.OKButton.Text = "Load"
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(774, 556)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 18
        Me.CancelButton_Renamed.Text = "Cancel"
        '
        'LoadEntityPropsFromExcel
        '
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(884, 599)
        Me.Controls.Add(Me.SourceGroupBox)
        Me.Controls.Add(Me.DestinationGroupBox)
        Me.Controls.Add(Me.PreviewDataGridView)
        Me.Controls.Add(Me.MappingsDataGridView)
        Me.Controls.Add(Me.LoadTemplateButton)
        Me.Controls.Add(Me.SaveTemplateButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Name = "LoadEntityPropsFromExcel"
        Me.Text = "Load Entity Properties from Excel"
        Me.SourceGroupBox.ResumeLayout(False)
        Me.SourceGroupBox.PerformLayout()
        Me.DestinationGroupBox.ResumeLayout(False)
        Me.DestinationGroupBox.PerformLayout()
        CType(Me.PreviewDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MappingsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SourceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExcelFileLabel As System.Windows.Forms.Label
    Friend WithEvents ExcelFileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFileButton As System.Windows.Forms.Button
    Friend WithEvents ExcelRangeLabel As System.Windows.Forms.Label
    Friend WithEvents ExcelRangeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectRangeButton As System.Windows.Forms.Button
    Friend WithEvents HeadersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DestinationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents EntityTypeLabel As System.Windows.Forms.Label
    Friend WithEvents EntityTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MetricCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SingleScenarioRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScenarioComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AllScenariosRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScenariosInDataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PreviewDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents MappingsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SourceColumnColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PropertyColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents LoadTemplateButton As System.Windows.Forms.Button
    Friend WithEvents SaveTemplateButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton_Renamed As System.Windows.Forms.Button
End Class
