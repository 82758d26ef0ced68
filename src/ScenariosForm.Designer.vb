<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ScenariosForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ScenariosListBox = New ListBox()
        Me.NameTextBox = New TextBox()
        Me.AddButton = New Button()
        Me.RenameButton = New Button()
        Me.DeleteButton = New Button()
        Me.ActivateButton = New Button()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.ScenariosListBox.SetBounds(12, 12, 240, 220)
        Me.ScenariosListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.NameTextBox.SetBounds(12, 240, 240, 23)
        Me.NameTextBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.AddButton.SetBounds(262, 12, 90, 26)
        Me.AddButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.AddButton.Text = "Add copy"
        Me.RenameButton.SetBounds(262, 44, 90, 26)
        Me.RenameButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.RenameButton.Text = "Rename"
        Me.DeleteButton.SetBounds(262, 76, 90, 26)
        Me.DeleteButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.DeleteButton.Text = "Delete"
        Me.ActivateButton.SetBounds(262, 108, 90, 26)
        Me.ActivateButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.ActivateButton.Text = "Make active"
        Me.Close_Button.SetBounds(262, 238, 90, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.OK
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(364, 276)
        Me.Controls.AddRange(New Control() {Me.ScenariosListBox, Me.NameTextBox, Me.AddButton, Me.RenameButton, Me.DeleteButton, Me.ActivateButton, Me.Close_Button})
        Me.Name = "ScenariosForm"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents ScenariosListBox As ListBox
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents AddButton As Button
    Friend WithEvents RenameButton As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents ActivateButton As Button
    Friend WithEvents Close_Button As Button
End Class
