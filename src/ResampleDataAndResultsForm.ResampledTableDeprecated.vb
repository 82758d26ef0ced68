' Builds one export table for a production profile. It samples the profile's cumulative, capacity,
' pressure and composition functions at a list of dates, converts them to the chosen units, and
' derives a rate for each interval between neighbouring dates. Dates before the profile's own data
' are taken from a separately loaded historical profile, or set to zero when there is none, and
' the interval that crosses over is blended from both. Rates are written to the earlier row of
' each pair, so each pass needs the current row's cumulatives first. Afterwards columns get unit
' labels, one date column is kept, the table may be transposed, and run, entity and optional well
' columns are added.
Imports FUTURE.Utilities

Partial Public Class ResampleDataAndResultsForm
  Inherits FutureBaseModalForm

#Region "Deprecated - to be removed when user-friendly results up and running"
  ''' <summary>
  '''Fn to allow sampling of cumulative, capacity and composition data to corresponding user-selected sampling times
  ''' </summary>
  ''' <remarks>Sets cumulatives before the first data point to zero.</remarks>
  Private Function GetResampledTable_DEPRECATED(sourceProfile As DatabaseProductionProfile, samplingDatesArray() As Date, xUnitSystem As UnitsLabel, OilExpMult As Integer, GasExpMult As Integer, WaterExpMult As Integer, dateColumnAsOADate As Boolean, transposeTable As Boolean) As DataTable

    Dim maxIndex As Integer
    Dim aDate As Double
    Dim priorDate, dateTimeAsOF, lastHistoricalDate As Date
    ' Unit factors for stored cumulatives. The same factors also scale rates and capacities, whose
    ' labels differ only by the per-day unit.
    Dim oilCumulativeConversionFactor, waterCumulativeConversionFactor, totalGasCumulativeConversionFactor, referencePressure As Double
    Dim oilRateUnitString, totalGasRateUnitString, waterRateUnitString, oilCumulativeUnitString, totalGasCumulativeUnitString As String
    Dim waterCumulativeUnitString, cellPressureUnitString As String
    ' Power and greenhouse-gas values pass through unscaled: both multipliers stay 1.0 on every
    ' path, and the fixed labels below carry their units.
    Dim powerMultiplier As Double = 1.0
    Dim ghgMultiplier As Double = 1.0
    Dim powerSuppliedRateUnitString As String = "kW"
    Dim CO2gmRateUnitString As String = "tonne CO₂e/day"
    Dim CSGcumulativeUnitString As String = "kW-day"
    Dim CO2gmRateCumulativeUnitString As String = "tonne CO₂e"
    ' Despite the name this holds Date values; ToOADate is applied per row when the table is
    ' filled.
    Dim datesArrayOADate() As Date
    Dim historicalProfile As DatabaseProductionProfile = Nothing
    Dim sourceProfileFirstOADate As Double
    ' By the end of the loop, plateauIndex is the last row dated before the source profile starts,
    ' or -999 if there is none. firstHistoricalProfileRowIndex is the last row that had no profile
    ' and was zero-filled, or -1. Both are updated inside the loop and read by later passes, so at
    ' any pass they describe only the rows seen so far.
    Dim plateauIndex, firstHistoricalProfileRowIndex As Integer
    Dim profileForCumulatives As DatabaseProductionProfile
    Dim cumulativesAsXYfnsOfTime, capacitiesAsXYfnsOfTime As SetOfCumulativesOrRatesAsXYFns
    Dim compositionsAsXYfnsOfTime As CompositionAsXYFns
    Dim dateDifferenceInDays, productionDaysBeforeLastEntry, productionDaysAfterLastEntry As Double
    Dim daysBeforeFirstHistorical, dateDifference, sourceAverageRateBefore, historicalAverageRateBefore As Double
    Dim propertyName, categoryName, fieldName, reservoirName, nodeName, projectName, projectGroupName As String
    Dim startDate As Date

    ' The choice follows the form's m_UnitSystem. Metric output converts barrels to cubic metres
    ' (0.158987) and psi to bar (0.06894757), and uses 28.31657936 for gas where field output uses
    ' 10^3. Each ExpMult divides by a power of ten that unitPrefix shows in the label. Example:
    ' OilExpMult = 3 and a stored oil cumulative of 2,000,000 give 0.158987 × 10^-3 × 2,000,000 =
    ' 317.974 in the prefixed sm³ unit.
    If m_UnitSystem.IsMetric Then
      oilCumulativeConversionFactor = 0.158987 * Math.Pow(10, -OilExpMult)
      waterCumulativeConversionFactor = 0.158987 * Math.Pow(10, -WaterExpMult)
      totalGasCumulativeConversionFactor = 28.31657936 * Math.Pow(10, -GasExpMult)
      referencePressure = 0.06894757

      ' Each label starts with the prefix unitPrefix builds from the same exponent used in the
      ' factor; its second argument is True only for gas.
      oilRateUnitString = unitPrefix(OilExpMult, False) & "sm³/day"
      totalGasRateUnitString = unitPrefix(GasExpMult, True) & "sm³/day"
      waterRateUnitString = unitPrefix(WaterExpMult, False) & "sm³/day"

      oilCumulativeUnitString = unitPrefix(OilExpMult, False) & "sm³"
      totalGasCumulativeUnitString = unitPrefix(GasExpMult, True) & "sm³"
      waterCumulativeUnitString = unitPrefix(WaterExpMult, False) & "sm³"

      cellPressureUnitString = "bara"
    Else
      ' Field units scale oil and water only by the power of ten. Gas gets an extra 10^3, so
      ' GasExpMult = 3 leaves gas values unchanged, and pressures keep a factor of 1.0.
      oilCumulativeConversionFactor = Math.Pow(10, -OilExpMult)
      waterCumulativeConversionFactor = Math.Pow(10, -WaterExpMult)
      totalGasCumulativeConversionFactor = Math.Pow(10, -GasExpMult + 3)
      referencePressure = 1.0

      oilRateUnitString = unitPrefix(OilExpMult, False) & "stb/day"
      totalGasRateUnitString = unitPrefix(GasExpMult, True) & "scf/day"
      waterRateUnitString = unitPrefix(WaterExpMult, False) & "stb/day"

      oilCumulativeUnitString = unitPrefix(OilExpMult, False) & "stb"
      totalGasCumulativeUnitString = unitPrefix(GasExpMult, True) & "scf"
      waterCumulativeUnitString = unitPrefix(WaterExpMult, False) & "stb"

      cellPressureUnitString = "psia"
    End If

    ' The table is named after the entity and its run. Columns get short internal names so the
    ' sampling code can look them up. They are renamed to unit-labelled headings only after every
    ' value is written, because each Item lookup below uses the short names.
    Dim resampledTable As New DataTable(sourceProfile.EntityName & " (" & sourceProfile.ParentRunName & ")")
    With resampledTable.Columns
      .Add("Date", GetType(Date))
      .Add("OADate", GetType(Double))
      .Add("OilRate", GetType(Double))
      .Add("CondensateRate", GetType(Double))
      .Add("TotalGasRate", GetType(Double))
      .Add("ProducedGasRate", GetType(Double))
      .Add("SolutionGasRate", GetType(Double))
      .Add("WaterRate", GetType(Double))
      .Add("LiftGasRate", GetType(Double))
      .Add("GasInjectionRate", GetType(Double))
      .Add("WaterInjectionRate", GetType(Double))
      .Add("UptimeFraction", GetType(Double))
      .Add("ActiveWells", GetType(Double))
      .Add("OilCumulative", GetType(Double))
      .Add("CondensateCumulative", GetType(Double))
      .Add("TotalGasCumulative", GetType(Double))
      .Add("ProducedGasCumulative", GetType(Double))
      .Add("SolutionGasCumulative", GetType(Double))
      .Add("WaterCumulative", GetType(Double))
      .Add("LiftGasCumulative", GetType(Double))
      .Add("GasInjectionCumulative", GetType(Double))
      .Add("WaterInjectionCumulative", GetType(Double))
      .Add("ProductionDaysCumulative", GetType(Double))
      .Add("AbandonedWells", GetType(Double))
      .Add("FlowingWells", GetType(Double))
      .Add("ProducingWells", GetType(Double))
      .Add("InjectingWells", GetType(Double))
      .Add("ShutInWells", GetType(Double))
      .Add("OilCapacity", GetType(Double))
      .Add("TotalGasCapacity", GetType(Double))
      .Add("ProducedGasCapacity", GetType(Double))
      .Add("WaterCapacity", GetType(Double))
      .Add("LiquidCapacity", GetType(Double))
      .Add("LiftGasCapacity", GetType(Double))
      .Add("GasInjectionCapacity", GetType(Double))
      .Add("WaterInjectionCapacity", GetType(Double))
      .Add("ManifoldPressure", GetType(Double))
      .Add("PipeEndPressure", GetType(Double))
      .Add("LocalReservoirPressure", GetType(Double))
      .Add("GasSpecificGravity", GetType(Double))
      ' C1 to C7 columns. They are filled by index from the composition functions, and C7 is later
      ' labelled as C7+.
      For dummyInteger As Integer = 1 To 7
        .Add("C" & dummyInteger.ToString, GetType(Double))
      Next
      .Add("CO2", GetType(Double))
      .Add("N2", GetType(Double))
      .Add("H2S", GetType(Double))
      .Add("Other", GetType(Double))
      .Add("OilSpecificGravity", GetType(Double))
      .Add("PowerSuppliedRate", GetType(Double))
      .Add("PowerUsedRate", GetType(Double))
      .Add("PowerGeneratedRate", GetType(Double))
      .Add("GHGRate", GetType(Double))
      .Add("PowerSuppliedCumulative", GetType(Double))
      .Add("PowerUsedCumulative", GetType(Double))
      .Add("PowerGeneratedCumulative", GetType(Double))
      .Add("GHGCumulative", GetType(Double))
      .Add("PowerSuppliedCapacity", GetType(Double))
      .Add("PowerUsedCapacity", GetType(Double))
      .Add("PowerGeneratedCapacity", GetType(Double))
      .Add("GHGCapacity", GetType(Double))
    End With

    ' Without resampling, or when no sampling dates are given, rows follow the source profile's
    ' own dates. The chosen array keeps its order. Rates are taken between neighbouring rows, so
    ' only ascending dates give positive interval lengths.
    If Me.NoResamplingOption.Checked Or (samplingDatesArray Is Nothing) Then
      datesArrayOADate = sourceProfile.DatesArray
    Else
      datesArrayOADate = samplingDatesArray
    End If
    ' An empty array has an upper bound of -1, so no rows are created and the row loops below do
    ' not run.
    maxIndex = datesArrayOADate.GetUpperBound(0)

    ' Only the two date columns are set here, and every other column stays DBNull until the
    ' sampling loop writes it. Some are never written: capacities, pressures and composition on
    ' zero-filled rows, and the rates and uptime of the last row.
    For rowIndex As Integer = 0 To maxIndex
      Dim newRow As DataRow = resampledTable.NewRow
      newRow("Date") = datesArrayOADate(rowIndex)
      newRow("OADate") = datesArrayOADate(rowIndex).ToOADate
      resampledTable.Rows.Add(newRow)
    Next

    ' A historical profile is looked up only when the user asks for historicals. Otherwise
    ' historicalProfile stays Nothing and every row before the source data is zero-filled.
    If Me.UseHistoricalsCheckBox.Checked Then

      ' A cached copy is looked up by the grandparent run's ID and the entity name. If the run has
      ' no grandparent, or nothing is cached, a new profile is built from the parent run's
      ' HistoricalSpectre and the entity's well membership.
      If sourceProfile.ParentRun.ParentRun IsNot Nothing Then
        historicalProfile = FutureApp.GetHistoricalProfileFromMemory(sourceProfile.ParentRun.ParentRun.ID, sourceProfile.EntityName)
      End If

      If historicalProfile Is Nothing Then
        'retrieve and pre-process historical profile
        historicalProfile = New DatabaseProductionProfile(sourceProfile.ParentRun.HistoricalSpectre, sourceProfile.ParentRun.WellMembership(sourceProfile.EntityName))
      End If

      ' A historical profile with no data is treated the same as none, so the later Nothing checks
      ' are the only test for usable history.
      If historicalProfile.NoDataFound Then
        historicalProfile = Nothing
      End If

    End If
    ' The starting values stand for "no such row yet". With -1, rowIndex - 1 >
    ' firstHistoricalProfileRowIndex holds from row 1 on. With -999, rowIndex - 1 > plateauIndex
    ' always holds and rowIndex = plateauIndex + 1 never does, until a pre-source row is seen.
    firstHistoricalProfileRowIndex = -1
    plateauIndex = -999
    ' The source profile's first cumulative date is the switch point. Rows on or after it sample
    ' the source profile; rows before it sample the historical profile.
    sourceProfileFirstOADate = sourceProfile.CumulativesAsXYfnsOfTime.OADate.xLowerbound
    ' Each pass writes point values for the current row: cumulatives, well counts, capacities,
    ' pressures and composition. It then writes interval values for the previous row: rates and
    ' uptime. Because of this one-row lag the last row never gets rates, and a single-date table
    ' gets none at all.
    For rowIndex As Integer = 0 To resampledTable.Rows.Count - 1
      aDate = CDbl(resampledTable.Rows(rowIndex).Item("OADate"))
      ' Every row before the switch moves plateauIndex forward, and historicalProfile may be
      ' Nothing there, which sends the row to the zero-fill path. Example: OA dates 100, 130, 160
      ' and 190 with the source starting at 160. Rows 0 and 1 use history, plateauIndex ends at 1,
      ' and rows 2 and 3 use the source profile.
      If aDate >= sourceProfileFirstOADate Then
        profileForCumulatives = sourceProfile
      Else
        profileForCumulatives = historicalProfile
        plateauIndex = rowIndex
      End If

      ' No profile covers this date. That happens only before the switch when there is no usable
      ' history. Cumulatives are set to zero so the next row's rate step has a defined start. The
      ' index is recorded so that step can tell zero-filled rows apart.
      If profileForCumulatives Is Nothing Then

        resampledTable.Rows(rowIndex).Item("ActiveWells") = 0.0
        resampledTable.Rows(rowIndex).Item("OilCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("CondensateCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("TotalGasCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("ProducedGasCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("SolutionGasCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("WaterCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("LiftGasCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("GasInjectionCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("WaterInjectionCumulative") = 0.0
        resampledTable.Rows(rowIndex).Item("ProductionDaysCumulative") = 0.0
        firstHistoricalProfileRowIndex = rowIndex

      Else

        cumulativesAsXYfnsOfTime = profileForCumulatives.CumulativesAsXYfnsOfTime

        With cumulativesAsXYfnsOfTime
          ' Well counts are sampled only up to the profile's last date. After it, ActiveWells is
          ' forced to 0 and the other well-count columns stay DBNull.
          If aDate <= .OADate.xUpperBound Then
            resampledTable.Rows(rowIndex).Item("ActiveWells") = .ActiveWells.f_Linear(aDate, True, True, 0.0)
            resampledTable.Rows(rowIndex).Item("AbandonedWells") = .AbandonedWells.f_Linear(aDate, True, True, 0.0)
            resampledTable.Rows(rowIndex).Item("FlowingWells") = .FlowingWells.f_Linear(aDate, True, True, 0.0)
            resampledTable.Rows(rowIndex).Item("ProducingWells") = .ProducingWells.f_Linear(aDate, True, True, 0.0)
            resampledTable.Rows(rowIndex).Item("InjectingWells") = .InjectingWells.f_Linear(aDate, True, True, 0.0)
            resampledTable.Rows(rowIndex).Item("ShutInWells") = .ShutInWells.f_Linear(aDate, True, True, 0.0)
          Else
            resampledTable.Rows(rowIndex).Item("ActiveWells") = 0.0
          End If
          ' Each fluid cumulative is interpolated at the row date and multiplied by its unit
          ' factor. These calls pass False as the second argument and Double.NaN as the last,
          ' unlike the well-count calls, and a NaN result stays NaN after scaling.
          resampledTable.Rows(rowIndex).Item("OilCumulative") = oilCumulativeConversionFactor * .Oil.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("CondensateCumulative") = oilCumulativeConversionFactor * .Condensate.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("TotalGasCumulative") = totalGasCumulativeConversionFactor * .TotalGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("ProducedGasCumulative") = totalGasCumulativeConversionFactor * .ProducedGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("SolutionGasCumulative") = totalGasCumulativeConversionFactor * .SolutionGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("WaterCumulative") = waterCumulativeConversionFactor * .Water.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("LiftGasCumulative") = totalGasCumulativeConversionFactor * .LiftGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("GasInjectionCumulative") = totalGasCumulativeConversionFactor * .InjectionGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("WaterInjectionCumulative") = waterCumulativeConversionFactor * .InjectionWater.f_Linear(aDate, False, True, Double.NaN)
          ' Operating days are stored unscaled; the rate step turns their differences into uptime
          ' fractions.
          resampledTable.Rows(rowIndex).Item("ProductionDaysCumulative") = .OperatingDays.f_Linear(aDate, False, True, Double.NaN)
          ' Power and GHG cumulatives pass True as the second argument, like the well counts, and
          ' not False like the fluid cumulatives.
          resampledTable.Rows(rowIndex).Item("PowerSuppliedCumulative") = powerMultiplier * .PowerSupplied.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PowerUsedCumulative") = powerMultiplier * .PowerUsed.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PowerGeneratedCumulative") = powerMultiplier * .PowerGenerated.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("GHGCumulative") = ghgMultiplier * .GHG.f_Linear(aDate, True, True, Double.NaN)
        End With
      End If
      ' Rates come from cumulative differences when the current row has no profile, or when its
      ' profile is flagged to derive rates that way. Otherwise the time-averaging branch below is
      ' used. Both branches fill the previous row, so this step must follow the cumulative writes
      ' above.
      If (profileForCumulatives Is Nothing) OrElse profileForCumulatives.RatesCalculatedFromCumulatives Then
        If rowIndex > 0 Then
          ' The interval length in days between the two rows. Duplicate neighbouring dates make it
          ' zero, and Double division then gives Infinity or NaN rather than an exception.
          dateDifferenceInDays = CDbl(resampledTable.Rows(rowIndex).Item("OADate")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("OADate"))
          ' Three cases, chosen by where the previous row sits relative to the last zero-filled
          ' row. If it comes after, each rate is a plain difference of the two rows' cumulatives.
          ' If it is that row, the start value comes from the source profile instead of the zero.
          ' If it comes before, all rates are zero. Example: OilCumulative 1,200 on this row and
          ' 900 on the previous row, 30 days apart, give OilRate 10 on the previous row.
          If rowIndex - 1 > firstHistoricalProfileRowIndex Then
            resampledTable.Rows(rowIndex - 1).Item("OilRate") = (CDbl(resampledTable.Rows(rowIndex).Item("OilCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("OilCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("CondensateRate") = (CDbl(resampledTable.Rows(rowIndex).Item("CondensateCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("CondensateCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("TotalGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("TotalGasCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("TotalGasCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("ProducedGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("ProducedGasCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("ProducedGasCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("SolutionGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("SolutionGasCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("SolutionGasCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("WaterRate") = (CDbl(resampledTable.Rows(rowIndex).Item("WaterCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("WaterCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("LiftGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("LiftGasCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("LiftGasCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("GasInjectionRate") = (CDbl(resampledTable.Rows(rowIndex).Item("GasInjectionCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("GasInjectionCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("WaterInjectionRate") = (CDbl(resampledTable.Rows(rowIndex).Item("WaterInjectionCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("WaterInjectionCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerSuppliedCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("PowerUsedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerUsedCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerUsedCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerGeneratedCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedCumulative"))) / dateDifferenceInDays
            resampledTable.Rows(rowIndex - 1).Item("GHGRate") = (CDbl(resampledTable.Rows(rowIndex).Item("GHGCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("GHGCumulative"))) / dateDifferenceInDays
            ' At the first row on or after the switch, uptime for the crossing interval is built
            ' from two parts. The first is historical operating days from the previous row up to
            ' the switch. The second is source operating days from the switch to the current row.
            ' Their sum is divided by the whole interval. Example: 6 historical days plus 12
            ' source days over 30 days give 0.6. Only uptime is split this way; the rates above
            ' use the plain difference.
            If (rowIndex = plateauIndex + 1) And (historicalProfile IsNot Nothing) Then
              'this bit deals with month where oil comes back on
              productionDaysAfterLastEntry = historicalProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(sourceProfileFirstOADate, False, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("ProductionDaysCumulative"))
              productionDaysBeforeLastEntry = CDbl(resampledTable.Rows(rowIndex).Item("ProductionDaysCumulative")) - sourceProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(sourceProfileFirstOADate, False, True, Double.NaN)
              resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = (productionDaysAfterLastEntry + productionDaysBeforeLastEntry) / dateDifferenceInDays
            Else
              ' Elsewhere uptime is the operating-day difference over the interval length; for
              ' example, 27 operating days in a 30-day interval give 0.9.
              resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = (CDbl(resampledTable.Rows(rowIndex).Item("ProductionDaysCumulative")) - CDbl(resampledTable.Rows(rowIndex - 1).Item("ProductionDaysCumulative"))) / dateDifferenceInDays
            End If
          ElseIf rowIndex - 1 = firstHistoricalProfileRowIndex Then

            ' The previous row was zero-filled, so the start of each difference is the source
            ' profile's cumulative at its first date, scaled by the same unit factor. These
            ' lookups pass True as the second argument, unlike the row cumulatives. Example: a
            ' current oil cumulative of 1,500, a source start value of 1,000 and 50 days give
            ' OilRate 10.
            With sourceProfile.CumulativesAsXYfnsOfTime
              resampledTable.Rows(rowIndex - 1).Item("OilRate") = (CDbl(resampledTable.Rows(rowIndex).Item("OilCumulative")) - oilCumulativeConversionFactor * .Oil.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("CondensateRate") = (CDbl(resampledTable.Rows(rowIndex).Item("CondensateCumulative")) - oilCumulativeConversionFactor * .Condensate.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("TotalGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("TotalGasCumulative")) - totalGasCumulativeConversionFactor * .TotalGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("ProducedGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("ProducedGasCumulative")) - totalGasCumulativeConversionFactor * .ProducedGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("SolutionGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("SolutionGasCumulative")) - totalGasCumulativeConversionFactor * .SolutionGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("WaterRate") = (CDbl(resampledTable.Rows(rowIndex).Item("WaterCumulative")) - waterCumulativeConversionFactor * .Water.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("LiftGasRate") = (CDbl(resampledTable.Rows(rowIndex).Item("LiftGasCumulative")) - totalGasCumulativeConversionFactor * .LiftGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("GasInjectionRate") = (CDbl(resampledTable.Rows(rowIndex).Item("GasInjectionCumulative")) - totalGasCumulativeConversionFactor * .InjectionGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("WaterInjectionRate") = (CDbl(resampledTable.Rows(rowIndex).Item("WaterInjectionCumulative")) - waterCumulativeConversionFactor * .InjectionWater.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = (CDbl(resampledTable.Rows(rowIndex).Item("ProductionDaysCumulative")) - .OperatingDays.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerSuppliedCumulative")) - powerMultiplier * .PowerSupplied.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("PowerUsedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerUsedCumulative")) - powerMultiplier * .PowerUsed.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedRate") = (CDbl(resampledTable.Rows(rowIndex).Item("PowerGeneratedCumulative")) - powerMultiplier * .PowerGenerated.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
              resampledTable.Rows(rowIndex - 1).Item("GHGRate") = (CDbl(resampledTable.Rows(rowIndex).Item("GHGCumulative")) - ghgMultiplier * .GHG.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN)) / dateDifferenceInDays
            End With

          Else
            ' Reached only when the current row is itself zero-filled, since
            ' firstHistoricalProfileRowIndex was just set to rowIndex. The previous row is then
            ' zero-filled too, so all its rates and uptime are zero.
            resampledTable.Rows(rowIndex - 1).Item("OilRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("CondensateRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("TotalGasRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("ProducedGasRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("SolutionGasRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("WaterRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("LiftGasRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("GasInjectionRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("WaterInjectionRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("PowerUsedRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedRate") = 0.0
            resampledTable.Rows(rowIndex - 1).Item("GHGRate") = 0.0
          End If
        End If

      ElseIf rowIndex > 0 Then 'calculate rates based on average rate over interval by time-averaging
        ' This is the time-averaging branch. The profile supplies average calendar-day rates
        ' between the previous and current dates, so no cumulative differences are needed. Row 0
        ' is skipped; its rates are written when row 1 is processed.
        dateTimeAsOF = Date.FromOADate(aDate)
        priorDate = Date.FromOADate(CDbl(resampledTable.Rows(rowIndex - 1).Item("OADate")))
        ' If the previous row comes after the last pre-source row, or there is no history, the
        ' whole interval is averaged on the current row's profile. Otherwise the blended formula
        ' below is used. plateauIndex is advanced before this test on pre-source rows, so
        ' intervals wholly before the switch also reach the blend whenever the historical profile
        ' is not flagged to derive rates from cumulatives.
        If (rowIndex - 1 > plateauIndex) Or (historicalProfile Is Nothing) Then
          With profileForCumulatives
            resampledTable.Rows(rowIndex - 1).Item("OilRate") = oilCumulativeConversionFactor * .Oil.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("CondensateRate") = oilCumulativeConversionFactor * .Condensate.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("TotalGasRate") = totalGasCumulativeConversionFactor * .TotalGas.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("ProducedGasRate") = totalGasCumulativeConversionFactor * .ProdGas.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("SolutionGasRate") = totalGasCumulativeConversionFactor * .SolutionGas.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("WaterRate") = waterCumulativeConversionFactor * .Water.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("LiftGasRate") = totalGasCumulativeConversionFactor * .LiftGas.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("GasInjectionRate") = totalGasCumulativeConversionFactor * .InjectionGas.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("WaterInjectionRate") = waterCumulativeConversionFactor * .InjectionWater.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            ' Uptime comes from the profile's own averaging over the same dates, not from
            ' operating-day cumulatives.
            resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = .AverageUptimeFractionInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedRate") = powerMultiplier * .PowerSupplied.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("PowerUsedRate") = powerMultiplier * .PowerUsed.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedRate") = powerMultiplier * .PowerGenerated.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
            resampledTable.Rows(rowIndex - 1).Item("GHGRate") = ghgMultiplier * .GHG.AverageCalDayRateInDateRange(priorDate, dateTimeAsOF)
          End With
        Else
          ' The blended rate has two parts. The first runs from the previous row to the switch:
          ' the historical cumulative at the switch minus the previous row's cumulative. The
          ' second runs from the switch to the current date: its day count times the current
          ' profile's average rate over it. Their sum divided by the whole interval is the rate.
          ' Example: previous row at day 0, switch at day 10, current row at day 30. A historical
          ' cumulative of 500 at the switch minus 300 on the previous row gives 200, 15/day over
          ' 20 days gives 300, and 500 / 30 ≈ 16.7.
          lastHistoricalDate = Date.FromOADate(sourceProfileFirstOADate)
          daysBeforeFirstHistorical = (dateTimeAsOF - lastHistoricalDate).TotalDays
          dateDifference = (dateTimeAsOF - priorDate).TotalDays

          ' The previous row's stored cumulative is already unit-converted, so only the historical
          ' value at the switch is multiplied by the factor here.
          sourceAverageRateBefore = oilCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.Oil.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("OilCumulative"))
          ' The second part uses profileForCumulatives, which is the source profile whenever the
          ' current row is on or after the switch.
          historicalAverageRateBefore = oilCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.Oil.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("OilRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = oilCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.Condensate.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("CondensateCumulative"))
          historicalAverageRateBefore = oilCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.Condensate.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("CondensateRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = totalGasCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.TotalGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("TotalGasCumulative"))
          historicalAverageRateBefore = totalGasCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.TotalGas.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("TotalGasRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = totalGasCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.ProducedGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("ProducedGasCumulative"))
          historicalAverageRateBefore = totalGasCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.ProdGas.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("ProducedGasRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = totalGasCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.SolutionGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("SolutionGasCumulative"))
          historicalAverageRateBefore = totalGasCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.SolutionGas.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("SolutionGasRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = waterCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.Water.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("WaterCumulative"))
          historicalAverageRateBefore = waterCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.Water.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("WaterRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = totalGasCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.LiftGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("LiftGasCumulative"))
          historicalAverageRateBefore = totalGasCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.LiftGas.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("LIftGasRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = totalGasCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.InjectionGas.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("GasInjectionCumulative"))
          historicalAverageRateBefore = totalGasCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.InjectionGas.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("GasInjectionRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = waterCumulativeConversionFactor * historicalProfile.CumulativesAsXYfnsOfTime.InjectionWater.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("WaterInjectionCumulative"))
          historicalAverageRateBefore = waterCumulativeConversionFactor * daysBeforeFirstHistorical * profileForCumulatives.InjectionWater.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("WaterInjectionRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          ' Uptime follows the same split with operating days in place of volume. Historical
          ' operating days up to the switch are added to the average uptime fraction times the
          ' days after it, then divided by the interval.
          sourceAverageRateBefore = historicalProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("ProductionDaysCumulative"))
          historicalAverageRateBefore = daysBeforeFirstHistorical * profileForCumulatives.AverageUptimeFractionInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("UptimeFraction") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          ' Power and GHG intervals are blended the same way, scaled by their multipliers of 1.0.
          sourceAverageRateBefore = powerMultiplier * historicalProfile.CumulativesAsXYfnsOfTime.PowerSupplied.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedCumulative"))
          historicalAverageRateBefore = powerMultiplier * daysBeforeFirstHistorical * profileForCumulatives.PowerSupplied.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("PowerSuppliedRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = powerMultiplier * historicalProfile.CumulativesAsXYfnsOfTime.PowerUsed.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerUsedCumulative"))
          historicalAverageRateBefore = powerMultiplier * daysBeforeFirstHistorical * profileForCumulatives.PowerUsed.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("PowerUsedRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = powerMultiplier * historicalProfile.CumulativesAsXYfnsOfTime.PowerGenerated.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedCumulative"))
          historicalAverageRateBefore = powerMultiplier * daysBeforeFirstHistorical * profileForCumulatives.PowerGenerated.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("PowerGeneratedRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

          sourceAverageRateBefore = ghgMultiplier * historicalProfile.CumulativesAsXYfnsOfTime.GHG.f_Linear(sourceProfileFirstOADate, True, True, Double.NaN) - CDbl(resampledTable.Rows(rowIndex - 1).Item("GHGCumulative"))
          historicalAverageRateBefore = ghgMultiplier * daysBeforeFirstHistorical * profileForCumulatives.GHG.AverageCalDayRateInDateRange(lastHistoricalDate, dateTimeAsOF)
          resampledTable.Rows(rowIndex - 1).Item("GHGRate") = (sourceAverageRateBefore + historicalAverageRateBefore) / dateDifference

        End If

      End If
      ' Values that need a profile are written only when one covers the date; zero-filled rows
      ' keep DBNull for capacities, pressures and composition.
      If profileForCumulatives IsNot Nothing Then
        ' Capacities are sampled at the row date and scaled by the same factors as cumulatives,
        ' though their headings later use rate units. Liquid capacity uses the water factor.
        capacitiesAsXYfnsOfTime = profileForCumulatives.CapacitiesAsXYfnsOfTime
        With capacitiesAsXYfnsOfTime
          resampledTable.Rows(rowIndex).Item("OilCapacity") = oilCumulativeConversionFactor * .Oil.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("TotalGasCapacity") = totalGasCumulativeConversionFactor * .TotalGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("ProducedGasCapacity") = totalGasCumulativeConversionFactor * .ProducedGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("WaterCapacity") = waterCumulativeConversionFactor * .Water.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("LiquidCapacity") = waterCumulativeConversionFactor * .Liquid.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("LiftGasCapacity") = totalGasCumulativeConversionFactor * .LiftGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("GasInjectionCapacity") = totalGasCumulativeConversionFactor * .InjectionGas.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("WaterInjectionCapacity") = waterCumulativeConversionFactor * .InjectionWater.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PowerSuppliedCapacity") = powerMultiplier * .PowerSupplied.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PowerUsedCapacity") = powerMultiplier * .PowerUsed.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PowerGeneratedCapacity") = powerMultiplier * .PowerGenerated.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("GHGCapacity") = ghgMultiplier * .GHG.f_Linear(aDate, False, True, Double.NaN)
        End With

        ' Pressures come from the cumulative function set and are multiplied by referencePressure.
        ' Field output is therefore left unchanged, and metric output goes from psi to bar.
        cumulativesAsXYfnsOfTime = profileForCumulatives.CumulativesAsXYfnsOfTime
        With cumulativesAsXYfnsOfTime
          resampledTable.Rows(rowIndex).Item("ManifoldPressure") = referencePressure * .ReservoirOrInPressure.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("PipeEndPressure") = referencePressure * .OutPressure.f_Linear(aDate, False, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("LocalReservoirPressure") = referencePressure * .LocalReservoirPressure.f_Linear(aDate, False, True, Double.NaN)
        End With

        ' Composition is optional for each profile; when it is missing or has no data, these
        ' columns stay DBNull for the row.
        If (profileForCumulatives.Composition IsNot Nothing) AndAlso (Not profileForCumulatives.Composition.NoDataFound) Then
          compositionsAsXYfnsOfTime = profileForCumulatives.Composition.CumulativesAsXYfnsOfTime
          resampledTable.Rows(rowIndex).Item("GasSpecificGravity") = compositionsAsXYfnsOfTime.Gas_SpecificGravity.f_Linear(aDate, True, True, Double.NaN)
          ' Component functions are read through the composition set's default indexer, using the
          ' same numbers 1 to 7 as the column names.
          For C1colInd As Integer = 1 To 7
            resampledTable.Rows(rowIndex).Item("C" & C1colInd.ToString) = compositionsAsXYfnsOfTime(C1colInd).f_Linear(aDate, True, True, Double.NaN)
          Next
          resampledTable.Rows(rowIndex).Item("CO2") = compositionsAsXYfnsOfTime.Gas_CO2.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("N2") = compositionsAsXYfnsOfTime.Gas_N2.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("H2S") = compositionsAsXYfnsOfTime.Gas_H2Sppm.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("Other") = compositionsAsXYfnsOfTime.Gas_Other.f_Linear(aDate, True, True, Double.NaN)
          resampledTable.Rows(rowIndex).Item("OilSpecificGravity") = compositionsAsXYfnsOfTime.Oil_SpecificGravity.f_Linear(aDate, True, True, Double.NaN)
        End If
      End If
    Next
    ' Renaming comes only after sampling, because the loop above looks up columns by their short
    ' names. Capacity headings reuse the rate unit strings. H2S is labelled in ppm while the other
    ' gas components are mole fractions.
    With resampledTable
      .Columns.Item("OilRate").ColumnName = "Oil Rate (" & oilRateUnitString & ")"
      .Columns.Item("CondensateRate").ColumnName = "Condensate (part of oil) Rate (" & oilRateUnitString & ")"
      .Columns.Item("TotalGasRate").ColumnName = "Total Gas Rate (" & totalGasRateUnitString & ")"
      .Columns.Item("ProducedGasRate").ColumnName = "Produced Gas Rate (" & totalGasRateUnitString & ")"
      .Columns.Item("SolutionGasRate").ColumnName = "Solution Gas Rate (" & totalGasRateUnitString & ")"
      .Columns.Item("WaterRate").ColumnName = "Water Rate (" & waterRateUnitString & ")"
      .Columns.Item("LiftGasRate").ColumnName = "Lift Gas Rate (" & totalGasRateUnitString & ")"
      .Columns.Item("GasInjectionRate").ColumnName = "Gas Injection Rate (" & totalGasRateUnitString & ")"
      .Columns.Item("WaterInjectionRate").ColumnName = "Water Injection Rate(" & waterRateUnitString & ")"
      .Columns.Item("OilCumulative").ColumnName = "Oil Cumulative (" & oilCumulativeUnitString & ")"
      .Columns.Item("CondensateCumulative").ColumnName = "Condensate (part of oil) Cumulative (" & oilCumulativeUnitString & ")"
      .Columns.Item("TotalGasCumulative").ColumnName = "Total Gas Cumulative (" & totalGasCumulativeUnitString & ")"
      .Columns.Item("ProducedGasCumulative").ColumnName = "Produced Gas Cumulative (" & totalGasCumulativeUnitString & ")"
      .Columns.Item("SolutionGasCumulative").ColumnName = "Solution Gas Cumulative (" & totalGasCumulativeUnitString & ")"
      .Columns.Item("WaterCumulative").ColumnName = "Water Cumulative (" & waterCumulativeUnitString & ")"
      .Columns.Item("LiftGasCumulative").ColumnName = "Lift Gas Cumulative (" & totalGasCumulativeUnitString & ")"
      .Columns.Item("GasInjectionCumulative").ColumnName = "Gas Injection Cumulative (" & totalGasCumulativeUnitString & ")"
      .Columns.Item("WaterInjectionCumulative").ColumnName = "Water Injection Cumulative (" & waterCumulativeUnitString & ")"
      .Columns.Item("OilCapacity").ColumnName = "Oil Capacity (" & oilRateUnitString & ")"
      .Columns.Item("TotalGasCapacity").ColumnName = "Total Gas Capacity (" & totalGasRateUnitString & ")"
      .Columns.Item("ProducedGasCapacity").ColumnName = "Produced Gas Capacity (" & totalGasRateUnitString & ")"
      .Columns.Item("WaterCapacity").ColumnName = "Water Capacity (" & waterRateUnitString & ")"
      .Columns.Item("LiquidCapacity").ColumnName = "Liquid Capacity (" & waterRateUnitString & ")"
      .Columns.Item("LiftGasCapacity").ColumnName = "Lift Gas Capacity (" & totalGasRateUnitString & ")"
      .Columns.Item("GasInjectionCapacity").ColumnName = "Gas Injection Capacity (" & totalGasRateUnitString & ")"
      .Columns.Item("WaterInjectionCapacity").ColumnName = "Water Injection Capacity (" & waterRateUnitString & ")"
      .Columns.Item("ManifoldPressure").ColumnName = "Manifold/BHP/Reservoir Pressure (" & cellPressureUnitString & ")"
      .Columns.Item("PipeEndPressure").ColumnName = "Pipe-End/THP Pressure (" & cellPressureUnitString & ")"
      .Columns.Item("LocalReservoirPressure").ColumnName = "Well Local Reservoir Pressure (" & cellPressureUnitString & ")"
      .Columns.Item("GasSpecificGravity").ColumnName = "Gas Specific Gravity"
      ' C1 to C6 get plain labels; C7 is labelled separately as C7+ just below.
      For f As Integer = 1 To 6
        .Columns.Item("C" & f.ToString).ColumnName = "Gas C" & f.ToString & " (mole fraction)"
      Next
      .Columns.Item("C7").ColumnName = "Gas C7+ (mole fraction)"
      .Columns.Item("CO2").ColumnName = "Gas CO2 (mole fraction)"
      .Columns.Item("N2").ColumnName = "Gas N2 (mole fraction)"
      .Columns.Item("H2S").ColumnName = "Gas H2S (ppm)"
      .Columns.Item("Other").ColumnName = "Gas Other (mole fraction)"
      .Columns.Item("OilSpecificGravity").ColumnName = "Oil Specific Gravity"

      ' Power and GHG headings use fixed unit strings whatever the unit system, matching their
      ' unscaled values.
      .Columns.Item("PowerSuppliedRate").ColumnName = "Power Supplied (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("PowerUsedRate").ColumnName = "Power Used (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("PowerGeneratedRate").ColumnName = "Power Generated (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("GHGRate").ColumnName = "Greenhouse Gases (" & CO2gmRateUnitString & ")"
      .Columns.Item("PowerSuppliedCumulative").ColumnName = "Power Supplied Cumulative (" & CSGcumulativeUnitString & ")"
      .Columns.Item("PowerUsedCumulative").ColumnName = "Power Used Cumulative (" & CSGcumulativeUnitString & ")"
      .Columns.Item("PowerGeneratedCumulative").ColumnName = "Power Generated Cumulative (" & CSGcumulativeUnitString & ")"
      .Columns.Item("GHGCumulative").ColumnName = "Greenhouse Gases Cumulative (" & CO2gmRateCumulativeUnitString & ")"
      .Columns.Item("PowerSuppliedCapacity").ColumnName = "Power Supplied Capacity (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("PowerUsedCapacity").ColumnName = "Power Used Capacity (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("PowerGeneratedCapacity").ColumnName = "Power Generated Capacity (" & powerSuppliedRateUnitString & ")"
      .Columns.Item("GHGCapacity").ColumnName = "Greenhouse Gases Capacity (" & CO2gmRateUnitString & ")"
    End With

    ' Exactly one date column survives, and it is always named Date: either the renamed OADate
    ' number or the original Date column. Transpose below finds its key column by that name.
    If dateColumnAsOADate Then
      resampledTable.Columns.Remove(resampledTable.Columns("Date"))
      resampledTable.Columns("OADate").ColumnName = "Date"
    Else
      resampledTable.Columns.Remove(resampledTable.Columns("OADate"))
    End If
    ' The table is replaced by the result of Transpose. The call gets a Flow Parameters heading
    ' and the ordinal of the Date column, and the columns added below go onto whichever table it
    ' returns.
    If transposeTable Then
      resampledTable = resampledTable.Transpose(True, "Flow Parameters", resampledTable.Columns("Date").Ordinal)
    End If
    ' Run and entity columns are added at the front of the final table, after any transpose, and
    ' filled on every row so each row carries its own run and entity.
    With resampledTable
      .Columns.Add("RunName", GetType(String)).SetOrdinal(0)
      .Columns.Add("EntityName", GetType(String)).SetOrdinal(1)
      For rowIndex As Integer = 0 To .Rows.Count - 1
        .Rows(rowIndex).Item("RunName") = sourceProfile.ParentRunName
        .Rows(rowIndex).Item("EntityName") = sourceProfile.EntityName
      Next
    End With


    ' Well information is added as extra columns that repeat one value on every row. If the
    ' profile has no entity yet, the lookup is filled first using ModelForWellInfo.
    If WellInformationCheckBox.Checked Then
      If sourceProfile.Entity Is Nothing Then
        sourceProfile.GetCategoryLookupAndOtherWellInformation(ModelForWellInfo)
      End If
      ' One string column is added per categorisation in the model. When the profile has no
      ' category for a property, that column stays DBNull.
      If ModelForWellInfo IsNot Nothing Then
        For Each propertyName In ModelForWellInfo.Categorisations
          resampledTable.Columns.Add(propertyName, GetType(String))
          categoryName = sourceProfile.FindCategoryName(propertyName)
          If categoryName IsNot Nothing Then
            For rowIndex As Integer = 0 To resampledTable.Rows.Count - 1
              resampledTable.Rows(rowIndex).Item(propertyName) = categoryName
            Next
          End If
        Next
      End If

      ' The parent field, reservoir, node, project and project group names are read once from the
      ' profile and copied to every row.
      resampledTable.Columns.Add("ParentField", GetType(String))
      resampledTable.Columns.Add("ParentReservoir", GetType(String))
      resampledTable.Columns.Add("ParentNode", GetType(String))
      resampledTable.Columns.Add("ParentProject", GetType(String))
      resampledTable.Columns.Add("ParentProjectGroup", GetType(String))
      resampledTable.Columns.Add("StartDate", GetType(Date))
      fieldName = sourceProfile.WellInformation_FieldName
      reservoirName = sourceProfile.WellInformation_ReservoirName
      nodeName = sourceProfile.WellInformation_NodeName
      projectName = sourceProfile.WellInformation_ProjectName
      projectGroupName = sourceProfile.WellInformation_ProjectGroupName
      For rowIndex As Integer = 0 To resampledTable.Rows.Count - 1
        resampledTable.Rows(rowIndex).Item("ParentField") = fieldName
        resampledTable.Rows(rowIndex).Item("ParentReservoir") = reservoirName
        resampledTable.Rows(rowIndex).Item("ParentNode") = nodeName
        resampledTable.Rows(rowIndex).Item("ParentProject") = projectName
        resampledTable.Rows(rowIndex).Item("ParentProjectGroup") = projectGroupName
      Next
      ' The start date is written only when it lies strictly between 1900 and 2200; any other
      ' value leaves StartDate DBNull on every row.
      startDate = sourceProfile.WellInformation_StartDate
      If startDate > #1/1/1900# And startDate < #1/1/2200# Then
        For rowIndex As Integer = 0 To resampledTable.Rows.Count - 1
          resampledTable.Rows(rowIndex).Item("StartDate") = startDate
        Next
      End If
    End If

    Return resampledTable
  End Function

#End Region


End Class
