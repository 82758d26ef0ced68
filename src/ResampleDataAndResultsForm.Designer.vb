Partial Class ResampleDataAndResultsForm
    Inherits FutureBaseModalForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DateDatebaseLabel = New System.Windows.Forms.Label()
        Me.DateRunLabel = New System.Windows.Forms.Label()
        Me.UseDateFromSpectrePanel = New System.Windows.Forms.Panel()
        Me.DateModelBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.DateDBBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.DateEntityListTable = New EvvezoListTable()
        Me.DateEntityListLabel = New System.Windows.Forms.Label()
        Me.NoResamplingOption = New System.Windows.Forms.RadioButton()
        Me.SaveToExcelButton = New System.Windows.Forms.Button()
        Me.SpecifyDatesOption = New System.Windows.Forms.RadioButton()
        Me.DatesFromSpectreOption = New System.Windows.Forms.RadioButton()
        Me.DateInputGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.UcDateIntervalStep1 = New FUTURE.ucDateIntervalStep()
        Me.UseHistoricalsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WaterMultComboBox = New System.Windows.Forms.ComboBox()
        Me.GasMultComboBox = New System.Windows.Forms.ComboBox()
        Me.OilMultComboBox = New System.Windows.Forms.ComboBox()
        Me.OptionMetricUnits = New System.Windows.Forms.RadioButton()
        Me.OptionFieldUnits = New System.Windows.Forms.RadioButton()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.EntityListLabel = New System.Windows.Forms.Label()
        Me.RunNameLabel = New System.Windows.Forms.Label()
        Me.DatabaseLabel = New System.Windows.Forms.Label()
        Me.DataSourceGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DatabaseBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.EntitiesListTable = New FUTURE.EvvezoFilteredSelectionEntities()
        Me.forecastsDropDown = New Syncfusion.WinForms.ListView.SfComboBox()
        Me.selectForecastLabel = New System.Windows.Forms.Label()
        Me.ModelBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WellInfoSrcBrowse = New EvvezoDropdownBrowseMRU()
        Me.WellInfoModelLabel = New System.Windows.Forms.Label()
        Me.WellInformationCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DatesInRowsOptions = New System.Windows.Forms.RadioButton()
        Me.DatesInColumnsOption = New System.Windows.Forms.RadioButton()
        Me.ParametersFrame = New System.Windows.Forms.GroupBox()
        Me.ForReImportOption = New System.Windows.Forms.RadioButton()
        Me.CumulativesOption = New System.Windows.Forms.RadioButton()
        Me.RatesOption = New System.Windows.Forms.RadioButton()
        Me.IncludeAllOption = New System.Windows.Forms.RadioButton()
        Me.PreviewButton = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.UseDateFromSpectrePanel.SuspendLayout()
        CType(Me.DateEntityListTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DateInputGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.DataSourceGroupBox.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.forecastsDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ParametersFrame.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DateDatebaseLabel
        '
        Me.DateDatebaseLabel.AutoSize = True
        Me.DateDatebaseLabel.Location = New System.Drawing.Point(22, 15)
        Me.DateDatebaseLabel.Name = "DateDatebaseLabel"
        Me.DateDatebaseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateDatebaseLabel.Size = New System.Drawing.Size(58, 15)
        Me.DateDatebaseLabel.TabIndex = 15
        Me.DateDatebaseLabel.Text = "Database:"
        '
        'DateRunLabel
        '
        Me.DateRunLabel.AutoSize = True
        Me.DateRunLabel.Enabled = False
        Me.DateRunLabel.Location = New System.Drawing.Point(6, 41)
        Me.DateRunLabel.Name = "DateRunLabel"
        Me.DateRunLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateRunLabel.Size = New System.Drawing.Size(75, 15)
        Me.DateRunLabel.TabIndex = 10
        Me.DateRunLabel.Text = "Run/Spectre:"
        '
        'UseDateFromSpectrePanel
        '
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateModelBrowseControl)
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateDBBrowseControl)
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateEntityListTable)
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateDatebaseLabel)
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateRunLabel)
        Me.UseDateFromSpectrePanel.Controls.Add(Me.DateEntityListLabel)
        Me.UseDateFromSpectrePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UseDateFromSpectrePanel.Location = New System.Drawing.Point(23, 63)
        Me.UseDateFromSpectrePanel.Margin = New System.Windows.Forms.Padding(23, 3, 3, 3)
        Me.UseDateFromSpectrePanel.Name = "UseDateFromSpectrePanel"
        Me.UseDateFromSpectrePanel.Size = New System.Drawing.Size(871, 171)
        Me.UseDateFromSpectrePanel.TabIndex = 41
        '
        'DateModelBrowseControl
        '
        Me.DateModelBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateModelBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.DateModelBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DateModelBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DateModelBrowseControl.FileDialogTitle = "Open"
        Me.DateModelBrowseControl.Location = New System.Drawing.Point(86, 37)
        Me.DateModelBrowseControl.Name = "DateModelBrowseControl"
        Me.DateModelBrowseControl.ShowDBBackupFolder = False
        Me.DateModelBrowseControl.Size = New System.Drawing.Size(770, 24)
        Me.DateModelBrowseControl.TabIndex = 26
        '
        'DateDBBrowseControl
        '
        Me.DateDBBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateDBBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.DateDBBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DateDBBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DateDBBrowseControl.FileDialogTitle = "Open"
        Me.DateDBBrowseControl.Location = New System.Drawing.Point(86, 11)
        Me.DateDBBrowseControl.Name = "DateDBBrowseControl"
        Me.DateDBBrowseControl.ShowDBBackupFolder = False
        Me.DateDBBrowseControl.Size = New System.Drawing.Size(770, 24)
        Me.DateDBBrowseControl.TabIndex = 25
        '
        'DateEntityListTable
        '
        Me.DateEntityListTable.AllowUserToAddRows = False
        Me.DateEntityListTable.AllowUserToDeleteRows = False
        Me.DateEntityListTable.AllowUserToResizeRows = False
        Me.DateEntityListTable.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateEntityListTable.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DateEntityListTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DateEntityListTable.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DateEntityListTable.IsBuiltInContextMenuEnabled = False
        Me.DateEntityListTable.Location = New System.Drawing.Point(86, 66)
        Me.DateEntityListTable.MultiSelect = False
        Me.DateEntityListTable.Name = "DateEntityListTable"
        Me.DateEntityListTable.ReadOnly = True
        Me.DateEntityListTable.RowHeadersVisible = False
        Me.DateEntityListTable.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DateEntityListTable.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DateEntityListTable.Size = New System.Drawing.Size(685, 121)
        Me.DateEntityListTable.TabIndex = 24
        '
        'DateEntityListLabel
        '
        Me.DateEntityListLabel.Enabled = False
        Me.DateEntityListLabel.Location = New System.Drawing.Point(7, 66)
        Me.DateEntityListLabel.MaximumSize = New System.Drawing.Size(70, 0)
        Me.DateEntityListLabel.Name = "DateEntityListLabel"
        Me.DateEntityListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateEntityListLabel.Size = New System.Drawing.Size(70, 72)
        Me.DateEntityListLabel.TabIndex = 11
        Me.DateEntityListLabel.Text = "Entity name with required dates:"
        Me.DateEntityListLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NoResamplingOption
        '
        Me.NoResamplingOption.AutoSize = True
        Me.NoResamplingOption.Checked = True
        Me.NoResamplingOption.Location = New System.Drawing.Point(3, 3)
        Me.NoResamplingOption.Name = "NoResamplingOption"
        Me.NoResamplingOption.Size = New System.Drawing.Size(103, 19)
        Me.NoResamplingOption.TabIndex = 3
        Me.NoResamplingOption.TabStop = True
        Me.NoResamplingOption.Text = "No resampling"
        '
        'SaveToExcelButton
        '
        Me.SaveToExcelButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.SaveToExcelButton.AutoSize = True
        Me.SaveToExcelButton.Location = New System.Drawing.Point(423, 906)
        Me.SaveToExcelButton.Name = "SaveToExcelButton"
        Me.SaveToExcelButton.Size = New System.Drawing.Size(100, 25)
        Me.SaveToExcelButton.TabIndex = 56
        Me.SaveToExcelButton.Text = "Save To Excel ..."
        '
        'SpecifyDatesOption
        '
        Me.SpecifyDatesOption.AutoSize = True
        Me.SpecifyDatesOption.Location = New System.Drawing.Point(3, 250)
        Me.SpecifyDatesOption.Margin = New System.Windows.Forms.Padding(3, 13, 3, 3)
        Me.SpecifyDatesOption.Name = "SpecifyDatesOption"
        Me.SpecifyDatesOption.Size = New System.Drawing.Size(94, 19)
        Me.SpecifyDatesOption.TabIndex = 2
        Me.SpecifyDatesOption.Text = "Specify dates"
        '
        'DatesFromSpectreOption
        '
        Me.DatesFromSpectreOption.AutoSize = True
        Me.DatesFromSpectreOption.Location = New System.Drawing.Point(3, 38)
        Me.DatesFromSpectreOption.Margin = New System.Windows.Forms.Padding(3, 13, 3, 3)
        Me.DatesFromSpectreOption.MinimumSize = New System.Drawing.Size(500, 0)
        Me.DatesFromSpectreOption.Name = "DatesFromSpectreOption"
        Me.DatesFromSpectreOption.Size = New System.Drawing.Size(500, 19)
        Me.DatesFromSpectreOption.TabIndex = 0
        Me.DatesFromSpectreOption.Text = "Use dates from Run/Spectre"
        '
        'DateInputGroupBox
        '
        Me.DateInputGroupBox.Controls.Add(Me.Panel1)
        Me.DateInputGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateInputGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.DateInputGroupBox.Name = "DateInputGroupBox"
        Me.DateInputGroupBox.Size = New System.Drawing.Size(920, 303)
        Me.DateInputGroupBox.TabIndex = 55
        Me.DateInputGroupBox.TabStop = False
        Me.DateInputGroupBox.Text = "Resampling Options"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(914, 281)
        Me.Panel1.TabIndex = 48
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.Controls.Add(Me.UcDateIntervalStep1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.SpecifyDatesOption, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UseDateFromSpectrePanel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DatesFromSpectreOption, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NoResamplingOption, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(897, 417)
        Me.TableLayoutPanel1.TabIndex = 47
        '
        'UcDateIntervalStep1
        '
        Me.UcDateIntervalStep1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcDateIntervalStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcDateIntervalStep1.Location = New System.Drawing.Point(23, 275)
        Me.UcDateIntervalStep1.Margin = New System.Windows.Forms.Padding(23, 3, 100, 3)
        Me.UcDateIntervalStep1.Name = "UcDateIntervalStep1"
        Me.UcDateIntervalStep1.Size = New System.Drawing.Size(774, 139)
        Me.UcDateIntervalStep1.TabIndex = 45
        '
        'UseHistoricalsCheckBox
        '
        Me.UseHistoricalsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseHistoricalsCheckBox.Location = New System.Drawing.Point(12, 895)
        Me.UseHistoricalsCheckBox.Name = "UseHistoricalsCheckBox"
        Me.UseHistoricalsCheckBox.Size = New System.Drawing.Size(185, 49)
        Me.UseHistoricalsCheckBox.TabIndex = 43
        Me.UseHistoricalsCheckBox.Text = "Use Historical data for dates prior to start of forecast"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.WaterMultComboBox)
        Me.Frame2.Controls.Add(Me.GasMultComboBox)
        Me.Frame2.Controls.Add(Me.OilMultComboBox)
        Me.Frame2.Controls.Add(Me.OptionMetricUnits)
        Me.Frame2.Controls.Add(Me.OptionFieldUnits)
        Me.Frame2.Location = New System.Drawing.Point(676, 11)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(230, 143)
        Me.Frame2.TabIndex = 54
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Units System for Output"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 15)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Water multiplier"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 15)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Gas multiplier"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 15)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Oil multiplier"
        '
        'WaterMultComboBox
        '
        Me.WaterMultComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaterMultComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WaterMultComboBox.FormattingEnabled = True
        Me.WaterMultComboBox.Location = New System.Drawing.Point(115, 111)
        Me.WaterMultComboBox.Name = "WaterMultComboBox"
        Me.WaterMultComboBox.Size = New System.Drawing.Size(109, 23)
        Me.WaterMultComboBox.TabIndex = 43
        '
        'GasMultComboBox
        '
        Me.GasMultComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GasMultComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GasMultComboBox.FormattingEnabled = True
        Me.GasMultComboBox.Location = New System.Drawing.Point(115, 83)
        Me.GasMultComboBox.Name = "GasMultComboBox"
        Me.GasMultComboBox.Size = New System.Drawing.Size(109, 23)
        Me.GasMultComboBox.TabIndex = 42
        '
        'OilMultComboBox
        '
        Me.OilMultComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OilMultComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OilMultComboBox.FormattingEnabled = True
        Me.OilMultComboBox.Location = New System.Drawing.Point(115, 55)
        Me.OilMultComboBox.Name = "OilMultComboBox"
        Me.OilMultComboBox.Size = New System.Drawing.Size(109, 23)
        Me.OilMultComboBox.TabIndex = 41
        '
        'OptionMetricUnits
        '
        Me.OptionMetricUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptionMetricUnits.Location = New System.Drawing.Point(115, 19)
        Me.OptionMetricUnits.Name = "OptionMetricUnits"
        Me.OptionMetricUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionMetricUnits.Size = New System.Drawing.Size(81, 36)
        Me.OptionMetricUnits.TabIndex = 40
        Me.OptionMetricUnits.TabStop = True
        Me.OptionMetricUnits.Text = "Metric" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(sm³, sm³)"
        '
        'OptionFieldUnits
        '
        Me.OptionFieldUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptionFieldUnits.Checked = True
        Me.OptionFieldUnits.Location = New System.Drawing.Point(17, 19)
        Me.OptionFieldUnits.Name = "OptionFieldUnits"
        Me.OptionFieldUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionFieldUnits.Size = New System.Drawing.Size(76, 36)
        Me.OptionFieldUnits.TabIndex = 39
        Me.OptionFieldUnits.TabStop = True
        Me.OptionFieldUnits.Text = "Field" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(stb, scf)"
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelButton_Renamed.AutoSize = True
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(529, 906)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(100, 25)
        Me.CancelButton_Renamed.TabIndex = 44
        Me.CancelButton_Renamed.Text = "Close"
        '
        'EntityListLabel
        '
        Me.EntityListLabel.Enabled = False
        Me.EntityListLabel.Location = New System.Drawing.Point(12, 101)
        Me.EntityListLabel.Name = "EntityListLabel"
        Me.EntityListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EntityListLabel.Size = New System.Drawing.Size(89, 141)
        Me.EntityListLabel.TabIndex = 48
        Me.EntityListLabel.Text = "Choose Entities:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Use 'Ctrl' " &
    "and mouse for multiple selection)"
        Me.EntityListLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RunNameLabel
        '
        Me.RunNameLabel.AutoSize = True
        Me.RunNameLabel.Enabled = False
        Me.RunNameLabel.Location = New System.Drawing.Point(13, 35)
        Me.RunNameLabel.Name = "RunNameLabel"
        Me.RunNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunNameLabel.Size = New System.Drawing.Size(88, 15)
        Me.RunNameLabel.TabIndex = 47
        Me.RunNameLabel.Text = "Model/Spectre:"
        '
        'DatabaseLabel
        '
        Me.DatabaseLabel.AutoSize = True
        Me.DatabaseLabel.Location = New System.Drawing.Point(43, 9)
        Me.DatabaseLabel.Name = "DatabaseLabel"
        Me.DatabaseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatabaseLabel.Size = New System.Drawing.Size(58, 15)
        Me.DatabaseLabel.TabIndex = 46
        Me.DatabaseLabel.Text = "Database:"
        '
        'DataSourceGroupBox
        '
        Me.DataSourceGroupBox.Controls.Add(Me.Panel2)
        Me.DataSourceGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataSourceGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.DataSourceGroupBox.MinimumSize = New System.Drawing.Size(653, 166)
        Me.DataSourceGroupBox.Name = "DataSourceGroupBox"
        Me.DataSourceGroupBox.Size = New System.Drawing.Size(920, 380)
        Me.DataSourceGroupBox.TabIndex = 59
        Me.DataSourceGroupBox.TabStop = False
        Me.DataSourceGroupBox.Text = "Data Source for Resampling"
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.DatabaseBrowseControl)
        Me.Panel2.Controls.Add(Me.EntityListLabel)
        Me.Panel2.Controls.Add(Me.EntitiesListTable)
        Me.Panel2.Controls.Add(Me.forecastsDropDown)
        Me.Panel2.Controls.Add(Me.selectForecastLabel)
        Me.Panel2.Controls.Add(Me.ModelBrowseControl)
        Me.Panel2.Controls.Add(Me.RunNameLabel)
        Me.Panel2.Controls.Add(Me.DatabaseLabel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 19)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(914, 358)
        Me.Panel2.TabIndex = 62
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = "Open"
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(109, 5)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.ShowDBBackupFolder = False
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(770, 24)
        Me.DatabaseBrowseControl.TabIndex = 60
        '
        'EntitiesListTable
        '
        Me.EntitiesListTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntitiesListTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EntitiesListTable.Location = New System.Drawing.Point(109, 94)
        Me.EntitiesListTable.MinimumSize = New System.Drawing.Size(450, 250)
        Me.EntitiesListTable.Name = "EntitiesListTable"
        Me.EntitiesListTable.Size = New System.Drawing.Size(685, 261)
        Me.EntitiesListTable.TabIndex = 59
        '
        'forecastsDropDown
        '
        Me.forecastsDropDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.forecastsDropDown.ComboBoxMode = Syncfusion.WinForms.ListView.Enums.ComboBoxMode.MultiSelection
        Me.forecastsDropDown.DropDownPosition = Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment.BottomLeft
        Me.forecastsDropDown.Location = New System.Drawing.Point(109, 65)
        Me.forecastsDropDown.Name = "forecastsDropDown"
        Me.forecastsDropDown.Size = New System.Drawing.Size(685, 23)
        Me.forecastsDropDown.Style.TokenStyle.CloseButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.forecastsDropDown.TabIndex = 57
        Me.forecastsDropDown.TabStop = False
        '
        'selectForecastLabel
        '
        Me.selectForecastLabel.AutoSize = True
        Me.selectForecastLabel.Enabled = False
        Me.selectForecastLabel.Location = New System.Drawing.Point(42, 63)
        Me.selectForecastLabel.Name = "selectForecastLabel"
        Me.selectForecastLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.selectForecastLabel.Size = New System.Drawing.Size(59, 15)
        Me.selectForecastLabel.TabIndex = 58
        Me.selectForecastLabel.Text = "Forecasts:"
        '
        'ModelBrowseControl
        '
        Me.ModelBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModelBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.ModelBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.ModelBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.ModelBrowseControl.FileDialogTitle = "Open"
        Me.ModelBrowseControl.Location = New System.Drawing.Point(109, 35)
        Me.ModelBrowseControl.Name = "ModelBrowseControl"
        Me.ModelBrowseControl.ShowDBBackupFolder = False
        Me.ModelBrowseControl.Size = New System.Drawing.Size(770, 24)
        Me.ModelBrowseControl.TabIndex = 61
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.WellInfoSrcBrowse)
        Me.GroupBox1.Controls.Add(Me.WellInfoModelLabel)
        Me.GroupBox1.Controls.Add(Me.WellInformationCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.DatesInRowsOptions)
        Me.GroupBox1.Controls.Add(Me.DatesInColumnsOption)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(476, 143)
        Me.GroupBox1.TabIndex = 60
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Data for Output"
        '
        'WellInfoSrcBrowse
        '
        Me.WellInfoSrcBrowse.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.WellInfoSrcBrowse.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.WellInfoSrcBrowse.FileBrowserMode = ftrBrowserMode.Open
        Me.WellInfoSrcBrowse.FileDialogTitle = "Open"
        Me.WellInfoSrcBrowse.Location = New System.Drawing.Point(76, 111)
        Me.WellInfoSrcBrowse.Name = "WellInfoSrcBrowse"
        Me.WellInfoSrcBrowse.ShowDBBackupFolder = False
        Me.WellInfoSrcBrowse.Size = New System.Drawing.Size(301, 24)
        Me.WellInfoSrcBrowse.TabIndex = 27
        '
        'WellInfoModelLabel
        '
        Me.WellInfoModelLabel.AutoSize = True
        Me.WellInfoModelLabel.Enabled = False
        Me.WellInfoModelLabel.Location = New System.Drawing.Point(7, 114)
        Me.WellInfoModelLabel.Name = "WellInfoModelLabel"
        Me.WellInfoModelLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WellInfoModelLabel.Size = New System.Drawing.Size(66, 15)
        Me.WellInfoModelLabel.TabIndex = 24
        Me.WellInfoModelLabel.Text = "Info source"
        '
        'WellInformationCheckBox
        '
        Me.WellInformationCheckBox.AutoSize = True
        Me.WellInformationCheckBox.Location = New System.Drawing.Point(9, 85)
        Me.WellInformationCheckBox.Name = "WellInformationCheckBox"
        Me.WellInformationCheckBox.Size = New System.Drawing.Size(155, 19)
        Me.WellInformationCheckBox.TabIndex = 3
        Me.WellInformationCheckBox.Text = "Include well information"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label7.Location = New System.Drawing.Point(5, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(464, 41)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "NB - Rates are given per calendar day (operating day rates can be calculated with " &
    "the uptime data)."
        '
        'DatesInRowsOptions
        '
        Me.DatesInRowsOptions.AutoSize = True
        Me.DatesInRowsOptions.Location = New System.Drawing.Point(173, 21)
        Me.DatesInRowsOptions.Name = "DatesInRowsOptions"
        Me.DatesInRowsOptions.Size = New System.Drawing.Size(99, 19)
        Me.DatesInRowsOptions.TabIndex = 1
        Me.DatesInRowsOptions.Text = "Dates in a row"
        Me.DatesInRowsOptions.UseVisualStyleBackColor = True
        '
        'DatesInColumnsOption
        '
        Me.DatesInColumnsOption.AutoSize = True
        Me.DatesInColumnsOption.Checked = True
        Me.DatesInColumnsOption.Location = New System.Drawing.Point(10, 21)
        Me.DatesInColumnsOption.Name = "DatesInColumnsOption"
        Me.DatesInColumnsOption.Size = New System.Drawing.Size(120, 19)
        Me.DatesInColumnsOption.TabIndex = 0
        Me.DatesInColumnsOption.TabStop = True
        Me.DatesInColumnsOption.Text = "Dates in a column"
        Me.DatesInColumnsOption.UseVisualStyleBackColor = True
        '
        'ParametersFrame
        '
        Me.ParametersFrame.Controls.Add(Me.ForReImportOption)
        Me.ParametersFrame.Controls.Add(Me.CumulativesOption)
        Me.ParametersFrame.Controls.Add(Me.RatesOption)
        Me.ParametersFrame.Controls.Add(Me.IncludeAllOption)
        Me.ParametersFrame.Location = New System.Drawing.Point(494, 11)
        Me.ParametersFrame.Name = "ParametersFrame"
        Me.ParametersFrame.Size = New System.Drawing.Size(176, 143)
        Me.ParametersFrame.TabIndex = 61
        Me.ParametersFrame.TabStop = False
        Me.ParametersFrame.Text = "Included Parameters"
        '
        'ForReImportOption
        '
        Me.ForReImportOption.AutoSize = True
        Me.ForReImportOption.Location = New System.Drawing.Point(6, 97)
        Me.ForReImportOption.Name = "ForReImportOption"
        Me.ForReImportOption.Size = New System.Drawing.Size(97, 34)
        Me.ForReImportOption.TabIndex = 3
        Me.ForReImportOption.Text = "For re-import" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(cumulatives)"
        Me.ForReImportOption.UseVisualStyleBackColor = True
        '
        'CumulativesOption
        '
        Me.CumulativesOption.AutoSize = True
        Me.CumulativesOption.Location = New System.Drawing.Point(6, 72)
        Me.CumulativesOption.Name = "CumulativesOption"
        Me.CumulativesOption.Size = New System.Drawing.Size(91, 19)
        Me.CumulativesOption.TabIndex = 2
        Me.CumulativesOption.Text = "Cumulatives"
        Me.CumulativesOption.UseVisualStyleBackColor = True
        '
        'RatesOption
        '
        Me.RatesOption.AutoSize = True
        Me.RatesOption.Location = New System.Drawing.Point(6, 47)
        Me.RatesOption.Name = "RatesOption"
        Me.RatesOption.Size = New System.Drawing.Size(53, 19)
        Me.RatesOption.TabIndex = 1
        Me.RatesOption.Text = "Rates"
        Me.RatesOption.UseVisualStyleBackColor = True
        '
        'IncludeAllOption
        '
        Me.IncludeAllOption.AutoSize = True
        Me.IncludeAllOption.Checked = True
        Me.IncludeAllOption.Location = New System.Drawing.Point(6, 22)
        Me.IncludeAllOption.Name = "IncludeAllOption"
        Me.IncludeAllOption.Size = New System.Drawing.Size(79, 19)
        Me.IncludeAllOption.TabIndex = 0
        Me.IncludeAllOption.TabStop = True
        Me.IncludeAllOption.Text = "Include all"
        Me.IncludeAllOption.UseVisualStyleBackColor = True
        '
        'PreviewButton
        '
        Me.PreviewButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PreviewButton.AutoSize = True
        Me.PreviewButton.Location = New System.Drawing.Point(317, 906)
        Me.PreviewButton.Name = "PreviewButton"
        Me.PreviewButton.Size = New System.Drawing.Size(100, 25)
        Me.PreviewButton.TabIndex = 62
        Me.PreviewButton.Text = "View Output"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataSourceGroupBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(922, 888)
        Me.SplitContainer1.SplitterDistance = 382
        Me.SplitContainer1.TabIndex = 63
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.AutoScroll = True
        Me.SplitContainer2.Panel1.Controls.Add(Me.Frame2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.ParametersFrame)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.AutoScroll = True
        Me.SplitContainer2.Panel2.Controls.Add(Me.DateInputGroupBox)
        Me.SplitContainer2.Size = New System.Drawing.Size(922, 502)
        Me.SplitContainer2.SplitterDistance = 193
        Me.SplitContainer2.TabIndex = 0
        '
        'ResampleDataAndResultsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(946, 944)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PreviewButton)
        Me.Controls.Add(Me.UseHistoricalsCheckBox)
        Me.Controls.Add(Me.SaveToExcelButton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.MinimumSize = New System.Drawing.Size(710, 400)
        Me.Name = "ResampleDataAndResultsForm"
        Me.Text = "Export Production Profiles to Excel"
        Me.UseDateFromSpectrePanel.ResumeLayout(False)
        Me.UseDateFromSpectrePanel.PerformLayout()
        CType(Me.DateEntityListTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DateInputGroupBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.DataSourceGroupBox.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.forecastsDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ParametersFrame.ResumeLayout(False)
        Me.ParametersFrame.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
