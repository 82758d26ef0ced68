<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditProjectsListForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ProjectsListBox = New ListBox()
        Me.NameTextBox = New TextBox()
        Me.DescriptionTextBox = New TextBox()
        Me.AddButton = New Button()
        Me.ApplyButton = New Button()
        Me.DeleteButton = New Button()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.ProjectsListBox.SetBounds(12, 12, 240, 190)
        Me.ProjectsListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.NameTextBox.SetBounds(12, 210, 240, 23)
        Me.NameTextBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.DescriptionTextBox.SetBounds(12, 240, 240, 23)
        Me.DescriptionTextBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.AddButton.SetBounds(262, 12, 90, 26)
        Me.AddButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.AddButton.Text = "Add"
        Me.ApplyButton.SetBounds(262, 44, 90, 26)
        Me.ApplyButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.ApplyButton.Text = "Apply edit"
        Me.DeleteButton.SetBounds(262, 76, 90, 26)
        Me.DeleteButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.DeleteButton.Text = "Delete"
        Me.Close_Button.SetBounds(262, 238, 90, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.OK
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(364, 276)
        Me.Controls.AddRange(New Control() {Me.ProjectsListBox, Me.NameTextBox, Me.DescriptionTextBox, Me.AddButton, Me.ApplyButton, Me.DeleteButton, Me.Close_Button})
        Me.Name = "EditProjectsListForm"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents ProjectsListBox As ListBox
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents DescriptionTextBox As TextBox
    Friend WithEvents AddButton As Button
    Friend WithEvents ApplyButton As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents Close_Button As Button
End Class
