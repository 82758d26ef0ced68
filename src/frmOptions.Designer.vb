<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmOptions
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Layout1 = New TableLayoutPanel()
        Me.utilityFolderBox = New TextBox()
        Me.BrowseButton = New Button()
        Me.DateFormatTextBox = New TextBox()
        Me.TimeFormatTextBox = New TextBox()
        Me.ThreadsNumericUpDown = New NumericUpDown()
        Me.TimeOutNumericUpDown = New NumericUpDown()
        Me.RatesPerProdDayCheckBox = New CheckBox()
        Me.OilCutCheckBox = New CheckBox()
        Me.AIAddressTextBox = New TextBox()
        Me.AIKeyTextBox = New TextBox()
        Me.AIModelTextBox = New TextBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.Layout1.SuspendLayout()
        Me.SuspendLayout()
        Me.Layout1.ColumnCount = 3
        Me.Layout1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 190.0!))
        Me.Layout1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.Layout1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 85.0!))
        Me.Layout1.Dock = DockStyle.Fill
        Me.Layout1.Padding = New Padding(8)
        Me.Layout1.Controls.Add(New Label With {.Text = "Utility files folder", .AutoSize = True}, 0, 0)
        Me.Layout1.Controls.Add(Me.utilityFolderBox, 1, 0)
        Me.Layout1.Controls.Add(Me.BrowseButton, 2, 0)
        Me.Layout1.Controls.Add(New Label With {.Text = "Date format", .AutoSize = True}, 0, 1)
        Me.Layout1.Controls.Add(Me.DateFormatTextBox, 1, 1)
        Me.Layout1.Controls.Add(New Label With {.Text = "Time format", .AutoSize = True}, 0, 2)
        Me.Layout1.Controls.Add(Me.TimeFormatTextBox, 1, 2)
        Me.Layout1.Controls.Add(New Label With {.Text = "Calculation threads (0 = all)", .AutoSize = True}, 0, 3)
        Me.Layout1.Controls.Add(Me.ThreadsNumericUpDown, 1, 3)
        Me.Layout1.Controls.Add(New Label With {.Text = "Database time-out [s]", .AutoSize = True}, 0, 4)
        Me.Layout1.Controls.Add(Me.TimeOutNumericUpDown, 1, 4)
        Me.Layout1.Controls.Add(Me.RatesPerProdDayCheckBox, 1, 5)
        Me.Layout1.Controls.Add(Me.OilCutCheckBox, 1, 6)
        Me.Layout1.Controls.Add(New Label With {.Text = "AI service address", .AutoSize = True}, 0, 7)
        Me.Layout1.Controls.Add(Me.AIAddressTextBox, 1, 7)
        Me.Layout1.Controls.Add(New Label With {.Text = "AI service key", .AutoSize = True}, 0, 8)
        Me.Layout1.Controls.Add(Me.AIKeyTextBox, 1, 8)
        Me.Layout1.Controls.Add(New Label With {.Text = "AI model", .AutoSize = True}, 0, 9)
        Me.Layout1.Controls.Add(Me.AIModelTextBox, 1, 9)
        Me.Layout1.Controls.Add(Me.OK_Button, 1, 10)
        Me.Layout1.Controls.Add(Me.Cancel_Button, 2, 10)
        Me.utilityFolderBox.Dock = DockStyle.Fill
        Me.BrowseButton.Text = "Browse..."
        Me.DateFormatTextBox.Dock = DockStyle.Fill
        Me.TimeFormatTextBox.Dock = DockStyle.Fill
        Me.ThreadsNumericUpDown.Maximum = 256
        Me.TimeOutNumericUpDown.Maximum = 36000
        Me.RatesPerProdDayCheckBox.Text = "Show rates per producing day (not calendar day)"
        Me.RatesPerProdDayCheckBox.AutoSize = True
        Me.OilCutCheckBox.Text = "Show oil cut instead of water cut in decline charts"
        Me.OilCutCheckBox.AutoSize = True
        Me.AIAddressTextBox.Dock = DockStyle.Fill
        Me.AIKeyTextBox.Dock = DockStyle.Fill
        Me.AIKeyTextBox.UseSystemPasswordChar = True
        Me.AIModelTextBox.Dock = DockStyle.Fill
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Anchor = AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(560, 370)
        Me.Controls.Add(Me.Layout1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmOptions"
        Me.Text = "Options"
        Me.Layout1.ResumeLayout(False)
        Me.Layout1.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Layout1 As TableLayoutPanel
    Friend WithEvents utilityFolderBox As TextBox
    Friend WithEvents BrowseButton As Button
    Friend WithEvents DateFormatTextBox As TextBox
    Friend WithEvents TimeFormatTextBox As TextBox
    Friend WithEvents ThreadsNumericUpDown As NumericUpDown
    Friend WithEvents TimeOutNumericUpDown As NumericUpDown
    Friend WithEvents RatesPerProdDayCheckBox As CheckBox
    Friend WithEvents OilCutCheckBox As CheckBox
    Friend WithEvents AIAddressTextBox As TextBox
    Friend WithEvents AIKeyTextBox As TextBox
    Friend WithEvents AIModelTextBox As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
