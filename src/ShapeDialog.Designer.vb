<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ShapeDialog
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ShapesPanel = New FlowLayoutPanel()
        Me.SelectedLabel = New Label()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.ToolTip1 = New ToolTip()
        Me.SuspendLayout()
        Me.ShapesPanel.SetBounds(12, 12, 336, 200)
        Me.ShapesPanel.AutoScroll = True
        Me.SelectedLabel.SetBounds(12, 227, 170, 20)
        Me.OK_Button.SetBounds(192, 222, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = DialogResult.OK
        Me.Cancel_Button.SetBounds(273, 222, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(360, 260)
        Me.Controls.AddRange(New Control() {Me.ShapesPanel, Me.SelectedLabel, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ShapeDialog"
        Me.Text = "Shape"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents ShapesPanel As FlowLayoutPanel
    Friend WithEvents SelectedLabel As Label
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
