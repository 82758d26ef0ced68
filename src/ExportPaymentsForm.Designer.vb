<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExportPaymentsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunTextBox = New TextBox()
        Me.BrowseButton = New Button()
        Me.EntitiesSelection = New EvvezoFilteredSelectionEntities()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.RunTextBox.SetBounds(12, 12, 476, 23)
        Me.RunTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.RunTextBox.ReadOnly = True
        Me.BrowseButton.SetBounds(494, 11, 75, 26)
        Me.BrowseButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.BrowseButton.Text = "Model..."
        Me.EntitiesSelection.SetBounds(12, 44, 557, 330)
        Me.EntitiesSelection.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.OK_Button.SetBounds(413, 384, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "Export..."
        Me.Cancel_Button.SetBounds(494, 384, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(581, 422)
        Me.Controls.AddRange(New Control() {Me.RunTextBox, Me.BrowseButton, Me.EntitiesSelection, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "ExportPaymentsForm"
        Me.Text = "Export Payment Profiles to Excel"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents RunTextBox As TextBox
    Friend WithEvents BrowseButton As Button
    Friend WithEvents EntitiesSelection As EvvezoFilteredSelectionEntities
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
