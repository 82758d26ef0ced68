<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditWorkSequenceForm
    Inherits EditRunEntityForm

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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(EditWorkSequenceForm))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        KeepSkedCheckBox = New CheckBox()
        dgvWorkSequenceTable = New EvvezoDataGridView()
        addItemButton = New Button()
        deleteItemButton = New Button()
        seqNameBox = New TextBox()
        Label3 = New Label()
        Label5 = New Label()
        StartDateBox = New DateTimePicker()
        moveUpButton = New Button()
        moveDownButton = New Button()
        Panel1 = New Panel()
        CostsGroupBox = New GroupBox()
        CashFlowComboBox = New ComboBox()
        CurrencyComboBox = New ComboBox()
        Label2 = New Label()
        Label4 = New Label()
        Label1 = New Label()
        CostLabel = New Label()
        CostsPerDayTextBox = New TextBox()
        CostTextBox = New TextBox()
        ImportButton = New Button()
        clmID = New DataGridViewTextBoxColumn()
        clmType = New DataGridViewComboBoxColumn()
        clmName = New DataGridViewComboBoxColumn()
        clmCost = New DataGridViewTextBoxColumn()
        clmTotalCost = New DataGridViewTextBoxColumn()
        clmDuration = New DataGridViewTextBoxColumn()
        clmStart = New DataGridViewTextBoxColumn()
        clmFinish = New DataGridViewTextBoxColumn()
        ColorColumn = New DataGridViewTextBoxBrowseColumn()
        clmRemarks = New DataGridViewTextBoxColumn()
        CType(dgvWorkSequenceTable, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        CostsGroupBox.SuspendLayout()
        SuspendLayout()
        ' 
        ' KeepSkedCheckBox
        ' 
        KeepSkedCheckBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        KeepSkedCheckBox.AutoSize = True
        KeepSkedCheckBox.Location = New Point(12, 277)
        KeepSkedCheckBox.Name = "KeepSkedCheckBox"
        KeepSkedCheckBox.Size = New Size(493, 19)
        KeepSkedCheckBox.TabIndex = 14
        KeepSkedCheckBox.Text = "Keep schedule even if Wells or Changes are not included in the Forecast being calculated"
        ToolTip1.SetToolTip(KeepSkedCheckBox, resources.GetString("KeepSkedCheckBox.ToolTip"))
        KeepSkedCheckBox.UseVisualStyleBackColor = True
        ' 
        ' dgvWorkSequenceTable
        ' 
        dgvWorkSequenceTable.AllowUserToAddRows = False
        dgvWorkSequenceTable.AllowUserToDeleteRows = False
        dgvWorkSequenceTable.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvWorkSequenceTable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        dgvWorkSequenceTable.Columns.AddRange(New DataGridViewColumn() {clmID, clmType, clmName, clmCost, clmTotalCost, clmDuration, clmStart, clmFinish, ColorColumn, clmRemarks})
        dgvWorkSequenceTable.IsBuiltInContextMenuEnabled = True
        dgvWorkSequenceTable.Location = New Point(12, 93)
        dgvWorkSequenceTable.Name = "dgvWorkSequenceTable"
        dgvWorkSequenceTable.Size = New Size(858, 180)
        dgvWorkSequenceTable.TabIndex = 9
        ' 
        ' addItemButton
        ' 
        addItemButton.Anchor = AnchorStyles.Bottom
        addItemButton.AutoSize = True
        addItemButton.Location = New Point(226, 297)
        addItemButton.Name = "addItemButton"
        addItemButton.Size = New Size(103, 25)
        addItemButton.TabIndex = 10
        addItemButton.Text = "Insert new items"
        ' 
        ' deleteItemButton
        ' 
        deleteItemButton.Anchor = AnchorStyles.Bottom
        deleteItemButton.AutoSize = True
        deleteItemButton.Location = New Point(563, 299)
        deleteItemButton.Name = "deleteItemButton"
        deleteItemButton.Size = New Size(97, 25)
        deleteItemButton.TabIndex = 13
        deleteItemButton.Text = "Delete items"
        ' 
        ' seqNameBox
        ' 
        seqNameBox.AcceptsReturn = True
        seqNameBox.Cursor = Cursors.IBeam
        seqNameBox.Location = New Point(121, 17)
        seqNameBox.MaxLength = 0
        seqNameBox.Name = "seqNameBox"
        seqNameBox.Size = New Size(97, 23)
        seqNameBox.TabIndex = 1
        seqNameBox.Text = "Text1"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(12, 49)
        Label3.Name = "Label3"
        Label3.Size = New Size(61, 15)
        Label3.TabIndex = 2
        Label3.Text = "Start Date:"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(12, 20)
        Label5.Name = "Label5"
        Label5.Size = New Size(109, 15)
        Label5.TabIndex = 0
        Label5.Text = "Name of sequence:"
        ' 
        ' StartDateBox
        ' 
        StartDateBox.Format = DateTimePickerFormat.Short
        StartDateBox.Location = New Point(121, 44)
        StartDateBox.Name = "StartDateBox"
        StartDateBox.Size = New Size(97, 23)
        StartDateBox.TabIndex = 3
        ' 
        ' moveUpButton
        ' 
        moveUpButton.Anchor = AnchorStyles.Bottom
        moveUpButton.AutoSize = True
        moveUpButton.Location = New Point(337, 299)
        moveUpButton.Name = "moveUpButton"
        moveUpButton.Size = New Size(97, 25)
        moveUpButton.TabIndex = 11
        moveUpButton.Text = "Move items up"
        ' 
        ' moveDownButton
        ' 
        moveDownButton.Anchor = AnchorStyles.Bottom
        moveDownButton.AutoSize = True
        moveDownButton.Location = New Point(448, 297)
        moveDownButton.Name = "moveDownButton"
        moveDownButton.Size = New Size(112, 25)
        moveDownButton.TabIndex = 12
        moveDownButton.Text = "Move items down"
        ' 
        ' Panel1
        ' 
        Panel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel1.AutoScroll = True
        Panel1.Controls.Add(CostsGroupBox)
        Panel1.Controls.Add(KeepSkedCheckBox)
        Panel1.Controls.Add(StartDateBox)
        Panel1.Controls.Add(dgvWorkSequenceTable)
        Panel1.Controls.Add(ImportButton)
        Panel1.Controls.Add(addItemButton)
        Panel1.Controls.Add(deleteItemButton)
        Panel1.Controls.Add(moveDownButton)
        Panel1.Controls.Add(moveUpButton)
        Panel1.Controls.Add(seqNameBox)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Label5)
        Panel1.Location = New Point(0, 49)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(883, 335)
        Panel1.TabIndex = 1
        ' 
        ' CostsGroupBox
        ' 
        CostsGroupBox.AutoSize = True
        CostsGroupBox.Controls.Add(CashFlowComboBox)
        CostsGroupBox.Controls.Add(CurrencyComboBox)
        CostsGroupBox.Controls.Add(Label2)
        CostsGroupBox.Controls.Add(Label4)
        CostsGroupBox.Controls.Add(Label1)
        CostsGroupBox.Controls.Add(CostLabel)
        CostsGroupBox.Controls.Add(CostsPerDayTextBox)
        CostsGroupBox.Controls.Add(CostTextBox)
        CostsGroupBox.Location = New Point(228, 7)
        CostsGroupBox.Margin = New Padding(3, 0, 3, 0)
        CostsGroupBox.Name = "CostsGroupBox"
        CostsGroupBox.Padding = New Padding(3, 0, 3, 0)
        CostsGroupBox.Size = New Size(407, 81)
        CostsGroupBox.TabIndex = 15
        CostsGroupBox.TabStop = False
        CostsGroupBox.Text = "Costs"
        ' 
        ' CashFlowComboBox
        ' 
        CashFlowComboBox.FormattingEnabled = True
        CashFlowComboBox.Location = New Point(93, 37)
        CashFlowComboBox.Name = "CashFlowComboBox"
        CashFlowComboBox.Size = New Size(96, 23)
        CashFlowComboBox.TabIndex = 13
        ' 
        ' CurrencyComboBox
        ' 
        CurrencyComboBox.FormattingEnabled = True
        CurrencyComboBox.Location = New Point(93, 12)
        CurrencyComboBox.Name = "CurrencyComboBox"
        CurrencyComboBox.Size = New Size(96, 23)
        CurrencyComboBox.TabIndex = 12
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(6, 16)
        Label2.Name = "Label2"
        Label2.Size = New Size(80, 15)
        Label2.TabIndex = 11
        Label2.Text = "Currency MM"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(6, 40)
        Label4.Name = "Label4"
        Label4.Size = New Size(61, 15)
        Label4.TabIndex = 10
        Label4.Text = "Cash Flow"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(197, 16)
        Label1.Name = "Label1"
        Label1.Size = New Size(85, 15)
        Label1.TabIndex = 9
        Label1.Text = "Costs MM/day"
        ' 
        ' CostLabel
        ' 
        CostLabel.AutoSize = True
        CostLabel.Location = New Point(196, 42)
        CostLabel.Name = "CostLabel"
        CostLabel.Size = New Size(84, 15)
        CostLabel.TabIndex = 8
        CostLabel.Text = "Total Cost MM"
        ' 
        ' CostsPerDayTextBox
        ' 
        CostsPerDayTextBox.AcceptsReturn = True
        CostsPerDayTextBox.Location = New Point(299, 13)
        CostsPerDayTextBox.MaxLength = 0
        CostsPerDayTextBox.Name = "CostsPerDayTextBox"
        CostsPerDayTextBox.Size = New Size(97, 23)
        CostsPerDayTextBox.TabIndex = 7
        CostsPerDayTextBox.Text = "Costs per day"
        CostsPerDayTextBox.TextAlign = HorizontalAlignment.Right
        ' 
        ' CostTextBox
        ' 
        CostTextBox.AcceptsReturn = True
        CostTextBox.Location = New Point(299, 39)
        CostTextBox.MaxLength = 0
        CostTextBox.Name = "CostTextBox"
        CostTextBox.ReadOnly = True
        CostTextBox.Size = New Size(97, 23)
        CostTextBox.TabIndex = 6
        CostTextBox.Text = "Text1"
        CostTextBox.TextAlign = HorizontalAlignment.Right
        ' 
        ' ImportButton
        ' 
        ImportButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ImportButton.AutoSize = True
        ImportButton.Location = New Point(725, 49)
        ImportButton.Name = "ImportButton"
        ImportButton.Size = New Size(120, 25)
        ImportButton.TabIndex = 8
        ImportButton.Text = "Import from Excel"
        ' 
        ' clmID
        ' 
        DataGridViewCellStyle1.Format = "N0"
        DataGridViewCellStyle1.NullValue = Nothing
        clmID.DefaultCellStyle = DataGridViewCellStyle1
        clmID.HeaderText = "ID"
        clmID.Name = "clmID"
        clmID.ReadOnly = True
        clmID.SortMode = DataGridViewColumnSortMode.NotSortable
        clmID.Width = 30
        ' 
        ' clmType
        ' 
        clmType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        clmType.HeaderText = "Type"
        clmType.Items.AddRange(New Object() {"Well", "Change", "Curb", "ActivityGroup", "Other"})
        clmType.Name = "clmType"
        clmType.Width = 80
        ' 
        ' clmName
        ' 
        clmName.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        clmName.HeaderText = "Name"
        clmName.Name = "clmName"
        clmName.Resizable = DataGridViewTriState.True
        ' 
        ' clmCost
        ' 
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N3"
        DataGridViewCellStyle2.NullValue = Nothing
        clmCost.DefaultCellStyle = DataGridViewCellStyle2
        clmCost.HeaderText = "Fixed Cost MM"
        clmCost.Name = "clmCost"
        clmCost.SortMode = DataGridViewColumnSortMode.NotSortable
        clmCost.Width = 85
        ' 
        ' clmTotalCost
        ' 
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N3"
        clmTotalCost.DefaultCellStyle = DataGridViewCellStyle3
        clmTotalCost.HeaderText = "Total Cost MM"
        clmTotalCost.Name = "clmTotalCost"
        clmTotalCost.ReadOnly = True
        clmTotalCost.SortMode = DataGridViewColumnSortMode.NotSortable
        clmTotalCost.Width = 85
        ' 
        ' clmDuration
        ' 
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N1"
        DataGridViewCellStyle4.NullValue = Nothing
        clmDuration.DefaultCellStyle = DataGridViewCellStyle4
        clmDuration.HeaderText = "Duration"
        clmDuration.Name = "clmDuration"
        clmDuration.SortMode = DataGridViewColumnSortMode.NotSortable
        clmDuration.Width = 50
        ' 
        ' clmStart
        ' 
        DataGridViewCellStyle5.BackColor = SystemColors.Control
        DataGridViewCellStyle5.Format = "d"
        DataGridViewCellStyle5.NullValue = Nothing
        clmStart.DefaultCellStyle = DataGridViewCellStyle5
        clmStart.HeaderText = "Start"
        clmStart.Name = "clmStart"
        clmStart.ReadOnly = True
        clmStart.SortMode = DataGridViewColumnSortMode.NotSortable
        clmStart.Width = 80
        ' 
        ' clmFinish
        ' 
        DataGridViewCellStyle6.BackColor = SystemColors.Control
        DataGridViewCellStyle6.Format = "d"
        DataGridViewCellStyle6.NullValue = Nothing
        clmFinish.DefaultCellStyle = DataGridViewCellStyle6
        clmFinish.HeaderText = "Completion"
        clmFinish.Name = "clmFinish"
        clmFinish.ReadOnly = True
        clmFinish.SortMode = DataGridViewColumnSortMode.NotSortable
        clmFinish.Width = 80
        ' 
        ' ColorColumn
        ' 
        ColorColumn.BrowseButtonType = DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseExcelRange
        ColorColumn.HeaderText = "Color "
        ColorColumn.Name = "ColorColumn"
        ColorColumn.Resizable = DataGridViewTriState.True
        ' 
        ' clmRemarks
        ' 
        clmRemarks.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        clmRemarks.HeaderText = "Remarks"
        clmRemarks.Name = "clmRemarks"
        clmRemarks.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' EditWorkSequenceForm
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        ClientSize = New Size(883, 428)
        Controls.Add(Panel1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Location = New Point(0, 0)
        Name = "EditWorkSequenceForm"
        Text = "Edit Work Sequence Properties"
        Controls.SetChildIndex(Panel1, 0)
        CType(dgvWorkSequenceTable, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        CostsGroupBox.ResumeLayout(False)
        CostsGroupBox.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents dgvWorkSequenceTable As EvvezoDataGridView
    Friend WithEvents addItemButton As Button
    Friend WithEvents deleteItemButton As Button
    Friend WithEvents seqNameBox As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents StartDateBox As DateTimePicker
    Friend WithEvents moveUpButton As Button
    Friend WithEvents moveDownButton As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents KeepSkedCheckBox As CheckBox
    Friend WithEvents CostsGroupBox As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CostLabel As Label
    Friend WithEvents CostsPerDayTextBox As TextBox
    Friend WithEvents CostTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents CashFlowComboBox As ComboBox
    Friend WithEvents CurrencyComboBox As ComboBox
    Friend WithEvents ImportButton As Button
    Friend WithEvents clmID As DataGridViewTextBoxColumn
    Friend WithEvents clmType As DataGridViewComboBoxColumn
    Friend WithEvents clmName As DataGridViewComboBoxColumn
    Friend WithEvents clmCost As DataGridViewTextBoxColumn
    Friend WithEvents clmTotalCost As DataGridViewTextBoxColumn
    Friend WithEvents clmDuration As DataGridViewTextBoxColumn
    Friend WithEvents clmStart As DataGridViewTextBoxColumn
    Friend WithEvents clmFinish As DataGridViewTextBoxColumn
    Friend WithEvents ColorColumn As DataGridViewTextBoxBrowseColumn
    Friend WithEvents clmRemarks As DataGridViewTextBoxColumn
End Class
