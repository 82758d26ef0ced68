<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MapDiagramControlsDialog
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SettingsPropertyGrid = New PropertyGrid()
        Me.SetAsDefaultCheckBox = New CheckBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.SettingsPropertyGrid.SetBounds(12, 12, 336, 280)
        Me.SettingsPropertyGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.SettingsPropertyGrid.ToolbarVisible = False
        Me.SettingsPropertyGrid.PropertySort = PropertySort.Alphabetical
        Me.SetAsDefaultCheckBox.SetBounds(12, 300, 336, 22)
        Me.SetAsDefaultCheckBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.SetAsDefaultCheckBox.Text = "Use as default for all maps"
        Me.OK_Button.SetBounds(192, 330, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(273, 330, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(360, 368)
        Me.Controls.AddRange(New Control() {Me.SettingsPropertyGrid, Me.SetAsDefaultCheckBox, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "MapDiagramControlsDialog"
        Me.Text = "Map Alignment"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SettingsPropertyGrid As PropertyGrid
    Friend WithEvents SetAsDefaultCheckBox As CheckBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
