<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DbLoginSpecificationForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Layout1 = New TableLayoutPanel()
        Me.DatabaseTypeComboBox = New ComboBox()
        Me.ServerTextBox = New TextBox()
        Me.PortTextBox = New TextBox()
        Me.DatabaseTextBox = New TextBox()
        Me.WindowsLoginCheckBox = New CheckBox()
        Me.UserTextBox = New TextBox()
        Me.PasswordTextBox = New TextBox()
        Me.RestrictLocationCheckBox = New CheckBox()
        Me.PreventUnlistedUsersCheckBox = New CheckBox()
        Me.TestButton = New Button()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.Layout1.SuspendLayout()
        Me.SuspendLayout()
        Me.Layout1.ColumnCount = 2
        Me.Layout1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 130.0!))
        Me.Layout1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.Layout1.Dock = DockStyle.Fill
        Me.Layout1.Padding = New Padding(8)
        Me.Layout1.Controls.Add(New Label With {.Text = "Database type", .AutoSize = True}, 0, 0)
        Me.Layout1.Controls.Add(Me.DatabaseTypeComboBox, 1, 0)
        Me.Layout1.Controls.Add(New Label With {.Text = "Server", .AutoSize = True}, 0, 1)
        Me.Layout1.Controls.Add(Me.ServerTextBox, 1, 1)
        Me.Layout1.Controls.Add(New Label With {.Text = "Port (blank = default)", .AutoSize = True}, 0, 2)
        Me.Layout1.Controls.Add(Me.PortTextBox, 1, 2)
        Me.Layout1.Controls.Add(New Label With {.Text = "Database (SID)", .AutoSize = True}, 0, 3)
        Me.Layout1.Controls.Add(Me.DatabaseTextBox, 1, 3)
        Me.Layout1.Controls.Add(Me.WindowsLoginCheckBox, 1, 4)
        Me.Layout1.Controls.Add(New Label With {.Text = "User name", .AutoSize = True}, 0, 5)
        Me.Layout1.Controls.Add(Me.UserTextBox, 1, 5)
        Me.Layout1.Controls.Add(New Label With {.Text = "Password", .AutoSize = True}, 0, 6)
        Me.Layout1.Controls.Add(Me.PasswordTextBox, 1, 6)
        Me.Layout1.Controls.Add(Me.RestrictLocationCheckBox, 1, 7)
        Me.Layout1.Controls.Add(Me.PreventUnlistedUsersCheckBox, 1, 8)
        Me.Layout1.Controls.Add(Me.TestButton, 0, 9)
        Me.Layout1.Controls.Add(Me.OK_Button, 1, 9)
        Me.Layout1.Controls.Add(Me.Cancel_Button, 1, 10)
        Me.DatabaseTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.DatabaseTypeComboBox.Items.AddRange(New Object() {"Microsoft SQL Server", "Oracle"})
        Me.DatabaseTypeComboBox.Dock = DockStyle.Fill
        Me.ServerTextBox.Dock = DockStyle.Fill
        Me.PortTextBox.Dock = DockStyle.Fill
        Me.DatabaseTextBox.Dock = DockStyle.Fill
        Me.UserTextBox.Dock = DockStyle.Fill
        Me.PasswordTextBox.Dock = DockStyle.Fill
        Me.PasswordTextBox.UseSystemPasswordChar = True
        Me.WindowsLoginCheckBox.Text = "Use Windows login"
        Me.WindowsLoginCheckBox.AutoSize = True
        Me.RestrictLocationCheckBox.Text = "File works only from its present location"
        Me.RestrictLocationCheckBox.AutoSize = True
        Me.PreventUnlistedUsersCheckBox.Text = "Prevent unlisted users"
        Me.PreventUnlistedUsersCheckBox.AutoSize = True
        Me.TestButton.Text = "Test"
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(440, 350)
        Me.Controls.Add(Me.Layout1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "DbLoginSpecificationForm"
        Me.Layout1.ResumeLayout(False)
        Me.Layout1.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Layout1 As TableLayoutPanel
    Friend WithEvents DatabaseTypeComboBox As ComboBox
    Friend WithEvents ServerTextBox As TextBox
    Friend WithEvents PortTextBox As TextBox
    Friend WithEvents DatabaseTextBox As TextBox
    Friend WithEvents WindowsLoginCheckBox As CheckBox
    Friend WithEvents UserTextBox As TextBox
    Friend WithEvents PasswordTextBox As TextBox
    Friend WithEvents RestrictLocationCheckBox As CheckBox
    Friend WithEvents PreventUnlistedUsersCheckBox As CheckBox
    Friend WithEvents TestButton As Button
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
