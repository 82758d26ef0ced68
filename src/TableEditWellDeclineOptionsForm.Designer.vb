<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TableEditWellDeclineOptionsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.InputGroupBox = New GroupBox()
        Me.EnterDeclineRateRadioButton = New RadioButton()
        Me.EnterUrRadioButton = New RadioButton()
        Me.TimingGroupBox = New GroupBox()
        Me.EnterOnPlateauRadioButton = New RadioButton()
        Me.EnterPredictionStartRadioButton = New RadioButton()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.InputGroupBox.SetBounds(12, 12, 300, 78)
        Me.InputGroupBox.Text = "Decline input"
        Me.EnterDeclineRateRadioButton.SetBounds(12, 22, 280, 22)
        Me.EnterDeclineRateRadioButton.Text = "Enter decline rate"
        Me.EnterUrRadioButton.SetBounds(12, 48, 280, 22)
        Me.EnterUrRadioButton.Text = "Enter ultimate recovery (UR)"
        Me.InputGroupBox.Controls.AddRange(New Control() {Me.EnterDeclineRateRadioButton, Me.EnterUrRadioButton})
        Me.TimingGroupBox.SetBounds(12, 98, 300, 78)
        Me.TimingGroupBox.Text = "Rates entered"
        Me.EnterOnPlateauRadioButton.SetBounds(12, 22, 280, 22)
        Me.EnterOnPlateauRadioButton.Text = "On plateau"
        Me.EnterPredictionStartRadioButton.SetBounds(12, 48, 280, 22)
        Me.EnterPredictionStartRadioButton.Text = "At prediction start"
        Me.TimingGroupBox.Controls.AddRange(New Control() {Me.EnterOnPlateauRadioButton, Me.EnterPredictionStartRadioButton})
        Me.OK_Button.SetBounds(156, 186, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = DialogResult.OK
        Me.Cancel_Button.SetBounds(237, 186, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(324, 224)
        Me.Controls.AddRange(New Control() {Me.InputGroupBox, Me.TimingGroupBox, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "TableEditWellDeclineOptionsForm"
        Me.Text = "Decline Options"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents InputGroupBox As GroupBox
    Friend WithEvents EnterDeclineRateRadioButton As RadioButton
    Friend WithEvents EnterUrRadioButton As RadioButton
    Friend WithEvents TimingGroupBox As GroupBox
    Friend WithEvents EnterOnPlateauRadioButton As RadioButton
    Friend WithEvents EnterPredictionStartRadioButton As RadioButton
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
