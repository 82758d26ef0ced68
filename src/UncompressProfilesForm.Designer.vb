<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UncompressProfilesForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunTextBox = New TextBox()
        Me.BrowseButton = New Button()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.RunTextBox.SetBounds(12, 12, 395, 23)
        Me.RunTextBox.ReadOnly = True
        Me.BrowseButton.SetBounds(413, 11, 75, 26)
        Me.BrowseButton.Text = "Model..."
        Me.OK_Button.SetBounds(313, 48, 94, 26)
        Me.OK_Button.Text = "Uncompress"
        Me.Cancel_Button.SetBounds(413, 48, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(500, 86)
        Me.Controls.AddRange(New Control() {Me.RunTextBox, Me.BrowseButton, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "UncompressProfilesForm"
        Me.Text = "Uncompress Profiles"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents RunTextBox As TextBox
    Friend WithEvents BrowseButton As Button
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
