Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' Spreadsheets for calculations: a workbook stored with Import > Spreadsheet for calculations, and
''' a spreadsheet calculation linked to the stored workbook in its edit form, used by a forecast.
''' </summary>
Public Class SpreadsheetCalculationTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>A new .ftrs database, and a workbook: dates in A1:A3 of sheet Calc, C = B * 2, M = N.</summary>
    Private Function NewDatabaseAndWorkbook(ByRef Workbook As String) As FUTUREDatabase
        Workbook = Path.Combine(Folder, "Prices.xlsx")
        Dim Book = SpreadsheetGear.Factory.GetWorkbookSet.Workbooks.Add
        With Book.Worksheets(0)
            .Name = "Calc"
            For i = 0 To 2
                .Cells("A" & (i + 1)).Value = New Date(2030, i + 1, 1).ToOADate
            Next
            .Cells("C1:C6").Formula = "=B1*2"
            .Cells("M1:M4").Formula = "=N1"
        End With
        Book.SaveAs(Workbook, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
        Return NewDatabase(Folder, "Calculations")
    End Function

    <Fact>
    Public Sub WorkbookIsStoredThroughTheImportForm()
        TestProgram.Run(
            Sub()
                Dim Workbook As String = Nothing
                Dim Db As FUTUREDatabase = NewDatabaseAndWorkbook(Workbook)

                ' The user: Import with the database only (a mistake), then with the workbook typed
                ' in, then Close.
                AsUser(AddressOf fMainForm.ImportSpreadsheetToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, ImportSpreadsheetForCalculationsForm)
                            .DatabaseBrowseControl.Text = Db.Address
                            .OKButton.PerformClick()
                            .ExcelFileBrowseControl.Text = Workbook
                            .DescriptionTextBox.Text = "Price deck"
                            .OKButton.PerformClick()
                            .CancelButton_Renamed.PerformClick()
                        End With
                    End Sub, Expected:={"'' does not exist.", $"'{Workbook}' successfully imported to 'Prices'."})

                Dim Row As DataRow = Db.OpenDataTable("SELECT SpreadsheetID, Name, Description, LoadedFromAddress FROM Spreadsheets", Nothing).Rows.Cast(Of DataRow).Single
                Assert.Equal({"Prices", "Price deck", "Prices.xlsx"}, {Row("Name"), Row("Description"), Row("LoadedFromAddress")})
                Dim Stored As DatabaseSpreadsheet = Db.DatabaseSpreadsheetFromId(CStr(Row("SpreadsheetID")))
                Assert.Equal(File.ReadAllBytes(Workbook), File.ReadAllBytes(Stored.LocationOfTemporaryFile))
            End Sub)
    End Sub

    <Fact>
    Public Sub CalculationLinkedToTheStoredWorkbookIsUsedByTheForecast()
        TestProgram.Run(
            Sub()
                Dim Workbook As String = Nothing
                Dim Db As FUTUREDatabase = NewDatabaseAndWorkbook(Workbook)
                ' Stored as the import form stores it.
                Dim Stored As New DatabaseSpreadsheet(Db, "Prices")
                Stored.SetExcelFile(New FileInfo(Workbook))
                Stored.WritePropertiesToDatabase()
                Db.AddOrUpdateDatabaseSpreadsheetsDictionary(Stored)
                Dim M As Model = fMainForm.CreateNewModel("Linked", Db, "1")

                ' The user, in the new calculation's form: Browse, the stored workbook; dates from the
                ' spreadsheet, Browse, A1:A3; successive rows; an input of 21 in B1 and the step's date in N1,
                ' an output from C1; OK.
                AsUser(Sub() fMainForm.GUIAddNewEntity(GetType(SpreadsheetCalculation), M, True),
                    Sub(f)
                        If TypeOf f Is OpenRunExplorer Then
                            With DirectCast(f, OpenRunExplorer)
                                SelectRow(.OpenRunEvvezoBrowser, "Prices")
                                .OK_Button.PerformClick()
                            End With
                        ElseIf TypeOf f Is ExcelViewer Then
                            With DirectCast(f, ExcelViewer)
                                Dim Cells = DirectCast(.SheetsTabControl.SelectedTab.Controls(0), DataGridView)
                                Cells.ClearSelection()
                                For r = 0 To 2
                                    Cells(0, r).Selected = True
                                Next
                                .OKButton.PerformClick()
                            End With
                        Else
                            With DirectCast(f, EditSpreadsheetCalculationForm)
                                .ExcelBrowseButton.PerformClick()
                                .DatesFromSpreadsheetOption.Checked = True
                                .DatesRangeBrowseButton.PerformClick()
                                .SuccessiveRowsRadioButton.Checked = True
                                .SdgvWriteInput.Rows.Add("Price", "'Calc'!B1", "Constant", "", 21, "")
                                .SdgvWriteInput.Rows.Add("Date", "'Calc'!N1", "StepDate", "", "", "")
                                .SdgvReadOutput.Rows.Add("Revenue", "'Calc'!C1:M1", "ProfileRatesPerCalendarDay", "")
                                .OK_Button.PerformClick()
                            End With
                        End If
                    End Sub)

                Dim Calc As SpreadsheetCalculation = M.SpreadsheetCalculations.Single
                Assert.Equal(Stored.ID, Calc.DbSpreadsheet.ID)
                Assert.Equal("'Calc'!A1:A3", Calc.DateRange)

                ' Calculated over three months.
                Calculate(M, 0.25)
                ' Each step wrote 21 into the next row of the stored workbook's copy and read C = 42 back.
                Dim Revenue As DatabaseProductionProfile = M.ForecastDefinitions(0).ForecastRun.SpreadsheetCalculations.Single.SpreadsheetOutputs.Single.ResultsProfile
                Assert.Equal({42.0, 42.0}, {Revenue.Oil.RatePerCalendarDay(1), Revenue.Oil.RatePerCalendarDay(2)})
                ' And its date into N, read back through M.
                Assert.Equal({1, 2, 3}.Select(Function(Month) New Date(2030, Month, 1).ToOADate), {1, 2, 3}.Select(Function(i) Revenue.ActiveWells(i)))
            End Sub)
    End Sub

    <Fact>
    Public Sub CalculationFedByAWellsOilRateGivesItsDoubleAtEachStep()
        TestProgram.Run(
            Sub()
                Dim Workbook As String = Nothing
                Dim Db As FUTUREDatabase = NewDatabaseAndWorkbook(Workbook)
                Dim Stored As New DatabaseSpreadsheet(Db, "CalcSheet")
                Stored.SetExcelFile(New FileInfo(Workbook))
                Stored.WritePropertiesToDatabase()
                Db.AddOrUpdateDatabaseSpreadsheetsDictionary(Stored)
                Dim M As Model = TwoWellModel(fMainForm.CreateNewModel("Fed", Db, "1"))
                Dim WG = M.WellElements.First

                ' As the calculation's form leaves it: the well's oil rate into B2, C2 read back, default layout.
                Dim Calc As New SpreadsheetCalculation(M, "Calc1") With {.DbSpreadsheetId = Stored.ID}
                Dim Rate As New SpreadsheetInput(Calc, "Rate") With {.ExcelRange = "Calc!B2", .InputType = SpreadsheetInputOrExport.InputTypes.OilRate, .SourceEntityName = WG.Name}
                Dim Doubled As New SpreadsheetOutput(Calc, "DoubleOut") With {.ExcelRange = "Calc!C2"}
                ' A second one with "Use dates from Spreadsheet Range", which writes and reads at the end of each calculation step.
                Dim ByRange As New SpreadsheetCalculation(M, "Calc2") With {.DbSpreadsheetId = Stored.ID, .DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange, .DateRange = "Calc!A1:A3"}
                Dim RangeRate As New SpreadsheetInput(ByRange, "Rate2") With {.ExcelRange = "Calc!B3", .InputType = SpreadsheetInputOrExport.InputTypes.OilRate, .SourceEntityName = WG.Name}
                Dim RangeDoubled As New SpreadsheetOutput(ByRange, "DoubleOut2") With {.ExcelRange = "Calc!C3"}
                ' And into B4 the oil rate of a reporting group of both wells, as its form leaves it, C4 read back.
                Dim Group As New ReportingGroup(M, "Group")
                For Each W In M.WellElements : Group.AddOrUpdateEntity(W, 1) : Next
                Dim GroupRate As New SpreadsheetInput(ByRange, "Rate3") With {.ExcelRange = "Calc!B4", .InputType = SpreadsheetInputOrExport.InputTypes.OilRate, .SourceEntityName = Group.Name}
                Dim GroupDoubled As New SpreadsheetOutput(ByRange, "DoubleOut3") With {.ExcelRange = "Calc!C4"}
                ' Into B5 and B6 those of categories CatAll and Empty, typed in a new categorisation's form; both wells put in CatAll with Create from Excel.
                AsUser(Sub() fMainForm.GUIAddNewEntity(GetType(Categorisation), M),
                    Sub(f)
                        With CType(f, EditCategorisationForm)
                            .CategoriesDataGridView.Focus()
                            TypeIn(.CategoriesDataGridView.Rows(0).Cells(0), "CatAll")
                            TypeIn(.CategoriesDataGridView.Rows(1).Cells(0), "Empty")
                            TypeIn(.CategorisationNameTextBox, "Area")
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                CreateFromExcel(fMainForm.CreateFromExcelCategoryMembershipToolStripMenuItem, Folder, {"2 entities created or updated."}, {"NewWell_1", "CatAll"}, {"NewWell_2", "CatAll"})
                For Each Source In {("CatAll", 5), ("Empty", 6)}
                    Dim CategoryRate As New SpreadsheetInput(ByRange, "Rate" & Source.Item2) With {.ExcelRange = "Calc!B" & Source.Item2, .InputType = SpreadsheetInputOrExport.InputTypes.OilRate, .SourceEntityName = Source.Item1}
                    Dim CategoryDoubled As New SpreadsheetOutput(ByRange, "DoubleOut" & Source.Item2) With {.ExcelRange = "Calc!C" & Source.Item2}
                Next

                M.TimeSteps.StartDate = New Date(2030, 1, 1)
                ' A work sequence as its Import from Excel leaves it: the well starts 30 days in, on a calculation step that is no report step.
                Dim Sequence As New WorkSequence(M, "WSeq1", False)
                Dim Drilling As New WorkItem(Sequence(M.ActiveScenario), WG.Name) With {.ActivityBaseProps = WG(M.ActiveScenario), .Duration = 30}
                Dim Run As ForecastRun = Calculate(M, 0.5)
                Dim Oil As DatabaseProductionProfile = Run.NodeFoundFromName(WG.Name, True, True).ReportingProfile
                Dim Out As DatabaseProductionProfile = Run.SpreadsheetOutputs.Single(Function(o) o.Name = "DoubleOut").GetReportingProfile
                Assert.True(Oil.Oil.RatePerCalendarDay(0) > 0)
                Assert.Equal(Oil.DatesArray, Out.DatesArray)
                For i = 0 To 5
                    Assert.Equal(2 * Oil.Oil.RatePerCalendarDay(i), Out.Oil.RatePerCalendarDay(i), 6)
                Next
                ' Its point dated at a step's start holds that step's rate (from the second month on, the steps are the report periods); the group's and CatAll's, its wells' sum; Empty's, 0.
                Dim ByStep As DatabaseProductionProfile = Run.SpreadsheetOutputs.Single(Function(o) o.Name = "DoubleOut2").ResultsProfile
                Dim ByGroup As DatabaseProductionProfile = Run.SpreadsheetOutputs.Single(Function(o) o.Name = "DoubleOut3").ResultsProfile
                Dim ByCategory As DatabaseProductionProfile = Run.SpreadsheetOutputs.Single(Function(o) o.Name = "DoubleOut5").ResultsProfile
                Dim ByEmpty As DatabaseProductionProfile = Run.SpreadsheetOutputs.Single(Function(o) o.Name = "DoubleOut6").ResultsProfile
                Dim Oil2 As DatabaseProductionProfile = Run.NodeFoundFromName("NewWell_2", True, True).ReportingProfile
                For i = 1 To 5
                    Assert.Equal(2 * Oil.Oil.RatePerCalendarDay(i), ByStep.Oil.Array(Array.IndexOf(ByStep.Dates, Oil.Dates(i))), 6)
                    Assert.Equal(2 * (Oil.Oil.RatePerCalendarDay(i) + Oil2.Oil.RatePerCalendarDay(i)), ByGroup.Oil.Array(Array.IndexOf(ByGroup.Dates, Oil.Dates(i))), 6)
                    Assert.Equal(2 * (Oil.Oil.RatePerCalendarDay(i) + Oil2.Oil.RatePerCalendarDay(i)), ByCategory.Oil.Array(Array.IndexOf(ByCategory.Dates, Oil.Dates(i))), 6)
                    Assert.Equal(0, ByEmpty.Oil.Array(Array.IndexOf(ByEmpty.Dates, Oil.Dates(i))))
                Next
            End Sub)
    End Sub

End Class
