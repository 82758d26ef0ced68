''' <summary>
''' Lets the user edit a model run's stochastic settings: nine correlation coefficients (entity,
''' lower group and top group, for each of reserves, rates and time), plus per-row probability
''' values for scenarios and forecast definitions. Load copies the values from the Model into text
''' boxes and two grids, and keeps each row's Scenario or ForecastDefinition object in the row's
''' Tag. Nothing goes back to the model until OK. OK first checks scenario rows pairwise for
''' clashing values, then copies every box and cell back into those same objects. While the user
''' edits, Validating and CellValidating handlers keep entries in range; m_initialising stops them
''' from firing while the form fills its own controls. Two estimate buttons compute weighted average
''' correlations from historical production at well, reservoir and field level, put them in the text
''' boxes, and show their spread in a CorrelationChart.
''' </summary>
Friend Class EditStochasticDataForm

    ''' <summary>
    ''' True until the constructor finishes, and again while Load fills the controls. The validation
    ''' and value-changed handlers exit early while it is set, so values the code writes into boxes
    ''' and cells are neither checked nor reformatted.
    ''' </summary>
    Private m_initialising As Boolean = True

    ''' <summary>
    ''' The model run whose correlations, Scenarios and ForecastDefinitions the form reads on Load
    ''' and overwrites on OK. Every unit conversion in this form also goes through it.
    ''' </summary>
    Private m_Run As Model
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="ParentRun">Reference to the parent model run.</param>
    Public Sub New(ByVal ParentRun As Model)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Add any initialization after the InitializeComponent() call.

        m_Run = ParentRun


        ' Cleared here once the form is built; Load sets it again before filling the controls.
        m_initialising = False

    End Sub

    ''' <summary>
    ''' Fills the form from m_Run each time it is shown. Every value passes through
    ''' ConvertFromFieldToGuiUnitsString with ftOther, and OK reads values back through
    ''' ConvertFromGuiStringToFieldUnits with the same arguments. A value the user leaves untouched
    ''' therefore makes the round trip through this pair of calls.
    ''' </summary>
    Private Sub EditStochasticDataForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Set before any control is written, so the Validating and CellValueChanged handlers
            ' ignore the values put in below.
            m_initialising = True

            ' Nine boxes: entity, lower-group and top-group correlations, in that order, for
            ' reserves, then rates, then time.
            Me.EntityReservesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.EntityReservesCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.LowerGroupReservesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.LowerGroupReservesCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.TopGroupReservesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.TopGroupReservesCorrelation, PhysicalQuantityList.ftOther, 1, 1)

            Me.EntityRatesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.EntityRatesCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.LowerGroupRatesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.LowerGroupRatesCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.TopGroupRatesCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.TopGroupRatesCorrelation, PhysicalQuantityList.ftOther, 1, 1)

            Me.EntityTimeCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.EntityTimeCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.LowerGroupTimeCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.LowerGroupTimeCorrelation, PhysicalQuantityList.ftOther, 1, 1)
            Me.TopGroupTimeCorrelationTextBox.Text = m_Run.ConvertFromFieldToGuiUnitsString(m_Run.TopGroupTimeCorrelation, PhysicalQuantityList.ftOther, 1, 1)

            ' Setting RowCount first creates one row per scenario, so the Rows and Item indexers
            ' below are in range and row i1 matches Scenarios(i1). Columns are 0 name, 1 reserves,
            ' 2 rates and 3 durations probability.
            Me.ScenariosDGV.RowCount = m_Run.Scenarios.Count
            For i1 As Integer = 0 To m_Run.Scenarios.Count - 1
                Dim Scenario = m_Run.Scenarios(i1)
                ' The Tag holds the Scenario object itself. OK writes back through this Tag rather
                ' than by index into m_Run.Scenarios.
                Me.ScenariosDGV.Rows(i1).Tag = Scenario
                Me.ScenariosDGV.Item(0, i1).Value = Scenario.ScenarioName
                Me.ScenariosDGV.Item(1, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(Scenario.ReservesProbability, PhysicalQuantityList.ftOther, 1, 1)
                Me.ScenariosDGV.Item(2, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(Scenario.RatesProbability, PhysicalQuantityList.ftOther, 1, 1)
                Me.ScenariosDGV.Item(3, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(Scenario.DurationsProbability, PhysicalQuantityList.ftOther, 1, 1)
            Next

            ' Same layout as the scenario grid: column 0 is the definition's Name, columns 1 to 3
            ' are the reserves, rates and durations sum probabilities, and the ForecastDefinition
            ' sits in the row Tag.
            Me.ForecastsDGV.RowCount = m_Run.ForecastDefinitions.Count
            For i1 As Integer = 0 To m_Run.ForecastDefinitions.Count - 1
                Dim ForecastDefinition = m_Run.ForecastDefinitions(i1)
                Me.ForecastsDGV.Rows(i1).Tag = ForecastDefinition
                Me.ForecastsDGV.Item(0, i1).Value = ForecastDefinition.Name
                Me.ForecastsDGV.Item(1, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(ForecastDefinition.ReservesSumProbability, PhysicalQuantityList.ftOther, 1, 1)
                Me.ForecastsDGV.Item(2, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(ForecastDefinition.RatesSumProbability, PhysicalQuantityList.ftOther, 1, 1)
                Me.ForecastsDGV.Item(3, i1).Value = m_Run.ConvertFromFieldToGuiUnitsString(ForecastDefinition.DurationsSumProbability, PhysicalQuantityList.ftOther, 1, 1)
            Next

            ' Reached only when every control has been filled; validation takes effect from here
            ' on.
            m_initialising = False

        Catch ex As Exception

            ' The exception is handled here, so the Load event itself completes after reporting
            ' it.
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Handles pressing the OK Button
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' OK first checks every pair of scenario rows and writes to the model only if no pair
        ' clashes. A clash returns before IsClosingFromOkOrCancelButton is set and before anything
        ' in m_Run changes.
        Try
            'Validations inside each tab are handled by the CellValidating events of the grid.

            'Cross validations are handled here.

            'Reserves:   One scenario must not be inside the span of another.
            'Rates          Similarly.
            'Durations  Similarly.

            Dim c1 As Double
            ' c1 to c3 hold row ic's reserves, rates and durations values; c4 to c6 hold those of
            ' a later row imax.
            Dim c2 As Double
            Dim c3 As Double
            Dim c4 As Double
            Dim c5 As Double
            Dim c6 As Double
            ' Each unordered pair of rows is compared once, because the inner loop starts at ic +
            ' 1. With three rows the pairs are (0,1), (0,2) and (1,2).
            For ic As Integer = 0 To ScenariosDGV.RowCount - 1

                ' The cells are converted from their display text with the same call used when
                ' saving, so the comparison sees the values that would be stored.
                c1 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(1, ic).Value), PhysicalQuantityList.ftOther, 1, 1)
                c2 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(2, ic).Value), PhysicalQuantityList.ftOther, 1, 1)
                c3 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(3, ic).Value), PhysicalQuantityList.ftOther, 1, 1)

                ' c4 to c6 are converted again for every ic, so n rows cause about n²/2
                ' conversions per column.
                For imax As Integer = ic + 1 To ScenariosDGV.RowCount - 1
                    c4 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(1, imax).Value), PhysicalQuantityList.ftOther, 1, 1)
                    c5 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(2, imax).Value), PhysicalQuantityList.ftOther, 1, 1)
                    c6 = m_Run.ConvertFromGuiStringToFieldUnits(CStr(ScenariosDGV.Item(3, imax).Value), PhysicalQuantityList.ftOther, 1, 1)

                    ' And binds tighter than Or, so this is three tests joined by Or: equal
                    ' reserves, equal rates or equal durations, each counted only when the value
                    ' is not NaN. For example, two rows with reserves 0.9 and 0.9 are refused even
                    ' if their rates differ. And and Or do not short-circuit, so every part is
                    ' evaluated.
                    If c1 = c4 And Not Double.IsNaN(c1) Or c2 = c5 And Not Double.IsNaN(c2) Or c3 = c6 And Not Double.IsNaN(c3) Then
                        MsgBox("Error - it is not possible for two Scenarios to have the same reserves cumulative probability values (and similarly for rates and durations).", MsgBoxStyle.Exclamation, Nothing)
                        ' Leaves without saving anything; the first clashing pair found ends the
                        ' check.
                        Exit Sub
                    End If

                Next
            Next

            ' Set only after the cross-checks pass, just before the model is changed.
            IsClosingFromOkOrCancelButton = True


            ' The correlation boxes are copied back without further checks; their own Validating
            ' handler is what keeps them inside (-1, 1].
            m_Run.EntityReservesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.EntityReservesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.LowerGroupReservesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.LowerGroupReservesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.TopGroupReservesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.TopGroupReservesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)

            m_Run.EntityRatesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.EntityRatesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.LowerGroupRatesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.LowerGroupRatesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.TopGroupRatesCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.TopGroupRatesCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)

            m_Run.EntityTimeCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.EntityTimeCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.LowerGroupTimeCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.LowerGroupTimeCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)
            m_Run.TopGroupTimeCorrelation = m_Run.ConvertFromGuiStringToFieldUnits(Me.TopGroupTimeCorrelationTextBox.Text, PhysicalQuantityList.ftOther, 1, 1)

            Dim rowScenario As Scenario
            ' Each row's edited probabilities go back to the Scenario held in its Tag.
            For i1 As Integer = 0 To Me.ScenariosDGV.RowCount - 1

                rowScenario = DirectCast(Me.ScenariosDGV.Rows(i1).Tag, Scenario)

                ' A row with no Scenario in its Tag is skipped, so only rows filled on Load are
                ' saved.
                If rowScenario IsNot Nothing Then
                    rowScenario.ReservesProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ScenariosDGV.Item(1, i1).Value), PhysicalQuantityList.ftOther, 1, 1)
                    rowScenario.RatesProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ScenariosDGV.Item(2, i1).Value), PhysicalQuantityList.ftOther, 1, 1)
                    rowScenario.DurationsProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ScenariosDGV.Item(3, i1).Value), PhysicalQuantityList.ftOther, 1, 1)

                    ' Called after all three probabilities have been assigned, so it sees the new
                    ' values.
                    rowScenario.AutoFitAllDeclineIfNecessary()
                End If
            Next

            Dim ForecastDefinition As ForecastDefinition
            ' Same write-back for the forecast grid, through the ForecastDefinition in each row's
            ' Tag; these rows have no cross-check.
            For i1 As Integer = 0 To Me.ForecastsDGV.RowCount - 1

                ForecastDefinition = DirectCast(Me.ForecastsDGV.Rows(i1).Tag, ForecastDefinition)

                If ForecastDefinition IsNot Nothing Then
                    ForecastDefinition.ReservesSumProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ForecastsDGV.Item(1, i1).Value), PhysicalQuantityList.ftOther, 1, 1)
                    ForecastDefinition.RatesSumProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ForecastsDGV.Item(2, i1).Value), PhysicalQuantityList.ftOther, 1, 1)
                    ForecastDefinition.DurationsSumProbability = m_Run.ConvertFromGuiStringToFieldUnits(CStr(Me.ForecastsDGV.Item(3, i1).Value), PhysicalQuantityList.ftOther, 1, 1)
                End If

            Next

            ' Reached only when every write above has succeeded.
            Me.Close()


        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Ensure correlation coefients are entered in a valid form.
    ''' </summary>
    Private Sub correlationsTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles EntityTimeCorrelationTextBox.Validating, EntityReservesCorrelationTextBox.Validating, EntityRatesCorrelationTextBox.Validating,
            LowerGroupTimeCorrelationTextBox.Validating, LowerGroupReservesCorrelationTextBox.Validating, LowerGroupRatesCorrelationTextBox.Validating,
            TopGroupTimeCorrelationTextBox.Validating, TopGroupReservesCorrelationTextBox.Validating, TopGroupRatesCorrelationTextBox.Validating

        Try
            ' Values written while the form is being filled are not checked.
            If m_initialising Then Exit Sub

            ' One handler serves all nine correlation boxes, so the box is taken from sender.
            Dim tb = DirectCast(sender, TextBox)

            Dim X As Double

            ' The accepted range is -1 < X <= 1, parsed in the current culture. "1" passes; "-1",
            ' "1.2" and any text that is not a number fail.
            If Not Double.TryParse(tb.Text, X) OrElse X > 1.0 OrElse X <= -1.0 Then

                EvvezoTaskDialog.EvvezoMessageBox.Show("Please enter a value greater than -1 and less than or equal to 1.", "Invalid Correlation Coefficient", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Cancelling keeps focus in the box until a valid value is entered.
                e.Cancel = True

            Else

                ' A valid entry is rewritten in its shortest form, so "0.50" becomes "0.5"; OK
                ' later converts this text again.
                tb.Text = CStr(X)

            End If

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Checks probability cells in both grids when the user leaves an edited cell. One handler
    ''' covers both grids, which are told apart by sender.
    ''' </summary>
    Private Sub dgv_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles ScenariosDGV.CellValidating,
                                                                                                                          ForecastsDGV.CellValidating
        Dim X As Double

        Try

            ' Cells written during Load are not checked.
            If m_initialising Then Exit Sub

            Dim sdgv = DirectCast(sender, EvvezoDataGridView)

            ' Read-only cells are never checked.
            If sdgv.Item(e.ColumnIndex, e.RowIndex).ReadOnly Then Exit Sub

            ' Find which cells are being edited (and no others).
            Select Case e.ColumnIndex
                ' Names in column 0 are accepted as typed.
                Case 0 ' the short name - do nothing
                Case 1, 2, 3 ' the probabilities.
                    ' Blank or white-space text is accepted without checks, so a probability cell
                    ' can be left empty.
                    If Not String.IsNullOrWhiteSpace(CStr(e.FormattedValue)) Then

                        ' TryParse uses the current culture, as for the correlation boxes. Text that
                        ' is not a number fails here, as do values below 0 or above 1.
                        If Not Double.TryParse(CStr(e.FormattedValue), X) OrElse X > 1 OrElse X < 0 Then

                            EvvezoTaskDialog.EvvezoMessageBox.Show("Please enter a value less than or equal to 1, or press <Esc> to cancel.", "Edit Stochastic Calculations", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' Cancelling keeps the cell in edit mode until the value is valid or
                            ' the edit is abandoned.
                            e.Cancel = True

                        End If
                    End If

                Case Else
                    ' Do nothing 
            End Select

        Catch ex As Exception

            ' If the check itself throws, the edit is refused before the error is reported.
            e.Cancel = True
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Replaces a committed probability cell's text with the Double it holds in the current
    ''' culture, so "0.90" becomes 0.9.
    ''' </summary>
    Private Sub dgv_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScenariosDGV.CellValueChanged,
                                                                                                                      ForecastsDGV.CellValueChanged

        Try

            ' Skips cells written by Load, which already hold converted strings.
            If m_initialising Then Exit Sub

            Dim sdgv = DirectCast(sender, EvvezoDataGridView)

            ' Find which cells are being edited (and no others).
            Select Case e.ColumnIndex
                Case 0 ' the short name - do nothing
                Case 1, 2, 3 ' the reserves etc.

                    ' Blank cells are left as they are, since CDbl cannot convert them.
                    If String.IsNullOrWhiteSpace(CStr(sdgv.Item(e.ColumnIndex, e.RowIndex).Value)) Then Exit Sub
                    ' Setting the value raises this event again: a Double already set is left alone.
                    If TypeOf sdgv.Item(e.ColumnIndex, e.RowIndex).Value IsNot Double Then sdgv.Item(e.ColumnIndex, e.RowIndex).Value = CDbl(sdgv.Item(e.ColumnIndex, e.RowIndex).Value)

                Case Else
                    ' Do nothing 
            End Select

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Try

            ' Only marks how the form is closing; nothing from the form is written to m_Run here.
            IsClosingFromOkOrCancelButton = True


        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Estimates reserves correlations from historical autofit EURs at three levels: wells within
    ''' each reservoir, reservoirs within each field, and fields across the run. Each level's result
    ''' is the weighted average sum(r·w)/sum(w) over all pairs whose coefficient is not NaN. For
    ''' example, r=0.8 with w=2 and r=0.2 with w=1 give (1.6+0.2)/3 = 0.6. Results go to the three
    ''' reserves boxes, the session log and a chart; the model's correlation properties wait for OK.
    ''' </summary>
    Private Sub EstimateReservesCorrelationsButton_Click(sender As Object, e As EventArgs) Handles EstimateReservesCorrelationsButton.Click

        Try

            ' Collects every individual well-pair coefficient for the chart. It is a
            ' BlockingCollection because Parallel.ForEach workers add to it at the same time.
            Dim EntityReservesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)
            ' Counts coefficients accepted at all three levels. It is raised with Interlocked
            ' inside the parallel loops and with += in the field loop, and the summary message
            ' reports it.
            Dim WellsWithProductionDataCount As Integer

            ' Times the whole estimation for the summary message.
            Dim sw As New Stopwatch
            sw.Start()
            Dim currentCursor = Cursors.WaitCursor
            Utilities.SetMicePointers(currentCursor)

            'Evaluate historical production correlations for wells in the same reservoir ...

            Dim EntityReservesCorrelationEstimatorsTotal As Double = 0
            ' Run-wide sums of weights and of weight × coefficient, built only from reservoirs
            ' that produced at least one usable pair.
            Dim EntityReservesCorrelationWeightedEstimatorsTotal As Double = 0
            ' The value of WellsWithProductionDataCount when the last log entry was written; the
            ' difference gives the number of coefficients behind each logged average.
            Dim historicalsCount As Integer
            Dim EntityReservesCorrelation As Double
            ' Gathers one sentence for each level that produced no estimate, added to the end of
            ' the summary message.
            Dim LogMsg As String = Nothing

            ' Each reservoir's well-pair sums are kept separately, so its own average can be
            ' logged before being added to the run totals.
            For Each res In m_Run.Reservoirs

                Dim resEntityReservesCorrelationEstimatorsTotal As Double = 0
                Dim resEntityReservesCorrelationWeightedEstimatorsTotal As Double = 0

                ' Wells of one reservoir are processed in parallel. The two sums are therefore
                ' updated through IncrementDouble_ThreadSafe and the count through
                ' Interlocked.Increment, rather than with +=.
                Parallel.ForEach(res.WellSegments, Sub(xWell)

                                                       If xWell.HistoricalProductionExistsAtRunStart Then
                                                           For Each yWell In res.WellSegments
                                                               ' The name comparison takes each pair of differently
                                                               ' named wells once, from the side whose name sorts
                                                               ' later. Both wells must have historical production
                                                               ' at run start.
                                                               If yWell.Name < xWell.Name And yWell.HistoricalProductionExistsAtRunStart Then

                                                                   Dim CorrelationCalculator As New CorrelationEstimate
                                                                   ' Correlates the two wells' historical autofit EUR
                                                                   ' series, each against its own date array. The
                                                                   ' result carries a CorrelationValue and a Weight.
                                                                   CorrelationCalculator.CalculateFromTimeSeries(xWell.HistoricalProductionProfile.DatesArray, xWell.HistoricalAutofitEURs,
                                                                                                                 yWell.HistoricalProductionProfile.DatesArray, yWell.HistoricalAutofitEURs, True)

                                                                   ' NaN results add nothing to the sums, the chart or
                                                                   ' the count.
                                                                   If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                                                                       EntityReservesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                                                                       Utilities.IncrementDouble_ThreadSafe(resEntityReservesCorrelationEstimatorsTotal, CorrelationCalculator.Weight)
                                                                       Utilities.IncrementDouble_ThreadSafe(resEntityReservesCorrelationWeightedEstimatorsTotal, CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight)
                                                                       System.Threading.Interlocked.Increment(WellsWithProductionDataCount)
                                                                   End If
                                                               End If
                                                           Next
                                                       End If
                                                   End Sub)

                ' A reservoir with no usable pair is skipped entirely: it neither logs nor adds to
                ' the totals.
                If resEntityReservesCorrelationEstimatorsTotal > 0 Then
                    ' The reservoir's weighted average; for example, a weighted sum of 1.8 over
                    ' total weight 3 gives 0.6.
                    Dim correlationForThisRes = resEntityReservesCorrelationWeightedEstimatorsTotal / resEntityReservesCorrelationEstimatorsTotal
                    ' Coefficients added since the previous log entry: with the count at 10 before
                    ' this reservoir and 14 after it, the entry reports 4.
                    Dim ThisResHistoricalsCount = WellsWithProductionDataCount - historicalsCount
                    historicalsCount = WellsWithProductionDataCount
                    Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutEntity = res, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & ThisResHistoricalsCount.ToString & ") for historical well reserves = " & correlationForThisRes.ToString("G4")}
                    EntityCorrLogEntry.WriteAndClear()
                    EntityReservesCorrelationEstimatorsTotal += resEntityReservesCorrelationEstimatorsTotal
                    EntityReservesCorrelationWeightedEstimatorsTotal += resEntityReservesCorrelationWeightedEstimatorsTotal
                End If

            Next

            ' Marks that no more values will be added; from here on the chart only reads the
            ' collection.
            EntityReservesCorrelationEstimatorsCollection.CompleteAdding()

            ' A total weight above zero means at least one pair was usable. Otherwise the box
            ' keeps its previous text and NaN is passed to the chart as the mean.
            If EntityReservesCorrelationEstimatorsTotal > 0 Then
                EntityReservesCorrelation = EntityReservesCorrelationWeightedEstimatorsTotal / EntityReservesCorrelationEstimatorsTotal
                ' Shown to two decimals, so 0.6 appears as 0.60 in the current culture; OK
                ' converts this text when saving.
                EntityReservesCorrelationTextBox.Text = EntityReservesCorrelation.ToString("F2")
            Else
                EntityReservesCorrelation = Double.NaN
                ' VB concatenation treats the initial Nothing as an empty string.
                LogMsg += "Unable to evaluate historical reserves correlation between wells in the same reservoir. "
            End If

            '   Now Loop through all pairs of reservoirs getting the weighted average correlation coefficient together with its weight
            Dim LowerGroupReservesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)

            ' Second level: reservoir pairs within each field, using the same weighted-average
            ' scheme as the well level.
            Dim LowerGroupReservesCorrelationEstimatorsTotal As Double = 0
            Dim LowerGroupReservesCorrelationWeightedEstimatorsTotal As Double = 0
            Dim LowerGroupReservesCorrelation As Double

            For Each z In m_Run.HCFields

                Dim FieldReservesCorrelationEstimatorsTotal As Double = 0
                Dim FieldReservesCorrelationWeightedEstimatorsTotal As Double = 0

                ' Reservoirs are compared in parallel, as wells were. A reservoir takes part only
                ' when its historical profile has data (NoDataFound is False).
                Parallel.ForEach(z.Reservoirs, Sub(xRes)

                                                   If Not xRes.HistoricalProductionProfile.NoDataFound Then
                                                       For Each yRes In z.Reservoirs
                                                           ' Same name ordering as at the well level, so each
                                                           ' differently named pair is taken once.
                                                           If yRes.Name < xRes.Name And Not yRes.HistoricalProductionProfile.NoDataFound Then
                                                               Dim CorrelationCalculator = New CorrelationEstimate

                                                               ' Reservoir-level autofit EURs, each against its
                                                               ' reservoir's own dates.
                                                               CorrelationCalculator.CalculateFromTimeSeries(xRes.HistoricalProductionProfile.DatesArray, xRes.HistoricalAutofitEURs,
                                                                                                                 yRes.HistoricalProductionProfile.DatesArray, yRes.HistoricalAutofitEURs, True)

                                                               If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                                                                   LowerGroupReservesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                                                                   Utilities.IncrementDouble_ThreadSafe(FieldReservesCorrelationEstimatorsTotal, CorrelationCalculator.Weight)
                                                                   Utilities.IncrementDouble_ThreadSafe(FieldReservesCorrelationWeightedEstimatorsTotal, CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight)
                                                                   ' The same running count keeps growing, so the
                                                                   ' field's log entry again reports a difference from
                                                                   ' historicalsCount.
                                                                   System.Threading.Interlocked.Increment(WellsWithProductionDataCount)
                                                               End If
                                                           End If
                                                       Next
                                                   End If
                                               End Sub)


                ' Fields with no usable reservoir pair are neither logged nor added.
                If FieldReservesCorrelationEstimatorsTotal > 0 Then
                    Dim correlationForThisField = FieldReservesCorrelationWeightedEstimatorsTotal / FieldReservesCorrelationEstimatorsTotal
                    Dim ThisFieldHistoricalsCount = WellsWithProductionDataCount - historicalsCount
                    historicalsCount = WellsWithProductionDataCount
                    Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutEntity = z, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & ThisFieldHistoricalsCount.ToString & ") for historical reservoir reserves = " & correlationForThisField.ToString("G4")}
                    EntityCorrLogEntry.WriteAndClear()
                    LowerGroupReservesCorrelationEstimatorsTotal += FieldReservesCorrelationEstimatorsTotal
                    LowerGroupReservesCorrelationWeightedEstimatorsTotal += FieldReservesCorrelationWeightedEstimatorsTotal
                End If

            Next

            LowerGroupReservesCorrelationEstimatorsCollection.CompleteAdding()

            ' Lower-group result; if no field had a usable pair, it is NaN and a note is added to
            ' LogMsg.
            If LowerGroupReservesCorrelationEstimatorsTotal > 0 Then
                LowerGroupReservesCorrelation = LowerGroupReservesCorrelationWeightedEstimatorsTotal / LowerGroupReservesCorrelationEstimatorsTotal
                LowerGroupReservesCorrelationTextBox.Text = LowerGroupReservesCorrelation.ToString("F2")
            Else
                LowerGroupReservesCorrelation = Double.NaN
                LogMsg += "Unable to evaluate historical reserves correlation between reservoirs in the same field. "
            End If

            ' Third level: pairs of fields across the whole run. This loop runs sequentially, so
            ' plain += is used for the sums and the count.
            Dim TopGroupReservesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)

            Dim TopGroupReservesCorrelationEstimatorsTotal As Double = 0
            Dim TopGroupReservesCorrelationWeightedEstimatorsTotal As Double = 0
            Dim TopGroupReservesCorrelation As Double
            For Each xField In m_Run.HCFields
                ' A field without historical data takes no part as either member of a pair.
                If xField.HistoricalProductionProfile.NoDataFound Then Continue For
                For Each yField In m_Run.HCFields
                    If yField.Name < xField.Name And Not yField.HistoricalProductionProfile.NoDataFound Then
                        Dim CorrelationCalculator = New CorrelationEstimate
                        ' Field-level autofit EURs, each correlated against its own field's dates.
                        CorrelationCalculator.CalculateFromTimeSeries(xField.HistoricalProductionProfile.DatesArray, xField.HistoricalAutofitEURs,
                                                                      yField.HistoricalProductionProfile.DatesArray, yField.HistoricalAutofitEURs, True)

                        If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                            TopGroupReservesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                            TopGroupReservesCorrelationEstimatorsTotal += CorrelationCalculator.Weight
                            TopGroupReservesCorrelationWeightedEstimatorsTotal += CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight
                            WellsWithProductionDataCount += 1
                        End If
                    End If
                Next
            Next

            TopGroupReservesCorrelationEstimatorsCollection.CompleteAdding()

            ' Unlike the lower levels, there is a single log entry for the whole run, attached to
            ' m_Run, and it is written only when some field pair was usable.
            If TopGroupReservesCorrelationEstimatorsTotal > 0 Then
                TopGroupReservesCorrelation = TopGroupReservesCorrelationWeightedEstimatorsTotal / TopGroupReservesCorrelationEstimatorsTotal
                ' The number of field pairs accepted, taken as the difference from
                ' historicalsCount.
                Dim thWellsWithProductionDataCount = WellsWithProductionDataCount - historicalsCount
                historicalsCount = WellsWithProductionDataCount
                Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutRun = m_Run, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & thWellsWithProductionDataCount.ToString & ") for historical field reserves = " & TopGroupReservesCorrelation.ToString("G4")}
                EntityCorrLogEntry.WriteAndClear()
                TopGroupReservesCorrelationTextBox.Text = TopGroupReservesCorrelation.ToString("F2")
            Else
                TopGroupReservesCorrelation = Double.NaN
                LogMsg += "Unable to evaluate historical reserves correlation between fields. "
            End If

            ' Called once all three levels have been evaluated.
            m_Run.RequireRefreshOfHistoricalDataUsedForCorrelations()

            ' Restores the normal pointer before the summary and chart are shown.
            currentCursor = Cursors.Default
            Utilities.SetMicePointers(currentCursor)
            sw.Stop()
            ' The summary message, followed by any "Unable to evaluate" sentences gathered in
            ' LogMsg.
            EvvezoTaskDialog.EvvezoMsgBox("Evaluated " & WellsWithProductionDataCount.ToString & " correlation co-efficients in " & sw.Elapsed.TotalSeconds.ToString("G3") & " secs. See Session Log for further details. " & vbLf & LogMsg, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")

            ' The chart receives the completed collections and the three weighted means, with NaN
            ' for any level that had no usable pair.
            ShowPlot(EntityReservesCorrelationEstimatorsCollection, LowerGroupReservesCorrelationEstimatorsCollection, TopGroupReservesCorrelationEstimatorsCollection,
                     EntityReservesCorrelation, LowerGroupReservesCorrelation, TopGroupReservesCorrelation)

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Same three-level procedure as the reserves estimate, but it correlates
    ''' HistoricalLiquidRatesPerWell series and fills the rates boxes.
    ''' </summary>
    Private Sub EstimateRateCorrelationsButton_Click(sender As Object, e As EventArgs) Handles EstimateRateCorrelationsButton.Click

        Try

            ' Well-pair rate coefficients for the chart, filled concurrently by the loop below.
            Dim EntityRatesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)
            Dim WellsWithProductionDataCount As Integer

            Dim sw As New Stopwatch
            sw.Start()
            Dim currentCursor = Cursors.WaitCursor
            Utilities.SetMicePointers(currentCursor)

            'Evaluate historical production correlations for wells in the same reservoir ...

            Dim EntityRatesCorrelationEstimatorsTotal As Double = 0
            Dim EntityRatesCorrelationWeightedEstimatorsTotal As Double = 0
            Dim EntityRatesCorrelation As Double
            Dim historicalsCount As Integer
            Dim LogMsg As String = Nothing

            For Each res In m_Run.Reservoirs

                Dim resEntityRatesCorrelationEstimatorsTotal As Double = 0
                Dim resEntityRatesCorrelationWeightedEstimatorsTotal As Double = 0

                ' Runs in parallel over wells, as in the reserves estimate, with thread-safe
                ' updates to the per-reservoir sums and the shared count.
                Parallel.ForEach(res.WellSegments, Sub(xWell)

                                                       If xWell.HistoricalProductionExistsAtRunStart Then
                                                           For Each yWell In res.WellSegments
                                                               ' Each differently named pair is taken once, and
                                                               ' both wells need production at run start.
                                                               If yWell.Name < xWell.Name And yWell.HistoricalProductionExistsAtRunStart Then

                                                                   Dim CorrelationCalculator As New CorrelationEstimate
                                                                   ' Correlates liquid rates per well instead of EURs,
                                                                   ' each series against its own dates.
                                                                   CorrelationCalculator.CalculateFromTimeSeries(xWell.HistoricalProductionProfile.DatesArray, xWell.HistoricalLiquidRatesPerWell,
                                                                                                                 yWell.HistoricalProductionProfile.DatesArray, yWell.HistoricalLiquidRatesPerWell, True)

                                                                   If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                                                                       EntityRatesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                                                                       Utilities.IncrementDouble_ThreadSafe(resEntityRatesCorrelationEstimatorsTotal, CorrelationCalculator.Weight)
                                                                       Utilities.IncrementDouble_ThreadSafe(resEntityRatesCorrelationWeightedEstimatorsTotal, CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight)
                                                                       System.Threading.Interlocked.Increment(WellsWithProductionDataCount)
                                                                   End If
                                                               End If
                                                           Next
                                                       End If
                                                   End Sub)


                ' Reservoirs with no usable pair are skipped, as in the reserves estimate.
                If resEntityRatesCorrelationEstimatorsTotal > 0 Then
                    Dim correlationForThisres = resEntityRatesCorrelationWeightedEstimatorsTotal / resEntityRatesCorrelationEstimatorsTotal
                    ' The difference from the previous log entry's count gives this reservoir's
                    ' number of pairs.
                    Dim ThisResHistoricalsCount = WellsWithProductionDataCount - historicalsCount
                    historicalsCount = WellsWithProductionDataCount
                    Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutEntity = res, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & ThisResHistoricalsCount.ToString & ") for historical well rates = " & correlationForThisres.ToString("G4")}
                    EntityCorrLogEntry.WriteAndClear()
                    EntityRatesCorrelationEstimatorsTotal += resEntityRatesCorrelationEstimatorsTotal
                    EntityRatesCorrelationWeightedEstimatorsTotal += resEntityRatesCorrelationWeightedEstimatorsTotal
                End If
            Next


            EntityRatesCorrelationEstimatorsCollection.CompleteAdding()

            ' With no usable well pair, the entity rates box is left untouched and NaN goes to the
            ' chart.
            If EntityRatesCorrelationEstimatorsTotal > 0 Then
                EntityRatesCorrelation = EntityRatesCorrelationWeightedEstimatorsTotal / EntityRatesCorrelationEstimatorsTotal
                EntityRatesCorrelationTextBox.Text = EntityRatesCorrelation.ToString("F2")
            Else
                EntityRatesCorrelation = Double.NaN
                LogMsg += "Unable to evaluate historical rates correlation between wells in the same reservoir. "
            End If


            '   Now Loop through all pairs of reservoirs getting the weighted average correlation coefficient together with its weight
            Dim LowerGroupRatesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)

            Dim LowerGroupRatesCorrelationEstimatorsTotal As Double = 0
            Dim LowerGroupRatesCorrelationWeightedEstimatorsTotal As Double = 0
            Dim LowerGroupRatesCorrelation As Double

            For Each z In m_Run.HCFields

                Dim FieldRatesCorrelationEstimatorsTotal As Double = 0
                Dim FieldRatesCorrelationWeightedEstimatorsTotal As Double = 0

                ' Reservoir pairs within each field, in parallel; both reservoirs need historical
                ' data.
                Parallel.ForEach(z.Reservoirs, Sub(xRes)

                                                   If Not xRes.HistoricalProductionProfile.NoDataFound Then
                                                       For Each yRes In z.Reservoirs
                                                           If yRes.Name < xRes.Name And Not yRes.HistoricalProductionProfile.NoDataFound Then
                                                               Dim CorrelationCalculator = New CorrelationEstimate

                                                               ' Reservoir liquid rates per well, each against its
                                                               ' reservoir's dates.
                                                               CorrelationCalculator.CalculateFromTimeSeries(xRes.HistoricalProductionProfile.DatesArray, xRes.HistoricalLiquidRatesPerWell,
                                                                                                                 yRes.HistoricalProductionProfile.DatesArray, yRes.HistoricalLiquidRatesPerWell, True)

                                                               If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                                                                   LowerGroupRatesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                                                                   Utilities.IncrementDouble_ThreadSafe(FieldRatesCorrelationEstimatorsTotal, CorrelationCalculator.Weight)
                                                                   Utilities.IncrementDouble_ThreadSafe(FieldRatesCorrelationWeightedEstimatorsTotal, CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight)
                                                                   System.Threading.Interlocked.Increment(WellsWithProductionDataCount)
                                                               End If
                                                           End If
                                                       Next
                                                   End If
                                               End Sub)


                If FieldRatesCorrelationEstimatorsTotal > 0 Then
                    Dim correlationForThisField = FieldRatesCorrelationWeightedEstimatorsTotal / FieldRatesCorrelationEstimatorsTotal
                    Dim ThisFieldHistoricalsCount = WellsWithProductionDataCount - historicalsCount
                    historicalsCount = WellsWithProductionDataCount
                    Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutEntity = z, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & ThisFieldHistoricalsCount.ToString & ") for historical reservoir rates = " & correlationForThisField.ToString("G4")}
                    EntityCorrLogEntry.WriteAndClear()
                    LowerGroupRatesCorrelationEstimatorsTotal += FieldRatesCorrelationEstimatorsTotal
                    LowerGroupRatesCorrelationWeightedEstimatorsTotal += FieldRatesCorrelationWeightedEstimatorsTotal
                End If
            Next


            LowerGroupRatesCorrelationEstimatorsCollection.CompleteAdding()

            If LowerGroupRatesCorrelationEstimatorsTotal > 0 Then
                LowerGroupRatesCorrelation = LowerGroupRatesCorrelationWeightedEstimatorsTotal / LowerGroupRatesCorrelationEstimatorsTotal
                LowerGroupRatesCorrelationTextBox.Text = LowerGroupRatesCorrelation.ToString("F2")
            Else
                LowerGroupRatesCorrelation = Double.NaN
                LogMsg += "Unable to evaluate historical rates correlation between reservoirs in the same field. "
            End If


            Dim TopGroupRatesCorrelationEstimatorsCollection As New System.Collections.Concurrent.BlockingCollection(Of Double)

            Dim TopGroupRatesCorrelationEstimatorsTotal As Double = 0
            Dim TopGroupRatesCorrelationWeightedEstimatorsTotal As Double = 0
            Dim TopGroupRatesCorrelation As Double
            ' Field pairs across the run, computed sequentially.
            For Each xField In m_Run.HCFields
                If xField.HistoricalProductionProfile.NoDataFound Then Continue For
                For Each yField In m_Run.HCFields
                    If yField.Name < xField.Name And Not yField.HistoricalProductionProfile.NoDataFound Then
                        Dim CorrelationCalculator = New CorrelationEstimate
                        ' Field liquid rates per well, each against its field's dates.
                        CorrelationCalculator.CalculateFromTimeSeries(xField.HistoricalProductionProfile.DatesArray, xField.HistoricalLiquidRatesPerWell,
                                                                      yField.HistoricalProductionProfile.DatesArray, yField.HistoricalLiquidRatesPerWell, True)

                        If Not Double.IsNaN(CorrelationCalculator.CorrelationValue) Then
                            TopGroupRatesCorrelationEstimatorsCollection.Add(CorrelationCalculator.CorrelationValue)
                            TopGroupRatesCorrelationEstimatorsTotal += CorrelationCalculator.Weight
                            TopGroupRatesCorrelationWeightedEstimatorsTotal += CorrelationCalculator.CorrelationValue * CorrelationCalculator.Weight
                            WellsWithProductionDataCount += 1
                        End If
                    End If
                Next
            Next

            ' Closed before the chart reads it.
            TopGroupRatesCorrelationEstimatorsCollection.CompleteAdding()

            If TopGroupRatesCorrelationEstimatorsTotal > 0 Then
                ' The value logged here is the same weighted average that is assigned to
                ' TopGroupRatesCorrelation below.
                Dim correlationForThisField = TopGroupRatesCorrelationWeightedEstimatorsTotal / TopGroupRatesCorrelationEstimatorsTotal
                Dim ThisFieldHistoricalsCount = WellsWithProductionDataCount - historicalsCount
                historicalsCount = WellsWithProductionDataCount
                Dim EntityCorrLogEntry As New Utilities.LogEntry With {.AboutRun = m_Run, .EntryType = Utilities.LogEntry.EntryTypes.Information, .TextOfEntry = "Average correlation coefficient (of " & ThisFieldHistoricalsCount.ToString & ") for historical field rates = " & correlationForThisField.ToString("G4")}
                EntityCorrLogEntry.WriteAndClear()
                TopGroupRatesCorrelation = TopGroupRatesCorrelationWeightedEstimatorsTotal / TopGroupRatesCorrelationEstimatorsTotal
                ' Shown to two decimals; it reaches the model only when OK is pressed.
                TopGroupRatesCorrelationTextBox.Text = TopGroupRatesCorrelation.ToString("F2")
            Else
                TopGroupRatesCorrelation = Double.NaN
                LogMsg += "Unable to evaluate historical rates correlation between fields. "
            End If


            currentCursor = Cursors.Default
            Utilities.SetMicePointers(currentCursor)
            sw.Stop()
            ' The summary message, followed by any notes gathered in LogMsg.
            EvvezoTaskDialog.EvvezoMsgBox("Evaluated " & WellsWithProductionDataCount.ToString & " correlation co-efficients in " & sw.Elapsed.TotalSeconds.ToString("G3") & " secs. See Session Log for further details. " & vbLf & LogMsg, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")

            ShowPlot(EntityRatesCorrelationEstimatorsCollection, LowerGroupRatesCorrelationEstimatorsCollection, TopGroupRatesCorrelationEstimatorsCollection,
                     EntityRatesCorrelation, LowerGroupRatesCorrelation, TopGroupRatesCorrelation)

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' Shows the three coefficient collections and their weighted means in a CorrelationChart.
    ''' </summary>
    Private Sub ShowPlot(wellCollection As IEnumerable(Of Double), resCollection As IEnumerable(Of Double), fieldCollection As IEnumerable(Of Double), wellsMean As Double, resMean As Double, fieldsMean As Double)

        ' Using disposes the chart as soon as ShowDialog returns.
        Using CorrelationsDialog As New CorrelationChart(wellCollection, resCollection, fieldCollection, wellsMean, resMean, fieldsMean)
            ' Modal: the estimate handler does not finish until the chart is closed, and by then
            ' the text boxes already hold the new values.
            CorrelationsDialog.ShowDialog()
        End Using


    End Sub

End Class
