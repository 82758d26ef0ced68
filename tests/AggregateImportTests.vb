Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The import jobs: wells created from an Excel list (and the message a wrong column count gives),
''' and Import > Aggregate Profiles summing the wells' history into named reservoir and node
''' profiles of a new historical spectre.
''' </summary>
Public Class AggregateImportTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    <Fact>
    Public Sub WellsSheetWithThreeColumnsShowsTheFormsOwnMessage()
        TestProgram.Run(
            Sub()
                Dim Model = fMainForm.CreateNewModel("Wells")
                Dim Wells = Model.WellElements.Count
                CreateFromExcel(fMainForm.CreateFromExcelWellsToolStripMenuItem, Folder, {"You need to select five columns of data in Excel"}, {"W-1", "Res A", "Pad A"}, {"W-2", "Res A", "Pad A"})
                Assert.Equal(Wells, Model.WellElements.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub WellsListedInASheetAreCreatedInTheActiveModel()
        TestProgram.Run(
            Sub()
                Dim Model = fMainForm.CreateNewModel("Import")
                CreateFromExcel(fMainForm.CreateFromExcelWellsToolStripMenuItem, Folder, {"2 entities created or updated."}, {"W-1", "Reservoir 1", "Pad A", New Date(2031, 6, 1), 0}, {"W-2", "Res B", "Pad A", Nothing, 1})
                Dim W1 As Well = Model.NodeFoundFromName("W-1", True, True), W2 As Well = Model.NodeFoundFromName("W-2", True, True)
                ' An existing reservoir is reused; a missing reservoir and node are made, the node under the head node.
                Assert.Same(Model.ReservoirFoundFromName("Reservoir 1"), W1.ParentReservoir)
                Assert.Equal("Res B", W2.ParentReservoir.Name)
                Assert.Same(W1.ParentNode, W2.ParentNode)
                Assert.Same(Model.ActiveNetwork.HeadNode, W1.ParentNode.ParentNode)
                ' The date column gives the termination date (none if empty), and a status of 0 disables the well.
                Dim P1 As WellProperties = W1(Model.ActiveScenario), P2 As WellProperties = W2(Model.ActiveScenario)
                Assert.Equal({New Date(2031, 6, 1), New Date(1900, 1, 1)}, {P1.TerminationDate, P2.TerminationDate})
                Assert.Equal(NodeStates.Disabled, P1.Status)
                Assert.NotEqual(NodeStates.Disabled, P2.Status)
            End Sub)
    End Sub

    <Fact>
    Public Sub AggregatesOfTwoWellsInTwoReservoirsUnderOneNodeAreTheirNamedSums()
        TestProgram.Run(
            Sub()
                Dim Db = NewDatabase(Folder, "Aggregates"), Address = Db.Address
                Dim Model = fMainForm.CreateNewModel("Field", Db, "1")
                CreateFromExcel(fMainForm.CreateFromExcelWellsToolStripMenuItem, Folder, {"2 entities created or updated."}, {"WELL_A", "Res_A", "Pad_1", 0, 0}, {"WELL_B", "Res_B", "Pad_1", 0, 0})

                ' Import > Prod Data from Excel: two months of each well into the historical spectre History.
                Dim Production = NewWorkbook(Folder, "production",
                    {"WELL_A", New Date(2029, 1, 1).ToOADate, 100, 50, 10, 0, 0, 0, 31}, {"WELL_A", New Date(2029, 2, 1).ToOADate, 90, 45, 12, 0, 0, 0, 28},
                    {"WELL_B", New Date(2029, 1, 1).ToOADate, 200, 80, 20, 0, 0, 0, 31}, {"WELL_B", New Date(2029, 2, 1).ToOADate, 180, 70, 25, 0, 0, 0, 28})
                ImportProdDataFromExcel(Address, "History", Production, "Sheet1!A1:I4", True, Function(f) f.optionTimePeriod)
                Dim History = Db.Folders("1").DatabaseRunFromName("History")
                Model.HistoricalSpectreID = History.ID

                ' Import > Aggregate Profiles, saved under the name offered.
                AsUser(Sub() fMainForm.AggregateProfilesToolStripButton.PerformClick(),
                       Sub(f) DirectCast(f, frmSaveAsExplorer).OK_Button.PerformClick())
                Db.PauseUntilBackgroundTransactionsExecuted("")
                Dim Aggregates = Db.Folders("1").DatabaseRunFromName("History_Aggregate")
                Assert.Equal(DatabaseRun.RunTypes.HistoricalSpectre, Aggregates.RunType)

                ' The stored profiles, by name: each reservoir the sum of its well, the node of both.
                Dim A = History.GetDatabaseProfile("WELL_A").Oil.Cumulative, B = History.GetDatabaseProfile("WELL_B").Oil.Cumulative
                Assert.Equal({0.0, 100, 190}, A)
                Dim Stored = Aggregates.GetAllDatabaseProductionProfiles()
                Assert.DoesNotContain("", Stored.Keys)
                Assert.Equal(A, Stored("Res_A").Oil.Cumulative)
                Assert.Equal(B, Stored("Res_B").Oil.Cumulative)
                Assert.Equal(A.Zip(B, Function(x, y) x + y), Stored("Pad_1").Oil.Cumulative)
            End Sub)
    End Sub

End Class
