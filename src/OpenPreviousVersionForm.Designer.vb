<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OpenPreviousVersionForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.VersionsListView = New ListView()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.VersionsListView.SetBounds(12, 12, 476, 260)
        Me.VersionsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.VersionsListView.View = View.Details
        Me.VersionsListView.FullRowSelect = True
        Me.VersionsListView.MultiSelect = False
        Me.VersionsListView.Columns.Add("Name", 220)
        Me.VersionsListView.Columns.Add("Saved", 130)
        Me.VersionsListView.Columns.Add("By", 100)
        Me.OK_Button.SetBounds(332, 282, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "Open"
        Me.Cancel_Button.SetBounds(413, 282, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(500, 320)
        Me.Controls.AddRange(New Control() {Me.VersionsListView, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "OpenPreviousVersionForm"
        Me.Text = "Open Previous Version"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents VersionsListView As ListView
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
