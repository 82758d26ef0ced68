<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SearchRunForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SearchTextBox = New TextBox()
        Me.SearchButton = New Button()
        Me.ResultsListView = New ListView()
        Me.OpenButton = New Button()
        Me.Close_Button = New Button()
        Me.SuspendLayout()
        Me.SearchTextBox.SetBounds(12, 13, 495, 23)
        Me.SearchTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.SearchButton.SetBounds(513, 12, 75, 26)
        Me.SearchButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.SearchButton.Text = "Search"
        Me.ResultsListView.SetBounds(12, 46, 576, 226)
        Me.ResultsListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.ResultsListView.View = View.Details
        Me.ResultsListView.FullRowSelect = True
        Me.ResultsListView.MultiSelect = False
        Me.ResultsListView.Columns.Add("Name", 240)
        Me.ResultsListView.Columns.Add("Type", 80)
        Me.ResultsListView.Columns.Add("Modified", 120)
        Me.ResultsListView.Columns.Add("Database", 130)
        Me.OpenButton.SetBounds(432, 282, 75, 26)
        Me.OpenButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OpenButton.Text = "Open"
        Me.Close_Button.SetBounds(513, 282, 75, 26)
        Me.Close_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Close_Button.Text = "Close"
        Me.Close_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.SearchButton
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New Size(600, 320)
        Me.Controls.AddRange(New Control() {Me.SearchTextBox, Me.SearchButton, Me.ResultsListView, Me.OpenButton, Me.Close_Button})
        Me.Name = "SearchRunForm"
        Me.Text = "Search for Model"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SearchTextBox As TextBox
    Friend WithEvents SearchButton As Button
    Friend WithEvents ResultsListView As ListView
    Friend WithEvents OpenButton As Button
    Friend WithEvents Close_Button As Button
End Class
