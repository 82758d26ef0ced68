Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The database explorer jobs: a saved model renamed in its Properties window, Tools > Search for
''' Model, and a reserves report saved to Excel at the path the file dialog gives.
''' </summary>
Public Class ExplorerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own GUID-named folder under
    ''' the temp path for its databases and exported files.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    ''' <summary>
    ''' Runs before each test: the folder exists and the program is started before any test body
    ''' runs.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    ''' <summary>
    ''' Saving the model after adding the High scenario puts three rows in Runs: the model and one
    ''' per scenario. The rename must carry to each of them, so Alpha_High becomes Delta_High.
    ''' </summary>
    <Fact>
    Public Sub ModelRenamedInItsPropertiesNamesItsScenarioRunsFromTheNewName()
        TestProgram.Run(
            Sub()
                Dim M As Model = NewModelInNewDatabase(m_Folder, "Alpha")
                M.AddNewScenario("High", M.ActiveScenario)
                Assert.True(M.FileSaveFromGUI(False, False))
                ' The run object is taken before the rename, so the last assert checks that the
                ' same object in memory took the new name, not only the database rows.
                Dim Run As DatabaseRun = M.Database.Folders("1").DatabaseRunFromName("Alpha")

                ' In its explorer, the model's row selected and Properties pressed: the name typed, OK.
                Dim Browser As EvvezoBrowser = Explorer(M.Database.Address)
                SelectRow(Browser, "Alpha")
                AsUser(AddressOf Browser.PropertiesToolStripMenuItem.PerformClick,
                       Sub(f)
                           TypeIn(CType(f, DBItemPropertiesWindow).NameTextBox, "Delta")
                           CType(f, DBItemPropertiesWindow).OK_Button.PerformClick()
                       End Sub)

                ' Each row is joined as name|type|scenario with DBNull read as empty, so the
                ' model's row, which has no scenario, reads "Delta|Model|".
                Dim Rows = M.Database.OpenDataTable("SELECT RunName, RunType, ScenarioName FROM Runs ORDER BY RunName", Nothing).Rows.Cast(Of DataRow)
                Assert.Equal({"Delta|Model|", "Delta_Base|Scenario|Base", "Delta_High|Scenario|High"},
                             Rows.Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))))))
                Assert.Equal("Delta", Run.Name)
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchFindsTheModelInTheUsersDatabaseAndNothingInTheUndoDatabase()
        TestProgram.Run(
            Sub()
                Dim M As Model = NewModelInNewDatabase(m_Folder, "Searched Field")
                Assert.True(M.FileSaveFromGUI(False, False))
                ' The undo database keeps its own copy of the run's row, read as after its refresh interval.
                FutureApp.DBForUndoChanges.RequireFoldersAndRunsRefresh()
                FutureApp.DBForUndoChanges.CheckIfFoldersAndRunsNeedRefreshing(False)
                ' Proving that the undo database does hold the run gives meaning to the later
                ' check that the search leaves that database out.
                Assert.Contains("Searched Field", FutureApp.DBForUndoChanges.DatabaseRuns.Values.Select(Function(r) r.Name))

                Dim Listed As List(Of ListViewItem) = Nothing
                AsUser(AddressOf fMainForm.SearchForModelToolStripButton.PerformClick,
                       Sub(f)
                           With CType(f, SearchRunForm)
                               ' The lower-case text still has to find "Searched Field", so the
                               ' search is expected to ignore case.
                               TypeIn(.SearchTextBox, "searched")
                               .SearchButton.PerformClick()
                               Listed = .ResultsListView.Items.Cast(Of ListViewItem).ToList
                               .Close_Button.PerformClick()
                           End With
                       End Sub)
                ' Only items whose path ends in the model's name are this model's. Their column 3
                ' must name the user's database alone.
                Dim Found = Listed.Where(Function(i) i.Text.EndsWith("\Searched Field"))
                Assert.Equal({M.Database.Address}, Found.Select(Function(i) i.SubItems(3).Text))
                Assert.DoesNotContain(FutureApp.DBForUndoChanges.Address, Listed.Select(Function(i) i.SubItems(3).Text))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReservesReportSavedToExcelAtAForwardSlashPathReadsBack()
        TestProgram.Run(
            Sub()
                ' Without its window, so the calculation ends without a message.
                Dim M As Model = TwoWellModel()
                TestProgram.Calculate(M, 10, NewDatabase(m_Folder, "Reserves").Address)
                ' The forward slash is kept as typed. The expected message and the stored export
                ' directory both compare against this exact string.
                Dim File As String = m_Folder & "/reports/wells.xlsx"
                ' The reports subfolder must exist before the Save As dialog writes into it.
                IO.Directory.CreateDirectory(Path.GetDirectoryName(File))

                ' Results > Oil Reserves > By Well on the model, opened; the user: the file name typed in
                ' the Save As dialog, Save; then OK to the message.
                fMainForm.OpenDatabaseRun(M(False), False)
                AsUser(AddressOf fMainForm.OilReservesByWellToolStripMenuItem.PerformClick)
                Using Viewer = Docked(Of ReportViewer)()
                    ' The two grid rows, one per well, are read before exporting so they can be
                    ' compared with the sheet afterwards.
                    Dim Grid = CType(Viewer.ReportDataGridView.DataSource, DataTable).Rows.Cast(Of DataRow).ToList
                    Assert.Equal(2, Grid.Count)
                    AsUser(Sub() ClickOn(Viewer.ExportButton),
                           Sub(f) Assert.True(NameFile(f, File)), Expected:={$"Data successfully written to '{File}'"})

                    Assert.Equal(m_Folder & "/reports", FutureApp.ExportDirectory)
                    Dim Sheet = ExcelUtilities.GetDataTableFromXLSIORange(File, "FUTURE_Well_Reserves!A12:F13", Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes).Rows.Cast(Of DataRow).ToList
                    ' Sheet columns sit one to the right of the grid's, so grid column 0 matches
                    ' sheet column 1 and grid column 4 matches sheet column 5, over rows 12 and
                    ' 13.
                    Assert.Equal(Grid.Select(Function(r) CStr(r(0))), Sheet.Select(Function(r) CStr(r(1))))
                    Assert.Equal(Grid.Select(Function(r) CDbl(r(4))), Sheet.Select(Function(r) CDbl(r(5))))
                    ' Requiring positive reserves keeps the comparison above from passing on two
                    ' columns of zeros.
                    Assert.All(Sheet, Sub(r) Assert.True(CDbl(r(5)) > 0))
                End Using
            End Sub)
    End Sub

End Class
