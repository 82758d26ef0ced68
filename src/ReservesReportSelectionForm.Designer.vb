<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReservesReportSelectionForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.OilRadioButton = New RadioButton()
        Me.GasRadioButton = New RadioButton()
        Me.SuspendLayout()
        Me.Controls.Add(Me.OilRadioButton)
        Me.Controls.Add(Me.GasRadioButton)
        Me.Name = "ReservesReportSelectionForm"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents OilRadioButton As RadioButton
    Friend WithEvents GasRadioButton As RadioButton
End Class
