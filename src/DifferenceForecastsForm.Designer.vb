<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DifferenceForecastsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DifferencesGrid = New DataGridView()
        Me.MinuendColumn = New DataGridViewComboBoxColumn()
        Me.SubtrahendColumn = New DataGridViewComboBoxColumn()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        CType(Me.DifferencesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.DifferencesGrid.SetBounds(12, 12, 556, 280)
        Me.DifferencesGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.DifferencesGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.DifferencesGrid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "Name"})
        Me.MinuendColumn.HeaderText = "Forecast"
        Me.DifferencesGrid.Columns.Add(Me.MinuendColumn)
        Me.SubtrahendColumn.HeaderText = "minus Forecast"
        Me.DifferencesGrid.Columns.Add(Me.SubtrahendColumn)
        Me.DifferencesGrid.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Enabled"})
        Me.OK_Button.SetBounds(412, 302, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(493, 302, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(580, 340)
        Me.Controls.AddRange(New Control() {Me.DifferencesGrid, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "DifferenceForecastsForm"
        CType(Me.DifferencesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents DifferencesGrid As DataGridView
    Friend WithEvents MinuendColumn As DataGridViewComboBoxColumn
    Friend WithEvents SubtrahendColumn As DataGridViewComboBoxColumn
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
