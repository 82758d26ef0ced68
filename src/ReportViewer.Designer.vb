Imports FUTUREThemeWinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportViewer
    Inherits FutureGUIDockableControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportViewer))
        Me.ReservesViewerContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OilReservesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GasReservesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ByWellToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByReservoirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByFieldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SubRunComboBox = New System.Windows.Forms.ComboBox()
        Me.ReportDataGridView = New EvvezoDataGridView()
        Me.EndDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.StartDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.EndDateLabel = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.StartDateTitleLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.ReservesViewerContextMenuStrip.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ReportDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReservesViewerContextMenuStrip
        '
        Me.ReservesViewerContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.ToolStripSeparator1, Me.OilReservesToolStripMenuItem, Me.GasReservesToolStripMenuItem, Me.ToolStripSeparator2, Me.ByWellToolStripMenuItem, Me.ByReservoirToolStripMenuItem, Me.ByFieldToolStripMenuItem})
        Me.ReservesViewerContextMenuStrip.Name = "ReservesViewerContextMenuStrip"
        Me.ReservesViewerContextMenuStrip.Size = New System.Drawing.Size(142, 148)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.CopyHS
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'OilReservesToolStripMenuItem
        '
        Me.OilReservesToolStripMenuItem.Name = "OilReservesToolStripMenuItem"
        Me.OilReservesToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.OilReservesToolStripMenuItem.Text = "Oil Reserves"
        '
        'GasReservesToolStripMenuItem
        '
        Me.GasReservesToolStripMenuItem.Name = "GasReservesToolStripMenuItem"
        Me.GasReservesToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.GasReservesToolStripMenuItem.Text = "Gas Reserves"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(138, 6)
        '
        'ByWellToolStripMenuItem
        '
        Me.ByWellToolStripMenuItem.Name = "ByWellToolStripMenuItem"
        Me.ByWellToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ByWellToolStripMenuItem.Text = "By Well"
        '
        'ByReservoirToolStripMenuItem
        '
        Me.ByReservoirToolStripMenuItem.Name = "ByReservoirToolStripMenuItem"
        Me.ByReservoirToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ByReservoirToolStripMenuItem.Text = "By Reservoir"
        '
        'ByFieldToolStripMenuItem
        '
        Me.ByFieldToolStripMenuItem.Name = "ByFieldToolStripMenuItem"
        Me.ByFieldToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ByFieldToolStripMenuItem.Text = "By Field"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SubRunComboBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ReportDataGridView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CloseButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ExportButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.EndDateTimePicker)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StartDateTimePicker)
        Me.SplitContainer1.Panel2.Controls.Add(Me.EndDateLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DescriptionTextBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DescriptionLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StartDateTitleLabel)
        Me.SplitContainer1.Size = New System.Drawing.Size(766, 540)
        Me.SplitContainer1.SplitterDistance = 572
        Me.SplitContainer1.TabIndex = 2
        '
        'SubRunComboBox
        '
        Me.SubRunComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubRunComboBox.DisplayMember = "name"
        Me.SubRunComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SubRunComboBox.FormattingEnabled = True
        Me.SubRunComboBox.Location = New System.Drawing.Point(12, 12)
        Me.SubRunComboBox.Name = "SubRunComboBox"
        Me.SubRunComboBox.Size = New System.Drawing.Size(545, 21)
        Me.SubRunComboBox.TabIndex = 1
        '
        'ReportDataGridView
        '
        Me.ReportDataGridView.AllowUserToAddRows = False
        Me.ReportDataGridView.AllowUserToDeleteRows = False
        Me.ReportDataGridView.AllowUserToOrderColumns = True
        Me.ReportDataGridView.AllowUserToResizeRows = False
        Me.ReportDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReportDataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.ReportDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReportDataGridView.ContextMenuStrip = Me.ReservesViewerContextMenuStrip
        Me.ReportDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ReportDataGridView.Location = New System.Drawing.Point(0, 45)
        Me.ReportDataGridView.Name = "ReservesDataGridView"
        Me.ReportDataGridView.ReadOnly = True
        Me.ReportDataGridView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReportDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ReportDataGridView.Size = New System.Drawing.Size(572, 492)
        Me.ReportDataGridView.TabIndex = 0
        '
        'EndDateTimePicker
        '
        Me.EndDateTimePicker.Location = New System.Drawing.Point(13, 80)
        Me.EndDateTimePicker.Name = "EndDateTimePicker"
        Me.EndDateTimePicker.Size = New System.Drawing.Size(165, 20)
        Me.EndDateTimePicker.TabIndex = 9
        '
        'StartDateTimePicker
        '
        Me.StartDateTimePicker.Location = New System.Drawing.Point(13, 28)
        Me.StartDateTimePicker.Name = "StartDateTimePicker"
        Me.StartDateTimePicker.Size = New System.Drawing.Size(165, 20)
        Me.StartDateTimePicker.TabIndex = 8
        '
        'EndDateLabel
        '
        Me.EndDateLabel.Location = New System.Drawing.Point(10, 64)
        Me.EndDateLabel.Name = "EndDateLabel"
        Me.EndDateLabel.Size = New System.Drawing.Size(104, 13)
        Me.EndDateLabel.TabIndex = 6
        Me.EndDateLabel.Text = "Period End Date:"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(13, 127)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ReadOnly = True
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DescriptionTextBox.Size = New System.Drawing.Size(167, 344)
        Me.DescriptionTextBox.TabIndex = 4
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(10, 111)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(75, 13)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = "Description:"
        '
        'StartDateTitleLabel
        '
        Me.StartDateTitleLabel.Location = New System.Drawing.Point(10, 12)
        Me.StartDateTitleLabel.Name = "StartDateTitleLabel"
        Me.StartDateTitleLabel.Size = New System.Drawing.Size(109, 13)
        Me.StartDateTitleLabel.TabIndex = 1
        Me.StartDateTitleLabel.Text = "Period Start Date:"
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CloseButton.AutoSize = True
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(103, 477)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 51)
        Me.CloseButton.TabIndex = 11
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ExportButton
        '
        Me.ExportButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ExportButton.Location = New System.Drawing.Point(13, 477)
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(84, 51)
        Me.ExportButton.TabIndex = 10
        Me.ExportButton.Text = "Save To Excel..."
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'ReportViewer
        '
        Me.ClientSize = New System.Drawing.Size(766, 540)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MinimumSize = New System.Drawing.Size(350, 200)
        Me.Name = "ReservesViewer"
        Me.Text = "ReservesViewer"
        Me.ReservesViewerContextMenuStrip.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ReportDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReservesViewerContextMenuStrip As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents StartDateTitleLabel As Label
    Friend WithEvents ReportDataGridView As EvvezoDataGridView
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents DescriptionTextBox As TextBox
    Friend WithEvents SubRunComboBox As ComboBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents OilReservesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GasReservesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ByWellToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ByReservoirToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ByFieldToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EndDateLabel As Label
    Friend WithEvents EndDateTimePicker As DateTimePicker
    Friend WithEvents StartDateTimePicker As DateTimePicker
    Friend WithEvents CloseButton As Button
    Friend WithEvents ExportButton As Button
End Class
