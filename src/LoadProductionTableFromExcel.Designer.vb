<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoadProductionTableFromExcel
    Inherits FUTURE.LoadProductionTable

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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadProductionTableFromExcel))
        Me.ExcelFileGroupBox = New System.Windows.Forms.GroupBox()
        Me.SelectRangeButton = New System.Windows.Forms.Button()
        Me.dgvColumnHeaders = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpDaysColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelWorkbook = New System.Windows.Forms.Label()
        Me.ExcelFileTextBox = New System.Windows.Forms.TextBox()
        Me.ExcelFileBrowseButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelDate = New System.Windows.Forms.Label()
        Me.ExcelRangeTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sourceUnitsFrame.SuspendLayout()
        Me.TypeOfDataFrame.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExcelFileGroupBox.SuspendLayout()
        CType(Me.dgvColumnHeaders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sourceUnitsFrame
        '
        Me.sourceUnitsFrame.Location = New System.Drawing.Point(0, 289)
        Me.sourceUnitsFrame.Size = New System.Drawing.Size(771, 47)
        '
        'TypeOfDataFrame
        '
        Me.TypeOfDataFrame.Location = New System.Drawing.Point(0, 242)
        Me.TypeOfDataFrame.Size = New System.Drawing.Size(771, 47)
        '
        'ExcelFileGroupBox
        '
        Me.ExcelFileGroupBox.Controls.Add(Me.SelectRangeButton)
        Me.ExcelFileGroupBox.Controls.Add(Me.dgvColumnHeaders)
        Me.ExcelFileGroupBox.Controls.Add(Me.LabelWorkbook)
        Me.ExcelFileGroupBox.Controls.Add(Me.ExcelFileTextBox)
        Me.ExcelFileGroupBox.Controls.Add(Me.ExcelFileBrowseButton)
        Me.ExcelFileGroupBox.Controls.Add(Me.Label4)
        Me.ExcelFileGroupBox.Controls.Add(Me.LabelDate)
        Me.ExcelFileGroupBox.Controls.Add(Me.ExcelRangeTextBox)
        Me.ExcelFileGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExcelFileGroupBox.Location = New System.Drawing.Point(0, 78)
        Me.ExcelFileGroupBox.Name = "ExcelFileGroupBox"
        Me.ExcelFileGroupBox.Size = New System.Drawing.Size(771, 152)
        Me.ExcelFileGroupBox.TabIndex = 0
        Me.ExcelFileGroupBox.TabStop = False
        Me.ExcelFileGroupBox.Text = "Excel File To Load"
        '
        'SelectRangeButton
        '
        Me.SelectRangeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectRangeButton.AutoSize = True
        Me.SelectRangeButton.Location = New System.Drawing.Point(695, 109)
        Me.SelectRangeButton.Name = "SelectRangeButton"
        Me.SelectRangeButton.Size = New System.Drawing.Size(64, 23)
        Me.SelectRangeButton.TabIndex = 7
        Me.SelectRangeButton.Text = "Range..."
        Me.ToolTip1.SetToolTip(Me.SelectRangeButton, "Do NOT include headers. Named ranges and sheet names ")
        Me.SelectRangeButton.UseVisualStyleBackColor = True
        '
        'dgvColumnHeaders
        '
        Me.dgvColumnHeaders.AllowUserToAddRows = False
        Me.dgvColumnHeaders.AllowUserToDeleteRows = False
        Me.dgvColumnHeaders.AllowUserToResizeColumns = False
        Me.dgvColumnHeaders.AllowUserToResizeRows = False
        Me.dgvColumnHeaders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvColumnHeaders.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvColumnHeaders.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvColumnHeaders.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvColumnHeaders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvColumnHeaders.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.OpDaysColumn, Me.Column9, Me.Column10})
        Me.dgvColumnHeaders.Enabled = False
        Me.dgvColumnHeaders.Location = New System.Drawing.Point(6, 32)
        Me.dgvColumnHeaders.Name = "dgvColumnHeaders"
        Me.dgvColumnHeaders.ReadOnly = True
        Me.dgvColumnHeaders.RowHeadersVisible = False
        Me.dgvColumnHeaders.Size = New System.Drawing.Size(759, 34)
        Me.dgvColumnHeaders.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column1.HeaderText = "Name"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 61
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column2.HeaderText = "Date"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 56
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column3.HeaderText = "Oil"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 47
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column4.HeaderText = "Gas (Prod+Lift)"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 99
        '
        'Column5
        '
        Me.Column5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column5.HeaderText = "Water"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 63
        '
        'Column6
        '
        Me.Column6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column6.HeaderText = "Lift Gas"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 65
        '
        'Column7
        '
        Me.Column7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column7.HeaderText = "Inj. Gas"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 65
        '
        'Column8
        '
        Me.Column8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column8.HeaderText = "Inj. Water"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 76
        '
        'OpDaysColumn
        '
        Me.OpDaysColumn.HeaderText = "Operating Days"
        Me.OpDaysColumn.Name = "OpDaysColumn"
        Me.OpDaysColumn.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column9.HeaderText = "BHP"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 53
        '
        'Column10
        '
        Me.Column10.HeaderText = "THP"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'LabelWorkbook
        '
        Me.LabelWorkbook.AutoSize = True
        Me.LabelWorkbook.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelWorkbook.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelWorkbook.Location = New System.Drawing.Point(12, 84)
        Me.LabelWorkbook.Name = "LabelWorkbook"
        Me.LabelWorkbook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelWorkbook.Size = New System.Drawing.Size(85, 14)
        Me.LabelWorkbook.TabIndex = 2
        Me.LabelWorkbook.Text = "Workbook Name"
        '
        'ExcelFileTextBox
        '
        Me.ExcelFileTextBox.AcceptsReturn = True
        Me.ExcelFileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelFileTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ExcelFileTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExcelFileTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExcelFileTextBox.Location = New System.Drawing.Point(125, 81)
        Me.ExcelFileTextBox.MaxLength = 0
        Me.ExcelFileTextBox.Name = "ExcelFileTextBox"
        Me.ExcelFileTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExcelFileTextBox.Size = New System.Drawing.Size(564, 20)
        Me.ExcelFileTextBox.TabIndex = 3
        '
        'ExcelFileBrowseButton
        '
        Me.ExcelFileBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelFileBrowseButton.AutoSize = True
        Me.ExcelFileBrowseButton.Location = New System.Drawing.Point(695, 79)
        Me.ExcelFileBrowseButton.Name = "ExcelFileBrowseButton"
        Me.ExcelFileBrowseButton.Size = New System.Drawing.Size(64, 23)
        Me.ExcelFileBrowseButton.TabIndex = 4
        Me.ExcelFileBrowseButton.Text = "Browse..."
        Me.ExcelFileBrowseButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(274, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Data columns should be arranged in the following order:"
        '
        'LabelDate
        '
        Me.LabelDate.AutoSize = True
        Me.LabelDate.Location = New System.Drawing.Point(12, 114)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(101, 26)
        Me.LabelDate.TabIndex = 5
        Me.LabelDate.Text = "Excel Range" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(WITHOUT header)"
        '
        'ExcelRangeTextBox
        '
        Me.ExcelRangeTextBox.AcceptsReturn = True
        Me.ExcelRangeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelRangeTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ExcelRangeTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExcelRangeTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExcelRangeTextBox.Location = New System.Drawing.Point(125, 111)
        Me.ExcelRangeTextBox.MaxLength = 0
        Me.ExcelRangeTextBox.Name = "ExcelRangeTextBox"
        Me.ExcelRangeTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExcelRangeTextBox.Size = New System.Drawing.Size(564, 20)
        Me.ExcelRangeTextBox.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ExcelRangeTextBox, "Do NOT include headers. Named ranges and sheet names ")
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(771, 78)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'LoadProductionTableFromExcel
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.ExcelFileGroupBox)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(790, 720)
        Me.Name = "LoadProductionTableFromExcel"
        Me.ShowInTaskbar = False
        Me.Text = "Load Production Table From Excel"
        Me.sourceUnitsFrame.ResumeLayout(False)
        Me.sourceUnitsFrame.PerformLayout()
        Me.TypeOfDataFrame.ResumeLayout(False)
        Me.TypeOfDataFrame.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExcelFileGroupBox.ResumeLayout(False)
        Me.ExcelFileGroupBox.PerformLayout()
        CType(Me.dgvColumnHeaders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExcelFileGroupBox As GroupBox
    Friend WithEvents SelectRangeButton As Button
    Friend WithEvents dgvColumnHeaders As DataGridView
    Public WithEvents LabelWorkbook As Label
    Public WithEvents ExcelFileTextBox As TextBox
    Public WithEvents ExcelFileBrowseButton As Button
    Public WithEvents Label4 As Label
    Public WithEvents LabelDate As Label
    Public WithEvents ExcelRangeTextBox As TextBox
    Public WithEvents Label1 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents OpDaysColumn As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
End Class
