Partial Class finalform
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.final_ok = New System.Windows.Forms.Button
        Me.final_description = New System.Windows.Forms.TextBox
        Me.final_cancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.StartDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.EndDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ReportDiagnosticsCheckBox = New System.Windows.Forms.CheckBox
        Me.SpreadsheetExportsCheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.OnlyToMemoryRadioButton = New System.Windows.Forms.RadioButton
        Me.OnlyToDatabaseRadioButton = New System.Windows.Forms.RadioButton
        Me.ToDatabaseAndMemoryRadioButton = New System.Windows.Forms.RadioButton
        Me.DatabaseBrowseControl = New EvvezoDropdownBrowseMRU
        Me.ModelBrowseControl = New EvvezoDropdownBrowseMRU()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'final_ok
        '
        Me.final_ok.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.final_ok.AutoSize = True
        Me.final_ok.Location = New System.Drawing.Point(309, 390)
        Me.final_ok.Name = "final_ok"
        Me.final_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.final_ok.Size = New System.Drawing.Size(75, 25)
        Me.final_ok.TabIndex = 12
        Me.final_ok.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.final_ok, "Start FUTURES calculations")
        '
        'final_description
        '
        Me.final_description.AcceptsReturn = True
        Me.final_description.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.final_description.Location = New System.Drawing.Point(142, 81)
        Me.final_description.MaxLength = 0
        Me.final_description.Multiline = True
        Me.final_description.Name = "final_description"
        Me.final_description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.final_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.final_description.Size = New System.Drawing.Size(525, 184)
        Me.final_description.TabIndex = 5
        Me.final_description.Text = "description"
        '
        'final_cancel
        '
        Me.final_cancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.final_cancel.AutoSize = True
        Me.final_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.final_cancel.Location = New System.Drawing.Point(390, 390)
        Me.final_cancel.Name = "final_cancel"
        Me.final_cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.final_cancel.Size = New System.Drawing.Size(75, 25)
        Me.final_cancel.TabIndex = 13
        Me.final_cancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(78, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(58, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Database:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 81)
        Me.Label2.MaximumSize = New System.Drawing.Size(145, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(124, 79)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Description:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(use SHIFT" & _
            "-RETURN to add line spacing)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(75, 287)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(61, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Start Date:"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(79, 327)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(57, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "End Date:"
        '
        'StartDateTimePicker
        '
        Me.StartDateTimePicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StartDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.StartDateTimePicker.Location = New System.Drawing.Point(142, 281)
        Me.StartDateTimePicker.MaxDate = New Date(2999, 12, 31, 0, 0, 0, 0)
        Me.StartDateTimePicker.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.StartDateTimePicker.Name = "StartDateTimePicker"
        Me.StartDateTimePicker.Size = New System.Drawing.Size(114, 23)
        Me.StartDateTimePicker.TabIndex = 7
        '
        'EndDateTimePicker
        '
        Me.EndDateTimePicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EndDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndDateTimePicker.Location = New System.Drawing.Point(142, 321)
        Me.EndDateTimePicker.Name = "EndDateTimePicker"
        Me.EndDateTimePicker.Size = New System.Drawing.Size(114, 23)
        Me.EndDateTimePicker.TabIndex = 9
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ReportDiagnosticsCheckBox)
        Me.GroupBox1.Controls.Add(Me.SpreadsheetExportsCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(460, 271)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(207, 105)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings for this calculation only"
        '
        'ReportDiagnosticsCheckBox
        '
        Me.ReportDiagnosticsCheckBox.Location = New System.Drawing.Point(7, 56)
        Me.ReportDiagnosticsCheckBox.Name = "ReportDiagnosticsCheckBox"
        Me.ReportDiagnosticsCheckBox.Size = New System.Drawing.Size(191, 42)
        Me.ReportDiagnosticsCheckBox.TabIndex = 13
        Me.ReportDiagnosticsCheckBox.Text = "Report diagnostics (reasons for shut-ins etc)"
        '
        'SpreadsheetExportsCheckBox
        '
        Me.SpreadsheetExportsCheckBox.Location = New System.Drawing.Point(7, 23)
        Me.SpreadsheetExportsCheckBox.Name = "SpreadsheetExportsCheckBox"
        Me.SpreadsheetExportsCheckBox.Size = New System.Drawing.Size(191, 27)
        Me.SpreadsheetExportsCheckBox.TabIndex = 12
        Me.SpreadsheetExportsCheckBox.Text = "Carry out Spreadsheet Exports"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.OnlyToMemoryRadioButton)
        Me.GroupBox2.Controls.Add(Me.OnlyToDatabaseRadioButton)
        Me.GroupBox2.Controls.Add(Me.ToDatabaseAndMemoryRadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(262, 271)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(192, 105)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Save Forecasts to"
        '
        'OnlyToMemoryRadioButton
        '
        Me.OnlyToMemoryRadioButton.AutoSize = True
        Me.OnlyToMemoryRadioButton.Location = New System.Drawing.Point(7, 79)
        Me.OnlyToMemoryRadioButton.Name = "OnlyToMemoryRadioButton"
        Me.OnlyToMemoryRadioButton.Size = New System.Drawing.Size(133, 19)
        Me.OnlyToMemoryRadioButton.TabIndex = 2
        Me.OnlyToMemoryRadioButton.Text = "Memory (RAM) only"
        '
        'OnlyToDatabaseRadioButton
        '
        Me.OnlyToDatabaseRadioButton.AutoSize = True
        Me.OnlyToDatabaseRadioButton.Location = New System.Drawing.Point(7, 50)
        Me.OnlyToDatabaseRadioButton.Name = "OnlyToDatabaseRadioButton"
        Me.OnlyToDatabaseRadioButton.Size = New System.Drawing.Size(99, 19)
        Me.OnlyToDatabaseRadioButton.TabIndex = 1
        Me.OnlyToDatabaseRadioButton.Text = "Database only"
        '
        'ToDatabaseAndMemoryRadioButton
        '
        Me.ToDatabaseAndMemoryRadioButton.AutoSize = True
        Me.ToDatabaseAndMemoryRadioButton.Checked = True
        Me.ToDatabaseAndMemoryRadioButton.Location = New System.Drawing.Point(7, 23)
        Me.ToDatabaseAndMemoryRadioButton.Name = "ToDatabaseAndMemoryRadioButton"
        Me.ToDatabaseAndMemoryRadioButton.Size = New System.Drawing.Size(181, 19)
        Me.ToDatabaseAndMemoryRadioButton.TabIndex = 0
        Me.ToDatabaseAndMemoryRadioButton.TabStop = True
        Me.ToDatabaseAndMemoryRadioButton.Text = "Database and Memory (RAM)"
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = "Open"
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(142, 10)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(609, 24)
        Me.DatabaseBrowseControl.TabIndex = 1
        '
        'ModelBrowseControl
        '
        Me.ModelBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModelBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        Me.ModelBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.ModelBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        Me.ModelBrowseControl.FileDialogTitle = "Open"
        Me.ModelBrowseControl.Location = New System.Drawing.Point(142, 40)
        Me.ModelBrowseControl.Name = "ModelBrowseControl"
        Me.ModelBrowseControl.Size = New System.Drawing.Size(609, 24)
        Me.ModelBrowseControl.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(92, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Model:"
        '
        'finalform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.final_cancel
        Me.ClientSize = New System.Drawing.Size(775, 427)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ModelBrowseControl)
        Me.Controls.Add(Me.DatabaseBrowseControl)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.EndDateTimePicker)
        Me.Controls.Add(Me.StartDateTimePicker)
        Me.Controls.Add(Me.final_description)
        Me.Controls.Add(Me.final_ok)
        Me.Controls.Add(Me.final_cancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "finalform"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Calculate and Save Model and Forecasts"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    ' Needed by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents final_description As System.Windows.Forms.TextBox
    Public WithEvents final_ok As System.Windows.Forms.Button
    Public WithEvents final_cancel As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents StartDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SpreadsheetExportsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents OnlyToMemoryRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OnlyToDatabaseRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ToDatabaseAndMemoryRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReportDiagnosticsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DatabaseBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents ModelBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label

#End Region 
End Class
