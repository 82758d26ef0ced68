Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' A well's declines fitted to history and a well's table from a spectre, as a user sets them in
''' EditWellForm: two years of monthly history for WF_1 and WF_2 (oil falling 10%/yr from 1000 and
''' 600 stb/d, oil fraction falling 0.5 per MM stb) imported from Excel as the model's historical
''' spectre; and a point of the oil-rate-vs-cum chart dragged with the mouse.
''' </summary>
Public Class WellHistoryFitTests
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
    ''' A new model starting 1 Dec 2026, saved, with the history imported through the ribbon's
    ''' Prod Data from Excel (rates per calendar day, historical, answering No to loading more) and
    ''' set as its historical spectre, as Model Settings' OK does.
    ''' </summary>
    Private Function ModelWithHistory() As Model
        Dim M As Model = fMainForm.CreateNewModel("Fit")
        M.TimeSteps.StartDate = New Date(2026, 12, 1)
        M.TimeSteps.EndDate = New Date(2031, 12, 1)
        Assert.True(M.FileSaveFromGUI(False, False, NewDatabase(Folder, "Fit").Address))
        Dim Rows As New List(Of Object())
        For Each W In {("WF_1", 1000.0), ("WF_2", 600.0)}
            For i = 0 To 23
                ' Oil, gas, water, lift gas, injected gas and water (rates), uptime.
                Dim Oil = W.Item2 * Math.Exp(-0.1 * i / 12), Fo = 1 - 0.5 * Cum(W.Item2, i) / 1000000.0
                Rows.Add({W.Item1, New Date(2024, 12, 1).AddMonths(i), Oil, 0.0, Oil * (1 - Fo) / Fo, 0.0, 0.0, 0.0, 1.0})
            Next
        Next
        Dim File = NewWorkbook(Folder, "hist", Rows.ToArray)
        ImportProdDataFromExcel(M.Database.Address, "WFHist", File, "Sheet1!A1:I48", True, Function(f) f.optionRate)
        M.HistoricalSpectreID = M.Database.DatabaseRunFromLongName("WFHist", True).ID
        Return M
    End Function

    ''' <summary>
    ''' Cumulative oil at the start of month i of a well starting at Q0 stb/d.
    ''' </summary>
    Private Shared Function Cum(Q0 As Double, i As Integer) As Double
        Return Enumerable.Range(0, i).Sum(Function(m) Q0 * Math.Exp(-0.1 * m / 12) * Date.DaysInMonth(New Date(2024, 12, 1).AddMonths(m).Year, New Date(2024, 12, 1).AddMonths(m).Month))
    End Function

    <Fact>
    Public Sub AutofitOfAWellToAnImportedTwoYearHistory()
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelWithHistory()
                Dim CumAtStart As Double = Cum(1000, 24)
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        F.SSTab1.SelectedTab = F._SSTab1_OilDeclineTabPage
                        ' Chosen, then a rate typed by hand and chosen again: each time the form
                        ' shows the fit at once, the rate at the end of the history.
                        For Each Typed In {"", "2000"}
                            If Typed <> "" Then
                                F.DeclineFitComboBox.SelectedItem = "Manually fit declines"
                                TypeIn(F.OilRateAtDeclineStartTextBox, Typed)
                                Assert.Equal(2000.0, CDbl(F.OilRateAtDeclineStartTextBox.Text), 6)
                            End If
                            F.DeclineFitComboBox.SelectedItem = "Autofit declines to historical data"
                            Assert.InRange(CDbl(F.OilRateAtDeclineStartTextBox.Text), 818.0, 819.5)
                        Next
                    End Sub, "WF_1")
                ' The renamed well's cumulatives at start are read from its history...
                Assert.Equal(CumAtStart, Props.CumOilAtPredStart, 3)
                ' ...and the fit is at them: exponential at 1000 exp(-0.2), oil fraction falling 0.5 per MM stb.
                Assert.InRange(Props.ProductionModel.ChartOilRateFromCumulative(CumAtStart), 818.0, 819.5)
                Assert.Equal(0.5 * CumAtStart / 1000000.0, Props.ProductionModel.WaterCutFromCumulative(CumAtStart), 4)
                Assert.False(Props.ProductionModel.AutoFitFailed)
            End Sub)
    End Sub

    <Fact>
    Public Sub TableModelFromASpectreJoinedToHistory()
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelWithHistory()
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        F.wf2_opt_table.PerformClick()
                        F.SSTab1.SelectedTab = F.TableTabPage
                        Assert.True(F.TableTabPage.Enabled)
                        F.tableRunNameBox.Text = "DB:\WFHist"
                        Assert.Equal({"WF_1", "WF_2"}, F.tableEntityNameCombo.Items.Cast(Of String))
                        Assert.Equal("WF_2", F.tableEntityNameCombo.Text)
                        F.TableJoinSpecifiedRadioButton.PerformClick()
                        F.SetJoinHistToPredStartButton.PerformClick()
                    End Sub, "WF_2")
                With Props.ProductionModel
                    Assert.Equal(ProductionModel.ProductionModelTypes.Table, .ProductionModelType)
                    Assert.Equal("WF_2", .TableFromProfile.EntityName)
                    ' The table's start joins the history at prediction start, so the forecast starts at 600 stb/d.
                    Assert.Equal(Cum(600, 24), .TableFromProfile.JoinHistoricalCumulative, 3)
                    Assert.Equal(600.0, .ChartOilRateFromCumulative(Props.CumOilAtPredStart), 6)
                End With
            End Sub)
    End Sub

    <Fact>
    Public Sub DragOnTheOilRateCumChartChangesTheDecline()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Drag")
                Dim Cum, Rate As Double
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        F.SSTab1.SelectedTab = F.ChartsTabPage
                        F.EnlargeButton2.PerformClick()
                        ' The decline point (800,000 stb at 200 stb/d) dragged 20 pixels left and up.
                        Dim Dropped = DragDeclinePoint(GetControls(F, GetType(InteractiveOilRateCumChartForm)).Single)
                        Cum = Dropped.X : Rate = Dropped.Y
                        ' The decline now runs through the dropped point, and the form shows its new start rate.
                        Assert.NotEqual(1000.0, CDbl(F.OilRateAtDeclineStartTextBox.Text))
                    End Sub, "W_1")
                Assert.Equal(Rate, Props.ProductionModel.ChartOilRateFromCumulative(Cum), 6)
                Assert.NotEqual(1000.0, Props.ProductionModel.ChartOilRateFromCumulative(0))
            End Sub)
    End Sub

End Class
