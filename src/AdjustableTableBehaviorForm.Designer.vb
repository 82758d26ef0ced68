<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AdjustableTableBehaviorForm
    Inherits FutureBaseNonModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.KeepBSWForLiquidCheckBox = New CheckBox()
        Me.KeepBSWForOilCheckBox = New CheckBox()
        Me.KeepOilForBSWCheckBox = New CheckBox()
        Me.SuspendLayout()
        Me.KeepBSWForLiquidCheckBox.SetBounds(12, 12, 340, 22)
        Me.KeepBSWForLiquidCheckBox.Text = "Keep BSW fixed when adjusting liquid rate"
        Me.KeepBSWForOilCheckBox.SetBounds(12, 40, 340, 22)
        Me.KeepBSWForOilCheckBox.Text = "Keep BSW fixed when adjusting oil rate"
        Me.KeepOilForBSWCheckBox.SetBounds(12, 68, 340, 22)
        Me.KeepOilForBSWCheckBox.Text = "Keep oil rate fixed when adjusting BSW"
        Me.ClientSize = New Size(364, 102)
        Me.Controls.AddRange(New Control() {Me.KeepBSWForLiquidCheckBox, Me.KeepBSWForOilCheckBox, Me.KeepOilForBSWCheckBox})
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.Name = "AdjustableTableBehaviorForm"
        Me.Text = "Adjustable Table Behaviour"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents KeepBSWForLiquidCheckBox As CheckBox
    Friend WithEvents KeepBSWForOilCheckBox As CheckBox
    Friend WithEvents KeepOilForBSWCheckBox As CheckBox
End Class
