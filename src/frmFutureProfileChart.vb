' Builds a tabbed set of charts that show production profiles read from database runs:
' calendar-day and operating-day rates, cumulatives, ratios, pressures, gas composition, specific
' gravity, rate-versus-cumulative plots and well counts. The constructor creates one chart per tab
' and writes headers for the current unit system. Callers then add entities one at a time through
' AddProfilesForOneEntity, which walks model runs down to single profiles and spreads each profile
' across the charts through the helper methods. Each profile that has data bumps an entity
' counter, and that counter sets both the series-name suffix and the line width, so curves from
' several entities can share a chart. Every curve goes through the AddFastLineToChart overloads,
' which combine the form-wide step-curve choice with the per-series choice; the check box handler
' applies that choice again to series that are already drawn.
Imports FUTURE.Utilities
Imports System.Runtime.CompilerServices
Imports Steema.TeeChart.Styles
Imports Steema.TeeChart.Drawing

Partial Friend Class frmFutureProfileChart

    Inherits frmFutureBaseChart
    ''' <summary>
    ''' Each chart field is assigned in the constructor by AddNewChartTab. The Add methods below
    ''' write series straight into these fields, so every field must be set before any profile is
    ''' added.
    ''' </summary>
    Private WithEvents RatesCalDayTChart As Charting.EvvezoTeeChart
    Private WithEvents CumulativesTChart As Charting.EvvezoTeeChart
    Private WithEvents GOR_Etc_TChart As Charting.EvvezoTeeChart
    Private WithEvents PressuresTChart As Charting.EvvezoTeeChart
    Private WithEvents GasCompTChart As Charting.EvvezoTeeChart
    Private WithEvents SpecGravTChart As Charting.EvvezoTeeChart
    Private WithEvents RatesOpDayTChart As Charting.EvvezoTeeChart
    Private WithEvents LiqRatesOpDayVsCumTChart As Charting.EvvezoTeeChart
    Private WithEvents GasRatesOpDayVsCumTChart As Charting.EvvezoTeeChart
    Private WithEvents WellsCountTChart As Charting.EvvezoTeeChart
    ''' <summary>
    ''' Set from outside. It is compared with Well, Reservoir, Node and InterTankFlow to pick the
    ''' pressure series labels and to decide whether local reservoir pressure is plotted. Any other
    ''' type, or Nothing, falls through to the combined labels.
    ''' </summary>
    Friend SingleTypeOfEntities As System.Type

    ''' <summary>
    ''' Counts only the profiles that had data. It is read back through NumberOfEntities to build
    ''' the series suffix and the line width.
    ''' </summary>
    Private m_NumberOfEntities As Integer
    ''' <summary>
    ''' Read by both AddFastLineToChart overloads, so series added after the user clears the check
    ''' box are drawn as plain lines as well.
    ''' </summary>
    Private Shared m_UseStairs As Boolean = True  'the user only has to change this once to work for all of them, but when you close the app it reverts to stairs.
    ''' <summary>
    ''' Becomes True as soon as any added profile reports the condition, and nothing in this class
    ''' sets it back to False.
    ''' </summary>
    Private m_ReadBeforeDatabaseWriteCompleted As Boolean = False 'this is a public property, used when we are data sourcing from the run matrix screen (i.e. have added data to the database already)



    Public Sub New()
        MyBase.New()
        'This call is required by the designer.
        InitializeComponent()

        ' Setting Checked here can raise CheckedChanged. The handler returns early while
        ' m_Initialising is set, and at this point there are no series for it to change.
        StepCurvesCheckBox.Checked = m_UseStairs

        'add tabs to chart 
        RatesCalDayTChart = AddNewChartTab("Cal Day Rates")
        ' Tabs are added in this order, so the Cal Day Rates tab is at index 0, which is the tab
        ' selected below.
        RatesOpDayTChart = AddNewChartTab("Op Day Rates")
        CumulativesTChart = AddNewChartTab("Cumulatives")
        GOR_Etc_TChart = AddNewChartTab("Ratios")
        PressuresTChart = AddNewChartTab("Pressures")
        GasCompTChart = AddNewChartTab("Gas Comp")
        SpecGravTChart = AddNewChartTab("Oil, Gas Spec Grav")
        LiqRatesOpDayVsCumTChart = AddNewChartTab("(Liq) Op Day Rates vs Cum")
        GasRatesOpDayVsCumTChart = AddNewChartTab("(Gas) Op Day Rates vs Cum")
        WellsCountTChart = AddNewChartTab("Wells Count")

        SSTab1.SelectedIndex = 0

        ' Must come after every chart field is assigned, because it sets headers and axis titles
        ' on each chart and would fail on an unassigned field.
        SetChartHeadersAndAxisTitles()

        TitlePrefix = "Profiles: "
    End Sub

    Public ReadOnly Property ReadBeforeDatabaseWriteCompleted As Boolean
        Get
            Return m_ReadBeforeDatabaseWriteCompleted
        End Get
    End Property
    Public ReadOnly Property NumberOfEntities As Integer
        Get
            Return m_NumberOfEntities
        End Get
    End Property

    ''' <summary>
    ''' For a model run, recurses into each sub-run and returns True if any of them produced data.
    ''' For a scenario run, it adds nothing and returns False. For any other run type, it fetches
    ''' this entity's profile and hands it to the profile overload.
    ''' </summary>
    Public Function AddProfilesForOneEntity(DBrun As DatabaseRun, entityName As String) As Boolean
        If DBrun Is Nothing Then Return False

        Dim gotData As Boolean

        If DBrun.RunType = DatabaseRun.RunTypes.Model Then

            ' Each sub-run that yields data counts as a separate entity. A model with three
            ' productive sub-runs therefore produces three suffixed sets of series.
            For Each subrun As DatabaseRun In DBrun.GetSubRuns
                If AddProfilesForOneEntity(subrun, entityName) Then gotData = True
            Next

        ElseIf DBrun.RunType = DatabaseRun.RunTypes.Scenario Then
            'do nothing, should not get one
        Else
            Dim profile As DatabaseProductionProfile

            profile = FutureApp.GetDatabaseProfile(DBrun, entityName, True)
            If AddProfilesForOneEntity(profile) Then gotData = True

        End If

        ' Stays False when no branch found data, for example with a scenario run or a model with
        ' no productive sub-runs.
        Return gotData 'completed, got results or not


    End Function

    ''' <summary>
    ''' Fans one profile out across every chart. It returns False only when the profile reports no
    ''' data, and in that case no series are added and the counter is left unchanged.
    ''' </summary>
    Public Function AddProfilesForOneEntity(Profile As DatabaseProductionProfile) As Boolean
        Dim gotData As Boolean = False

        ' Returns before the counter is incremented, so a profile without data does not use up a
        ' suffix or a line width.
        If Profile.NoDataFound Then Return False

        gotData = True


        ' A sticky flag. One such profile among many is enough to make the form report it.
        If Profile.ReadBeforeDatabaseWriteCompleted Then
            m_ReadBeforeDatabaseWriteCompleted = True

        End If

        ' The counter is incremented before the suffix and width are worked out. The first entity
        ' gets no suffix, and the second gets "_2". The line width cycles through 1, 2, 3: entity
        ' 4 gives 1 + (3 Mod 3) = 1.
        m_NumberOfEntities += 1


        'Optional suffix to multiple graph names when viewing more than one pipe or well, for example
        Dim NameSuffix As String = ""
        If NumberOfEntities > 1 Then
            NameSuffix = "_" & NumberOfEntities
        End If

        'for most profile data
        Dim pw As Integer = 1 + ((NumberOfEntities - 1) Mod 3)

        'for date chart axis offset
        Dim Dtmstp As Double = Steema.TeeChart.Utils.GetDateTimeStep(Steema.TeeChart.DateTimeSteps.TwoDays)


        'set the date axis.  This is always the default forfor most charts (except for sampling profile curves) so set the default first which will ensure all other charts are set. I don't want to have to keep setting each chart
        SetDateAxis(RatesCalDayTChart, Dtmstp)
        ' The two rate-versus-cumulative charts are left out of this list because their x axis
        ' holds cumulative volumes, not dates.
        SetDateAxis(CumulativesTChart, Dtmstp)
        SetDateAxis(GOR_Etc_TChart, Dtmstp)
        SetDateAxis(PressuresTChart, Dtmstp)
        SetDateAxis(GasCompTChart, Dtmstp)
        SetDateAxis(SpecGravTChart, Dtmstp)
        SetDateAxis(RatesOpDayTChart, Dtmstp)
        SetDateAxis(WellsCountTChart, Dtmstp)

        'OIL 
        AddRatesAndCumsForOneFluidToCharts("Oil", NameSuffix, Profile.Oil, IsMetricUnits, FUTUREApplication.ChartColorForOil, pw, True)
        ' AddLiquidRatioToCharts plots against the oil cumulative, so watercut and WOR are skipped
        ' when that x axis would be all zeros.
        If Not Profile.Oil.HasAllZeroCumulatives Then
            AddLiquidRatioToCharts("Watercut" & NameSuffix, Profile.BSW, IsMetricUnits, Color.Blue, pw)
            AddLiquidRatioToCharts("WOR" & NameSuffix, Profile.WOR, IsMetricUnits, Color.Purple, pw)

        End If

        'CONDENSATE
        AddRatesAndCumsForOneFluidToCharts("Condensate", NameSuffix, Profile.Condensate, IsMetricUnits, FUTUREApplication.ChartColorForCondensate, pw, False)

        'TotalGas
        AddRatesAndCumsForOneFluidToCharts("TotalGas", NameSuffix, Profile.TotalGas, IsMetricUnits, FUTUREApplication.ChartColorForTotalGas, pw, False)

        'ProdGas
        AddRatesAndCumsForOneFluidToCharts("ProducedGas", NameSuffix, Profile.ProdGas, IsMetricUnits, FUTUREApplication.ChartColorForProductionGas, pw, True)

        ' Passes False for the capacity flag, so a solution-gas capacity line is drawn only when
        ' the profile's entity type is "Node".
        AddRatesAndCumsForOneFluidToCharts("SolutionGas", NameSuffix, Profile.SolutionGas, IsMetricUnits, FUTUREApplication.ChartColorForSolutionGas, pw, False)

        'Water rate
        AddRatesAndCumsForOneFluidToCharts("Water", NameSuffix, Profile.Water, IsMetricUnits, Color.Blue, pw, False)

        'Liquid
        AddRatesAndCumsForOneFluidToCharts("Liquid", NameSuffix, Profile.Liquid, IsMetricUnits, Color.Purple, pw, False)

        ' Voidage and replacement appear on the rate and cumulative tabs only when this user
        ' setting is on. The RVR ratio further down checks the same setting.
        If MyFutureUserSettings.DisplayVoidageAndReplacmentInCharts Then
            'Voidage
            AddRatesAndCumsForOneFluidToCharts("Voidage", NameSuffix, Profile.Voidage, IsMetricUnits, Color.Black, pw, False)

            'Replacement
            AddRatesAndCumsForOneFluidToCharts("Replacement", NameSuffix, Profile.Replacement, IsMetricUnits, Color.DarkViolet, pw, False)
        End If


        AddRatesAndCumsForOneFluidToCharts("LiftGas", NameSuffix, Profile.LiftGas, IsMetricUnits, System.Drawing.Color.Chocolate, pw, False)

        AddRatesAndCumsForOneFluidToCharts("LiftGasUsed", NameSuffix, Profile.LiftGasUsed, IsMetricUnits, System.Drawing.Color.Brown, pw, False)

        'Gas injection
        AddRatesAndCumsForOneFluidToCharts("InjectionGas", NameSuffix, Profile.InjectionGas, IsMetricUnits, FUTUREApplication.ChartColorForInjectionGas, pw, True)

        'Water injection
        AddRatesAndCumsForOneFluidToCharts("InjectionWater", NameSuffix, Profile.InjectionWater, IsMetricUnits, Color.DarkBlue, pw, True)

        Dim udfName As String = "UserDefinedFluid"
        ' Uses the parent run's own fluid name when there is a parent run and its name is not
        ' blank. Otherwise the series keeps the generic label.
        If Profile.ParentRun IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(Profile.ParentRun.UdfName) Then udfName = Profile.ParentRun.UdfName
        AddRatesAndCumsForOneFluidToCharts(udfName, NameSuffix, Profile.UserDefinedFluid, IsMetricUnits, FUTUREApplication.ShadeColor(Color.Yellow, -0.2F), pw, False)

        'ELECTRIC POWER
        '----------------
        AddRatesAndCumsForOneFluidToCharts("PowerSupplied", NameSuffix, Profile.PowerSupplied, IsMetricUnits, FUTUREApplication.ChartColorForPowerSupplied, pw, False)

        AddRatesAndCumsForOneFluidToCharts("PowerUsed", NameSuffix, Profile.PowerUsed, IsMetricUnits, FUTUREApplication.ChartColorForPowerUsed, pw, False)

        AddRatesAndCumsForOneFluidToCharts("PowerGenerated", NameSuffix, Profile.PowerGenerated, IsMetricUnits, FUTUREApplication.ChartColorForPowerGenerated, pw, False)

        AddRatesAndCumsForOneFluidToCharts("Greenhouse Gases", NameSuffix, Profile.GHG, IsMetricUnits, FUTUREApplication.ChartColorForGHG, pw, False)

        '==============================


        'Uptime Fraction
        Dim s As FastLine
        ' Uptime is added for every profile, with no all-zero check, and goes on the right axis,
        ' whose title lists uptime, watercut and the replacement:voidage ratio.
        s = AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.GetArray_UptimeFraction, "Uptime", System.Drawing.Color.Black, pw, True, Profile)
        s.VertAxis = VerticalAxis.Right

        'Watercut
        If Not Profile.Water.HasAllZeroRates AndAlso
            Not Profile.Liquid.HasAllZeroRates Then  'WC calculated using the rated liquid rate (i.e not cumulative), so can be NaN at start of simulation. Just don't show these curves.
            ' This is the watercut on the Ratios tab. It is separate from the watercut drawn
            ' against cumulative by AddLiquidRatioToCharts.
            s = AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.BSW.GetArray(IsMetricUnits, 1, Double.NaN), "Watercut" & NameSuffix, System.Drawing.Color.Blue, pw, True, Profile)
            s.VertAxis = VerticalAxis.Right
        End If


        'GOR, GLR
        If Not Profile.Oil.HasAllZeroRates Then
            ' The oil-based ratios are plotted only when some oil rate is nonzero. The
            ' liquid-based ratios below follow the same rule against liquid rates.
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.TGOR.GetArray(IsMetricUnits, 1, Double.NaN), "TGOR" & NameSuffix, FUTUREApplication.ChartColorForTotalGas, pw, True, Profile)
        End If
        If Not Profile.Liquid.HasAllZeroRates Then
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.TGLR.GetArray(IsMetricUnits, 1, Double.NaN), "TGLR" & NameSuffix, System.Drawing.Color.Purple, pw, True, Profile)
        End If
        If Not Profile.Oil.HasAllZeroRates Then
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.PGOR.GetArray(IsMetricUnits, 1, Double.NaN), "PGOR" & NameSuffix, FUTUREApplication.ChartColorForProductionGas, pw, True, Profile)
        End If
        If Not Profile.Liquid.HasAllZeroRates Then
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.PGLR.GetArray(IsMetricUnits, 1, Double.NaN), "PGLR" & NameSuffix, System.Drawing.Color.MediumPurple, pw, True, Profile)
        End If

        ' The condensate and water ratios are plotted only when some produced gas rate is nonzero.
        ' CGR is shown under the label "OGR", which matches the axis titles.
        If Not Profile.ProdGas.HasAllZeroRates Then

            'CGR, WGR
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.CGR.GetArray(IsMetricUnits, 1, Double.NaN), "OGR" & NameSuffix, FUTUREApplication.ChartColorForCondensate, pw, True, Profile)
            AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.WGR.GetArray(IsMetricUnits, 1, Double.NaN), "WGR" & NameSuffix, Color.LightBlue, pw, True, Profile)
        End If

        ' RVR needs both the user setting and a nonzero voidage rate. It goes on the right axis
        ' with uptime and watercut.
        If MyFutureUserSettings.DisplayVoidageAndReplacmentInCharts And
            Not Profile.Voidage.HasAllZeroRates Then 'SW's sometimes never have any

            'RVR
            s = AddFastLineToChart(GOR_Etc_TChart, Profile.DatesArray, Profile.RVR.GetArray(IsMetricUnits, 1, Double.NaN), "RVR" & NameSuffix, Color.DarkViolet, pw, True, Profile)
            s.VertAxis = VerticalAxis.Right

        End If

        'pressures - upstream and downstream
        Dim tString1 As String
        Dim tString2 As String
        Dim showLocalReservoirPressure As Boolean = False
        ' Picks the pressure labels by entity type. Well gives "BHP"/"THP" and turns on local
        ' reservoir pressure. Reservoir gives "Pressure"/"P/Z". Node or InterTankFlow gives
        ' "Upstream"/"Downstream". Any other type gets the combined labels.
        If SingleTypeOfEntities Is GetType(Well) Then
            tString1 = "BHP"
            tString2 = "THP"
            showLocalReservoirPressure = True
        ElseIf SingleTypeOfEntities Is GetType(Reservoir) Then
            tString1 = "Pressure"
            tString2 = "P/Z"
        ElseIf SingleTypeOfEntities Is GetType(Node) Or SingleTypeOfEntities Is GetType(InterTankFlow) Then
            tString1 = "Upstream"
            tString2 = "Downstream"
        Else
            tString1 = "BHP-Upstream-P"
            tString2 = "THP-Downstream-P/Z"
        End If
        If showLocalReservoirPressure Then
            AddFastLineToChart(PressuresTChart, Profile.DatesArray, Profile.GetLocalReservoirPressureArray(IsMetricUnits), "LocalReservoirPressure" & NameSuffix, Color.Brown, pw, True, Profile)

        End If

        ' The inlet or reservoir pressure and the outlet pressure are always plotted on the
        ' Pressures tab, with no all-zero check.
        AddFastLineToChart(PressuresTChart, Profile.DatesArray, Profile.GetReservoirOrInPressureArray(IsMetricUnits), tString1 & NameSuffix, Color.Black, pw, True, Profile)
        AddFastLineToChart(PressuresTChart, Profile.DatesArray, Profile.GetOutPressureArray(IsMetricUnits), tString2 & NameSuffix, FUTUREApplication.ChartColorForCondensate, pw, True, Profile)

        ' On the gas rate-versus-cumulative tab, every series uses the produced gas cumulative as
        ' its x values. The rate goes on the left axis, the pressures on the right, and WGR/OGR on
        ' the second right axis without stairs.
        If Not Profile.ProdGas.HasAllZeroRates Then
            'Produced gas rate vs produced cum (vs pressures etc)
            Dim CumArray As Double() = Profile.ProdGas.GetCumArray(IsMetricUnits)


            AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.ProdGas.GetRateArray(True, IsMetricUnits), "ProducedGas" & NameSuffix, FUTUREApplication.ChartColorForProductionGas, pw, True, Profile)

            If showLocalReservoirPressure Then

                s = AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.GetLocalReservoirPressureArray(IsMetricUnits), "LocalReservoirPressure" & NameSuffix, Color.Brown, pw, True, Profile)
                s.VertAxis = VerticalAxis.Right
            End If
            s = AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.GetReservoirOrInPressureArray(IsMetricUnits), tString1 & NameSuffix, Color.Black, pw, True, Profile)
            s.VertAxis = VerticalAxis.Right
            s = AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.GetOutPressureArray(IsMetricUnits), tString2 & NameSuffix, FUTUREApplication.ChartColorForCondensate, pw, True, Profile)
            s.VertAxis = VerticalAxis.Right
            'Watercut WGR (on teh HHC scak)
            s = AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.WGR.GetArray(IsMetricUnits, 1, Double.NaN), "WGR" & NameSuffix, Color.LightBlue, pw, False, Profile)
            ' CustomVertAxis assigns the series to the chart's extra right axis, whose title is
            ' set in SetChartHeadersAndAxisTitles.
            s.CustomVertAxis = GasRatesOpDayVsCumTChart.SecondRightAxis
            s = AddFastLineToChart(GasRatesOpDayVsCumTChart, CumArray, Profile.CGR.GetArray(IsMetricUnits, 1, Double.NaN), "OGR" & NameSuffix, FUTUREApplication.ChartColorForCondensate, pw, False, Profile)
            s.CustomVertAxis = GasRatesOpDayVsCumTChart.SecondRightAxis
        End If

        ' On the liquid rate-versus-cumulative tab, only the inlet or reservoir pressure is added,
        ' not the outlet pressure. Watercut and WOR were already placed on this chart's second
        ' right axis earlier in this method.
        If Not Profile.Oil.HasAllZeroRates Then
            'Oil rate vs cum (vs pressures etc)
            Dim ArrayCumArray As Double() = Profile.Oil.GetCumArray(IsMetricUnits)

            s = AddFastLineToChart(LiqRatesOpDayVsCumTChart, ArrayCumArray, Profile.Oil.GetRateArray(True, IsMetricUnits), "Oil" & NameSuffix, FUTUREApplication.ChartColorForOil, pw, True, Profile)
            If showLocalReservoirPressure Then
                s = AddFastLineToChart(LiqRatesOpDayVsCumTChart, ArrayCumArray, Profile.GetLocalReservoirPressureArray(IsMetricUnits), "LocalReservoirPressure" & NameSuffix, Color.Brown, pw, True, Profile)
                s.VertAxis = VerticalAxis.Right
            End If
            s = AddFastLineToChart(LiqRatesOpDayVsCumTChart, ArrayCumArray, Profile.GetReservoirOrInPressureArray(IsMetricUnits), tString1 & NameSuffix, Color.Black, pw, True, Profile)
            s.VertAxis = VerticalAxis.Right

        End If

        'gas composition
        If Profile.Composition IsNot Nothing AndAlso
            Not Profile.Composition.NoDataFound Then

            'Gas compositions...C1
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C1, "C1" & NameSuffix, FUTUREApplication.ChartColorForProductionGas, pw, False, Profile)
            'C2
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C2, "C2" & NameSuffix, FUTUREApplication.ChartColorForTotalGas, pw, False, Profile)
            'C3
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C3, "C3" & NameSuffix, System.Drawing.Color.Brown, pw, False, Profile)
            'C4
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C4, "C4" & NameSuffix, System.Drawing.Color.MediumOrchid, pw, False, Profile)
            'C5
            If Profile.Composition.C6C7Empty Then
                ' When C6 and C7 are empty, C5 is labelled "C5_plus" and takes the oil colour.
                ' Otherwise that colour and the "plus" label move to C7.
                AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C5, "C5_plus" & NameSuffix, FUTUREApplication.ChartColorForOil, pw, False, Profile)
            Else
                AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C5, "C5" & NameSuffix, Color.Blue, pw, False, Profile)
                'C6
                AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C6, "C6" & NameSuffix, Color.MediumPurple, pw, False, Profile)
                'C7
                AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_C7, "C7_plus" & NameSuffix, FUTUREApplication.ChartColorForOil, pw, False, Profile)
            End If

            'CO2
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_CO2, "CO2" & NameSuffix, System.Drawing.Color.FromArgb(209, 124, 47), pw, False, Profile)
            'N2
            AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_N2, "N2" & NameSuffix, System.Drawing.Color.FromArgb(242, 166, 14), pw, False, Profile)
            'H2s ppm - put on other axis
            s = AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_H2Sppm, "H2S" & NameSuffix, System.Drawing.Color.FromArgb(87, 169, 126), pw, False, Profile)
            ' H2S is measured in ppm, so it goes on the right axis, away from the mole fractions
            ' on the left axis.
            s.VertAxis = VerticalAxis.Right
            'Other
            If Not Profile.Composition.GasOtherEmpty Then AddFastLineToChart(GasCompTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_Other, "Other" & NameSuffix, System.Drawing.Color.FromArgb(128, 1, 97), pw, False, Profile)

            ' These titles are rewritten each time an entity with composition data is added. The
            ' values never change, so repeating them is harmless.
            With GasCompTChart
                .Axes.Left.Title.Visible = True
                .Axes.Left.Title.Caption = "Mole Fraction (all except H2S)"
                .Axes.Right.Title.Visible = True
                .Axes.Right.Title.Caption = "H2S (ppm)"
            End With

            ' The gas series is kept in s so that, in field units, it can be moved to the right
            ' axis below.
            s = AddFastLineToChart(SpecGravTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Gas_SpecificGravity, "Gas_SpecificGravity" & NameSuffix, FUTUREApplication.ChartColorForProductionGas, pw, False, Profile)

            ' In metric units, both specific gravities share the left axis. In field units, oil is
            ' shown as API gravity on the left and gas specific gravity moves to the right. This
            ' matches the header chosen in SetChartHeadersAndAxisTitles.
            If IsMetricUnits Then
                'just plot density
                AddFastLineToChart(SpecGravTChart, Profile.DatesArray, Profile.Composition.CompositionArrays.Oil_SpecificGravity, "Oil_SpecificGravity" & NameSuffix, FUTUREApplication.ChartColorForOil, pw, False, Profile)
                With SpecGravTChart
                    .Axes.Left.Title.Visible = True
                    .Axes.Left.Title.Caption = "Specific gravity"
                End With
            Else
                'oil density as deg API.  Put this on the right accis and change chart title
                s.VertAxis = VerticalAxis.Right
                AddFastLineToChart(SpecGravTChart, Profile.DatesArray, Profile.Composition.GetArrayForOilDensity_API(), "OilDensity_API" & NameSuffix, FUTUREApplication.ChartColorForOil, pw, False, Profile)
                With SpecGravTChart
                    .Axes.Left.Title.Visible = True
                    .Axes.Left.Title.Caption = "Oil density (deg API)"
                    .Axes.Right.Title.Visible = True
                    .Axes.Right.Title.Caption = "Gas specific gravity"
                End With

            End If
        End If


        AddWellsCountToCharts(NameSuffix, Profile, pw)

        Return gotData

    End Function
    ''' <summary>
    ''' Adds six well-count series against date, all requesting stairs. The left axis is kept to
    ''' whole-number steps in SetChartHeadersAndAxisTitles.
    ''' </summary>
    Private Sub AddWellsCountToCharts(nameSuffix As String, profile As DatabaseProductionProfile, pw As Integer)

        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.ProducingWells, "Producing Wells" & nameSuffix, FUTUREApplication.ChartColorForOil, pw, True, profile)
        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.InjectingWells, "Injecting Wells" & nameSuffix, System.Drawing.Color.Blue, pw, True, profile)
        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.FlowingWells, "Flowing Wells" & nameSuffix, System.Drawing.Color.Brown, pw, True, profile)
        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.ShutInWells, "Shut-in Wells" & nameSuffix, System.Drawing.Color.Magenta, pw, True, profile)
        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.ActiveWells, "Active Wells" & nameSuffix, System.Drawing.Color.Black, pw, True, profile)
        AddFastLineToChart(WellsCountTChart, profile.DatesArray, profile.AbandonedWells, "Abandoned Wells" & nameSuffix, System.Drawing.Color.Gray, pw, True, profile)


    End Sub
    ''' <summary>
    ''' Adds one fluid to up to three tabs. Calendar-day and operating-day rates are added only when
    ''' some rate is nonzero. The cumulative is added when some cumulative is nonzero and the name
    ''' is not exactly "Power". A dotted capacity line is added to the operating-day tab when the
    ''' conditions below hold. All callers here leave lineStyle at Solid.
    ''' </summary>
    Private Sub AddRatesAndCumsForOneFluidToCharts(varName As String, nameSuffix As String, xFluid As DatabaseProductionProfile.RateAndCumulativeArray, metricFlag As Boolean, baseColor As System.Drawing.Color, pw As Integer, ShowCapacityEvenIfNonNode As Boolean, Optional lineStyle As DashStyle = DashStyle.Solid)
        Dim profile As DatabaseProductionProfile = xFluid.ParentProfile

        'rate types
        Dim CalDayArray() As Double = xFluid.GetRateArray(False, metricFlag)
        Dim OpDayArray() As Double = xFluid.GetRateArray(True, metricFlag)

        'cum data
        Dim CumArray() As Double = xFluid.GetCumArray(metricFlag)

        Dim s As FastLine

        Dim seriesName As String = varName & nameSuffix
        'cal day
        If Not xFluid.HasAllZeroRates Then
            ' The calendar-day and operating-day series share one name, which is safe because they
            ' sit on different charts.
            s = AddFastLineToChart(RatesCalDayTChart, profile.DatesArray, CalDayArray, seriesName, baseColor, pw, True, profile)
            s.LinePen.Style = lineStyle
            'op day
            s = AddFastLineToChart(RatesOpDayTChart, profile.DatesArray, OpDayArray, seriesName, baseColor, pw, True, profile)
            s.LinePen.Style = lineStyle
        End If

        'cums - not for power
        If Not xFluid.HasAllZeroCumulatives AndAlso
           varName <> "Power" Then
            ' Cumulatives pass False for stairs, so they are always drawn as plain lines whatever
            ' the user's choice.
            s = AddFastLineToChart(CumulativesTChart, profile.DatesArray, CumArray, seriesName, baseColor, pw, False, profile)
            s.LinePen.Style = lineStyle
        End If

        'CAPACITY?
        If MyFutureUserSettings.DisplayCapacitiesInOpDayChart _
            And Not xFluid.HasUnspecifiedRateCapacity _
            AndAlso ((profile.EntityType = "Node") Or ShowCapacityEvenIfNonNode) Then

            'always the same for both - use rate capacities
            Dim capacityArray() As Double = xFluid.GetRateCapacityArray(metricFlag)

            ' A capacity line is drawn when the user setting is on, the fluid has a specified rate
            ' capacity, and either the entity type is "Node" or the caller passed True. For
            ' example, ProducedGas passes True and so shows capacity for a well, while Water
            ' passes False and shows it only for a node.
            s = AddFastLineToChart(RatesOpDayTChart, profile.DatesArray, capacityArray, varName & "Capacity" & nameSuffix, FUTUREApplication.ShadeColor(baseColor, -0.2F), pw, True, profile)
            s.LinePen.Style = DashStyle.Dot

            ' NaN capacity points are marked as nulls so that TeeChart leaves gaps instead of
            ' drawing a line through them. Invalidate then repaints the series with those gaps.
            If xFluid.RateCapacityHasNaNValues Then
                s.DefaultNullValue = -999
                s.TreatNulls = TreatNullsStyle.DoNotPaint
                s.TreatNaNAsNull = True
                For i = 0 To capacityArray.GetUpperBound(0)
                    If Double.IsNaN(capacityArray(i)) Then s.SetNull(i)
                Next
                s.Invalidate()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Plots a ratio against the oil cumulative on the second right axis of the liquid
    ''' rate-versus-cumulative tab, without stairs.
    ''' </summary>
    Private Sub AddLiquidRatioToCharts(seriesName As String, xRatio As DatabaseProductionProfile.ProfileRatio, metricFlag As Boolean, baseColor As System.Drawing.Color, pw As Integer)
        Dim profile As DatabaseProductionProfile = xRatio.ParentProfile

        'x-axis = liquid cum
        Dim CumArray() As Double = profile.Oil.GetCumArray(metricFlag)

        Dim s As Series = AddFastLineToChart(LiqRatesOpDayVsCumTChart, CumArray, xRatio.GetArray(metricFlag, 1, Double.NaN), seriesName, baseColor, pw, False, profile)
        ' VertAxis is set to Right first, and then CustomVertAxis sends the series to the second
        ' right axis, titled "Watercut, WOR".
        s.VertAxis = VerticalAxis.Right
        s.CustomVertAxis = LiqRatesOpDayVsCumTChart.SecondRightAxis
    End Sub
    ''' <summary>
    ''' Writes every header and axis title using the unit strings picked for the current unit
    ''' system. The constructor calls it once the chart fields exist.
    ''' </summary>
    Protected Overrides Sub SetChartHeadersAndAxisTitles()

        Dim VolUnitStringLiquid As String
        Dim VolUnitStringGas As String
        Dim PressUnitString As String
        Dim VolUnitStringHydrocarbon As String

        ' Each unit string feeds several headers. For example, the metric GOR header reads
        ' "(ksm³/sm³)" and the field header reads "(kscf/stb)".
        If IsMetricUnits Then
            'Metric
            VolUnitStringLiquid = "sm³"
            VolUnitStringGas = "ksm³"
            PressUnitString = "bara"
            VolUnitStringHydrocarbon = "rm³"
        Else
            'Field units
            VolUnitStringLiquid = "stb"

#Region "MultiFlo"
            VolUnitStringGas = "kscf"
#End Region

            PressUnitString = "psia"
            VolUnitStringHydrocarbon = "rb"

        End If
        'Add text descriptions
        RatesCalDayTChart.Header.Text = "Rates [" & VolUnitStringLiquid & "/day(liquid), " & VolUnitStringGas & "/day(gas), kW, tonne CO₂e/day, " & VolUnitStringHydrocarbon & "/day]"


        CumulativesTChart.Header.Text = "Cumulatives [" & VolUnitStringLiquid & " (liquid), " & VolUnitStringGas & " (gas), kW.day, tonne CO₂e, " & VolUnitStringHydrocarbon & "]"

        ' Lists every ratio that the Ratios tab can hold. Some of them appear only when their
        ' all-zero checks pass.
        GOR_Etc_TChart.Header.Text = "GOR, GLR (" & VolUnitStringGas & "/" & VolUnitStringLiquid &
            "), OGR, WGR (" & VolUnitStringLiquid & "/" & VolUnitStringGas & "), Uptime, Watercut, Replacement:Voidage Ratio"

        PressuresTChart.Header.Text = "Pressures (" & PressUnitString & ")"

        GasCompTChart.Header.Text = "Gas Composition (H₂S- right axis)"

        ' Matches the series choice in AddProfilesForOneEntity: specific gravity for both fluids
        ' in metric units, and API gravity for oil in field units.
        If IsMetricUnits Then
            SpecGravTChart.Header.Text = "Oil and Gas Specfic Gravity"
        Else
            SpecGravTChart.Header.Text = "Oil Density (deg API), Gas Specific Gravity"
        End If

        RatesOpDayTChart.Header.Text = "Rates [" & VolUnitStringLiquid & "/OpDay(liquid), " & VolUnitStringGas & "/OpDay(gas), kW, tonne CO₂e/OpDay, " & VolUnitStringHydrocarbon & "/OpDay]"

        LiqRatesOpDayVsCumTChart.Header.Text = "Rates [" & VolUnitStringLiquid & " / operating day], Ratios, Pressure [" & PressUnitString & "]  vs Cumulatives "
        GasRatesOpDayVsCumTChart.Header.Text = "Rates [" & VolUnitStringGas & " / operating day], Pressure and P/Z [" & PressUnitString & "] vs Cumulatives"

        WellsCountTChart.Header.Text = "Wells Count"


        'Add Axis Labels
        LiqRatesOpDayVsCumTChart.Axes.Left.Title.Text = "Rates [" & VolUnitStringLiquid & "/day]"
        LiqRatesOpDayVsCumTChart.Axes.Right.Title.Text = "Pressure [" & PressUnitString & "]"
        ' The second right axis exists only on the two rate-versus-cumulative charts. It holds
        ' watercut/WOR on the liquid chart and OGR/WGR on the gas chart.
        LiqRatesOpDayVsCumTChart.SecondRightAxis.Title.Text = "Watercut, WOR"


        GasRatesOpDayVsCumTChart.Axes.Left.Title.Text = "Rates [" & VolUnitStringGas & "/day]"
        GasRatesOpDayVsCumTChart.Axes.Right.Title.Text = "Pressure and P/Z [" & PressUnitString & "]"
        GasRatesOpDayVsCumTChart.SecondRightAxis.Title.Text = "OGR, WGR" & " [" & VolUnitStringLiquid & "/" & VolUnitStringGas & "]"


        GOR_Etc_TChart.Axes.Right.Title.Text = "Uptime, WaterCut, Replacement:Voidage Ratio"
        GOR_Etc_TChart.Axes.Left.Title.Text = "GOR, GLR, OGR, WGR"

        ' Keeps well-count axis labels on whole numbers.
        WellsCountTChart.Axes.Left.MinAxisIncrement = 1

    End Sub

#Region "MultiFlo3"
    ''' <summary>
    ''' Plots against dates. A series is drawn with stairs only when both the caller and the
    ''' form-wide flag allow it. For example, a caller passing True after the user has cleared the
    ''' box gets a plain line.
    ''' </summary>
    Private Overloads Function AddFastLineToChart(chartToAddTo As Charting.EvvezoTeeChart, datesArray() As Date, Yvalues_Array() As Double, curveTitle As String, curveColor As System.Drawing.Color, lineWidth As Integer, useStairs As Boolean, profile As DatabaseProductionProfile) As FastLine
        Return AddFastLineToChart(chartToAddTo, "Date", datesArray, Yvalues_Array, curveTitle, curveColor, lineWidth, DashStyle.Solid, useStairs And m_UseStairs, profile)

    End Function
    ''' <summary>
    ''' Plots against a numeric x axis, here cumulative volumes. It applies the same stairs rule as
    ''' the date overload.
    ''' </summary>
    Private Overloads Function AddFastLineToChart(chartToAddTo As Charting.EvvezoTeeChart, xValuesArray() As Double, Yvalues_Array() As Double, curveTitle As String, curveColor As System.Drawing.Color, lineWidth As Integer, useStairs As Boolean, profile As DatabaseProductionProfile) As FastLine
        Return AddFastLineToChart(chartToAddTo, "Cumulative", xValuesArray, Yvalues_Array, curveTitle, curveColor, lineWidth, DashStyle.Solid, useStairs And m_UseStairs, profile)

    End Function

#End Region

    ''' <summary>
    ''' Builds hover text as the y value followed by "on" and either the date in the application's
    ''' stored format or the raw x number. It then adds a new line with the legend details for the
    ''' series.
    ''' </summary>
    Protected Overrides Function GetHoverTextForSeries(xSeries As Steema.TeeChart.Styles.Series, defaultText As String, valueIndex As Integer) As String
        Dim stringResult As String
        If xSeries.XValues.DateTime Then
            stringResult = xSeries.YValues(valueIndex).ToString & " on " & xSeries.XValues.AsDateTime(valueIndex).ToString(FutureApp.StoredDateFormat)
        Else
            stringResult = xSeries.YValues(valueIndex).ToString & " on " & xSeries.XValues(valueIndex).ToString
        End If

        stringResult = stringResult & Environment.NewLine & xSeries.GetDetailsFromLegend(True)

        Return stringResult

    End Function

    ''' <summary>
    ''' Applies the user's step choice to every series on every chart. Where a legend series exists,
    ''' stairs are shown only if both the user and that legend series allow them. Otherwise the
    ''' user's choice is applied as it is.
    ''' </summary>
    Private Sub StepCurvesCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles StepCurvesCheckBox.CheckedChanged
        Try
            ' Skips the work while the form is still being set up.
            If m_Initialising Then Exit Sub

            Dim newFlag As Boolean = StepCurvesCheckBox.Checked
            For Each chart As Charting.EvvezoTeeChart In ChartsInForm
                For Each s As FastLine In chart.Series
                    Dim ser As Charting.LegendSeries = chart.GetLegendSeriesFromTeeChartSeries(s)
                    If ser IsNot Nothing Then
                        'new code Oct 2025.  If the legend series says don't cancel step curves, then don't
                        'otherwise, apply the user choice which will override the parameter file
                        s.Stairs = newFlag And ser.UseStairs
                    Else
                        'just make them either all stairs or all lines
                        s.Stairs = newFlag
                    End If
                Next
            Next

            ' Stored in the shared field after the loop, so series added later and other instances
            ' of this form pick up the same choice.
            m_UseStairs = newFlag
        Catch ex As Exception
            ' Any failure while changing the series is passed to the common GUI error routine
            ' instead of being left to escape the event handler.
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
