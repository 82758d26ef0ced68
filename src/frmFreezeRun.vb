''' <summary>
''' Model approvals: lists runs with their freeze state, and freezes, unfreezes or confirms the
''' freezing of the runs ticked, with the description typed. Initialize chooses the runs shown: one
''' run, the runs of a folder, or the Models of a whole database.
''' </summary>
Public Class frmFreezeRun

    Private ReadOnly m_Runs As New List(Of DatabaseRun)

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub Initialize(ByVal Item As DatabaseItem)
        m_Runs.Clear()
        If TypeOf Item Is DatabaseRun Then
            m_Runs.Add(CType(Item, DatabaseRun))
        ElseIf TypeOf Item Is Folder Then
            m_Runs.AddRange(CType(Item, Folder).DbRuns)
        End If
        FillList()
    End Sub

    Friend Sub Initialize(ByVal Db As FUTUREDatabase)
        m_Runs.Clear()
        Db.CheckIfFoldersAndRunsNeedRefreshing(False)
        m_Runs.AddRange(From Run In Db.DatabaseRuns.Values Where Run.RunType = DatabaseRun.RunTypes.Model And Not Run.IsBackupCopy Order By Run.LongName)
        FillList()
    End Sub

    Private Sub FillList()
        RunsListView.Items.Clear()
        For Each Run As DatabaseRun In m_Runs
            Dim Item As ListViewItem = RunsListView.Items.Add(Run.LongName)
            Item.SubItems.Add(If(Run.Frozen, "Frozen by " & Run.ApprovedAndFrozenBy, "Not frozen"))
            Item.SubItems.Add(If(Run.ConfirmedFrozen, Run.ConfirmedBy, ""))
            Item.SubItems.Add(Run.DescriptionOfApproval)
            Item.Tag = Run
            Item.Checked = m_Runs.Count = 1
        Next
    End Sub

    Private Sub ActionButtons_Click(sender As Object, e As EventArgs) Handles FreezeButton.Click, UnfreezeButton.Click, ConfirmButton.Click
        Try
            For Each Item As ListViewItem In RunsListView.CheckedItems
                Dim Run As DatabaseRun = CType(Item.Tag, DatabaseRun)
                If sender Is FreezeButton Then
                    Run.Freeze(DescriptionTextBox.Text)
                ElseIf sender Is UnfreezeButton Then
                    Run.Unfreeze(DescriptionTextBox.Text)
                Else
                    Run.ConfirmFreezing(DescriptionTextBox.Text)
                End If
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
        FillList()
    End Sub

End Class
