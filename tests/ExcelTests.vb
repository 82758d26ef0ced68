Imports System.IO
Imports FUTURE

''' <summary>
''' The Excel jobs: exporting profiles to a workbook, creating entities from a sheet, and a
''' spreadsheet calculation that writes inputs and reads its formula results back.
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

    ' The wells dialog, with the step its OK button takes after reading the range.
    Friend Class WellsFromSheet
        Inherits CreateWellsFromExcel
        Friend Function Create(table As DataTable) As List(Of EntityInModel)
            Dim data(table.Rows.Count - 1, table.Columns.Count - 1) As Object
            For r = 0 To table.Rows.Count - 1
                For c = 0 To table.Columns.Count - 1
                    If Not IsDBNull(table.Rows(r)(c)) Then data(r, c) = table.Rows(r)(c)
                Next
            Next
            Return CreateEntitiesFromDataArray(data)
        End Function
    End Class

    <Fact>
    Public Sub WellsListedInASheetAreCreatedInTheActiveModel()
        TestProgram.Run(
            Sub()
                Dim model = fMainForm.CreateNewModel("Import")
                Dim file = NewWorkbook(m_Folder, "wells", {"W-1", "Reservoir 1", "Pad A", New Date(2031, 6, 1), 0}, {"W-2", "Res B", "Pad A", Nothing, 1})

                Dim table = ExcelUtilities.GetDataTableFromXLSIORange(file, "Sheet1!A1:E2",
                    Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues Or Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes)
                Dim created As List(Of EntityInModel)
                Using dialog As New WellsFromSheet
                    created = dialog.Create(table)
                    Dim fourColumns As New DataTable
                    fourColumns.Columns.AddRange({New DataColumn, New DataColumn, New DataColumn, New DataColumn})
                    fourColumns.Rows.Add("W-3", "Reservoir 1", "Pad A", 0)
                    Assert.Throws(Of ApplicationException)(Function() dialog.Create(fourColumns))
                End Using

                Assert.Same(model, FutureApp.ActiveModel)
                Assert.Equal({"W-1", "W-2"}, created.Select(Function(e) e.Name))
                Dim w1 = DirectCast(created(0), Well), w2 = DirectCast(created(1), Well)
                ' An existing reservoir is reused; a missing reservoir and node are made, the node under the head node.
                Assert.Same(model.ReservoirFoundFromName("Reservoir 1"), w1.ParentReservoir)
                Assert.Equal("Res B", w2.ParentReservoir.Name)
                Assert.Same(w1.ParentNode, w2.ParentNode)
                Assert.Same(model.ActiveNetwork.HeadNode, w1.ParentNode.ParentNode)
                Dim p1 = DirectCast(w1.ScenarioEntities(0), WellProperties), p2 = DirectCast(w2.ScenarioEntities(0), WellProperties)
                Assert.Equal(New Date(2031, 6, 1), p1.TerminationDate)
                Assert.Equal(New Date(1900, 1, 1), p2.TerminationDate)
                Assert.Equal(NodeStates.Disabled, p1.Status)
                Assert.NotEqual(NodeStates.Disabled, p2.Status)
                Assert.Null(model.NodeFoundFromName("W-3", True))
            End Sub)
    End Sub

    ' The steps of the ribbon's Export Profiles to Excel (ResampleDataAndResultsForm's Save To Excel):
    ' get or create the workbook, find or create the sheet, import the arrays, format the dates, save.
    <Fact>
    Public Sub ExportedProfilesReadBackWithTheirValuesAndDateFormat()
        Dim file = Path.Combine(m_Folder, "export.xlsx")
        Dim dates = {New Date(2030, 1, 1), New Date(2030, 2, 1), New Date(2030, 3, 1)}
        Dim rates(,) As Double = {{100, 90, 80}, {5, 6, 7}}
        Using engine As New Syncfusion.XlsIO.ExcelEngine
            Assert.Throws(Of FUTUREException)(Function() ExcelUtilities.GetOrCreateXLSIOWorkbook(engine.Excel, " "))
            Dim book = ExcelUtilities.GetOrCreateXLSIOWorkbook(engine.Excel, file, {"Profiles"})
            Dim sheet = ExcelUtilities.FindOrCreateXLSIOWorkSheet(book, "Profiles", True)
            ' Dates in rows: one column a quantity from column 4, the dates in column 3.
            Assert.Equal(2, ExcelUtilities.ImportArray(sheet, rates, 8, 4, False))
            For i = 0 To 2
                sheet.SetNumber(8 + i, 3, dates(i).ToOADate)
            Next
            sheet.MigrantRange(8, 3, 10, 3).NumberFormat = "d-mmm-yyyy"
            ExcelUtilities.SaveXLSIOWorkbook(book, True, False)
        End Using
        Using engine As New Syncfusion.XlsIO.ExcelEngine
            ' The file now exists: it is opened, and a sheet not to be overwritten gets the next free name.
            Dim book = ExcelUtilities.GetOrCreateXLSIOWorkbook(engine.Excel, file)
            Dim sheet = ExcelUtilities.FindOrCreateXLSIOWorkSheet(book, "Profiles", False)
            Assert.Equal("Profiles_1", sheet.Name)
            ' Dates in columns: one row a quantity.
            Assert.Equal(2, ExcelUtilities.ImportArray(sheet, rates, 8, 4, True))
            ExcelUtilities.SaveXLSIOWorkbook(book, True, False)
        End Using

        Dim rows = ExcelUtilities.GetDataTableFromXLSIORange(file, "Profiles!C8:E10", Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes).Rows.Cast(Of DataRow)
        Assert.Equal(dates, rows.Select(Function(r) CDate(r(0))))
        Assert.Equal({100.0, 90, 80}, rows.Select(Function(r) CDbl(r(1))))
        Assert.Equal({5.0, 6, 7}, rows.Select(Function(r) CDbl(r(2))))
        Dim across = ExcelUtilities.GetDataTableFromXLSIORange(file, "Profiles_1!D8:F9", Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes)
        Assert.Equal({100.0, 90, 80}, across.Rows(0).ItemArray.Select(Function(v) CDbl(v)))
        Assert.Equal({5.0, 6, 7}, across.Rows(1).ItemArray.Select(Function(v) CDbl(v)))
    End Sub

    ' A forecast's spreadsheet calculation with its dates in a column of the workbook, as
    ' ForecastRun.ExecuteSpreadsheetExports sets one up: each date uses the next row.
    <Fact>
    Public Sub SpreadsheetCalculationWritesInputsAndReadsFormulaResults()
        Dim file = Path.Combine(m_Folder, "calc.xlsx")
        Dim book = SpreadsheetGear.Factory.GetWorkbookSet.Workbooks.Add
        With book.Worksheets(0)
            .Name = "Calc Sheet"
            ' A cell holding no date is skipped.
            .Cells("A1").Value = New Date(2030, 1, 1).ToOADate
            .Cells("A2").Value = "no date"
            .Cells("A3").Value = New Date(2030, 3, 1).ToOADate
            .Cells("C1:C2").Formula = "=B1*2"
            .Cells("M1").Formula = "=B1+1"
        End With
        book.SaveAs(file, SpreadsheetGear.FileFormat.OpenXMLWorkbook)

        Dim run As New ForecastRun(TwoWellModel().ForecastDefinitions(0))
        Dim calc As New SpreadsheetCalculation(run, "Calc1") With {
            .DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange,
            .DateRange = "'Calc Sheet'!A1:A3", .UsesSuccessiveRowsOrColumns = True}
        calc.SetFileAddress(file)
        Dim constant As New SpreadsheetInput(calc, "Constant") With {.ExcelRange = "'Calc Sheet'!B1",
            .InputType = SpreadsheetInputOrExport.InputTypes.Constant, .ValueForConstant = 21}
        Dim stepDate As New SpreadsheetInput(calc, "Date") With {.ExcelRange = "'Calc Sheet'!N1", .InputType = SpreadsheetInputOrExport.InputTypes.StepDate}
        ' A bare run has one calculation step, so the output reads the first date only.
        Dim output As New SpreadsheetOutput(calc, "Out1") With {.ExcelRange = "'Calc Sheet'!C1:M1"}
        output.Initialise()

        calc.WriteAndReadForAllDates()
        calc.SaveSpreadsheet()
        calc.DisposeOfSsgWorkbook()

        Assert.Equal(42.0, output.ResultsProfile.Oil(0))
        Assert.Equal(22.0, output.ResultsProfile.ActiveWells(0))
        Dim cells = SpreadsheetGear.Factory.GetWorkbook(file).Worksheets("Calc Sheet").Cells
        Assert.Equal({21.0, 21.0, 42.0}, {cells("B1").Value, cells("B2").Value, cells("C2").Value})
        Assert.Null(cells("B3").Value)
        Assert.Equal({New Date(2030, 1, 1).ToOADate, New Date(2030, 3, 1).ToOADate}, {cells("N1").Value, cells("N2").Value})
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
