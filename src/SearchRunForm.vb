''' <summary>
''' Finds runs in the open databases whose name contains the text typed, or whose GUID equals it,
''' and opens the one chosen.
''' </summary>
Public Class SearchRunForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        Try
            Dim Wanted As String = Trim(SearchTextBox.Text)
            If Wanted = "" Then Exit Sub
            ResultsListView.Items.Clear()
            For Each Db As FUTUREDatabase In FutureApp.FutureDatabasesInUse.ToList
                ' The program's own undo and session-log database holds copies of runs, not the user's.
                If Db Is FutureApp.DBForUndoChanges Then Continue For
                Db.CheckIfFoldersAndRunsNeedRefreshing(False)
                For Each Run As DatabaseRun In Db.DatabaseRuns.Values
                    If Run.Name.IndexOf(Wanted, StringComparison.OrdinalIgnoreCase) >= 0 OrElse String.Equals(Run.ID, Wanted, StringComparison.OrdinalIgnoreCase) Then
                        Dim Item As ListViewItem = ResultsListView.Items.Add(Run.LongName)
                        Item.SubItems.Add(Run.RunType.ToString)
                        Item.SubItems.Add(Run.DateLastModified.ToString)
                        Item.SubItems.Add(Db.Address)
                        Item.Tag = Run
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click, ResultsListView.DoubleClick
        Try
            If ResultsListView.SelectedItems.Count = 0 Then Exit Sub
            SetMicePointers(Cursors.WaitCursor)
            CType(ResultsListView.SelectedItems(0).Tag, DatabaseRun).Open()
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

End Class
