<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LockedRunsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunsListView = New ListView()
        Me.RemoveLockButton = New Button()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.RunsListView.SetBounds(12, 12, 576, 260)
        Me.RunsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.RunsListView.View = View.Details
        Me.RunsListView.CheckBoxes = True
        Me.RunsListView.FullRowSelect = True
        Me.RunsListView.Columns.Add("Model", 220)
        Me.RunsListView.Columns.Add("Locked by", 90)
        Me.RunsListView.Columns.Add("Since", 120)
        Me.RunsListView.Columns.Add("Database", 140)
        Me.RemoveLockButton.SetBounds(402, 282, 105, 26)
        Me.RemoveLockButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.RemoveLockButton.Text = "Remove locks"
        Me.Close_Button.SetBounds(513, 282, 75, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(600, 320)
        Me.Controls.AddRange(New Control() {Me.RunsListView, Me.RemoveLockButton, Me.Close_Button})
        Me.Name = "LockedRunsForm"
        Me.Text = "Locked Models"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents RunsListView As ListView
    Friend WithEvents RemoveLockButton As Button
    Friend WithEvents Close_Button As Button
End Class
