''' <summary>
''' The top choke of a node in one scenario (NodeProperties.TopChoke): how the node's flow splits
''' between parent and step-parent, the kind of constraint on it, its pressure scaling and its
''' abandonment limits.
''' </summary>
Public Class Choke

    ''' <summary>
    ''' Fixed (with its other names FixedCarryThrough, None and All) uses the carry-through
    ''' factors as they stand; the variable options let the solver choose the split.
    ''' </summary>
    Public Enum FractionToStepParentOptions
        Fixed = 0
        FixedCarryThrough = 0
        None = 0
        All = 0
        SingleVariableFraction = 1
        VariableFractions = 2
    End Enum

    ''' <summary>
    ''' The split option under which the user-defined fluid has its own carry-through factor.
    ''' </summary>
    Public Const FractionToStepParentUdfs As FractionToStepParentOptions = FractionToStepParentOptions.Fixed

    Public ParentNode As NodeProperties
    Public ConstraintType As Constraint.ConstraintTypes = Constraint.ConstraintTypes.LessThanOrEquals
    Public FractionToStepParent As FractionToStepParentOptions = FractionToStepParentOptions.Fixed
    ' Shares of each fluid staying with the parent; the rest goes to the step-parent.
    Public OilCarryThroughFactor As Double = 1.0
    Public WaterCarryThroughFactor As Double = 1.0
    Public GasCarryThroughFactor As Double = 1.0
    Public UdfCarryThroughFactor As Double = 1.0
    Public AbandonmentOilRate As Double = Double.NaN
    Public AbandonmentGasRate As Double = Double.NaN
    Public AbandonmentWaterCut As Double = Double.NaN
    Public AbandonmentPGOR As Double = Double.NaN
    Public ControllablePressureDrop As Boolean = True
    ''' <summary>
    ''' When set, constraints scale with pressure: FractionAtZeroPressure at zero, rising linearly
    ''' to 1 at ReferencePressure.
    ''' </summary>
    Public IsProportionalToPressure As Boolean = False
    Public ReferencePressure As Double = 1.0
    Public FractionAtZeroPressure As Double = 0.0

    Friend Sub CopySettingsToAnotherChoke(ByVal AnotherChoke As Choke)
        With AnotherChoke
            .ConstraintType = ConstraintType
            .FractionToStepParent = FractionToStepParent
            .OilCarryThroughFactor = OilCarryThroughFactor
            .WaterCarryThroughFactor = WaterCarryThroughFactor
            .GasCarryThroughFactor = GasCarryThroughFactor
            .UdfCarryThroughFactor = UdfCarryThroughFactor
            .AbandonmentOilRate = AbandonmentOilRate
            .AbandonmentGasRate = AbandonmentGasRate
            .AbandonmentWaterCut = AbandonmentWaterCut
            .AbandonmentPGOR = AbandonmentPGOR
            .ControllablePressureDrop = ControllablePressureDrop
            .IsProportionalToPressure = IsProportionalToPressure
            .ReferencePressure = ReferencePressure
            .FractionAtZeroPressure = FractionAtZeroPressure
        End With
    End Sub

End Class
