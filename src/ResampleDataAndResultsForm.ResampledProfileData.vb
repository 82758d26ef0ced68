' Builds one table of resampled results for an entity by reading a forecast profile, and
' optionally its historical profile, at a chosen set of sample dates. A sample dated before the
' forecast's first date is read from the historical profile, and any later sample from the
' forecast. Point values (cumulatives, well counts, capacities, pressures, composition) are stored
' against their own sample. Rates are stored against the start of the interval that ends at the
' next sample, taken either from differences of the sampled cumulatives or from averages the
' profile computes itself. Form check boxes and the form's unit conversion factors steer what is
' produced, and well and category details are added at the end.
Imports FutureUtilities

Partial Public Class ResampleDataAndResultsForm
    Inherits FUTURE.FutureBaseModalForm

#Region "Fields and form-level variables"

#End Region

    ''' <summary>
    ''' Returns a ProfileData whose Numbers array has rows 0 to 73, one per quantity, and one column
    ''' per sample date. Cumulatives, well counts, capacities, pressures and composition at column i
    ''' describe date i. The rate rows (0 to 9, 50, 53 to 56, 65, 68, 71) at column i describe the
    ''' interval from date i to date i+1, so they are only written while processing sample i+1. The
    ''' last column therefore never gets a computed rate and keeps the zero from ReDim.
    ''' </summary>
    Private Function GetResampledProfileData(sourceProfile As DatabaseProductionProfile, samplingDatesArray() As System.DateTime) As ProfileData
        Dim numberOfSamples As Integer
        Dim X As Double
        Dim numberOfDays As Double
        Dim historicalEndDateAsOADate As Double
        Dim finalHistoricalDataIndex As Integer
        Dim lastHistoricalSampleIndex As Integer
        Dim DateForSampleData As Double
        Dim i As Integer

        Dim resampledProfileData As ProfileData = New ProfileData()
        Dim ThisHistoricalProfile As DatabaseProductionProfile
        Dim ThisProfile As DatabaseProductionProfile
        Dim ThisCumSetofFns As SetOfCumulativesOrRatesAsXYFns
        Dim ThisCapacitySetofFns As SetOfCumulativesOrRatesAsXYFns
        Dim ThisCompositionSetofFns As CompositionAsXYFns

        resampledProfileData.EntityName = sourceProfile.EntityName
        resampledProfileData.RunName = sourceProfile.ParentRunName

        ' The caller's dates are used only when resampling is enabled on the form and an array was
        ' actually supplied. Otherwise the forecast profile's own dates are sampled, which
        ' reproduces its original time steps.
        If (Me.NoResamplingOption.Checked Or (samplingDatesArray Is Nothing)) Then
            resampledProfileData.Dates = sourceProfile.DatesArray
        Else
            resampledProfileData.Dates = samplingDatesArray
        End If

        ' This is the highest column index, not a count. For five dates it is 4, so the loop below
        ' runs i = 0 to 4 and ReDim creates columns 0 to 4.
        numberOfSamples = resampledProfileData.Dates.GetUpperBound(0)

        ' ReDim gives 74 rows (0 to 73) of zero-filled Doubles. Any row a branch below does not
        ' write for a sample stays 0, for example composition when none exists, or well counts
        ' outside the cumulative date range.
        ReDim resampledProfileData.Numbers(73, numberOfSamples)

        ' Historical data is looked up first in memory, using the ID of the run's grandparent run
        ' and the entity name. Failing that, it is built from the run's HistoricalSpectre and the
        ' entity's WellMembership. A profile reporting NoDataFound is discarded, so every sample
        ' before the forecast start then falls into the "no profile" zero branch.
        If Me.UseHistoricalsCheckBox.Checked Then
            If sourceProfile.ParentRun.ParentRun IsNot Nothing Then
                ThisHistoricalProfile = FutureApp.GetHistoricalProfileFromMemory(sourceProfile.ParentRun.ParentRun.ID, sourceProfile.EntityName)
            End If
            If ThisHistoricalProfile Is Nothing Then
                ThisHistoricalProfile = New DatabaseProductionProfile(sourceProfile.ParentRun.HistoricalSpectre, sourceProfile.ParentRun.WellMembership(sourceProfile.EntityName))
            End If
            If ThisHistoricalProfile.NoDataFound Then
                ThisHistoricalProfile = Nothing
            End If
        Else
            ThisHistoricalProfile = Nothing
        End If

        ' finalHistoricalDataIndex records the latest sample that had no profile to read. It stays
        ' -1 when there is none, so for every i >= 1 the test i - 1 > finalHistoricalDataIndex
        ' holds and the plain cumulative-difference path is used.
        finalHistoricalDataIndex = -1
        ' lastHistoricalSampleIndex records the latest sample read from the historical profile.
        ' Starting at -999 keeps i = lastHistoricalSampleIndex + 1 false and i - 1 >
        ' lastHistoricalSampleIndex true when no sample is historical.
        lastHistoricalSampleIndex = -999
        ' The forecast's first date is the boundary between history and forecast. It is held as an
        ' OLE Automation date so it can be compared directly with the sample dates converted the
        ' same way, and evaluated by the XY functions below.
        historicalEndDateAsOADate = sourceProfile.Dates(0).ToOADate 'start of forecast data

        ' see ProfileData class for list of available data.
        For i = 0 To numberOfSamples
            DateForSampleData = resampledProfileData.Dates(i).ToOADate
            ' A sample exactly on the boundary belongs to the forecast. Only earlier samples
            ' switch to the historical profile, which may be Nothing, and mark themselves as the
            ' latest historical sample.
            If DateForSampleData >= historicalEndDateAsOADate Then
                ThisProfile = sourceProfile
            Else
                ThisProfile = ThisHistoricalProfile
                lastHistoricalSampleIndex = i
            End If

            ' With no profile to read, the cumulative rows are zeroed and this sample becomes
            ' finalHistoricalDataIndex. The rate logic below uses that index to tell the first
            ' forecast interval apart from intervals that have no data at all.
            If ThisProfile Is Nothing Then
                resampledProfileData.Numbers(10, i) = 0
                resampledProfileData.Numbers(11, i) = 0
                resampledProfileData.Numbers(12, i) = 0
                resampledProfileData.Numbers(13, i) = 0
                resampledProfileData.Numbers(14, i) = 0
                resampledProfileData.Numbers(15, i) = 0
                resampledProfileData.Numbers(16, i) = 0
                resampledProfileData.Numbers(17, i) = 0
                resampledProfileData.Numbers(18, i) = 0
                resampledProfileData.Numbers(19, i) = 0
                resampledProfileData.Numbers(20, i) = 0
                resampledProfileData.Numbers(51, i) = 0
                resampledProfileData.Numbers(57, i) = 0  'PowerSupplied
                resampledProfileData.Numbers(58, i) = 0    'PowerUsed
                resampledProfileData.Numbers(60, i) = 0     'ghg
                resampledProfileData.Numbers(66, i) = 0    'voidage
                resampledProfileData.Numbers(69, i) = 0    'replacement
                resampledProfileData.Numbers(72, i) = 0     'Lift Gas Used
                finalHistoricalDataIndex = i
            Else
                ThisCumSetofFns = ThisProfile.CumulativesAsXYfnsOfTime
                ' Well counts are evaluated only while the sample date lies within the cumulative
                ' functions' date range. Past that range only row 10 is reset to 0, and rows 21 to
                ' 25 keep their ReDim zero. These calls pass 0 as the last argument, whereas the
                ' cumulative calls below pass NaN.
                If DateForSampleData <= ThisCumSetofFns.OADate.xUpperBound Then
                    resampledProfileData.Numbers(10, i) = ThisCumSetofFns.ActiveWells.f_Linear(DateForSampleData, True, True, 0)
                    resampledProfileData.Numbers(21, i) = ThisCumSetofFns.AbandonedWells.f_Linear(DateForSampleData, True, True, 0)
                    resampledProfileData.Numbers(22, i) = ThisCumSetofFns.FlowingWells.f_Linear(DateForSampleData, True, True, 0)
                    resampledProfileData.Numbers(23, i) = ThisCumSetofFns.ProducingWells.f_Linear(DateForSampleData, True, True, 0)
                    resampledProfileData.Numbers(24, i) = ThisCumSetofFns.InjectingWells.f_Linear(DateForSampleData, True, True, 0)
                    resampledProfileData.Numbers(25, i) = ThisCumSetofFns.ShutInWells.f_Linear(DateForSampleData, True, True, 0)
                Else
                    resampledProfileData.Numbers(10, i) = 0
                End If
                ' Each cumulative is the profile's XY function of time evaluated at the sample
                ' date, then multiplied by the form's conversion factor for that fluid family.
                ' Voidage and replacement use the oil factor. Operating days in row 20 is left
                ' unscaled because it is later divided by calendar days to give an uptime
                ' fraction.
                resampledProfileData.Numbers(11, i) = Me.m_oilConvFactor * ThisCumSetofFns.Oil.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(12, i) = Me.m_oilConvFactor * ThisCumSetofFns.Condensate.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(13, i) = Me.m_gasConvFactor * ThisCumSetofFns.TotalGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(14, i) = Me.m_gasConvFactor * ThisCumSetofFns.ProducedGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(15, i) = Me.m_gasConvFactor * ThisCumSetofFns.SolutionGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(16, i) = Me.m_waterConvFactor * ThisCumSetofFns.Water.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(17, i) = Me.m_gasConvFactor * ThisCumSetofFns.LiftGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(18, i) = Me.m_gasConvFactor * ThisCumSetofFns.InjectionGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(19, i) = Me.m_waterConvFactor * ThisCumSetofFns.InjectionWater.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(20, i) = ThisCumSetofFns.OperatingDays.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(51, i) = Me.m_UdfConvFactor * ThisCumSetofFns.UserDefinedFluid.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(57, i) = Me.m_powerConvFactor * ThisCumSetofFns.PowerSupplied.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(58, i) = Me.m_powerConvFactor * ThisCumSetofFns.PowerUsed.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(59, i) = Me.m_powerConvFactor * ThisCumSetofFns.PowerGenerated.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(60, i) = Me.m_GHGConvFactor * ThisCumSetofFns.GHG.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(66, i) = Me.m_oilConvFactor * ThisCumSetofFns.Voidage.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(69, i) = Me.m_oilConvFactor * ThisCumSetofFns.Replacement.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(72, i) = Me.m_gasConvFactor * ThisCumSetofFns.LiftGasUsed.f_Linear(DateForSampleData, False, True, Double.NaN)
                ThisCumSetofFns = Nothing
            End If

            ' Rates come from differences of the sampled cumulatives when there is no profile, or
            ' when the profile says its rates were calculated from cumulatives. Otherwise the
            ' profile is asked for its own average calendar-day rates over each interval.
            If ThisProfile Is Nothing OrElse ThisProfile.RatesCalculatedFromCumulatives Then
                If i > 0 Then
                    ' Calendar days between consecutive samples. Two identical consecutive dates
                    ' give 0 here, and the Double divisions below then yield Infinity or NaN
                    ' instead of raising an exception.
                    numberOfDays = (resampledProfileData.Dates(i) - resampledProfileData.Dates(i - 1)).TotalDays
                    If i - 1 > finalHistoricalDataIndex Then
                        ' Each rate is the rise in the matching cumulative row over the interval,
                        ' per calendar day, stored at the interval's start column. For example,
                        ' oil cumulatives of 1000 at sample i-1 and 1300 at sample i, 30 days
                        ' apart, give 10 per day in row 0 at column i-1.
                        resampledProfileData.Numbers(0, i - 1) = (resampledProfileData.Numbers(11, i) - resampledProfileData.Numbers(11, i - 1)) / numberOfDays ' r2691 moving to calendar day basis
                        resampledProfileData.Numbers(1, i - 1) = (resampledProfileData.Numbers(12, i) - resampledProfileData.Numbers(12, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(2, i - 1) = (resampledProfileData.Numbers(13, i) - resampledProfileData.Numbers(13, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(3, i - 1) = (resampledProfileData.Numbers(14, i) - resampledProfileData.Numbers(14, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(4, i - 1) = (resampledProfileData.Numbers(15, i) - resampledProfileData.Numbers(15, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(5, i - 1) = (resampledProfileData.Numbers(16, i) - resampledProfileData.Numbers(16, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(6, i - 1) = (resampledProfileData.Numbers(17, i) - resampledProfileData.Numbers(17, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(7, i - 1) = (resampledProfileData.Numbers(18, i) - resampledProfileData.Numbers(18, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(8, i - 1) = (resampledProfileData.Numbers(19, i) - resampledProfileData.Numbers(19, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(50, i - 1) = (resampledProfileData.Numbers(51, i) - resampledProfileData.Numbers(51, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(53, i - 1) = (resampledProfileData.Numbers(57, i) - resampledProfileData.Numbers(57, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(54, i - 1) = (resampledProfileData.Numbers(58, i) - resampledProfileData.Numbers(58, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(56, i - 1) = (resampledProfileData.Numbers(60, i) - resampledProfileData.Numbers(60, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(65, i - 1) = (resampledProfileData.Numbers(66, i) - resampledProfileData.Numbers(66, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(68, i - 1) = (resampledProfileData.Numbers(69, i) - resampledProfileData.Numbers(69, i - 1)) / numberOfDays
                        resampledProfileData.Numbers(71, i - 1) = (resampledProfileData.Numbers(72, i) - resampledProfileData.Numbers(72, i - 1)) / numberOfDays
                        ' This is the interval that crosses from the last historical sample into
                        ' the forecast. Operating days come from two different cumulative curves
                        ' here, so a plain difference of rows 20 would mix their bases and distort
                        ' the uptime.
                        If i = lastHistoricalSampleIndex + 1 And ThisHistoricalProfile IsNot Nothing Then
                            ' X is the operating days accrued on the historical curve from the
                            ' previous sample up to the forecast start. y is the days accrued on
                            ' the forecast curve from the forecast start up to this sample. For
                            ' instance, X = 8 and y = 18 over a 30-day interval give an uptime of
                            ' 26 / 30, about 0.87.
                            X = ThisHistoricalProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(historicalEndDateAsOADate, False, True, Double.NaN) - resampledProfileData.Numbers(20, i - 1)
                            Dim y As Double = (resampledProfileData.Numbers(20, i) - sourceProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(historicalEndDateAsOADate, False, True, Double.NaN))
                            resampledProfileData.Numbers(9, i - 1) = (X + y) / (numberOfDays) 'uptime proportion, 3/nov/03
                        Else
                            resampledProfileData.Numbers(9, i - 1) = (resampledProfileData.Numbers(20, i) - resampledProfileData.Numbers(20, i - 1)) / (numberOfDays) 'uptime proportion, 3/nov/03
                        End If
                    ElseIf i - 1 = finalHistoricalDataIndex Then
                        ' use projected rates for this first data-point: so integral of rate = increase in cumulative.
                        ThisCumSetofFns = sourceProfile.CumulativesAsXYfnsOfTime
                        ' The previous sample had no profile, so its cumulative rows hold zeros.
                        ' Differencing against them would count the forecast's whole starting
                        ' cumulative as production in this one interval. The forecast cumulative
                        ' at the forecast start, converted with the same factor, is subtracted
                        ' instead.
                        resampledProfileData.Numbers(0, i - 1) = (resampledProfileData.Numbers(11, i) - Me.m_oilConvFactor * ThisCumSetofFns.Oil.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays ' r2691 moving to calendar day basis
                        resampledProfileData.Numbers(1, i - 1) = (resampledProfileData.Numbers(12, i) - Me.m_oilConvFactor * ThisCumSetofFns.Condensate.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(2, i - 1) = (resampledProfileData.Numbers(13, i) - Me.m_gasConvFactor * ThisCumSetofFns.TotalGas.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(3, i - 1) = (resampledProfileData.Numbers(14, i) - Me.m_gasConvFactor * ThisCumSetofFns.ProducedGas.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(4, i - 1) = (resampledProfileData.Numbers(15, i) - Me.m_gasConvFactor * ThisCumSetofFns.SolutionGas.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(5, i - 1) = (resampledProfileData.Numbers(16, i) - Me.m_waterConvFactor * ThisCumSetofFns.Water.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(6, i - 1) = (resampledProfileData.Numbers(17, i) - Me.m_gasConvFactor * ThisCumSetofFns.LiftGas.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(7, i - 1) = (resampledProfileData.Numbers(18, i) - Me.m_gasConvFactor * ThisCumSetofFns.InjectionGas.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(8, i - 1) = (resampledProfileData.Numbers(19, i) - Me.m_waterConvFactor * ThisCumSetofFns.InjectionWater.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(50, i - 1) = (resampledProfileData.Numbers(51, i) - Me.m_UdfConvFactor * ThisCumSetofFns.UserDefinedFluid.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        ' Uptime for that first interval uses the same base: the forecast's
                        ' operating days at its start rather than the zeroed row 20.
                        resampledProfileData.Numbers(9, i - 1) = (resampledProfileData.Numbers(20, i) - ThisCumSetofFns.OperatingDays.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays 'uptime proportion, 3/nov/03
                        resampledProfileData.Numbers(53, i - 1) = (resampledProfileData.Numbers(57, i) - Me.m_powerConvFactor * ThisCumSetofFns.PowerSupplied.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(54, i - 1) = (resampledProfileData.Numbers(58, i) - Me.m_powerConvFactor * ThisCumSetofFns.PowerUsed.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(55, i - 1) = (resampledProfileData.Numbers(59, i) - Me.m_powerConvFactor * ThisCumSetofFns.PowerGenerated.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(56, i - 1) = (resampledProfileData.Numbers(60, i) - Me.m_GHGConvFactor * ThisCumSetofFns.GHG.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(65, i - 1) = (resampledProfileData.Numbers(66, i) - Me.m_oilConvFactor * ThisCumSetofFns.Voidage.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(68, i - 1) = (resampledProfileData.Numbers(69, i) - Me.m_oilConvFactor * ThisCumSetofFns.Replacement.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        resampledProfileData.Numbers(71, i - 1) = (resampledProfileData.Numbers(72, i) - Me.m_gasConvFactor * ThisCumSetofFns.LiftGasUsed.f_Linear(historicalEndDateAsOADate, True, True, Double.NaN)) / numberOfDays
                        ThisCumSetofFns = Nothing

                    Else
                        ' This branch is reached when sample i itself had no profile.
                        ' finalHistoricalDataIndex was just set to i, so i - 1 lies below it, and
                        ' the interval's rates are set to zero.
                        resampledProfileData.Numbers(0, i - 1) = 0
                        resampledProfileData.Numbers(1, i - 1) = 0
                        resampledProfileData.Numbers(2, i - 1) = 0
                        resampledProfileData.Numbers(3, i - 1) = 0
                        resampledProfileData.Numbers(4, i - 1) = 0
                        resampledProfileData.Numbers(5, i - 1) = 0
                        resampledProfileData.Numbers(6, i - 1) = 0
                        resampledProfileData.Numbers(7, i - 1) = 0
                        resampledProfileData.Numbers(8, i - 1) = 0
                        resampledProfileData.Numbers(50, i - 1) = 0
                        resampledProfileData.Numbers(9, i - 1) = 0
                        resampledProfileData.Numbers(53, i) = 0
                        resampledProfileData.Numbers(54, i) = 0
                        resampledProfileData.Numbers(56, i) = 0
                        resampledProfileData.Numbers(65, i) = 0
                        resampledProfileData.Numbers(68, i) = 0
                        resampledProfileData.Numbers(71, i) = 0
                    End If
                End If
            Else
                If i > 0 Then
                    ' ThisDate is rebuilt from the OLE Automation value of sample i. LastDate is
                    ' taken straight from the previous sample, and both bound the profile's
                    ' averaging range.
                    Dim ThisDate As Date = Date.FromOADate(DateForSampleData)
                    Dim LastDate As Date = resampledProfileData.Dates(i - 1)
                    ' Direct averaging is used when the previous sample is already past the last
                    ' historical sample, so both ends of the interval lie in the forecast, or when
                    ' there is no historical profile. The profile then computes each average
                    ' calendar-day rate itself, and the form's factor converts its units.
                    If i - 1 > lastHistoricalSampleIndex Or ThisHistoricalProfile Is Nothing Then
                        resampledProfileData.Numbers(0, i - 1) = Me.m_oilConvFactor * ThisProfile.Oil.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(1, i - 1) = Me.m_oilConvFactor * ThisProfile.Condensate.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(2, i - 1) = Me.m_gasConvFactor * ThisProfile.TotalGas.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(3, i - 1) = Me.m_gasConvFactor * ThisProfile.ProdGas.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(4, i - 1) = Me.m_gasConvFactor * ThisProfile.SolutionGas.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(5, i - 1) = Me.m_waterConvFactor * ThisProfile.Water.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(6, i - 1) = Me.m_gasConvFactor * ThisProfile.LiftGas.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(7, i - 1) = Me.m_gasConvFactor * ThisProfile.InjectionGas.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(8, i - 1) = Me.m_waterConvFactor * ThisProfile.InjectionWater.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(50, i - 1) = Me.m_UdfConvFactor * ThisProfile.UserDefinedFluid.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        ' Uptime is averaged by the profile over the same range and is not
                        ' unit-converted.
                        resampledProfileData.Numbers(9, i - 1) = ThisProfile.AverageUptimeFractionInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(53, i - 1) = Me.m_powerConvFactor * ThisProfile.PowerSupplied.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(54, i - 1) = Me.m_powerConvFactor * ThisProfile.PowerUsed.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(56, i - 1) = Me.m_GHGConvFactor * ThisProfile.GHG.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(65, i - 1) = Me.m_oilConvFactor * ThisProfile.Voidage.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(68, i - 1) = Me.m_oilConvFactor * ThisProfile.Replacement.AverageCalDayRateInDateRange(LastDate, ThisDate)
                        resampledProfileData.Numbers(71, i - 1) = Me.m_gasConvFactor * ThisProfile.LiftGasUsed.AverageCalDayRateInDateRange(LastDate, ThisDate)
                    Else
                        ' calculate rates that average correctly over all of LastDate to ThisDate.
                        Dim LastDateAsOADate As Double = historicalEndDateAsOADate
                        ' From here on, intervals whose previous sample is historical are handled.
                        ' LastDateAfterHistoricalEndDate is the forecast start date, which bounds
                        ' the forecast part of a crossing interval.
                        Dim LastDateAfterHistoricalEndDate As Date = Date.FromOADate(LastDateAsOADate)
                        ' This length is the number of days from the forecast start to this
                        ' sample. When both samples precede the forecast start, it is negative and
                        ' clamped to 0. The forecast term then vanishes, and the rate reduces to
                        ' the historical cumulative difference over the interval.
                        Dim lengthOfHistoricPart As Double = (ThisDate - LastDateAfterHistoricalEndDate).TotalDays
                        If lengthOfHistoricPart < 0 Then lengthOfHistoricPart = 0
                        ' The divisor is the full interval from the previous sample to this one,
                        ' so each result is an average over the whole interval.
                        Dim lengthOfProjectedPart As Double = (ThisDate - LastDate).TotalDays
                        Dim IncreaseInCumulative As Double
                        Dim AreaFromComponent As Double

                        ' This is the historical cumulative evaluated at this sample, minus the
                        ' converted cumulative already stored for the previous sample. The
                        ' conversion factor is applied before subtracting so both terms share
                        ' units.
                        IncreaseInCumulative = Me.m_oilConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.Oil.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(11, i - 1)
                        AreaFromComponent = (Me.m_oilConvFactor * lengthOfHistoricPart * ThisProfile.Oil.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate)) 'r2806 adding m_oilConvFactor
                        ' The forecast portion's volume is its average rate times its length,
                        ' added to the historical rise and spread over the full interval. For
                        ' example, a rise of 200, a forecast average of 5 per day over 10 days and
                        ' a 30-day interval give (200 + 50) / 30, about 8.33.
                        resampledProfileData.Numbers(0, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.
                        '2806 oil and cnd (i&ii)
                        IncreaseInCumulative = Me.m_oilConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.Condensate.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(12, i - 1)
                        AreaFromComponent = (Me.m_oilConvFactor * lengthOfHistoricPart * ThisProfile.Condensate.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate)) 'r2806 adding m_oilConvFactor
                        resampledProfileData.Numbers(1, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2806 adding  m_oilConvFactor takes out the later owing to the fact that missing from histoirc part

                        '2956 gas & water (representatives functions on both sides of comparison now)
                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.TotalGas.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(13, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.TotalGas.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(2, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.ProducedGas.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(14, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.ProdGas.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(3, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.SolutionGas.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(15, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.SolutionGas.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(4, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_waterConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.Water.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(16, i - 1)
                        AreaFromComponent = (Me.m_waterConvFactor * lengthOfHistoricPart * ThisProfile.Water.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(5, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        '2956 - end 

                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.LiftGas.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(17, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.LiftGas.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(6, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.InjectionGas.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(18, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.InjectionGas.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(7, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_waterConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.InjectionWater.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(19, i - 1)
                        AreaFromComponent = (Me.m_waterConvFactor * lengthOfHistoricPart * ThisProfile.InjectionWater.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(8, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_UdfConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.UserDefinedFluid.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(51, i - 1)
                        AreaFromComponent = (Me.m_UdfConvFactor * lengthOfHistoricPart * ThisProfile.UserDefinedFluid.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(50, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart

                        ' OTHERWISE we already have cumulatives(or shut in since it's not quite a standard variable, but has similar properties when integrated and averaged.
                        IncreaseInCumulative = (ThisHistoricalProfile.CumulativesAsXYfnsOfTime.OperatingDays.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(20, i - 1))
                        AreaFromComponent = (lengthOfHistoricPart * ThisProfile.AverageUptimeFractionInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(9, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart 'uptime proportion, 3/nov/03

                        ' Power, greenhouse gas, voidage, replacement and lift gas used are
                        ' combined the same way. Each uses its own conversion factor and the
                        ' cumulative row that pairs with its rate row.
                        IncreaseInCumulative = Me.m_powerConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.PowerSupplied.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(57, i - 1)
                        AreaFromComponent = (Me.m_powerConvFactor * lengthOfHistoricPart * ThisProfile.PowerSupplied.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(53, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_powerConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.PowerUsed.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(58, i - 1)
                        AreaFromComponent = (Me.m_powerConvFactor * lengthOfHistoricPart * ThisProfile.PowerUsed.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(54, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_powerConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.PowerGenerated.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(59, i - 1)
                        AreaFromComponent = (Me.m_powerConvFactor * lengthOfHistoricPart * ThisProfile.PowerGenerated.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(55, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_GHGConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.GHG.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(60, i - 1)
                        AreaFromComponent = (Me.m_GHGConvFactor * lengthOfHistoricPart * ThisProfile.GHG.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(56, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_oilConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.Voidage.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(66, i - 1)
                        AreaFromComponent = (Me.m_oilConvFactor * lengthOfHistoricPart * ThisProfile.Voidage.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(65, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_oilConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.Replacement.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(69, i - 1)
                        AreaFromComponent = (Me.m_oilConvFactor * lengthOfHistoricPart * ThisProfile.Replacement.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(68, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart ' r2691 moving to calendar day basis.

                        IncreaseInCumulative = Me.m_gasConvFactor * ThisHistoricalProfile.CumulativesAsXYfnsOfTime.LiftGasUsed.f_Linear(DateForSampleData, True, True, Double.NaN) - resampledProfileData.Numbers(72, i - 1)
                        AreaFromComponent = (Me.m_gasConvFactor * lengthOfHistoricPart * ThisProfile.LiftGasUsed.AverageCalDayRateInDateRange(LastDateAfterHistoricalEndDate, ThisDate))
                        resampledProfileData.Numbers(71, i - 1) = (IncreaseInCumulative + AreaFromComponent) / lengthOfProjectedPart

                    End If
                End If
            End If

            ' Capacities are point values sampled at this date from whichever profile supplied it,
            ' converted like the matching rates. Liquid capacity uses the water factor. Samples
            ' without a profile keep zeros in these rows.
            If ThisProfile IsNot Nothing Then
                ThisCapacitySetofFns = ThisProfile.CapacitiesAsXYfnsOfTime

                resampledProfileData.Numbers(26, i) = Me.m_oilConvFactor * ThisCapacitySetofFns.Oil.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(27, i) = Me.m_gasConvFactor * ThisCapacitySetofFns.TotalGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(28, i) = Me.m_gasConvFactor * ThisCapacitySetofFns.ProducedGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(29, i) = Me.m_waterConvFactor * ThisCapacitySetofFns.Water.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(30, i) = Me.m_waterConvFactor * ThisCapacitySetofFns.Liquid.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(31, i) = Me.m_gasConvFactor * ThisCapacitySetofFns.LiftGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(32, i) = Me.m_gasConvFactor * ThisCapacitySetofFns.InjectionGas.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(33, i) = Me.m_waterConvFactor * ThisCapacitySetofFns.InjectionWater.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(52, i) = Me.m_UdfConvFactor * ThisCapacitySetofFns.UserDefinedFluid.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(61, i) = Me.m_powerConvFactor * ThisCapacitySetofFns.PowerSupplied.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(62, i) = Me.m_powerConvFactor * ThisCapacitySetofFns.PowerUsed.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(63, i) = Me.m_powerConvFactor * ThisCapacitySetofFns.PowerGenerated.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(64, i) = Me.m_GHGConvFactor * ThisCapacitySetofFns.GHG.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(67, i) = Me.m_oilConvFactor * ThisCapacitySetofFns.Voidage.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(70, i) = Me.m_oilConvFactor * ThisCapacitySetofFns.Replacement.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(73, i) = Me.m_gasConvFactor * ThisCapacitySetofFns.LiftGasUsed.f_Linear(DateForSampleData, False, True, Double.NaN)
                ThisCapacitySetofFns = Nothing

                ' Pressures are read from the cumulative functions of the same profile and scaled
                ' by the pressure factor.
                ThisCumSetofFns = ThisProfile.CumulativesAsXYfnsOfTime
                resampledProfileData.Numbers(34, i) = Me.m_pressConvFactor * ThisCumSetofFns.ReservoirOrInPressure.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(35, i) = Me.m_pressConvFactor * ThisCumSetofFns.OutPressure.f_Linear(DateForSampleData, False, True, Double.NaN)
                resampledProfileData.Numbers(36, i) = Me.m_pressConvFactor * ThisCumSetofFns.LocalReservoirPressure.f_Linear(DateForSampleData, False, True, Double.NaN)
                ThisCumSetofFns = Nothing

                ' Composition is sampled only when the profile has composition data. Gas fractions
                ' and specific gravities are stored unscaled, and otherwise rows 37 to 49 stay 0.
                If ThisProfile.Composition IsNot Nothing AndAlso Not ThisProfile.Composition.NoDataFound Then
                    ThisCompositionSetofFns = ThisProfile.Composition.CumulativesAsXYfnsOfTime
                    resampledProfileData.Numbers(37, i) = ThisCompositionSetofFns.Gas_SpecificGravity.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(38, i) = ThisCompositionSetofFns.Gas_C1.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(39, i) = ThisCompositionSetofFns.Gas_C2.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(40, i) = ThisCompositionSetofFns.Gas_C3.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(41, i) = ThisCompositionSetofFns.Gas_C4.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(42, i) = ThisCompositionSetofFns.Gas_C5.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(43, i) = ThisCompositionSetofFns.Gas_C6.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(44, i) = ThisCompositionSetofFns.Gas_C7.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(45, i) = ThisCompositionSetofFns.Gas_CO2.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(46, i) = ThisCompositionSetofFns.Gas_N2.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(47, i) = ThisCompositionSetofFns.Gas_H2Sppm.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(48, i) = ThisCompositionSetofFns.Gas_Other.f_Linear(DateForSampleData, True, True, Double.NaN)
                    resampledProfileData.Numbers(49, i) = ThisCompositionSetofFns.Oil_SpecificGravity.f_Linear(DateForSampleData, True, True, Double.NaN)
                    ThisCompositionSetofFns = Nothing
                End If
            End If
        Next

        ' Well details are filled in only when requested on the form. When the profile has no
        ' Entity, GetCategoryLookupAndOtherWellInformation is called with ModelForWellInfo before
        ' the categories are read.
        If WellInformationCheckBox.Checked Then
            If sourceProfile.Entity Is Nothing Then
                sourceProfile.GetCategoryLookupAndOtherWellInformation(Me.ModelForWellInfo)
            End If
            If Me.ModelForWellInfo IsNot Nothing Then
                If Me.ModelForWellInfo.Categorisations.Count > 0 Then
                    ' CategoryNames gets one slot per categorisation in ModelForWellInfo, in that
                    ' collection's order. With no categorisations, the array is never sized.
                    ReDim resampledProfileData.CategoryNames(Me.ModelForWellInfo.Categorisations.Count - 1)
                    ' i is reused as the write index. Starting at -1 and incrementing first puts
                    ' the first name at slot 0.
                    i = -1
                    For Each aCategoryName As String In Me.ModelForWellInfo.Categorisations
                        i += 1

                        ' Each slot holds the profile's category name under that categorisation,
                        ' as returned by FindCategoryName.
                        resampledProfileData.CategoryNames(i) = sourceProfile.FindCategoryName(aCategoryName)


                    Next
                End If
            End If

            resampledProfileData.ParentField = sourceProfile.WellInformation_FieldName
            resampledProfileData.ParentReservoir = sourceProfile.WellInformation_ReservoirName
            resampledProfileData.ParentNode = sourceProfile.WellInformation_NodeName
            resampledProfileData.ParentProject = sourceProfile.WellInformation_ProjectName
            resampledProfileData.ParentProjectGroup = sourceProfile.WellInformation_ProjectGroupName

            ' Take account of some members' inability to enter dates: protect against invalid dates here e.g. in exports
            Dim tempDateToWrite As Date = sourceProfile.WellInformation_StartDate
            ' Only start dates strictly between 1900 and 2200 are kept. Anything else, including
            ' an unset date, becomes Date.MinValue, so consumers can treat that value as "no start
            ' date".
            If tempDateToWrite > #1/1/1900# And tempDateToWrite < #1/1/2200# Then
                resampledProfileData.StartDate = tempDateToWrite
            Else
                resampledProfileData.StartDate = Date.MinValue
            End If
        End If

        ' Columns of the Numbers array that were never written for a quantity hold 0, not NaN. NaN
        ' appears only where an evaluation itself returned it.
        Return resampledProfileData
    End Function

End Class
