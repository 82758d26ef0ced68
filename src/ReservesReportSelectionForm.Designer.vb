<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReservesReportSelectionForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunTextBox = New TextBox()
        Me.BrowseButton = New Button()
        Me.BaseRunTextBox = New TextBox()
        Me.BaseButton = New Button()
        Me.OilRadioButton = New RadioButton()
        Me.GasRadioButton = New RadioButton()
        Me.BothRadioButton = New RadioButton()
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
        Me.OilRadioButton.SetBounds(12, 44, 80, 22)
        Me.OilRadioButton.Text = "Oil"
        Me.GasRadioButton.SetBounds(100, 44, 80, 22)
        Me.GasRadioButton.Text = "Gas"
        Me.BothRadioButton.SetBounds(188, 44, 80, 22)
        Me.BothRadioButton.Text = "Both"
        Me.BaseRunTextBox.SetBounds(276, 43, 212, 23)
        Me.BaseRunTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.BaseRunTextBox.ReadOnly = True
        Me.BaseButton.SetBounds(494, 41, 75, 26)
        Me.BaseButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.BaseButton.Text = "Base..."
        Me.EntitiesSelection.SetBounds(12, 74, 557, 300)
        Me.EntitiesSelection.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.OK_Button.SetBounds(413, 384, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(494, 384, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(581, 422)
        Me.Controls.AddRange(New Control() {Me.RunTextBox, Me.BrowseButton, Me.OilRadioButton, Me.GasRadioButton, Me.BothRadioButton, Me.BaseRunTextBox, Me.BaseButton, Me.EntitiesSelection, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "ReservesReportSelectionForm"
        Me.Text = "Reserves Summary for Selection"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents RunTextBox As TextBox
    Friend WithEvents BrowseButton As Button
    Friend WithEvents OilRadioButton As RadioButton
    Friend WithEvents GasRadioButton As RadioButton
    Friend WithEvents BothRadioButton As RadioButton
    Friend WithEvents BaseRunTextBox As TextBox
    Friend WithEvents BaseButton As Button
    Friend WithEvents EntitiesSelection As EvvezoFilteredSelectionEntities
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
