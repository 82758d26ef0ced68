Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The model jobs of the ribbon: Save As into another database, undo, scenarios and settings
''' copied into one, reset approvals, comparing and reconciling open models, and well names
''' checked against historicals.
''' </summary>
Public Class ModelJobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own new folder under the temp path, so the databases it creates
    ''' by name ("First", "Second", "Scenarios", "History") never meet those of another test;
    ''' Dispose passes the same folder to TestProgram.CloseWhatWasOpened.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    ''' <summary>
    ''' The folder is made before TestProgram.Start, so it already exists when a test's NewDatabase
    ''' puts its file there.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test of this class, whether it passed or failed, so whatever
    ''' the test left open is closed with its folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    <Fact>
    Public Sub SavedAsIntoAnotherDatabaseTheModelReopensFromIt()
        TestProgram.Run(
            Sub()
                ' Both databases are made first; the model is saved into First under folder "1",
                ' so Save As starts from a saved run and Second receives a copy.
                Dim First As FUTUREDatabase = NewDatabase(m_Folder, "First"), Second As FUTUREDatabase = NewDatabase(m_Folder, "Second")
                Dim M As Model = fMainForm.CreateNewModel("Plan", First, "1")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                ' A new model already has one well, NewWell_1, so after this the model has two,
                ' and the reopened model should list them in this order.
                Dim Added As Well = fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                Assert.True(M.FileSaveFromGUI(False, False))

                ' Save As > Browse: the second database's file given in its dialog, Save; then
                ' the name typed in the Save As window, OK.
                AsUser(AddressOf fMainForm.SaveAsBrowseToolStripMenuItem.PerformClick,
                       Sub(f)
                           ' The same handler gets each form the click opens. When NameFile
                           ' returns True, f was the file dialog and has been filled in, so the
                           ' handler stops; otherwise f is the Save As window.
                           If NameFile(f, Second.Address) Then Return
                           CType(f, frmSaveAsExplorer).NameTextBox.Text = "Plan B"
                           CType(f, frmSaveAsExplorer).OK_Button.PerformClick()
                       End Sub)
                ' The model is closed first, so after the reopen FutureApp.Models holds only the
                ' reopened model and Single does not throw.
                Assert.True(fMainForm.CloseModel(M, False))

                fMainForm.OpenDatabaseRun(Second.Folders("1").DatabaseRunFromName("Plan B"), False)
                Dim Reopened As Model = FutureApp.Models.Single
                Assert.Same(Second, Reopened.Database)
                Assert.Equal({"NewWell_1", Added.Name}, Reopened.WellElements.Select(Function(w) w.Name))
                ' The run saved before Save As is still in First under its old name, so Save As
                ' copied the model and did not move it.
                Assert.NotNull(First.Folders("1").DatabaseRunFromName("Plan"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SavedAsIntoANewDatabaseNamedWithACapitalExtensionTheFileIsThatName()
        TestProgram.Run(
            Sub()
                Dim First As FUTUREDatabase = NewDatabase(m_Folder, "First")
                Dim M As Model = fMainForm.CreateNewModel("Plan", First, "1")
                Assert.True(M.FileSaveFromGUI(False, False))
                ' The name ends in ".FTRS" in capitals; the asserts check that the database takes
                ' this path exactly and that ".ftrs" is not added a second time.
                Dim Typed As String = Path.Combine(m_Folder, "Second.FTRS")

                ' Save As > Browse: a new file typed with its extension in capitals, Save; then OK
                ' in the Save As window.
                AsUser(AddressOf fMainForm.SaveAsBrowseToolStripMenuItem.PerformClick,
                       Sub(f)
                           ' Here nothing is typed in the Save As window, only OK is pressed; the
                           ' check is on the database file's name.
                           If NameFile(f, Typed) Then Return
                           CType(f, frmSaveAsExplorer).OK_Button.PerformClick()
                       End Sub)

                Assert.Equal(Typed, M.Database.Address)
                Assert.True(File.Exists(Typed))
                Assert.False(File.Exists(Typed & ".ftrs"))
            End Sub)
    End Sub

    <Fact>
    Public Sub UndoTakesBackTheLastRenameAndTheUndoListTheTwoBefore()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Edits")
                Dim W As Well = M.WellElements.Single
                ' Each rename goes through the well's edit form, so each one is a separate edit
                ' that can be undone: NewWell_1 to A-1 to A-2 to A-3.
                For Each NewName In {"A-1", "A-2", "A-3"}
                    EditInForm(Of EditWellForm)(W, Sub(F) TypeIn(F.wf1_name, NewName))
                Next
                Assert.Equal("A-3", W.Name)
                fMainForm.UndoToolStripButton.PerformClick()
                Assert.Equal("A-2", W.Name)

                ' Undo list: the older of the two edits left chosen, OK.
                Dim Listed As Integer
                ' The list is read inside the handler because the form is closed by the time the
                ' asserts run. With A-3 already undone, the list holds two edits (to A-2 and to
                ' A-1); choosing the second undoes both, so the name goes back to NewWell_1.
                AsUser(AddressOf fMainForm.UndoListToolStripButton.PerformClick,
                       Sub(f)
                           Dim List As ListBox = CType(f, undo).List1
                           Listed = List.Items.Count
                           List.SetSelected(1, True)
                           CType(f, undo).okButton.PerformClick()
                       End Sub)
                Assert.Equal(2, Listed)
                Assert.Equal("NewWell_1", W.Name)
            End Sub)
    End Sub

    <Fact>
    Public Sub ScenarioAddedAndRenamedIsSavedAndItsSettingsCopiedIntoAnotherModel()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(m_Folder, "Scenarios")
                Dim Saved As Model = fMainForm.CreateNewModel("Plan", Db, "1")
                ' Scenarios: a copy of Base added, then renamed, Close.
                AsUser(AddressOf fMainForm.ScenariosToolStripButton.PerformClick,
                       Sub(f)
                           ' Add with "High" adds a copy of Base, and Rename then changes its name
                           ' to "Upside", so the model ends with Base and Upside and no scenario
                           ' named High.
                           With CType(f, ScenariosForm)
                               .NameTextBox.Text = "High"
                               .AddButton.PerformClick()
                               .NameTextBox.Text = "Upside"
                               .RenameButton.PerformClick()
                               .Close_Button.PerformClick()
                           End With
                       End Sub)
                Assert.Equal({"Base", "Upside"}, Saved.Scenarios.Cast(Of Scenario).Select(Function(s) s.ScenarioName))
                Dim Upside As Scenario = Saved.Scenarios.Cast(Of Scenario).Last
                ' The well's indexer takes a scenario, so the uptime of 0.8 is set in Upside only;
                ' Base keeps its own.
                CType(Saved.WellElements.Single()(Upside), WellProperties).UptimeFactor = 0.8
                Assert.True(Saved.FileSaveFromGUI(False, False))
                ' Saving stores the scenario as a separate run named after the model and the
                ' scenario, "Plan" and "Upside" joined by an underscore.
                Assert.NotNull(Db.Folders("1").DatabaseRunFromName("Plan_Upside"))

                ' In a new model, Read Scenario Settings from the saved scenario, Copy, OK, Close.
                Dim Target As Model = fMainForm.CreateNewModel("Target")
                AsUser(AddressOf fMainForm.ReadScenarioSettingsToolStripButton.PerformClick,
                       Sub(f)
                           ' The source is given by the database's address and the run's name
                           ' under "DB:\"; Copy reads its settings into the active scenario of the
                           ' model that is shown, Target, and the expected message confirms the
                           ' read.
                           With CType(f, CopyRunToScenario)
                               .DatabaseBrowseControl.Text = Db.Address
                               .DBItemBrowseControl.Text = "DB:\Plan_Upside"
                               .Copy_Button.PerformClick()
                               .Close_Button.PerformClick()
                           End With
                       End Sub, Expected:={"Successfully read properties from 'DB:\Plan_Upside'."})
                ' The 0.8 set in Plan's Upside scenario now appears in Target's active scenario.
                Assert.Equal(0.8, CType(Target.WellElements.Single()(Target.ActiveScenario), WellProperties).UptimeFactor)
            End Sub)
    End Sub

    <Fact>
    Public Sub ResetApprovalsAnsweredYesSetsEveryWellBackToWorking()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Approvals")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                ' Wells 0 and 1 are the starting well and the added one, put in two different
                ' states that are not Working, with one Approved, as the count shows.
                M.WellElements(0).ApprovalStatus = EntityInModel.ApprovalStates.Submitted
                M.WellElements(1).ApprovalStatus = EntityInModel.ApprovalStates.Approved
                Assert.Equal(1, M.WellCountByApprovalStatus(EntityInModel.ApprovalStates.Approved))
                ' Reply answers Yes to the question box whose text starts with the expected line,
                ' so the reset goes ahead.
                AsUser(AddressOf fMainForm.ResetApprovalsToolStripButton.PerformClick, Reply:="Yes", Expected:={"Do you wish to reset the following approvals:"})
                Assert.All(M.WellElements, Sub(w) Assert.Equal(EntityInModel.ApprovalStates.Working, w.ApprovalStatus))
            End Sub)
    End Sub

    <Fact>
    Public Sub CompareListsAWellInOneModelOnlyAndAnUptimeThatDiffers()
        TestProgram.Run(
            Sub()
                ' Each new model starts with NewWell_1; B gets an extra well and, in its Base
                ' scenario, an uptime of 0.5 against A's 1.
                Dim A As Model = fMainForm.CreateNewModel("A"), B As Model = fMainForm.CreateNewModel("B")
                B.ActiveNetwork.ActiveNode = B.ActiveNetwork.HeadNode
                Dim Extra As Well = fMainForm.GUIAddNewEntity(GetType(Well), B, False)
                CType(B.WellElements(0)(B.ActiveScenario), WellProperties).UptimeFactor = 0.5
                Dim Rows As New List(Of String)
                AsUser(AddressOf fMainForm.CompareModelsToolStripButton.PerformClick,
                       Sub(f)
                           With CType(f, CompareModelsForm)
                               .ModelAComboBox.SelectedItem = A
                               .ModelBComboBox.SelectedItem = B
                               .CompareButton.PerformClick()
                               ' Each row of the list is joined into one string of its cells with
                               ' "|" (name, item, value in A, value in B), so a whole row can be
                               ' found with Contains.
                               Rows.AddRange(.DifferencesListView.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
                               .Close_Button.PerformClick()
                           End With
                       End Sub)
                ' The extra well is only in B, so its row reads "missing" for A and "present" for
                ' B.
                Assert.Contains(Extra.Name & "|Well|missing|present", Rows)
                Assert.Contains("NewWell_1|Base: UptimeFactor|1|0.5", Rows)
            End Sub)
    End Sub

    <Fact>
    Public Sub WellRenamedInOneOpenModelIsReconciledByRenamingItBack()
        TestProgram.Run(
            Sub()
                Dim A As Model = fMainForm.CreateNewModel("A"), B As Model = fMainForm.CreateNewModel("B")
                ' Only B's well is renamed, so the two open models disagree on this one well's
                ' name.
                B.WellElements(0).Name = "P-1"
                Dim Shown As New List(Of String)
                ' Compare Names: P-1's cell in B chosen, Rename, the old name typed, OK; then OK.
                AsUser(AddressOf fMainForm.CompareNamesInOpenModelsToolStripButton.PerformClick,
                       Sub(f)
                           ' Rename opens a prompt from the reconcile form; the same handler gets
                           ' that prompt in the Else branch and types the old name into its single
                           ' text box.
                           If TypeOf f Is ReconcileWells Then
                               Dim Grid As DataGridView = CType(f, ReconcileWells).dgvReconcileEntities
                               Grid.CurrentCell = Grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "P-1").Cells("clmB")
                               CType(f, ReconcileWells).RenameToolStripMenuItem.PerformClick()
                               ' The rows are read after the rename and before OK: a single row,
                               ' NewWell_1, with True for both models.
                               Shown.AddRange(Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))))
                               CType(f, ReconcileWells).OKButton.PerformClick()
                           Else
                               f.Controls.OfType(Of TextBox).Single.Text = "NewWell_1"
                               Press(f, "OK")
                           End If
                       End Sub)
                Assert.Equal("NewWell_1", B.WellElements.Single.Name)
                Assert.Equal({"NewWell_1|True|True"}, Shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub WellRenamedInTheHistoricalsCheckMatchesTheHistoricalName()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(m_Folder, "History")
                ' The historical run holds NewWell_1 and P-2; the model will have NewWell_1 and
                ' NewWell_2, so each side has one well the other lacks.
                Dim Historicals As DatabaseRun = HistoricalSpectre(Db, ("NewWell_1", 310.0), ("P-2", 310.0))
                Dim M As Model = fMainForm.CreateNewModel("Checked", Db, "1")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                Dim Renamed As Well = fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                ' The model is tied to the historical run by its ID, and Compare to Historicals
                ' reads the names from that run.
                M.HistoricalSpectreID = Historicals.ID

                ' Compare to Historicals: the model's name of the unmatched well typed over, its
                ' historical cell clicked, OK once the grid shows the rename.
                Dim Before As New List(Of String), After As New List(Of String)
                AsUser(AddressOf fMainForm.CompareNamesToHistoricalToolStripButton.PerformClick,
                       Sub(f)
                           Dim Grid As DataGridView = CType(f, CheckAgainstHistoricals).sdgvMergedData
                           Dim Rows = Function() Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells("NamesFromModel").Value) & "|" & Convert.ToString(r.Cells("NamesFromHist").Value)).ToList
                           Before.AddRange(Rows())
                           ' Typing P-2 over NewWell_2 in the model's column is the rename; moving
                           ' the current cell to the historical column of that row then ends the
                           ' edit.
                           TypeIn(Grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) Convert.ToString(r.Cells("NamesFromModel").Value) = "NewWell_2").Cells("NamesFromModel"), "P-2")
                           Grid.CurrentCell = Grid.CurrentRow.Cells("NamesFromHist")
                           ' BeginInvoke waits until the grid has handled the edit, so the rows
                           ' are read once the two unmatched rows have become one "P-2|P-2" row,
                           ' and only then is OK pressed.
                           f.BeginInvoke(New MethodInvoker(Sub()
                                                               After.AddRange(Rows())
                                                               CType(f, CheckAgainstHistoricals).OKButton.PerformClick()
                                                           End Sub))
                       End Sub)
                Assert.Equal({"NewWell_1|NewWell_1", "NewWell_2|", "|P-2"}, Before)
                Assert.Equal({"NewWell_1|NewWell_1", "P-2|P-2"}, After)
                Assert.Equal("P-2", Renamed.Name)
                ' Kept by OK, the rename is a change: Close asks to save it, and the model reopens with it.
                Assert.Equal({"NewWell_1", "P-2"}, CloseSavingAndReopen(M).WellElements.Select(Function(w) w.Name))
            End Sub)
    End Sub

    <Fact>
    Public Sub WellRenamedInTheHistoricalsCheckIsRestoredByCancel()
        TestProgram.Run(
            Sub()
                ' With no model open, Compare to Historicals opens too: its three options pressed (no error box), Cancel.
                AsUser(AddressOf fMainForm.CompareNamesToHistoricalToolStripButton.PerformClick,
                       Sub(f)
                           ' With no model open the form still opens; each of the three show
                           ' options is pressed in turn, and then Cancel.
                           With CType(f, CheckAgainstHistoricals)
                               For Each Opt In {.ShowDiffOption, .ShowSameOption, .ShowAllOption}
                                   Opt.PerformClick()
                               Next
                               .Cancel_Button.PerformClick()
                           End With
                       End Sub)
                Dim W As Well = fMainForm.CreateNewModel("Cancelled").WellElements.Single
                ' Compare to Historicals (none here): the well's name typed over in the column
                ' headed by the model's name, Cancel.
                Dim Typed As String = Nothing
                AsUser(AddressOf fMainForm.CompareNamesToHistoricalToolStripButton.PerformClick,
                       Sub(f)
                           With CType(f, CheckAgainstHistoricals)
                               ' The first column is headed by the model's name, so cell (0, 0) is
                               ' this model's well; W.Name is read while the form is still open.
                               TypeIn(.sdgvMergedData(0, 0), "P-1")
                               Typed = .sdgvMergedData.Columns(0).HeaderText & "|" & W.Name
                               .Cancel_Button.PerformClick()
                           End With
                       End Sub)
                ' "Cancelled|P-1" shows that the typed name reaches the well while the form is
                ' open; Cancel then sets it back to NewWell_1.
                Assert.Equal("Cancelled|P-1", Typed)
                Assert.Equal("NewWell_1", W.Name)
            End Sub)
    End Sub

End Class
