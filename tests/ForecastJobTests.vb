Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The forecasting and results jobs as a user does them: a variant and a roll-up defined in the
''' Forecasts window and kept through save and reopen, a calculation cancelled from its progress
''' window, the reserves reports checked against the wells' declines by hand, a forecast's time
''' steps merged and saved as a new spectre from its viewer.
''' </summary>
<Collection("GUI")>
Public Class ForecastJobTests

    Private Const DAYS_PER_YEAR As Double = 365.25

    ''' <summary>
    ''' Add/Edit Forecasts: two forecasts added, the first set as a roll-up and the third as a
    ''' variant of the second, OK; saved, closed and opened again, the model has them so.
    ''' </summary>
    <Fact>
    Public Sub VariantAndRollUpForecastDefinitionsAreKept()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = NewModelInNewDatabase(Folder, "Field F")
                AsUser(AddressOf fMainForm.ForecastsToolStripButton.PerformClick,
                    Sub(f)
                        With DirectCast(f, ForecastsForm)
                            .addItemButton.PerformClick()
                            .addItemButton.PerformClick()
                            .dgvForecasts.CurrentCell = .dgvForecasts.Rows(0).Cells(0)
                            .RollupRadioButton.Checked = True
                            .dgvForecasts.CurrentCell = .dgvForecasts.Rows(2).Cells(0)
                            .VariantRadioButton.Checked = True
                            .btnOk.PerformClick()
                        End With
                    End Sub)
                Dim Opened As Model = CloseSavingAndReopen(M)
                Assert.Equal({"BaseCase roll-up", "BaseCase_Copy", "BaseCase_Copy_Copy variant of BaseCase_Copy"},
                             Opened.ForecastDefinitions.Select(Function(d) d.Name & If(d.IsRollup, " roll-up", "") & If(d.IsVariantForecast, " variant of " & d.ParentStandardForecast.Name, "")))
            End Sub)
    End Sub

    ''' <summary>
    ''' A long calculation cancelled from its progress window stops part way, with no closing
    ''' message, and its progress window closed.
    ''' </summary>
    <Fact>
    Public Sub CalculationIsCancelledFromItsProgressWindow()
        RunInProgram(
            Sub(Folder)
                Dim Run As ForecastRun = Calculate(NewModelInNewDatabase(Folder, "Field F"), 200, Cancel:=True)
                Assert.Empty(Application.OpenForms.OfType(Of CalculationProgress))
                Assert.InRange(Run.CurrentTimeStepIndex, 1, Run.NumberOfCalculationSteps - 1)
            End Sub)
    End Sub

    ''' <summary>
    ''' Three wells on exponential declines, two in the first reservoir (with some production
    ''' before) and one in a second, run for ten years. The reserves reports by well, by reservoir
    ''' (from the ribbon) and for a selection of a well and a reservoir (chosen in the selection
    ''' form) give each what the declines give by hand, qi / D (1 - exp(-D t)), within 1%.
    ''' </summary>
    <Fact>
    Public Sub ReservesByWellByReservoirAndForASelectionFollowTheDeclines()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = NewModelInNewDatabase(Folder, "Field F"), Reports As New List(Of Dictionary(Of String, Double)), Expected As New Dictionary(Of String, Double)
                M.UserInputsDeclineRateNotUR = True
                Dim R1 As Reservoir = M.Reservoirs(0), R2 As Reservoir = fMainForm.GUIAddNewEntity(GetType(Reservoir), M, False)
                Dim Head As Node = M.ActiveNetwork.HeadNode
                Dim Wells = {(M.WellElements(0), 600.0, 0.3), (New Well(Head, R1, "W2"), 400.0, 0.2), (New Well(Head, R2, "W3"), 800.0, 0.3)}
                For Each W In Wells
                    ' The first reservoir's wells have produced 0.1 MM stb each before the forecast.
                    If W.Item1.ParentReservoir Is R1 Then W.Item1.CumulativeOil(0) = 100000.0
                    Dim Props As WellProperties = W.Item1(M.ActiveScenario)
                    With Props.ProductionModel.OilWaterDeclineModel.RateModel
                        .Equation = DeclineModel.DeclineEquation.ftExponential
                        .SetParametersFrom_D_and_dQ_dX(W.Item3 / DAYS_PER_YEAR, Props.CumOilAtPredStart, W.Item2, Props.CumOilAtPredStart)
                    End With
                Next
                Calculate(M, 10)
                Dim Years As Double = (M.EndDate - M.StartDate).TotalDays / DAYS_PER_YEAR
                For Each W In Wells
                    Expected(W.Item1.Name) = W.Item2 * DAYS_PER_YEAR / W.Item3 * (1 - Math.Exp(-W.Item3 * Years)) / 1000000.0
                Next
                Expected(R1.Name) = Expected("NewWell_1") + Expected("W2")
                Expected(R2.Name) = Expected("W3")

                For Each Item In {fMainForm.OilReservesByWellToolStripMenuItem, fMainForm.OilReservesByReservoirToolStripMenuItem, fMainForm.OilReservesSelectionToolStripMenuItem}
                    AsUser(AddressOf Item.PerformClick,
                        Sub(f)
                            With DirectCast(f, ReservesReportSelectionForm)
                                .EntitiesSelection.ChooseListedItems({"NewWell_1", "Reservoir_2"})
                                .OK_Button.PerformClick()
                            End With
                        End Sub)
                    Dim Table = CType(Docked(Of ReportViewer).ReportDataGridView.DataSource, DataTable)
                    Dim Reserves = Table.Columns.Cast(Of DataColumn).Single(Function(c) c.ColumnName.StartsWith("Oil Reserves at"))
                    Reports.Add(Table.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r(0)), Function(r) CDbl(r(Reserves))))
                Next
                Assert.Equal({"NewWell_1", "W2", "W3"}, Reports(0).Keys)
                Assert.Equal({"Reservoir 1", "Reservoir_2"}, Reports(1).Keys)
                Assert.Equal({"NewWell_1", "Reservoir_2"}, Reports(2).Keys)
                For Each Report In Reports
                    For Each Row In Report
                        Assert.InRange(Row.Value / Expected(Row.Key), 0.99, 1.01)
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' A year's monthly forecast opened in its viewer; Merge &amp; Save As with a minimum of 40 days,
    ''' saved under the name offered: the viewer shows the new spectre, whose well has every other
    ''' month's date with the forecast's cumulatives there.
    ''' </summary>
    <Fact>
    Public Sub SpectreViewerMergesTimeStepsIntoANewSpectre()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = NewModelInNewDatabase(Folder, "Field F")
                Calculate(M, 1)
                Dim Forecast As DatabaseRun = M(False).GetProfileRuns.Single
                Dim Original As DatabaseProductionProfile = Forecast.GetDatabaseProfile("NewWell_1")
                fMainForm.OpenDatabaseRun(Forecast, False)
                Dim Viewer = Docked(Of SpectreViewer)()
                AsUser(Sub() ClickOn(Viewer.MergeAndSaveAsButton),
                    Sub(f)
                        If TypeOf f Is frmSaveAsExplorer Then DirectCast(f, frmSaveAsExplorer).OK_Button.PerformClick() : Return
                        Assert.StartsWith("Specify Minimum Timestep", f.Text)
                        f.Controls.OfType(Of TextBox).First.Text = "40"
                        Press(f, "OK")
                    End Sub)
                Assert.EndsWith("_MergedTimeSteps", Viewer.Text)
                Viewer.EntitiesListBox.SelectedItem = "NewWell_1"
                Dim Merged = CType(Viewer.SpectreDataGridView.DataSource, DataView).Table.Rows.Cast(Of DataRow).ToArray
                Dim Dates = {1, 3, 5, 7, 9, 11}.Select(Function(Month) New Date(2030, Month, 1)).Concat({New Date(2031, 1, 1)})
                Assert.Equal(Dates, Merged.Select(Function(r) CDate(r("Date"))))
                For Each Row In Merged
                    Dim i As Integer = Array.IndexOf(Original.Dates.ToArray, CDate(Row("Date")))
                    Assert.Equal(Original.Oil.Cumulative(i), CDbl(Row("OilCumulative")), 6)
                Next
            End Sub)
    End Sub

End Class
