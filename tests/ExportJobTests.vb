Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The export jobs of the ribbon: payment profiles to Excel, a forecast for PHDWin (.fut and
''' .csv), decline charts as JPEG and PDF files, and the network map and its view as PNG.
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
    ''' Runs Act while the user answers each dialog it opens with Answer, posted as a click is; a
    ''' failure of Answer closes its dialog and fails the test. Returns the dialogs' captions.
    ''' </summary>
    Friend Shared Function AsUser(Act As Action, Answer As Action(Of Form)) As List(Of String)
        Dim Answered As New List(Of Form), Failure As Exception = Nothing
        Dim User As New Timer With {.Interval = 100}
        AddHandler User.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.Modal AndAlso Not Answered.Contains(x)).ToList
                    Answered.Add(f)
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Try
                                Answer(f)
                            Catch ex As Exception
                                Failure = If(Failure, ex)
                                f.Close()
                            End Try
                        End Sub))
                Next
            End Sub
        User.Start()
        Try
            Act()
        Finally
            User.Dispose()
        End Try
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
        Return Answered.Select(Function(f) f.Text).ToList
    End Function

    ''' <summary>Clicks the button of that text in the dialog.</summary>
    Friend Shared Sub Press(Parent As Control, Text As String)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is Button AndAlso Child.Text.Replace("&", "") = Text Then CType(Child, Button).PerformClick() : Return
            Press(Child, Text)
        Next
    End Sub

    ''' <summary>
    ''' Answers a save dialog (Mono's is a form) with the file name and a message box or task
    ''' dialog with its default button; other dialogs go to Answer.
    ''' </summary>
    Friend Shared Sub FileOrMessage(f As Form, File As String, Optional Answer As Action(Of Form) = Nothing)
        Dim Name = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        If f.GetType Is GetType(Form) OrElse f.GetType.Name = "MessageBoxForm" Then
            CType(If(f.AcceptButton, f.CancelButton), Button).PerformClick()
        ElseIf Name IsNot Nothing Then
            Name.Text = File
            Press(f, "Save")
        Else
            Answer(f)
        End If
    End Sub

    ''' <summary>
    ''' A new model in a new .ftrs, made the active one: a well on an exponential decline from
    ''' 500 stb/d and a payment of 10 a day at the head node, forecast over 2030 to the database.
    ''' Returns the forecast run.
    ''' </summary>
    Private Function CalculatedForecast() As DatabaseRun
        Dim Address As String = Path.Combine(Folder, "Exports.ftrs")
        FutureApp.CreateFtrsDatabase(Address)
        Dim M As Model = fMainForm.CreateNewModel("Exported", FutureApp.FutureDatabaseFromAddress(Address), "1")
        Dim W As Well = M.NodeFoundFromName("NewWell_1", True, True)
        Dim Props As WellProperties = W(M.ActiveScenario)
        Props.ProductionModel.OilWaterDeclineModel.RateModel.SetParametersFrom_D_and_dQ_dX(0.2 / 365.25, Props.CumOilAtPredStart, 500, Props.CumOilAtPredStart)
        Dim Payment As New RecurrentPayment(M, "Rent") With {.ParentNode = M.ActiveNetwork.HeadNode}
        Payment.ForecastProperties.PerDayTerm = 10
        M.TimeSteps.StartDate = New Date(2030, 1, 1)
        M.TimeSteps.EndDate = New Date(2031, 1, 1)
        M.ForecastOutputOption = Model.ForecastOutputOptions.ToDatabaseAndMemory
        Assert.True(M.FileSaveFromGUI(False, False))
        ' The calculation's closing message answered with OK.
        AsUser(Sub() M.Calculate(M.DateOfLastComputation), Sub(f) FileOrMessage(f, ""))
        Assert.False(M.ErrorEncounteredDuringCalculation)
        M.Database.PauseUntilBackgroundTransactionsExecuted("")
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
                       Sub(f) FileOrMessage(f, File, Sub(Form)
                                                         Press(Form, "Choose shown")
                                                         Press(Form, "Export...")
                                                     End Sub))
                Dim Rows = ExcelUtilities.GetDataTableFromXLSIORange(File, "FUTURE_Payments!A3:G15").Rows.Cast(Of DataRow).ToList
                ' A row a month: 10 a day, so 310 for January and 3650 by the year's end.
                Assert.Equal(12, Rows.Count)
                Assert.All(Rows, Sub(r) Assert.Equal({Forecast.CaseName, "Head Node", "OPEX", "USD"}, r.ItemArray.Take(4).Select(Function(v) CStr(v))))
                Assert.Equal(310.0, CDbl(Rows(0)("Payment")), 6)
                Assert.Equal(3650.0, CDbl(Rows(11)("Cumulative payment")), 6)
            End Sub)
    End Sub

    ''' <summary>
    ''' Export to Reserves > PHDWin on the forecast: the output file named (.fut or .csv), Export;
    ''' a row a month for the well, named with the case, January's oil 500 stb/d times 31 days.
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
                       Sub(f) FileOrMessage(f, File, Sub(Form)
                                                         With CType(Form, ExportForPHDWin)
                                                             .futureRunBox.Text = Forecast.LongName
                                                             .pHDWinRunBox.Text = "PDP"
                                                             If Extension = ".csv" Then .SimpleCsvRadioButton.Checked = True
                                                             .outputFileTextBox.Text = File
                                                             .okbutton.PerformClick()
                                                             .Close()
                                                         End With
                                                     End Sub))
                ' Two header lines, then the rows.
                Dim Lines = IO.File.ReadAllLines(File)
                Dim Rows = Lines.Skip(2).Select(Function(l) l.Split(","c)).ToList
                Assert.Equal(12, Rows.Count)
                Dim First As String() = Rows(0)
                If Extension = ".fut" Then
                    Assert.StartsWith("[A], FUTUREVersion=", Lines(0))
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
    ''' the chart of each scenario is written as a JPEG or a PDF file.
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
                If Extension = "pdf" Then
                    Assert.StartsWith("%PDF", IO.File.ReadAllText(File))
                Else
                    Using Img = Drawing.Image.FromFile(File)
                        Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg, Img.RawFormat)
                    End Using
                End If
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
                Dim Map As EntityMapGUI = fMainForm.GetModelGUI(M).GetModelViews.OfType(Of NetworkMap).Single.mapGUI
                Dim Shown As Drawing.RectangleF = If(ViewOnly, Map.TabbedDiagramView1.Viewport, Map.MainMap.Bounds)
                Dim File As String = Path.Combine(Folder, "map.png")
                Dim Dialogs = AsUser(AddressOf If(ViewOnly, fMainForm.ExportViewToolStripButton, fMainForm.ExportMapToolStripButton).PerformClick,
                                     Sub(f) FileOrMessage(f, File))
                Assert.Equal({"Export Map to Image File", "Evvezo FUTURES"}, Dialogs)
                Using Img = Drawing.Image.FromFile(File)
                    Assert.Equal(Drawing.Imaging.ImageFormat.Png, Img.RawFormat)
                    Dim Scale As Single = Map.MainMap.PixelsPerUnit
                    Assert.Equal(New Drawing.Size(CInt(Math.Ceiling(Shown.Width * Scale)), CInt(Math.Ceiling(Shown.Height * Scale))), Img.Size)
                End Using
            End Sub)
    End Sub

End Class
