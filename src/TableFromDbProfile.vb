''' <summary>
''' Production table taken from the profile of an entity in a database run, read against the
''' table's index variable (a cumulative, operating days or date). The table is joined to the
''' entity's own history: table index JoinTableCumulative corresponds to the entity's
''' JoinHistoricalCumulative (with the standard join, the table start corresponds to the entity at
''' prediction start), and cumulatives carry on from the entity's at the join.
''' </summary>
Public Class TableFromDbProfile
    Inherits TableModel

    ''' <summary>
    ''' Choice of the two join points. StandardJoin works them out from the data (table start
    ''' against the entity at prediction start). SpecifyPoints uses the stored m_JoinTableCumulative
    ''' and m_JoinHistoricalCumulative. The saved text is the option's name, not its number.
    ''' </summary>
    Public Enum TableJoinOptions As Integer
        StandardJoin = 0
        SpecifyPoints = 1
    End Enum

    ''' <summary>
    ''' Cache of the run looked up from m_RunID. m_RunID is what is saved and copied, and Run
    ''' resolves it again when the cache is Nothing.
    ''' </summary>
    Private m_Run As DatabaseRun
    Private m_RunID As String = ""
    Private m_EntityName As String = ""
    Public JoinOption As TableJoinOptions = TableJoinOptions.StandardJoin
    ''' <summary>
    ''' The stored join points are written by the setters and by persistence whatever JoinOption is,
    ''' but the getters return them only under SpecifyPoints.
    ''' </summary>
    Private m_JoinTableCumulative As Double
    Private m_JoinHistoricalCumulative As Double
    Public HonourShutInPeriods As Boolean
    Private m_StartOption As TableStartOptions = TableStartOptions.CumSinceBeginningOfTable
    Private m_StartValue As Double
    ''' <summary>
    ''' The three functions are built together in Fns from one profile of the run, and
    ''' ClearFunctions drops all three whenever the run, entity or index variable changes.
    ''' </summary>
    Private m_Fns As SetOfCumulativesOrRatesAsXYFns
    Private m_FnsOfDate As SetOfCumulativesOrRatesAsXYFns
    Private m_ReservoirOrInPressureFn As xyFunction

    Public Sub New(ByVal ParentModel As ProductionModel)
        MyBase.New(ParentModel)
    End Sub

#Region "Settings"
    Public ReadOnly Property Run As DatabaseRun
        Get
            ' A lookup that finds nothing leaves m_Run as Nothing, so it is tried again on the
            ' next read.
            If m_Run Is Nothing AndAlso m_RunID <> "" AndAlso Parent IsNot Nothing Then
                m_Run = Parent.ParentMsEntity.ParentModel.Database.DatabaseRunFromId(m_RunID)
            End If
            Return m_Run
        End Get
    End Property
    Public ReadOnly Property RunID As String
        Get
            Return m_RunID
        End Get
    End Property
    Public Sub SpecifyRunFromLongName(ByVal LongName As String)
        ' An unknown long name leaves the run as Nothing and the ID blank, which makes
        ' NotProperlySpecified true.
        m_Run = Parent.ParentMsEntity.ParentModel.Database.DatabaseRunFromLongName(LongName)
        m_RunID = If(m_Run Is Nothing, "", m_Run.ID)
        ' Drops the functions so that the next Fns read loads the profile of the new run.
        ClearFunctions()
    End Sub
    Public Property EntityName As String
        Get
            Return m_EntityName
        End Get
        Set(value As String)
            ' Only a real change clears the cache, so assigning the same name keeps the functions
            ' already loaded.
            If value <> m_EntityName Then
                m_EntityName = value
                ClearFunctions()
            End If
        End Set
    End Property
    Friend Sub SetIndexVariable(ByVal NewIndexVariable As TableIndexVariables)
        m_IndexVariable = NewIndexVariable
        ' The functions are populated against the index variable, so they must be rebuilt when it
        ' changes.
        ClearFunctions()
    End Sub
    Public Property JoinTableCumulative As Double
        Get
            ' Under StandardJoin the table joins at its own lowest index value. If that is 0 and
            ' the entity's cumulative oil at prediction start is 500, TableIndex(500) = 500 + 0 -
            ' 500 = 0.
            If JoinOption = TableJoinOptions.StandardJoin Then Return TableIndexLowerBound
            Return m_JoinTableCumulative
        End Get
        Set(value As Double)
            m_JoinTableCumulative = value
        End Set
    End Property
    Public Property JoinHistoricalCumulative As Double
        Get
            ' Under StandardJoin the entity's side of the join is its own index value at
            ' prediction start.
            If JoinOption = TableJoinOptions.StandardJoin Then Return HistoricalIndexAtPredictionStart
            Return m_JoinHistoricalCumulative
        End Get
        Set(value As Double)
            m_JoinHistoricalCumulative = value
        End Set
    End Property
    ''' <summary>
    ''' The join points as dates, for a table indexed by date.
    ''' </summary>
    Public Property JoinTableDate As Date
        Get
            ' The getter shows the effective join point, so under StandardJoin it is the date of
            ' the table start. The setter writes only the stored field, which takes effect under
            ' SpecifyPoints.
            Return DateFromOA(JoinTableCumulative)
        End Get
        Set(value As Date)
            m_JoinTableCumulative = value.ToOADate
        End Set
    End Property
    Public Property JoinHistDate As Date
        Get
            Return DateFromOA(JoinHistoricalCumulative)
        End Get
        Set(value As Date)
            m_JoinHistoricalCumulative = value.ToOADate
        End Set
    End Property
    Private Shared Function DateFromOA(ByVal OADate As Double) As Date
        ' Values outside this open range do not reach Date.FromOADate, which throws for values it
        ' cannot convert. For example, a join of 3,000,000 for a cumulative-indexed table shows
        ' today's date.
        If OADate > -657435 AndAlso OADate < 2958465 Then Return Date.FromOADate(OADate)
        Return Date.Today
    End Function
    ''' <summary>
    ''' The entity's own value of the index variable at prediction start.
    ''' </summary>
    Private ReadOnly Property HistoricalIndexAtPredictionStart As Double
        Get
            ' Each cumulative comes from the parent as a production source. Fluid is liquid plus
            ' produced gas, and any index variable not listed gives 0.
            Dim Source As IProductionSource = Parent.ParentAsSource
            Select Case IndexVariable
                Case TableIndexVariables.ftOil : Return Source.CumOilAtPredStart
                Case TableIndexVariables.ftProdGas : Return Source.CumProdGasAtPredStart
                Case TableIndexVariables.ftWater : Return Source.CumWaterAtPredStart
                Case TableIndexVariables.ftLiquid : Return Source.CumLiquidAtPredStart
                Case TableIndexVariables.ftFluid : Return Source.CumLiquidAtPredStart + Source.CumProdGasAtPredStart
                Case TableIndexVariables.ftInjectionGas : Return Source.CumGasInjAtPredStart
                Case TableIndexVariables.ftInjectionWater : Return Source.CumWaterInjAtPredStart
                Case TableIndexVariables.ftOADate : Return Parent.PredictionStartDate.ToOADate
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public Function GetHistCumAtPredStart() As Double
        Return HistoricalIndexAtPredictionStart
    End Function

    Public Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        ' Database nulls become blanks, zeros or defaults. m_Run is reset so that Run resolves the
        ' newly read ID.
        m_RunID = Utilities.RemoveDBNullsFromString(RS.Fields("TableRun").Value, "")
        m_Run = Nothing
        m_EntityName = Utilities.RemoveDBNullsFromString(RS.Fields("TableEntity").Value, "")
        HonourShutInPeriods = Utilities.RemoveDBNullsFromBoolean(RS.Fields("HonourTableShutInPeriods").Value, False)
        Dim IndexText As String = Utilities.RemoveDBNullsFromString(RS.Fields("TableIndexVariable").Value, "")
        Dim Index As TableIndexVariables
        ' Index text that does not parse leaves the current index variable as it was. Join and
        ' start options fall back to their defaults instead.
        If [Enum].TryParse(IndexText, Index) Then m_IndexVariable = Index
        Dim JoinText As String = Utilities.RemoveDBNullsFromString(RS.Fields("TableJoinOption").Value, "")
        If Not [Enum].TryParse(JoinText, JoinOption) Then JoinOption = TableJoinOptions.StandardJoin
        m_JoinTableCumulative = Utilities.RemoveDBNulls(RS.Fields("JoinTableCumulative").Value, 0)
        m_JoinHistoricalCumulative = Utilities.RemoveDBNulls(RS.Fields("JoinHistoricalCumulative").Value, 0)
        Dim StartText As String = Utilities.RemoveDBNullsFromString(RS.Fields("TableStartOption").Value, "")
        If Not [Enum].TryParse(StartText, m_StartOption) Then m_StartOption = TableStartOptions.CumSinceBeginningOfTable
        m_StartValue = Utilities.RemoveDBNulls(RS.Fields("TableStartValue").Value, 0)
        ' Cleared last, after every setting the functions depend on has been read.
        ClearFunctions()
    End Sub
    Friend Sub WritePropertiesToSqlInsertion(ByVal SqlInsert As SqlInsertion)
        With SqlInsert
            ' Writes the stored fields rather than the effective join values, so a StandardJoin
            ' table keeps the points last specified. Enum values go out as names, matching the
            ' Enum.TryParse calls on reading.
            .ChangeValue("TableRun", m_RunID)
            .ChangeValue("TableEntity", m_EntityName)
            .ChangeValue("HonourTableShutInPeriods", HonourShutInPeriods)
            .ChangeValue("TableIndexVariable", m_IndexVariable.ToString)
            .ChangeValue("TableJoinOption", JoinOption.ToString)
            .ChangeValue("JoinTableCumulative", m_JoinTableCumulative)
            .ChangeValue("JoinHistoricalCumulative", m_JoinHistoricalCumulative)
            .ChangeValue("TableStartOption", m_StartOption.ToString)
            .ChangeValue("TableStartValue", m_StartValue)
        End With
    End Sub
    Public Overrides Sub CopySettingsTo(ByVal AnotherTableModel As TableModel)
        Dim Other As TableFromDbProfile = TryCast(AnotherTableModel, TableFromDbProfile)
        ' Copying to a table of another kind does nothing.
        If Other Is Nothing Then Exit Sub
        Other.m_RunID = m_RunID
        ' The copy shares this table's run object rather than looking it up again.
        Other.m_Run = m_Run
        Other.m_EntityName = m_EntityName
        Other.m_IndexVariable = m_IndexVariable
        Other.JoinOption = JoinOption
        Other.m_JoinTableCumulative = m_JoinTableCumulative
        Other.m_JoinHistoricalCumulative = m_JoinHistoricalCumulative
        Other.HonourShutInPeriods = HonourShutInPeriods
        Other.m_StartOption = m_StartOption
        Other.m_StartValue = m_StartValue
        Other.TableTGLR = TableTGLR
        ' The copy rebuilds its own functions on first use instead of sharing this table's cache.
        Other.ClearFunctions()
    End Sub
    Public Overrides ReadOnly Property IsAdjustable As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Functions of the table"
    Private Sub ClearFunctions()
        m_Fns = Nothing
        m_FnsOfDate = Nothing
        m_ReservoirOrInPressureFn = Nothing
    End Sub
    ''' <summary>
    ''' Cumulatives against the table's index variable, read from the run when first needed.
    ''' </summary>
    Private ReadOnly Property Fns As SetOfCumulativesOrRatesAsXYFns
        Get
            ' Once built, the sets are kept even when no profile was found. A failed load is
            ' therefore not retried until ClearFunctions runs.
            If m_Fns Is Nothing Then
                Dim Profile As DatabaseProductionProfile = If(Run Is Nothing OrElse m_EntityName = "", Nothing, Run.GetDatabaseProfile(m_EntityName))
                m_Fns = New SetOfCumulativesOrRatesAsXYFns
                m_FnsOfDate = New SetOfCumulativesOrRatesAsXYFns
                m_ReservoirOrInPressureFn = New xyFunction
                ' Without a run, an entity name or data, the sets are left as constructed, and
                ' NoDataAvailable reports on Fns.OADate.
                If Profile IsNot Nothing AndAlso Not Profile.NoDataFound Then
                    m_Fns.IndexVariable = IndexVariable
                    m_Fns.Populate(Profile)
                    m_FnsOfDate.IndexVariable = TableIndexVariables.ftOADate
                    m_FnsOfDate.Populate(Profile)
                    m_ReservoirOrInPressureFn = m_Fns.ReservoirOrInPressure
                End If
            End If
            Return m_Fns
        End Get
    End Property
    Public Overrides ReadOnly Property NoDataAvailable As Boolean
        Get
            ' Reading Fns here loads the functions if needed, so any caller that checks
            ' NoDataAvailable first also fills m_ReservoirOrInPressureFn.
            Return Fns.OADate.Count = 0
        End Get
    End Property
    Public Overrides ReadOnly Property NotProperlySpecified As Boolean
        Get
            Return m_RunID = "" OrElse m_EntityName = "" OrElse NoDataAvailable
        End Get
    End Property
    Private ReadOnly Property TableIndexLowerBound As Double
        Get
            If NoDataAvailable Then Return 0
            ' The lowest table index value held by the table's functions, or 0 with no data.
            Return Fns.OADate.xLowerbound
        End Get
    End Property
    ''' <summary>
    ''' Table index for index value x: x moved by the join.
    ''' </summary>
    Private Function TableIndex(ByVal x As Double) As Double
        ' Shifts by the join. With JoinTableCumulative 0 and JoinHistoricalCumulative 500, an
        ' index value of 650 gives table index 150. IndexFromTableIndex below is the exact
        ' inverse, taking 150 back to 650.
        Return x + JoinTableCumulative - JoinHistoricalCumulative
    End Function
    Private Function IndexFromTableIndex(ByVal t As Double) As Double
        Return t - JoinTableCumulative + JoinHistoricalCumulative
    End Function
    ''' <summary>
    ''' Cumulative of a fluid at index value x: the table's increase since the join added to the
    ''' entity's cumulative at prediction start.
    ''' </summary>
    Private Function CumulativeFromTable(ByVal Fn As xyFunction, ByVal CumAtJoin As Double, ByVal x As Double) As Double
        ' With CumAtJoin 1000, Fn.f(150) = 120 and Fn.f(0) = 10 at the join, cumulative = 1000 +
        ' 120 - 10 = 1110.
        Return CumAtJoin + Fn.f(TableIndex(x)) - Fn.f(JoinTableCumulative)
    End Function
    Private Function RatePerOpDay(ByVal Fn As xyFunction, ByVal t As Double) As Double
        ' Divides the fluid's slope by the operating-days slope, both against the table index.
        ' Slopes of 0.5 and 0.01 give 50 per operating day. Zero or negative operating-day growth,
        ' as in a shut-in period, gives 0.
        Dim dOpDays As Double = Fns.OperatingDays.dF(t)
        If dOpDays <= 0 Then Return 0
        Return Fn.dF(t) / dOpDays
    End Function
    ''' <summary>
    ''' Rate per operating day of a fluid when its cumulative reaches Cumulative.
    ''' </summary>
    Private Function RateFromCumulative(ByVal Fn As xyFunction, ByVal CumAtJoin As Double, ByVal Cumulative As Double) As Double
        If NoDataAvailable Then Return 0
        ' Finds the table index at which the joined cumulative reaches Cumulative, then takes the
        ' rate there.
        Return RatePerOpDay(Fn, TableIndexAtCumulative(Fn, CumAtJoin, Cumulative))
    End Function
    Private Function RateFromOADate(ByVal Fn As xyFunction, ByVal OADate As Double) As Double
        If NoDataAvailable Then Return 0
        ' Converts the forecast date to the index variable, and that to a table index, before
        ' taking the rate.
        Return RatePerOpDay(Fn, TableIndex(IndexVariableFromForecastOADate(OADate)))
    End Function
    Private Function Ratio(ByVal Numerator As Double, ByVal Denominator As Double) As Double
        If Denominator = 0 Then Return 0
        Return Numerator / Denominator
    End Function

    Public Function OutPressure(ByVal ValOfIndexVariable As Double) As Double
        ' Pressures give NaN with no data, whereas the rates give 0.
        If NoDataAvailable Then Return Double.NaN
        Return Fns.OutPressure.f(TableIndex(ValOfIndexVariable))
    End Function
    Public Function ReservoirOrInPressure(ByVal ValOfIndexVariable As Double) As Double
        If NoDataAvailable Then Return Double.NaN
        ' Read directly rather than through Fns. This is sound only because the NoDataAvailable
        ' check above has loaded it.
        Return m_ReservoirOrInPressureFn.f(TableIndex(ValOfIndexVariable))
    End Function
    ''' <summary>
    ''' True when the table shows no operating days in the period holding the date, where the
    ''' table is joined to the forecast by date.
    ''' </summary>
    Public Function IsShutInOnThisForecastDate(ByVal ForecastDate As Date) As Boolean
        If NoDataAvailable Then Return False
        Dim t As Double = TableIndex(IndexVariableFromForecastOADate(ForecastDate.ToOADate))
        ' Uses the same operating-days slope test as RatePerOpDay, so a date judged shut in also
        ' has rates of 0.
        Return Fns.OperatingDays.dF(t) <= 0
    End Function

    Public Overrides Function CumulativeOil(ByVal ValOfIndexVariable As Double) As Double
        ' Unlike the rates, the cumulatives have no NoDataAvailable check.
        Return CumulativeFromTable(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, ValOfIndexVariable)
    End Function
    Public Overrides Function CumulativeProdGas(ByVal ValOfIndexVariable As Double) As Double
        Return CumulativeFromTable(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, ValOfIndexVariable)
    End Function
    Public Overrides Function CumulativeLiquid(ByVal ValOfIndexVariable As Double) As Double
        ' Oil and water are each joined to their own prediction-start cumulative before being
        ' summed.
        Return CumulativeFromTable(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, ValOfIndexVariable) + CumulativeFromTable(Fns.Water, Parent.ParentAsSource.CumWaterAtPredStart, ValOfIndexVariable)
    End Function
    Friend Overrides Function dOil_dx(ByVal ValOfIndexVariable As Double) As Double
        ' The join only offsets the index, so slopes are read straight from the table at the
        ' shifted index.
        Return Fns.Oil.dF(TableIndex(ValOfIndexVariable))
    End Function
    Friend Overrides Function dTotalGas_dx(ByVal ValOfIndexVariable As Double) As Double
        Return Fns.TotalGas.dF(TableIndex(ValOfIndexVariable))
    End Function
    Friend Overrides Function dLiftGas_dx(ByVal ValOfIndexVariable As Double) As Double
        Return Fns.LiftGas.dF(TableIndex(ValOfIndexVariable))
    End Function
    Friend Overrides Function dWater_dx(ByVal ValOfIndexVariable As Double) As Double
        Return Fns.Water.dF(TableIndex(ValOfIndexVariable))
    End Function
    Friend Overrides Function dOpDays_dx(ByVal ValOfIndexVariable As Double) As Double
        Return Fns.OperatingDays.dF(TableIndex(ValOfIndexVariable))
    End Function

    Public Overrides Function IndexVariableFromOperatingDaysSincePredStart(ByVal OperatingDays As Double) As Double
        If NoDataAvailable Then Return 0
        ' Operating days are counted from the join, so the table's own count at the join is added
        ' before inverting. With f(join) = 200 and 30 operating days, InvF(230) gives a table
        ' index, which is then shifted back to the entity's index.
        Return IndexFromTableIndex(Fns.OperatingDays.InvF(OperatingDays + Fns.OperatingDays.f(JoinTableCumulative)))
    End Function
    Friend Overrides Function OperatingDaysSincePredictionStartFromIndexVariable(ByVal ValueOfIndexVariable As Double) As Double
        If NoDataAvailable Then Return 0
        ' The inverse of IndexVariableFromOperatingDaysSincePredStart: table operating days at the
        ' index, less those at the join.
        Return Fns.OperatingDays.f(TableIndex(ValueOfIndexVariable)) - Fns.OperatingDays.f(JoinTableCumulative)
    End Function
    Public Overrides ReadOnly Property StartValue As Double
        Get
            ' Under StandardJoin, BeginningOfTable and the default give the same value, since
            ' IndexFromTableIndex(lower bound) = lower - lower + HistoricalIndexAtPredictionStart.
            Select Case m_StartOption
                Case TableStartOptions.ValueGiven : Return m_StartValue
                Case TableStartOptions.BeginningOfTable : Return IndexFromTableIndex(TableIndexLowerBound)
                Case Else : Return JoinHistoricalCumulative
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property IndexVariableLowerBound As Double
        Get
            Return IndexFromTableIndex(TableIndexLowerBound)
        End Get
    End Property
    Public Overrides ReadOnly Property IndexVariableUpperBound As Double
        Get
            If NoDataAvailable Then Return 0
            ' The table's highest index value, mapped into the entity's index by the join.
            Return IndexFromTableIndex(Fns.OADate.xUpperBound)
        End Get
    End Property

    Public Overrides Function InjGasRateFromInjGasCumulative(ByVal CumulativeInjectionGas As Double) As Double
        Return RateFromCumulative(Fns.InjectionGas, Parent.ParentAsSource.CumGasInjAtPredStart, CumulativeInjectionGas)
    End Function
    Friend Overrides Function InjWaterRateFromInjWaterCumulative(ByVal CumulativeInjectionWater As Double) As Double
        Return RateFromCumulative(Fns.InjectionWater, Parent.ParentAsSource.CumWaterInjAtPredStart, CumulativeInjectionWater)
    End Function
    Friend Overrides Function OilRateFromOilCumulative(ByVal CumulativeOil As Double) As Double
        Return RateFromCumulative(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, CumulativeOil)
    End Function
    Friend Overrides Function LiquidRateFromCumulativeOil(ByVal CumulativeOil As Double) As Double
        If NoDataAvailable Then Return 0
        ' Oil and water rates are both taken at the table index where cumulative oil is reached.
        Dim t As Double = TableIndexAtCumulative(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, CumulativeOil)
        Return RatePerOpDay(Fns.Oil, t) + RatePerOpDay(Fns.Water, t)
    End Function
    Public Overrides Function ProdGasRateFromProdGasCumulative(ByVal CumulativeProdGas As Double) As Double
        Return RateFromCumulative(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, CumulativeProdGas)
    End Function
    Friend Overrides Function GasRateFromOADate(ByVal OADate As Double) As Double
        Return RateFromOADate(Fns.ProducedGas, OADate)
    End Function
    Friend Overrides Function InjectionGasRateFromOADate(ByVal OADate As Double) As Double
        Return RateFromOADate(Fns.InjectionGas, OADate)
    End Function
    Friend Overrides Function OilRateFromOADate(ByVal OADate As Double) As Double
        Return RateFromOADate(Fns.Oil, OADate)
    End Function
    Friend Overrides Function WaterRateFromOADate(ByVal OADate As Double) As Double
        Return RateFromOADate(Fns.Water, OADate)
    End Function
    Friend Overrides Function InjectionWaterRateFromOADate(ByVal OADate As Double) As Double
        Return RateFromOADate(Fns.InjectionWater, OADate)
    End Function
    Friend Overrides Function LiquidRateFromOADate(ByVal OADate As Double) As Double
        ' Oil and water are converted from the date separately and summed.
        Return RateFromOADate(Fns.Oil, OADate) + RateFromOADate(Fns.Water, OADate)
    End Function
    ''' <summary>
    ''' Ratios at the point where cumulative oil (or gas) reaches the given value, from the slopes
    ''' of the table there.
    ''' </summary>
    Private Function TableIndexAtCumulative(ByVal Fn As xyFunction, ByVal CumAtJoin As Double, ByVal Cumulative As Double) As Double
        ' The inverse of CumulativeFromTable. With CumAtJoin 1000 and f(join) = 10, a Cumulative
        ' of 1110 gives InvF(120), which is table index 150.
        Return Fn.InvF(Cumulative - CumAtJoin + Fn.f(JoinTableCumulative))
    End Function
    Friend Overrides Function PGORFromCumulativeOil(ByVal CumulativeOil As Double) As Double
        Dim t As Double = TableIndexAtCumulative(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, CumulativeOil)
        ' The ratios divide slopes at one table index through Ratio, so a zero denominator gives 0
        ' instead of an error.
        Return Ratio(Fns.ProducedGas.dF(t), Fns.Oil.dF(t))
    End Function
    Friend Overrides Function FGLRfromCumLiquid(ByVal CumulativeLiquid As Double) As Double
        ' Located on the liquid function, then gas over oil-plus-water slopes.
        Dim t As Double = TableIndexAtCumulative(Fns.Liquid, Parent.ParentAsSource.CumLiquidAtPredStart, CumulativeLiquid)
        Return Ratio(Fns.ProducedGas.dF(t), Fns.Oil.dF(t) + Fns.Water.dF(t))
    End Function
    Friend Overrides Function WaterCutFromCumulative(ByVal CumulativeOil As Double) As Double
        Dim t As Double = TableIndexAtCumulative(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, CumulativeOil)
        Return Ratio(Fns.Water.dF(t), Fns.Oil.dF(t) + Fns.Water.dF(t))
    End Function
    Friend Overrides Function CgrFromCumulativeProdGas(ByVal CumulativePGas As Double) As Double
        Dim t As Double = TableIndexAtCumulative(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, CumulativePGas)
        Return Ratio(Fns.Condensate.dF(t), Fns.ProducedGas.dF(t))
    End Function
    Friend Overrides Function WgrFromCumulativeProdGas(ByVal CumulativePGas As Double) As Double
        Dim t As Double = TableIndexAtCumulative(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, CumulativePGas)
        Return Ratio(Fns.Water.dF(t), Fns.ProducedGas.dF(t))
    End Function
#End Region

#Region "Bounds"
    Private Function CumulativeBound(ByVal Fn As xyFunction, ByVal CumAtJoin As Double, ByVal Upper As Boolean) As Double
        ' With no data, both bounds collapse to the cumulative at the join.
        If NoDataAvailable Then Return CumAtJoin
        ' The joined cumulative at the table's first or last index. With CumAtJoin 1000, f(upper)
        ' = 300 and f(join) = 10, the upper bound is 1290.
        Return CumAtJoin + Fn.f(If(Upper, Fns.OADate.xUpperBound, Fns.OADate.xLowerbound)) - Fn.f(JoinTableCumulative)
    End Function
    Friend Overrides ReadOnly Property CumInjGasLowerBound As Double
        Get
            Return CumulativeBound(Fns.InjectionGas, Parent.ParentAsSource.CumGasInjAtPredStart, False)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumInjGasUpperBound As Double
        Get
            Return CumulativeBound(Fns.InjectionGas, Parent.ParentAsSource.CumGasInjAtPredStart, True)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumInjWaterLowerBound As Double
        Get
            Return CumulativeBound(Fns.InjectionWater, Parent.ParentAsSource.CumWaterInjAtPredStart, False)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumInjWaterUpperBound As Double
        Get
            Return CumulativeBound(Fns.InjectionWater, Parent.ParentAsSource.CumWaterInjAtPredStart, True)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumLiquidLowerBound As Double
        Get
            Return CumulativeBound(Fns.Liquid, Parent.ParentAsSource.CumLiquidAtPredStart, False)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumLiquidUpperBound As Double
        Get
            Return CumulativeBound(Fns.Liquid, Parent.ParentAsSource.CumLiquidAtPredStart, True)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumProdGasLowerBound As Double
        Get
            Return CumulativeBound(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, False)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumProdGasUpperBound As Double
        Get
            Return CumulativeBound(Fns.ProducedGas, Parent.ParentAsSource.CumProdGasAtPredStart, True)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumOilLowerBound As Double
        Get
            Return CumulativeBound(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, False)
        End Get
    End Property
    Friend Overrides ReadOnly Property CumOilUpperBound As Double
        Get
            Return CumulativeBound(Fns.Oil, Parent.ParentAsSource.CumOilAtPredStart, True)
        End Get
    End Property
    Friend Overrides ReadOnly Property OADateLowerBound As Double
        Get
            ' With no data, the lower date bound is prediction start.
            If NoDataAvailable Then Return Parent.PredictionStartDate.ToOADate
            Return ForecastOADateFromTableIndexVariable(IndexVariableLowerBound)
        End Get
    End Property
#End Region

    Friend Overrides Sub Delete()
        ' Drops the cached functions before the base deletion runs.
        ClearFunctions()
        MyBase.Delete()
    End Sub

End Class
