<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ForecastsForm
    Inherits EditNonEntityInModelForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ForecastsForm))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddNewForecastToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteForecastToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetAsRollUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetAsStandardForecastToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetAsVariantForecastToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addItemButton = New System.Windows.Forms.Button()
        Me.deleteItemButton = New System.Windows.Forms.Button()
        Me.moveDownButton = New System.Windows.Forms.Button()
        Me.moveUpButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ForecastTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.VariantRadioButton = New System.Windows.Forms.RadioButton()
        Me.StandardRadioButton = New System.Windows.Forms.RadioButton()
        Me.RollupRadioButton = New System.Windows.Forms.RadioButton()
        Me.NoteExplainingVariants = New System.Windows.Forms.Label()
        Me.dgvForecasts = New FUTURE.ParentChildDataGridView()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ForecastTypeGroupBox.SuspendLayout()
        CType(Me.dgvForecasts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewForecastToolStripMenuItem, Me.DeleteForecastToolStripMenuItem, Me.ToolStripSeparator1, Me.CheckSelectedToolStripMenuItem, Me.UncheckSelectedToolStripMenuItem, Me.ToolStripSeparator2, Me.SetAsRollUpToolStripMenuItem, Me.SetAsStandardForecastToolStripMenuItem, Me.SetAsVariantForecastToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(202, 170)
        '
        'AddNewForecastToolStripMenuItem
        '
        Me.AddNewForecastToolStripMenuItem.Name = "AddNewForecastToolStripMenuItem"
        Me.AddNewForecastToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.AddNewForecastToolStripMenuItem.Text = "Add New Forecast"
        '
        'DeleteForecastToolStripMenuItem
        '
        Me.DeleteForecastToolStripMenuItem.Name = "DeleteForecastToolStripMenuItem"
        Me.DeleteForecastToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DeleteForecastToolStripMenuItem.Text = "Delete Forecast"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(198, 6)
        '
        'CheckSelectedToolStripMenuItem
        '
        Me.CheckSelectedToolStripMenuItem.Name = "CheckSelectedToolStripMenuItem"
        Me.CheckSelectedToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.CheckSelectedToolStripMenuItem.Text = "Check Selected"
        '
        'UncheckSelectedToolStripMenuItem
        '
        Me.UncheckSelectedToolStripMenuItem.Name = "UncheckSelectedToolStripMenuItem"
        Me.UncheckSelectedToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.UncheckSelectedToolStripMenuItem.Text = "Uncheck Selected"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(198, 6)
        '
        'SetAsRollUpToolStripMenuItem
        '
        Me.SetAsRollUpToolStripMenuItem.Name = "SetAsRollUpToolStripMenuItem"
        Me.SetAsRollUpToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SetAsRollUpToolStripMenuItem.Text = "Set as Roll-Up Forecast"
        '
        'SetAsStandardForecastToolStripMenuItem
        '
        Me.SetAsStandardForecastToolStripMenuItem.Name = "SetAsStandardForecastToolStripMenuItem"
        Me.SetAsStandardForecastToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SetAsStandardForecastToolStripMenuItem.Text = "Set as Standard Forecast"
        '
        'SetAsVariantForecastToolStripMenuItem
        '
        Me.SetAsVariantForecastToolStripMenuItem.Name = "SetAsVariantForecastToolStripMenuItem"
        Me.SetAsVariantForecastToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SetAsVariantForecastToolStripMenuItem.Text = "Set as Variant Forecast"
        '
        'addItemButton
        '
        Me.addItemButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.addItemButton.AutoSize = True
        Me.addItemButton.Location = New System.Drawing.Point(221, 354)
        Me.addItemButton.Name = "addItemButton"
        Me.addItemButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.addItemButton.Size = New System.Drawing.Size(109, 25)
        Me.addItemButton.TabIndex = 2
        Me.addItemButton.Text = "Add new forecast"
        Me.addItemButton.UseVisualStyleBackColor = True
        '
        'deleteItemButton
        '
        Me.deleteItemButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.deleteItemButton.AutoSize = True
        Me.deleteItemButton.Location = New System.Drawing.Point(587, 354)
        Me.deleteItemButton.Name = "deleteItemButton"
        Me.deleteItemButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.deleteItemButton.Size = New System.Drawing.Size(97, 25)
        Me.deleteItemButton.TabIndex = 5
        Me.deleteItemButton.Text = "Delete forecast"
        Me.deleteItemButton.UseVisualStyleBackColor = True
        '
        'moveDownButton
        '
        Me.moveDownButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.moveDownButton.AutoSize = True
        Me.moveDownButton.Location = New System.Drawing.Point(468, 354)
        Me.moveDownButton.Name = "moveDownButton"
        Me.moveDownButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.moveDownButton.Size = New System.Drawing.Size(107, 25)
        Me.moveDownButton.TabIndex = 4
        Me.moveDownButton.Text = "Move item down"
        Me.moveDownButton.UseVisualStyleBackColor = True
        '
        'moveUpButton
        '
        Me.moveUpButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.moveUpButton.AutoSize = True
        Me.moveUpButton.Location = New System.Drawing.Point(349, 354)
        Me.moveUpButton.Name = "moveUpButton"
        Me.moveUpButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.moveUpButton.Size = New System.Drawing.Size(97, 25)
        Me.moveUpButton.TabIndex = 3
        Me.moveUpButton.Text = "Move item up"
        Me.moveUpButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.ForecastTypeGroupBox)
        Me.Panel1.Controls.Add(Me.NoteExplainingVariants)
        Me.Panel1.Controls.Add(Me.addItemButton)
        Me.Panel1.Controls.Add(Me.deleteItemButton)
        Me.Panel1.Controls.Add(Me.moveDownButton)
        Me.Panel1.Controls.Add(Me.moveUpButton)
        Me.Panel1.Controls.Add(Me.dgvForecasts)
        Me.Panel1.Location = New System.Drawing.Point(0, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(912, 506)
        Me.Panel1.TabIndex = 1
        '
        'ForecastTypeGroupBox
        '
        Me.ForecastTypeGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ForecastTypeGroupBox.Controls.Add(Me.VariantRadioButton)
        Me.ForecastTypeGroupBox.Controls.Add(Me.StandardRadioButton)
        Me.ForecastTypeGroupBox.Controls.Add(Me.RollupRadioButton)
        Me.ForecastTypeGroupBox.Location = New System.Drawing.Point(15, 354)
        Me.ForecastTypeGroupBox.Name = "ForecastTypeGroupBox"
        Me.ForecastTypeGroupBox.Size = New System.Drawing.Size(180, 94)
        Me.ForecastTypeGroupBox.TabIndex = 6
        Me.ForecastTypeGroupBox.TabStop = False
        Me.ForecastTypeGroupBox.Text = "Current Forecast"
        '
        'VariantRadioButton
        '
        Me.VariantRadioButton.AutoSize = True
        Me.VariantRadioButton.Location = New System.Drawing.Point(7, 68)
        Me.VariantRadioButton.Name = "VariantRadioButton"
        Me.VariantRadioButton.Size = New System.Drawing.Size(108, 19)
        Me.VariantRadioButton.TabIndex = 2
        Me.VariantRadioButton.TabStop = True
        Me.VariantRadioButton.Text = "Variant Forecast"
        Me.VariantRadioButton.UseVisualStyleBackColor = True
        '
        'StandardRadioButton
        '
        Me.StandardRadioButton.AutoSize = True
        Me.StandardRadioButton.Location = New System.Drawing.Point(6, 45)
        Me.StandardRadioButton.Name = "StandardRadioButton"
        Me.StandardRadioButton.Size = New System.Drawing.Size(119, 19)
        Me.StandardRadioButton.TabIndex = 1
        Me.StandardRadioButton.TabStop = True
        Me.StandardRadioButton.Text = "Standard Forecast"
        Me.StandardRadioButton.UseVisualStyleBackColor = True
        '
        'RollupRadioButton
        '
        Me.RollupRadioButton.AutoSize = True
        Me.RollupRadioButton.Location = New System.Drawing.Point(7, 22)
        Me.RollupRadioButton.Name = "RollupRadioButton"
        Me.RollupRadioButton.Size = New System.Drawing.Size(112, 19)
        Me.RollupRadioButton.TabIndex = 0
        Me.RollupRadioButton.TabStop = True
        Me.RollupRadioButton.Text = "Roll-Up Forecast"
        Me.RollupRadioButton.UseVisualStyleBackColor = True
        '
        'NoteExplainingVariants
        '
        Me.NoteExplainingVariants.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoteExplainingVariants.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
        Me.NoteExplainingVariants.Location = New System.Drawing.Point(9, 457)
        Me.NoteExplainingVariants.Name = "NoteExplainingVariants"
        Me.NoteExplainingVariants.Size = New System.Drawing.Size(891, 38)
        Me.NoteExplainingVariants.TabIndex = 4
        Me.NoteExplainingVariants.Text = resources.GetString("NoteExplainingVariants.Text")
        '
        'dgvForecasts
        '
        Me.dgvForecasts.AllowUserToAddRows = False
        Me.dgvForecasts.AllowUserToDeleteRows = False
        Me.dgvForecasts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvForecasts.ContextMenuStrip = Me.ContextMenuStrip1
        Me.dgvForecasts.IsBuiltInContextMenuEnabled = False
        Me.dgvForecasts.Location = New System.Drawing.Point(12, 9)
        Me.dgvForecasts.Name = "dgvForecasts"
        Me.dgvForecasts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvForecasts.Size = New System.Drawing.Size(888, 335)
        Me.dgvForecasts.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOk.Location = New System.Drawing.Point(365, 515)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(81, 25)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(468, 515)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(81, 25)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.FillWeight = 72.7802!
        Me.DataGridViewTextBoxColumn1.HeaderText = ""
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.FillWeight = 72.7802!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Uncertainty Scenarios"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.FillWeight = 72.7802!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Project Groups"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.FillWeight = 72.7802!
        Me.DataGridViewTextBoxColumn4.HeaderText = "Ungrouped Projects"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.FillWeight = 208.8792!
        Me.DataGridViewTextBoxColumn5.HeaderText = ""
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 100
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 287
        '
        'ForecastsForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(912, 552)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.MaximumSize = New System.Drawing.Size(10000, 10000)
        Me.Name = "ForecastsForm"
        Me.Text = "Add/Edit Forecasts"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ForecastTypeGroupBox.ResumeLayout(False)
        Me.ForecastTypeGroupBox.PerformLayout()
        CType(Me.dgvForecasts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvForecasts As ParentChildDataGridView
    Public WithEvents addItemButton As System.Windows.Forms.Button
    Public WithEvents deleteItemButton As System.Windows.Forms.Button
    Public WithEvents moveDownButton As System.Windows.Forms.Button
    Public WithEvents moveUpButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddNewForecastToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteForecastToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetAsRollUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoteExplainingVariants As System.Windows.Forms.Label
    Friend WithEvents ForecastTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents VariantRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents StandardRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RollupRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SetAsStandardForecastToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetAsVariantForecastToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
