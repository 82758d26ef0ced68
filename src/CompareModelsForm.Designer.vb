<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CompareModelsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ModelAComboBox = New ComboBox()
        Me.ModelBComboBox = New ComboBox()
        Me.CompareButton = New Button()
        Me.DifferencesListView = New ListView()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.ModelAComboBox.SetBounds(12, 12, 250, 23)
        Me.ModelAComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ModelBComboBox.SetBounds(268, 12, 250, 23)
        Me.ModelBComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CompareButton.SetBounds(524, 11, 75, 26)
        Me.CompareButton.Text = "Compare"
        Me.DifferencesListView.SetBounds(12, 46, 676, 330)
        Me.DifferencesListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.DifferencesListView.View = View.Details
        Me.DifferencesListView.FullRowSelect = True
        Me.DifferencesListView.Columns.Add("Entity", 160)
        Me.DifferencesListView.Columns.Add("Property", 200)
        Me.DifferencesListView.Columns.Add("First Model", 150)
        Me.DifferencesListView.Columns.Add("Second Model", 150)
        Me.Close_Button.SetBounds(613, 386, 75, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(700, 424)
        Me.Controls.AddRange(New Control() {Me.ModelAComboBox, Me.ModelBComboBox, Me.CompareButton, Me.DifferencesListView, Me.Close_Button})
        Me.Name = "CompareModelsForm"
        Me.Text = "Compare Models"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents ModelAComboBox As ComboBox
    Friend WithEvents ModelBComboBox As ComboBox
    Friend WithEvents CompareButton As Button
    Friend WithEvents DifferencesListView As ListView
    Friend WithEvents Close_Button As Button
End Class
