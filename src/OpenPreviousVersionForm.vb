''' <summary>
''' Lists the stored previous versions of a run; after OK, DBRunToRestore holds the version chosen
''' (Nothing when none was chosen), which the caller opens.
''' </summary>
Public Class OpenPreviousVersionForm

    Friend DBRunToRestore As DatabaseRun

    Public Sub New(ByVal Run As DatabaseRun)
        InitializeComponent()
        If Run Is Nothing Then Exit Sub
        Me.Text = "Previous versions of " & Run.Name
        For Each Version As DatabaseRun In Run.GetPreviousVersions()
            Dim Item As ListViewItem = VersionsListView.Items.Add(Version.Name)
            Item.SubItems.Add(Version.DateLastModified.ToString)
            Item.SubItems.Add(Version.LastModifiedBy)
            Item.Tag = Version
        Next
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If VersionsListView.SelectedItems.Count > 0 Then DBRunToRestore = CType(VersionsListView.SelectedItems(0).Tag, DatabaseRun)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub VersionsListView_DoubleClick(sender As Object, e As EventArgs) Handles VersionsListView.DoubleClick
        OK_Button.PerformClick()
    End Sub

End Class
