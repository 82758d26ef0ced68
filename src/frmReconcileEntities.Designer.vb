<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReconcileEntities
    Inherits FutureBaseModalForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReconcileEntities))
        Me.dgvReconcileEntities = New System.Windows.Forms.DataGridView()
        Me.clmEntityName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToEmptyRunsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToAllRunsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyFromToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RenameAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteFromAllRunsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.HideCommonEntitiesCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.dgvReconcileEntities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvReconcileEntities
        '
        Me.dgvReconcileEntities.AllowUserToAddRows = False
        Me.dgvReconcileEntities.AllowUserToDeleteRows = False
        Me.dgvReconcileEntities.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvReconcileEntities.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvReconcileEntities.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmEntityName})
        Me.dgvReconcileEntities.ContextMenuStrip = Me.ContextMenuStrip1
        Me.dgvReconcileEntities.Location = New System.Drawing.Point(12, 12)
        Me.dgvReconcileEntities.Name = "dgvReconcileEntities"
        Me.dgvReconcileEntities.ReadOnly = True
        Me.dgvReconcileEntities.Size = New System.Drawing.Size(580, 398)
        Me.dgvReconcileEntities.TabIndex = 0
        '
        'clmEntityName
        '
        Me.clmEntityName.HeaderText = "Name"
        Me.clmEntityName.Name = "clmEntityName"
        Me.clmEntityName.ReadOnly = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenameToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator2, Me.CopyToToolStripMenuItem, Me.CopyFromToolStripMenuItem, Me.ToolStripSeparator1, Me.RenameAllToolStripMenuItem, Me.DeleteFromAllRunsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 148)
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'CopyToToolStripMenuItem
        '
        Me.CopyToToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToEmptyRunsToolStripMenuItem, Me.CopyToAllRunsToolStripMenuItem})
        Me.CopyToToolStripMenuItem.Name = "CopyToToolStripMenuItem"
        Me.CopyToToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.CopyToToolStripMenuItem.Text = "Copy to"
        '
        'CopyToEmptyRunsToolStripMenuItem
        '
        Me.CopyToEmptyRunsToolStripMenuItem.Name = "CopyToEmptyRunsToolStripMenuItem"
        Me.CopyToEmptyRunsToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.CopyToEmptyRunsToolStripMenuItem.Text = "Empty Runs"
        '
        'CopyToAllRunsToolStripMenuItem
        '
        Me.CopyToAllRunsToolStripMenuItem.Name = "CopyToAllRunsToolStripMenuItem"
        Me.CopyToAllRunsToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.CopyToAllRunsToolStripMenuItem.Text = "All Runs"
        '
        'CopyFromToolStripMenuItem
        '
        Me.CopyFromToolStripMenuItem.Name = "CopyFromToolStripMenuItem"
        Me.CopyFromToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.CopyFromToolStripMenuItem.Text = "Copy from"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'RenameAllToolStripMenuItem
        '
        Me.RenameAllToolStripMenuItem.Name = "RenameAllToolStripMenuItem"
        Me.RenameAllToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RenameAllToolStripMenuItem.Text = "Rename in all Runs"
        '
        'DeleteFromAllRunsToolStripMenuItem
        '
        Me.DeleteFromAllRunsToolStripMenuItem.Name = "DeleteFromAllRunsToolStripMenuItem"
        Me.DeleteFromAllRunsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DeleteFromAllRunsToolStripMenuItem.Text = "Delete from all Runs"
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OKButton.AutoSize = True
        Me.OKButton.Location = New System.Drawing.Point(219, 429)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(306, 429)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(81, 25)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'HideCommonEntitiesCheckBox
        '
        Me.HideCommonEntitiesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HideCommonEntitiesCheckBox.AutoSize = True
        Me.HideCommonEntitiesCheckBox.Location = New System.Drawing.Point(16, 427)
        Me.HideCommonEntitiesCheckBox.Name = "HideCommonEntitiesCheckBox"
        Me.HideCommonEntitiesCheckBox.Size = New System.Drawing.Size(91, 17)
        Me.HideCommonEntitiesCheckBox.TabIndex = 3
        Me.HideCommonEntitiesCheckBox.Text = "Hide common"
        Me.HideCommonEntitiesCheckBox.UseVisualStyleBackColor = True
        '
        'frmReconcileEntities
        '
        Me.AcceptButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(604, 466)
        Me.Controls.Add(Me.HideCommonEntitiesCheckBox)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.dgvReconcileEntities)
        Me.Controls.Add(Me.OKButton)
        Me.Name = "frmReconcileEntities"
        Me.Text = "Form1"
        CType(Me.dgvReconcileEntities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvReconcileEntities As DataGridView
    Friend WithEvents OKButton As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents RenameAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents DeleteFromAllRunsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents CopyFromToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToEmptyRunsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToAllRunsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents clmEntityName As DataGridViewTextBoxColumn
    Friend WithEvents HideCommonEntitiesCheckBox As CheckBox
End Class
