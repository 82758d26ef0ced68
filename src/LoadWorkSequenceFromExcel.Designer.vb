<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoadWorkSequenceFromExcel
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
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.WorkbookLabel = New System.Windows.Forms.Label()
        Me.WorkbookTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseWorkbookButton = New System.Windows.Forms.Button()
        Me.WorkItemsRangeLabel = New System.Windows.Forms.Label()
        Me.WorkItemsRangeTextBox = New System.Windows.Forms.TextBox()
        Me.SelectWorkItemsRangeButton = New System.Windows.Forms.Button()
        Me.ScheduleTypeLabel = New System.Windows.Forms.Label()
        Me.ScheduleTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ScheduleRangeLabel = New System.Windows.Forms.Label()
        Me.ScheduleRangeTextBox = New System.Windows.Forms.TextBox()
        Me.SelectScheduleRangeButton = New System.Windows.Forms.Button()
        Me.SequenceAnchorDateLabel = New System.Windows.Forms.Label()
        Me.SequenceAnchorDate = New System.Windows.Forms.DateTimePicker()
        Me.optionDeleteAll = New System.Windows.Forms.RadioButton()
        Me.optionAppend = New System.Windows.Forms.RadioButton()
        Me.ButtonsFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.ButtonsFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 3
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.Controls.Add(Me.WorkbookLabel, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.WorkbookTextBox, 1, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.BrowseWorkbookButton, 2, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.WorkItemsRangeLabel, 0, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.WorkItemsRangeTextBox, 1, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.SelectWorkItemsRangeButton, 2, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.ScheduleTypeLabel, 0, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.ScheduleTypeComboBox, 1, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.ScheduleRangeLabel, 0, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.ScheduleRangeTextBox, 1, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.SelectScheduleRangeButton, 2, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.SequenceAnchorDateLabel, 0, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.SequenceAnchorDate, 1, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.optionDeleteAll, 1, 5)
        Me.MainTableLayoutPanel.Controls.Add(Me.optionAppend, 1, 6)
        Me.MainTableLayoutPanel.Controls.Add(Me.ButtonsFlowLayoutPanel, 0, 7)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.Padding = New System.Windows.Forms.Padding(6)
        Me.MainTableLayoutPanel.RowCount = 8
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.TabIndex = 0
        '
        'Labels
        '
        Me.WorkbookLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.WorkbookLabel.AutoSize = True
        Me.WorkbookLabel.Name = "WorkbookLabel"
        Me.WorkbookLabel.Text = "Excel workbook"
        Me.WorkItemsRangeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.WorkItemsRangeLabel.AutoSize = True
        Me.WorkItemsRangeLabel.Name = "WorkItemsRangeLabel"
        Me.WorkItemsRangeLabel.Text = "Work items range (names, fixed costs)"
        Me.ScheduleTypeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ScheduleTypeLabel.AutoSize = True
        Me.ScheduleTypeLabel.Name = "ScheduleTypeLabel"
        Me.ScheduleTypeLabel.Text = "Schedule given as"
        Me.ScheduleRangeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ScheduleRangeLabel.AutoSize = True
        Me.ScheduleRangeLabel.Name = "ScheduleRangeLabel"
        Me.ScheduleRangeLabel.Text = "Durations range"
        Me.SequenceAnchorDateLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SequenceAnchorDateLabel.AutoSize = True
        Me.SequenceAnchorDateLabel.Name = "SequenceAnchorDateLabel"
        Me.SequenceAnchorDateLabel.Text = "Sequence start date"
        '
        'Text boxes
        '
        Me.WorkbookTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkbookTextBox.Name = "WorkbookTextBox"
        Me.WorkbookTextBox.TabIndex = 1
        Me.WorkItemsRangeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkItemsRangeTextBox.Name = "WorkItemsRangeTextBox"
        Me.WorkItemsRangeTextBox.TabIndex = 3
        Me.WorkItemsRangeTextBox.Text = "Sheet1!A2:B100"
        Me.ScheduleRangeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScheduleRangeTextBox.Name = "ScheduleRangeTextBox"
        Me.ScheduleRangeTextBox.TabIndex = 6
        Me.ScheduleRangeTextBox.Text = "Sheet1!C2:C100"
        '
        'Buttons
        '
        Me.BrowseWorkbookButton.AutoSize = True
        Me.BrowseWorkbookButton.Name = "BrowseWorkbookButton"
        Me.BrowseWorkbookButton.TabIndex = 2
        Me.BrowseWorkbookButton.Text = "Browse..."
        Me.SelectWorkItemsRangeButton.AutoSize = True
        Me.SelectWorkItemsRangeButton.Name = "SelectWorkItemsRangeButton"
        Me.SelectWorkItemsRangeButton.TabIndex = 4
        Me.SelectWorkItemsRangeButton.Text = "Select..."
        Me.SelectScheduleRangeButton.AutoSize = True
        Me.SelectScheduleRangeButton.Name = "SelectScheduleRangeButton"
        Me.SelectScheduleRangeButton.TabIndex = 7
        Me.SelectScheduleRangeButton.Text = "Select..."
        '
        'ScheduleTypeComboBox
        '
        Me.ScheduleTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScheduleTypeComboBox.Items.AddRange(New Object() {"Durations", "Finish Dates", "Start Dates"})
        Me.ScheduleTypeComboBox.Name = "ScheduleTypeComboBox"
        Me.ScheduleTypeComboBox.Size = New System.Drawing.Size(160, 23)
        Me.ScheduleTypeComboBox.TabIndex = 5
        '
        'SequenceAnchorDate
        '
        Me.SequenceAnchorDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.SequenceAnchorDate.Name = "SequenceAnchorDate"
        Me.SequenceAnchorDate.Size = New System.Drawing.Size(160, 23)
        Me.SequenceAnchorDate.TabIndex = 8
        '
        'optionDeleteAll
        '
        Me.optionDeleteAll.AutoSize = True
        Me.optionDeleteAll.Checked = True
        Me.optionDeleteAll.Name = "optionDeleteAll"
        Me.optionDeleteAll.TabIndex = 9
        Me.optionDeleteAll.TabStop = True
        Me.optionDeleteAll.Text = "Replace the existing work items"
        '
        'optionAppend
        '
        Me.optionAppend.AutoSize = True
        Me.optionAppend.Name = "optionAppend"
        Me.optionAppend.TabIndex = 10
        Me.optionAppend.Text = "Add after the existing work items"
        '
        'ButtonsFlowLayoutPanel
        '
        Me.ButtonsFlowLayoutPanel.AutoSize = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.ButtonsFlowLayoutPanel, 3)
        Me.ButtonsFlowLayoutPanel.Controls.Add(Me.CancelButton_Renamed)
        Me.ButtonsFlowLayoutPanel.Controls.Add(Me.OKButton)
        Me.ButtonsFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonsFlowLayoutPanel.Name = "ButtonsFlowLayoutPanel"
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 12
        Me.CancelButton_Renamed.Text = "Cancel"
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(98, 31)
        Me.OKButton.TabIndex = 11
        Me.OKButton.Text = "OK"
        '
        'LoadWorkSequenceFromExcel
        '
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(560, 300)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Name = "LoadWorkSequenceFromExcel"
        Me.Text = "Load Work Items from Excel"
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.MainTableLayoutPanel.PerformLayout()
        Me.ButtonsFlowLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents WorkbookLabel As System.Windows.Forms.Label
    Friend WithEvents WorkbookTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseWorkbookButton As System.Windows.Forms.Button
    Friend WithEvents WorkItemsRangeLabel As System.Windows.Forms.Label
    Friend WithEvents WorkItemsRangeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectWorkItemsRangeButton As System.Windows.Forms.Button
    Friend WithEvents ScheduleTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ScheduleTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScheduleRangeLabel As System.Windows.Forms.Label
    Friend WithEvents ScheduleRangeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectScheduleRangeButton As System.Windows.Forms.Button
    Friend WithEvents SequenceAnchorDateLabel As System.Windows.Forms.Label
    Friend WithEvents SequenceAnchorDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents optionDeleteAll As System.Windows.Forms.RadioButton
    Friend WithEvents optionAppend As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonsFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
