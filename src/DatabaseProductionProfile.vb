''' <summary>
''' Production profile of one entity in a database run: dates, and for each fluid (in FluidSet
''' order) cumulatives, rates per calendar day and rate capacities, with operating days, well
''' counts and pressures. Rates and uptime at index i are for the period from date i to date i + 1. Read from and
''' written to the table the run's flag names: ProfileArrays, one record per entity with one array per column, or
''' CumulativesandPressures, one row per date.
''' </summary>
Public Class DatabaseProductionProfile

    ''' <summary>
    ''' Indexed by fluid index, so its order has to follow the FluidSet indices; each name is also
    ''' the stem of the PerCalendarDay and Capacity columns of ProfileArrays and of the column names
    ''' in CreateDataTableForProfiles.
    ''' </summary>
    Private Shared ReadOnly FluidColumnNames() As String = {"Oil", "TotalGas", "LiftGas", "ProducedGas", "Water", "InjectionGas", "InjectionWater", "Condensate", "SolutionGas", "UserFluid", "Liquid", "PowerSupplied", "PowerUsed", "PowerGenerated", "GHG", "LiftGasUsed", "Voidage", "Replacement"}
    ' The same fluids as CumulativesandPressures names them; it has no liquid column.
    Private Shared ReadOnly RowColumnNames() As String = {"Oil", "Gas", "LiftGas", "ProducedGas", "Water", "InjectionGas", "InjectionWater", "Condensate", "SolutionGas", "UserFluid", Nothing, "PowerSupplied", "PowerUsed", "PowerGenerated", "GHG", "LiftGasUsed", "Voidage", "Replacement"}
    ''' <summary>
    ''' Multiplies liquid-type fluids into metric values, and forms the factors of the CGR, WGR, GOR
    ''' and GLR ratios together with KSCF_TO_KM3.
    ''' </summary>
    Private Const LIQUID_TO_METRIC As Double = 0.158987294928
    Private Const KSCF_TO_KM3 As Double = 0.028316846592

    ''' <summary>
    ''' Its length defines UpperBound; ReDimArrays keeps every other per-date array the same length,
    ''' and several setters take an array in place rather than copying it.
    ''' </summary>
    Private m_Dates() As Date = New Date() {}
    ''' <summary>
    ''' One RateAndCumulativeArray per fluid index, built once in the constructor; the named fluid
    ''' properties refer to these same objects, while their inner arrays get replaced.
    ''' </summary>
    Private ReadOnly m_Arrays(FluidSet(Of Double).UpperBound) As RateAndCumulativeArray
    ''' <summary>
    ''' Running total of operating days at each date; differences between neighbouring dates give
    ''' the uptime of each period.
    ''' </summary>
    Public CumulativeOperatingDays() As Double = New Double() {}
    ''' <summary>
    ''' Stored uptime of the period starting at each date; UptimeFractionAt reads it directly only
    ''' when rates are not calculated from cumulatives, or at the last date.
    ''' </summary>
    Public UptimeFraction() As Double = New Double() {}
    ''' <summary>
    ''' Well counts at each date; AddAnotherProfileToMe and CopyArraysTo add them scaled, and
    ''' resampling carries them forward from the last date at or before.
    ''' </summary>
    Public ActiveWells(), AbandonedWells(), FlowingWells(), ProducingWells(), InjectingWells(), ShutInWells() As Double
    ''' <summary>
    ''' Held in field units; PressureArray converts them when metric values are asked for.
    ''' </summary>
    Public LocalReservoirPressure(), ReservoirOrInPressure(), OutPressure() As Double

    Public EntityName As String = ""
    Public EntityType As String = ""
    Public Entity As Object
    Public ParentRun As DatabaseRun
    ''' <summary>
    ''' When True, the rate of each period except the last comes from the rise in cumulative over
    ''' the calendar days, and the stored rate array is read only at the last date.
    ''' </summary>
    Public RatesCalculatedFromCumulatives As Boolean = True
    ''' <summary>
    ''' Cleared by CopyDatesArrayFromParentForecastRunTimeStepArray once the dates array is a copy
    ''' of its own.
    ''' </summary>
    Public DatesTakenFromParentForecastRunTimeStepArray As Boolean
    Private m_Composition As DatabaseCompositionProfile
    ''' <summary>
    ''' Filled by PopulateFromListOfEntityNames with names that gave no profile.
    ''' </summary>
    Public EntitiesNotFound As New List(Of String)
    ''' <summary>
    ''' Starts True; ReDimArrays sets it False for any non-negative bound, and Delete and the
    ''' readers set it again from what they find.
    ''' </summary>
    Private m_NoDataFound As Boolean = True
    Private m_IsDeleted As Boolean
    Private m_EntityNameCaseMismatch As Boolean
    Private m_ReadBeforeDatabaseWriteCompleted As Boolean
    Private m_ParentRunName As String = ""
    ''' <summary>
    ''' Date.MinValue means no activity was found; WriteArraysToDatabase then writes null instead of
    ''' a date.
    ''' </summary>
    Private m_DateOfFirstData As Date = Date.MinValue
    Private m_DateOfLastData As Date = Date.MinValue
    ''' <summary>
    ''' Keys ignore case, so a categorisation name finds its category whatever its letter case.
    ''' </summary>
    Private m_CategoryLookup As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private m_WellInformation As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Each ratio reads the rates anew whenever it is asked, so it follows any later change to the
    ''' arrays.
    ''' </summary>
    Public ReadOnly BSW, OilCut, WOR, CGR, WGR, PGOR, TGOR, PGLR, TGLR, RVR As ProfileRatio

    ''' <summary>
    ''' Every other constructor chains to this one, so the fluid arrays, named properties and ratios
    ''' exist before any reading starts.
    ''' </summary>
    Public Sub New()
        For i As Integer = 0 To m_Arrays.Length - 1
            m_Arrays(i) = New RateAndCumulativeArray(Me, i)
        Next
        ' The named properties share the objects in m_Arrays, so a change through either is seen
        ' by both.
        Oil = m_Arrays(FluidSet(Of Double).OIL_INDEX)
        TotalGas = m_Arrays(FluidSet(Of Double).TOTALGAS_INDEX)
        LiftGas = m_Arrays(FluidSet(Of Double).LIFTGAS_INDEX)
        ProdGas = m_Arrays(FluidSet(Of Double).PRODUCEDGAS_INDEX)
        Water = m_Arrays(FluidSet(Of Double).WATER_INDEX)
        InjectionGas = m_Arrays(FluidSet(Of Double).INJECTIONGAS_INDEX)
        InjectionWater = m_Arrays(FluidSet(Of Double).INJECTIONWATER_INDEX)
        Condensate = m_Arrays(FluidSet(Of Double).CONDENSATE_INDEX)
        SolutionGas = m_Arrays(FluidSet(Of Double).SOLUTIONGAS_INDEX)
        UserDefinedFluid = m_Arrays(FluidSet(Of Double).USERDEFINEDFLUID_INDEX)
        Liquid = m_Arrays(FluidSet(Of Double).LIQUID_INDEX)
        PowerSupplied = m_Arrays(FluidSet(Of Double).POWERSUPPLIED_INDEX)
        PowerUsed = m_Arrays(FluidSet(Of Double).POWERUSED_INDEX)
        PowerGenerated = m_Arrays(FluidSet(Of Double).POWERGENERATED_INDEX)
        GHG = m_Arrays(FluidSet(Of Double).GHG_INDEX)
        LiftGasUsed = m_Arrays(FluidSet(Of Double).LIFTGASUSED_INDEX)
        Voidage = m_Arrays(FluidSet(Of Double).VOIDAGE_INDEX)
        Replacement = m_Arrays(FluidSet(Of Double).REPLACEMENT_INDEX)
        ' Water over oil plus water rates; the metric factor is 1 because both sides use the same
        ' liquid factor.
        BSW = New ProfileRatio(Me, {FluidSet(Of Double).WATER_INDEX}, {FluidSet(Of Double).OIL_INDEX, FluidSet(Of Double).WATER_INDEX}, 1)
        OilCut = New ProfileRatio(Me, {FluidSet(Of Double).OIL_INDEX}, {FluidSet(Of Double).OIL_INDEX, FluidSet(Of Double).WATER_INDEX}, 1)
        WOR = New ProfileRatio(Me, {FluidSet(Of Double).WATER_INDEX}, {FluidSet(Of Double).OIL_INDEX}, 1)
        ' Liquid over gas, so the metric factor converts liquid units on top and gas units below.
        CGR = New ProfileRatio(Me, {FluidSet(Of Double).CONDENSATE_INDEX}, {FluidSet(Of Double).PRODUCEDGAS_INDEX}, LIQUID_TO_METRIC / KSCF_TO_KM3)
        WGR = New ProfileRatio(Me, {FluidSet(Of Double).WATER_INDEX}, {FluidSet(Of Double).PRODUCEDGAS_INDEX}, LIQUID_TO_METRIC / KSCF_TO_KM3)
        ' Gas over liquid, so the factor is the inverse of the one CGR and WGR use.
        PGOR = New ProfileRatio(Me, {FluidSet(Of Double).PRODUCEDGAS_INDEX}, {FluidSet(Of Double).OIL_INDEX}, KSCF_TO_KM3 / LIQUID_TO_METRIC)
        TGOR = New ProfileRatio(Me, {FluidSet(Of Double).TOTALGAS_INDEX}, {FluidSet(Of Double).OIL_INDEX}, KSCF_TO_KM3 / LIQUID_TO_METRIC)
        PGLR = New ProfileRatio(Me, {FluidSet(Of Double).PRODUCEDGAS_INDEX}, {FluidSet(Of Double).OIL_INDEX, FluidSet(Of Double).WATER_INDEX}, KSCF_TO_KM3 / LIQUID_TO_METRIC)
        TGLR = New ProfileRatio(Me, {FluidSet(Of Double).TOTALGAS_INDEX}, {FluidSet(Of Double).OIL_INDEX, FluidSet(Of Double).WATER_INDEX}, KSCF_TO_KM3 / LIQUID_TO_METRIC)
        ' Replacement over voidage, both in liquid units, so no metric factor is needed.
        RVR = New ProfileRatio(Me, {FluidSet(Of Double).REPLACEMENT_INDEX}, {FluidSet(Of Double).VOIDAGE_INDEX}, 1)
        ' A bound of -1 gives zero-length arrays, so no per-date array is Nothing, and
        ' m_NoDataFound stays True.
        ReDimArrays(-1, False)
    End Sub
    ''' <summary>
    ''' Reads the profile of the entity from the run.
    ''' </summary>
    Public Sub New(ByVal Run As DatabaseRun, ByVal EntityName As String)
        Me.New()
        ParentRun = Run
        ' Reads from whichever table ParentRun names; the name is trimmed before the lookup.
        PopulateFromEntityName(EntityName)
    End Sub
    ''' <summary>
    ''' Sum of the profiles of the listed entities, each weighted by its weight for each fluid.
    ''' </summary>
    Public Sub New(ByVal Run As DatabaseRun, ByVal EntitiesAndWeights As List(Of ItemWeightPair(Of String)))
        Me.New()
        ParentRun = Run
        ' Each member is fetched through the run, and members without data go to EntitiesNotFound.
        PopulateFromListOfEntityNames(EntitiesAndWeights)
    End Sub
    ''' <summary>
    ''' Reads the profile held by the current record of the record set.
    ''' </summary>
    Public Sub New(ByVal Run As DatabaseRun, ByVal RS As FutureRecordSet)
        Me.New()
        ParentRun = Run
        ' The record is always read as a ProfileArrays record, whatever the run's
        ' compressed-profile flag.
        ReadFromRecord(RS)
    End Sub
    ''' <summary>
    ''' An empty profile of the run, to be filled by PopulateFromEntityName.
    ''' </summary>
    Public Sub New(ByVal Run As DatabaseRun, ByVal RatesCalculatedFromCumulatives As Boolean, ByVal DatesTakenFromParentForecastRunTimeStepArray As Boolean)
        Me.New()
        ParentRun = Run
        Me.RatesCalculatedFromCumulatives = RatesCalculatedFromCumulatives
        ' No data is read; dates and arrays stay empty until PopulateFromEntityName or a setter
        ' fills them.
        Me.DatesTakenFromParentForecastRunTimeStepArray = DatesTakenFromParentForecastRunTimeStepArray
    End Sub

#Region "Arrays"
    Public ReadOnly Property UpperBound As Integer
        Get
            ' -1 for an empty profile; loops over 0 To UpperBound then do not run.
            Return m_Dates.Length - 1
        End Get
    End Property
    Public ReadOnly Property Dates As Date()
        Get
            Return m_Dates
        End Get
    End Property
    Public Property DatesArray As Date()
        Get
            Return m_Dates
        End Get
        Set(value As Date())
            ' Nothing is taken as no dates, so UpperBound becomes -1.
            If value Is Nothing Then value = New Date() {}
            Dim NewBound As Integer = value.Length - 1
            ' Every other array is resized with its values kept, new slots getting zero or NaN for
            ' capacities; when the length does not change they are left as they are.
            If NewBound <> UpperBound Then ReDimArrays(NewBound, True)
            ' The given array itself becomes the dates, so later changes to it by the caller
            ' change this profile's dates.
            m_Dates = value
        End Set
    End Property
    Public ReadOnly Property RateAndCumulativeArrays As RateAndCumulativeArray()
        Get
            ' The internal array is returned, so changes to its elements act on the profile.
            Return m_Arrays
        End Get
    End Property

    ''' <summary>
    ''' Sizes every array to NewUpperBound + 1 entries, keeping values if Preserve.
    ''' </summary>
    Public Sub ReDimArrays(ByVal NewUpperBound As Integer, ByVal Preserve As Boolean)
        ' Each per-date array, including each fluid's cumulative, rate and capacity arrays, gets
        ' the new length; capacities fill new slots with NaN, all others with zero. Example: 3
        ' values resized to bound 4 with Preserve keep those 3 and gain 2 fill values.
        m_Dates = Resize(m_Dates, NewUpperBound, Preserve)
        CumulativeOperatingDays = Resize(CumulativeOperatingDays, NewUpperBound, Preserve)
        UptimeFraction = Resize(UptimeFraction, NewUpperBound, Preserve)
        ActiveWells = Resize(ActiveWells, NewUpperBound, Preserve)
        AbandonedWells = Resize(AbandonedWells, NewUpperBound, Preserve)
        FlowingWells = Resize(FlowingWells, NewUpperBound, Preserve)
        ProducingWells = Resize(ProducingWells, NewUpperBound, Preserve)
        InjectingWells = Resize(InjectingWells, NewUpperBound, Preserve)
        ShutInWells = Resize(ShutInWells, NewUpperBound, Preserve)
        LocalReservoirPressure = Resize(LocalReservoirPressure, NewUpperBound, Preserve)
        ReservoirOrInPressure = Resize(ReservoirOrInPressure, NewUpperBound, Preserve)
        OutPressure = Resize(OutPressure, NewUpperBound, Preserve)
        For Each A As RateAndCumulativeArray In m_Arrays
            A.Cumulative = Resize(A.Cumulative, NewUpperBound, Preserve)
            A.Array = Resize(A.Array, NewUpperBound, Preserve)
            A.RateCapacity = Resize(A.RateCapacity, NewUpperBound, Preserve, Double.NaN)
        Next
        ' Shrinking to -1 does not set the flag back to True; Delete and
        ' ReadLastDatePointBeforeGivenDate set it themselves after calling this.
        If NewUpperBound >= 0 Then m_NoDataFound = False
    End Sub
    Private Shared Function Resize(Of T)(ByVal Values() As T, ByVal NewUpperBound As Integer, ByVal Preserve As Boolean, Optional ByVal FillValue As T = Nothing) As T()
        ' Declaring with bound NewUpperBound gives NewUpperBound + 1 elements, and an empty array
        ' for -1.
        Dim Result(NewUpperBound) As T
        Dim Start As Integer = 0
        If Preserve AndAlso Values IsNot Nothing Then
            ' Only the overlap is copied. Example: 5 old values and a new bound of 2 copy 3
            ' values, and the fill loop below then runs from 3 to 2, so it does nothing.
            Start = Math.Min(Values.Length, Result.Length)
            Array.Copy(Values, Result, Start)
        End If
        ' Without Preserve, Start is 0 and every slot gets FillValue, whose default is zero for
        ' Double.
        For i As Integer = Start To NewUpperBound
            Result(i) = FillValue
        Next
        Return Result
    End Function
    Private Shared Function CopyOf(ByVal Values() As Double) As Double()
        ' Nothing gives Nothing; otherwise the clone is an independent array of the same doubles.
        If Values Is Nothing Then Return Nothing
        Return CType(Values.Clone, Double())
    End Function
#End Region

#Region "Fluids"
    ''' <summary>
    ''' Read-only, assigned only in the constructor, each to the element of m_Arrays for its fluid
    ''' index.
    ''' </summary>
    Public ReadOnly Property Oil As RateAndCumulativeArray
    Public ReadOnly Property TotalGas As RateAndCumulativeArray
    Public ReadOnly Property LiftGas As RateAndCumulativeArray
    Public ReadOnly Property ProdGas As RateAndCumulativeArray
    Public ReadOnly Property Water As RateAndCumulativeArray
    Public ReadOnly Property InjectionGas As RateAndCumulativeArray
    Public ReadOnly Property InjectionWater As RateAndCumulativeArray
    Public ReadOnly Property Condensate As RateAndCumulativeArray
    Public ReadOnly Property SolutionGas As RateAndCumulativeArray
    Public ReadOnly Property UserDefinedFluid As RateAndCumulativeArray
    Public ReadOnly Property Liquid As RateAndCumulativeArray
    Public ReadOnly Property PowerSupplied As RateAndCumulativeArray
    Public ReadOnly Property PowerUsed As RateAndCumulativeArray
    Public ReadOnly Property PowerGenerated As RateAndCumulativeArray
    Public ReadOnly Property GHG As RateAndCumulativeArray
    Public ReadOnly Property LiftGasUsed As RateAndCumulativeArray
    Public ReadOnly Property Voidage As RateAndCumulativeArray
    Public ReadOnly Property Replacement As RateAndCumulativeArray
#End Region

    ''' <summary>
    ''' Composition at each date, made when first asked for.
    ''' </summary>
    Public Property Composition As DatabaseCompositionProfile
        Get
            ' Made on first read, so reading this property always leaves m_Composition set; code
            ' that needs to tell whether composition exists checks m_Composition directly.
            If m_Composition Is Nothing Then m_Composition = New DatabaseCompositionProfile(Me)
            Return m_Composition
        End Get
        Set(value As DatabaseCompositionProfile)
            m_Composition = value
        End Set
    End Property

#Region "Status and identity"
    Public ReadOnly Property NoDataFound As Boolean
        Get
            ' Both the flag and the dates must agree that there is data: an empty date array
            ' reports no data even when the flag was cleared.
            Return m_NoDataFound OrElse UpperBound < 0
        End Get
    End Property
    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return m_IsDeleted
        End Get
    End Property
    Public ReadOnly Property EntityNameCaseMismatch As Boolean
        Get
            Return m_EntityNameCaseMismatch
        End Get
    End Property
    Public ReadOnly Property ReadBeforeDatabaseWriteCompleted As Boolean
        Get
            Return m_ReadBeforeDatabaseWriteCompleted
        End Get
    End Property
    Public ReadOnly Property ParentRunName As String
        Get
            ' Until SetParentRunName gives a non-empty name, the run's own name is returned;
            ' setting an empty name brings back that fallback.
            If m_ParentRunName = "" AndAlso ParentRun IsNot Nothing Then Return ParentRun.Name
            Return m_ParentRunName
        End Get
    End Property
    Public Sub SetParentRunName(ByVal Name As String)
        m_ParentRunName = Name
    End Sub
    Public ReadOnly Property DateOfFirstProductionOrInjectionData As Date
        Get
            Return m_DateOfFirstData
        End Get
    End Property
    Public ReadOnly Property DateOfLastProductionOrInjectionData As Date
        Get
            Return m_DateOfLastData
        End Get
    End Property
    ''' <summary>
    ''' Finds the first and last dates at which any produced or injected cumulative changes.
    ''' </summary>
    Public Sub UpdateDatesOfFirstAndLastData()
        ' Reset first, so a profile without activity reports Date.MinValue for both.
        m_DateOfFirstData = Date.MinValue
        m_DateOfLastData = Date.MinValue
        For i As Integer = 0 To UpperBound
            ' The date kept is the one at the end of the interval in which a cumulative changed,
            ' or the first date when a cumulative there is not zero.
            If CumulativesShowActivityInPeriod(i) Then
                If m_DateOfFirstData = Date.MinValue Then m_DateOfFirstData = m_Dates(i)
                m_DateOfLastData = m_Dates(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' True if oil, gas, water or injection cumulatives rise up to date Index (for the first date,
    ''' if any of them is not zero).
    ''' </summary>
    Public Function CumulativesShowActivityInPeriod(ByVal Index As Integer) As Boolean
        ' Only these five fluids count; total gas, lift gas, condensate and the others never mark
        ' activity. Example: an oil cumulative of 100 at index 0 marks the first date active.
        For Each i As Integer In {FluidSet(Of Double).OIL_INDEX, FluidSet(Of Double).PRODUCEDGAS_INDEX, FluidSet(Of Double).WATER_INDEX, FluidSet(Of Double).INJECTIONGAS_INDEX, FluidSet(Of Double).INJECTIONWATER_INDEX}
            ' At the first date the cumulative is compared with zero; a fall in a cumulative also
            ' counts, since only inequality is tested.
            Dim Previous As Double = If(Index > 0, m_Arrays(i).Cumulative(Index - 1), 0)
            If m_Arrays(i).Cumulative(Index) <> Previous Then Return True
        Next
        Return False
    End Function
    Public ReadOnly Property DatesArrayNotStrictlyIncreasing As Boolean
        Get
            ' Equal neighbouring dates count as not increasing; a profile with 0 or 1 dates gives
            ' False.
            For i As Integer = 1 To UpperBound
                If m_Dates(i) <= m_Dates(i - 1) Then Return True
            Next
            Return False
        End Get
    End Property
    Public Sub Delete()
        m_IsDeleted = True
        ' Empties every array; the flag is set on the next line because emptying alone leaves it
        ' as it was.
        ReDimArrays(-1, False)
        m_NoDataFound = True
        ' Dropped, so reading Composition afterwards makes a fresh one.
        m_Composition = Nothing
    End Sub
#End Region

#Region "Derived values"
    ''' <summary>
    ''' Fraction of calendar time operating in the period starting at each date.
    ''' </summary>
    Public Function GetArray_UptimeFraction() As Double()
        ' One entry per date, each from UptimeFractionAt, so it shows effective uptimes rather
        ' than the stored array.
        Dim Result(UpperBound) As Double
        For i As Integer = 0 To UpperBound
            Result(i) = UptimeFractionAt(i)
        Next
        Return Result
    End Function
    Friend Function UptimeFractionAt(ByVal i As Integer) As Double
        ' This branch covers profiles with stored rates, where the stored value is returned as is,
        ' and the last date of cumulative-based profiles, which has no following date to measure
        ' against.
        If Not RatesCalculatedFromCumulatives OrElse i >= UpperBound Then
            If UptimeFraction(i) > 0 OrElse Not RatesCalculatedFromCumulatives Then Return UptimeFraction(i)
            ' At the last date, a stored value that is not positive gives way to the fraction of
            ' the period before it, or to 1 when the profile has only one date.
            If i = 0 Then Return 1
            i -= 1
        End If
        ' Example: dates 1 Jan and 31 Jan (30 days) with operating days 0 and 15 give 15 / 30 =
        ' 0.5; the result is clamped to the range 0 to 1.
        Dim Days As Double = (m_Dates(i + 1) - m_Dates(i)).TotalDays
        ' Duplicate or falling dates give 0 instead of a division by zero or a negative fraction.
        If Days <= 0 Then Return 0
        Return Math.Max(0, Math.Min(1, (CumulativeOperatingDays(i + 1) - CumulativeOperatingDays(i)) / Days))
    End Function
    ''' <summary>
    ''' Operating days over calendar days between the two dates, from the cumulative operating days
    ''' read linearly between dates.
    ''' </summary>
    Public Function AverageUptimeFractionInDateRange(ByVal FromDate As Date, ByVal ToDate As Date) As Double
        Dim Days As Double = (ToDate - FromDate).TotalDays
        If Days <= 0 Then Return 0
        ' Example: operating days 0 at 1 Jan and 30 at 31 Jan; from 1 Jan to 16 Jan gives (15 - 0)
        ' / 15 = 1. Unlike UptimeFractionAt, the result is not clamped.
        Return (InterpolateAtDate(CumulativeOperatingDays, ToDate) - InterpolateAtDate(CumulativeOperatingDays, FromDate)) / Days
    End Function
    ''' <summary>
    ''' Value of a cumulative array at a date, linear between dates and held at the ends.
    ''' </summary>
    Friend Function InterpolateAtDate(ByVal Values() As Double, ByVal AtDate As Date) As Double
        ' An empty profile gives 0; Values needs at least UpperBound + 1 entries.
        If UpperBound < 0 Then Return 0
        If AtDate <= m_Dates(0) Then Return Values(0)
        If AtDate >= m_Dates(UpperBound) Then Return Values(UpperBound)
        ' Searches for the first date at or after AtDate, so the dates must be ascending for the
        ' result to be the neighbouring pair.
        For i As Integer = 1 To UpperBound
            If AtDate <= m_Dates(i) Then
                Dim Span As Double = (m_Dates(i) - m_Dates(i - 1)).TotalDays
                ' Two equal dates take the later value rather than dividing by zero.
                If Span <= 0 Then Return Values(i)
                ' Example: values 0 at 1 Jan and 100 at 11 Jan give 50 at 6 Jan.
                Return Values(i - 1) + (Values(i) - Values(i - 1)) * (AtDate - m_Dates(i - 1)).TotalDays / Span
            End If
        Next
        Return Values(UpperBound)
    End Function
    Private Function PressureArray(ByVal Values() As Double, ByVal IsMetric As Boolean) As Double()
        ' Field units keep the values (factor 1); either way a new array is returned, so the
        ' caller can change it freely.
        Dim Factor As Double = If(IsMetric, 1 / 14.503773773, 1.0#)
        Return Values.Select(Function(v) v * Factor).ToArray
    End Function
    Public Function GetLocalReservoirPressureArray(ByVal IsMetric As Boolean) As Double()
        Return PressureArray(LocalReservoirPressure, IsMetric)
    End Function
    Public Function GetReservoirOrInPressureArray(ByVal IsMetric As Boolean) As Double()
        Return PressureArray(ReservoirOrInPressure, IsMetric)
    End Function
    Public Function GetOutPressureArray(ByVal IsMetric As Boolean) As Double()
        Return PressureArray(OutPressure, IsMetric)
    End Function
    Friend ReadOnly Property CumulativesAsXYfnsOfTime As SetOfCumulativesOrRatesAsXYFns
        Get
            ' Each read builds a new set from the arrays as they are at that moment, so hold the
            ' result rather than reading the property again in a loop.
            Dim Result As New SetOfCumulativesOrRatesAsXYFns
            Result.SetCumulativesOrRates(SetOfCumulativesOrRatesAsXYFns.CumulativesOrRate.IsCumulatives)
            Result.Populate(Me)
            Return Result
        End Get
    End Property
    Friend ReadOnly Property RatesAsXYfnsOfTime As SetOfCumulativesOrRatesAsXYFns
        Get
            Dim Result As New SetOfCumulativesOrRatesAsXYFns
            Result.SetCumulativesOrRates(SetOfCumulativesOrRatesAsXYFns.CumulativesOrRate.IsRates)
            Result.Populate(Me)
            Return Result
        End Get
    End Property
    Friend ReadOnly Property CapacitiesAsXYfnsOfTime As SetOfCumulativesOrRatesAsXYFns
        Get
            Dim Result As New SetOfCumulativesOrRatesAsXYFns
            Result.SetCumulativesOrRates(SetOfCumulativesOrRatesAsXYFns.CumulativesOrRate.IsCapacities)
            Result.Populate(Me)
            Return Result
        End Get
    End Property
#End Region

#Region "Changes to the arrays"
    ''' <summary>
    ''' Produced gas is total gas less lift gas, and liquid is oil plus water, at every date.
    ''' </summary>
    Public Sub CalculateProdGasCumAndLiquidFromOtherArrays()
        For i As Integer = 0 To UpperBound
            ' Overwrites whatever produced gas and liquid cumulatives were there; their rates
            ' follow only when rates are calculated from cumulatives.
            ProdGas.Cumulative(i) = TotalGas.Cumulative(i) - LiftGas.Cumulative(i)
            Liquid.Cumulative(i) = Oil.Cumulative(i) + Water.Cumulative(i)
        Next
    End Sub
    ''' <summary>
    ''' Where cumulatives show activity but no operating days were reported, the whole interval
    ''' counts as operating.
    ''' </summary>
    Public Sub EnsureNonZeroOperatingDaysWhenOperating()
        For i As Integer = 1 To UpperBound
            ' Activity with no rise in operating days means the whole interval is taken as
            ' operating.
            If CumulativeOperatingDays(i) <= CumulativeOperatingDays(i - 1) AndAlso CumulativesShowActivityInPeriod(i) Then
                ' The shift is the calendar days less the recorded difference (zero or negative),
                ' so after it the interval's operating days equal its calendar days. Example: 1
                ' Jan to 31 Jan with operating days 10 and 10 gives a shift of 30, raising index 1
                ' to 40.
                Dim Shift As Double = (m_Dates(i) - m_Dates(i - 1)).TotalDays - (CumulativeOperatingDays(i) - CumulativeOperatingDays(i - 1))
                ' Every later date gets the same shift, so the differences of later intervals are
                ' kept.
                For j As Integer = i To UpperBound
                    CumulativeOperatingDays(j) += Shift
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' One well producing or injecting, or shut in, at each date, as the rates show.
    ''' </summary>
    Public Sub SetUnitWellCountsFromRates()
        For i As Integer = 0 To UpperBound
            ' Uses each fluid's rate for the period starting at date i; produced gas is tested
            ' rather than total gas, so lift gas alone does not make a well producing.
            Dim Producing As Boolean = Oil(i) > 0 OrElse ProdGas(i) > 0 OrElse Water(i) > 0
            Dim Injecting As Boolean = InjectionGas(i) > 0 OrElse InjectionWater(i) > 0
            ActiveWells(i) = 1
            ProducingWells(i) = If(Producing, 1, 0)
            InjectingWells(i) = If(Injecting, 1, 0)
            ' Flowing and shut-in are complements, so at each date they sum to the one active
            ' well.
            FlowingWells(i) = If(Producing OrElse Injecting, 1, 0)
            ShutInWells(i) = If(Producing OrElse Injecting, 0, 1)
            AbandonedWells(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' True if any interval operates for less than a tenth of its calendar days while producing.
    ''' </summary>
    Public ReadOnly Property UptimeFractionsAppearToBeAnomalouslyLow As Boolean
        Get
            For i As Integer = 1 To UpperBound
                ' Pairs activity in the interval ending at date i with the uptime of the period
                ' starting at date i. Example: an uptime of 0.05 at any such date gives True.
                If CumulativesShowActivityInPeriod(i) AndAlso UptimeFractionAt(i) < 0.1 Then Return True
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Adds Factor times another profile with the same dates: cumulatives, rates and well counts
    ''' add; operating days and pressures are taken from the other profile if this one has none.
    ''' </summary>
    Public Sub AddAnotherProfileToMe(ByVal Other As DatabaseProductionProfile, ByVal Factor As Double)
        ' Nothing or an empty profile leaves this one unchanged.
        If Other Is Nothing OrElse Other.NoDataFound Then Exit Sub
        ' An empty profile first takes the other's dates, operating days, uptime and pressures;
        ' these are copied once and never scaled by Factor.
        If UpperBound < 0 Then
            ReDimArrays(Other.UpperBound, False)
            Array.Copy(Other.m_Dates, m_Dates, Other.m_Dates.Length)
            Array.Copy(Other.CumulativeOperatingDays, CumulativeOperatingDays, Other.CumulativeOperatingDays.Length)
            Array.Copy(Other.UptimeFraction, UptimeFraction, Other.UptimeFraction.Length)
            Array.Copy(Other.LocalReservoirPressure, LocalReservoirPressure, Other.LocalReservoirPressure.Length)
            Array.Copy(Other.ReservoirOrInPressure, ReservoirOrInPressure, Other.ReservoirOrInPressure.Length)
            Array.Copy(Other.OutPressure, OutPressure, Other.OutPressure.Length)
            For Each A As RateAndCumulativeArray In m_Arrays
                For i As Integer = 0 To UpperBound
                    ' Capacities start at NaN after ReDimArrays; zero lets the sums below give
                    ' numbers.
                    A.RateCapacity(i) = 0
                Next
            Next
        End If
        If Not m_Dates.SequenceEqual(Other.m_Dates) Then
            ' Different dates: both are read at every date of either, then added date by date.
            Dim AllDates() As Date = m_Dates.Union(Other.m_Dates).OrderBy(Function(d) d).ToArray
            ' The resampled copy computes rates from cumulatives, and TakeArraysFrom takes that
            ' flag too, so after a date merge this profile's rates come from its cumulatives.
            TakeArraysFrom(ResampledTo(AllDates))
            Other = Other.ResampledTo(AllDates)
        End If
        ' The smaller bound keeps both profiles in range.
        Dim n As Integer = Math.Min(UpperBound, Other.UpperBound)
        For f As Integer = 0 To m_Arrays.Length - 1
            For i As Integer = 0 To n
                m_Arrays(f).Cumulative(i) += Factor * Other.m_Arrays(f).Cumulative(i)
                ' The other's rate is taken as it reports it, not its raw array, and added to this
                ' profile's stored rates, which are read only when rates are stored or at the last
                ' date.
                m_Arrays(f).Array(i) += Factor * Other.m_Arrays(f).RatePerCalendarDay(i)
                ' A NaN capacity in either profile makes the sum NaN.
                m_Arrays(f).RateCapacity(i) += Factor * Other.m_Arrays(f).RateCapacity(i)
            Next
        Next
        For i As Integer = 0 To n
            ' Well counts add scaled; operating days, uptime and pressures are not combined here.
            ActiveWells(i) += Factor * Other.ActiveWells(i)
            AbandonedWells(i) += Factor * Other.AbandonedWells(i)
            FlowingWells(i) += Factor * Other.FlowingWells(i)
            ProducingWells(i) += Factor * Other.ProducingWells(i)
            InjectingWells(i) += Factor * Other.InjectingWells(i)
            ShutInWells(i) += Factor * Other.ShutInWells(i)
        Next
        m_NoDataFound = False
    End Sub
    ''' <summary>
    ''' Copies into Target the values at Target's dates, read from this profile (cumulatives
    ''' linearly between dates, other values from the last date at or before).
    ''' </summary>
    Public Sub CopyArraysToProfileWithSubSetOfDates(ByVal Target As DatabaseProductionProfile)
        For i As Integer = 0 To Target.UpperBound
            Dim d As Date = Target.m_Dates(i)
            ' -1 when the target date comes before every date here; capacities, well counts and
            ' pressures of that target date are then left unchanged.
            Dim j As Integer = IndexAtOrBefore(d)
            For f As Integer = 0 To m_Arrays.Length - 1
                ' Rates are not copied; Target is switched below to compute them from these
                ' interpolated cumulatives.
                Target.m_Arrays(f).Cumulative(i) = InterpolateAtDate(m_Arrays(f).Cumulative, d)
                If j >= 0 Then Target.m_Arrays(f).RateCapacity(i) = m_Arrays(f).RateCapacity(j)
            Next
            Target.CumulativeOperatingDays(i) = InterpolateAtDate(CumulativeOperatingDays, d)
            If j >= 0 Then
                Target.ActiveWells(i) = ActiveWells(j) : Target.AbandonedWells(i) = AbandonedWells(j)
                Target.FlowingWells(i) = FlowingWells(j) : Target.ProducingWells(i) = ProducingWells(j)
                Target.InjectingWells(i) = InjectingWells(j) : Target.ShutInWells(i) = ShutInWells(j)
                Target.LocalReservoirPressure(i) = LocalReservoirPressure(j)
                Target.ReservoirOrInPressure(i) = ReservoirOrInPressure(j)
                Target.OutPressure(i) = OutPressure(j)
            End If
        Next
        ' Target's stored rates and uptime are left as they were, but its rates now come from the
        ' cumulatives.
        Target.RatesCalculatedFromCumulatives = True
        Target.EntityName = EntityName
        Target.EntityType = EntityType
        Target.m_NoDataFound = Target.UpperBound < 0
    End Sub
    ''' <summary>
    ''' Copy of the profile read at the given dates.
    ''' </summary>
    Private Function ResampledTo(ByVal NewDates() As Date) As DatabaseProductionProfile
        ' Built with the parameterless constructor, so nothing is read from the database; it
        ' shares this profile's run and entity.
        Dim Result As New DatabaseProductionProfile With {.ParentRun = ParentRun, .Entity = Entity}
        ' Sizing replaces m_Dates, so the new dates are copied in only after it.
        Result.ReDimArrays(NewDates.Length - 1, False)
        Array.Copy(NewDates, Result.m_Dates, NewDates.Length)
        CopyArraysToProfileWithSubSetOfDates(Result)
        Return Result
    End Function
    Private Sub TakeArraysFrom(ByVal Other As DatabaseProductionProfile)
        ' Takes Other's arrays by reference, so from here on both profiles share them; the one
        ' caller passes a copy it does not keep.
        m_Dates = Other.m_Dates
        CumulativeOperatingDays = Other.CumulativeOperatingDays : UptimeFraction = Other.UptimeFraction
        ActiveWells = Other.ActiveWells : AbandonedWells = Other.AbandonedWells : FlowingWells = Other.FlowingWells
        ProducingWells = Other.ProducingWells : InjectingWells = Other.InjectingWells : ShutInWells = Other.ShutInWells
        LocalReservoirPressure = Other.LocalReservoirPressure : ReservoirOrInPressure = Other.ReservoirOrInPressure : OutPressure = Other.OutPressure
        For f As Integer = 0 To m_Arrays.Length - 1
            m_Arrays(f).Cumulative = Other.m_Arrays(f).Cumulative
            m_Arrays(f).Array = Other.m_Arrays(f).Array
            m_Arrays(f).RateCapacity = Other.m_Arrays(f).RateCapacity
        Next
        RatesCalculatedFromCumulatives = Other.RatesCalculatedFromCumulatives
    End Sub
    Private Function IndexAtOrBefore(ByVal d As Date) As Integer
        Dim Result As Integer = -1
        For i As Integer = 0 To UpperBound
            ' Stops at the first later date, so the dates must be ascending. Example: 1 Jan, 1
            ' Feb, 1 Mar and 15 Feb give 1; any date before 1 Jan gives -1.
            If m_Dates(i) <= d Then Result = i Else Exit For
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Copies the arrays from SourceStartIndex on into Target from TargetStartIndex on, times
    ''' Multiplier, added to Target's values if AddToTarget.
    ''' </summary>
    Public Sub CopyArraysTo(ByVal Target As DatabaseProductionProfile, ByVal SourceStartIndex As Integer, ByVal TargetStartIndex As Integer, ByVal Multiplier As Double, ByVal AddToTarget As Boolean)
        ' Copies as many entries as both ranges hold. Example: source bound 9 from 2 (8 entries)
        ' and target bound 4 from 1 (4 entries) give Math.Min(7, 3) + 1 = 4. A start beyond a
        ' bound gives a count below 1, and nothing is copied.
        Dim Count As Integer = Math.Min(UpperBound - SourceStartIndex, Target.UpperBound - TargetStartIndex) + 1
        ' Multiplies Target's old values: 1 adds onto them, 0 overwrites them.
        Dim Keep As Double = If(AddToTarget, 1.0#, 0.0#)
        For k As Integer = 0 To Count - 1
            Dim i As Integer = SourceStartIndex + k, j As Integer = TargetStartIndex + k
            ' A date is filled only where Target has none (Date.MinValue, as after sizing without
            ' Preserve); existing target dates are kept even where they differ.
            If Target.m_Dates(j) = Date.MinValue Then Target.m_Dates(j) = m_Dates(i)
            For f As Integer = 0 To m_Arrays.Length - 1
                Target.m_Arrays(f).Cumulative(j) = Keep * Target.m_Arrays(f).Cumulative(j) + Multiplier * m_Arrays(f).Cumulative(i)
                Target.m_Arrays(f).Array(j) = Keep * Target.m_Arrays(f).Array(j) + Multiplier * m_Arrays(f).RatePerCalendarDay(i)
                Target.m_Arrays(f).RateCapacity(j) = Keep * Target.m_Arrays(f).RateCapacity(j) + Multiplier * m_Arrays(f).RateCapacity(i)
            Next
            ' Operating days, uptime and pressures are always overwritten, neither scaled nor
            ' added.
            Target.CumulativeOperatingDays(j) = CumulativeOperatingDays(i)
            ' Target gets the effective uptime, so it still holds when its own rates are not
            ' calculated from cumulatives.
            Target.UptimeFraction(j) = UptimeFractionAt(i)
            Target.ActiveWells(j) = Keep * Target.ActiveWells(j) + Multiplier * ActiveWells(i)
            Target.AbandonedWells(j) = Keep * Target.AbandonedWells(j) + Multiplier * AbandonedWells(i)
            Target.FlowingWells(j) = Keep * Target.FlowingWells(j) + Multiplier * FlowingWells(i)
            Target.ProducingWells(j) = Keep * Target.ProducingWells(j) + Multiplier * ProducingWells(i)
            Target.InjectingWells(j) = Keep * Target.InjectingWells(j) + Multiplier * InjectingWells(i)
            Target.ShutInWells(j) = Keep * Target.ShutInWells(j) + Multiplier * ShutInWells(i)
            Target.LocalReservoirPressure(j) = LocalReservoirPressure(i)
            Target.ReservoirOrInPressure(j) = ReservoirOrInPressure(i)
            Target.OutPressure(j) = OutPressure(i)
        Next
        Target.EntityName = EntityName
        Target.EntityType = EntityType
        Target.m_NoDataFound = Target.UpperBound < 0
    End Sub
    ''' <summary>
    ''' Makes this profile a single point: the last date of FromProfile before GivenDate (or at it
    ''' when IncludeGivenDate), with its cumulatives and rates.
    ''' </summary>
    Public Sub ReadLastDatePointBeforeGivenDate(ByVal FromProfile As DatabaseProductionProfile, ByVal GivenDate As Date, Optional ByVal IncludeGivenDate As Boolean = True)
        ' Cleared first, so every early exit leaves an empty profile that reports no data.
        ReDimArrays(-1, False)
        m_NoDataFound = True
        If FromProfile Is Nothing OrElse FromProfile.NoDataFound Then Exit Sub
        Dim j As Integer = -1
        For i As Integer = 0 To FromProfile.UpperBound
            ' Keeps the last matching index in array order. Example: dates 1 Jan, 1 Feb, 1 Mar
            ' with GivenDate 1 Feb give 1 when the date is included and 0 when it is not.
            If FromProfile.m_Dates(i) < GivenDate OrElse (IncludeGivenDate AndAlso FromProfile.m_Dates(i) = GivenDate) Then j = i
        Next
        If j < 0 Then Exit Sub
        ReDimArrays(0, False)
        m_Dates(0) = FromProfile.m_Dates(j)
        CumulativeOperatingDays(0) = FromProfile.CumulativeOperatingDays(j)
        ' Uptime and rates come from the period that ends at date j (index j - 1), or from the
        ' first period when j is 0.
        UptimeFraction(0) = FromProfile.UptimeFractionAt(Math.Max(0, j - 1))
        For f As Integer = 0 To m_Arrays.Length - 1
            m_Arrays(f).Cumulative(0) = FromProfile.m_Arrays(f).Cumulative(j)
            m_Arrays(f).Array(0) = FromProfile.m_Arrays(f).RatePerCalendarDay(Math.Max(0, j - 1))
            m_Arrays(f).RateCapacity(0) = FromProfile.m_Arrays(f).RateCapacity(j)
        Next
        LocalReservoirPressure(0) = FromProfile.LocalReservoirPressure(j)
        ReservoirOrInPressure(0) = FromProfile.ReservoirOrInPressure(j)
        OutPressure(0) = FromProfile.OutPressure(j)
        ' With a single date there is no next date to derive rates from, so the stored rates
        ' copied above are reported as they are.
        RatesCalculatedFromCumulatives = False
        EntityName = FromProfile.EntityName
        EntityType = FromProfile.EntityType
        ParentRun = FromProfile.ParentRun
        m_NoDataFound = False
    End Sub
    ''' <summary>
    ''' Copy in which each run of equal dates is reduced to its last entry.
    ''' </summary>
    Public Function GetProfileWithDuplicateDatesRemoved() As DatabaseProductionProfile
        Dim Keep As New List(Of Integer)
        For i As Integer = 0 To UpperBound
            ' Keeps index i when the next date differs, so only runs of equal neighbouring dates
            ' collapse. Example: 1 Jan, 1 Jan, 1 Feb keep indices 1 and 2.
            If i = UpperBound OrElse m_Dates(i + 1) <> m_Dates(i) Then Keep.Add(i)
        Next
        ' Composition is not copied into the result.
        Dim Result As New DatabaseProductionProfile With {.EntityName = EntityName, .EntityType = EntityType, .ParentRun = ParentRun, .Entity = Entity, .RatesCalculatedFromCumulatives = RatesCalculatedFromCumulatives}
        Result.ReDimArrays(Keep.Count - 1, False)
        For k As Integer = 0 To Keep.Count - 1
            Dim i As Integer = Keep(k)
            Result.m_Dates(k) = m_Dates(i)
            Result.CumulativeOperatingDays(k) = CumulativeOperatingDays(i)
            Result.UptimeFraction(k) = UptimeFraction(i)
            For f As Integer = 0 To m_Arrays.Length - 1
                Result.m_Arrays(f).Cumulative(k) = m_Arrays(f).Cumulative(i)
                Result.m_Arrays(f).Array(k) = m_Arrays(f).Array(i)
                Result.m_Arrays(f).RateCapacity(k) = m_Arrays(f).RateCapacity(i)
            Next
            Result.ActiveWells(k) = ActiveWells(i) : Result.AbandonedWells(k) = AbandonedWells(i)
            Result.FlowingWells(k) = FlowingWells(i) : Result.ProducingWells(k) = ProducingWells(i)
            Result.InjectingWells(k) = InjectingWells(i) : Result.ShutInWells(k) = ShutInWells(i)
            Result.LocalReservoirPressure(k) = LocalReservoirPressure(i)
            Result.ReservoirOrInPressure(k) = ReservoirOrInPressure(i)
            Result.OutPressure(k) = OutPressure(i)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Takes a copy of the dates, so the profile keeps them when the forecast run's time-step
    ''' array goes.
    ''' </summary>
    Public Sub CopyDatesArrayFromParentForecastRunTimeStepArray()
        ' After the clone, changes to the array this profile was given no longer reach its dates.
        m_Dates = CType(m_Dates.Clone, Date())
        DatesTakenFromParentForecastRunTimeStepArray = False
    End Sub
#End Region

#Region "Database"
    ''' <summary>
    ''' Reads the record of EntityName in the parent run's ProfileArrays, or its rows in CumulativesandPressures.
    ''' </summary>
    Public Sub PopulateFromEntityName(ByVal Name As String)
        ' The trimmed name is both the query key and what the stored name is compared with.
        EntityName = Trim(Name)
        ' Set before the read, so a missing run or an empty result reports no data.
        m_NoDataFound = True
        If ParentRun Is Nothing Then Exit Sub
        Dim Db As FUTUREDatabase = ParentRun.Database
        Dim Table As New DataTable
        Using cmd As IDbCommand = Db.CreateIDbCommand()
            ' The table name comes from the run; rows are ordered by date only for the
            ' one-row-per-date table, since a compressed profile is one record.
            cmd.CommandText = "SELECT * FROM " & ParentRun.NameOfTableContainingProfiles & " WHERE Run = " & Db.FormattedParameterName("Run") & " AND Name = " & Db.FormattedParameterName("Name") & If(ParentRun.UseCompressedProfiles, "", " ORDER BY DatePoint")
            Dim RunParameter As IDbDataParameter = Db.CreateIDbDataParameter(FutureDataType.ftString)
            RunParameter.ParameterName = Db.FormattedParameterName("Run")
            RunParameter.Value = ParentRun.ID
            cmd.Parameters.Add(RunParameter)
            Dim NameParameter As IDbDataParameter = Db.CreateIDbDataParameter(FutureDataType.ftString)
            NameParameter.ParameterName = Db.FormattedParameterName("Name")
            NameParameter.Value = EntityName
            cmd.Parameters.Add(NameParameter)
            Using Reader As IDataReader = cmd.ExecuteReader()
                Table.Load(Reader)
            End Using
        End Using
        ' Recorded whether or not any row is found.
        m_ReadBeforeDatabaseWriteCompleted = Not ParentRun.ProfilesWriteCompleted
        Dim RS As New FutureRecordSet(Table)
        If Not RS.EOF Then
            ' Set when the name stored in the first row differs from the requested name by ordinal
            ' comparison, for example in letter case only.
            m_EntityNameCaseMismatch = Not String.Equals(CStr(RS.Fields("Name").Value), EntityName, StringComparison.Ordinal)
            ' For compressed profiles only the first record is read; otherwise every row becomes
            ' one date.
            If ParentRun.UseCompressedProfiles Then ReadFromRecord(RS) Else ReadFromRows(Table.Rows)
        End If
        RS.Close()
    End Sub
    Private Shared Function ReadArray(ByVal RS As FutureRecordSet, ByVal FieldName As String, ByVal Compressed As Boolean, ByVal UpperBound As Integer) As Double()
        Dim Value As Object = Nothing
        ' A missing column raises an exception here and is treated like a null value.
        Try
            Value = RS.Fields(FieldName).Value
        Catch ex As Exception
            Value = Nothing
        End Try
        If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
        Dim Result() As Double = ConvertByteArrayToDoubleArray(CType(Value, Byte()), Compressed, UpperBound)
        ' A decoded array of another length is cut or padded with zeros to match the dates.
        If Result IsNot Nothing AndAlso Result.Length <> UpperBound + 1 Then Array.Resize(Result, UpperBound + 1)
        Return Result
    End Function
    Private Sub ReadFromRecord(ByVal RS As FutureRecordSet)
        EntityName = CStr(RS.Fields("Name").Value)
        ' Null flags are read as True.
        Dim Compressed As Boolean = Utilities.RemoveDBNullsFromBoolean(RS.Fields("UsesCompressedArrays").Value, True)
        RatesCalculatedFromCumulatives = Utilities.RemoveDBNullsFromBoolean(RS.Fields("RatesCalculatedFromCumulatives").Value, True)
        Dim DateBytes As Object = RS.Fields("DatePoint").Value
        ' Without a dates field the profile keeps its current arrays and its no-data flag.
        If DateBytes Is Nothing OrElse IsDBNull(DateBytes) Then Exit Sub
        Dim ReadDates() As Date = ConvertByteArrayToDateArray(CType(DateBytes, Byte()))
        Dim ub As Integer = ReadDates.Length - 1
        ReDimArrays(ub, False)
        ' ReDimArrays sized every other array first; the decoded array then replaces the dates
        ' directly.
        m_Dates = ReadDates
        For f As Integer = 0 To m_Arrays.Length - 1
            Dim Name As String = FluidColumnNames(f)
            Dim Values() As Double = ReadArray(RS, Name, Compressed, ub)
            ' A missing column leaves the zero array from ReDimArrays, or NaN for capacities.
            If Values IsNot Nothing Then m_Arrays(f).Cumulative = Values
            Values = ReadArray(RS, Name & "PerCalendarDay", Compressed, ub)
            If Values IsNot Nothing Then m_Arrays(f).Array = Values
            ' Condensate and solution gas have no capacity columns, and WriteArraysToDatabase
            ' skips them the same way, so their capacities stay NaN.
            If f = FluidSet(Of Double).CONDENSATE_INDEX OrElse f = FluidSet(Of Double).SOLUTIONGAS_INDEX Then Continue For
            Values = ReadArray(RS, Name & "Capacity", Compressed, ub)
            If Values IsNot Nothing Then m_Arrays(f).RateCapacity = Values
        Next
        ' If with two arguments keeps the current array when the column gives Nothing.
        CumulativeOperatingDays = If(ReadArray(RS, "OperatingDays", Compressed, ub), CumulativeOperatingDays)
        UptimeFraction = If(ReadArray(RS, "UptimeFraction", Compressed, ub), UptimeFraction)
        ActiveWells = If(ReadArray(RS, "ActiveWells", Compressed, ub), ActiveWells)
        AbandonedWells = If(ReadArray(RS, "AbandonedWells", Compressed, ub), AbandonedWells)
        FlowingWells = If(ReadArray(RS, "FlowingWells", Compressed, ub), FlowingWells)
        ProducingWells = If(ReadArray(RS, "ProducingWells", Compressed, ub), ProducingWells)
        InjectingWells = If(ReadArray(RS, "InjectingWells", Compressed, ub), InjectingWells)
        ShutInWells = If(ReadArray(RS, "ShutInWells", Compressed, ub), ShutInWells)
        LocalReservoirPressure = If(ReadArray(RS, "LocalReservoirPressure", Compressed, ub), LocalReservoirPressure)
        ReservoirOrInPressure = If(ReadArray(RS, "ReservoirOrInPressure", Compressed, ub), ReservoirOrInPressure)
        OutPressure = If(ReadArray(RS, "OutPressure", Compressed, ub), OutPressure)
        For c As Integer = 0 To CompositionSet(Of Double()).UpperBound
            Dim Values() As Double = ReadArray(RS, DatabaseCompositionProfile.ColumnNames(c), Compressed, ub)
            ' Composition is reached, and so created, only for a column that has a value.
            If Values IsNot Nothing Then Composition.CompositionArrays(c) = Values
        Next
        m_NoDataFound = ub < 0
        UpdateDatesOfFirstAndLastData()
    End Sub
    ''' <summary>
    ''' Reads rows of CumulativesandPressures in date order, as CreateDataTableOfRows makes them.
    ''' No period starts at the last date, so it has no rates.
    ''' </summary>
    Private Sub ReadFromRows(ByVal Rows As DataRowCollection)
        ReDimArrays(Rows.Count - 1, False)
        For i As Integer = 0 To UpperBound
            ' Rates, uptime and pressures of the period from date i to date i + 1 are on the next
            ' row, as CreateDataTableOfRows writes them. Example: rows for 1 Jan and 1 Feb give
            ' index 0 the rates of the 1 Feb row.
            Dim Row As DataRow = Rows(i), PeriodEnd As DataRow = Rows(Math.Min(i + 1, UpperBound))
            m_Dates(i) = RemoveDBNullsFromDate(Row("DatePoint"))
            CumulativeOperatingDays(i) = RemoveDBNulls(Row("OperatingDays"))
            ' At the last index PeriodEnd is the same row, so the uptime and pressures of the
            ' final period are read again for the last date.
            UptimeFraction(i) = RemoveDBNulls(PeriodEnd("UptimeFraction"))
            LocalReservoirPressure(i) = RemoveDBNulls(PeriodEnd("LocalReservoirPressure"))
            ReservoirOrInPressure(i) = RemoveDBNulls(PeriodEnd("ReservoirOrInPressure"))
            OutPressure(i) = RemoveDBNulls(PeriodEnd("OutPressure"))
            For f As Integer = 0 To m_Arrays.Length - 1
                ' Liquid has no column in this table and keeps zero cumulatives.
                If RowColumnNames(f) Is Nothing Then Continue For
                m_Arrays(f).Cumulative(i) = RemoveDBNulls(Row(RowColumnNames(f)))
                ' The last date has no following row, so its stored rates stay zero.
                If i < UpperBound Then m_Arrays(f).Array(i) = RemoveDBNulls(PeriodEnd(RowColumnNames(f) & "PerCalendarDay"))
            Next
        Next
        m_NoDataFound = UpperBound < 0
        UpdateDatesOfFirstAndLastData()
    End Sub
    ''' <summary>
    ''' Sum of the profiles of the listed entities in the parent run, each fluid weighted by the
    ''' entity's weight for it. Entities without a profile are listed in EntitiesNotFound.
    ''' </summary>
    Public Sub PopulateFromListOfEntityNames(ByVal EntitiesAndWeights As List(Of ItemWeightPair(Of String)))
        ' Cleared on each call, so it lists only the misses of this one.
        EntitiesNotFound.Clear()
        If ParentRun Is Nothing OrElse EntitiesAndWeights Is Nothing Then Exit Sub
        For Each Pair As ItemWeightPair(Of String) In EntitiesAndWeights
            Dim Member As DatabaseProductionProfile = ParentRun.GetDatabaseProfile(Pair.Item)
            If Member Is Nothing OrElse Member.NoDataFound Then
                EntitiesNotFound.Add(Pair.Item)
                Continue For
            End If
            ' Found before the add, since adding makes the profile non-empty.
            Dim FirstMember As Boolean = UpperBound < 0
            If Pair.Weight IsNot Nothing Then
                ' Each fluid is weighted separately, on a copy of the member's profile.
                Dim Weighted As DatabaseProductionProfile = Member.ResampledTo(Member.m_Dates)
                For f As Integer = 0 To m_Arrays.Length - 1
                    Dim w As Double = Pair.Weight(f)
                    For i As Integer = 0 To Weighted.UpperBound
                        ' Only cumulatives and capacities are scaled; the copy's rates follow from
                        ' the scaled cumulatives.
                        Weighted.m_Arrays(f).Cumulative(i) *= w
                        Weighted.m_Arrays(f).RateCapacity(i) *= w
                    Next
                Next
                Member = Weighted
            End If
            AddAnotherProfileToMe(Member, 1)
            ' The first member added decides whether the sum keeps rates as stored or computes
            ' them.
            If FirstMember Then RatesCalculatedFromCumulatives = Member.RatesCalculatedFromCumulatives
        Next
        m_NoDataFound = UpperBound < 0
    End Sub
    ''' <summary>
    ''' Adds the profile as one record of the ProfileArrays insert.
    ''' </summary>
    Friend Sub WriteArraysToDatabase(ByVal RunId As String, ByVal SqlInsert As SqlInsertStringForProfileArray)
        ' First and last dates are refreshed so the written values match the arrays.
        UpdateDatesOfFirstAndLastData()
        With SqlInsert
            .ChangeValue("Run", RunId)
            .ChangeValue("Name", EntityName)
            ' Entities that are not EntityInModel get a null EntityId.
            .ChangeValue("EntityId", If(TypeOf Entity Is EntityInModel, CType(Entity, EntityInModel).Id, Nothing))
            .ChangeValue("DateOfFirstData", If(m_DateOfFirstData = Date.MinValue, Nothing, CObj(m_DateOfFirstData)))
            .ChangeValue("DateOfLastData", If(m_DateOfLastData = Date.MinValue, Nothing, CObj(m_DateOfLastData)))
            ' Arrays are always written with the compressed flag True, matching the flag this
            ' column records.
            .ChangeValue("UsesCompressedArrays", True)
            .ChangeValue("RatesCalculatedFromCumulatives", RatesCalculatedFromCumulatives)
            .ChangeValue("DatePoint", ConvertDateArrayToByteArray(m_Dates))
            For f As Integer = 0 To m_Arrays.Length - 1
                Dim Name As String = FluidColumnNames(f)
                .ChangeValue(Name, ConvertDoubleArrayToByteArray(m_Arrays(f).Cumulative, True))
                ' The effective rates are written rather than the raw array, so a profile read
                ' back keeps its rates whatever its flag.
                .ChangeValue(Name & "PerCalendarDay", ConvertDoubleArrayToByteArray(m_Arrays(f).GetArray_RatePerCalendarDay(False), True))
                If f <> FluidSet(Of Double).CONDENSATE_INDEX AndAlso f <> FluidSet(Of Double).SOLUTIONGAS_INDEX Then
                    .ChangeValue(Name & "Capacity", ConvertDoubleArrayToByteArray(m_Arrays(f).RateCapacity, True))
                End If
            Next
            .ChangeValue("OperatingDays", ConvertDoubleArrayToByteArray(CumulativeOperatingDays, True))
            ' Likewise the effective uptime, from GetArray_UptimeFraction.
            .ChangeValue("UptimeFraction", ConvertDoubleArrayToByteArray(GetArray_UptimeFraction, True))
            .ChangeValue("ActiveWells", ConvertDoubleArrayToByteArray(ActiveWells, True))
            .ChangeValue("AbandonedWells", ConvertDoubleArrayToByteArray(AbandonedWells, True))
            .ChangeValue("FlowingWells", ConvertDoubleArrayToByteArray(FlowingWells, True))
            .ChangeValue("ProducingWells", ConvertDoubleArrayToByteArray(ProducingWells, True))
            .ChangeValue("InjectingWells", ConvertDoubleArrayToByteArray(InjectingWells, True))
            .ChangeValue("ShutInWells", ConvertDoubleArrayToByteArray(ShutInWells, True))
            .ChangeValue("LocalReservoirPressure", ConvertDoubleArrayToByteArray(LocalReservoirPressure, True))
            .ChangeValue("ReservoirOrInPressure", ConvertDoubleArrayToByteArray(ReservoirOrInPressure, True))
            .ChangeValue("OutPressure", ConvertDoubleArrayToByteArray(OutPressure, True))
            ' m_Composition is tested directly, so writing never creates an empty composition.
            Dim NoComposition As Boolean = m_Composition Is Nothing OrElse m_Composition.NoDataFound
            .ChangeValue("NoCompositionData", NoComposition)
            ' Composition columns go out only when the insert supports them; NoCompositionData is
            ' always set.
            If TypeOf SqlInsert Is SqlInsertStringForProfileAndCompositionArray Then
                For c As Integer = 0 To CompositionSet(Of Double()).UpperBound
                    .ChangeValue(DatabaseCompositionProfile.ColumnNames(c), If(NoComposition, Nothing, ConvertDoubleArrayToByteArray(m_Composition.CompositionArrays(c), True)))
                Next
            End If
            ' Queues the record; the caller's SubmitGroup sends the group.
            .SubmitCurrentValuesToGroup()
        End With
    End Sub
    ''' <summary>
    ''' Copy whose time steps are merged so that each lasts at least MinimumDaysInTimeStep (the
    ''' last date is always kept). Cumulatives carry over; rates come from them.
    ''' </summary>
    Friend Function MergedProfile(ByVal MinimumDaysInTimeStep As Double) As DatabaseProductionProfile
        Dim Keep As New List(Of Date)
        For i As Integer = 0 To UpperBound
            ' Keeps the first and last dates and each date at least MinimumDaysInTimeStep after
            ' the last kept one. Example: days 0, 5, 10, 31, 33 with a minimum of 10 keep 0, 10,
            ' 31, 33.
            If i = 0 OrElse i = UpperBound OrElse (m_Dates(i) - Keep(Keep.Count - 1)).TotalDays >= MinimumDaysInTimeStep Then Keep.Add(m_Dates(i))
        Next
        ' A short final step drops the date before the last one, unless only two dates remain. In
        ' the example, 33 - 31 = 2 drops 31, leaving 0, 10, 33.
        If Keep.Count > 1 AndAlso (Keep(Keep.Count - 1) - Keep(Keep.Count - 2)).TotalDays < MinimumDaysInTimeStep AndAlso Keep.Count > 2 Then Keep.RemoveAt(Keep.Count - 2)
        ' The merged copy has no parent run set.
        Dim Result As New DatabaseProductionProfile With {.EntityName = EntityName, .EntityType = EntityType, .Entity = Entity}
        Result.ReDimArrays(Keep.Count - 1, False)
        Keep.CopyTo(Result.m_Dates)
        ' The kept dates are dates of this profile, so their cumulatives are copied exactly, and
        ' the copy's rates come from them.
        CopyArraysToProfileWithSubSetOfDates(Result)
        If m_Composition IsNot Nothing AndAlso Not m_Composition.NoDataFound Then
            For c As Integer = 0 To CompositionSet(Of Double()).UpperBound
                For i As Integer = 0 To Result.UpperBound
                    Dim j As Integer = IndexAtOrBefore(Result.m_Dates(i))
                    ' Each kept date takes the composition of the last source date at or before
                    ' it.
                    If j >= 0 Then Result.Composition.CompositionArrays(c)(i) = m_Composition.CompositionArrays(c)(j)
                Next
            Next
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Writes the profile to the run, merging time steps shorter than MinimumDaysInTimeStep.
    ''' Returns the number of time steps written.
    ''' </summary>
    Public Function WriteToDatabaseRunWithTimeStepMerging(ByVal Run As DatabaseRun, ByVal MinimumDaysInTimeStep As Double) As Integer
        ' A minimum of zero or less writes this profile unmerged.
        Dim ToWrite As DatabaseProductionProfile = If(MinimumDaysInTimeStep > 0, MergedProfile(MinimumDaysInTimeStep), Me)
        If Not Run.UseCompressedProfiles Then
            ' Passes 0, since ToWrite is already merged.
            ToWrite.WriteToCumulativesAndPressuresTableWithTimestepMerging(Run.Database, Run.ID, 0)
            ' The count is the number of dates written.
            Return ToWrite.UpperBound + 1
        End If
        ' One insert group per call, holding this single record.
        Dim Insert As New SqlInsertStringForProfileArray(Run.Database)
        ToWrite.WriteArraysToDatabase(Run.ID, Insert)
        Insert.SubmitGroup()
        Return ToWrite.UpperBound + 1
    End Function
    Public Sub WriteToCumulativesAndPressuresTableWithTimestepMerging(ByVal Database As FUTUREDatabase, ByVal RunId As String, ByVal MinimumDaysInTimeStep As Double)
        Dim ToWrite As DatabaseProductionProfile = If(MinimumDaysInTimeStep > 0, MergedProfile(MinimumDaysInTimeStep), Me)
        Dim Insert As New SqlInsertStringForProductionProfile(Database)
        ' Each column of the row table is written under its own name, with Run, Name and EntityId
        ' added to every row.
        For Each Row As DataRow In ToWrite.CreateDataTableOfRows().Rows
            Insert.ChangeValue("Run", RunId)
            Insert.ChangeValue("Name", ToWrite.EntityName)
            Insert.ChangeValue("EntityId", If(TypeOf ToWrite.Entity Is EntityInModel, CType(ToWrite.Entity, EntityInModel).Id, Nothing))
            For Each Column As DataColumn In Row.Table.Columns
                Insert.ChangeValue(Column.ColumnName, Row(Column))
            Next
            Insert.SubmitCurrentValuesToGroup()
        Next
        Insert.SubmitGroup()
    End Sub
    ''' <summary>
    ''' One row per date as CumulativesandPressures holds it: the cumulatives at the date, and the
    ''' rates, uptime and pressures over the period that ends at it (none on the first row), as a
    ''' forecast writes them.
    ''' </summary>
    Friend Function CreateDataTableOfRows() As DataTable
        Dim Table As New DataTable(EntityName)
        Table.Columns.Add("DatePoint", GetType(Date))
        ' Columns: each named fluid's cumulative then its PerCalendarDay rate, Liquid left out,
        ' then the six columns that follow.
        For Each Name As String In RowColumnNames.Where(Function(n) n IsNot Nothing).SelectMany(Function(n) {n, n & "PerCalendarDay"}).Concat({"OperatingDays", "CalendarDaysInPeriod", "UptimeFraction", "LocalReservoirPressure", "ReservoirOrInPressure", "OutPressure"})
            Table.Columns.Add(Name, GetType(Double))
        Next
        ' On the first row the rate, calendar day, uptime and pressure columns stay DBNull.
        For i As Integer = 0 To UpperBound
            Dim Row As DataRow = Table.NewRow
            Row("DatePoint") = m_Dates(i)
            Row("OperatingDays") = CumulativeOperatingDays(i)
            For f As Integer = 0 To m_Arrays.Length - 1
                If RowColumnNames(f) Is Nothing Then Continue For
                Row(RowColumnNames(f)) = m_Arrays(f).Cumulative(i)
                ' The rate of the period from date i - 1 to date i goes on row i. Example: 1 Jan
                ' and 1 Feb put January's rate on the 1 Feb row, with 31 calendar days.
                If i > 0 Then Row(RowColumnNames(f) & "PerCalendarDay") = m_Arrays(f).RatePerCalendarDay(i - 1)
            Next
            If i > 0 Then
                Row("CalendarDaysInPeriod") = (m_Dates(i) - m_Dates(i - 1)).TotalDays
                ' Uptime and pressures move to the row that ends their period as well, which is
                ' where ReadFromRows reads them back.
                Row("UptimeFraction") = UptimeFractionAt(i - 1)
                Row("LocalReservoirPressure") = LocalReservoirPressure(i - 1)
                Row("ReservoirOrInPressure") = ReservoirOrInPressure(i - 1)
                Row("OutPressure") = OutPressure(i - 1)
            End If
            Table.Rows.Add(Row)
        Next
        Return Table
    End Function
    ''' <summary>
    ''' One row per date with the cumulatives, rates, operating days, well counts and pressures.
    ''' </summary>
    Public Function CreateDataTableForProfiles() As DataTable
        Dim Table As New DataTable(EntityName)
        Table.Columns.Add("Date", GetType(Date))
        For f As Integer = 0 To m_Arrays.Length - 1
            ' Unlike CreateDataTableOfRows, every fluid is included, Liquid too.
            Table.Columns.Add(FluidColumnNames(f) & "Cumulative", GetType(Double))
            Table.Columns.Add(FluidColumnNames(f) & "PerCalendarDay", GetType(Double))
        Next
        For Each Name As String In {"OperatingDays", "ActiveWells", "AbandonedWells", "FlowingWells", "ProducingWells", "InjectingWells", "ShutInWells", "LocalReservoirPressure", "ReservoirOrInPressure", "OutPressure"}
            Table.Columns.Add(Name, GetType(Double))
        Next
        For i As Integer = 0 To UpperBound
            Dim Row As DataRow = Table.NewRow
            Row("Date") = m_Dates(i)
            For f As Integer = 0 To m_Arrays.Length - 1
                Row(FluidColumnNames(f) & "Cumulative") = m_Arrays(f).Cumulative(i)
                ' Rates stay at the index of the period's start date, with no shift to the next
                ' row.
                Row(FluidColumnNames(f) & "PerCalendarDay") = m_Arrays(f).RatePerCalendarDay(i)
            Next
            Row("OperatingDays") = CumulativeOperatingDays(i)
            Row("ActiveWells") = ActiveWells(i) : Row("AbandonedWells") = AbandonedWells(i)
            Row("FlowingWells") = FlowingWells(i) : Row("ProducingWells") = ProducingWells(i)
            Row("InjectingWells") = InjectingWells(i) : Row("ShutInWells") = ShutInWells(i)
            Row("LocalReservoirPressure") = LocalReservoirPressure(i)
            Row("ReservoirOrInPressure") = ReservoirOrInPressure(i)
            Row("OutPressure") = OutPressure(i)
            Table.Rows.Add(Row)
        Next
        Return Table
    End Function
#End Region

#Region "Well information"
    ''' <summary>
    ''' Looks up, in the given model, the well of this profile: its field, reservoir, node,
    ''' project, project group, start date and category memberships.
    ''' </summary>
    Public Sub GetCategoryLookupAndOtherWellInformation(ByVal ModelForWellInfo As Object)
        ' Cleared first, so a failed lookup leaves no information from a previous call.
        m_WellInformation.Clear()
        m_CategoryLookup.Clear()
        If ModelForWellInfo Is Nothing Then Exit Sub
        ' Anything other than a Model leaves both lookups empty.
        Dim TheModel As Model = TryCast(ModelForWellInfo, Model)
        If TheModel Is Nothing Then Exit Sub
        Dim W As Object = TheModel.EntityFoundFromName(EntityName)
        ' Only wells found by the profile's entity name are looked up.
        If W Is Nothing OrElse Not TypeOf W Is Well Then Exit Sub
        ' Looked up late-bound: a link the well does not have leaves that item empty.
        TryStore("FieldName", Function() W.ParentReservoir.ParentField.Name)
        TryStore("ReservoirName", Function() W.ParentReservoir.Name)
        TryStore("NodeName", Function() W.ParentNode.Name)
        TryStore("ProjectName", Function() W.Project.Name)
        TryStore("ProjectGroupName", Function() W.Project.ParentProjectGroup.Name)
        ' Stored as found; WellInformation_StartDate converts it and gives Date.MinValue for
        ' Nothing.
        TryStore("StartDate", Function() W.StartDate)
        For Each TheCategorisation As Categorisation In TheModel.Categorisations
            Dim CategorisationName As String = TheCategorisation.Name
            ' TryStore runs the lambda at once, so each pass reads its own categorisation.
            TryStore("Category:" & CategorisationName, Function() W.GetCategory(TheCategorisation).Name)
            Dim CategoryName As Object = WellInformation("Category:" & CategorisationName)
            ' Only categories whose name could be read go into the lookup; FindCategoryName gives
            ' "" for the others.
            If CategoryName IsNot Nothing Then m_CategoryLookup(CategorisationName) = CStr(CategoryName)
        Next
    End Sub
    Private Sub TryStore(ByVal Key As String, ByVal Getter As Func(Of Object))
        Try
            ' Any exception from the getter stores Nothing, so the key exists even when its lookup
            ' failed.
            m_WellInformation(Key) = Getter()
        Catch ex As Exception
            m_WellInformation(Key) = Nothing
        End Try
    End Sub
    Private Function WellInformation(ByVal Key As String) As Object
        Dim Value As Object = Nothing
        ' A key never stored gives Nothing.
        m_WellInformation.TryGetValue(Key, Value)
        Return Value
    End Function
    Public Function FindCategoryName(ByVal CategorisationName As String) As String
        Dim Value As String = Nothing
        If m_CategoryLookup.TryGetValue(CategorisationName, Value) Then Return Value
        Return ""
    End Function
    Public ReadOnly Property WellInformation_FieldName As String
        Get
            ' These properties read what GetCategoryLookupAndOtherWellInformation stored; before
            ' it runs, or where a lookup failed, the stored value is Nothing.
            Return CStr(WellInformation("FieldName"))
        End Get
    End Property
    Public ReadOnly Property WellInformation_ReservoirName As String
        Get
            Return CStr(WellInformation("ReservoirName"))
        End Get
    End Property
    Public ReadOnly Property WellInformation_NodeName As String
        Get
            Return CStr(WellInformation("NodeName"))
        End Get
    End Property
    Public ReadOnly Property WellInformation_ProjectName As String
        Get
            Return CStr(WellInformation("ProjectName"))
        End Get
    End Property
    Public ReadOnly Property WellInformation_ProjectGroupName As String
        Get
            Return CStr(WellInformation("ProjectGroupName"))
        End Get
    End Property
    Public ReadOnly Property WellInformation_StartDate As Date
        Get
            Dim Value As Object = WellInformation("StartDate")
            ' A missing or failed start date gives Date.MinValue.
            If Value Is Nothing Then Return Date.MinValue
            Return CDate(Value)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Cumulatives, rates per calendar day and rate capacities of one fluid of the profile.
    ''' </summary>
    Public Class RateAndCumulativeArray

        Public ReadOnly ParentProfile As DatabaseProductionProfile
        Public ReadOnly FluidIndex As Integer
        ''' <summary>
        ''' Cumulative at each date, its length kept equal to the dates by the parent's resizing.
        ''' </summary>
        Public Cumulative() As Double
        ''' <summary>
        ''' Capacity at each date; NaN means unspecified, the value new slots get from ReDimArrays.
        ''' </summary>
        Public RateCapacity() As Double
        ''' <summary>
        ''' Stored rate per calendar day of the period starting at each date, read only when rates
        ''' are stored or at the last date.
        ''' </summary>
        Public Array() As Double

        Friend Sub New(ByVal Parent As DatabaseProductionProfile, ByVal FluidIndex As Integer)
            ParentProfile = Parent
            Me.FluidIndex = FluidIndex
        End Sub

        Private ReadOnly Property MetricFactor As Double
            Get
                ' Gas fluids take the gas factor; the user fluid, power and GHG values are
                ' unscaled; every other fluid takes the liquid factor.
                Select Case FluidIndex
                    Case FluidSet(Of Double).TOTALGAS_INDEX, FluidSet(Of Double).LIFTGAS_INDEX, FluidSet(Of Double).PRODUCEDGAS_INDEX,
                         FluidSet(Of Double).INJECTIONGAS_INDEX, FluidSet(Of Double).SOLUTIONGAS_INDEX, FluidSet(Of Double).LIFTGASUSED_INDEX
                        Return KSCF_TO_KM3
                    Case FluidSet(Of Double).USERDEFINEDFLUID_INDEX, FluidSet(Of Double).POWERSUPPLIED_INDEX, FluidSet(Of Double).POWERUSED_INDEX,
                         FluidSet(Of Double).POWERGENERATED_INDEX, FluidSet(Of Double).GHG_INDEX
                        Return 1
                    Case Else
                        Return LIQUID_TO_METRIC
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Rate per calendar day for the period starting at Index: from the cumulatives when the
        ''' profile's rates are calculated from them, otherwise as stored.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As Double
            Get
                Return RatePerCalendarDay(Index)
            End Get
            Set(value As Double)
                ' Writes the stored rate even when rates come from cumulatives, in which case the
                ' getter ignores it except at the last date.
                Array(Index) = value
            End Set
        End Property
        Public ReadOnly Property RatePerCalendarDay(ByVal Index As Integer) As Double
            Get
                ' Example: cumulatives 0 and 300 at dates 30 days apart give 10 per day; the last
                ' date has no next date, so its stored rate is returned.
                If ParentProfile.RatesCalculatedFromCumulatives AndAlso Index < ParentProfile.UpperBound Then
                    Dim Days As Double = (ParentProfile.m_Dates(Index + 1) - ParentProfile.m_Dates(Index)).TotalDays
                    ' Duplicate or falling dates give a rate of zero.
                    If Days <= 0 Then Return 0
                    Return (Cumulative(Index + 1) - Cumulative(Index)) / Days
                End If
                Return Array(Index)
            End Get
        End Property
        Public ReadOnly Property Rate(ByVal Index As Integer) As Double
            Get
                Return RatePerCalendarDay(Index)
            End Get
        End Property
        Public ReadOnly Property Cumulative_Metric(ByVal Index As Integer) As Double
            Get
                Return Cumulative(Index) * MetricFactor
            End Get
        End Property
        ''' <summary>
        ''' Rates per calendar day (less the base rate at the period start, if a base is given) of
        ''' the periods that overlap the two dates.
        ''' </summary>
        Private Function RatesInDateRange(ByVal FromDate As Date, ByVal ToDate As Date, ByVal BaseRates As xyFunction) As List(Of Double)
            Dim Result As New List(Of Double)
            For i As Integer = 0 To ParentProfile.UpperBound
                ' Period i runs from date i to date i + 1, and the last date's period is that date
                ' alone; a period counts when it overlaps the range with both ends included.
                ' Example: 1 Jan, 1 Feb, 1 Mar and 15 Jan to 20 Jan take only period 0.
                Dim PeriodEnd As Date = If(i < ParentProfile.UpperBound, ParentProfile.m_Dates(i + 1), ParentProfile.m_Dates(i))
                If PeriodEnd >= FromDate AndAlso ParentProfile.m_Dates(i) <= ToDate Then
                    Dim r As Double = RatePerCalendarDay(i)
                    ' The base is read at the period's start date as an OLE Automation date
                    ' number.
                    If BaseRates IsNot Nothing Then r -= BaseRates.f(ParentProfile.m_Dates(i).ToOADate, True, True, 0)
                    Result.Add(r)
                End If
            Next
            Return Result
        End Function
        Public Function MaxCalDayRateInDateRange(ByVal FromDate As Date, ByVal ToDate As Date) As Double
            Dim Rates As List(Of Double) = RatesInDateRange(FromDate, ToDate, Nothing)
            ' No overlapping period gives 0 rather than the exception Max raises on an empty list.
            If Rates.Count = 0 Then Return 0
            Return Rates.Max
        End Function
        Public Function MinCalDayRateInDateRange(ByVal FromDate As Date, ByVal ToDate As Date) As Double
            Dim Rates As List(Of Double) = RatesInDateRange(FromDate, ToDate, Nothing)
            If Rates.Count = 0 Then Return 0
            Return Rates.Min
        End Function
        Public Function MaxDifferenceInCalDayRateInDateRange(ByVal BaseRates As xyFunction, ByVal FromDate As Date, ByVal ToDate As Date) As Double
            Dim Rates As List(Of Double) = RatesInDateRange(FromDate, ToDate, BaseRates)
            If Rates.Count = 0 Then Return 0
            Return Rates.Max
        End Function
        Public Function MinDifferenceInCalDayRateInDateRange(ByVal BaseRates As xyFunction, ByVal FromDate As Date, ByVal ToDate As Date) As Double
            Dim Rates As List(Of Double) = RatesInDateRange(FromDate, ToDate, BaseRates)
            If Rates.Count = 0 Then Return 0
            Return Rates.Min
        End Function

        Public ReadOnly Property RatePerProductionDay(ByVal Index As Integer) As Double
            Get
                ' Example: 10 per calendar day at an uptime of 0.5 gives 20 per production day;
                ' zero uptime gives 0.
                Dim Uptime As Double = ParentProfile.UptimeFractionAt(Index)
                If Uptime <= 0 Then Return 0
                Return RatePerCalendarDay(Index) / Uptime
            End Get
        End Property
        Public ReadOnly Property RatePerCalendarDay_Metric(ByVal Index As Integer) As Double
            Get
                Return RatePerCalendarDay(Index) * MetricFactor
            End Get
        End Property
        Public ReadOnly Property RatePerProductionDay_Metric(ByVal Index As Integer) As Double
            Get
                Return RatePerProductionDay(Index) * MetricFactor
            End Get
        End Property
        ''' <summary>
        ''' Increase of the cumulative between the two dates over the calendar days between them.
        ''' </summary>
        Public Function AverageCalDayRateInDateRange(ByVal FromDate As Date, ByVal ToDate As Date) As Double
            Dim Days As Double = (ToDate - FromDate).TotalDays
            If Days <= 0 Then Return 0
            ' Example: cumulatives 0 at 1 Jan and 310 at 1 Feb; 1 Jan to 11 Jan interpolates 100,
            ' giving 10 per day.
            Return (ParentProfile.InterpolateAtDate(Cumulative, ToDate) - ParentProfile.InterpolateAtDate(Cumulative, FromDate)) / Days
        End Function

        Private Function RateArray(ByVal PerProductionDay As Boolean, ByVal IsMetric As Boolean, ByVal NaNWhenNotFlowing As Boolean) As Double()
            Dim ub As Integer = ParentProfile.UpperBound
            Dim Result(ub) As Double
            Dim Factor As Double = If(IsMetric, MetricFactor, 1.0#)
            For i As Integer = 0 To ub
                Dim Rate As Double = If(PerProductionDay, RatePerProductionDay(i), RatePerCalendarDay(i))
                ' With NaNWhenNotFlowing, a rate of exactly zero becomes NaN; the factor applies
                ' only to other rates.
                If NaNWhenNotFlowing AndAlso Rate = 0 Then Result(i) = Double.NaN Else Result(i) = Rate * Factor
            Next
            Return Result
        End Function
        Public Function GetArray_RatePerCalendarDay(Optional ByVal NaNWhenNotFlowing As Boolean = False) As Double()
            Return RateArray(False, False, NaNWhenNotFlowing)
        End Function
        Public Function GetArray_RatePerProductionDay(Optional ByVal NaNWhenNotFlowing As Boolean = False) As Double()
            Return RateArray(True, False, NaNWhenNotFlowing)
        End Function
        Public Function GetArray_RatePerCalendarDay_Metric(Optional ByVal NaNWhenNotFlowing As Boolean = False) As Double()
            Return RateArray(False, True, NaNWhenNotFlowing)
        End Function
        Public Function GetArray_RatePerProductionDay_Metric(Optional ByVal NaNWhenNotFlowing As Boolean = False) As Double()
            Return RateArray(True, True, NaNWhenNotFlowing)
        End Function
        Public Function GetRateArray(ByVal PerProductionDay As Boolean, ByVal IsMetric As Boolean) As Double()
            Return RateArray(PerProductionDay, IsMetric, False)
        End Function
        Public Function GetCumArray(Optional ByVal IsMetric As Boolean = False) As Double()
            ' Field units give the profile's own array: LoadProductionTable fills it through this.
            If Not IsMetric Then Return Cumulative
            Dim Factor As Double = If(IsMetric, MetricFactor, 1.0#)
            Return Cumulative.Select(Function(v) v * Factor).ToArray
        End Function
        Public Function GetArray_Cumulative_Metric() As Double()
            Return GetCumArray(True)
        End Function
        Public Function GetRateCapacityArray(ByVal IsMetric As Boolean) As Double()
            Dim Factor As Double = If(IsMetric, MetricFactor, 1.0#)
            ' Always a new array; NaN capacities stay NaN when scaled.
            Return RateCapacity.Select(Function(v) v * Factor).ToArray
        End Function
        Public ReadOnly Property HasAllZeroCumulatives As Boolean
            Get
                ' An empty array gives True, so an empty profile counts as all zero.
                Return Cumulative.All(Function(v) v = 0)
            End Get
        End Property
        Public ReadOnly Property HasAllZeroRates As Boolean
            Get
                For i As Integer = 0 To ParentProfile.UpperBound
                    ' Tests the effective rates, so the last date's stored rate also counts.
                    If RatePerCalendarDay(i) <> 0 Then Return False
                Next
                Return True
            End Get
        End Property
        Public ReadOnly Property HasUnspecifiedRateCapacity As Boolean
            Get
                ' An empty array gives True here, while RateCapacityHasNaNValues gives False for
                ' it.
                Return RateCapacity.All(Function(v) Double.IsNaN(v))
            End Get
        End Property
        Public ReadOnly Property RateCapacityHasNaNValues As Boolean
            Get
                Return RateCapacity.Any(Function(v) Double.IsNaN(v))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Ratio of the rates of some fluids of the profile to those of others (watercut, GOR, ...).
    ''' </summary>
    Public Class ProfileRatio

        Public ReadOnly ParentProfile As DatabaseProductionProfile
        ''' <summary>
        ''' Indices into the parent's fluid arrays; the rates of the fluids on each side are summed.
        ''' </summary>
        Private ReadOnly m_Numerator(), m_Denominator() As Integer
        Private ReadOnly m_MetricFactor As Double

        Friend Sub New(ByVal Parent As DatabaseProductionProfile, ByVal Numerator() As Integer, ByVal Denominator() As Integer, ByVal MetricFactor As Double)
            ParentProfile = Parent
            m_Numerator = Numerator
            m_Denominator = Denominator
            m_MetricFactor = MetricFactor
        End Sub

        ''' <summary>
        ''' The ratio at each date times Multiplier (and the metric factor), or ValueWhenUndefined
        ''' where the denominator rate is zero.
        ''' </summary>
        ''' <summary>
        ''' The ratio at date Index (NaN where the denominator rate is zero).
        ''' </summary>
        Public ReadOnly Property Value(ByVal Index As Integer) As Double
            Get
                ' Example: BSW with oil 30 and water 70 gives 70 / 100 = 0.7; no metric factor is
                ' applied here.
                Dim n As Double = 0, d As Double = 0
                For Each k As Integer In m_Numerator
                    n += ParentProfile.m_Arrays(k).RatePerCalendarDay(Index)
                Next
                For Each k As Integer In m_Denominator
                    d += ParentProfile.m_Arrays(k).RatePerCalendarDay(Index)
                Next
                ' Only an exact zero is undefined; negative sums are divided as they are.
                If d = 0 Then Return Double.NaN
                Return n / d
            End Get
        End Property
        Public Function GetArray(Optional ByVal IsMetric As Boolean = False, Optional ByVal Multiplier As Double = 1, Optional ByVal ValueWhenUndefined As Double = Double.NaN) As Double()
            Dim ub As Integer = ParentProfile.UpperBound
            Dim Result(ub) As Double
            ' Example: OilCut with Multiplier 100 and oil 30, water 70 gives 30; metric values
            ' also take the ratio's factor, which is 1 for liquid-over-liquid ratios.
            Dim Factor As Double = Multiplier * If(IsMetric, m_MetricFactor, 1.0#)
            For i As Integer = 0 To ub
                Dim n As Double = 0, d As Double = 0
                For Each k As Integer In m_Numerator
                    n += ParentProfile.m_Arrays(k).RatePerCalendarDay(i)
                Next
                For Each k As Integer In m_Denominator
                    d += ParentProfile.m_Arrays(k).RatePerCalendarDay(i)
                Next
                ' A zero denominator gives ValueWhenUndefined, NaN unless the caller passes
                ' another value.
                If d = 0 Then Result(i) = ValueWhenUndefined Else Result(i) = Factor * n / d
            Next
            Return Result
        End Function

    End Class

End Class
