<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelectEntityForm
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
        Me.ParentControlsPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.EntitiesListBox = New System.Windows.Forms.ListBox()
        Me.SelectAllButton = New System.Windows.Forms.Button()
        Me.editModeFrame = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.EditTableOption = New System.Windows.Forms.RadioButton()
        Me.indivEditsOption = New System.Windows.Forms.RadioButton()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ParentControlsPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.editModeFrame.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ParentControlsPanel
        '
        Me.ParentControlsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParentControlsPanel.Controls.Add(Me.GroupBox1)
        Me.ParentControlsPanel.Controls.Add(Me.editModeFrame)
        Me.ParentControlsPanel.Controls.Add(Me.Cancel_Button)
        Me.ParentControlsPanel.Controls.Add(Me.DeleteButton)
        Me.ParentControlsPanel.Controls.Add(Me.OKButton)
        Me.ParentControlsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ParentControlsPanel.Name = "ParentControlsPanel"
        Me.ParentControlsPanel.Size = New System.Drawing.Size(264, 269)
        Me.ParentControlsPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.EntitiesListBox)
        Me.GroupBox1.Controls.Add(Me.SelectAllButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(258, 152)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Items To Edit"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 59)
        Me.Label1.MaximumSize = New System.Drawing.Size(75, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 60)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "(use 'Ctrl' key for multiple selection)"
        '
        'EntitiesListBox
        '
        Me.EntitiesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntitiesListBox.DisplayMember = "Name"
        Me.EntitiesListBox.FormattingEnabled = True
        Me.EntitiesListBox.ItemHeight = 15
        Me.EntitiesListBox.Location = New System.Drawing.Point(91, 16)
        Me.EntitiesListBox.Name = "EntitiesListBox"
        Me.EntitiesListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.EntitiesListBox.Size = New System.Drawing.Size(161, 109)
        Me.EntitiesListBox.Sorted = True
        Me.EntitiesListBox.TabIndex = 5
        '
        'SelectAllButton
        '
        Me.SelectAllButton.AutoSize = True
        Me.SelectAllButton.Location = New System.Drawing.Point(10, 19)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(75, 25)
        Me.SelectAllButton.TabIndex = 3
        Me.SelectAllButton.Text = "Select All"
        '
        'editModeFrame
        '
        Me.editModeFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
            Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.editModeFrame.AutoSize = True
        Me.editModeFrame.Controls.Add(Me.TableLayoutPanel1)
        Me.editModeFrame.Location = New System.Drawing.Point(3, 166)
        Me.editModeFrame.Name = "editModeFrame"
        Me.editModeFrame.Size = New System.Drawing.Size(258, 74)
        Me.editModeFrame.TabIndex = 9
        Me.editModeFrame.TabStop = False
        Me.editModeFrame.Text = "Multiple Selection"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.EditTableOption, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.indivEditsOption, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(252, 52)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'EditTableOption
        '
        Me.EditTableOption.AutoEllipsis = True
        Me.EditTableOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditTableOption.Location = New System.Drawing.Point(3, 29)
        Me.EditTableOption.Name = "EditTableOption"
        Me.EditTableOption.Size = New System.Drawing.Size(246, 20)
        Me.EditTableOption.TabIndex = 1
        Me.EditTableOption.TabStop = True
        Me.EditTableOption.Text = "Edit Table of Selected Entities"
        '
        'indivEditsOption
        '
        Me.indivEditsOption.Checked = True
        Me.indivEditsOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.indivEditsOption.Location = New System.Drawing.Point(3, 3)
        Me.indivEditsOption.Name = "indivEditsOption"
        Me.indivEditsOption.Size = New System.Drawing.Size(246, 20)
        Me.indivEditsOption.TabIndex = 0
        Me.indivEditsOption.TabStop = True
        Me.indivEditsOption.Text = "Edit Selected Entities One-by-One"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Button.Location = New System.Drawing.Point(176, 245)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 24)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Close"
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DeleteButton.AutoSize = True
        Me.DeleteButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DeleteButton.Location = New System.Drawing.Point(95, 245)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 24)
        Me.DeleteButton.TabIndex = 1
        Me.DeleteButton.Text = "Delete"
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OKButton.AutoSize = True
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.Location = New System.Drawing.Point(14, 245)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 24)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "Edit"
        '
        'SelectEntityForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(264, 281)
        Me.Controls.Add(Me.ParentControlsPanel)
        Me.MinimumSize = New System.Drawing.Size(280, 320)
        Me.Name = "SelectEntityForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "SelectEntityForm"
        Me.ParentControlsPanel.ResumeLayout(False)
        Me.ParentControlsPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.editModeFrame.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents OKButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents SelectAllButton As Button
    Friend WithEvents EntitiesListBox As ListBox
    Friend WithEvents editModeFrame As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents EditTableOption As RadioButton
    Friend WithEvents indivEditsOption As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Protected Friend WithEvents ParentControlsPanel As Panel
End Class
