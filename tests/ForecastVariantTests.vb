Imports System.IO
Imports FUTURE

''' <summary>
''' Forecasts beside the standard one: a variant forecast and the difference forecast of the two,
''' spreadsheet exports written when a forecast is calculated, and the stochastic data a user types.
''' </summary>
Public Class ForecastVariantTests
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
    Public Sub VariantIgnoringTheNodeCapAndItsDifferenceForecastHoldTheirOwnProfiles()
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel(fMainForm.CreateNewModel("Variants"))
                ' The head node is capped at 1200 stb/d (as EditNodeForm stores it). Home > Forecasts: a row
                ' added, named Uncapped, set as a variant of the one above, "Ignore normal node constraints" ticked, OK.
                CType(M.Networks(0).HeadNode(M.ActiveScenario), NodeProperties).OilConstraint = 1200
                AsUser(AddressOf fMainForm.ForecastsToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, ForecastsForm)
                            .addItemButton.PerformClick()
                            Assert.True(TypeIn(.dgvForecasts.Rows(1).Cells(0), "Uncapped"))
                            .VariantRadioButton.Checked = True
                            .dgvForecasts.Rows(1).Cells("IgnoreNodeConstraints").Value = True
                            .btnOk.PerformClick()
                        End With
                    End Sub)
                Dim Standard As ForecastDefinition = M.ForecastDefinitions(0), Uncapped As ForecastDefinition = M.ForecastDefinitions(1)
                Assert.Equal({"Uncapped", "True", Standard.Name}, {Uncapped.Name, Uncapped.IgnoreNodeConstraints.ToString, Uncapped.ParentStandardForecast.Name})
                ' Home > Difference Forecasts: a row of the standard forecast minus the variant, enabled, OK.
                AsUser(AddressOf fMainForm.DifferenceForecastToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, DifferenceForecastsForm)
                            .DifferencesGrid.Rows.Add("Difference", Standard.Name, Uncapped.Name, True)
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Calculate(M, 2, NewDatabase(Folder, "Variants").Address)

                Dim DifferenceRun As DatabaseRun = M.Database.DatabaseRunFromId(M.DifferenceForecasts.Single.RunId)
                Dim Potential(23) As Double
                For Each W In {("NewWell_1", 500.0), ("NewWell_2", 800.0)}
                    Dim Capped As DatabaseProductionProfile = Standard.ForecastRun.NodeFoundFromName(W.Item1, True, True).ReportingProfile
                    Dim Free As DatabaseProductionProfile = Uncapped.ForecastRun.NodeFoundFromName(W.Item1, True, True).ReportingProfile
                    Dim Written As New DatabaseProductionProfile(DifferenceRun, W.Item1)
                    Assert.Equal(24, Free.UpperBound)
                    For i = 0 To 23
                        ' Uncapped, each well follows its decline: q = qi - D.Np.
                        Assert.Equal(W.Item2 - 0.2 / 365.25 * (Free.Oil.Cumulative(i) - Free.Oil.Cumulative(0)), Free.Oil.RatePerCalendarDay(i), 6)
                        Assert.Equal(Capped.Oil.RatePerCalendarDay(i) - Free.Oil.RatePerCalendarDay(i), Written.Oil.RatePerCalendarDay(i), 6)
                        Assert.Equal(Capped.Oil.Cumulative(i + 1) - Free.Oil.Cumulative(i + 1), Written.Oil.Cumulative(i + 1), 3)
                        Potential(i) += W.Item2 - 0.2 / 365.25 * (Capped.Oil.Cumulative(i) - Capped.Oil.Cumulative(0))
                    Next
                    Assert.Equal(W.Item2, Free.Oil.RatePerCalendarDay(0), 6)
                Next
                ' Capped, the head node takes what the wells can give (each from its decline), up to 1200:
                ' the cap holds at first (1300 available, 100 taken) and the decline goes below it later.
                Dim Head As DatabaseProductionProfile = Standard.ForecastRun.NodeFoundFromName("Head Node", False, True).ReportingProfile
                For i = 0 To 23
                    Assert.Equal(Math.Min(1200, Potential(i)), Head.Oil.RatePerCalendarDay(i), 4)
                Next
                Assert.True(Head.Oil.RatePerCalendarDay(23) < 1200)
                Assert.Equal(-100, New DatabaseProductionProfile(DifferenceRun, "Head Node").Oil.RatePerCalendarDay(0), 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub SpreadsheetExportsWriteEachWellsRateAtTheDatesOfTheWorkbook()
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel(fMainForm.CreateNewModel("Exports"))
                ' Add New > Reporting Group: both wells picked in its members' table, left, OK.
                AsUser(Sub() fMainForm.GUIAddNewEntity(GetType(ReportingGroup), M),
                    Sub(f)
                        With CType(f, EditReportingGroupForm)
                            .MembersDataGridView.Focus()
                            For Each W In {"NewWell_1", "NewWell_2"}
                                Assert.True(TypeIn(.MembersDataGridView.Rows(.MembersDataGridView.RowCount - 1).Cells(0), W))
                            Next
                            .RemarksTextBox.Focus()
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Dim File As String = Path.Combine(Folder, "export.xlsx")
                Dim Book = SpreadsheetGear.Factory.GetWorkbookSet.Workbooks.Add
                For i = 0 To 2
                    ' The dates down A1:A3, and along A5:C5.
                    Book.Worksheets(0).Cells(i, 0).Value = New Date(2030, 1 + 5 * i, 1).ToOADate
                    Book.Worksheets(0).Cells(4, i).Value = New Date(2030, 1 + 5 * i, 1).ToOADate
                Next
                Book.SaveAs(File, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
                ' Home > Spreadsheet Exports: a row added for each well's and the group's oil rate to the
                ' workbook at the dates of A1:A3, and for NewWell_1's at the row of dates A5:C5 to A6:C6, OK;
                ' calculated with "Carry out Spreadsheet Exports" ticked.
                AsUser(AddressOf fMainForm.SpreadsheetExportsToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, EditSpreadsheetExportForm)
                            For Each W In {("NewWell_1", "A1:A3", "B1:B3"), ("NewWell_2", "A1:A3", "C1:C3"), ("ReportingGroup_1", "A1:A3", "D1:D3"), ("NewWell_1", "A5:C5", "A6:C6")}
                                .AddSSEButton.PerformClick()
                                Dim Row = .SdgvSpreadsheetExports.Rows(.SdgvSpreadsheetExports.RowCount - 1)
                                For Each Cell In {("SSEEntityColumn", W.Item1), ("SSEDataTypeColumn", "OilRate"), ("SSEExcelFileColumn", File), ("SSEDateRangeColumn", W.Item2), ("SSEDestinationRangeColumn", W.Item3)}
                                    Row.Cells(Cell.Item1).Value = Cell.Item2
                                Next
                            Next
                            .btnOK.PerformClick()
                        End With
                    End Sub)
                Calculate(M, 2, Path.Combine(Folder, "Variants.ftrs"), Exports:=True)

                Dim Cells = SpreadsheetGear.Factory.GetWorkbook(File).Worksheets(0).Cells
                For Each W In {("NewWell_1", 1), ("NewWell_2", 2)}
                    Dim Profile As DatabaseProductionProfile = M.ForecastDefinitions(0).ForecastRun.NodeFoundFromName(W.Item1, True, True).ReportingProfile
                    For i = 0 To 2
                        ' The dates are 2030-01-01, 2030-06-01 and 2030-11-01: report steps 0, 5 and 10.
                        Assert.Equal(Profile.Oil.RatePerCalendarDay(5 * i), CDbl(Cells(i, W.Item2).Value), 6)
                    Next
                Next
                For i = 0 To 2
                    ' The group writes the sum of its wells; the row of dates writes NewWell_1's rates along row 6.
                    Assert.Equal(CDbl(Cells(i, 1).Value) + CDbl(Cells(i, 2).Value), CDbl(Cells(i, 3).Value), 6)
                    Assert.Equal(CDbl(Cells(i, 1).Value), CDbl(Cells(5, i).Value), 6)
                Next
                Assert.Equal(500.0, CDbl(Cells("B1").Value), 6)
                ' Home > Spreadsheet Exports again, twice: Move Down, then Delete, pressed before any click
                ' moves or removes the current row only (Export_1, NewWell_1's), OK.
                For Each Pressed In {"Move Down", "Delete"}
                    AsUser(AddressOf fMainForm.SpreadsheetExportsToolStripButton.PerformClick,
                        Sub(f)
                            Press(f, Pressed)
                            CType(f, EditSpreadsheetExportForm).btnOK.PerformClick()
                        End Sub)
                    If Pressed.StartsWith("Move") Then Assert.Equal("NewWell_1", M.SpreadsheetExports.Single(Function(E) E.Name = "Export_1").SourceEntityName)
                Next
                Assert.Equal({"Export_1_Copy-1", "Export_1_Copy-2", "Export_1_Copy-3"}, M.SpreadsheetExports.Select(Function(E) E.Name))
            End Sub)
    End Sub

    <Fact>
    Public Sub AProbabilityTypedInTheStochasticFormIsKept()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Stochastic")
                Dim Typed As Object = Nothing, Refused As Boolean
                AsUser(AddressOf fMainForm.StochasticToolStripButton.PerformClick,
                    Sub(f)
                        Dim Grid = CType(f, EditStochasticDataForm).ScenariosDGV
                        ' Typed as a user does in the Base scenario's Reserves cell.
                        TypeIn(Grid(1, 0), "0.5")
                        Typed = Grid(1, 0).Value
                        ' Text that is not a number is refused in the Well Rates cell, as a value above 1 is.
                        Refused = Not TypeIn(Grid(2, 0), "abc")
                        ' Where the decimal separator is a comma, 0,25 in the Schedules cell is a quarter.
                        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
                        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                        Try
                            TypeIn(Grid(3, 0), "0,25")
                        Finally
                            Threading.Thread.CurrentThread.CurrentCulture = Culture
                        End Try
                        CType(f, EditStochasticDataForm).OKButton.PerformClick()
                    End Sub, Expected:={"Please enter a value less than or equal to 1"})
                Assert.Equal(0.5, Typed)
                Assert.True(Refused)
                Assert.Equal(0.5, M.Scenarios(0).ReservesProbability)
                Assert.True(Double.IsNaN(M.Scenarios(0).RatesProbability))
                Assert.Equal(0.25, M.Scenarios(0).DurationsProbability)
            End Sub)
    End Sub

End Class
