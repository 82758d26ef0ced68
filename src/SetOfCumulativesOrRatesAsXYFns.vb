''' <summary>
''' Holds one bundle of production time series, each an xyFunction, covering fluid volumes, power,
''' GHG, voidage, replacement, pressures, operating days, dates and well counts. The first Populate
''' builds them all from a DatabaseProductionProfile against one shared x column. IndexVariable
''' picks what goes on that x axis, and the mode set through SetCumulativesOrRates picks whether the
''' fluid series carry cumulatives, per-row rates or rate capacities, so the mode must be set before
''' populating. The second Populate rebuilds every series as a fractional share of another set.
''' Delete releases every series and then the base set.
''' </summary>
Friend Class SetOfCumulativesOrRatesAsXYFns
    Inherits FluidSet(Of xyFunction)
    'Capacity values can be added as dependents, i.e. replicate set of xyfunctions and assign to dependent set, alternatively try adding they 
    'capacities on the one and the same series of cumulatives or rates. We want to achieve a generic framework that allows to display either rates,
    ' cumulatives or capacities but since each is based on a model that specifies theri relationship with cumulatives, we will need to establish on
    ' which breasis to populate/re-populate series/properties when cumulatives are replaced by rates and vice versa
    Friend IndexVariable As TableIndexVariables = TableIndexVariables.ftOADate
    ''' <summary>
    ''' Declaring several names with As New gives each name its own xyFunction instance, so these
    ''' series never start out as one shared object; the second Populate replaces them with fresh
    ''' ones anyway.
    ''' </summary>
    Public LocalReservoirPressure, ReservoirOrInPressure,
        OutPressure, OperatingDays As New xyFunction, OADate As New xyFunction
    ''' <summary>
    ''' Well counts are loaded from plain per-row profile values in every mode, never as cumulatives
    ''' or capacities.
    ''' </summary>
    Public ActiveWells, AbandonedWells, FlowingWells, ProducingWells, InjectingWells, ShutInWells As New xyFunction
    ''' <summary>
    ''' Selects which branch of the first Populate fills the fluid, power, GHG, voidage and
    ''' replacement series, and whether OperatingDays holds a day count or an uptime fraction.
    ''' </summary>
    Enum CumulativesOrRate
        IsCumulatives
        IsRates
        IsCapacities
    End Enum
    ''' <summary>
    ''' Starts as cumulatives; it is changed only through SetCumulativesOrRates and read through
    ''' IsCumulativesOrRates.
    ''' </summary>
    Private m_IsCumulativesOrRates As CumulativesOrRate = CumulativesOrRate.IsCumulatives
    ''' <summary>
    ''' Creates the 18 fluid, power, GHG, voidage and replacement series, which are not declared in
    ''' this class; the pressure, date, operating-day and well series get their objects from their
    ''' field initializers instead.
    ''' </summary>
    Public Sub New()
        Oil = New xyFunction
        TotalGas = New xyFunction
        LiftGas = New xyFunction
        LiftGasUsed = New xyFunction
        ProducedGas = New xyFunction
        Water = New xyFunction
        InjectionGas = New xyFunction
        InjectionWater = New xyFunction
        Condensate = New xyFunction
        SolutionGas = New xyFunction
        UserDefinedFluid = New xyFunction
        Liquid = New xyFunction
        PowerSupplied = New xyFunction
        PowerUsed = New xyFunction
        PowerGenerated = New xyFunction
        GHG = New xyFunction
        Voidage = New xyFunction
        Replacement = New xyFunction
    End Sub
    ''' <summary>
    ''' Deletes all 29 series held by this set one by one, then lets the base set run its own Delete
    ''' last.
    ''' </summary>
    Public Overrides Sub Delete()
        Oil.Delete()
        TotalGas.Delete()
        Water.Delete()
        LiftGas.Delete()
        LiftGasUsed.Delete()
        ProducedGas.Delete()
        InjectionGas.Delete()
        InjectionWater.Delete()
        PowerSupplied.Delete()
        PowerUsed.Delete()
        PowerGenerated.Delete()
        GHG.Delete()
        Voidage.Delete()
        Replacement.Delete()
        Liquid.Delete()
        Condensate.Delete()
        SolutionGas.Delete()
        UserDefinedFluid.Delete()
        LocalReservoirPressure.Delete()
        ReservoirOrInPressure.Delete()
        OutPressure.Delete()
        OperatingDays.Delete()
        OADate.Delete()
        ActiveWells.Delete()
        AbandonedWells.Delete()
        FlowingWells.Delete()
        ProducingWells.Delete()
        InjectingWells.Delete()
        ShutInWells.Delete()
        MyBase.Delete()
    End Sub
    Public ReadOnly Property IsCumulativesOrRates As CumulativesOrRate
        Get
            Return m_IsCumulativesOrRates
        End Get
    End Property
    ''' <summary>
    ''' Must be called before Populate from a profile to take effect, because that method reads the
    ''' mode while it runs; changing the mode afterwards does not reload series that are already
    ''' filled.
    ''' </summary>
    Friend Sub SetCumulativesOrRates(NewSetting As CumulativesOrRate)
        m_IsCumulativesOrRates = NewSetting
    End Sub
    ''' <summary>
    ''' Fills every series from a profile whose arrays run from 0 to UpperBound. One two-column
    ''' array is reused throughout: column 0 is set once from IndexVariable, and column 1 is
    ''' rewritten before each LoadData call. Profile rows line up one-to-one with the x values, so
    ''' every series gets UpperBound + 1 points.
    ''' </summary>
    Friend Sub Populate(ByVal FromProductionProfile As DatabaseProductionProfile)
        With FromProductionProfile
            'Based on setting of IndexVariable (old meaning), in order to set cumulative ,or to load/append cumulative values
            Dim XYvalues(.UpperBound, 1) As Double, i As Integer
            ' Any IndexVariable value not listed below leaves column 0 at its default of 0.0 for
            ' every row.
            Select Case IndexVariable
                Case TableIndexVariables.ftOADate
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .Dates(i).ToOADate
                    Next
                Case TableIndexVariables.ftOil
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .Oil.Cumulative(i)
                    Next
                Case TableIndexVariables.ftProdGas
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .ProdGas.Cumulative(i)
                    Next
                Case TableIndexVariables.ftWater
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .Water.Cumulative(i)
                    Next
                Case TableIndexVariables.ftInjectionGas
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .InjectionGas.Cumulative(i)
                    Next
                Case TableIndexVariables.ftInjectionWater
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .InjectionWater.Cumulative(i)
                    Next
                ' A liquid index adds the oil and water cumulatives row by row. For example, 1200
                ' oil plus 300 water gives x = 1500.
                Case TableIndexVariables.ftLiquid
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .Oil.Cumulative(i) + .Water.Cumulative(i)
                    Next
                ' A fluid index adds produced gas to the liquid sum, so three different
                ' cumulatives are mixed into one x value.
                Case TableIndexVariables.ftFluid
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .Oil.Cumulative(i) + .Water.Cumulative(i) + .ProdGas.Cumulative(i)
                    Next
                ' An operating-days index takes the profile's cumulative operating days directly
                ' as x.
                Case TableIndexVariables.ftOperatingDays
                    For i = 0 To .UpperBound
                        XYvalues(i, 0) = .CumulativeOperatingDays(i)
                    Next
            End Select
            ' Column 1 receives the row dates for the OADate series whatever the x axis is, so
            ' OADate maps each x value to its row's date.
            For i = 0 To .UpperBound
                XYvalues(i, 1) = .Dates(i).ToOADate
            Next
            OADate.LoadData(XYvalues) 'ie date vs date, to maintain syncronization
            ' In cumulatives mode, each fluid, power, GHG, voidage and replacement series gets the
            ' profile's running totals as its y values.
            If IsCumulativesOrRates = CumulativesOrRate.IsCumulatives Then
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Oil.Cumulative(i)
                Next
                Oil.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Water.Cumulative(i)
                Next
                Water.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .TotalGas.Cumulative(i)
                Next
                TotalGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .ProdGas.Cumulative(i)
                Next
                ProducedGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGas.Cumulative(i)
                Next
                LiftGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGasUsed.Cumulative(i)
                Next
                LiftGasUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionGas.Cumulative(i)
                Next
                InjectionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionWater.Cumulative(i)
                Next
                InjectionWater.LoadData(XYvalues)
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Liquid.Cumulative(i)
                Next
                Liquid.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Condensate.Cumulative(i)
                Next
                Condensate.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .SolutionGas.Cumulative(i)
                Next
                SolutionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .UserDefinedFluid.Cumulative(i)
                Next
                UserDefinedFluid.LoadData(XYvalues)
                'Power and ghg
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerSupplied.Cumulative(i)
                Next
                PowerSupplied.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerUsed.Cumulative(i)
                Next
                PowerUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerGenerated.Cumulative(i)
                Next
                PowerGenerated.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .GHG.Cumulative(i)
                Next
                GHG.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Voidage.Cumulative(i)
                Next
                Voidage.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Replacement.Cumulative(i)
                Next
                Replacement.LoadData(XYvalues)

                ' Row 0 starts from the profile's first cumulative operating days, and each later
                ' row adds a cleaned increment to the row before. This step needs at least one
                ' row, because row 0 is written before the loop.
                XYvalues(0, 1) = .CumulativeOperatingDays(0)
                For i = 1 To .UpperBound
                    ' t is the operating days reported for this step and u is the calendar days
                    ' between the two row dates. For example, dates 31 days apart with cumulative
                    ' days going from 100 to 140 give t = 40, which is then capped to 31.
                    Dim t As Double = .CumulativeOperatingDays(i) - .CumulativeOperatingDays(i - 1) '
                    Dim u As Double = .Dates(i).ToOADate - .Dates(i - 1).ToOADate
                    If t > u Then
                        t = u 'make sure not to exceed calendar days
                    End If
                    ' A drop in cumulative operating days counts as no operating time.
                    If t < 0.0 Then t = 0.0
                    ' When x does not advance from the previous row, no operating days are added,
                    ' so repeated x values keep the same y.
                    If XYvalues(i, 0) = XYvalues(i - 1, 0) Then
                        t = 0.0
                    End If
                    ' For a volume or operating-days x axis, if x advanced but no operating days
                    ' were reported, the whole calendar gap is assumed. For example, oil
                    ' cumulative rising from 500 to 650 across a 30-day gap with unchanged
                    ' operating days adds 30.
                    If IndexVariable <> TableIndexVariables.ftOADate AndAlso XYvalues(i, 0) > XYvalues(i - 1, 0) And t = 0 Then
                        t = u
                    End If
                    ' Running sum of the cleaned increments, starting from row 0's value.
                    XYvalues(i, 1) = XYvalues(i - 1, 1) + t
                Next
                OperatingDays.LoadData(XYvalues) 'ie days vs date, to maintain synchronization
            ElseIf IsCumulativesOrRates = CumulativesOrRate.IsRates Then
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Oil(i)
                Next
                Oil.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Water(i)
                Next
                Water.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .TotalGas(i)
                Next
                TotalGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .ProdGas(i)
                Next
                ProducedGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGas(i)
                Next
                LiftGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGasUsed(i)
                Next
                LiftGasUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionGas(i)
                Next
                InjectionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionWater(i)
                Next
                InjectionWater.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Liquid(i)
                Next
                Liquid.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Condensate(i)
                Next
                Condensate.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .SolutionGas(i)
                Next
                SolutionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .UserDefinedFluid(i)
                Next
                UserDefinedFluid.LoadData(XYvalues)
                'Power and ghg
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerSupplied(i)
                Next
                PowerSupplied.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerUsed(i)
                Next
                PowerUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerGenerated(i)
                Next
                PowerGenerated.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .GHG(i)
                Next
                GHG.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Voidage(i)
                Next
                Voidage.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Replacement(i)
                Next
                Replacement.LoadData(XYvalues)

                ' OperatingDays here holds the per-row uptime fraction, not days, so its y values
                ' differ in kind from cumulatives mode.
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .UptimeFraction(i)
                Next
                OperatingDays.LoadData(XYvalues)

            Else 'assume CumulativesOrRates = CumulativesOrRate.IsCapacities
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Oil.RateCapacity(i)
                Next
                Oil.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Water.RateCapacity(i)
                Next
                Water.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .TotalGas.RateCapacity(i)
                Next
                TotalGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .ProdGas.RateCapacity(i)
                Next
                ProducedGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGas.RateCapacity(i)
                Next
                LiftGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .LiftGasUsed.RateCapacity(i)
                Next
                LiftGasUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionGas.RateCapacity(i)
                Next
                InjectionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .InjectionWater.RateCapacity(i)
                Next
                InjectionWater.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Liquid.RateCapacity(i)
                Next
                Liquid.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Condensate.RateCapacity(i)
                Next
                Condensate.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .SolutionGas.RateCapacity(i)
                Next
                SolutionGas.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .UserDefinedFluid.RateCapacity(i)
                Next
                UserDefinedFluid.LoadData(XYvalues)
                'Power and ghg
                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerSupplied.RateCapacity(i)
                Next
                PowerSupplied.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerUsed.RateCapacity(i)
                Next
                PowerUsed.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .PowerGenerated.RateCapacity(i)
                Next
                PowerGenerated.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .GHG.RateCapacity(i)
                Next
                GHG.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Voidage.RateCapacity(i)
                Next
                Voidage.LoadData(XYvalues)

                For i = 0 To .UpperBound
                    XYvalues(i, 1) = .Replacement.RateCapacity(i)
                Next
                Replacement.LoadData(XYvalues)
            End If
            ' Pressures and well counts below are loaded from per-row values in every mode,
            ' against the same x column as the series above.
            For i = 0 To .UpperBound
                XYvalues(i, 1) = .LocalReservoirPressure(i)
            Next
            LocalReservoirPressure.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .ReservoirOrInPressure(i)
            Next
            ReservoirOrInPressure.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .OutPressure(i)
            Next
            OutPressure.LoadData(XYvalues)
            For i = 0 To .UpperBound
                XYvalues(i, 1) = .ActiveWells(i)
            Next
            ActiveWells.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .AbandonedWells(i)
            Next
            AbandonedWells.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .FlowingWells(i)
            Next
            FlowingWells.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .ProducingWells(i)
            Next
            ProducingWells.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .InjectingWells(i)
            Next
            InjectingWells.LoadData(XYvalues)

            For i = 0 To .UpperBound
                XYvalues(i, 1) = .ShutInWells(i)
            Next
            ShutInWells.LoadData(XYvalues)
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds every series as a share of another set by replacing each one with a new xyFunction
    ''' and loading it from its counterpart. The source's IndexVariable is copied but its mode is
    ''' not, so this set keeps its own IsCumulativesOrRates setting.
    ''' </summary>
    Friend Sub Populate(ByVal FromAnotherSet As SetOfCumulativesOrRatesAsXYFns, ByVal FractionOfAnotherSet As Double)
        With FromAnotherSet
            Dim NewFraction As Double
            ' Fresh objects are created so each LoadFromOtherXYfn call below works on a new series
            ' rather than on the one filled before.
            Oil = New xyFunction
            TotalGas = New xyFunction
            Water = New xyFunction
            LiftGas = New xyFunction
            LiftGasUsed = New xyFunction
            ProducedGas = New xyFunction
            InjectionGas = New xyFunction
            InjectionWater = New xyFunction
            LocalReservoirPressure = New xyFunction
            ReservoirOrInPressure = New xyFunction
            OutPressure = New xyFunction
            OperatingDays = New xyFunction
            OADate = New xyFunction
            ActiveWells = New xyFunction
            AbandonedWells = New xyFunction
            FlowingWells = New xyFunction
            ProducingWells = New xyFunction
            InjectingWells = New xyFunction
            ShutInWells = New xyFunction
            Liquid = New xyFunction
            Condensate = New xyFunction
            SolutionGas = New xyFunction
            UserDefinedFluid = New xyFunction
            PowerSupplied = New xyFunction
            PowerUsed = New xyFunction
            PowerGenerated = New xyFunction
            GHG = New xyFunction
            Voidage = New xyFunction
            Replacement = New xyFunction
            ' The kind of x axis follows the source, because the points come from the source's
            ' series.
            IndexVariable = .IndexVariable
            ' The second argument of every load depends only on the index: 1.0 for a date or
            ' operating-days axis, otherwise the given fraction. For example, a fraction of 0.25
            ' with an ftOil index passes 0.25, while with ftOADate it passes 1.0.
            If IndexVariable = TableIndexVariables.ftOADate Or IndexVariable = TableIndexVariables.ftOperatingDays Then
                NewFraction = 1.0
            Else
                NewFraction = FractionOfAnotherSet
            End If
            ' The volume, power, GHG, voidage, replacement and well series all take the given
            ' fraction as their third argument.
            Oil.LoadFromOtherXYfn(.Oil, NewFraction, FractionOfAnotherSet)
            Water.LoadFromOtherXYfn(.Water, NewFraction, FractionOfAnotherSet)
            TotalGas.LoadFromOtherXYfn(.TotalGas, NewFraction, FractionOfAnotherSet)
            ProducedGas.LoadFromOtherXYfn(.ProducedGas, NewFraction, FractionOfAnotherSet)
            LiftGas.LoadFromOtherXYfn(.LiftGas, NewFraction, FractionOfAnotherSet)
            LiftGasUsed.LoadFromOtherXYfn(.LiftGasUsed, NewFraction, FractionOfAnotherSet)
            InjectionGas.LoadFromOtherXYfn(.InjectionGas, NewFraction, FractionOfAnotherSet)
            InjectionWater.LoadFromOtherXYfn(.InjectionWater, NewFraction, FractionOfAnotherSet)
            Liquid.LoadFromOtherXYfn(.Liquid, NewFraction, FractionOfAnotherSet)
            UserDefinedFluid.LoadFromOtherXYfn(.UserDefinedFluid, NewFraction, FractionOfAnotherSet)
            Condensate.LoadFromOtherXYfn(.Condensate, NewFraction, FractionOfAnotherSet)
            SolutionGas.LoadFromOtherXYfn(.SolutionGas, NewFraction, FractionOfAnotherSet)
            PowerSupplied.LoadFromOtherXYfn(.PowerSupplied, NewFraction, FractionOfAnotherSet)
            PowerUsed.LoadFromOtherXYfn(.PowerUsed, NewFraction, FractionOfAnotherSet)
            PowerGenerated.LoadFromOtherXYfn(.PowerGenerated, NewFraction, FractionOfAnotherSet)
            GHG.LoadFromOtherXYfn(.GHG, NewFraction, FractionOfAnotherSet)
            Voidage.LoadFromOtherXYfn(.Voidage, NewFraction, FractionOfAnotherSet)
            Replacement.LoadFromOtherXYfn(.Replacement, NewFraction, FractionOfAnotherSet)
            ActiveWells.LoadFromOtherXYfn(.ActiveWells, NewFraction, FractionOfAnotherSet)
            AbandonedWells.LoadFromOtherXYfn(.AbandonedWells, NewFraction, FractionOfAnotherSet)
            FlowingWells.LoadFromOtherXYfn(.FlowingWells, NewFraction, FractionOfAnotherSet)
            ProducingWells.LoadFromOtherXYfn(.ProducingWells, NewFraction, FractionOfAnotherSet)
            InjectingWells.LoadFromOtherXYfn(.InjectingWells, NewFraction, FractionOfAnotherSet)
            ShutInWells.LoadFromOtherXYfn(.ShutInWells, NewFraction, FractionOfAnotherSet)
            ' Dates, pressures and operating days pass 1.0 as the third argument in place of the
            ' fraction; only their second argument can still carry the fraction.
            OADate.LoadFromOtherXYfn(.OADate, NewFraction, 1.0)
            LocalReservoirPressure.LoadFromOtherXYfn(.LocalReservoirPressure, NewFraction, 1.0)
            ReservoirOrInPressure.LoadFromOtherXYfn(.ReservoirOrInPressure, NewFraction, 1.0)
            OutPressure.LoadFromOtherXYfn(.OutPressure, NewFraction, 1.0)
            OperatingDays.LoadFromOtherXYfn(.OperatingDays, NewFraction, 1.0)
        End With
    End Sub
End Class
