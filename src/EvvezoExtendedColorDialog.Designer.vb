<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EvvezoExtendedColorDialog
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PalettePanel = New FlowLayoutPanel()
        Me.PreviewPanel = New Panel()
        Me.PreviewLabel = New Label()
        Me.MoreButton = New Button()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.ToolTip1 = New ToolTip()
        Me.SuspendLayout()
        Me.PalettePanel.SetBounds(12, 12, 336, 240)
        Me.PalettePanel.AutoScroll = True
        Me.PreviewPanel.SetBounds(12, 262, 40, 26)
        Me.PreviewPanel.BorderStyle = BorderStyle.FixedSingle
        Me.PreviewLabel.SetBounds(58, 267, 90, 20)
        Me.MoreButton.SetBounds(152, 262, 110, 26)
        Me.MoreButton.Text = "More colours..."
        Me.OK_Button.SetBounds(192, 298, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = DialogResult.OK
        Me.Cancel_Button.SetBounds(273, 298, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(360, 336)
        Me.Controls.AddRange(New Control() {Me.PalettePanel, Me.PreviewPanel, Me.PreviewLabel, Me.MoreButton, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "EvvezoExtendedColorDialog"
        Me.Text = "Colour"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PalettePanel As FlowLayoutPanel
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents PreviewLabel As Label
    Friend WithEvents MoreButton As Button
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
