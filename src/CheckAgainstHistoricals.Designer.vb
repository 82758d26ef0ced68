<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CheckAgainstHistoricals
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CheckAgainstHistoricals))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.sdgvMergedData = New EvvezoDataGridView()
        Me.ShowAllOption = New System.Windows.Forms.RadioButton()
        Me.ShowDiffOption = New System.Windows.Forms.RadioButton()
        Me.ShowSameOption = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.sdgvMergedData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 48)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OKButton.AutoSize = True
        Me.OKButton.Location = New System.Drawing.Point(209, 374)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 5
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(296, 374)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(81, 25)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'sdgvMergedData
        '
        Me.sdgvMergedData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.sdgvMergedData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sdgvMergedData.ContextMenuStrip = Me.ContextMenuStrip1
        Me.sdgvMergedData.Location = New System.Drawing.Point(12, 41)
        Me.sdgvMergedData.Name = "sdgvMergedData"
        Me.sdgvMergedData.Size = New System.Drawing.Size(560, 314)
        Me.sdgvMergedData.TabIndex = 7
        '
        'ShowAllOption
        '
        Me.ShowAllOption.Appearance = System.Windows.Forms.Appearance.Button
        Me.ShowAllOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowAllOption.Location = New System.Drawing.Point(3, 3)
        Me.ShowAllOption.Name = "ShowAllOption"
        Me.ShowAllOption.Size = New System.Drawing.Size(188, 29)
        Me.ShowAllOption.TabIndex = 9
        Me.ShowAllOption.TabStop = True
        Me.ShowAllOption.Text = "Show All"
        Me.ShowAllOption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ShowAllOption.UseVisualStyleBackColor = True
        '
        'ShowDiffOption
        '
        Me.ShowDiffOption.Appearance = System.Windows.Forms.Appearance.Button
        Me.ShowDiffOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowDiffOption.Location = New System.Drawing.Point(197, 3)
        Me.ShowDiffOption.Name = "ShowDiffOption"
        Me.ShowDiffOption.Size = New System.Drawing.Size(188, 29)
        Me.ShowDiffOption.TabIndex = 10
        Me.ShowDiffOption.TabStop = True
        Me.ShowDiffOption.Text = "Show Differences"
        Me.ShowDiffOption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ShowDiffOption.UseVisualStyleBackColor = True
        '
        'ShowSameOption
        '
        Me.ShowSameOption.Appearance = System.Windows.Forms.Appearance.Button
        Me.ShowSameOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowSameOption.Location = New System.Drawing.Point(391, 3)
        Me.ShowSameOption.Name = "ShowSameOption"
        Me.ShowSameOption.Size = New System.Drawing.Size(190, 29)
        Me.ShowSameOption.TabIndex = 11
        Me.ShowSameOption.TabStop = True
        Me.ShowSameOption.Text = "Show Same"
        Me.ShowSameOption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ShowSameOption.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.ShowDiffOption, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowAllOption, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowSameOption, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(584, 35)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'CheckAgainstHistoricals
        '
        Me.AcceptButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(584, 411)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.sdgvMergedData)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OKButton)
        Me.MinimumSize = New System.Drawing.Size(370, 200)
        Me.Name = "CheckAgainstHistoricals"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Compare Well Names with Historical Data"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.sdgvMergedData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OKButton As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents sdgvMergedData As EvvezoDataGridView
    Friend WithEvents ShowAllOption As RadioButton
    Friend WithEvents ShowDiffOption As RadioButton
    Friend WithEvents ShowSameOption As RadioButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
