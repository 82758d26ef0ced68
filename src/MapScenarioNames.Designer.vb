<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MapScenarioNames
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MappingGrid = New DataGridView()
        Me.SourceColumn = New DataGridViewComboBoxColumn()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.MappingGrid.SetBounds(12, 12, 376, 200)
        Me.MappingGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.MappingGrid.AllowUserToAddRows = False
        Me.MappingGrid.AllowUserToDeleteRows = False
        Me.MappingGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.MappingGrid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "Scenario pasted into", .ReadOnly = True})
        Me.SourceColumn.HeaderText = "Takes settings from scenario"
        Me.MappingGrid.Columns.Add(Me.SourceColumn)
        Me.OK_Button.SetBounds(232, 222, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(313, 222, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(400, 260)
        Me.Controls.AddRange(New Control() {Me.MappingGrid, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "MapScenarioNames"
        Me.Text = "Map Scenarios"
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents MappingGrid As DataGridView
    Friend WithEvents SourceColumn As DataGridViewComboBoxColumn
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
