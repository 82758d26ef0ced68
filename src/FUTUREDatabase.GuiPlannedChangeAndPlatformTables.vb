' Defines the columns of two tables, GUIPlannedChanges and GUIPlatforms, one private method per
' table. Each method follows the same fixed sequence: build a DatabaseTableSpecification owned by
' this database, add the id column, declare every column, then call UpdateDatabase once at the
' end. Each column reaches the table only through the table specification passed to its
' ColumnSpecification constructor, because nothing else adds it. The returned object is kept only
' to set IndexRequirements on the first two columns. The two tables share only this database
' instance, which each specification receives as Me, and many column groups appear under identical
' names in both.
Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase


    ''' <summary>
    ''' Declares the table of planned changes. Each row describes one change: a name and date,
    ''' replacement constraints and factors, an optional repeat schedule, cost data, rate and value
    ''' multipliers, and sign-off fields. The method only assembles the specification and applies it
    ''' with one UpdateDatabase call. To add a column, insert another ColumnSpecification before
    ''' that call. A column created after UpdateDatabase would not be part of the update this method
    ''' performs.
    ''' </summary>
    Private Sub UpdateGUIPlannedChangesTable()
        ' The specification is owned by Me and targets the table name given as a literal string.
        ' Changing that string would point every column below at a different table, so it must
        ' stay in step with the code that reads and writes planned changes.
        Dim DbTableSpecification As New DatabaseTableSpecification(Me, "GUIPlannedChanges", True)
        With DbTableSpecification
            ' The id column is added before any named column so that it heads the specification.
            ' Every later column is appended to the same DbTableSpecification.
            .AddIdColumn()


            ' One variable is reused for every column. Reassigning it does not drop the previous
            ' column, which is already attached to the table specification through its constructor
            ' argument. The variable matters only where a property must be set on the column just
            ' created.
            Dim ColSpec As ColumnSpecification

            ' Run gets the clustered (or index-organised) requirement, so rows are grouped by run.
            ' IndexRequirements must be set on the next line, before ColSpec is reassigned. After
            ' the reassignment, the Run column can no longer be reached through this variable.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Run")
            ColSpec.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

            ' NameOfChange gets a simple index (or joins the index-organised key). Together with
            ' Run, this supports finding a named change within a run. Every other column in this
            ' table is declared without index requirements.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "NameOfChange")
            ColSpec.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

            ' OmitFromImpactReport and DateOfChange are stored per change. Their types are fixed
            ' here as Boolean and date, and readers must convert to match.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "OmitFromImpactReport")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "DateOfChange")

            ' NewUptime is numeric and NewConstraints is free text. The two Boolean flags that
            ' follow are stored beside the factor columns declared further down. This code defines
            ' only their names and types, not how they are interpreted.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "NewUptime")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "NewConstraints")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "NewCarryThroughFactors")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "NewTransformationFactors")

            ' The transformation factors form a three-by-three grid over oil, gas and water: 3 × 3
            ' = 9 double columns, plus the UseTransformationFactors flag. The platforms table has
            ' a four-by-four grid that also covers Udf (16 columns). A planned change therefore
            ' has no column in which to hold an Oil-to-Udf or Udf-to-Water factor.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "UseTransformationFactors")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToWaterTransFactor")

            ' This block holds 22 double columns, from MaxOilRate through MaxWellCount, all under
            ' the same names the platforms table uses. MaxWellCount is declared as a double rather
            ' than an integer, so any whole-number count read from it arrives as a floating-point
            ' value.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxOilRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxWaterRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxLiquidRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxLiftGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "LiftGasUsedConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxProdGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "InjectionGasConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "InjectionWaterConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GhgConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentOilRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentWaterCut")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentGOR")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CO2FractionConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "H2SFractionConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterCutConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "TGORConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PGORConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxWellCount")

            ' These are four double carry-through factors plus the VariableCarryThroughFactors
            ' flag. The names and types match the corresponding columns in the platforms table
            ' exactly.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "VariableCarryThroughFactors")

            ' ConstraintType and the platform, step-parent and pipeline columns are plain strings.
            ' They hold names rather than keys. No index or link to the platforms table is
            ' declared for them, so renaming a platform does not reach these values through the
            ' schema.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ConstraintType")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "NewPlatform")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "PlatformToChange")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "DestinationPlatform")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "NewStepParent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "NewPipeline")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "PipelineTable")

            ' The repeat schedule uses integer columns for the step count, the interval and the
            ' unit. RepeatTimeUnit is stored as an integer code. HasRepeatEndDate is a separate
            ' Boolean beside RepeatEndDate, so a reader can tell whether an end date is set
            ' without inspecting the date column itself.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "SetOfPipelineChanges")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "RepeatEveryNTimeSteps")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "RepeatInterval")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "RepeatTimeUnit")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "HasRepeatEndDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "RepeatEndDate")

            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasLiftTargetTGLR")

            ' Remarks uses the memo type, for text longer than an ordinary string column. In this
            ' table Enabled is Boolean. In the platforms table the column with the same name is
            ' declared as a string, so code that handles both tables must treat the two
            ' differently.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftMemo, "Remarks")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "Enabled")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Project")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ProjectGroupOverriding")
            ' Cost is numeric, with its currency kept as a separate string in CurrencyUnit.
            ' CashFlow is also stored as a string.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "Cost")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CurrencyUnit")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CashFlow")

            ' NewPi, NewBhp and NewThp, followed by six multiplier columns, are all doubles. The
            ' table defines only their storage, not how they are applied.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "NewPi")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "NewBhp")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "NewThp")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "RateMultiplier")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ReservesMultiplier")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ValueMultiplier")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GhgMultiplier")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedMultiplier")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "FuelConsumptionMultiplier")

            ' Sign-off is stored as three name-and-date pairs: completed, approved and endorsed.
            ' The platforms table declares the same six columns with the same names and types.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CompletedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "CompletedDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ApprovedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "ApprovedDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "EndorsedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "EndorsedDate")
            ' ActivityGroup and CompletionLinkage are strings, while CompletionLag is a double.
            ' They are the last columns declared before the specification is applied.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ActivityGroup")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CompletionLinkage")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CompletionLag")

            ' UpdateDatabase is called exactly once, after the id column and every named column
            ' have been added. All of this table's columns are applied in that single call.
            .UpdateDatabase()
        End With
    End Sub

    ''' <summary>
    ''' Declares the table of network nodes (platforms). Each row holds one node's identity and
    ''' links, visibility and reporting flags, sale values, pressure settings, constraints, power
    ''' and GHG data, cumulative volumes at prediction start, drawing layout and sign-off. It
    ''' follows the same pattern as the planned-changes method: id column first, columns next,
    ''' UpdateDatabase last.
    ''' </summary>
    Private Sub UpdateGUIPlatformsTable()
        ' This specification targets GUIPlatforms and is owned by the same database instance. As
        ' in the planned-changes table, the name is a literal string that the data-access code
        ' must match.
        Dim DbTableSpecification As New DatabaseTableSpecification(Me, "GUIPlatforms", True)
        With DbTableSpecification
            .AddIdColumn()


            Dim ColSpec As ColumnSpecification

            ' Run is again the clustered (or index-organised) column, so both tables group their
            ' rows by run in the same way. The requirement is set before ColSpec moves on to the
            ' next column.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Run")
            ColSpec.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

            ' Node carries the second index requirement, mirroring NameOfChange in the
            ' planned-changes table. All later columns in this table have no index requirements.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Node")
            ColSpec.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

            ' These visibility and reporting columns are mostly Boolean flags, apart from
            ' Visibility, which is stored as a string.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "LowerNodesAreVisibleInGui")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "VisibleAlways")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Visibility")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "SkipVisibilityCheck")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "KeyNode")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ReportFlowPressureRelation")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ReportActivityImpacts")
            ' The sales allocation method and category are strings, followed by six double columns
            ' holding per-phase values and the GHG and power costs.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "SalesAllocationMethod")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CategoryForSalesAllocation")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilValue")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterValue")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasValue")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfValue")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GhgCost")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerCost")
            ' Network, Parent and StepParent store node names as strings, so the hierarchy is held
            ' by name rather than by id. Each of the two parent links has its own reversible-flow
            ' flag.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Network")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Parent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "StepParent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ReversibleParentFlow")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ReversibleStepParentFlow")
            ' Two independent Boolean flags mark lift-gas supply and lift-gas compression.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsLiftGasSupply")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsLiftGasCompressor")
            ' Enabled is declared as a string here, whereas the planned-changes table declares its
            ' Enabled column as Boolean.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "Enabled")
            ' Uptime is a double. It comes with a Boolean for independent uptime and a string
            ' option for nodes with two parents.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "Uptime")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsIndependentUptime")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "TwoParentUptimeOption")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "PipelineTableEntity")

            ' The pressure settings combine doubles for limits and reference values with strings
            ' that select the type of each limit and the pressure-calculation type.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ControllablePressureDrop")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ManifoldPressureLimit")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ManifoldPressLimitType")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ThpLimit")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ThpLimitType")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxPressureResidual")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsProportionalToPressure")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ReferencePressure")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "FractionAtZeroPressure")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "PressureCalcType")
            ' The four pressure-calculation series are binary large objects. Their contents are
            ' opaque to this schema: no column type or index here describes the values inside
            ' them, so the code that writes them and the code that reads them must agree on the
            ' encoding.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBinaryLargeObject, "PressureCalcCompressionRatios")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBinaryLargeObject, "PressureCalcGasRates")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBinaryLargeObject, "PressureCalcHeads")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBinaryLargeObject, "PressureCalcLiquidRates")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "CalculatePressures")

            ' This constraint block has 26 double columns, ending with the string
            ' ConstraintsEffect. Compared with the planned-changes constraints, it adds
            ' TGLRConstraint and the seven PowerUsed coefficients, so a planned change has no
            ' column for replacing those values.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxOilRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxWaterRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxLiquidRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxProdGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxLiftGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "LiftGasUsedConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "InjectionGasConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "InjectionWaterConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GhgConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "MaxWellCount")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedConstant")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerOil")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerTotalGas")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerLiftGas")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerWater")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerInjGas")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PowerUsedPerInjWater")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CO2FractionConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "H2SFractionConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterCutConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "TGLRConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "TGORConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PGORConstraint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ConstraintsEffect")

            ' The abandonment limits and carry-through factors use the same names and types as in
            ' the planned-changes table. FractionToStepParent is stored as a string, not a double.
            ' IsCalendarDayConstraint is a flag found only in this table.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentWaterCut")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentGOR")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentOilRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "AbandonmentGasRate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfCarryThroughFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "VariableCarryThroughFactors")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "FractionToStepParent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ConstraintType")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsCalendarDayConstraint")

            ' The transformation factors here form a four-by-four grid over oil, gas, water and
            ' Udf: 4 × 4 = 16 double columns, plus the UseTransformationFactors flag. The nine
            ' oil, gas and water entries share their names with the planned-changes columns. The
            ' seven entries that involve Udf exist only here.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "UseTransformationFactors")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "OilToUdfTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "GasToUdfTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "WaterToUdfTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfToOilTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfToGasTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfToWaterTransFactor")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "UdfToUdfTransFactor")

            ' The power-supply and GHG-source flags each precede their own numeric coefficients.
            ' CalculateGhgFromComposition is a separate flag stored beside the CO2 coefficients.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsPowerSupply")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "FuelGas_Per_kW")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "FuelOil_Per_kW")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "IsGhgSource")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "CalculateGhgFromComposition")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CO2_Per_Kscf")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CO2_Per_Stb")

            ' Three doubles hold the values of oil, gas and water sent to the step parent.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ValueOfOilToStepParent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ValueOfGasToStepParent")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "ValueOfWaterToStepParent")

            ' PictureBoxTop, PictureBoxLeft and ConstructionOrder store each node's layout
            ' position and ordering integer. ParentContainer is stored by name as a string.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PictureBoxTop")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PictureBoxLeft")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "ConstructionOrder")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ParentContainer")
            ' Eight cumulative doubles hold the totals at prediction start. They are followed by a
            ' flag for reading those cumulatives from history instead.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumOilAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumGasAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumWaterAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumProdGasAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumInjGasAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumInjWaterAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumLiftGasAtPredictionStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "CumOperatingDaysAtPredStart")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "ReadCumsAtPredStartFromHist")
            ' A second variable is introduced for some double columns, but it behaves exactly like
            ' ColSpec. Each column's type comes only from the FutureDataType argument, never from
            ' which variable holds the result, and neither variable is used again for these
            ' columns.
            Dim ColDblSpec As ColumnSpecification = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "XCoordinate")
            ColDblSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "YCoordinate")
            ' The drawing appearance columns mix types: shape, fill colour, font family, text
            ' colour and text position are strings; size, rotation and font size are doubles; bold
            ' and italic are Booleans.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ShapeID")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "FillColor")
            ColDblSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "PictogramSize")
            ColDblSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "RotationAngle")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "TextFontFamilyName")
            ColDblSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "TextFontSizeInPoint")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "TextIsBold")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftBoolean, "TextIsItalic")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "TextColorName")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "TextPosition")
            ' Each of the two link lines has a colour stored as a string and a width stored as an
            ' integer, kept separately for the parent and the step parent.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ParentLineColour")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "ParentLineWidth")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "StepParentLineColour")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftInteger, "StepParentLineWidth")

            ' Five doubles under the _Fixed suffix store a Bhp constant and four derivative
            ' coefficients. This method defines only their names and types.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "BhpConstant_Fixed")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "dBhp_dThp_Fixed")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "dBhp_dOil_Fixed")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "dBhp_dGas_Fixed")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDouble, "dBhp_dWater_Fixed")

            ' The sign-off pairs repeat the six planned-changes columns exactly. Remarks closes
            ' the table as a memo column, again matching the planned-changes table.
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "CompletedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "CompletedDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "ApprovedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "ApprovedDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftString, "EndorsedBy")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftDate, "EndorsedDate")
            ColSpec = New ColumnSpecification(DbTableSpecification, FutureDataType.ftMemo, "Remarks")

            ' UpdateDatabase is called once, after the last column has been declared. Any new
            ' platform column must be added above this line.
            .UpdateDatabase()
        End With
    End Sub
End Class
