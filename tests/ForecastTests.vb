Imports System.IO
Imports FUTURE

''' <summary>
''' The forecasting jobs: a model run through a forecast as the Calculate dialog runs it, and the
''' decline curves the well rates come from.
''' </summary>
Public Class ForecastTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
    Private Const DAYS_PER_YEAR As Double = 365.25

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    <Fact>
    Public Sub ForecastOfWellsOnExponentialDeclinesFollowsTheDeclineEquation()
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel(Rate1:=800, PerYear1:=0.25, Rate2:=600, PerYear2:=0.5)
                ' The second well is given an abandonment oil rate, as EditWellForm stores it.
                CType(M.NodeFoundFromName("NewWell_2", True, True)(M.ActiveScenario), WellProperties).TopChoke.AbandonmentOilRate = 100
                Dim Run As ForecastRun = Calculate(M, 5, Path.Combine(Folder, "Forecasts.ftrs"))

                Dim Total(59) As Double
                For Each W In {("NewWell_1", 800.0, 0.25), ("NewWell_2", 600.0, 0.5)}
                    Dim P As DatabaseProductionProfile = Run.NodeFoundFromName(W.Item1, True, True).ReportingProfile
                    Assert.Equal(60, P.UpperBound)
                    For i = 0 To 59
                        ' Exponential decline: the rate falls linearly with the oil produced, q = qi - D.Np,
                        ' until it is below the abandonment rate.
                        Dim q As Double = W.Item2 - W.Item3 / DAYS_PER_YEAR * (P.Oil.Cumulative(i) - P.Oil.Cumulative(0))
                        Assert.Equal(If(q < 100, 0, q), P.Oil.RatePerCalendarDay(i), 6)
                        Total(i) += P.Oil.RatePerCalendarDay(i)
                    Next
                Next
                ' With time, q = qi.exp(-D.t): the first well after five years (monthly steps, within 1%);
                ' the second is abandoned after 3.6 years, when it reaches 100.
                Dim P1 As DatabaseProductionProfile = Run.NodeFoundFromName("NewWell_1", True, True).ReportingProfile
                Assert.Equal(800 * Math.Exp(-0.25 * (P1.Dates(59) - P1.Dates(0)).TotalDays / DAYS_PER_YEAR), P1.Oil.RatePerCalendarDay(59), 8.0)
                Dim P2 As DatabaseProductionProfile = Run.NodeFoundFromName("NewWell_2", True, True).ReportingProfile
                Assert.Equal(43, Enumerable.Range(0, 60).Count(Function(i) P2.Oil.RatePerCalendarDay(i) > 0))
                Dim Head As DatabaseProductionProfile = Run.NodeFoundFromName("Head Node", False, True).ReportingProfile
                For i = 0 To 59
                    Assert.Equal(Total(i), Head.Oil.RatePerCalendarDay(i), 6)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The forecast run with its "Ignore normal node constraints" ticked, as the Forecasts form
    ''' stores it, and the head node no lift-gas supply: the head node and the wells below it can
    ''' take no lift gas.
    ''' </summary>
    <Fact>
    Public Sub IgnoringNodeConstraintsGivesNoLiftGasWithoutAProvider()
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel()
                ' Its Lift Gas Supply box cleared, as EditNodeForm stores it.
                CType(M.NodeFoundFromName("Head Node", False, True)(M.ActiveScenario), NodeProperties).IsLiftGasSupply = False
                M.ForecastDefinitions(0).IgnoreNodeConstraints = True
                Dim Run As ForecastRun = Calculate(M, 1, Path.Combine(Folder, "Forecasts.ftrs"))
                For Each Name In {"Head Node", "NewWell_1", "NewWell_2"}
                    Dim N As Node = Run.NodeFoundFromName(Name, True, True)
                    Assert.True(N.IsProducible, Name)
                    Assert.False(N.IsCapableOfReceivingFlow.LiftGas, Name)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The Arps declines as a well's production model gives them to the charts and the reserves:
    ''' rate two years on, cumulative to the model's end, and the UR at an abandonment rate.
    ''' </summary>
    <Theory>
    <InlineData(DeclineModel.DeclineEquation.ftExponential, 0.0)>
    <InlineData(DeclineModel.DeclineEquation.ftHyperbolic, 0.5)>
    <InlineData(DeclineModel.DeclineEquation.ftHarmonic, 1.0)>
    Public Sub DeclineEquationsGiveArpsRatesCumulativesAndURs(Equation As DeclineModel.DeclineEquation, b As Double)
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel()
                M.TimeSteps.StartDate = New Date(2030, 1, 1)
                M.TimeSteps.EndDate = New Date(2032, 1, 1)
                Dim Props As WellProperties = M.NodeFoundFromName("NewWell_1", True, True)(M.ActiveScenario)
                Const qi As Double = 1000, Cutoff As Double = 100
                Dim D As Double = 0.4 / DAYS_PER_YEAR, t As Double = 730
                With Props.ProductionModel.OilWaterDeclineModel.RateModel
                    .Equation = Equation
                    .bh = b
                    .SetParametersFrom_D_and_dQ_dX(D, 0, qi, 0)
                End With
                ' q(t) = qi (1 + b D t)^(-1/b), exp(-D t) for b = 0; Np(q) from the rate reached.
                Dim q As Double = If(b = 0, qi * Math.Exp(-D * t), qi * (1 + b * D * t) ^ (-1 / b))
                Dim Np As Func(Of Double, Double) = Function(Rate) If(b = 0, (qi - Rate) / D, If(b = 1, qi / D * Math.Log(qi / Rate), qi ^ b / ((1 - b) * D) * (qi ^ (1 - b) - Rate ^ (1 - b))))

                Assert.Equal(q, Props.ProductionModel.ChartOilRateFromOADate(M.StartDate.AddDays(t).ToOADate), 6)
                Assert.Equal(Np(q), Props.ProductionModel.CumulativeOilAtPredictionEnd(), 3)
                Assert.Equal(Np(Cutoff), Props.ProductionModel.OilWaterDeclineModel.RateModel.URwithCutOff(Cutoff), 3)
            End Sub)
    End Sub

End Class
