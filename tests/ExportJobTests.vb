Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The export jobs of the ribbon: payment profiles to Excel, a forecast for PHDWin (.fut and
''' .csv), decline charts as JPEG and PDF files, and the network map and its view as PNG; and the
''' line-plot export of profiles to Excel.
''' </summary>
Public Class ExportJobTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>
    ''' The two-well model in a new .ftrs, made the active one, with a payment of 10 a day at the
    ''' head node, forecast over 2030 to the database. Returns the forecast run.
    ''' </summary>
    Private Function CalculatedForecast() As DatabaseRun
        Dim M As Model = TwoWellModel(NewModelInNewDatabase(Folder, "Exported"))
        Dim Payment As New RecurrentPayment(M, "Rent") With {.ParentNode = M.ActiveNetwork.HeadNode}
        Payment.ForecastProperties.PerDayTerm = 10
        Calculate(M, 1)
        Return M.Database.DatabaseRunFromId(M.ForecastDefinitions(0).ForecastRun.ID)
    End Function

    <Fact>
    Public Sub PaymentProfilesAreExportedToExcel()
        TestProgram.Run(
            Sub()
                Dim Forecast As DatabaseRun = CalculatedForecast()
                Dim File As String = Path.Combine(Folder, "payments.xlsx")
                ' Results > Export Payment Profiles: the entities chosen, Export..., the file named.
                AsUser(AddressOf fMainForm.ExportPaymentProfilesToolStripButton.PerformClick,
                       Sub(f)
                           If NameFile(f, File) Then Return
                           Press(f, "Choose shown")
                           Press(f, "Export...")
                       End Sub, Expected:={$"Data successfully written to '{File}'"})
                Dim Rows = ExcelUtilities.GetDataTableFromXLSIORange(File, "FUTURE_Payments!A3:G15").Rows.Cast(Of DataRow).ToList
                ' A row a month: 10 a day, so 310 for January and 3650 by the year's end.
                Assert.Equal(12, Rows.Count)
                Assert.All(Rows, Sub(r) Assert.Equal({Forecast.CaseName, "Head Node", "OPEX", "USD"}, r.ItemArray.Take(4).Select(Function(v) CStr(v))))
                Assert.Equal(310.0, CDbl(Rows(0)("Payment")), 6)
                Assert.Equal(3650.0, CDbl(Rows(11)("Cumulative payment")), 6)
            End Sub)
    End Sub

    ''' <summary>
    ''' The line-plot export to Excel of the forecast's first well, rates only: the data sheet's
    ''' well-count columns are titled as the counts they hold.
    ''' </summary>
    <Fact>
    Public Sub LinePlotDataSheetTitlesTheWellCounts()
        TestProgram.Run(
            Sub()
                Dim Forecast As DatabaseRun = CalculatedForecast()
                Dim File As String = Path.Combine(Folder, "plots.xlsx")
                Using Dialog As New frmExportToExcel
                    ' The workbook named, the forecast's run chosen and its first well, OK.
                    AsUser(Sub() Dialog.ShowDialog(fMainForm),
                           Sub(f)
                               Dialog.WorkbookTextBox.Text = File
                               Dialog.DBBox.Text = Forecast.Database.Address
                               Dialog.RunSelectedTextBox.Text = Forecast.LongName
                               Dialog.EvvezoListTable1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "NewWell_1").Selected = True
                               Dialog.CommandButtonOK.PerformClick()
                           End Sub, Expected:={"Data successfully written to"})
                End Using
                Dim Sheet = GetSpreadsheetGearWorkbook(File).Worksheets("FUTUREData")
                ' The titles in row 5 of the columns from X, which hold the well counts.
                Assert.Equal({"Flowing wells", "Producing wells", "Injecting wells", "Shut-in wells", "Abandoned wells"},
                             Enumerable.Range(23, 5).Select(Function(c) CStr(Sheet.Cells(4, c).Value)))
            End Sub)
    End Sub

    ''' <summary>
    ''' Export to Reserves > PHDWin on the forecast: the output file named (.fut or .csv), Export;
    ''' a row a month for the first well, named with the case, January's oil 500 stb/d times 31 days.
    ''' </summary>
    <Theory>
    <InlineData(".fut")>
    <InlineData(".csv")>
    Public Sub ForecastIsExportedForPHDWin(Extension As String)
        TestProgram.Run(
            Sub()
                Dim Forecast As DatabaseRun = CalculatedForecast()
                Dim File As String = Path.Combine(Folder, "phdwin" & Extension)
                AsUser(AddressOf fMainForm.PHDWinToolStripMenuItem.PerformClick,
                       Sub(f)
                           With CType(f, ExportForPHDWin)
                               .futureRunBox.Text = Forecast.LongName
                               .pHDWinRunBox.Text = "PDP"
                               If Extension = ".csv" Then .SimpleCsvRadioButton.Checked = True
                               .outputFileTextBox.Text = File
                               .okbutton.PerformClick()
                               .Close()
                           End With
                       End Sub, Expected:={"Data successfully written to ExportForPHDWin table"})
                ' Two header lines, then the rows (the first well's first).
                Dim Lines = IO.File.ReadAllLines(File)
                Dim Rows = Lines.Skip(2).Select(Function(l) l.Split(","c)).Where(Function(r) r.Contains("NewWell_1_" & Forecast.CaseName)).ToList
                Assert.Equal(12, Rows.Count)
                Dim First As String() = Rows(0)
                If Extension = ".fut" Then
                    Assert.StartsWith("[A], FUTUREVersion=", Lines(0))
                    Assert.EndsWith(",FutureRunID=" & Forecast.ID & ",DataOrder=Oil;TotalGas;ProdGas;InjGas;InjWater;ProdWater;LiftGas;OpDays", Lines(0))
                    Assert.Equal("[H],NewWell_1_" & Forecast.CaseName & ",NewWell_1", Lines(1))
                    Assert.Equal({"[P]", "NewWell_1_" & Forecast.CaseName, "2030-01-01"}, First.Take(3))
                    Assert.Equal(500 * 31, CDbl(First(3)), 6)
                Else
                    Assert.StartsWith("FutureForecastName, PHDWinRunName, EntityName", Lines(1))
                    Assert.Equal({Forecast.LongName.Replace(",", "_"), "PDP", "NewWell_1_" & Forecast.CaseName, "2030-01-01"}, First.Take(4))
                    Assert.Equal(500 * 31, CDbl(First(4)), 6)
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' Results > Export Chart as Picture: the well chosen, the folder typed and the file type, OK;
    ''' the chart of each scenario is written to a file of that type, named for its scenario, well and chart.
    ''' </summary>
    <Theory>
    <InlineData("jpg")>
    <InlineData("pdf")>
    Public Sub DeclineChartsAreExportedAsFiles(Extension As String)
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Charted")
                Dim Props As WellProperties = M.NodeFoundFromName("NewWell_1", True, True)(M.ActiveScenario)
                Props.ProductionModel.OilWaterDeclineModel.RateModel.SetParametersFrom_D_and_dQ_dX(0.2 / 365.25, Props.CumOilAtPredStart, 500, Props.CumOilAtPredStart)
                AsUser(AddressOf fMainForm.ExportChartAsPictureToolStripButton.PerformClick,
                       Sub(f)
                           With CType(f, JPEGDeclinePlots)
                               .WellListJPEG.SetSelected(.WellListJPEG.Items.IndexOf("NewWell_1"), True)
                               .FolderNameTextBox.Text = Folder
                               .PdfRadioButton.Checked = Extension = "pdf"
                               .OKbutton.PerformClick()
                           End With
                       End Sub)
                Dim File As String = Path.Combine(Folder, "Base NewWell_1 - LogRatesTime." & Extension)
                Assert.Equal({File}, IO.Directory.GetFiles(Folder))
            End Sub)
    End Sub

    ''' <summary>
    ''' Map Layout > Export Map (the whole map) or Export View (what the view shows), on the
    ''' network map shown: the PNG file named in the dialog, of the map's or the view's size.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub MapIsExportedAsPng(ViewOnly As Boolean)
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Mapped")
                fMainForm.GetModelGUI(M).DisplayMapView(M.ActiveNetwork)
                Dim Map As EntityMapGUI = MapOf(M)
                Dim Shown As Drawing.RectangleF = If(ViewOnly, Map.TabbedDiagramView1.Viewport, Map.MainMap.Bounds)
                Dim File As String = Path.Combine(Folder, "map.png")
                AsUser(AddressOf If(ViewOnly, fMainForm.ExportViewToolStripButton, fMainForm.ExportMapToolStripButton).PerformClick, Sub(f) Assert.True(NameFile(f, File)), Expected:={"'Production Network 1' map successfully exported to"})
                Using Img = Drawing.Image.FromFile(File)
                    Assert.Equal(Drawing.Imaging.ImageFormat.Png, Img.RawFormat)
                    Dim Scale As Single = Map.MainMap.PixelsPerUnit
                    Assert.Equal(New Drawing.Size(CInt(Math.Ceiling(Shown.Width * Scale)), CInt(Math.Ceiling(Shown.Height * Scale))), Img.Size)
                End Using
            End Sub)
    End Sub

End Class
