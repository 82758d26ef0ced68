<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoadWellTestFromExcelForm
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.treatmentFrame = New System.Windows.Forms.GroupBox()
        Me.optionDeleteWell = New System.Windows.Forms.RadioButton()
        Me.OptionDeleteAll = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HeadersDataGridView = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExcelRangeTextBox = New System.Windows.Forms.TextBox()
        Me.SelectRangeButton = New System.Windows.Forms.Button()
        Me.SourceExcelFileGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ExcelBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.sourceUnitsFrame = New System.Windows.Forms.GroupBox()
        Me.OptionMetricUnits = New System.Windows.Forms.RadioButton()
        Me.OptionFieldUnits = New System.Windows.Forms.RadioButton()
        Me.SaveToSpectreGroupBox = New System.Windows.Forms.GroupBox()
        Me.HistoricalSpectreBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.WelltestBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.DatabaseBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DatabaseLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RunNameLabel = New System.Windows.Forms.Label()
        Me.ProfilesFormatGroupBox = New System.Windows.Forms.GroupBox()
        Me.CompressedOption = New System.Windows.Forms.RadioButton()
        Me.UncompressedOption = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.LoadWellTestStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.treatmentFrame.SuspendLayout()
        CType(Me.HeadersDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SourceExcelFileGroupBox.SuspendLayout()
        Me.sourceUnitsFrame.SuspendLayout()
        Me.SaveToSpectreGroupBox.SuspendLayout()
        Me.ProfilesFormatGroupBox.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(218, 599)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(162, 29)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(84, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(102, 30)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Excel Range" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(without Headers)"
        '
        'treatmentFrame
        '
        Me.treatmentFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treatmentFrame.Controls.Add(Me.optionDeleteWell)
        Me.treatmentFrame.Controls.Add(Me.OptionDeleteAll)
        Me.treatmentFrame.Location = New System.Drawing.Point(13, 451)
        Me.treatmentFrame.Name = "treatmentFrame"
        Me.treatmentFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.treatmentFrame.Size = New System.Drawing.Size(573, 67)
        Me.treatmentFrame.TabIndex = 4
        Me.treatmentFrame.TabStop = False
        Me.treatmentFrame.Text = "Treatment of existing data in the WellTest Spectre"
        '
        'optionDeleteWell
        '
        Me.optionDeleteWell.AutoSize = True
        Me.optionDeleteWell.Checked = True
        Me.optionDeleteWell.Location = New System.Drawing.Point(16, 40)
        Me.optionDeleteWell.Name = "optionDeleteWell"
        Me.optionDeleteWell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionDeleteWell.Size = New System.Drawing.Size(151, 19)
        Me.optionDeleteWell.TabIndex = 1
        Me.optionDeleteWell.TabStop = True
        Me.optionDeleteWell.Text = "Delete all for these wells"
        '
        'OptionDeleteAll
        '
        Me.OptionDeleteAll.AutoSize = True
        Me.OptionDeleteAll.Location = New System.Drawing.Point(16, 16)
        Me.OptionDeleteAll.Name = "OptionDeleteAll"
        Me.OptionDeleteAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionDeleteAll.Size = New System.Drawing.Size(73, 19)
        Me.OptionDeleteAll.TabIndex = 0
        Me.OptionDeleteAll.Text = "Delete all"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(574, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "This option loads welltest data into a FUTURES format database and indexes it agai" &
    "nst the specified historical data."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Workbook Name"
        '
        'HeadersDataGridView
        '
        Me.HeadersDataGridView.AllowUserToAddRows = False
        Me.HeadersDataGridView.AllowUserToDeleteRows = False
        Me.HeadersDataGridView.AllowUserToResizeColumns = False
        Me.HeadersDataGridView.AllowUserToResizeRows = False
        Me.HeadersDataGridView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeadersDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.HeadersDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.HeadersDataGridView.ColumnHeadersHeight = 47
        Me.HeadersDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.HeadersDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9})
        Me.HeadersDataGridView.Enabled = False
        Me.HeadersDataGridView.Location = New System.Drawing.Point(15, 34)
        Me.HeadersDataGridView.Name = "HeadersDataGridView"
        Me.HeadersDataGridView.RowHeadersVisible = False
        Me.HeadersDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.HeadersDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.HeadersDataGridView.Size = New System.Drawing.Size(544, 47)
        Me.HeadersDataGridView.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.HeaderText = "WellName"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = "Date of Test"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "Oil Rate"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "Water Rate"
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.HeaderText = "Total Gas Rate"
        Me.Column5.Name = "Column5"
        '
        'Column6
        '
        Me.Column6.HeaderText = "Lift Gas Rate"
        Me.Column6.Name = "Column6"
        '
        'Column7
        '
        Me.Column7.HeaderText = "FBHP"
        Me.Column7.Name = "Column7"
        '
        'Column8
        '
        Me.Column8.HeaderText = "FTHP"
        Me.Column8.Name = "Column8"
        '
        'Column9
        '
        Me.Column9.HeaderText = "Choke Size"
        Me.Column9.Name = "Column9"
        '
        'ExcelRangeTextBox
        '
        Me.ExcelRangeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelRangeTextBox.Location = New System.Drawing.Point(112, 118)
        Me.ExcelRangeTextBox.Name = "ExcelRangeTextBox"
        Me.ExcelRangeTextBox.Size = New System.Drawing.Size(308, 23)
        Me.ExcelRangeTextBox.TabIndex = 6
        '
        'SelectRangeButton
        '
        Me.SelectRangeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectRangeButton.Location = New System.Drawing.Point(429, 118)
        Me.SelectRangeButton.Name = "SelectRangeButton"
        Me.SelectRangeButton.Size = New System.Drawing.Size(75, 24)
        Me.SelectRangeButton.TabIndex = 7
        Me.SelectRangeButton.Text = "Range..."
        Me.SelectRangeButton.UseVisualStyleBackColor = True
        '
        'SourceExcelFileGroupBox
        '
        Me.SourceExcelFileGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.Label5)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.SelectRangeButton)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.HeadersDataGridView)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.ExcelRangeTextBox)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.Label3)
        Me.SourceExcelFileGroupBox.Controls.Add(Me.Label4)
        Me.SourceExcelFileGroupBox.Location = New System.Drawing.Point(13, 38)
        Me.SourceExcelFileGroupBox.Name = "SourceExcelFileGroupBox"
        Me.SourceExcelFileGroupBox.Size = New System.Drawing.Size(573, 162)
        Me.SourceExcelFileGroupBox.TabIndex = 1
        Me.SourceExcelFileGroupBox.TabStop = False
        Me.SourceExcelFileGroupBox.Text = "Excel File to Load"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(303, 15)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Data columns should be arranged in the following order:"
        '
        'ExcelBrowseControl
        '
        Me.ExcelBrowseControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.ExcelBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.ExcelBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.ExcelBrowseControl.FileDialogTitle = "Open"
        Me.ExcelBrowseControl.Location = New System.Drawing.Point(125, 127)
        Me.ExcelBrowseControl.Name = "ExcelBrowseControl"
        Me.ExcelBrowseControl.Size = New System.Drawing.Size(392, 24)
        Me.ExcelBrowseControl.TabIndex = 8
        '
        'sourceUnitsFrame
        '
        Me.sourceUnitsFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sourceUnitsFrame.Controls.Add(Me.OptionMetricUnits)
        Me.sourceUnitsFrame.Controls.Add(Me.OptionFieldUnits)
        Me.sourceUnitsFrame.Location = New System.Drawing.Point(15, 206)
        Me.sourceUnitsFrame.Name = "sourceUnitsFrame"
        Me.sourceUnitsFrame.Size = New System.Drawing.Size(571, 73)
        Me.sourceUnitsFrame.TabIndex = 2
        Me.sourceUnitsFrame.TabStop = False
        Me.sourceUnitsFrame.Text = "Units in Data Source"
        '
        'OptionMetricUnits
        '
        Me.OptionMetricUnits.AutoSize = True
        Me.OptionMetricUnits.Location = New System.Drawing.Point(6, 42)
        Me.OptionMetricUnits.Name = "OptionMetricUnits"
        Me.OptionMetricUnits.Size = New System.Drawing.Size(214, 19)
        Me.OptionMetricUnits.TabIndex = 1
        Me.OptionMetricUnits.TabStop = True
        Me.OptionMetricUnits.Text = "Metric - sm³(liquids), ksm³(gas), bar"
        Me.OptionMetricUnits.UseVisualStyleBackColor = True
        '
        'OptionFieldUnits
        '
        Me.OptionFieldUnits.AutoSize = True
        Me.OptionFieldUnits.Checked = True
        Me.OptionFieldUnits.Location = New System.Drawing.Point(6, 19)
        Me.OptionFieldUnits.Name = "OptionFieldUnits"
        Me.OptionFieldUnits.Size = New System.Drawing.Size(344, 19)
        Me.OptionFieldUnits.TabIndex = 0
        Me.OptionFieldUnits.TabStop = True
        Me.OptionFieldUnits.Text = "Field - stb/day (liquid), kscf/day (gas), psia, 1/64inch (choke)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.OptionFieldUnits.UseVisualStyleBackColor = True
        '
        'SaveToSpectreGroupBox
        '
        Me.SaveToSpectreGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.HistoricalSpectreBrowseControl)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.WelltestBrowseControl)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.DatabaseBrowseControl)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.Label2)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.DatabaseLabel)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.Label7)
        Me.SaveToSpectreGroupBox.Controls.Add(Me.RunNameLabel)
        Me.SaveToSpectreGroupBox.Location = New System.Drawing.Point(13, 285)
        Me.SaveToSpectreGroupBox.Name = "SaveToSpectreGroupBox"
        Me.SaveToSpectreGroupBox.Size = New System.Drawing.Size(573, 160)
        Me.SaveToSpectreGroupBox.TabIndex = 3
        Me.SaveToSpectreGroupBox.TabStop = False
        Me.SaveToSpectreGroupBox.Text = "Store Data In"
        '
        'HistoricalSpectreBrowseControl
        '
        Me.HistoricalSpectreBrowseControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistoricalSpectreBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.HistoricalSpectreBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.HistoricalSpectreBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.HistoricalSpectreBrowseControl.FileDialogTitle = "Open"
        Me.HistoricalSpectreBrowseControl.Location = New System.Drawing.Point(112, 111)
        Me.HistoricalSpectreBrowseControl.Name = "HistoricalSpectreBrowseControl"
        Me.HistoricalSpectreBrowseControl.Size = New System.Drawing.Size(392, 24)
        Me.HistoricalSpectreBrowseControl.TabIndex = 12
        '
        'WelltestBrowseControl
        '
        Me.WelltestBrowseControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WelltestBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.WelltestBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.WelltestBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.WelltestBrowseControl.FileDialogTitle = "Open"
        Me.WelltestBrowseControl.Location = New System.Drawing.Point(112, 53)
        Me.WelltestBrowseControl.Name = "WelltestBrowseControl"
        Me.WelltestBrowseControl.Size = New System.Drawing.Size(392, 24)
        Me.WelltestBrowseControl.TabIndex = 11
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = "Open"
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(112, 24)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(392, 24)
        Me.DatabaseBrowseControl.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label2.Location = New System.Drawing.Point(12, 134)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(189, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "(for cumulatives  vs well-test rates)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DatabaseLabel
        '
        Me.DatabaseLabel.AutoSize = True
        Me.DatabaseLabel.Location = New System.Drawing.Point(44, 27)
        Me.DatabaseLabel.Name = "DatabaseLabel"
        Me.DatabaseLabel.Size = New System.Drawing.Size(55, 15)
        Me.DatabaseLabel.TabIndex = 0
        Me.DatabaseLabel.Text = "Database"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 114)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label7.Size = New System.Drawing.Size(99, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Historical Spectre" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RunNameLabel
        '
        Me.RunNameLabel.AutoSize = True
        Me.RunNameLabel.Location = New System.Drawing.Point(8, 56)
        Me.RunNameLabel.Name = "RunNameLabel"
        Me.RunNameLabel.Size = New System.Drawing.Size(93, 15)
        Me.RunNameLabel.TabIndex = 3
        Me.RunNameLabel.Text = "WellTest Spectre"
        '
        'ProfilesFormatGroupBox
        '
        Me.ProfilesFormatGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfilesFormatGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProfilesFormatGroupBox.Controls.Add(Me.CompressedOption)
        Me.ProfilesFormatGroupBox.Controls.Add(Me.UncompressedOption)
        Me.ProfilesFormatGroupBox.Enabled = False
        Me.ProfilesFormatGroupBox.Location = New System.Drawing.Point(13, 521)
        Me.ProfilesFormatGroupBox.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ProfilesFormatGroupBox.Name = "ProfilesFormatGroupBox"
        Me.ProfilesFormatGroupBox.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ProfilesFormatGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProfilesFormatGroupBox.Size = New System.Drawing.Size(573, 72)
        Me.ProfilesFormatGroupBox.TabIndex = 5
        Me.ProfilesFormatGroupBox.TabStop = False
        Me.ProfilesFormatGroupBox.Text = "Format of Profiles written to database"
        '
        'CompressedOption
        '
        Me.CompressedOption.AutoSize = True
        Me.CompressedOption.Location = New System.Drawing.Point(6, 16)
        Me.CompressedOption.Name = "CompressedOption"
        Me.CompressedOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompressedOption.Size = New System.Drawing.Size(131, 19)
        Me.CompressedOption.TabIndex = 0
        Me.CompressedOption.Text = "Compressed (faster)"
        '
        'UncompressedOption
        '
        Me.UncompressedOption.AutoSize = True
        Me.UncompressedOption.Checked = True
        Me.UncompressedOption.Location = New System.Drawing.Point(6, 39)
        Me.UncompressedOption.Name = "UncompressedOption"
        Me.UncompressedOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UncompressedOption.Size = New System.Drawing.Size(272, 19)
        Me.UncompressedOption.TabIndex = 1
        Me.UncompressedOption.TabStop = True
        Me.UncompressedOption.Text = "Uncompressed (easier for external SQL queries)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadWellTestStatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(10, 631)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(579, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'LoadWellTestStatusLabel
        '
        Me.LoadWellTestStatusLabel.Name = "LoadWellTestStatusLabel"
        Me.LoadWellTestStatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'LoadWellTestFromExcelForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(599, 663)
        Me.Controls.Add(Me.ExcelBrowseControl)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.sourceUnitsFrame)
        Me.Controls.Add(Me.SaveToSpectreGroupBox)
        Me.Controls.Add(Me.ProfilesFormatGroupBox)
        Me.Controls.Add(Me.SourceExcelFileGroupBox)
        Me.Controls.Add(Me.treatmentFrame)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MinimumSize = New System.Drawing.Size(615, 702)
        Me.Name = "LoadWellTestFromExcelForm"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Text = "Load Well Test Data From Excel"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.treatmentFrame.ResumeLayout(False)
        Me.treatmentFrame.PerformLayout()
        CType(Me.HeadersDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SourceExcelFileGroupBox.ResumeLayout(False)
        Me.SourceExcelFileGroupBox.PerformLayout()
        Me.sourceUnitsFrame.ResumeLayout(False)
        Me.sourceUnitsFrame.PerformLayout()
        Me.SaveToSpectreGroupBox.ResumeLayout(False)
        Me.SaveToSpectreGroupBox.PerformLayout()
        Me.ProfilesFormatGroupBox.ResumeLayout(False)
        Me.ProfilesFormatGroupBox.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Public WithEvents Label4 As Label
    Public WithEvents treatmentFrame As GroupBox
    Public WithEvents optionDeleteWell As RadioButton
    Public WithEvents OptionDeleteAll As RadioButton
    Public WithEvents Label1 As Label
    Public WithEvents Label3 As Label
    Friend WithEvents HeadersDataGridView As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents ExcelRangeTextBox As TextBox
    Friend WithEvents SelectRangeButton As Button
    Friend WithEvents SourceExcelFileGroupBox As GroupBox
    Friend WithEvents Label5 As Label
    Public WithEvents sourceUnitsFrame As GroupBox
    Public WithEvents OptionMetricUnits As RadioButton
    Public WithEvents OptionFieldUnits As RadioButton
    Friend WithEvents SaveToSpectreGroupBox As GroupBox
    Friend WithEvents DatabaseLabel As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents RunNameLabel As Label
    Public WithEvents ProfilesFormatGroupBox As GroupBox
    Public WithEvents CompressedOption As RadioButton
    Public WithEvents UncompressedOption As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents LoadWellTestStatusLabel As ToolStripStatusLabel
    Friend WithEvents ExcelBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents WelltestBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents DatabaseBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents HistoricalSpectreBrowseControl As EvvezoDropdownBrowseMRU
End Class
