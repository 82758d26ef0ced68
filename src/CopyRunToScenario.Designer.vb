<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyRunToScenario
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Copy_Button = New System.Windows.Forms.Button
        Me.Close_Button = New System.Windows.Forms.Button
        Me.CopyFromGroupBox = New System.Windows.Forms.GroupBox
        Me.DBItemBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU
        Me.DatabaseBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU
        Me.RunNameLabel = New System.Windows.Forms.Label
        Me.DatabaseLabel = New System.Windows.Forms.Label
        Me.CopyToGroupBox = New System.Windows.Forms.GroupBox
        Me.DestinationScenarioComboBox = New Syncfusion.WinForms.ListView.SfComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.dgvConflicts = New System.Windows.Forms.DataGridView
        Me.DestScenarioColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ConflictColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ActionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.AllEntitiesRadioButton = New System.Windows.Forms.RadioButton
        Me.SelectedEntitiesRadioButton = New System.Windows.Forms.RadioButton
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.StartTabPage = New System.Windows.Forms.TabPage
        Me.EntitiesSelection = New FUTURE.EvvezoFilteredSelectionEntities
        Me.ResultsTabPage = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1.SuspendLayout()
        Me.CopyFromGroupBox.SuspendLayout()
        Me.CopyToGroupBox.SuspendLayout()
        CType(Me.DestinationScenarioComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvConflicts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.StartTabPage.SuspendLayout()
        Me.ResultsTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Copy_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Close_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(175, 528)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(256, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Copy_Button
        '
        Me.Copy_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Copy_Button.AutoSize = True
        Me.Copy_Button.Location = New System.Drawing.Point(3, 3)
        Me.Copy_Button.Name = "Copy_Button"
        Me.Copy_Button.Size = New System.Drawing.Size(122, 25)
        Me.Copy_Button.TabIndex = 0
        Me.Copy_Button.Text = "Copy To Scenario(s)"
        '
        'Close_Button
        '
        Me.Close_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Close_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close_Button.Location = New System.Drawing.Point(131, 3)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(122, 25)
        Me.Close_Button.TabIndex = 1
        Me.Close_Button.Text = "Close"
        '
        'CopyFromGroupBox
        '
        Me.CopyFromGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyFromGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CopyFromGroupBox.Controls.Add(Me.DBItemBrowseControl)
        Me.CopyFromGroupBox.Controls.Add(Me.DatabaseBrowseControl)
        Me.CopyFromGroupBox.Controls.Add(Me.RunNameLabel)
        Me.CopyFromGroupBox.Controls.Add(Me.DatabaseLabel)
        Me.CopyFromGroupBox.Location = New System.Drawing.Point(6, 6)
        Me.CopyFromGroupBox.Name = "CopyFromGroupBox"
        Me.CopyFromGroupBox.Size = New System.Drawing.Size(562, 92)
        Me.CopyFromGroupBox.TabIndex = 0
        Me.CopyFromGroupBox.TabStop = False
        Me.CopyFromGroupBox.Text = "Read Settings From"
        '
        'DBItemBrowseControl
        '
        Me.DBItemBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBItemBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.DBItemBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DBItemBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DBItemBrowseControl.FileDialogTitle = "Open"
        Me.DBItemBrowseControl.Location = New System.Drawing.Point(85, 50)
        Me.DBItemBrowseControl.Name = "DBItemBrowseControl"
        Me.DBItemBrowseControl.ShowDBBackupFolder = False
        Me.DBItemBrowseControl.Size = New System.Drawing.Size(452, 24)
        Me.DBItemBrowseControl.TabIndex = 0
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = "Open"
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(85, 19)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.ShowDBBackupFolder = False
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(452, 24)
        Me.DatabaseBrowseControl.TabIndex = 2
        '
        'RunNameLabel
        '
        Me.RunNameLabel.AutoSize = True
        Me.RunNameLabel.Enabled = False
        Me.RunNameLabel.Location = New System.Drawing.Point(12, 53)
        Me.RunNameLabel.Name = "RunNameLabel"
        Me.RunNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunNameLabel.Size = New System.Drawing.Size(52, 15)
        Me.RunNameLabel.TabIndex = 3
        Me.RunNameLabel.Text = "Scenario"
        '
        'DatabaseLabel
        '
        Me.DatabaseLabel.AutoSize = True
        Me.DatabaseLabel.Location = New System.Drawing.Point(12, 22)
        Me.DatabaseLabel.Name = "DatabaseLabel"
        Me.DatabaseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatabaseLabel.Size = New System.Drawing.Size(55, 15)
        Me.DatabaseLabel.TabIndex = 1
        Me.DatabaseLabel.Text = "Database"
        '
        'CopyToGroupBox
        '
        Me.CopyToGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyToGroupBox.Controls.Add(Me.DestinationScenarioComboBox)
        Me.CopyToGroupBox.Controls.Add(Me.Label4)
        Me.CopyToGroupBox.Location = New System.Drawing.Point(6, 104)
        Me.CopyToGroupBox.Name = "CopyToGroupBox"
        Me.CopyToGroupBox.Size = New System.Drawing.Size(562, 59)
        Me.CopyToGroupBox.TabIndex = 1
        Me.CopyToGroupBox.TabStop = False
        Me.CopyToGroupBox.Text = "Write To"
        '
        'DestinationScenarioComboBox
        '
        Me.DestinationScenarioComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationScenarioComboBox.DropDownPosition = CType(8, Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment)
        Me.DestinationScenarioComboBox.Location = New System.Drawing.Point(85, 22)
        Me.DestinationScenarioComboBox.Name = "DestinationScenarioComboBox"
        Me.DestinationScenarioComboBox.Size = New System.Drawing.Size(452, 26)
        Me.DestinationScenarioComboBox.Style.TokenStyle.CloseButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DestinationScenarioComboBox.TabIndex = 1
        Me.DestinationScenarioComboBox.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Scenario(s)"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'dgvConflicts
        '
        Me.dgvConflicts.AllowUserToAddRows = False
        Me.dgvConflicts.AllowUserToDeleteRows = False
        Me.dgvConflicts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvConflicts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvConflicts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConflicts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DestScenarioColumn, Me.TypeColumn, Me.NameColumn, Me.ConflictColumn, Me.ActionColumn})
        Me.dgvConflicts.Location = New System.Drawing.Point(6, 6)
        Me.dgvConflicts.Name = "dgvConflicts"
        Me.dgvConflicts.ReadOnly = True
        Me.dgvConflicts.Size = New System.Drawing.Size(562, 470)
        Me.dgvConflicts.TabIndex = 3
        '
        'DestScenarioColumn
        '
        Me.DestScenarioColumn.HeaderText = "Scenario"
        Me.DestScenarioColumn.Name = "DestScenarioColumn"
        Me.DestScenarioColumn.ReadOnly = True
        '
        'TypeColumn
        '
        Me.TypeColumn.HeaderText = "Item Type"
        Me.TypeColumn.Name = "TypeColumn"
        Me.TypeColumn.ReadOnly = True
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Name"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        '
        'ConflictColumn
        '
        Me.ConflictColumn.HeaderText = "Conflict"
        Me.ConflictColumn.Name = "ConflictColumn"
        Me.ConflictColumn.ReadOnly = True
        '
        'ActionColumn
        '
        Me.ActionColumn.HeaderText = "Action Taken"
        Me.ActionColumn.Name = "ActionColumn"
        Me.ActionColumn.ReadOnly = True
        '
        'AllEntitiesRadioButton
        '
        Me.AllEntitiesRadioButton.AutoSize = True
        Me.AllEntitiesRadioButton.Location = New System.Drawing.Point(6, 169)
        Me.AllEntitiesRadioButton.Name = "AllEntitiesRadioButton"
        Me.AllEntitiesRadioButton.Size = New System.Drawing.Size(171, 19)
        Me.AllEntitiesRadioButton.TabIndex = 2
        Me.AllEntitiesRadioButton.TabStop = True
        Me.AllEntitiesRadioButton.Text = "Copy settings for all entities"
        Me.AllEntitiesRadioButton.UseVisualStyleBackColor = True
        '
        'SelectedEntitiesRadioButton
        '
        Me.SelectedEntitiesRadioButton.AutoSize = True
        Me.SelectedEntitiesRadioButton.Location = New System.Drawing.Point(6, 192)
        Me.SelectedEntitiesRadioButton.Name = "SelectedEntitiesRadioButton"
        Me.SelectedEntitiesRadioButton.Size = New System.Drawing.Size(197, 19)
        Me.SelectedEntitiesRadioButton.TabIndex = 3
        Me.SelectedEntitiesRadioButton.TabStop = True
        Me.SelectedEntitiesRadioButton.Text = "Copy settings for chosen entities"
        Me.SelectedEntitiesRadioButton.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Item Type"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 120
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 121
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Conflict"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 121
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Action Taken"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 120
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.StartTabPage)
        Me.TabControl1.Controls.Add(Me.ResultsTabPage)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(582, 510)
        Me.TabControl1.TabIndex = 0
        '
        'StartTabPage
        '
        Me.StartTabPage.Controls.Add(Me.EntitiesSelection)
        Me.StartTabPage.Controls.Add(Me.CopyFromGroupBox)
        Me.StartTabPage.Controls.Add(Me.CopyToGroupBox)
        Me.StartTabPage.Controls.Add(Me.SelectedEntitiesRadioButton)
        Me.StartTabPage.Controls.Add(Me.AllEntitiesRadioButton)
        Me.StartTabPage.Location = New System.Drawing.Point(4, 24)
        Me.StartTabPage.Name = "StartTabPage"
        Me.StartTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.StartTabPage.Size = New System.Drawing.Size(574, 482)
        Me.StartTabPage.TabIndex = 0
        Me.StartTabPage.Text = "Set-up"
        Me.StartTabPage.UseVisualStyleBackColor = True
        '
        'EntitiesSelection
        '
        Me.EntitiesSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntitiesSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EntitiesSelection.Location = New System.Drawing.Point(6, 217)
        Me.EntitiesSelection.Name = "EntitiesSelection"
        Me.EntitiesSelection.Size = New System.Drawing.Size(562, 259)
        Me.EntitiesSelection.TabIndex = 4
        '
        'ResultsTabPage
        '
        Me.ResultsTabPage.Controls.Add(Me.dgvConflicts)
        Me.ResultsTabPage.Location = New System.Drawing.Point(4, 24)
        Me.ResultsTabPage.Name = "ResultsTabPage"
        Me.ResultsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ResultsTabPage.Size = New System.Drawing.Size(574, 482)
        Me.ResultsTabPage.TabIndex = 1
        Me.ResultsTabPage.Text = "Results"
        Me.ResultsTabPage.UseVisualStyleBackColor = True
        '
        'CopyRunToScenario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New System.Drawing.Size(606, 571)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CopyRunToScenario"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Read Scenario Settings from Scenario in Database"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.CopyFromGroupBox.ResumeLayout(False)
        Me.CopyFromGroupBox.PerformLayout()
        Me.CopyToGroupBox.ResumeLayout(False)
        Me.CopyToGroupBox.PerformLayout()
        CType(Me.DestinationScenarioComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvConflicts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.StartTabPage.ResumeLayout(False)
        Me.StartTabPage.PerformLayout()
        Me.ResultsTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Copy_Button As System.Windows.Forms.Button
    Friend WithEvents Close_Button As System.Windows.Forms.Button
    Friend WithEvents CopyFromGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CopyToGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents RunNameLabel As System.Windows.Forms.Label
    Public WithEvents DatabaseLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents dgvConflicts As System.Windows.Forms.DataGridView
    Friend WithEvents SelectedEntitiesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AllEntitiesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents StartTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DestinationScenarioComboBox As Syncfusion.WinForms.ListView.SfComboBox
    Friend WithEvents DestScenarioColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConflictColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EntitiesSelection As EvvezoFilteredSelectionEntities
    Friend WithEvents DatabaseBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents DBItemBrowseControl As EvvezoDropdownBrowseMRU
End Class
