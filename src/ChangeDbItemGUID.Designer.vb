<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChangeDbItemGUID
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DatabaseComboBox = New ComboBox()
        Me.SpectreTextBox = New TextBox()
        Me.NewGuidTextBox = New TextBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.DatabaseComboBox.SetBounds(130, 12, 358, 23)
        Me.DatabaseComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.SpectreTextBox.SetBounds(130, 44, 358, 23)
        Me.NewGuidTextBox.SetBounds(130, 76, 358, 23)
        Me.OK_Button.SetBounds(332, 112, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(413, 112, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(500, 150)
        Me.Controls.AddRange(New Control() {New Label With {.Text = "Database", .Location = New Point(12, 15), .AutoSize = True}, Me.DatabaseComboBox,
                                            New Label With {.Text = "Spectre (name/GUID)", .Location = New Point(12, 47), .AutoSize = True}, Me.SpectreTextBox,
                                            New Label With {.Text = "New GUID", .Location = New Point(12, 79), .AutoSize = True}, Me.NewGuidTextBox, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ChangeDbItemGUID"
        Me.Text = "Change Spectre GUID"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents DatabaseComboBox As ComboBox
    Friend WithEvents SpectreTextBox As TextBox
    Friend WithEvents NewGuidTextBox As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
