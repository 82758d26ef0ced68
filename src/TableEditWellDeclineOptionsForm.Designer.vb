<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TableEditWellDeclineOptionsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.EnterDeclineRateRadioButton = New RadioButton()
        Me.EnterUrRadioButton = New RadioButton()
        Me.EnterOnPlateauRadioButton = New RadioButton()
        Me.EnterPredictionStartRadioButton = New RadioButton()
        Me.SuspendLayout()
        Me.Controls.Add(Me.EnterDeclineRateRadioButton)
        Me.Controls.Add(Me.EnterUrRadioButton)
        Me.Controls.Add(Me.EnterOnPlateauRadioButton)
        Me.Controls.Add(Me.EnterPredictionStartRadioButton)
        Me.Name = "TableEditWellDeclineOptionsForm"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents EnterDeclineRateRadioButton As RadioButton
    Friend WithEvents EnterUrRadioButton As RadioButton
    Friend WithEvents EnterOnPlateauRadioButton As RadioButton
    Friend WithEvents EnterPredictionStartRadioButton As RadioButton
End Class
