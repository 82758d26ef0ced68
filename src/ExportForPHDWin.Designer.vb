<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportForPHDWin
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents browse As System.Windows.Forms.Button
    Public WithEvents pHDWinRunBox As System.Windows.Forms.TextBox
    Public WithEvents dbBox As System.Windows.Forms.TextBox
    Public WithEvents cancelbutton_Renamed As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents db2Label As System.Windows.Forms.Label
    Public WithEvents run1Label As System.Windows.Forms.Label
    Public WithEvents db1Label As System.Windows.Forms.Label
    Public WithEvents futureRunBox As System.Windows.Forms.TextBox
    Public WithEvents runBrowse As System.Windows.Forms.Button
    Friend WithEvents caseNameSuffixCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents fieldNamePrefixCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents browseOutputFileButton As System.Windows.Forms.Button
    Public WithEvents outputFileTextBox As System.Windows.Forms.TextBox
    Public WithEvents outputFileLabel As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents deletePreviousContentCheckBox As Windows.Forms.CheckBox
    Friend WithEvents OutputDestinationGroupBox As Windows.Forms.GroupBox
    Friend WithEvents FutureDbOutputRadioButton As Windows.Forms.RadioButton
    Friend WithEvents CsvOutputRadioButton As Windows.Forms.RadioButton
    Friend WithEvents SimpleCsvRadioButton As Windows.Forms.RadioButton
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents IncludeHistoricalWellsCheckBox As Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportForPHDWin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.caseNameSuffixCheckBox = New System.Windows.Forms.CheckBox()
        Me.fieldNamePrefixCheckBox = New System.Windows.Forms.CheckBox()
        Me.browse = New System.Windows.Forms.Button()
        Me.pHDWinRunBox = New System.Windows.Forms.TextBox()
        Me.dbBox = New System.Windows.Forms.TextBox()
        Me.cancelbutton_Renamed = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.db2Label = New System.Windows.Forms.Label()
        Me.run1Label = New System.Windows.Forms.Label()
        Me.db1Label = New System.Windows.Forms.Label()
        Me.futureRunBox = New System.Windows.Forms.TextBox()
        Me.runBrowse = New System.Windows.Forms.Button()
        Me.browseOutputFileButton = New System.Windows.Forms.Button()
        Me.outputFileTextBox = New System.Windows.Forms.TextBox()
        Me.outputFileLabel = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.deletePreviousContentCheckBox = New System.Windows.Forms.CheckBox()
        Me.OutputDestinationGroupBox = New System.Windows.Forms.GroupBox()
        Me.SimpleCsvRadioButton = New System.Windows.Forms.RadioButton()
        Me.FutureDbOutputRadioButton = New System.Windows.Forms.RadioButton()
        Me.CsvOutputRadioButton = New System.Windows.Forms.RadioButton()
        Me.IncludeHistoricalWellsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.OutputDestinationGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Frame1.Controls.Add(Me.caseNameSuffixCheckBox)
        Me.Frame1.Controls.Add(Me.fieldNamePrefixCheckBox)
        Me.Frame1.Location = New System.Drawing.Point(10, 484)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(526, 42)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Well naming (PHDWin needs unique name for each profile)"
        '
        'caseNameSuffixCheckBox
        '
        Me.caseNameSuffixCheckBox.AutoSize = True
        Me.caseNameSuffixCheckBox.Checked = True
        Me.caseNameSuffixCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.caseNameSuffixCheckBox.Location = New System.Drawing.Point(277, 18)
        Me.caseNameSuffixCheckBox.Name = "caseNameSuffixCheckBox"
        Me.caseNameSuffixCheckBox.Size = New System.Drawing.Size(229, 19)
        Me.caseNameSuffixCheckBox.TabIndex = 1
        Me.caseNameSuffixCheckBox.Text = "Use case name as suffix (e.g. 'B1_PDP')"
        Me.caseNameSuffixCheckBox.UseVisualStyleBackColor = True
        '
        'fieldNamePrefixCheckBox
        '
        Me.fieldNamePrefixCheckBox.AutoSize = True
        Me.fieldNamePrefixCheckBox.Location = New System.Drawing.Point(10, 18)
        Me.fieldNamePrefixCheckBox.Name = "fieldNamePrefixCheckBox"
        Me.fieldNamePrefixCheckBox.Size = New System.Drawing.Size(258, 19)
        Me.fieldNamePrefixCheckBox.TabIndex = 0
        Me.fieldNamePrefixCheckBox.Text = "Use reservoir name as prefix (e.g. 'Brent_B1')"
        Me.fieldNamePrefixCheckBox.UseVisualStyleBackColor = True
        '
        'browse
        '
        Me.browse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.browse.Location = New System.Drawing.Point(473, 198)
        Me.browse.Name = "browse"
        Me.browse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.browse.Size = New System.Drawing.Size(65, 25)
        Me.browse.TabIndex = 9
        Me.browse.Text = "Browse..."
        '
        'pHDWinRunBox
        '
        Me.pHDWinRunBox.AcceptsReturn = True
        Me.pHDWinRunBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pHDWinRunBox.Location = New System.Drawing.Point(128, 444)
        Me.pHDWinRunBox.MaxLength = 0
        Me.pHDWinRunBox.Name = "pHDWinRunBox"
        Me.pHDWinRunBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pHDWinRunBox.Size = New System.Drawing.Size(337, 23)
        Me.pHDWinRunBox.TabIndex = 8
        '
        'dbBox
        '
        Me.dbBox.AcceptsReturn = True
        Me.dbBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dbBox.Location = New System.Drawing.Point(128, 200)
        Me.dbBox.MaxLength = 0
        Me.dbBox.Name = "dbBox"
        Me.dbBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dbBox.Size = New System.Drawing.Size(337, 23)
        Me.dbBox.TabIndex = 6
        '
        'cancelbutton_Renamed
        '
        Me.cancelbutton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cancelbutton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelbutton_Renamed.Location = New System.Drawing.Point(301, 622)
        Me.cancelbutton_Renamed.Name = "cancelbutton_Renamed"
        Me.cancelbutton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelbutton_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.cancelbutton_Renamed.TabIndex = 1
        Me.cancelbutton_Renamed.Text = "Close"
        '
        'okbutton
        '
        Me.okbutton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.okbutton.Location = New System.Drawing.Point(214, 622)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(81, 25)
        Me.okbutton.TabIndex = 0
        Me.okbutton.Text = "Export"
        '
        'db2Label
        '
        Me.db2Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.db2Label.AutoSize = True
        Me.db2Label.Location = New System.Drawing.Point(9, 444)
        Me.db2Label.MaximumSize = New System.Drawing.Size(113, 0)
        Me.db2Label.Name = "db2Label"
        Me.db2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.db2Label.Size = New System.Drawing.Size(96, 30)
        Me.db2Label.TabIndex = 5
        Me.db2Label.Text = "Run name to be used by PHDWin"
        '
        'run1Label
        '
        Me.run1Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.run1Label.AutoSize = True
        Me.run1Label.Location = New System.Drawing.Point(8, 242)
        Me.run1Label.MaximumSize = New System.Drawing.Size(113, 0)
        Me.run1Label.Name = "run1Label"
        Me.run1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.run1Label.Size = New System.Drawing.Size(105, 30)
        Me.run1Label.TabIndex = 4
        Me.run1Label.Text = "Model or Forecast to be exported"
        '
        'db1Label
        '
        Me.db1Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.db1Label.AutoSize = True
        Me.db1Label.Location = New System.Drawing.Point(8, 189)
        Me.db1Label.MaximumSize = New System.Drawing.Size(113, 0)
        Me.db1Label.Name = "db1Label"
        Me.db1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.db1Label.Size = New System.Drawing.Size(107, 45)
        Me.db1Label.TabIndex = 3
        Me.db1Label.Text = "FUTURES database containing Model or Forecast"
        '
        'futureRunBox
        '
        Me.futureRunBox.AcceptsReturn = True
        Me.futureRunBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.futureRunBox.Location = New System.Drawing.Point(128, 246)
        Me.futureRunBox.MaxLength = 0
        Me.futureRunBox.Name = "futureRunBox"
        Me.futureRunBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.futureRunBox.Size = New System.Drawing.Size(337, 23)
        Me.futureRunBox.TabIndex = 15
        '
        'runBrowse
        '
        Me.runBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.runBrowse.AutoSize = True
        Me.runBrowse.Location = New System.Drawing.Point(472, 244)
        Me.runBrowse.Name = "runBrowse"
        Me.runBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.runBrowse.Size = New System.Drawing.Size(65, 25)
        Me.runBrowse.TabIndex = 17
        Me.runBrowse.Text = "Browse..."
        '
        'browseOutputFileButton
        '
        Me.browseOutputFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.browseOutputFileButton.Location = New System.Drawing.Point(473, 392)
        Me.browseOutputFileButton.Name = "browseOutputFileButton"
        Me.browseOutputFileButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.browseOutputFileButton.Size = New System.Drawing.Size(65, 25)
        Me.browseOutputFileButton.TabIndex = 20
        Me.browseOutputFileButton.Text = "Browse..."
        '
        'outputFileTextBox
        '
        Me.outputFileTextBox.AcceptsReturn = True
        Me.outputFileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.outputFileTextBox.Location = New System.Drawing.Point(128, 394)
        Me.outputFileTextBox.MaxLength = 0
        Me.outputFileTextBox.Name = "outputFileTextBox"
        Me.outputFileTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.outputFileTextBox.Size = New System.Drawing.Size(337, 23)
        Me.outputFileTextBox.TabIndex = 19
        '
        'outputFileLabel
        '
        Me.outputFileLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.outputFileLabel.AutoSize = True
        Me.outputFileLabel.Location = New System.Drawing.Point(9, 394)
        Me.outputFileLabel.MaximumSize = New System.Drawing.Size(113, 0)
        Me.outputFileLabel.Name = "outputFileLabel"
        Me.outputFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.outputFileLabel.Size = New System.Drawing.Size(107, 30)
        Me.outputFileLabel.TabIndex = 18
        Me.outputFileLabel.Text = "FUTURES database for output"
        '
        'Label38
        '
        Me.Label38.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label38.Location = New System.Drawing.Point(10, 291)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(558, 25)
        Me.Label38.TabIndex = 21
        Me.Label38.Text = "Output"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'deletePreviousContentCheckBox
        '
        Me.deletePreviousContentCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.deletePreviousContentCheckBox.AutoSize = True
        Me.deletePreviousContentCheckBox.Location = New System.Drawing.Point(20, 592)
        Me.deletePreviousContentCheckBox.Name = "deletePreviousContentCheckBox"
        Me.deletePreviousContentCheckBox.Size = New System.Drawing.Size(299, 19)
        Me.deletePreviousContentCheckBox.TabIndex = 22
        Me.deletePreviousContentCheckBox.Text = "Delete previous content of 'ExportForPHDWin' table"
        Me.deletePreviousContentCheckBox.UseVisualStyleBackColor = True
        '
        'OutputDestinationGroupBox
        '
        Me.OutputDestinationGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutputDestinationGroupBox.Controls.Add(Me.SimpleCsvRadioButton)
        Me.OutputDestinationGroupBox.Controls.Add(Me.FutureDbOutputRadioButton)
        Me.OutputDestinationGroupBox.Controls.Add(Me.CsvOutputRadioButton)
        Me.OutputDestinationGroupBox.Location = New System.Drawing.Point(12, 327)
        Me.OutputDestinationGroupBox.Name = "OutputDestinationGroupBox"
        Me.OutputDestinationGroupBox.Size = New System.Drawing.Size(556, 45)
        Me.OutputDestinationGroupBox.TabIndex = 23
        Me.OutputDestinationGroupBox.TabStop = False
        Me.OutputDestinationGroupBox.Text = "Write output to"
        '
        'SimpleCsvRadioButton
        '
        Me.SimpleCsvRadioButton.AutoSize = True
        Me.SimpleCsvRadioButton.Location = New System.Drawing.Point(181, 19)
        Me.SimpleCsvRadioButton.Name = "SimpleCsvRadioButton"
        Me.SimpleCsvRadioButton.Size = New System.Drawing.Size(135, 19)
        Me.SimpleCsvRadioButton.TabIndex = 2
        Me.SimpleCsvRadioButton.Text = "Simple CSV file (.csv)"
        Me.SimpleCsvRadioButton.UseVisualStyleBackColor = True
        '
        'FutureDbOutputRadioButton
        '
        Me.FutureDbOutputRadioButton.AutoSize = True
        Me.FutureDbOutputRadioButton.Location = New System.Drawing.Point(342, 19)
        Me.FutureDbOutputRadioButton.Name = "FutureDbOutputRadioButton"
        Me.FutureDbOutputRadioButton.Size = New System.Drawing.Size(157, 19)
        Me.FutureDbOutputRadioButton.TabIndex = 1
        Me.FutureDbOutputRadioButton.Text = "FUTURES database below"
        Me.FutureDbOutputRadioButton.UseVisualStyleBackColor = True
        '
        'CsvOutputRadioButton
        '
        Me.CsvOutputRadioButton.AutoSize = True
        Me.CsvOutputRadioButton.Checked = True
        Me.CsvOutputRadioButton.Location = New System.Drawing.Point(13, 19)
        Me.CsvOutputRadioButton.Name = "CsvOutputRadioButton"
        Me.CsvOutputRadioButton.Size = New System.Drawing.Size(152, 19)
        Me.CsvOutputRadioButton.TabIndex = 0
        Me.CsvOutputRadioButton.TabStop = True
        Me.CsvOutputRadioButton.Text = "Formatted CSV file (.fut)"
        Me.CsvOutputRadioButton.UseVisualStyleBackColor = True
        '
        'IncludeHistoricalWellsCheckBox
        '
        Me.IncludeHistoricalWellsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IncludeHistoricalWellsCheckBox.AutoSize = True
        Me.IncludeHistoricalWellsCheckBox.Checked = True
        Me.IncludeHistoricalWellsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeHistoricalWellsCheckBox.Location = New System.Drawing.Point(20, 550)
        Me.IncludeHistoricalWellsCheckBox.Name = "IncludeHistoricalWellsCheckBox"
        Me.IncludeHistoricalWellsCheckBox.Size = New System.Drawing.Size(233, 19)
        Me.IncludeHistoricalWellsCheckBox.TabIndex = 26
        Me.IncludeHistoricalWellsCheckBox.Text = "Include historical wells with no forecast"
        Me.IncludeHistoricalWellsCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoEllipsis = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(572, 174)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'ExportForPHDWin
        '
        Me.AcceptButton = Me.okbutton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.cancelbutton_Renamed
        Me.ClientSize = New System.Drawing.Size(596, 659)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.IncludeHistoricalWellsCheckBox)
        Me.Controls.Add(Me.OutputDestinationGroupBox)
        Me.Controls.Add(Me.deletePreviousContentCheckBox)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.browseOutputFileButton)
        Me.Controls.Add(Me.outputFileTextBox)
        Me.Controls.Add(Me.outputFileLabel)
        Me.Controls.Add(Me.runBrowse)
        Me.Controls.Add(Me.futureRunBox)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.browse)
        Me.Controls.Add(Me.pHDWinRunBox)
        Me.Controls.Add(Me.dbBox)
        Me.Controls.Add(Me.cancelbutton_Renamed)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.db2Label)
        Me.Controls.Add(Me.run1Label)
        Me.Controls.Add(Me.db1Label)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MinimumSize = New System.Drawing.Size(560, 580)
        Me.Name = "ExportForPHDWin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Export to PHDWin"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.OutputDestinationGroupBox.ResumeLayout(False)
        Me.OutputDestinationGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
