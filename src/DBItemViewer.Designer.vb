<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBItemViewer
    Inherits FutureGUIDockableControl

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
        Me.components = New System.ComponentModel.Container()
        Me.DBItemViewerSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.DBItemDataGridView = New EvvezoDataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnitsTitleLabel = New System.Windows.Forms.Label()
        Me.UnitsDropDownComboBox = New System.Windows.Forms.ComboBox()
        Me.AuthorTitleLabel = New System.Windows.Forms.Label()
        Me.AuthorLabel = New System.Windows.Forms.Label()
        Me.DateAddedTitleLabel = New System.Windows.Forms.Label()
        Me.DateAddedLabel = New System.Windows.Forms.Label()
        Me.SourceTitleLabel = New System.Windows.Forms.Label()
        Me.SourceRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.LockTitleLabel = New System.Windows.Forms.Label()
        Me.LockLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        CType(Me.DBItemViewerSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DBItemViewerSplitContainer.Panel1.SuspendLayout()
        Me.DBItemViewerSplitContainer.Panel2.SuspendLayout()
        Me.DBItemViewerSplitContainer.SuspendLayout()
        CType(Me.DBItemDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DBItemViewerSplitContainer
        '
        Me.DBItemViewerSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBItemViewerSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.DBItemViewerSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.DBItemViewerSplitContainer.Name = "DBItemViewerSplitContainer"
        Me.DBItemViewerSplitContainer.Panel1.Controls.Add(Me.DBItemDataGridView)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.UnitsTitleLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.UnitsDropDownComboBox)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.AuthorTitleLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.AuthorLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.DateAddedTitleLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.DateAddedLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.SourceTitleLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.SourceRichTextBox)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.LockTitleLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.LockLabel)
        Me.DBItemViewerSplitContainer.Panel2.Controls.Add(Me.CloseButton)
        Me.DBItemViewerSplitContainer.Panel2MinSize = 200
        Me.DBItemViewerSplitContainer.Size = New System.Drawing.Size(708, 521)
        Me.DBItemViewerSplitContainer.SplitterDistance = 504
        Me.DBItemViewerSplitContainer.TabIndex = 0
        '
        'DBItemDataGridView
        '
        Me.DBItemDataGridView.AllowUserToAddRows = False
        Me.DBItemDataGridView.AllowUserToDeleteRows = False
        Me.DBItemDataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DBItemDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DBItemDataGridView.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DBItemDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBItemDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.DBItemDataGridView.Name = "DBItemDataGridView"
        Me.DBItemDataGridView.ReadOnly = True
        Me.DBItemDataGridView.Size = New System.Drawing.Size(504, 521)
        Me.DBItemDataGridView.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(145, 26)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'UnitsTitleLabel
        '
        Me.UnitsTitleLabel.AutoSize = True
        Me.UnitsTitleLabel.Location = New System.Drawing.Point(14, 15)
        Me.UnitsTitleLabel.Name = "UnitsTitleLabel"
        Me.UnitsTitleLabel.Size = New System.Drawing.Size(37, 15)
        Me.UnitsTitleLabel.TabIndex = 0
        Me.UnitsTitleLabel.Text = "Units:"
        '
        'UnitsDropDownComboBox
        '
        Me.UnitsDropDownComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UnitsDropDownComboBox.Items.AddRange(New Object() {"Field", "Metric"})
        Me.UnitsDropDownComboBox.Location = New System.Drawing.Point(17, 33)
        Me.UnitsDropDownComboBox.Name = "UnitsDropDownComboBox"
        Me.UnitsDropDownComboBox.Size = New System.Drawing.Size(121, 23)
        Me.UnitsDropDownComboBox.TabIndex = 1
        '
        'AuthorTitleLabel
        '
        Me.AuthorTitleLabel.AutoSize = True
        Me.AuthorTitleLabel.Location = New System.Drawing.Point(14, 75)
        Me.AuthorTitleLabel.Name = "AuthorTitleLabel"
        Me.AuthorTitleLabel.Size = New System.Drawing.Size(47, 15)
        Me.AuthorTitleLabel.TabIndex = 2
        Me.AuthorTitleLabel.Text = "Author:"
        '
        'AuthorLabel
        '
        Me.AuthorLabel.AutoSize = True
        Me.AuthorLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AuthorLabel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.AuthorLabel.Location = New System.Drawing.Point(14, 93)
        Me.AuthorLabel.Name = "AuthorLabel"
        Me.AuthorLabel.Size = New System.Drawing.Size(29, 15)
        Me.AuthorLabel.TabIndex = 3
        '
        'DateAddedTitleLabel
        '
        Me.DateAddedTitleLabel.AutoSize = True
        Me.DateAddedTitleLabel.Location = New System.Drawing.Point(14, 120)
        Me.DateAddedTitleLabel.Name = "DateAddedTitleLabel"
        Me.DateAddedTitleLabel.Size = New System.Drawing.Size(70, 15)
        Me.DateAddedTitleLabel.TabIndex = 4
        Me.DateAddedTitleLabel.Text = "Date added:"
        '
        'DateAddedLabel
        '
        Me.DateAddedLabel.AutoSize = True
        Me.DateAddedLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DateAddedLabel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.DateAddedLabel.Location = New System.Drawing.Point(14, 138)
        Me.DateAddedLabel.Name = "DateAddedLabel"
        Me.DateAddedLabel.Size = New System.Drawing.Size(29, 15)
        Me.DateAddedLabel.TabIndex = 5
        '
        'SourceTitleLabel
        '
        Me.SourceTitleLabel.AutoSize = True
        Me.SourceTitleLabel.Location = New System.Drawing.Point(14, 165)
        Me.SourceTitleLabel.Name = "SourceTitleLabel"
        Me.SourceTitleLabel.Size = New System.Drawing.Size(46, 15)
        Me.SourceTitleLabel.TabIndex = 6
        Me.SourceTitleLabel.Text = "Source:"
        '
        'SourceRichTextBox
        '
        Me.SourceRichTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceRichTextBox.Location = New System.Drawing.Point(17, 183)
        Me.SourceRichTextBox.Name = "SourceRichTextBox"
        Me.SourceRichTextBox.ReadOnly = True
        Me.SourceRichTextBox.Size = New System.Drawing.Size(171, 90)
        Me.SourceRichTextBox.TabIndex = 7
        Me.SourceRichTextBox.Text = ""
        '
        'LockTitleLabel
        '
        Me.LockTitleLabel.AutoSize = True
        Me.LockTitleLabel.Location = New System.Drawing.Point(14, 285)
        Me.LockTitleLabel.Name = "LockTitleLabel"
        Me.LockTitleLabel.Size = New System.Drawing.Size(64, 15)
        Me.LockTitleLabel.TabIndex = 8
        Me.LockTitleLabel.Text = "Locked by:"
        '
        'LockLabel
        '
        Me.LockLabel.AutoSize = True
        Me.LockLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LockLabel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LockLabel.Location = New System.Drawing.Point(14, 303)
        Me.LockLabel.Name = "LockLabel"
        Me.LockLabel.Size = New System.Drawing.Size(29, 15)
        Me.LockLabel.TabIndex = 9
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.Location = New System.Drawing.Point(113, 486)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 10
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'DBItemViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 521)
        Me.Controls.Add(Me.DBItemViewerSplitContainer)
        Me.Name = "DBItemViewer"
        Me.Text = "DBItemViewer"
        Me.DBItemViewerSplitContainer.Panel1.ResumeLayout(False)
        Me.DBItemViewerSplitContainer.Panel2.ResumeLayout(False)
        Me.DBItemViewerSplitContainer.Panel2.PerformLayout()
        CType(Me.DBItemViewerSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DBItemViewerSplitContainer.ResumeLayout(False)
        CType(Me.DBItemDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DBItemViewerSplitContainer As SplitContainer
    Friend WithEvents DBItemDataGridView As EvvezoDataGridView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UnitsTitleLabel As Label
    Friend WithEvents UnitsDropDownComboBox As ComboBox
    Friend WithEvents AuthorTitleLabel As Label
    Friend WithEvents AuthorLabel As Label
    Friend WithEvents DateAddedTitleLabel As Label
    Friend WithEvents DateAddedLabel As Label
    Friend WithEvents SourceTitleLabel As Label
    Friend WithEvents SourceRichTextBox As RichTextBox
    Friend WithEvents LockTitleLabel As Label
    Friend WithEvents LockLabel As Label
    Friend WithEvents CloseButton As Button
End Class
