<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReplaceOrRenameModelForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New Label()
        Me.Label2 = New Label()
        Me.ReplaceOption = New RadioButton()
        Me.RenameOption = New RadioButton()
        Me.newNameBox = New TextBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 12, 416, 70)
        Me.Label1.Text = "There is already a Model in the folder named "
        Me.Label2.SetBounds(12, 86, 416, 20)
        Me.Label2.Text = "Do you want to:"
        Me.ReplaceOption.SetBounds(24, 110, 404, 22)
        Me.ReplaceOption.Text = "Replace the existing Model"
        Me.RenameOption.SetBounds(24, 136, 404, 22)
        Me.RenameOption.Text = "Save under the new name:"
        Me.RenameOption.Checked = True
        Me.newNameBox.SetBounds(42, 162, 386, 23)
        Me.OK_Button.SetBounds(272, 198, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(353, 198, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(440, 236)
        Me.Controls.AddRange(New Control() {Me.Label1, Me.Label2, Me.ReplaceOption, Me.RenameOption, Me.newNameBox, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ReplaceOrRenameModelForm"
        Me.Text = "Save Model"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ReplaceOption As RadioButton
    Friend WithEvents RenameOption As RadioButton
    Friend WithEvents newNameBox As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
