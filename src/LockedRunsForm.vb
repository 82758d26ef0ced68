''' <summary>
''' Lists the locked runs in the open databases and removes the locks the user ticks (own locks,
''' or any lock for a database administrator).
''' </summary>
Public Class LockedRunsForm

    Public Sub New()
        InitializeComponent()
        FillList()
    End Sub

    Private Sub FillList()
        RunsListView.Items.Clear()
        For Each Db As FUTUREDatabase In FutureApp.FutureDatabasesInUse.ToList
            Db.CheckIfFoldersAndRunsNeedRefreshing(False)
            For Each Run As DatabaseRun In Db.DatabaseRuns.Values
                If Run.Locked Then
                    Dim Item As ListViewItem = RunsListView.Items.Add(Run.LongName)
                    Item.SubItems.Add(Run.NameOfUserLockingRun)
                    Item.SubItems.Add(Run.DateTimeRunLocked.ToString)
                    Item.SubItems.Add(Db.Address)
                    Item.Tag = Run
                End If
            Next
        Next
    End Sub

    Private Sub RemoveLockButton_Click(sender As Object, e As EventArgs) Handles RemoveLockButton.Click
        Try
            For Each Item As ListViewItem In RunsListView.CheckedItems
                CType(Item.Tag, DatabaseRun).RemoveLock()
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
        FillList()
    End Sub

End Class
