<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFreezeRun
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RunsListView = New ListView()
        Me.DescriptionTextBox = New TextBox()
        Me.FreezeButton = New Button()
        Me.UnfreezeButton = New Button()
        Me.ConfirmButton = New Button()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.RunsListView.SetBounds(12, 12, 576, 230)
        Me.RunsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.RunsListView.View = View.Details
        Me.RunsListView.CheckBoxes = True
        Me.RunsListView.FullRowSelect = True
        Me.RunsListView.Columns.Add("Model", 220)
        Me.RunsListView.Columns.Add("State", 130)
        Me.RunsListView.Columns.Add("Confirmed by", 90)
        Me.RunsListView.Columns.Add("Description", 130)
        Me.DescriptionTextBox.SetBounds(12, 250, 576, 23)
        Me.DescriptionTextBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.FreezeButton.SetBounds(12, 282, 90, 26)
        Me.FreezeButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.FreezeButton.Text = "Freeze"
        Me.UnfreezeButton.SetBounds(108, 282, 90, 26)
        Me.UnfreezeButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.UnfreezeButton.Text = "Unfreeze"
        Me.ConfirmButton.SetBounds(204, 282, 120, 26)
        Me.ConfirmButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.ConfirmButton.Text = "Confirm freezing"
        Me.Close_Button.SetBounds(513, 282, 75, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(600, 320)
        Me.Controls.AddRange(New Control() {Me.RunsListView, Me.DescriptionTextBox, Me.FreezeButton, Me.UnfreezeButton, Me.ConfirmButton, Me.Close_Button})
        Me.Name = "frmFreezeRun"
        Me.Text = "Model Approvals"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents RunsListView As ListView
    Friend WithEvents DescriptionTextBox As TextBox
    Friend WithEvents FreezeButton As Button
    Friend WithEvents UnfreezeButton As Button
    Friend WithEvents ConfirmButton As Button
    Friend WithEvents Close_Button As Button
End Class
