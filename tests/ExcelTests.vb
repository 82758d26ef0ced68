Imports System.IO
Imports FUTURE

''' <summary>
''' The Excel job: exporting profiles to a workbook.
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

End Class
