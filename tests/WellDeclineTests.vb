Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' A well's declines as a user enters them: Add New > Well Element opens EditWellForm, values are
''' typed into its boxes (each taken when the box is left) and its options clicked, then OK; the
''' well's production model then gives the profile and the forecast.
''' </summary>
Public Class WellDeclineTests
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
    Public Sub UserSpecifiedGorIsUsedInTheForecast()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Gor")
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        TypeIn(F.gorAtStartTextBox, "0.8")
                        TypeIn(F.gorAtEndTextBox, "0.8")
                    End Sub)
                Dim P As DatabaseProductionProfile = Calculate(M, 5, Path.Combine(Folder, "Wells.ftrs")).NodeFoundFromName(Props.Name, True, True).ReportingProfile
                For i = 0 To 59
                    Assert.True(P.Oil.RatePerCalendarDay(i) > 0)
                    Assert.Equal(0.8 * P.Oil.RatePerCalendarDay(i), P.ProdGas.RatePerCalendarDay(i), 6)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Cumulatives at prediction start typed with Read from historical data cleared: 3 MM stb of
    ''' oil and 2 Bscf of gas are the well's 3,000,000 stb and 2,000,000 Mscf.
    ''' </summary>
    <Fact>
    Public Sub TypedCumulativesAtStartAreTheWells()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Cums")
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        ClickOn(F.readCumsFromHistCheck)
                        TypeIn(F.oilCumAtStartTextBox, "3")
                        TypeIn(F.gasCumAtStartTextBox, "2")
                    End Sub)
                Assert.Equal(3000000.0, Props.Well.CumOilAtPredStart, 6)
                Assert.Equal(2000000.0, Props.Well.CumProdGasAtPredStart, 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub CcurveFollowsTheTypedBAndTheWellStopsAtItsUR()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("CcurveB")
                Assert.True(M.FileSaveFromGUI(False, False, Path.Combine(Folder, "Wells.ftrs")))
                ' 2000 * (1 + e^a) / (1 + e^(a + b Np/UR)), a = -2, UR 3 MM stb.
                Dim Curve = Function(b As Double, Np As Double) 2000 * (1 + Math.Exp(-2)) / (1 + Math.Exp(-2 + b * Np / 3000000.0))
                AddWellThroughForm(M,
                    Sub(F)
                        TypeIn(F.OilRateAtDeclineStartTextBox, "2000")
                        TypeIn(F.urOrDeclineRateTextBox, "3")
                        ' A C-curve water cut on a UR of 100 MM stb, a = 0 and b = 1: WOR = e^(Np/100 MM).
                        F.optionCcurveCut.PerformClick()
                        TypeIn(F.urOrDeclineCutTextBox, "100")
                        F.optionCcurveRate.PerformClick()
                        Assert.Equal("2000", F.OilRateAtDeclineStartTextBox.Text)
                        TypeIn(F.a_rateTextBox, "-2")
                        For Each b In {5, 1}
                            TypeIn(F.b_rateTextBox, CStr(b))
                            Assert.Equal(Curve(b, 1000000.0), F.DataWellSegment.ProductionModel.ChartOilRateFromCumulative(1000000.0), 6)
                        Next
                    End Sub, "WC")
                ' Saved, closed and opened again, the model's forecast follows the curves the form
                ' showed: the oil rate's until 3 MM stb are produced (day 1628), then the well stops.
                Dim P As DatabaseProductionProfile = Calculate(CloseSavingAndReopen(M), 5).NodeFoundFromName("WC", True, True).ReportingProfile
                For i = 0 To 59
                    Assert.Equal(If(P.Oil.Cumulative(i) < 3000000.0, Curve(1, P.Oil.Cumulative(i)), 0), P.Oil.RatePerCalendarDay(i), 6)
                    Assert.Equal(P.Oil.RatePerCalendarDay(i) * Math.Exp(P.Oil.Cumulative(i) / 100000000.0), P.Water.RatePerCalendarDay(i), 6)
                Next
                Assert.Equal(0.0, P.Oil.RatePerCalendarDay(59))
            End Sub)
    End Sub

    ''' <summary>
    ''' Wells with a typed b (C-curve 5 and 1, hyperbolic 0.3; each box emptied first, and left with
    ''' "abc" after it, with no message) opened one after the other through Dialog Edit, before and
    ''' after the model is saved, closed and reopened: each shows its own b, which leaving the box
    ''' keeps.
    ''' </summary>
    <Fact>
    Public Sub TypedBIsShownForEachWellWhenOpenedAgain()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("TypedB")
                Assert.True(M.FileSaveFromGUI(False, False, Path.Combine(Folder, "TypedB.ftrs")))
                For Each b In {"5", "1", "0.3"}
                    AddWellThroughForm(M,
                        Sub(F)
                            F.SSTab1.SelectedTab = F._SSTab1_OilDeclineTabPage
                            If b = "0.3" Then F.optionHyperbolicRate.PerformClick() Else F.optionCcurveRate.PerformClick()
                            TypeIn(F.b_rateTextBox, "")
                            TypeIn(F.b_rateTextBox, b)
                            TypeIn(F.b_rateTextBox, "abc")
                        End Sub, "W" & b)
                Next
                For Each Reopen In {False, True}
                    If Reopen Then M = CloseSavingAndReopen(M)
                    For Each b In {"0.3", "5", "1", "5"}
                        EditInForm(Of EditWellForm)(M.NodeFoundFromName("W" & b, True, True),
                            Sub(F)
                                F.SSTab1.SelectedTab = F._SSTab1_OilDeclineTabPage
                                Assert.Equal(b, F.b_rateTextBox.Text)
                                TypeIn(F.b_rateTextBox, b)
                            End Sub)
                    Next
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub DragOnTheGasRateCumChartChangesTheGasDecline()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("PZDrag")
                Dim Dropped As (X As Double, Y As Double)
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        F.wf2_opt_gas.PerformClick()
                        TypeIn(F.GasRateAtDeclineStartTextBox, "5000")
                        TypeIn(F.urOrDeclineGasRateTextBox, "10")
                        F.SSTab1.SelectedTab = F.ChartsTabPage
                        F.EnlargeButton3.PerformClick()
                        Dim Chart As InteractivePZChartForm = GetControls(F, GetType(InteractivePZChartForm)).Single
                        Assert.Equal({"ProdGas_Base", "OGR_Base", "WGR_Base"}, Chart.AdjustableLines.Select(Function(l) l.Title))
                        Dropped = DragDeclinePoint(Chart)
                        Assert.NotEqual(5000.0, CDbl(F.GasRateAtDeclineStartTextBox.Text))
                    End Sub)
                ' The gas decline now runs through the dropped point.
                Assert.Equal(Dropped.Y, Props.ProductionModel.ChartGasRateFromCumulative(Dropped.X), 6)
            End Sub)
    End Sub

    ''' <summary>
    ''' A water-cut decline with a liquid-rate trend (WL), independent rate and cut declines past
    ''' 100% water at 1 MM stb (WG) and a gas decline with CGR and WGR trends (WGS): the oil, water
    ''' and liquid lines of the well form's rate-time chart give the forecast's rates at the start
    ''' and later on.
    ''' </summary>
    <Fact>
    Public Sub RateTimeChartGivesTheForecastRates()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("ChartAndForecast")
                M.TimeSteps.StartDate = New Date(2030, 1, 1)
                M.TimeSteps.EndDate = New Date(2035, 1, 1)
                Dim Cases As New Dictionary(Of String, Action(Of EditWellForm)) From {
                    {"WL", Sub(F)
                               F.SSTab1.SelectedTab = F._SSTab1_OilDeclineTabPage
                               F.cutDeclineWithLiquidTrendRadioButton.PerformClick()
                               TypeIn(F.WcAtStartTextBox, "0.2")
                               TypeIn(F.urOrDeclineCutTextBox, "2")
                               TypeIn(F.LiquidRateAtStartTextBox, "3000")
                               TypeIn(F.LiquidRateAtEndTextBox, "1000")
                           End Sub},
                    {"WG", Sub(F)
                               TypeIn(F.urOrDeclineRateTextBox, "2")
                               TypeIn(F.urOrDeclineCutTextBox, "1")
                           End Sub},
                    {"WGS", Sub(F)
                                ' Gas well, decline curves and gas well again: the rate-time chart redraws each time.
                                F.wf2_opt_gas.PerformClick()
                                F.wf2_opt_decline.PerformClick()
                                F.wf2_opt_gas.PerformClick()
                                TypeIn(F.GasRateAtDeclineStartTextBox, "5000")
                                TypeIn(F.urOrDeclineGasRateTextBox, "10")
                                TypeIn(F.CgrAtStartTextBox, "20")
                                TypeIn(F.CgrAtEndTextBox, "10")
                                TypeIn(F.WgrAtStartTextBox, "5")
                                TypeIn(F.WgrAtEndTextBox, "15")
                            End Sub}}
                ' Chart points (well, line, date, rate): the start, and a year on (four years for
                ' WG, past 100% water); lines 0, 2 and 3 are oil, water and liquid.
                Dim Wells As New List(Of WellProperties), Points As New List(Of (Well As Integer, Line As Integer, At As Date, Rate As Double))
                For Each C In Cases
                    Wells.Add(AddWellThroughForm(M,
                        Sub(F)
                            C.Value.Invoke(F)
                            F.SSTab1.SelectedTab = F.ChartsTabPage
                            Dim Chart = CType(F.Controls.Find("InteractiveRateTimeChartForm", True).Single, InteractiveRateTimeChartForm)
                            For Each k In {0, If(C.Key = "WG", 240, 60)}
                                For Each Line In {0, 2, 3}
                                    With Chart.AdjustableLines(Line).FastLine
                                        Points.Add((Wells.Count, Line, Date.FromOADate(Math.Round(.XValues(k))), .YValues(k)))
                                    End With
                                Next
                            Next
                        End Sub))
                Next
                ' At the start, the rates typed: WL's 3000 stb/d of liquid at 20% water; WGS's 5000 kscf/d of gas
                ' at 20 stb/MMscf of condensate and 5 of water.
                Assert.Equal({2400.0, 600, 3000, 100, 25, 125}, Points.Where(Function(p) p.Well <> 1 AndAlso p.At = Points(0).At).Select(Function(p) Math.Round(p.Rate, 6)))
                Dim Run As ForecastRun = Calculate(M, 5, Path.Combine(Folder, "Wells.ftrs"))
                For Each Pt In Points
                    Dim P As DatabaseProductionProfile = Run.NodeFoundFromName(Wells(Pt.Well).Name, True, True).ReportingProfile
                    Dim Month As Integer = (Pt.At.Year - 2030) * 12 + Pt.At.Month - 1
                    Dim Rate As Double = {P.Oil, Nothing, P.Water, P.Liquid}(Pt.Line).RatePerCalendarDay(Month)
                    ' Monthly steps take each month's rate at its start, 1.5% off the curve a year on.
                    Assert.InRange(Rate, Pt.Rate * 0.98 - 0.001, Pt.Rate * 1.02 + 0.001)
                Next
                ' WGS's gas, exponential: the rate falls linearly with the gas produced, from 5000 kscf/d to 0 at 10 Bscf.
                Dim Gas As DatabaseProductionProfile = Run.NodeFoundFromName(Wells(2).Name, True, True).ReportingProfile
                For i = 0 To 59
                    Assert.Equal(5000 * (1 - Gas.ProdGas.Cumulative(i) / 10000000.0), Gas.ProdGas.RatePerCalendarDay(i), 6)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' A gas well on a 5000 kscf/d plateau until 2 Bscf, then declining to a UR of 10 Bscf, with a
    ''' CGR trend typed as 20 and 10 stb/MMscf: the condensate the well's charts mark at the
    ''' prediction end is the forecast's, the CGR falling from its plateau value with no step at
    ''' the plateau end.
    ''' </summary>
    <Fact>
    Public Sub GasWellCondensateAtPredictionEndIsTheForecasts()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("CgrPlateau")
                M.TimeSteps.StartDate = New Date(2030, 1, 1)
                M.TimeSteps.EndDate = New Date(2035, 1, 1)
                Dim Props As WellProperties = AddWellThroughForm(M,
                    Sub(F)
                        F.wf2_opt_gas.PerformClick()
                        TypeIn(F.GasRateAtDeclineStartTextBox, "5000")
                        TypeIn(F.urOrDeclineGasRateTextBox, "10")
                        TypeIn(F.cumGasAtRateStartTextBox, "0")
                        TypeIn(F.plateauEnd_GasRateTextBox, "2")
                        TypeIn(F.CgrAtStartTextBox, "20")
                        TypeIn(F.CgrAtEndTextBox, "10")
                    End Sub)
                Dim P As DatabaseProductionProfile = Calculate(M, 5, Path.Combine(Folder, "Wells.ftrs")).NodeFoundFromName(Props.Name, True, True).ReportingProfile
                ' Within 1%: the forecast takes each month's CGR at its start.
                Assert.Equal(New Date(2035, 1, 1), P.DatesArray(60))
                Assert.InRange(Props.ProductionModel.CumulativeOilAtPredictionEnd(), 0.99 * P.Oil.Cumulative(60), 1.01 * P.Oil.Cumulative(60))
            End Sub)
    End Sub

    <Fact>
    Public Sub NewWellsFormAfterACancelledAdjustableTableShowsOnlyItsFirstPage()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Cancelled")
                AsUser(Sub() fMainForm.GUIAddNewEntity(GetType(Well), M, True),
                                      Sub(F)
                                          With CType(F, EditWellForm)
                                              .wf2_opt_table.PerformClick()
                                              .SSTab1.SelectedTab = .TableTabPage
                                              .AdjustableTableRadioButton.PerformClick()
                                              .Cancel_Button.PerformClick()
                                          End With
                                      End Sub)
                Dim Shown As String() = Nothing
                AddWellThroughForm(M, Sub(F) Shown = F.SSTab1.TabPages.Cast(Of TabPage).Where(Function(p) p.Visible).Select(Function(p) p.Text).ToArray)
                Assert.Equal({"Basic settings"}, Shown)
            End Sub)
    End Sub

End Class
