' Holds the per-scenario settings of one network node: fluid values and costs, rate and pressure
' constraints, choke and pipeline links, lift-gas, power and emission flags, transformation
' factors, uptime and status. ReadPropertiesFromRecordSet loads these values from a record set,
' GetSqlInsertion and WritePropertiesToSqlInsertion save them, and CopySettingsTo duplicates them
' onto another instance. Many setters clamp their input or replace NaN with a default on the way
' in. Status and uptime are shared down the tree: setting Status pushes the change into each
' child, and setting UptimeFactor recomputes Uptime for this node and everything below it, parents
' before children. Several getters report a stored flag as False when the network type, pressure
' mode or forecast settings make it not apply, while the setter keeps the stored value.
Imports FUTURE.Constraint
Imports FUTURE.Enumerations

''' <summary>
''' Constraint members such as OilConstraint and TGLRConstraint, and scenario links such as
''' ParentScenario, ParentModel and ModelEntity, are used here but come from the base class.
''' </summary>
Public Class NodeProperties : Inherits ActivityProperties

    Private m_MaxPressure, m_MinPressure As Double

    ''' <summary>
    ''' Cleans the rate table chosen by PressureCalcType so that its rates strictly increase.
    ''' Data-points with a NaN or infinite entry are dropped. If anything was dropped, or any rate
    ''' is not above its left neighbour, the points are collected again in ascending order of rate,
    ''' keeping only the first point met at each rate. The two lists are treated as parallel and are
    ''' indexed by the rate list's count. It is called after the lists and PressureCalcType have
    ''' been read from the database.
    ''' </summary>
    Friend Sub RegularisePressureCalcLists()
        ' DataPointWithLargestQ is used below to hold the index of the smallest remaining rate in
        ' each pass of the sort.
        Dim i As Integer, DataPointWithLargestQ As Integer
        Dim GasRatesToUseAsWorkingList, HeadsToUseAsWorkingList As List(Of Double)
        ' GasRatesUsed and CompressionRatiosUsed form the bucket: new lists built in ascending
        ' rate order that replace the fields at the end. For the head table they carry liquid
        ' rates and heads.
        Dim GasRatesUsed, CompressionRatiosUsed As New List(Of Double)
        Dim ListHasBeenEdited As Boolean

        ' Only the two table types have lists to clean. The working variables point at the field
        ' lists themselves, so the removals below change the fields directly, and one code path
        ' serves both ratio and head tables.
        If PressureCalcType = PressureCalcTypes.CompressionRatioVsGasRateTable Then
            GasRatesToUseAsWorkingList = PressureCalcGasRates
            HeadsToUseAsWorkingList = PressureCalcCompressionRatios
        ElseIf PressureCalcType = PressureCalcTypes.HeadVsLiquidRateTable Then
            GasRatesToUseAsWorkingList = PressureCalcLiquidRates
            HeadsToUseAsWorkingList = PressureCalcHeads
        Else
            ' None, Linear and VfpTable leave all four lists untouched.
            Exit Sub
        End If

        'Delete any NaN's or Infinity's in the list
        For i = GasRatesToUseAsWorkingList.Count - 1 To 0 Step -1
            ' Walking from the end keeps the indices of unvisited points valid after RemoveAt.
            ' Both entries of a data-point are removed together, so a NaN or infinity in either
            ' list drops the whole point.
            If Utilities.IsInfinityOrNaN(GasRatesToUseAsWorkingList(i)) Or Utilities.IsInfinityOrNaN(HeadsToUseAsWorkingList(i)) Then
                ListHasBeenEdited = True
                GasRatesToUseAsWorkingList.RemoveAt(i)
                HeadsToUseAsWorkingList.RemoveAt(i)
            End If

            'Detect whether there's something wrong with the workings list, and if so make a flag (ListHasBeenEdited) that will cause the sort to take place
            If Not ListHasBeenEdited And i < GasRatesToUseAsWorkingList.Count - 1 Then
                'If it's not the last value in the list, as the significance is for this value and the one to the right
                If GasRatesToUseAsWorkingList(i) >= GasRatesToUseAsWorkingList(i + 1) Then ListHasBeenEdited = True
            End If
            'N.B. No equality for gas rate values allowed. And However no equality for head/liquid rate values!!! (Pressure instability occurs if you do). e.g. 15000 stb/d of water can cope with at most 2000 head, and a bit more than 10000 stb/d can cope with 3000 head)
        Next i
        ' When nothing was dropped and every rate is above the one before, the lists are kept as
        ' they are. Example: rates 10, 20, 20 set the flag, because 20 >= 20, and so reach the
        ' sort.
        If ListHasBeenEdited = False Then Return
        'If the flag has been set, then sort the order of data-points so that the gas rates are increasing.
        'All data-points where the gas rate is less than future ones are given the priority (becoming one of those "ones in the bucket")
        Do While GasRatesToUseAsWorkingList.Count > 0
            ' Selection pass: scan for the smallest remaining rate. With equal rates the strict <
            ' keeps the lowest index, so the earlier data-point of a tie is picked first.
            DataPointWithLargestQ = 0
            For i = 1 To GasRatesToUseAsWorkingList.Count - 1
                If GasRatesToUseAsWorkingList(i) < GasRatesToUseAsWorkingList(DataPointWithLargestQ) Then DataPointWithLargestQ = i
            Next i
            'Add this next i to the "bucket" if it's more than the last thing in the bucket (i.e. don't bother adding it to the bucket if we're not gone above anything yet)
            If GasRatesUsed.Count = 0 OrElse GasRatesUsed.Last < GasRatesToUseAsWorkingList(DataPointWithLargestQ) Then
                'Cut these values out of their lists and put them in the "bucket"
                GasRatesUsed.Add(GasRatesToUseAsWorkingList(DataPointWithLargestQ))
                ' A point is kept only if its rate is strictly above the last kept rate, so later
                ' duplicates of a rate are discarded. Example: rates 100, 50, 100 with values a,
                ' b, c give 50 with b, then 100 with a, and the second 100 with c is dropped.
                CompressionRatiosUsed.Add(HeadsToUseAsWorkingList(DataPointWithLargestQ))
            End If
            ' The chosen point leaves the working lists whether it was kept or not. The loop
            ' therefore ends after one pass per point, and the original list objects are left
            ' empty.
            GasRatesToUseAsWorkingList.RemoveAt(DataPointWithLargestQ)
            HeadsToUseAsWorkingList.RemoveAt(DataPointWithLargestQ)
        Loop
        'Copy bucket back to original lists
        If PressureCalcType = PressureCalcTypes.CompressionRatioVsGasRateTable Then
            ' The field references switch to the new bucket lists. Anything still holding the old
            ' list objects now sees them empty.
            PressureCalcGasRates = GasRatesUsed
            PressureCalcCompressionRatios = CompressionRatiosUsed
        Else
            PressureCalcLiquidRates = GasRatesUsed
            PressureCalcHeads = CompressionRatiosUsed
        End If
    End Sub

    ''' <summary>
    ''' These are parallel tables, saved to and read from the database as byte blobs. Gas rates pair
    ''' with compression ratios for CompressionRatioVsGasRateTable, and liquid rates pair with heads
    ''' for HeadVsLiquidRateTable. Entry i of one list must match entry i of its partner.
    ''' </summary>
    Friend PressureCalcCompressionRatios As New List(Of Double)
    Friend PressureCalcGasRates As New List(Of Double)
    Friend PressureCalcHeads As New List(Of Double)
    Friend PressureCalcLiquidRates As New List(Of Double)

    ''' <summary>
    ''' Selects how pressures are calculated. None turns pressure calculation off, and the
    ''' reversible-flow getters test for it.
    ''' </summary>
    Public Overridable Property PressureCalcType As PressureCalcTypes = PressureCalcTypes.None
    Public Enum PressureCalcTypes
        None = 0
        Linear = 1
        VfpTable = 2
        CompressionRatioVsGasRateTable = 3
        HeadVsLiquidRateTable = 4
    End Enum

    'Properties required to extend the CW program
    Friend ReadOnly Property IsCalculatingPressures As Boolean
        Get
            ' Any setting other than None counts as calculating pressures, including Linear and
            ' VfpTable.
            If PressureCalcType = PressureCalcTypes.None Then Return False Else Return True
        End Get
    End Property
    Friend ReadOnly Property IsPressureCalcWithTurndown As Boolean
        Get
            ' True only for the two rate-table types, which are also the only ones
            ' RegularisePressureCalcLists acts on.
            If PressureCalcType = PressureCalcTypes.HeadVsLiquidRateTable Or PressureCalcType = PressureCalcTypes.CompressionRatioVsGasRateTable Then Return True Else Return False
        End Get
    End Property
    Friend ReadOnly Property IsUsingPressureTable As Boolean
        Get
            ' VB's And binds tighter than Or, so this reads as three alternatives: a VFP table
            ' with a pipeline id, a head table with at least one head, or a compression table with
            ' at least one ratio. A table type whose lists are empty does not count.
            If PressureCalcType = PressureCalcTypes.VfpTable And Not String.IsNullOrWhiteSpace(TopPipelineId) Or _
                PressureCalcType = PressureCalcTypes.HeadVsLiquidRateTable And PressureCalcHeads.Count > 0 Or _
                PressureCalcType = PressureCalcTypes.CompressionRatioVsGasRateTable And PressureCalcCompressionRatios.Count > 0 Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' The stored flag is reported only when pressures are not calculated, a step-parent exists and
    ''' the top choke splits with VariableFractions. Otherwise the getter gives False, but the
    ''' setter still records the value, so it reappears once those conditions hold.
    ''' </summary>
    Public Property ReversibleStepParentFlow As Boolean
        Get
            If PressureCalcType = PressureCalcTypes.None And Node.StepParentNode IsNot Nothing _
                        And TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions Then
                Return m_ReversibleStepParentFlow
            Else : Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            m_ReversibleStepParentFlow = value
        End Set
    End Property
    Private m_ReversibleStepParentFlow As Boolean = False

    ''' <summary>
    ''' Same pattern, with only the pressure condition: any PressureCalcType other than None makes
    ''' the getter return False.
    ''' </summary>
    Public Property ReversibleParentFlow As Boolean
        Get
            If PressureCalcType = PressureCalcTypes.None Then
                Return m_ReversibleParentFlow
            Else : Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            m_ReversibleParentFlow = value
        End Set
    End Property
    Private m_ReversibleParentFlow As Boolean = False

    ''' <summary>
    ''' Lift-gas supply applies only in production networks. Elsewhere the getter returns False
    ''' whatever was set.
    ''' </summary>
    Public Property IsLiftGasSupply As Boolean
        Get
            If Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then Return m_IsLiftGasSupply
            Return False
        End Get
        Set(ByVal value As Boolean)
            m_IsLiftGasSupply = value
        End Set
    End Property
    Private m_IsLiftGasSupply As Boolean = False

    ''' <summary>
    ''' True when no pipeline is attached and the three fixed oil, gas and water derivatives are all
    ''' exactly zero, so those rate terms contribute nothing.
    ''' </summary>
    Public ReadOnly Property IsWithFlowIndependentBhpMinusThp As Boolean
        Get
            If String.IsNullOrWhiteSpace(TopPipelineId) And dBhp_dGas_Fixed = 0 And dBhp_dOil_Fixed = 0 And dBhp_dWater_Fixed = 0 Then Return True Else Return False
        End Get
    End Property


    ''' <summary>
    ''' A node counts here only if all of the following hold: it is not base-type, it calculates
    ''' pressures, it has a pipeline, and it has no step-children. In addition, every child must be
    ''' base-type, have no pipeline of its own, and be either disabled or calculating pressures. A
    ''' node with no children passes the child test.
    ''' </summary>
    Public ReadOnly Property IsMultiCompletionWell As Boolean
        Get
            Dim isItAMultiCompletion As Boolean = True
            If Node.NodeTypeIsBase Or Not IsCalculatingPressures Or String.IsNullOrWhiteSpace(TopPipelineId) Or Node.StepChildNodes.Count > 0 Then
                isItAMultiCompletion = False
            Else
                ' Any single child that fails the test makes the answer False, so the loop stops
                ' there.
                For Each childNode In Node.ChildNodes
                    Dim childNodeProps As NodeProperties = childNode.EntityInSpecifiedScenario(ParentScenario)
                    If Not childNode.NodeTypeIsBase Or Not String.IsNullOrWhiteSpace(childNodeProps.TopPipelineId) _
                        Or (childNodeProps.Status <> NodeStates.Disabled And Not childNodeProps.IsCalculatingPressures) Then
                        isItAMultiCompletion = False
                        Exit For
                    End If
                Next
            End If
            Return isItAMultiCompletion
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True and, like IsLiftGasSupply, reads as False outside production networks.
    ''' </summary>
    Public Property IsLiftGasCompressor As Boolean
        Get
            If Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then Return m_IsLiftGasCompressor
            Return False
        End Get
        Set(ByVal value As Boolean)
            m_IsLiftGasCompressor = value
        End Set
    End Property
    Private m_IsLiftGasCompressor As Boolean = True

    ''' <summary>
    ''' Names a supply that is not also a compressor. IsLiftGasProvider on the parent looks for such
    ''' children among its own.
    ''' </summary>
    Public ReadOnly Property IsLiftGasSupplierToParentProvider As Boolean
        Get
            If IsLiftGasSupply And Not IsLiftGasCompressor Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' A stored TriState of True or False decides the answer directly. With UseDefault, the answer
    ''' is worked out from the node's own supply and compressor flags or from its children, as
    ''' below.
    ''' </summary>
    Public ReadOnly Property IsLiftGasProvider As Boolean
        Get
            Dim answer As Boolean = False
            Select Case m_IsLiftGasProvider
                Case TriState.True
                    answer = True
                Case TriState.False
                    answer = False
                Case TriState.UseDefault
                    ' A supply node is a provider only if it is also a compressor. A node that is
                    ' not a supply becomes a provider when any child is a supply without a
                    ' compressor. Example: a supply with IsLiftGasCompressor False is not a
                    ' provider, but it makes its parent one.
                    If IsLiftGasSupply Then
                        If IsLiftGasCompressor Then answer = True
                    Else
                        For Each childNodeProps As NodeProperties In GetChildNodeProperties()
                            If childNodeProps.IsLiftGasSupplierToParentProvider Then
                                answer = True
                                Exit For
                            End If
                        Next
                    End If
                    ' Inside a forecast run the computed answer is written back into the TriState.
                    ' Later calls then return it through the True or False cases instead of
                    ' recomputing from the flags and children.
                    If ParentModel.MeAsForecastRun IsNot Nothing Then
                        If answer Then m_IsLiftGasProvider = TriState.True Else m_IsLiftGasProvider = TriState.False
                    End If
            End Select
            Return answer
        End Get
    End Property
    ''' <summary>
    ''' Starts at UseDefault; only the getter above changes it in this class.
    ''' </summary>
    Private m_IsLiftGasProvider As TriState = TriState.UseDefault


    ''' <summary>
    ''' The forecast's IgnorePowerAndGhg switch makes the getter return False without changing the
    ''' stored value. The stored value returns when the switch is off or outside a forecast run.
    ''' </summary>
    Public Property IsPowerGenerator As Boolean
        Get
            Dim answer As Boolean = m_IsPowerGenerator
            If ParentModel.MeAsForecastRun IsNot Nothing AndAlso ParentModel.MeAsForecastRun.Forecast.IgnorePowerAndGhg Then
                answer = False
            End If
            Return answer
        End Get
        Set(ByVal value As Boolean)
            m_IsPowerGenerator = value
        End Set
    End Property
    Private m_IsPowerGenerator As Boolean = False


    Public Const DEFAULT_FUELGAS_PER_KW As Double = 0.3 'Fuel gas consumption in kscf/kW

    ''' <summary>
    ''' Same masking as IsPowerGenerator, driven by the same IgnorePowerAndGhg switch.
    ''' </summary>
    Public Property IsGhgSource As Boolean
        Get
            Dim answer As Boolean = m_IsGhgSource
            If ParentModel.MeAsForecastRun IsNot Nothing AndAlso ParentModel.MeAsForecastRun.Forecast.IgnorePowerAndGhg Then
                answer = False
            End If
            Return answer
        End Get
        Set(ByVal value As Boolean)
            m_IsGhgSource = value
        End Set
    End Property
    Dim m_IsGhgSource As Boolean = False
    ''' <summary>
    ''' Defaults to True, matching the default used when the database field is null.
    ''' </summary>
    Public CalculateGhgFromCompositionFlag As Boolean = True

    ''' <summary>
    ''' Any stored value that is not positive, including the initial NaN, reads as 0.0587.
    ''' CopySettingsTo and the database writer both use this getter, so the default is what gets
    ''' copied and saved rather than NaN.
    ''' </summary>
    Public Property CO2_Per_Kscf As Double
        Get
            If m_CO2_Per_Kscf > 0 Then Return m_CO2_Per_Kscf Else Return 0.0587
        End Get
        Set(ByVal value As Double)
            m_CO2_Per_Kscf = value
        End Set
    End Property
    Dim m_CO2_Per_Kscf As Double = Double.NaN

    ''' <summary>
    ''' Same rule, with a default of 0.417 for stored values that are NaN or not positive.
    ''' </summary>
    Public Property CO2_Per_Stb As Double
        Get
            If m_CO2_Per_Stb > 0 Then Return m_CO2_Per_Stb Else Return 0.417
        End Get
        Set(ByVal value As Double)
            m_CO2_Per_Stb = value
        End Set
    End Property
    Dim m_CO2_Per_Stb As Double = Double.NaN

    Public PowerUsedPerFluid As New DoubleFluidSet(True)  'kscf/kW for gas, stb/kW for oil or water.

    ''' <summary>
    ''' NaN becomes 0 on the way in. Other values, negatives and infinities included, are stored
    ''' unchanged.
    ''' </summary>
    Public Property PowerUsedConstant As Double
        Get
            Return m_PowerUsedConstant
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_PowerUsedConstant = value
        End Set
    End Property
    Private m_PowerUsedConstant As Double

    ''' <summary>
    ''' Negative input and NaN, which fails the &gt;= 0 test, both become 0. Starts at
    ''' DEFAULT_FUELGAS_PER_KW.
    ''' </summary>
    Public Property FuelGas_Per_kW As Double
        Get
            Return m_FuelGas_Per_kW
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then m_FuelGas_Per_kW = value Else m_FuelGas_Per_kW = 0
        End Set
    End Property
    Private m_FuelGas_Per_kW As Double = DEFAULT_FUELGAS_PER_KW

    ''' <summary>
    ''' Same clamp as FuelGas_Per_kW, but it starts at 0.
    ''' </summary>
    Public Property FuelOil_Per_kW As Double
        Get
            Return m_FuelOil_Per_kW
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then m_FuelOil_Per_kW = value Else m_FuelOil_Per_kW = 0
        End Set
    End Property
    Private m_FuelOil_Per_kW As Double

    ''' <summary>
    ''' When True, FactorToExpressConstraintsInCalendarDays returns 1 instead of the node's Uptime.
    ''' </summary>
    Public IsCalendarDayConstraint As Boolean = False

    ''' <summary>
    ''' A head node always reports independent uptime, so UpdateUptimeFactor never looks for a
    ''' parent above it. Other nodes use the stored flag.
    ''' </summary>
    Public Property IsIndependentUptime As Boolean
        Get
            If Node.IsHeadNode Then Return True Else Return m_IsIndependentUptime
        End Get
        Set(ByVal value As Boolean)
            m_IsIndependentUptime = value
        End Set
    End Property
    Private m_IsIndependentUptime As Boolean = False

    ''' <summary>
    ''' Values below 0.2 are raised to 0.2, so a slope of zero or less can never be stored. It
    ''' starts at 1, matching the database default.
    ''' </summary>
    Public Property dBhp_dThp_Fixed As Double
        Get
            Return m_dBhp_dThp_Fixed
        End Get
        Set(ByVal value As Double)
            If value < 0.2 Then value = 0.2
            m_dBhp_dThp_Fixed = value
        End Set
    End Property
    Private m_dBhp_dThp_Fixed As Double = 1

    ''' <summary>
    ''' Infinite or NaN input is stored as 0. The three fixed rate derivatives below follow the same
    ''' rule.
    ''' </summary>
    Public Property BhpConstant_Fixed As Double
        Get
            Return m_BhpConstant_Fixed
        End Get
        Set(ByVal value As Double)
            If Utilities.IsInfinityOrNaN(value) Then value = 0
            m_BhpConstant_Fixed = value
        End Set
    End Property
    Private m_BhpConstant_Fixed As Double

    Public Property dBhp_dOil_Fixed As Double
        Get
            Return m_dBhp_dOil_Fixed
        End Get
        Set(ByVal value As Double)
            If Utilities.IsInfinityOrNaN(value) Then value = 0
            m_dBhp_dOil_Fixed = value
        End Set
    End Property
    Private m_dBhp_dOil_Fixed As Double

    ''' <summary>
    ''' IsWithFlowIndependentBhpMinusThp reads this and needs all three rate derivatives to be
    ''' exactly 0.
    ''' </summary>
    Public Property dBhp_dGas_Fixed As Double
        Get
            Return m_dBhp_dGas_Fixed
        End Get
        Set(ByVal value As Double)
            If Utilities.IsInfinityOrNaN(value) Then value = 0
            m_dBhp_dGas_Fixed = value
        End Set
    End Property
    Private m_dBhp_dGas_Fixed As Double

    Public Property dBhp_dWater_Fixed As Double
        Get
            Return m_dBhp_dWater_Fixed
        End Get
        Set(ByVal value As Double)
            If Utilities.IsInfinityOrNaN(value) Then value = 0
            m_dBhp_dWater_Fixed = value
        End Set
    End Property
    Private m_dBhp_dWater_Fixed As Double

    ''' <summary>
    ''' Fixed at False for every node, whatever its settings.
    ''' </summary>
    Public Overrides ReadOnly Property ConstraintsCanBeUnchanged As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Unset node constraints default to NaN, the same value ReadPropertiesFromRecordSet passes for
    ''' null constraint fields.
    ''' </summary>
    Friend Overrides ReadOnly Property ConstraintDefaultValue As Double
        Get
            Return Double.NaN
        End Get
    End Property

    'Routines for specific pieces of information that the CWLib requires - mainly for setting constraints

    Public ValueOfOilToStepParent As Double '$/stb
    Public ValueOfWaterToStepParent As Double '$/stb
    ''' <summary>
    ''' During a forecast run, the setter writes one calculation warning per instance when the value
    ''' exceeds the scenario's LiftGasCostMinimum. The value is stored either way, and
    ''' LiftGasWarningGiven stops later sets from warning again.
    ''' </summary>
    Public Property ValueOfGasToStepParent As Double
        Get
            Return m_ValueOfGasToStepParent
        End Get
        Set(ByVal Value As Double)
            If Me.ParentModel.MeAsForecastRun IsNot Nothing And Not LiftGasWarningGiven Then
                'Warn the user if the value of gas put to step-parent exceeds the cheapest lift-gas cost - as this is unlikely they want to do this
                Dim CheapestFunctionValue As Double = ParentScenario.LiftGasCostMinimum
                If Value > CheapestFunctionValue Then
                    Dim EntryToWrite As New Utilities.LogEntry With {.AboutEntity = Node, _
                        .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, _
                        .TextOfEntry = "The value of sending gas to the step-parent node should not normally exceed the cheapest lift-gas objective function cost (= " & CheapestFunctionValue & ")."}
                    ' Example: with LiftGasCostMinimum 2, setting 3 logs the warning; setting 5
                    ' afterwards logs nothing.
                    EntryToWrite.WriteAndClear()
                    LiftGasWarningGiven = True
                End If

            End If
            m_ValueOfGasToStepParent = Value
        End Set
    End Property
    Private m_ValueOfGasToStepParent As Double
    Dim LiftGasWarningGiven As Boolean = False

    ''' <summary>
    ''' Sums WellCountContribution over base-type children only, using the property name as the
    ''' running total. Children that are not base-type are skipped rather than searched.
    ''' </summary>
    Public ReadOnly Property TotalWellCount As Double
        Get
            TotalWellCount = 0
            For Each childNode As Node In Node.ChildNodes
                If childNode.NodeTypeIsBase Then
                    ' Base-type children are expected to carry WellProperties; CType throws for
                    ' any other type.
                    TotalWellCount += CType(childNode.EntityInSpecifiedScenario(ParentScenario), WellProperties).WellCountContribution
                End If
            Next childNode
        End Get
    End Property
    ''' <summary>
    ''' Same sum, but it leaves out children whose own Status is Disabled. Children in any other
    ''' state still count.
    ''' </summary>
    Public ReadOnly Property EnabledWellCount As Double
        Get
            EnabledWellCount = 0
            For Each childNode As Node In Node.ChildNodes
                If childNode.NodeTypeIsBase Then
                    Dim childNodeProps As WellProperties = CType(childNode.EntityInSpecifiedScenario(ParentScenario), WellProperties)
                    If childNodeProps.Status <> NodeStates.Disabled Then EnabledWellCount += childNodeProps.WellCountContribution
                End If
            Next childNode
        End Get
    End Property
    ''' <summary>
    ''' Returns the ratio of gas-in to gas-out when transforming gas into another fluid (in the user-units).
    ''' </summary>
    Public ReadOnly Property GasTransformation_MassOutDividedByMassIn As Double
        Get
            'CALCULATE GAS TRANSFORMATION FACTOR
            If GasToGasTransFactor = 1 And GasToOilTransFactor = 0 And GasToWaterTransFactor = 0 Then Return 1
            ' Returns 1 early for the identity factors; UseTransformationFactors is not consulted.
            ' Otherwise, each output amount is converted from field to metric units and multiplied
            ' by a fixed factor to give kilograms, and the total is divided by the kilograms in
            ' one input unit of gas. Example: with GasToGasTransFactor 1 and a small
            ' GasToOilTransFactor, the gas term alone gives 0.7288 / 0.78709, about 0.926.
            Dim GasDensityIn As Double = 0.78709
            Dim GasDensityOut As Double = 0.7288
            'Find out how many kgs are in a mmscf (at 60oF)
            Dim GasKgsPerMmscf As Double = ConvertUnit(1, PhysicalQuantityList.ftGasCumulative, UnitsSystem.ftField, UnitsSystem.ftMetric) * GasDensityIn
            'Find out how many kgs out there is in a mmscf out (at 60oF)
            Dim GasToGasKgsPerMmscf As Double = ConvertUnit(GasToGasTransFactor, PhysicalQuantityList.ftGasCumulative, UnitsSystem.ftField, UnitsSystem.ftMetric) * GasDensityOut
            'Find out how many kgs of water and/or oil are produced from 1 mmscf
            Dim GasToOilKgsPerMmscf As Double = ConvertUnit(GasToOilTransFactor, PhysicalQuantityList.ftLiquidCumulative, UnitsSystem.ftField, UnitsSystem.ftMetric) * 753
            Dim GasToWaterKgsPerMmscf As Double = ConvertUnit(GasToWaterTransFactor, PhysicalQuantityList.ftLiquidCumulative, UnitsSystem.ftField, UnitsSystem.ftMetric) * 1000
            'Find the answer and return it
            Return (GasToGasKgsPerMmscf + GasToOilKgsPerMmscf + GasToWaterKgsPerMmscf) / GasKgsPerMmscf
        End Get
    End Property

    ''' <summary>
    ''' Returns how many lift-gas allocation variables the node contributes. It gives 0 when either
    ''' maximum lift-gas rate is zero, and 5 for a pressure-calculating node whose pipeline table
    ''' has NALQ above 1. Otherwise a base node gives 1 with a positive minimum TGLR, and any other
    ''' node gives 1 with a positive TGLRConstraint; everything else gives 0. The tests run in that
    ''' order, so the zero-rate test wins, and a NaN TGLRConstraint fails &gt; 0 and gives 0.
    ''' </summary>
    Public ReadOnly Property NumberOfGasLiftAllocationVariables As Integer
        Get
            If Node.MaxLiftGasRateInCalculations(False) = 0 Or Node.MaxLiftGasUsedRateInCalculations(False) = 0 Then
                Return 0
            ElseIf IsCalculatingPressures And Node.PipelineTableCalculation IsNot Nothing AndAlso Node.PipelineTableCalculation.Pipeline_Table.NALQ > 1 Then
                Return 5
            ElseIf Node.NodeTypeIsBase Then
                If CType(Node, Well).GasLiftMinimumTGLR(False) > 0 Then Return 1 Else Return 0
            ElseIf TGLRConstraint > 0 Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Copies this node's settings onto another NodeProperties after the base class copy. Values
    ''' are read through this object's getters, so masked flags arrive as False and non-positive CO2
    ''' rates arrive as their defaults. Masked flags include reversible flows, lift gas outside
    ''' production networks, and power and GHG in a forecast that ignores them. The target's own
    ''' setters then apply their clamps and side effects.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, NodeProperties)
            ' Status is not copied as-is. A disabled source disables the target. Otherwise the
            ' target is Enabled, unless its own parent in its scenario is not above
            ' AncestorDisabled, in which case it becomes AncestorDisabled. Setting Status pushes
            ' the result down to the target's children.
            If Status = NodeStates.Disabled Then
                .Status = NodeStates.Disabled
            ElseIf Not .Node.IsHeadNode Then
                If CType(.Node.ParentNode(.ParentScenario), NodeProperties).Status > NodeStates.AncestorDisabled Then
                    .Status = NodeStates.Enabled
                Else
                    .Status = NodeStates.AncestorDisabled
                End If
            Else
                .Status = NodeStates.Enabled
            End If
            .MaxWellCount = MaxWellCount
            .ReversibleParentFlow = ReversibleParentFlow
            .ReversibleStepParentFlow = ReversibleStepParentFlow
            ' The UptimeFactor setter recomputes uptimes for the target and its subtree only when
            ' the value differs from the target's current one.
            .UptimeFactor = UptimeFactor
            .IsIndependentUptime = IsIndependentUptime
            .TwoParentUptimeOption = TwoParentUptimeOption
            ' The choke copies its settings into the target's existing choke; the choke object is
            ' not shared.
            TopChoke.CopySettingsToAnotherChoke(.TopChoke)
            .OilValue = OilValue
            .WaterValue = WaterValue
            .GasValue = GasValue
            .UdfValue = UdfValue
            .GhgCost = GhgCost
            .PowerCost = PowerCost
            .PowerUsedConstant = PowerUsedConstant
            ' Only the fluid indices listed for power consumption are copied. Other slots of the
            ' target's PowerUsedPerFluid keep their values.
            For Each FluidIndex As Integer In FutureApp.FluidSetIndicesUsedForPowerConsumption
                .PowerUsedPerFluid(FluidIndex) = PowerUsedPerFluid(FluidIndex)
            Next
            .ValueOfOilToStepParent = ValueOfOilToStepParent
            .ValueOfGasToStepParent = ValueOfGasToStepParent
            .ValueOfWaterToStepParent = ValueOfWaterToStepParent
            .IsLiftGasSupply = IsLiftGasSupply
            .IsLiftGasCompressor = IsLiftGasCompressor
            .IsCalendarDayConstraint = IsCalendarDayConstraint
            .IsPowerGenerator = IsPowerGenerator
            .FuelGas_Per_kW = FuelGas_Per_kW
            .FuelOil_Per_kW = FuelOil_Per_kW
            .IsGhgSource = IsGhgSource
            .CalculateGhgFromCompositionFlag = CalculateGhgFromCompositionFlag
            .CO2_Per_Kscf = CO2_Per_Kscf
            .CO2_Per_Stb = CO2_Per_Stb
            .UseTransformationFactors = UseTransformationFactors
            .OilToOilTransFactor = OilToOilTransFactor
            .OilToGasTransFactor = OilToGasTransFactor
            .OilToWaterTransFactor = OilToWaterTransFactor
            .OilToUdfTransFactor = OilToUdfTransFactor
            .GasToOilTransFactor = GasToOilTransFactor
            .GasToGasTransFactor = GasToGasTransFactor
            .GasToWaterTransFactor = GasToWaterTransFactor
            .GasToUdfTransFactor = GasToUdfTransFactor
            .WaterToOilTransFactor = WaterToOilTransFactor
            .WaterToGasTransFactor = WaterToGasTransFactor
            .WaterToWaterTransFactor = WaterToWaterTransFactor
            .WaterToUdfTransFactor = WaterToUdfTransFactor
            .UdfToOilTransFactor = UdfToOilTransFactor
            .UdfToGasTransFactor = UdfToGasTransFactor
            .UdfToWaterTransFactor = UdfToWaterTransFactor
            .UdfToUdfTransFactor = UdfToUdfTransFactor
            .PressureCalcType = PressureCalcType
            ' When the two nodes live in databases with different addresses, the referenced
            ' pipeline is pasted into the target database's head folder before its id is assigned.
            ' This lets the target resolve TopPipelineId in its own database.
            If TopPipelineId <> "" AndAlso DirectCast(Node, EntityInModel).ParentModel.Database.Address <> DirectCast(.Node, EntityInModel).ParentModel.Database.Address Then
                DirectCast(Node, EntityInModel).ParentModel.Database.DatabasePipelineFromId(TopPipelineId).Paste(DirectCast(.Node, EntityInModel).ParentModel.Database.HeadFolder)
            End If
            ' Assigning a different id drops the target's cached PipelineTable, so TopPipeline
            ' rebuilds it from the new id.
            .TopPipelineId = TopPipelineId
            ' ToList gives the target its own list objects, so regularising or editing one node's
            ' tables leaves the other's unchanged.
            .PressureCalcGasRates = PressureCalcGasRates.ToList
            .PressureCalcCompressionRatios = PressureCalcCompressionRatios.ToList
            .PressureCalcLiquidRates = PressureCalcLiquidRates.ToList
            .PressureCalcHeads = PressureCalcHeads.ToList
            .MaxPressureResidual = MaxPressureResidual
            .ManifoldPressureLimit = ManifoldPressureLimit
            .ManifoldPressureConstraintType = ManifoldPressureConstraintType
            .ThpLimit = ThpLimit
            .ThpLimitType = ThpLimitType
            .BhpConstant_Fixed = BhpConstant_Fixed
            .dBhp_dOil_Fixed = dBhp_dOil_Fixed
            .dBhp_dGas_Fixed = dBhp_dGas_Fixed
            .dBhp_dWater_Fixed = dBhp_dWater_Fixed
            .dBhp_dThp_Fixed = dBhp_dThp_Fixed
        End With
    End Sub

    ''' <summary>
    ''' Gives the fraction of this node's oil that reaches UpperNode, recursing up the tree. In a
    ''' production network, a node reaches itself with 1. Otherwise the oil splits at the top choke:
    ''' the carry-through factor goes via the parent and the rest via the step-parent, if there is
    ''' one. A head node that is not UpperNode gives 0, which ends the recursion for nodes not below
    ''' UpperNode. Outside production networks the answer is 1 for any UpperNode.
    ''' </summary>
    Friend Function OilFractionCarriedThroughTo(ByVal UpperNode As Node) As Double
        If Node.IsHeadNode And UpperNode IsNot Node Then
            Return 0
        ElseIf ParentNetworkProperties.Network.NetworkType = Network.NetworkTypeList.ftProduction Then
            If UpperNode Is Node Then
                Return 1
            Else
                Dim StepParentFraction As Double
                If Node.StepParentNode Is Nothing Then
                    StepParentFraction = 0
                Else
                    StepParentFraction = (1 - TopChoke.OilCarryThroughFactor) * StepParentNodeProperties.OilFractionCarriedThroughTo(UpperNode)
                End If
                ' Example: with OilCarryThroughFactor 0.7, a parent reaching UpperNode with 1 and
                ' a step-parent reaching it with 0.5, the result is 0.7 × 1 + 0.3 × 0.5 = 0.85.
                ' With no step-parent only the 0.7 × 1 term remains.
                Return TopChoke.OilCarryThroughFactor * ParentNodeProperties.OilFractionCarriedThroughTo(UpperNode) + StepParentFraction
            End If
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Water counterpart of OilFractionCarriedThroughTo, using the choke's WaterCarryThroughFactor,
    ''' with the same recursion and end cases.
    ''' </summary>
    Friend Function WaterFractionCarriedThroughTo(ByVal UpperNode As Node) As Double
        If Node.IsHeadNode And UpperNode IsNot Node Then
            Return 0
        ElseIf ParentNetworkProperties.Network.NetworkType = Network.NetworkTypeList.ftProduction Then
            If UpperNode Is Node Then
                Return 1
            Else
                Dim StepParentFraction As Double
                If Node.StepParentNode Is Nothing Then
                    StepParentFraction = 0
                Else
                    StepParentFraction = (1 - TopChoke.WaterCarryThroughFactor) * StepParentNodeProperties.WaterFractionCarriedThroughTo(UpperNode)
                End If
                Return TopChoke.WaterCarryThroughFactor * ParentNodeProperties.WaterFractionCarriedThroughTo(UpperNode) + StepParentFraction
            End If
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Gas counterpart, using GasCarryThroughFactor, with the same recursion and end cases.
    ''' </summary>
    Friend Function GasFractionCarriedThroughTo(ByVal UpperNode As Node) As Double
        If Node.IsHeadNode And UpperNode IsNot Node Then
            Return 0
        ElseIf Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            If UpperNode Is Node Then
                Return 1
            Else
                Dim StepParentFraction As Double
                If Node.StepParentNode Is Nothing Then
                    StepParentFraction = 0
                Else
                    StepParentFraction = (1 - TopChoke.GasCarryThroughFactor) * StepParentNodeProperties.GasFractionCarriedThroughTo(UpperNode)
                End If
                Return TopChoke.GasCarryThroughFactor * ParentNodeProperties.GasFractionCarriedThroughTo(UpperNode) + StepParentFraction
            End If
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Input below 14.6959488 is raised to it. NaN fails the comparison and is stored as is, which
    ''' is how the initial value or a null database field leaves the limit NaN.
    ''' </summary>
    Public Property ManifoldPressureLimit As Double
        Get
            Return m_ManifoldPressureLimit
        End Get
        Set(ByVal value As Double)
            If value < 14.6959488 Then value = 14.6959488
            m_ManifoldPressureLimit = value
        End Set
    End Property
    Private m_ManifoldPressureLimit As Double = Double.NaN

    ''' <summary>
    ''' Zero or negative input becomes 1. It starts at DefaultMaxPressureResidual.
    ''' </summary>
    Public Property MaxPressureResidual As Double
        Get
            Return m_MaxPressureResidual
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then value = 1
            m_MaxPressureResidual = value
        End Set
    End Property
    Private m_MaxPressureResidual As Double = DefaultMaxPressureResidual

    ''' <summary>
    ''' Defaults to MoreThanOrEquals here. ReadPropertiesFromRecordSet, however, replaces an empty
    ''' or unrecognised stored type with the network's default rate-limiting type.
    ''' </summary>
    Public ManifoldPressureConstraintType As Constraint.ConstraintTypes = Constraint.ConstraintTypes.MoreThanOrEquals

    ''' <summary>
    ''' The manifold constraint is rate-limiting when its type matches the network's default
    ''' rate-limiting pressure constraint type, or when it is an Equality.
    ''' </summary>
    Friend ReadOnly Property ManifoldPressureConstraintIsRateLimiting As Boolean
        Get
            If ManifoldPressureConstraintType = Node.ParentNetwork.DefaultRateLimitingTypeOfPressureConstraint Or ManifoldPressureConstraintType = Constraint.ConstraintTypes.Equality Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Same floor and NaN behaviour as ManifoldPressureLimit.
    ''' </summary>
    Public Property ThpLimit As Double
        Get
            Return m_ThpLimit
        End Get
        Set(ByVal value As Double)
            If value < 14.6959488 Then value = 14.6959488
            m_ThpLimit = value
        End Set
    End Property
    Private m_ThpLimit As Double = Double.NaN

    Public Overridable Property ThpLimitType As Constraint.ConstraintTypes
        Get
            Return m_ThpLimitType
        End Get
        Set(ByVal value As Constraint.ConstraintTypes)
            m_ThpLimitType = value
        End Set
    End Property
    Private m_ThpLimitType As Constraint.ConstraintTypes = Constraint.ConstraintTypes.MoreThanOrEquals

    ''' <summary>
    ''' Same rule as ManifoldPressureConstraintIsRateLimiting, applied to ThpLimitType.
    ''' </summary>
    Friend ReadOnly Property ThpLimitIsRateLimiting As Boolean
        Get
            If ThpLimitType = Node.ParentNetwork.DefaultRateLimitingTypeOfPressureConstraint Or ThpLimitType = Constraint.ConstraintTypes.Equality Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Nothing for a head node. UpdateUptimeFactor returns for head nodes before reaching this, and
    ''' UpdateStatusWithChangeInParentStatus is only called on children.
    ''' </summary>
    Public ReadOnly Property ParentNodeProperties As NodeProperties
        Get
            If Node.IsHeadNode Then Return Nothing Else Return CType(Node.ParentNode(ParentScenario), NodeProperties)
        End Get
    End Property
    ''' <summary>
    ''' Nothing when the node has no step-parent; UpdateUptimeFactor tests for that before comparing
    ''' uptimes.
    ''' </summary>
    Public ReadOnly Property StepParentNodeProperties As NodeProperties
        Get
            If Node.StepParentNode Is Nothing Then Return Nothing Else Return CType(Node.StepParentNode(ParentScenario), NodeProperties)
        End Get
    End Property
    Public ReadOnly Property ParentNetworkProperties As NetworkProperties
        Get
            Return CType(Node.ParentNetwork.EntityInSpecifiedScenario(ParentScenario), NetworkProperties)
        End Get
    End Property
    ''' <summary>
    ''' Builds a new list on each call from the child nodes' properties in this scenario. The Status
    ''' and uptime cascades walk these lists.
    ''' </summary>
    Public Function GetChildNodeProperties() As List(Of NodeProperties)
        Dim answer As New List(Of NodeProperties)
        For Each childNode As Node In Node.ChildNodes
            answer.Add(CType(childNode(ParentScenario), NodeProperties))
        Next
        Return answer
    End Function
    ''' <summary>
    ''' Same for step-children, so a step-parent's uptime change also reaches the nodes that hang
    ''' off it.
    ''' </summary>
    Public Function GetStepChildNodeProperties() As List(Of NodeProperties)
        Dim answer As New List(Of NodeProperties)
        For Each stepChildNode As Node In Node.StepChildNodes
            answer.Add(CType(stepChildNode(ParentScenario), NodeProperties))
        Next
        Return answer
    End Function

    ''' <summary>
    ''' The effective uptime, set only by UpdateUptimeFactor; it stays at 1 until that runs.
    ''' </summary>
    Public ReadOnly Property Uptime As Double
        Get
            Return m_Uptime
        End Get
    End Property
    Private m_Uptime As Double = 1

    ''' <summary>
    ''' Multiplier for expressing constraints in calendar days: 1 when the constraint is already a
    ''' calendar-day one, otherwise the node's Uptime.
    ''' </summary>
    Friend ReadOnly Property FactorToExpressConstraintsInCalendarDays As Double
        Get
            If IsCalendarDayConstraint Then Return 1 Else Return Uptime
        End Get
    End Property

    ''' <summary>
    ''' Computes Uptime as the node's own factor times the factor above it. The own factor starts
    ''' from UptimeFactor, loses each active curb's LossOfUptime during a forecast run, is clamped
    ''' to the range 0 to 1, and is 0 unless Status is Enabled. Head nodes and nodes with
    ''' independent uptime stop there. Other nodes multiply by the parent's Uptime, or, with a
    ''' step-parent, by the minimum or maximum of the two. The uptimes above must already be
    ''' current.
    ''' </summary>
    Friend Sub UpdateUptimeFactor()
        Dim MyUptime As Double = UptimeFactor
        If ParentModel.MeAsForecastRun IsNot Nothing Then
            For Each ActiveCurb As Curb In Node.CurbsActiveThisCalculation
                MyUptime -= ActiveCurb.ForecastProperties.LossOfUptime
            Next
            ' Indirectly specified curbs count only when they are active in the current forecast
            ' solution. Curbs active this calculation always count.
            For Each IndirectCurb As Curb In Node.CurbsIndirectlySpecified
                If IndirectCurb.IsActiveInCurrentForecastSolution Then MyUptime -= IndirectCurb.ForecastProperties.LossOfUptime
            Next
        End If
        If MyUptime < 0 Then MyUptime = 0
        If MyUptime > 1 Then MyUptime = 1
        ' Any status other than Enabled, ShutInForCurrentTimestep included, gives zero uptime.
        If Status <> NodeStates.Enabled Then MyUptime = 0
        If Node.IsHeadNode Or IsIndependentUptime Then
            m_Uptime = MyUptime
            Return
        End If
        ' ParentUptime starts as the parent's Uptime and is replaced by the step-parent's only
        ' when the chosen rule prefers it.
        Dim ParentUptime As Double = ParentNodeProperties.Uptime
        Dim StepParentProps As NodeProperties = StepParentNodeProperties
        If StepParentProps IsNot Nothing Then
            Dim UseMinimum As Boolean
            ' FromSplit uses the minimum when the choke's split to the step-parent is Fixed, and
            ' the maximum otherwise.
            Select Case TwoParentUptimeOption
                Case TwoParentUptimeOptions.MinimumOfParentAndStepParent
                    UseMinimum = True
                Case TwoParentUptimeOptions.MaximumOfParentAndStepParent
                    UseMinimum = False
                Case TwoParentUptimeOptions.FromSplit
                    If TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed Then UseMinimum = True Else UseMinimum = False
                Case Else
                    Throw New NotSupportedException(Name & " - Unexpected StepParentUptimeOption. Please contact the vendor - tel +00 00 0000 0000 or email support@vendor.example. ")
            End Select
            If UseMinimum Then
                If StepParentProps.Uptime < ParentUptime Then ParentUptime = StepParentProps.Uptime
            ElseIf StepParentProps.Uptime > ParentUptime Then
                ParentUptime = StepParentProps.Uptime
            End If
        End If
        ' Example: UptimeFactor 0.9 and one active curb losing 0.1 give 0.8. With the parent at
        ' 0.95, the step-parent at 0.9 and the minimum rule, the factor above is 0.9, so Uptime =
        ' 0.8 × 0.9 = 0.72.
        m_Uptime = MyUptime * ParentUptime
    End Sub

    ''' <summary>
    ''' Updates this node first, then recurses into children and step-children, so every node is
    ''' recomputed after the ones above it on that path. A node whose parent and step-parent both
    ''' lie below this one is visited along each path, and the last visit sets its value.
    ''' </summary>
    Friend Sub UpdateUptimeFactorsForMeAndLowerNodes()
        UpdateUptimeFactor()
        For Each childNodeProps As NodeProperties In GetChildNodeProperties()
            childNodeProps.UpdateUptimeFactorsForMeAndLowerNodes()
        Next
        For Each stepChildNodeProps As NodeProperties In GetStepChildNodeProperties()
            stepChildNodeProps.UpdateUptimeFactorsForMeAndLowerNodes()
        Next
    End Sub

    ''' <summary>
    ''' The model entity these properties belong to, cast to Node. Most getters here navigate the
    ''' tree through it.
    ''' </summary>
    Public ReadOnly Property Node As Node
        Get
            Return CType(ModelEntity, Node)
        End Get
    End Property

    ''' <summary>
    ''' Looks the pipeline up by long name and stores its ID only when the current pipeline is
    ''' missing or has a different long name. An unknown name clears TopPipelineId to an empty
    ''' string.
    ''' </summary>
    Public Sub CreatePipelineFromLongName(ByVal PipelineLongName As String)
        Dim CurrentTopPipeline As DatabasePipeline = ParentModel.Database.DatabasePipelineFromId(TopPipelineId)
        ' OrElse avoids reading LongName when the current id resolves to no pipeline.
        If CurrentTopPipeline Is Nothing OrElse CurrentTopPipeline.LongName <> PipelineLongName Then
            Dim NewTopPipeline As DatabasePipeline = ParentModel.Database.DatabasePipelineFromLongName(PipelineLongName)
            If NewTopPipeline IsNot Nothing Then
                TopPipelineId = NewTopPipeline.ID
            Else : TopPipelineId = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the cached PipelineTable for an id, linking it to this node before it reads from the
    ''' database. A blank id leaves the cache Nothing, so TopPipeline returns Nothing.
    ''' </summary>
    Private Sub CreatePipelineFromId(ByVal PipelineId As String)
        If Not String.IsNullOrWhiteSpace(PipelineId) Then
            m_PipeLine = New PipelineTable
            With m_PipeLine
                .ParentNodeProps = Me
                .DatabaseId = PipelineId
                .ReadPropertiesFromDatabase()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Chooses how UpdateUptimeFactor combines parent and step-parent uptimes. It is saved by enum
    ''' name.
    ''' </summary>
    Public Property TwoParentUptimeOption As TwoParentUptimeOptions = TwoParentUptimeOptions.FromSplit
    Public Enum TwoParentUptimeOptions
        FromSplit = 0
        MaximumOfParentAndStepParent = 1
        MinimumOfParentAndStepParent = 2
    End Enum
    ''' <summary>
    ''' A NaN stored value, such as a null database field produces, reads as 1. The setter clamps
    ''' the value to the range 0 to 1 and recomputes the subtree only when the value changes. It
    ''' compares before clamping, so setting 1.5 twice runs the update both times, and setting NaN
    ''' always runs it.
    ''' </summary>
    Public Property UptimeFactor As Double
        Get
            If Not Double.IsNaN(m_UptimeFactor) Then Return m_UptimeFactor Else Return 1
        End Get
        Set(ByVal value As Double)
            If m_UptimeFactor <> value Then
                m_UptimeFactor = value
                If m_UptimeFactor > 1 Then m_UptimeFactor = 1
                If m_UptimeFactor < 0 Then m_UptimeFactor = 0
                UpdateUptimeFactorsForMeAndLowerNodes()
            End If
        End Set
    End Property
    Private m_UptimeFactor As Double = 1.0
    Private Const OILVALUE_DEFAULT As Double = 1
    Private Const GASVALUE_DEFAULT As Double = 0.1

    Friend Const DefaultMaxPressureResidual As Double = 50 'psi

    ''' <summary>
    ''' Transformation factors, one per source and target fluid. Same-fluid factors default to 1 and
    ''' cross factors to 0, which GasTransformation_MassOutDividedByMassIn treats as no
    ''' transformation for gas.
    ''' </summary>
    Public OilToOilTransFactor As Double = 1
    Public OilToWaterTransFactor As Double
    Public OilToGasTransFactor As Double
    Public OilToUdfTransFactor As Double
    Public GasToGasTransFactor As Double = 1
    Public GasToOilTransFactor As Double
    Public GasToWaterTransFactor As Double
    Public GasToUdfTransFactor As Double
    Public WaterToWaterTransFactor As Double = 1
    Public WaterToOilTransFactor As Double
    Public WaterToGasTransFactor As Double
    Public WaterToUdfTransFactor As Double
    Public UdfToUdfTransFactor As Double = 1
    Public UdfToOilTransFactor As Double
    Public UdfToGasTransFactor As Double
    Public UdfToWaterTransFactor As Double
    Public UseTransformationFactors As Boolean = False

    ''' <summary>
    ''' Setting the choke also points its ParentNode back at this object.
    ''' </summary>
    Public Property TopChoke As Choke
        Get
            Return m_Choke
        End Get
        Set(ByVal value As Choke)
            m_Choke = value
            m_Choke.ParentNode = Me
        End Set
    End Property
    Private m_Choke As Choke

    ''' <summary>
    ''' Built lazily from TopPipelineId under m_LockOnPipeLine, so concurrent first reads create a
    ''' single table. After that, the cached instance is returned until the id changes or the node
    ''' is deleted.
    ''' </summary>
    Public ReadOnly Property TopPipeline As PipelineTable
        Get
            SyncLock m_LockOnPipeLine
                If m_PipeLine Is Nothing Then CreatePipelineFromId(TopPipelineId)
            End SyncLock
            Return m_PipeLine
        End Get
    End Property
    Private m_PipeLine As PipelineTable
    Private m_LockOnPipeLine As New Object
    ''' <summary>
    ''' A changed id deletes the cached table before the new id is stored, so the next TopPipeline
    ''' read builds from the new id. VB string comparison treats Nothing and an empty string as
    ''' equal.
    ''' </summary>
    Public Property TopPipelineId As String
        Get
            Return m_TopPipelineId
        End Get
        Set(value As String)
            If value <> m_TopPipelineId Then
                DeletePipeline()
                m_TopPipelineId = value
            End If
        End Set
    End Property
    Private m_TopPipelineId As String = ""
    ''' <summary>
    ''' Deletes the cached table, if one was built, and clears the reference so it can be rebuilt.
    ''' </summary>
    Private Sub DeletePipeline()
        If m_PipeLine IsNot Nothing Then
            m_PipeLine.Delete()
            m_PipeLine = Nothing
        End If
    End Sub

    'Constructors etc.
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates the node's own choke and links it back to this object; the uptime factor starts at
    ''' 1.
    ''' </summary>
    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_Choke = New Choke
        m_Choke.ParentNode = Me
        m_UptimeFactor = 1
    End Sub


    ''' <summary>
    ''' Loads the settings from one database row, replacing nulls with defaults, while the setters
    ''' apply their usual clamps. Order matters in places. TopPipelineId is set before the default
    ''' PressureCalcType is chosen. The pressure lists are cleaned only once PressureCalcType is
    ''' known. Status comes last because it looks at the parent's Status.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal rs As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FutureDatabase)
        ReversibleParentFlow = Utilities.RemoveDBNullsFromBoolean(rs.Fields("ReversibleParentFlow").Value, False)
        ReversibleStepParentFlow = Utilities.RemoveDBNullsFromBoolean(rs.Fields("ReversibleStepParentFlow").Value, False)

        OilValue = Utilities.RemoveDBNulls(rs.Fields("OilValue").Value, 0.0)
        GasValue = Utilities.RemoveDBNulls(rs.Fields("GasValue").Value, 0.0)
        WaterValue = Utilities.RemoveDBNulls(rs.Fields("WaterValue").Value, 0.0)
        UdfValue = Utilities.RemoveDBNulls(rs.Fields("UdfValue").Value, 0.0)
        GhgCost = Utilities.RemoveDBNulls(rs.Fields("GhgCost").Value, 0.0)
        PowerCost = Utilities.RemoveDBNulls(rs.Fields("PowerCost").Value, 0.0)
        ' A null Uptime gives NaN, which the UptimeFactor getter reads as 1.
        UptimeFactor = Utilities.RemoveDBNulls(rs.Fields("Uptime").Value, Double.NaN)
        IsIndependentUptime = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsIndependentUptime").Value, False)
        ' TwoParentUptimeOption is stored by name. A null gives FromSplit, and an unknown name
        ' makes Enum.Parse throw.
        TwoParentUptimeOption = CType(System.Enum.Parse(GetType(TwoParentUptimeOptions), Utilities.RemoveDBNullsFromString(rs.Fields("TwoParentUptimeOption").Value, TwoParentUptimeOptions.FromSplit.ToString)), TwoParentUptimeOptions)

        OilConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxOilRate").Value, Double.NaN)
        WaterConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxWaterRate").Value, Double.NaN)
        LiquidConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxLiquidRate").Value, Double.NaN)
        TotalGasConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxGasRate").Value, Double.NaN)
        ProdGasConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxProdGasRate").Value, Double.NaN)
        LiftGasConstraint = Utilities.RemoveDBNulls(rs.Fields("MaxLiftGasRate").Value, Double.NaN)

        Dim LiftGasUsedConstraintDefaultValue As Double = Double.NaN
        ' For databases in the older format numbered 587 with no pipeline stored, a null
        ' lift-gas-used constraint reads as 0 rather than NaN.
        If ParentModel.IsReadingFromDatabaseWithOlderFormat(587) And IsDBNull(rs.Fields("PipelineTableEntity").Value) Then
            LiftGasUsedConstraintDefaultValue = 0
        End If
        LiftGasUsedConstraint = Utilities.RemoveDBNulls(rs.Fields("LiftGasUsedConstraint").Value, LiftGasUsedConstraintDefaultValue)

        UdfConstraint = Utilities.RemoveDBNulls(rs.Fields("UdfConstraint").Value, Double.NaN)
        CO2FractionConstraint = Utilities.RemoveDBNulls(rs.Fields("CO2FractionConstraint").Value, Double.NaN)
        H2SFractionConstraint = Utilities.RemoveDBNulls(rs.Fields("H2SFractionConstraint").Value, Double.NaN)
        WaterCutConstraint = Utilities.RemoveDBNulls(rs.Fields("WaterCutConstraint").Value, Double.NaN)
        TGLRConstraint = Utilities.RemoveDBNulls(rs.Fields("TGLRConstraint").Value, Double.NaN)
        TGORConstraint = Utilities.RemoveDBNulls(rs.Fields("TGORConstraint").Value, Double.NaN)
        PGORConstraint = Utilities.RemoveDBNulls(rs.Fields("PGORConstraint").Value, Double.NaN)
        MaxWellCount = Utilities.RemoveDBNulls(rs.Fields("MaxWellCount").Value, Double.NaN)
        Dim InjGasConstraintDefaultValue As Double = Double.NaN
        Dim InjWatConstraintDefaultValue As Double = Double.NaN
        ' In non-production networks read from the older format numbered 570, null injection
        ' constraints default to the smaller of the matching gas or water and liquid constraints.
        ' Those constraints must therefore be read first.
        If Node.ParentNetwork.NetworkType <> Network.NetworkTypeList.ftProduction And ParentModel.IsReadingFromDatabaseWithOlderFormat(570) Then
            InjGasConstraintDefaultValue = Utilities.Min(TotalGasConstraint, ProdGasConstraint)
            InjWatConstraintDefaultValue = Utilities.Min(WaterConstraint, LiquidConstraint)
        End If
        InjectionGasConstraint = Utilities.RemoveDBNulls(rs.Fields("InjectionGasConstraint").Value, InjGasConstraintDefaultValue)
        InjectionWaterConstraint = Utilities.RemoveDBNulls(rs.Fields("InjectionWaterConstraint").Value, InjWatConstraintDefaultValue)
        PowerSuppliedConstraint = Utilities.RemoveDBNulls(rs.Fields("PowerConstraint").Value, Double.NaN)
        GhgConstraint = Utilities.RemoveDBNulls(rs.Fields("GhgConstraint").Value, Double.NaN)
        TopChoke.AbandonmentOilRate = Utilities.RemoveDBNulls(rs.Fields("AbandonmentOilRate").Value, Double.NaN)
        TopChoke.AbandonmentGasRate = Utilities.RemoveDBNulls(rs.Fields("AbandonmentGasRate").Value, Double.NaN)
        TopChoke.AbandonmentWaterCut = Utilities.RemoveDBNulls(rs.Fields("AbandonmentWaterCut").Value, Double.NaN)
        TopChoke.AbandonmentPGOR = Utilities.RemoveDBNulls(rs.Fields("AbandonmentGOR").Value, Double.NaN)
        ValueOfOilToStepParent = Utilities.RemoveDBNulls(rs.Fields("ValueOfOilToStepParent").Value, 0)
        ValueOfGasToStepParent = Utilities.RemoveDBNulls(rs.Fields("ValueOfGasToStepParent").Value, 0)
        ValueOfWaterToStepParent = Utilities.RemoveDBNulls(rs.Fields("ValueOfWaterToStepParent").Value, 0)

        ' A null IsLiftGasSupply makes head nodes supplies and all other nodes not.
        Dim DefaultIsLiftGasSupplyAndProvider As Boolean = Node.IsHeadNode
        IsLiftGasSupply = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsLiftGasSupply").Value, DefaultIsLiftGasSupplyAndProvider)
        IsLiftGasCompressor = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsLiftGasCompressor").Value, True)
        IsCalendarDayConstraint = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsCalendarDayConstraint").Value, False)

        'Power & emissions info (if reading from old database then assume 0%  - there won't be any power or ghg sources yet
        IsPowerGenerator = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsPowerSupply").Value, False)
        FuelGas_Per_kW = Utilities.RemoveDBNulls(rs.Fields("FuelGas_Per_kW").Value, DEFAULT_FUELGAS_PER_KW)
        FuelOil_Per_kW = Utilities.RemoveDBNulls(rs.Fields("FuelOil_Per_kW").Value, 0.0)
        IsGhgSource = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsGhgSource").Value, False)
        CalculateGhgFromCompositionFlag = Utilities.RemoveDBNullsFromBoolean(rs.Fields("CalculateGhgFromComposition").Value, True)
        CO2_Per_Kscf = Utilities.RemoveDBNulls(rs.Fields("CO2_Per_Kscf").Value, Double.NaN)
        CO2_Per_Stb = Utilities.RemoveDBNulls(rs.Fields("CO2_Per_Stb").Value, Double.NaN)
        PowerUsedConstant = Utilities.RemoveDBNulls(rs.Fields("PowerUsedConstant").Value, 0.0)
        PowerUsedPerFluid.Oil = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerOil").Value, 0.0)
        PowerUsedPerFluid.TotalGas = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerTotalGas").Value, 0.0)
        PowerUsedPerFluid.LiftGas = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerLiftGas").Value, 0.0)
        PowerUsedPerFluid.Water = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerWater").Value, 0.0)
        PowerUsedPerFluid.InjectionGas = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerInjGas").Value, 0.0)
        PowerUsedPerFluid.InjectionWater = Utilities.RemoveDBNulls(rs.Fields("PowerUsedPerInjWater").Value, 0.0)

        TopChoke.OilCarryThroughFactor = Utilities.RemoveDBNulls(rs.Fields("OilCarryThroughFactor").Value, 1.0)
        TopChoke.WaterCarryThroughFactor = Utilities.RemoveDBNulls(rs.Fields("WaterCarryThroughFactor").Value, 1.0)
        TopChoke.GasCarryThroughFactor = Utilities.RemoveDBNulls(rs.Fields("GasCarryThroughFactor").Value, 1.0)
        TopChoke.UdfCarryThroughFactor = Utilities.RemoveDBNulls(rs.Fields("UdfCarryThroughFactor").Value, 1.0)
        ' When FractionToStepParent is null, the VariableCarryThroughFactors flag picks
        ' VariableFractions or Fixed. Any name not matched below, Fixed included, ends as Fixed.
        Dim DefaultIsVariable As String = If(Utilities.RemoveDBNullsFromBoolean(rs.Fields("VariableCarryThroughFactors").Value, False), "VariableFractions", "Fixed")
        Select Case Utilities.RemoveDBNullsFromString(rs.Fields("FractionToStepParent").Value, DefaultIsVariable)
            Case "SingleVariableFraction"
                TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.SingleVariableFraction

            Case "VariableFractions"
                TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions

            Case Else
                TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed

        End Select
        ' An empty or unknown choke constraint type reads as LessThanOrEquals.
        Select Case Utilities.RemoveDBNullsFromString(rs.Fields("ConstraintType").Value)
            Case "Equality"
                TopChoke.ConstraintType = Constraint.ConstraintTypes.Equality
            Case "MoreThanOrEquals"
                TopChoke.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            Case Else
                TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
        End Select

        TopPipelineId = Utilities.RemoveDBNullsFromString(rs.Fields("PipelineTableEntity").Value, "")
        Dim DefaultCalculatePressures As PressureCalcTypes = PressureCalcTypes.None
        ' With no PressureCalcType stored, the CalculatePressures flag picks Linear when there is
        ' no pipeline and VfpTable when there is one; with the flag off the default is None.
        If Utilities.RemoveDBNullsFromBoolean(rs.Fields("CalculatePressures").Value, False) Then
            DefaultCalculatePressures = If(String.IsNullOrWhiteSpace(TopPipelineId), PressureCalcTypes.Linear, PressureCalcTypes.VfpTable)
        End If
        PressureCalcType = System.Enum.Parse(GetType(PressureCalcTypes), Utilities.RemoveDBNullsFromString(rs.Fields("PressureCalcType").Value, DefaultCalculatePressures.ToString))
        PressureCalcCompressionRatios = Utilities.ConvertByteArrayToListOfDoubles(Utilities.RemoveDBNullsFromDbBLOB(rs.Fields("PressureCalcCompressionRatios").Value))
        PressureCalcGasRates = Utilities.ConvertByteArrayToListOfDoubles(Utilities.RemoveDBNullsFromDbBLOB(rs.Fields("PressureCalcGasRates").Value))
        PressureCalcHeads = Utilities.ConvertByteArrayToListOfDoubles(Utilities.RemoveDBNullsFromDbBLOB(rs.Fields("PressureCalcHeads").Value))
        PressureCalcLiquidRates = Utilities.ConvertByteArrayToListOfDoubles(Utilities.RemoveDBNullsFromDbBLOB(rs.Fields("PressureCalcLiquidRates").Value))
        ' Runs after PressureCalcType is set, because the type decides which pair of lists is
        ' cleaned. The other pair is kept exactly as read.
        RegularisePressureCalcLists()

        MaxPressureResidual = Utilities.RemoveDBNulls(rs.Fields("MaxPressureResidual").Value, DefaultMaxPressureResidual)
        ManifoldPressureLimit = Utilities.RemoveDBNulls(rs.Fields("ManifoldPressureLimit").Value, Double.NaN)
        ThpLimit = Utilities.RemoveDBNulls(rs.Fields("ThpLimit").Value, Double.NaN)
        ' Unknown or empty limit types take the parent network's default rate-limiting type,
        ' unlike the choke's type above, which falls back to LessThanOrEquals.
        Select Case Utilities.RemoveDBNullsFromString(rs.Fields("ManifoldPressLimitType").Value)
            Case "Equality"
                ManifoldPressureConstraintType = Constraint.ConstraintTypes.Equality
            Case "MoreThanOrEquals"
                ManifoldPressureConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            Case "LessThanOrEquals"
                ManifoldPressureConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
            Case Else
                ManifoldPressureConstraintType = Node.ParentNetwork.DefaultRateLimitingTypeOfPressureConstraint
        End Select
        Select Case Utilities.RemoveDBNullsFromString(rs.Fields("ThpLimitType").Value)
            Case "Equality"
                ThpLimitType = Constraint.ConstraintTypes.Equality
            Case "MoreThanOrEquals"
                ThpLimitType = Constraint.ConstraintTypes.MoreThanOrEquals
            Case "LessThanOrEquals"
                ThpLimitType = Constraint.ConstraintTypes.LessThanOrEquals
            Case Else
                ThpLimitType = Node.ParentNetwork.DefaultRateLimitingTypeOfPressureConstraint
        End Select
        TopChoke.ControllablePressureDrop = Utilities.RemoveDBNullsFromBoolean(rs.Fields("ControllablePressureDrop").Value, True)

        BhpConstant_Fixed = Utilities.RemoveDBNulls(rs.Fields("BhpConstant_Fixed").Value, 0.0)
        dBhp_dOil_Fixed = Utilities.RemoveDBNulls(rs.Fields("dBhp_dOil_Fixed").Value, 0.0)
        dBhp_dGas_Fixed = Utilities.RemoveDBNulls(rs.Fields("dBhp_dGas_Fixed").Value, 0.0)
        dBhp_dWater_Fixed = Utilities.RemoveDBNulls(rs.Fields("dBhp_dWater_Fixed").Value, 0.0)
        ' Defaults to 1, and its setter still raises stored values below 0.2.
        dBhp_dThp_Fixed = Utilities.RemoveDBNulls(rs.Fields("dBhp_dThp_Fixed").Value, 1.0)

        TopChoke.IsProportionalToPressure = Utilities.RemoveDBNullsFromBoolean(rs.Fields("IsProportionalToPressure").Value, False)
        TopChoke.ReferencePressure = Utilities.RemoveDBNulls(rs.Fields("ReferencePressure").Value, 1.0)
        TopChoke.FractionAtZeroPressure = Utilities.RemoveDBNulls(rs.Fields("FractionAtZeroPressure").Value, 0.0)

        UseTransformationFactors = Utilities.RemoveDBNullsFromBoolean(rs.Fields("UseTransformationFactors").Value, False)
        OilToOilTransFactor = Utilities.RemoveDBNulls(rs.Fields("OilToOilTransFactor").Value, 1.0)
        OilToGasTransFactor = Utilities.RemoveDBNulls(rs.Fields("OilToGasTransFactor").Value, 0.0)
        OilToWaterTransFactor = Utilities.RemoveDBNulls(rs.Fields("OilToWaterTransFactor").Value, 0.0)
        OilToUdfTransFactor = Utilities.RemoveDBNulls(rs.Fields("OilToUdfTransFactor").Value, 0.0)
        GasToOilTransFactor = Utilities.RemoveDBNulls(rs.Fields("GasToOilTransFactor").Value, 0.0)
        GasToGasTransFactor = Utilities.RemoveDBNulls(rs.Fields("GasToGasTransFactor").Value, 1.0)
        GasToWaterTransFactor = Utilities.RemoveDBNulls(rs.Fields("GasToWaterTransFactor").Value, 0.0)
        GasToUdfTransFactor = Utilities.RemoveDBNulls(rs.Fields("GasToUdfTransFactor").Value, 0.0)
        WaterToOilTransFactor = Utilities.RemoveDBNulls(rs.Fields("WaterToOilTransFactor").Value, 0.0)
        WaterToGasTransFactor = Utilities.RemoveDBNulls(rs.Fields("WaterToGasTransFactor").Value, 0.0)
        WaterToWaterTransFactor = Utilities.RemoveDBNulls(rs.Fields("WaterToWaterTransFactor").Value, 1.0)
        WaterToUdfTransFactor = Utilities.RemoveDBNulls(rs.Fields("WaterToUdfTransFactor").Value, 0.0)
        UdfToOilTransFactor = Utilities.RemoveDBNulls(rs.Fields("UdfToOilTransFactor").Value, 0.0)
        UdfToGasTransFactor = Utilities.RemoveDBNulls(rs.Fields("UdfToGasTransFactor").Value, 0.0)
        UdfToWaterTransFactor = Utilities.RemoveDBNulls(rs.Fields("UdfToWaterTransFactor").Value, 0.0)
        UdfToUdfTransFactor = Utilities.RemoveDBNulls(rs.Fields("UdfToUdfTransFactor").Value, 1.0)

        ' Status is read from the Enabled text, and an empty value falls back to the node's
        ' NodeStatusReadFromDatabase. Only "False" disables the node. Otherwise a head node is
        ' Enabled and other nodes follow the parent's current Status.
        Dim OldStatusValue As String = Utilities.RemoveDBNullsFromString(rs.Fields("Enabled").Value)
        If String.IsNullOrEmpty(OldStatusValue) Then OldStatusValue = Node.NodeStatusReadFromDatabase
        If OldStatusValue = "False" Then
            Status = NodeStates.Disabled
        ElseIf Node.IsHeadNode Then
            Status = NodeStates.Enabled
        ElseIf ParentNodeProperties.Status > NodeStates.AncestorDisabled Then
            Status = NodeStates.Enabled
        Else
            Status = NodeStates.AncestorDisabled
        End If

    End Sub

    ''' <summary>
    ''' Fills the shared insertion with the fields GetSqlInsertion declares, so the two methods must
    ''' agree on field names. Values come through the public getters, so masked flags are saved as
    ''' False and the CO2 defaults are saved in place of NaN. The tables are saved as byte arrays
    ''' that ReadPropertiesFromRecordSet turns back into lists.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("Node", DirectCast(Node, EntityInModelWithForecastProfile).Name)
            .ChangeValue("ReversibleParentFlow", ReversibleParentFlow)
            .ChangeValue("ReversibleStepParentFlow", ReversibleStepParentFlow)
            .ChangeValue("MaxLiquidRate", LiquidConstraint)
            .ChangeValue("MaxOilRate", OilConstraint)
            .ChangeValue("MaxWaterRate", WaterConstraint)
            .ChangeValue("MaxGasRate", TotalGasConstraint)
            .ChangeValue("MaxProdGasRate", ProdGasConstraint)
            .ChangeValue("MaxLiftGasRate", LiftGasConstraint)
            .ChangeValue("LiftGasUsedConstraint", LiftGasUsedConstraint)
            .ChangeValue("UdfConstraint", UdfConstraint)
            .ChangeValue("WaterCutConstraint", WaterCutConstraint)
            .ChangeValue("TGLRConstraint", TGLRConstraint)
            .ChangeValue("TGORConstraint", TGORConstraint)
            .ChangeValue("PGORConstraint", PGORConstraint)
            .ChangeValue("CO2FractionConstraint", CO2FractionConstraint)
            .ChangeValue("H2SFractionConstraint", H2SFractionConstraint)
            .ChangeValue("InjectionGasConstraint", InjectionGasConstraint)
            .ChangeValue("InjectionWaterConstraint", InjectionWaterConstraint)
            .ChangeValue("PowerConstraint", PowerSuppliedConstraint)
            .ChangeValue("GhgConstraint", GhgConstraint)
            .ChangeValue("MaxWellCount", MaxWellCount)
            .ChangeValue("PowerUsedConstant", PowerUsedConstant)
            .ChangeValue("PowerUsedPerOil", PowerUsedPerFluid.Oil)
            .ChangeValue("PowerUsedPerTotalGas", PowerUsedPerFluid.TotalGas)
            .ChangeValue("PowerUsedPerLiftGas", PowerUsedPerFluid.LiftGas)
            .ChangeValue("PowerUsedPerWater", PowerUsedPerFluid.Water)
            .ChangeValue("PowerUsedPerInjGas", PowerUsedPerFluid.InjectionGas)
            .ChangeValue("PowerUsedPerInjWater", PowerUsedPerFluid.InjectionWater)
            .ChangeValue("OilValue", OilValue)
            .ChangeValue("GasValue", GasValue)
            .ChangeValue("WaterValue", WaterValue)
            .ChangeValue("UdfValue", UdfValue)
            .ChangeValue("GhgCost", GhgCost)
            .ChangeValue("PowerCost", PowerCost)
            .ChangeValue("ValueOfOilToStepParent", ValueOfOilToStepParent)
            .ChangeValue("ValueOfGasToStepParent", ValueOfGasToStepParent)
            .ChangeValue("ValueOfWaterToStepParent", ValueOfWaterToStepParent)
            .ChangeValue("IsLiftGasSupply", IsLiftGasSupply)
            .ChangeValue("IsLiftGasCompressor", IsLiftGasCompressor)
            .ChangeValue("IsPowerSupply", IsPowerGenerator)
            .ChangeValue("FuelGas_Per_kW", FuelGas_Per_kW)
            .ChangeValue("FuelOil_Per_kW", FuelOil_Per_kW)
            .ChangeValue("IsGhgSource", IsGhgSource)
            .ChangeValue("CalculateGhgFromComposition", CalculateGhgFromCompositionFlag)
            .ChangeValue("CO2_Per_Kscf", CO2_Per_Kscf)
            .ChangeValue("CO2_Per_Stb", CO2_Per_Stb)
            .ChangeValue("IsCalendarDayConstraint", IsCalendarDayConstraint)
            .ChangeValue("AbandonmentWaterCut", TopChoke.AbandonmentWaterCut)
            .ChangeValue("AbandonmentGOR", TopChoke.AbandonmentPGOR)
            .ChangeValue("AbandonmentOilRate", TopChoke.AbandonmentOilRate)
            .ChangeValue("AbandonmentGasRate", TopChoke.AbandonmentGasRate)
            .ChangeValue("OilCarryThroughFactor", TopChoke.OilCarryThroughFactor)
            .ChangeValue("WaterCarryThroughFactor", TopChoke.WaterCarryThroughFactor)
            .ChangeValue("GasCarryThroughFactor", TopChoke.GasCarryThroughFactor)
            .ChangeValue("UdfCarryThroughFactor", TopChoke.UdfCarryThroughFactor)
            .ChangeValue("FractionToStepParent", TopChoke.FractionToStepParent.ToString)
            .ChangeValue("ConstraintType", TopChoke.ConstraintType.ToString)
            .ChangeValue("UseTransformationFactors", UseTransformationFactors)
            .ChangeValue("OilToOilTransFactor", OilToOilTransFactor)
            .ChangeValue("OilToGasTransFactor", OilToGasTransFactor)
            .ChangeValue("OilToWaterTransFactor", OilToWaterTransFactor)
            .ChangeValue("OilToUdfTransFactor", OilToUdfTransFactor)
            .ChangeValue("GasToOilTransFactor", GasToOilTransFactor)
            .ChangeValue("GasToGasTransFactor", GasToGasTransFactor)
            .ChangeValue("GasToWaterTransFactor", GasToWaterTransFactor)
            .ChangeValue("GasToUdfTransFactor", GasToUdfTransFactor)
            .ChangeValue("WaterToOilTransFactor", WaterToOilTransFactor)
            .ChangeValue("WaterToGasTransFactor", WaterToGasTransFactor)
            .ChangeValue("WaterToWaterTransFactor", WaterToWaterTransFactor)
            .ChangeValue("WaterToUdfTransFactor", WaterToUdfTransFactor)
            .ChangeValue("UdfToOilTransFactor", UdfToOilTransFactor)
            .ChangeValue("UdfToGasTransFactor", UdfToGasTransFactor)
            .ChangeValue("UdfToWaterTransFactor", UdfToWaterTransFactor)
            .ChangeValue("UdfToUdfTransFactor", UdfToUdfTransFactor)

            .ChangeValue("ControllablePressureDrop", TopChoke.ControllablePressureDrop)
            .ChangeValue("PressureCalcType", PressureCalcType)
            .ChangeValue("PressureCalcCompressionRatios", Utilities.ConvertDoubleArrayToByteArray(PressureCalcCompressionRatios.ToArray, False))
            .ChangeValue("PressureCalcGasRates", Utilities.ConvertDoubleArrayToByteArray(PressureCalcGasRates.ToArray, False))
            .ChangeValue("PressureCalcHeads", Utilities.ConvertDoubleArrayToByteArray(PressureCalcHeads.ToArray, False))
            .ChangeValue("PressureCalcLiquidRates", Utilities.ConvertDoubleArrayToByteArray(PressureCalcLiquidRates.ToArray, False))
            .ChangeValue("MaxPressureResidual", MaxPressureResidual)
            .ChangeValue("ManifoldPressureLimit", ManifoldPressureLimit)
            .ChangeValue("ManifoldPressLimitType", ManifoldPressureConstraintType.ToString)
            .ChangeValue("ThpLimit", ThpLimit)
            .ChangeValue("ThpLimitType", ThpLimitType.ToString)
            .ChangeValue("PipelineTableEntity", TopPipelineId)

            .ChangeValue("BhpConstant_Fixed", BhpConstant_Fixed)
            .ChangeValue("dBhp_dOil_Fixed", dBhp_dOil_Fixed)
            .ChangeValue("dBhp_dGas_Fixed", dBhp_dGas_Fixed)
            .ChangeValue("dBhp_dWater_Fixed", dBhp_dWater_Fixed)
            .ChangeValue("dBhp_dThp_Fixed", dBhp_dThp_Fixed)
            .ChangeValue("IsProportionalToPressure", TopChoke.IsProportionalToPressure)
            .ChangeValue("ReferencePressure", TopChoke.ReferencePressure)
            .ChangeValue("FractionAtZeroPressure", TopChoke.FractionAtZeroPressure)

            ' UptimeFactor is saved, not the derived Uptime, so curbs and parent uptimes are
            ' applied again after loading.
            .ChangeValue("Uptime", UptimeFactor)
            .ChangeValue("IsIndependentUptime", IsIndependentUptime)
            .ChangeValue("TwoParentUptimeOption", TwoParentUptimeOption.ToString)
            ' Any status ordered above Disabled is saved as "True". Only Disabled gives "False",
            ' which the reader maps back to Disabled.
            .ChangeValue("Enabled", If(Status > NodeStates.Disabled, "True", "False")) 'Backwards compatability
        End With
    End Sub
    ''' <summary>
    ''' Declares the GUIPlatforms row layout with each field's data type. Values start as Nothing
    ''' and are filled in by WritePropertiesToSqlInsertion.
    ''' </summary>
    Friend Overrides Function GetSqlInsertion(ByVal Database As FutureDatabase) As SqlInsertion
        GetSqlInsertion = New SqlInsertion(Database) With {.TableName = "GUIPlatforms"}
        With GetSqlInsertion
            .AddField("Run", Nothing, FutureDataType.ftString)
            .AddField("Node", Nothing, FutureDataType.ftString)
            .AddField("OilValue", Nothing, FutureDataType.ftdouble)
            .AddField("GasValue", Nothing, FutureDataType.ftdouble)
            .AddField("WaterValue", Nothing, FutureDataType.ftdouble)
            .AddField("UdfValue", Nothing, FutureDataType.ftdouble)
            .AddField("GhgCost", Nothing, FutureDataType.ftdouble)
            .AddField("PowerCost", Nothing, FutureDataType.ftdouble)
            .AddField("MaxLiquidRate", Nothing, FutureDataType.ftdouble)
            .AddField("MaxOilRate", Nothing, FutureDataType.ftdouble)
            .AddField("MaxWaterRate", Nothing, FutureDataType.ftdouble)
            .AddField("MaxGasRate", Nothing, FutureDataType.ftdouble)
            .AddField("MaxProdGasRate", Nothing, FutureDataType.ftdouble)
            .AddField("MaxLiftGasRate", Nothing, FutureDataType.ftdouble)
            .AddField("LiftGasUsedConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("UdfConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("WaterCutConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("TGLRConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("TGORConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("PGORConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("CO2FractionConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("H2SFractionConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("InjectionGasConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("InjectionWaterConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("PowerConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("GhgConstraint", Nothing, FutureDataType.ftdouble)
            .AddField("MaxWellCount", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedConstant", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerOil", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerTotalGas", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerLiftGas", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerWater", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerInjGas", Nothing, FutureDataType.ftdouble)
            .AddField("PowerUsedPerInjWater", Nothing, FutureDataType.ftdouble)
            .AddField("ValueOfOilToStepParent", Nothing, FutureDataType.ftdouble)
            .AddField("ValueOfGasToStepParent", Nothing, FutureDataType.ftdouble)
            .AddField("ValueOfWaterToStepParent", Nothing, FutureDataType.ftdouble)
            .AddField("ReversibleParentFlow", Nothing, FutureDataType.ftBoolean)
            .AddField("ReversibleStepParentFlow", Nothing, FutureDataType.ftBoolean)
            .AddField("IsLiftGasSupply", Nothing, FutureDataType.ftBoolean)
            .AddField("IsLiftGasCompressor", Nothing, FutureDataType.ftBoolean)
            .AddField("IsPowerSupply", Nothing, FutureDataType.ftBoolean)
            .AddField("FuelGas_Per_kW", Nothing, FutureDataType.ftdouble)
            .AddField("FuelOil_Per_kW", Nothing, FutureDataType.ftdouble)
            .AddField("IsGhgSource", Nothing, FutureDataType.ftBoolean)
            .AddField("CalculateGhgFromComposition", Nothing, FutureDataType.ftBoolean)
            .AddField("CO2_Per_Kscf", Nothing, FutureDataType.ftdouble)
            .AddField("CO2_Per_Stb", Nothing, FutureDataType.ftdouble)
            .AddField("IsCalendarDayConstraint", Nothing, FutureDataType.ftBoolean)
            .AddField("AbandonmentWaterCut", Nothing, FutureDataType.ftdouble)
            .AddField("AbandonmentGOR", Nothing, FutureDataType.ftdouble)
            .AddField("AbandonmentOilRate", Nothing, FutureDataType.ftdouble)
            .AddField("AbandonmentGasRate", Nothing, FutureDataType.ftdouble)
            .AddField("OilCarryThroughFactor", Nothing, FutureDataType.ftdouble)
            .AddField("WaterCarryThroughFactor", Nothing, FutureDataType.ftdouble)
            .AddField("GasCarryThroughFactor", Nothing, FutureDataType.ftdouble)
            .AddField("UdfCarryThroughFactor", Nothing, FutureDataType.ftdouble)
            .AddField("FractionToStepParent", Nothing, FutureDataType.ftString)
            .AddField("ConstraintType", Nothing, FutureDataType.ftString)
            .AddField("UseTransformationFactors", Nothing, FutureDataType.ftBoolean)
            .AddField("OilToOilTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("OilToGasTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("OilToWaterTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("OilToUdfTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("GasToOilTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("GasToGasTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("GasToWaterTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("GasToUdfTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("WaterToOilTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("WaterToGasTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("WaterToWaterTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("WaterToUdfTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("UdfToOilTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("UdfToGasTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("UdfToWaterTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("UdfToUdfTransFactor", Nothing, FutureDataType.ftdouble)
            .AddField("PressureCalcType", Nothing, FutureDataType.ftString)
            .AddField("PressureCalcCompressionRatios", Nothing, FutureDataType.ftBinaryLargeObject)
            .AddField("PressureCalcGasRates", Nothing, FutureDataType.ftBinaryLargeObject)
            .AddField("PressureCalcHeads", Nothing, FutureDataType.ftBinaryLargeObject)
            .AddField("PressureCalcLiquidRates", Nothing, FutureDataType.ftBinaryLargeObject)
            .AddField("ControllablePressureDrop", Nothing, FutureDataType.ftBoolean)
            .AddField("MaxPressureResidual", Nothing, FutureDataType.ftdouble)
            .AddField("ManifoldPressureLimit", Nothing, FutureDataType.ftdouble)
            .AddField("ManifoldPressLimitType", Nothing, FutureDataType.ftString)
            .AddField("ThpLimit", Nothing, FutureDataType.ftdouble)
            .AddField("ThpLimitType", Nothing, FutureDataType.ftString)
            .AddField("PipelineTableEntity", Nothing, FutureDataType.ftString)
            .AddField("BhpConstant_Fixed", Nothing, FutureDataType.ftdouble)
            .AddField("dBhp_dOil_Fixed", Nothing, FutureDataType.ftdouble)
            .AddField("dBhp_dGas_Fixed", Nothing, FutureDataType.ftdouble)
            .AddField("dBhp_dWater_Fixed", Nothing, FutureDataType.ftdouble)
            .AddField("dBhp_dThp_Fixed", Nothing, FutureDataType.ftdouble)
            .AddField("IsProportionalToPressure", Nothing, FutureDataType.ftBoolean)
            .AddField("ReferencePressure", Nothing, FutureDataType.ftdouble)
            .AddField("FractionAtZeroPressure", Nothing, FutureDataType.ftdouble)
            .AddField("Uptime", Nothing, FutureDataType.ftdouble)
            .AddField("IsIndependentUptime", Nothing, FutureDataType.ftBoolean)
            .AddField("TwoParentUptimeOption", Nothing, FutureDataType.ftString)
            .AddField("Enabled", Nothing, FutureDataType.ftString)
        End With

    End Function

    ''' <summary>
    ''' True only for non-base, non-head nodes in production networks whose choke splits to the
    ''' step-parent in fixed fractions.
    ''' </summary>
    Public ReadOnly Property IsFractionsToStepParentChangeableConstants As Boolean
        Get
            With Node
                If Not .NodeTypeIsBase And .ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction _
                            And Not .IsHeadNode And TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed Then Return True Else Return False
            End With
        End Get
    End Property

    ''' <summary>
    ''' The cached pipeline table is deleted before the base entity.
    ''' </summary>
    Friend Overrides Sub Delete()
        DeletePipeline()
        MyBase.Delete()
    End Sub
    ''' <summary>
    ''' Every set, even to the same value, re-evaluates each child's status, which in turn sets the
    ''' grandchildren, and then resets the node's collective status.
    ''' </summary>
    Public Overridable Property Status As NodeStates
        Get
            Return m_Status
        End Get
        Set(ByVal value As NodeStates)
            m_Status = value
            For Each ChildNodeProps As NodeProperties In GetChildNodeProperties()
                ChildNodeProps.UpdateStatusWithChangeInParentStatus()
            Next
            Node.ResetCollectiveStatus()
        End Set
    End Property
    Private m_Status As NodeStates = NodeStates.Enabled

    ''' <summary>
    ''' Adjusts this node's Status after its parent's has changed, using the order of NodeStates.
    ''' Under an Enabled or shut-in parent, only an AncestorDisabled child is re-enabled; disabled
    ''' or abandoned children stay as they are. Under an abandoned parent, a child ranked above it
    ''' is lowered to the parent's state. Under a disabled parent, any child above AncestorDisabled
    ''' becomes AncestorDisabled. Any other parent state throws.
    ''' </summary>
    Friend Sub UpdateStatusWithChangeInParentStatus()
        Dim statusOfNodeAbove As NodeStates = ParentNodeProperties.Status
        Select Case statusOfNodeAbove
            Case NodeStates.Enabled, NodeStates.ShutInForCurrentTimestep
                If Status = NodeStates.AncestorDisabled Then Status = NodeStates.Enabled
            Case NodeStates.AbandonedInImpactCalculation, NodeStates.Abandoned
                If Status > statusOfNodeAbove Then Status = statusOfNodeAbove
            Case NodeStates.Disabled, NodeStates.AncestorDisabled
                If Status > NodeStates.AncestorDisabled Then Status = NodeStates.AncestorDisabled
            Case Else
                Throw New FutureException("Unexpected node status (" & statusOfNodeAbove.ToString & "). Please contact the vendor - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select

    End Sub
    ''' <summary>
    ''' Status is set first, which lowers any child ranked above Abandoned to Abandoned through the
    ''' cascade; the reason and date are recorded afterwards.
    ''' </summary>
    Friend Sub SetAbandonment(ByVal Reason As String, ByVal DateAbandoned As Date)
        'Possibly to be forecasted
        Status = NodeStates.Abandoned
        m_AbandonmentReason = Reason
        m_DateAbandoned = DateAbandoned
    End Sub
    ''' <summary>
    ''' The reason and date are reported only while Status is Abandoned; otherwise the getters give
    ''' an empty string and Date.MaxValue. The stored values remain and reappear if Status returns
    ''' to Abandoned.
    ''' </summary>
    Friend ReadOnly Property AbandonmentReason As String
        Get
            'Possibly to be forecasted
            If Status = NodeStates.Abandoned Then Return m_AbandonmentReason Else Return ""
        End Get
    End Property
    Private m_AbandonmentReason As String
    Friend ReadOnly Property DateAbandoned As Date
        Get
            'Possibly to be forecasted
            If Status = NodeStates.Abandoned Then Return m_DateAbandoned Else Return Date.MaxValue
        End Get
    End Property
    Private m_DateAbandoned As Date = Date.MaxValue

    ''' <summary>
    ''' Every value and cost below turns NaN into 0 on the way in. Oil and gas start at
    ''' OILVALUE_DEFAULT and GASVALUE_DEFAULT, the others at 0, while ReadPropertiesFromRecordSet
    ''' uses 0 for null fields instead of these starting values.
    ''' </summary>
    Public Property OilValue As Double
        Get
            Return m_OilValue
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_OilValue = value
        End Set
    End Property
    Private m_OilValue As Double = OILVALUE_DEFAULT
    Public Property GasValue As Double
        Get
            Return m_GasValue
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_GasValue = value
        End Set
    End Property
    Private m_GasValue As Double = GASVALUE_DEFAULT
    Public Property WaterValue As Double
        Get
            Return m_WaterValue
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_WaterValue = value
        End Set
    End Property
    Public m_WaterValue As Double
    Public Property UdfValue As Double
        Get
            Return m_UdfValue
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_UdfValue = value
        End Set
    End Property
    Public m_UdfValue As Double
    Public Property GhgCost As Double
        Get
            Return m_GhgCost
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_GhgCost = value
        End Set
    End Property
    Public m_GhgCost As Double

    Public Property PowerCost As Double
        Get
            Return m_PowerCost
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then value = 0
            m_PowerCost = value
        End Set
    End Property
    Public m_PowerCost As Double

End Class
