<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AssignWellsAndModsToProjectsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.AssignmentsGrid = New DataGridView()
        Me.ProjectColumn = New DataGridViewComboBoxColumn()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        CType(Me.AssignmentsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.AssignmentsGrid.SetBounds(12, 12, 456, 330)
        Me.AssignmentsGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.AssignmentsGrid.AllowUserToAddRows = False
        Me.AssignmentsGrid.AllowUserToDeleteRows = False
        Me.AssignmentsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.AssignmentsGrid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "Name", .ReadOnly = True})
        Me.AssignmentsGrid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "Type", .ReadOnly = True})
        Me.ProjectColumn.HeaderText = "Project"
        Me.AssignmentsGrid.Columns.Add(Me.ProjectColumn)
        Me.OK_Button.SetBounds(312, 352, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(393, 352, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(480, 390)
        Me.Controls.AddRange(New Control() {Me.AssignmentsGrid, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "AssignWellsAndModsToProjectsForm"
        Me.Text = "Assign Wells and Planned Changes to Projects"
        CType(Me.AssignmentsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents AssignmentsGrid As DataGridView
    Friend WithEvents ProjectColumn As DataGridViewComboBoxColumn
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
