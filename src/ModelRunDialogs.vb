''' <summary>
''' The Browse button of the dialogs that pick a Model run: asks for a database, then for a Model
''' in it, and hands the run chosen to SetRun.
''' </summary>
Friend Module ModelRunDialogs

    Friend Sub BrowseForModelRun(ByVal Owner As IWin32Window, ByVal SetRun As Action(Of DatabaseRun))
        Try
            Using OFD As New FutureOpenFileDialog
                OFD.OFD.Title = "Specify database"
                If OFD.OFD.ShowDialog(Owner) <> DialogResult.OK Then Exit Sub
                Dim xDb As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(OFD.OFD.FileName)
                If xDb Is Nothing Then Exit Sub
                Dim xRun As String = FileUtilities.ShowOpenDBItemDialog(xDb, FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Models)
                If Not String.IsNullOrWhiteSpace(xRun) Then SetRun(xDb.DatabaseRunFromLongName(xRun))
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Module
