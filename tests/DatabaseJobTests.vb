Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The database jobs of the explorer and the ribbon: new folder and model, copy and cut/paste,
''' delete, previous versions, folder rename and copy as path, maintenance and merging a
''' spectre's time-steps.
''' </summary>
Public Class DatabaseJobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named by a new GUID so that
    ''' databases made by different tests never share a place; the constructor creates it and
    ''' Dispose passes it to TestProgram.CloseWhatWasOpened.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with an empty folder and a
    ''' started program.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    ''' <summary>A model saved in the browser's database folder, shown in its list.</summary>
    Private Shared Function SavedModel(Browser As EvvezoBrowser, Name As String, Optional FolderID As String = "1") As Model
        ' The model is created in the browser's database under FolderID, which defaults to "1",
        ' and is opened in the program as well.
        Dim M As Model = fMainForm.CreateNewModel(Name, Browser.Database, FolderID)
        ' The test fails here unless FileSaveFromGUI reports success; without a saved row, the
        ' list and the SQL checks that follow would find nothing.
        Assert.True(M.FileSaveFromGUI(False, False))
        ' Raised so that the browser's list shows the new model before callers select its row.
        Browser.Database.RaiseGuiNeedsUpdatingEvent(Nothing)
        Return M
    End Function

    ''' <summary>
    ''' Runs Sql and returns the first column of every row as a string, in the order the table
    ''' gives. A null cell would make CStr throw, so only columns that are always filled are read
    ''' this way.
    ''' </summary>
    Private Shared Function Column(Db As FUTUREDatabase, Sql As String) As List(Of String)
        Return Db.OpenDataTable(Sql, Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList
    End Function

    <Fact>
    Public Sub NewFolderAndNewModelFromTheExplorersMenuAreWrittenToTheDatabase()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Fields").Address)
                Browser.FolderLVToolStripMenuItem.PerformClick()
                Assert.Contains("New Folder", ListNames(Browser))
                ' Single also checks that exactly one folder has that name. Its FolderID is used
                ' both to find the tree node and to check where the model row lands.
                Dim FolderID As String = Column(Browser.Database, "SELECT FolderID FROM FutureFolders WHERE FolderName = 'New Folder'").Single

                ' Into the new folder, New > Run, its name typed and OK.
                Browser.TreeView.SelectedNode = Browser.TreeView.Nodes.Find(FolderID, True).Single
                ' AsUser clicks the menu item and hands each dialog it opens to the handler. Here
                ' that dialog is the name box, which is filled in and confirmed.
                AsUser(AddressOf Browser.RunLVToolStripMenuItem.PerformClick,
                       Sub(f)
                           CType(f, frmExplorerNewItemName).NewItemNameTextBox.Text = "Well Plan"
                           CType(f, frmExplorerNewItemName).OK_Button.PerformClick()
                       End Sub)
                Assert.Contains("Well Plan", ListNames(Browser))
                ' The model's Runs row must carry the new folder's ID, which shows that the model
                ' went where the tree selection pointed.
                Assert.Equal({FolderID}, Column(Browser.Database, "SELECT FolderID FROM Runs WHERE RunName = 'Well Plan' AND RunType = 'Model'"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModelCopiedWithinAndToAnotherDatabaseAndCutIntoAFolder()
        TestProgram.Run(
            Sub()
                ' Paste reports what earlier tests' closing wrote to the session log: cleared first.
                FutureApp.ErrorEncounteredAndReportedOnlyToLog = False
                ' Two separate databases, so that pasting into Other copies a model across
                ' databases.
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Source").Address), Other As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Target").Address)
                SavedModel(Browser, "Field A")
                ' The folder is made directly rather than through the menu, so the GUI update
                ' event is raised by hand to list it.
                Dim Sub1 As New Folder(Browser.Database.HeadFolder, "Archive")
                Browser.Database.RaiseGuiNeedsUpdatingEvent(Nothing)

                SelectRow(Browser, "Field A")
                Browser.CopyRunSpectreToolStripMenuItem.PerformClick()
                ' One copy is pasted twice. In its own database it clashes and gets the " - Copy"
                ' suffix. In Other it keeps its name.
                Browser.PasteRunSpectreToolStripMenuItem.PerformClick()
                Other.PasteLVToolStripMenuItem.PerformClick()
                ' Every model appears together with a "_Base" entry, so each paste adds two names
                ' to the list.
                Assert.Equal({"Archive", "Field A", "Field A - Copy", "Field A - Copy_Base", "Field A_Base"}, ListNames(Browser))
                Assert.Equal({"Field A", "Field A_Base"}, ListNames(Other))
                Assert.Equal({"Field A"}, Column(Other.Database, "SELECT RunName FROM Runs WHERE RunType = 'Model'"))

                SelectRow(Browser, "Field A - Copy")
                Browser.CutRunSpectreToolStripMenuItem.PerformClick()
                ' Selecting the Archive node makes the list show that folder's content, which is
                ' why the next assertion sees only the moved pair.
                Browser.TreeView.SelectedNode = Browser.TreeView.Nodes.Find(Sub1.ID, True).Single
                Browser.PasteLVToolStripMenuItem.PerformClick()
                Assert.Equal({"Field A - Copy", "Field A - Copy_Base"}, ListNames(Browser))
                ' Cut and paste moves the model: its single Runs row now holds Archive's FolderID.
                Assert.Equal({Sub1.ID}, Column(Browser.Database, "SELECT FolderID FROM Runs WHERE RunName = 'Field A - Copy' AND RunType = 'Model'"))
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteAnsweredNoKeepsTheModelAndYesRemovesIt()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Deletions").Address)
                fMainForm.CloseModel(SavedModel(Browser, "Old Plan"), False)
                ' No is answered first: the refused deletion must leave both the list row and the
                ' Runs row. Yes then removes both. The order cannot be swapped, because after Yes
                ' there is no row left to refuse.
                For Each Answer In {"No", "Yes"}
                    SelectRow(Browser, "Old Plan")
                    ' Reply is the button pressed on the confirmation box, and Expected is the
                    ' text that box must show.
                    AsUser(AddressOf Browser.DeleteRunSpectreToolStripMenuItem.PerformClick, Reply:=Answer, Expected:={"Are you sure you want to delete the Model 'Old Plan'?"})
                    ' The deletion is written by background transactions, so these are waited for
                    ' before Runs is read.
                    Browser.Database.PauseUntilBackgroundTransactionsExecuted("")
                    Assert.Equal(Answer = "No", ListNames(Browser).Contains("Old Plan"))
                    ' The count is 1 after No and 0 after Yes.
                    Assert.Equal(If(Answer = "No", 1, 0), Column(Browser.Database, "SELECT RunName FROM Runs WHERE RunName = 'Old Plan' AND RunType = 'Model'").Count)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub OldestOfThreeSavedVersionsOpensRestoredUnderANewName()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Versions").Address)
                Dim M As Model = SavedModel(Browser, "Plan")
                ' Two more saves follow the first, each after adding one well, so the model is
                ' saved three times and holds two wells when closed.
                For Saves = 2 To 3
                    ' The new well goes under the active node, so the head node is made active
                    ' again before each add.
                    M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                    fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                    Assert.True(M.FileSaveFromGUI(False, False))
                Next
                fMainForm.CloseModel(M, False)

                ' Open Previous Version: the oldest of the list, OK; then OK to the place to restore it.
                SelectRow(Browser, "Plan")
                Dim Listed As New List(Of String)
                AsUser(AddressOf Browser.OpenPreviousVersionToolStripMenuItem.PerformClick,
                       Sub(f)
                           If TypeOf f Is OpenPreviousVersionForm Then
                               Dim Versions As ListView = CType(f, OpenPreviousVersionForm).VersionsListView
                               Listed.AddRange(Versions.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                               ' The last item of the list is taken as the oldest version offered.
                               Versions.Items(Versions.Items.Count - 1).Selected = True
                               CType(f, OpenPreviousVersionForm).OK_Button.PerformClick()
                           Else
                               ' Any other dialog is the save-as explorer, accepted with the name
                               ' it offers.
                               CType(f, frmSaveAsExplorer).OK_Button.PerformClick()
                           End If
                       End Sub)
                ' Three saves leave two versions to choose from.
                Assert.Equal(2, Listed.Count)
                ' Plan was closed, so the restored model must be the only model open.
                Dim Restored As Model = FutureApp.Models.Single
                Assert.StartsWith("Plan_Backup_", Restored.Name)
                Assert.EndsWith("_Restored", Restored.Name)
                ' One well, against the two the model had when closed, shows that an earlier
                ' version was opened.
                Assert.Equal(1, Restored.WellElements.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub FolderRenamedInItsLabelAndAModelInItCopiedAsPath()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Paths").Address)
                ' With an empty name, the folder is listed as "New Folder", which the selection
                ' below depends on.
                Dim Renamed As New Folder(Browser.Database.HeadFolder, "")
                Browser.ReloadData()

                ' Rename, the new name typed in the row's label and Enter.
                SelectRow(Browser, "New Folder")
                Browser.RenameRunSpectreToolStripMenuItem.PerformClick()
                Dim Index As Integer = Browser.GetItemByName("New Folder").Index
                ' OnAfterLabelEdit is protected, so it is called through reflection. This raises
                ' the same event that finishing an edit of row Index with the text "Wells" would
                ' raise.
                GetType(ListView).GetMethod("OnAfterLabelEdit", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Browser.ListView, {New LabelEditEventArgs(Index, "Wells")})
                ' Lets the queued handling of the edit run before the checks.
                Application.DoEvents()
                Assert.Equal({"Wells"}, ListNames(Browser))
                ' The rename must reach the folder's FutureFolders row, not only the label.
                Assert.Equal({"Wells"}, Column(Browser.Database, "SELECT FolderName FROM FutureFolders WHERE FolderID = " & Renamed.ID))

                SavedModel(Browser, "Plan", Renamed.ID)
                ' The tree selection makes the list show the renamed folder's content, where Plan
                ' was saved.
                Browser.TreeView.SelectedNode = Browser.TreeView.Nodes.Find(Renamed.ID, True).Single
                SelectRow(Browser, "Plan")
                Browser.CopyAsPathToolStripMenuItem.PerformClick()
                ' The copied path is DB:\ followed by the folder name and then the model name.
                Assert.Equal("DB:\Wells\Plan", Clipboard.GetText)
            End Sub)
    End Sub

    <Fact>
    Public Sub MaintenanceRunFromTheRibbonRemovesRowsOfARunThatIsGone()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Upkeep").Address)
                fMainForm.CloseModel(SavedModel(Browser, "Kept"), False)
                fMainForm.CloseModel(SavedModel(Browser, "Gone"), False)
                Dim Db As FUTUREDatabase = Browser.Database
                ' The saves are waited for, so that the DELETE sees every Gone row.
                Db.PauseUntilBackgroundTransactionsExecuted("")
                ' LIKE 'Gone%' also removes the run named Gone_Base, leaving GUIWells rows whose
                ' Run no longer exists.
                Db.Execute("DELETE FROM Runs WHERE RunName LIKE 'Gone%'", True)
                Const Orphans As String = "SELECT Well FROM GUIWells WHERE Run NOT IN (SELECT Run FROM Runs)"
                ' Orphans must exist first, or the final checks would prove nothing.
                Assert.NotEmpty(Column(Db, Orphans))
                ' The rows still tied to a run; maintenance must leave exactly this many.
                Dim Kept As Integer = Column(Db, "SELECT Well FROM GUIWells WHERE Run IN (SELECT Run FROM Runs)").Count

                ' Run Maintenance Now: the database's file given in its dialog, Open.
                AsUser(AddressOf fMainForm.RunMaintenanceNowToolStripButton.PerformClick, Sub(f) Assert.True(NameFile(f, Db.Address)))
                ' Maintenance may still be running after the click returns, so the orphans are
                ' polled every 200 ms for up to 10 s.
                Dim Waited As Stopwatch = Stopwatch.StartNew
                While Column(Db, Orphans).Count > 0 AndAlso Waited.ElapsedMilliseconds < 10000
                    Threading.Thread.Sleep(200)
                End While
                Assert.Empty(Column(Db, Orphans))
                ' The total equals Kept, so only the orphan rows were removed.
                Assert.Equal(Kept, Column(Db, "SELECT Well FROM GUIWells").Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub MergedSpectreTimeStepsLastTenDaysOrMore()
        TestProgram.Run(
            Sub()
                Dim Browser As EvvezoBrowser = Explorer(NewDatabase(m_Folder, "Spectres").Address)
                ' A spectre written as an import writes it: steps of 3, 4, 7, 7, 10 and 10 days, at
                ' 10 bbl/d to Jan 15 and 20 bbl/d after.
                Dim Weekly As New DatabaseRun(Browser.Database, "DB:\Weekly")
                Weekly.SetRunTypetoSpectre()
                Dim Profile As New DatabaseProductionProfile With {.EntityName = "W1", .EntityType = "Well"}
                ' Worked numbers: the steps of 3, 4, 7, 7, 10 and 10 days add 30, 40, 70, 140, 200
                ' and 200 bbl, which is 10 bbl/d for the first three steps and 20 bbl/d for the
                ' rest.
                Profile.DatesArray = {#1/1/2030#, #1/4/2030#, #1/8/2030#, #1/15/2030#, #1/22/2030#, #2/1/2030#, #2/11/2030#}
                Profile.Oil.Cumulative = {0, 30, 70, 140, 280, 480, 680}
                Profile.EnsureNonZeroOperatingDaysWhenOperating()
                Profile.WriteToDatabaseRunWithTimeStepMerging(Weekly, 0)
                Weekly.SetStartDate(#1/1/2030#)
                Weekly.SetEndDate(#2/11/2030#)
                Weekly.WriteSpectrePropertiesToDB("weekly", "test")
                ' Refreshing folders and runs and then reloading the browser makes the new spectre
                ' appear in the list.
                Weekly.SubmitProfilesWriteCompleteCommand()
                Browser.Database.RequireFoldersAndRunsRefresh()
                Browser.ReloadData()

                SelectRow(Browser, "Weekly")
                Browser.MergeSpectreTimeStepsMenuItem.PerformClick()
                ' The merged spectre is listed under a name starting Weekly_TimeStepsMerged_, and
                ' its row's Tag holds the DatabaseRun.
                Dim Merged As DatabaseRun = CType(Browser.ListView.Items.Cast(Of ListViewItem).Single(Function(i) i.Text.StartsWith("Weekly_TimeStepsMerged_")).Tag, DatabaseRun)
                ' Reading before the profile writes finish could return a partial profile.
                Merged.PauseUntilProfilesWriteExecuted()
                Dim Read As DatabaseProductionProfile = Merged.GetDatabaseProfile("W1")
                ' Short steps are joined until they reach ten days: 3+4+7 gives Jan 1 to 15 (14
                ' days), 7+10 gives Jan 15 to Feb 1 (17 days), and the 10-day step to Feb 11 is
                ' kept as it is.
                Assert.Equal({#1/1/2030#, #1/15/2030#, #2/1/2030#, #2/11/2030#}, Read.Dates)
                ' The rates are 140/14 = 10, 340/17 = 20 and 200/10 = 20, rounded to six places to
                ' absorb floating-point error.
                Assert.Equal({10.0, 20.0, 20.0}, Enumerable.Range(0, 3).Select(Function(i) Math.Round(Read.Oil.RatePerCalendarDay(i), 6)))
            End Sub)
    End Sub

End Class
