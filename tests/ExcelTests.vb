Imports System.IO
Imports FUTURE

''' <summary>
''' The Excel jobs: exporting profiles to a workbook, and a spreadsheet calculation with a row of dates.
''' </summary>
Public Class ExcelTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    ''' <summary>
    ''' Results > Export Profiles to Excel on a calculated model: its database and run, a well, Save
    ''' To Excel and the file named; the well's dates and oil rates read back from the workbook.
    ''' </summary>
    <Fact>
    Public Sub ExportedProfilesReadBackWithTheirValuesAndDates()
        TestProgram.Run(
            Sub()
                Dim Model As Model = TwoWellModel()
                Dim Run As ForecastRun = Calculate(Model, 1, NewDatabase(m_Folder, "Export").Address)
                Dim File = Path.Combine(m_Folder, "export.xlsx")
                AsUser(AddressOf fMainForm.ExportProfilesToExcelToolStripButton.PerformClick,
                    Sub(f)
                        If NameFile(f, File) Then Return
                        With CType(f, ResampleDataAndResultsForm)
                            .DatabaseBrowseControl.Text = Model.Database.Address
                            .ModelBrowseControl.Text = Model.DatabaseRunOpenedFrom.LongName
                            ' The well ticked in the list, which the click on Save To Excel leaves.
                            .EntitiesListTable.Focus()
                            .EntitiesListTable.ChooseListedItems({"NewWell_2"})
                            .SaveToExcelButton.Focus()
                            .SaveToExcelButton.PerformClick()
                            .CancelButton_Renamed.PerformClick()
                        End With
                    End Sub, Expected:={$"Data successfully written to '{File}'"})
                Dim Oil = Run.NodeFoundFromName("NewWell_2", True, True).ReportingProfile
                Dim Rows = ExcelUtilities.GetDataTableFromXLSIORange(File, "FUTURE_Resampled_Data!B8:D20", Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes).Rows.Cast(Of DataRow)
                Assert.All(Rows, Sub(r) Assert.Equal("NewWell_2", r(0)))
                Assert.Equal(Oil.Dates, Rows.Select(Function(r) CDate(r(1))))
                Assert.Equal(Enumerable.Range(0, 13).Select(Function(i) Oil.Oil.RatePerCalendarDay(i)), Rows.Select(Function(r) CDbl(r(2))))
            End Sub)
    End Sub

    ' With a row of dates each date uses the next column, and the outputs run down the cells.
    <Fact>
    Public Sub SpreadsheetCalculationWithARowOfDatesMovesAlongColumns()
        Dim file = Path.Combine(m_Folder, "row.xlsx")
        Dim book = SpreadsheetGear.Factory.GetWorkbookSet.Workbooks.Add
        With book.Worksheets(0)
            .Cells("A1").Value = New Date(2030, 1, 1).ToOADate
            .Cells("B1").Value = New Date(2030, 2, 1).ToOADate
            .Cells("A3").Formula = "=A2*3"
            .Cells("A13").Formula = "=A2-1"
        End With
        book.SaveAs(file, SpreadsheetGear.FileFormat.OpenXMLWorkbook)

        Dim run As New ForecastRun(TwoWellModel().ForecastDefinitions(0))
        Dim calc As New SpreadsheetCalculation(run, "Calc1") With {
            .DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange,
            .DateRange = "A1:B1", .UsesSuccessiveRowsOrColumns = True, .Uses_A_RowOfDates = True}
        calc.SetFileAddress(file)
        Dim constant As New SpreadsheetInput(calc, "Constant") With {.ExcelRange = "A2",
            .InputType = SpreadsheetInputOrExport.InputTypes.Constant, .ValueForConstant = 5}
        Dim output As New SpreadsheetOutput(calc, "Out1") With {.ExcelRange = "A3:A13"}
        output.Initialise()

        calc.WriteAndReadForAllDates()

        Assert.Equal(15.0, output.ResultsProfile.Oil(0))
        Assert.Equal(4.0, output.ResultsProfile.ActiveWells(0))
        ' The second date wrote B2, leaving the formula below A2 in place.
        Assert.Equal({5.0, 5.0, 15.0}, {calc("A2", False).Value, calc("B2", False).Value, calc("A3", False).Value})
        calc.DisposeOfSsgWorkbook()
    End Sub

End Class
