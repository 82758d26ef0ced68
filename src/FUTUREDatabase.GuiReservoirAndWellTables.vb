Option Explicit On
Imports Microsoft.Data.SqlClient


Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase
#Region "Table creations"
    'GUI tables aren't used to any significant extent and is more useful as a device for exporting data in 
    'ways that are more useful agains other aspects of Future (i.e. probability and Histories)

    Private Sub UpdateGUIReservoirsTable()
        'Creates or redefines (if it already exists) the GUI Reservoirs table:
        'Table contents: reservoir ID's and properties assigned to that reservoir
        '20231113 - I've updated new columns but note that updates to enties MUST save to the table in order for them to be added in
        Dim newTableDefinition As New DatabaseTableSpecification(Me, "GUIReservoirs", True)

        ' AddIdColumn is called before any named column in both GUI tables.
        ' TimeStepsSpecifications has no such call.
        newTableDefinition.AddIdColumn()

        ' One variable is reused for every column, so each IndexRequirements assignment applies to
        ' the column constructed on the line just above it. Inserting a new column between a
        ' constructor and its IndexRequirements line moves that index setting onto the new column.
        Dim newColumnDefinition As ColumnSpecification

        'NB - Section of Well table that needs replicating at GUI stage (much copied from Wells Table):
        '********************************************************************
        With newTableDefinition
            ' Run gets the clustered setting here and in GUIWells. The columns shared by the two
            ' GUI tables (Run, TableRun and the Table and Join columns) have the same name and
            ' type in both methods, and a change to one should be made in the other as well.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Run")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
            ' Reservoir takes the same index setting that Well takes in GUIWells. Besides Run, it
            ' is the only column in this table whose setting allows it to be part of an
            ' index-oriented table.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Reservoir")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
            ' No IndexRequirements line follows, so this column keeps whatever the
            ' ColumnSpecification constructor leaves. The matching GUIWells column is named
            ' ProdModel, so the two tables do not share this column name.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ProductionModel")
            ' TableRun is set to ftSimpleOnly, unlike Run and Reservoir, and GUIWells gives its
            ' TableRun column the same setting.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableRun")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        End With
        'Additions to the Wells table
        With newTableDefinition
            ' With the reservoir construct and matbal code: in some ways probably the same as the well configuration
            ' but maybe a section of resevoir info will be needed here and ORM'd to a resevoir class?
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableEntity")
            ' From TableEntity down to HonourTableShutInPeriods, each name and type matches the
            ' GUIWells column of the same name. If a type changes in one table and not the other,
            ' the same field is stored differently in each.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Drawdown")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableIndexVariable")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableStartOption")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "TableStartValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableJoinOption")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "JoinTableCumulative")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "JoinHistoricalCumulative")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "HonourTableShutInPeriods")

            ' Quantities here are plain ftdouble columns. Nothing in this definition limits their
            ' range or units, so zero, negative or empty values are not rejected at the table
            ' level.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "TechReserves")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "FractionOfReserves")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialBSW")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Area")

            'Spares
            'Added using a..c NOT be deleted, Although may not be used to any extent
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "a")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "b")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "c")
            'Equation renamed to stay consistant with othe sections
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "DeclineEquation")
            'NB - DECLINE and MATBAL will cause issues relating to which gets over written when?
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "MatBal")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CurrentOil")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CurrentGas")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CurrentWater")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ResTemperature")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialResPressure")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialOilFVF")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialSolGOR")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialCGR")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialBubblePtPressure")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilCompressAboveBubblePt")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PoreCompressibility")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CurrentResPressure")

            'used in changes to MATBAL system for addressing free gas and solution gas
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "EquilibriumFreeGLR")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WaterValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "LiftGasValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WaterInjectionValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasInjectionValue")

            'Driver affected columns:

            'With Respect to any Pressure related variable any that effect flow rate will also
            'require actions in CAEFLOWLIMITS with respect to how they are added.

            'The exists in system field is almost certainly a now obsolete feature whereby a well
            'could be omitted from analysis without being left out of the database. As this
            'routine was never implemented it was considered unnecessary to replicate the logic
            'in the ReservoirDepenency and Pressure Forecast portions of the model. Once
            'implementation of these routine were considered complete it was decided that the
            'already built pressure calculation system would probably provide the functionality
            'suggested by ExistsInSystem. Subsequently Exists In system is to be deleted from
            'the database for the prospect library and any logic relating to it will not be
            'employed in the ReservoirDepenency and Pressure Forecast portions of the model.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ReservesPressureDependency")

            ' Canvas positions are ftdouble rather than integer, so a fractional position such as
            ' 12.5 survives a save and reload.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PictureBoxTop")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PictureBoxLeft")

            ' Gas composition is stored as one column per component rather than one row per
            ' component. Adding a component therefore means adding a column here.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C1")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C2")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C3")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C4")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C5")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C6")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_C7")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_CO2")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_N2")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_H2S")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gas_SpecificGravity")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilDensity_API")
            ' The correlation flag is stored beside the Gas_ component columns rather than
            ' replacing them, so a row keeps both the flag and the component values.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "GasCompBasedOnCorrelation")

            ' Remarks is this table's only ftMemo column, and GUIWells ends with the same column.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftMemo, "Remarks")

            '**************************************************************************
            'Used to charecterize HistoricRun HFields:
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "HCField")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ParentContainer")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ShapeID")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "FillColor")
            'low level choice of colour:
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PictogramSize")

            'Text properties moved from the Text table: 20240313 
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TextFontFamilyName")
            ' The font size is ftdouble, so fractional point sizes such as 10.5 are kept as
            ' entered.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "TextFontSizeInPoint")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "TextIsBold")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "TextIsItalic")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TextColorName")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TextPosition")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "RotationAngle")
        End With

        ' The definition is handed to the database only here, after every column has been
        ' constructed. A column created after this call is not part of this update.
        newTableDefinition.UpdateDatabase()

    End Sub
    ''' <summary>
    ''' Builds the GUIWells definition in the same pattern as GUIReservoirs: an id column, then Run
    ''' and the entity column (Well) with index settings, then the well settings. The whole
    ''' definition is applied by one UpdateDatabase call at the end.
    ''' </summary>
    Private Sub UpdateGUIWellsTable()
        'Creates (if it doesn't already exist) or redefines (if it already exists) the GUI Wells table:
        'Table contents: wells ID's and properties assigned to that well
        Dim newTableDefinition As New DatabaseTableSpecification(Me, "GUIWells", True)

        newTableDefinition.AddIdColumn()
        'Surely - unlike other fields - we should be thinking about well names > 50 characters?
        newTableDefinition.OracleSizeSpecification = "1M"
        Dim newColumnDefinition As ColumnSpecification

        '********************************************************************
        'This section is replicated in GUIreservoirs:
        '********************************************************************
        With newTableDefinition
            ' Run gets the same clustered setting as in GUIReservoirs, and Well below takes the
            ' setting that Reservoir has there. Keep the pairs matched if either table changes.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Run")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Well")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "OmitFromImpactReport")

            'Wiell should be the main guide to the entity but these should be known
            'given Q6, Q7, and Q3
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Reservoir")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Parent")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Network")


            'properties used in stochastic or scenario runs (see history):
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "InStochasticReserves")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "InStochasticRates")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "InStochasticDurations")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "ReportFlowPressureRelation")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialPI")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "InflowEquation")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GPP_A")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GPP_F")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ReservoirWellDatumShift")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ResWellDatumShiftOption")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ProdIntervalLength")
            ' DateOnProduction is ftDate. The stochastic switches above are ftBoolean, so each of
            ' them holds only an on or off value.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "DateOnProduction")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WeightFactor")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "InitialFreeGLR")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasBreakThroughHalfLife")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasBreakThroughStart")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WellEquilibriumFGLR")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "UseGasDecline")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "GasOptionWithDecline")




            ' Enabled is declared ftString, not ftBoolean like DisabledInScenario and the other
            ' on/off columns. Anything read from it comes back as text and is not turned into a
            ' boolean by this definition.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Enabled")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WellUptime")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxOilRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxWaterRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxLiquidRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxGasRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxProdGasRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MaxLiftGasRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasLiftTargetTGLR")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "TGLRonlyBelowMaxLiftGas")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UdfOilWeight")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UdfWaterWeight")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UdfProdGasWeight")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UdfLiftGasWeight")

            'Power parameters (simpler emissions contributions):


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedConstant")
            ' The power columns are one constant plus one PowerUsedPer column per stream: oil,
            ' total gas, lift gas, water, injected gas and injected water. Covering another stream
            ' means adding another PowerUsedPer column alongside these.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerOil")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerTotalGas")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerLiftGas")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerWater")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerInjGas")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PowerUsedPerInjWater")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "AbandonmentBSW")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "AbandonmentGOR")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "AbandonmentOilRate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "AbandonmentGasRate")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ProdModel")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "DeclineFitMethod")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "AutoFitFailed")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "IncrementalProfile")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ProfileType")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "IncrementRecipient")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "SingleWellForIncAcc")


            ' TableRun keeps ftSimpleOnly, the same setting it has in GUIReservoirs.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableRun")
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableEntity")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Drawdown")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableIndexVariable")


            'This table calles cannot be uniquely defined by Run and Well (as there are more than one)
            'This means that additional keys will have to be added

            'NEW PARTICULARS:
            '20231129 - new option function [currently all variables are tables, this may be an issue for wells and not pipes, injectors(probably), or sep/com
            '[so TableStart... is aliased as TableEntity and TableUse can be satisfied as Table or function]

            '20240308 - new option function name column 

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableStartOption")
            ' TableStartValue, the Join columns and HonourTableShutInPeriods below match the
            ' GUIReservoirs columns in both name and type.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "TableStartValue")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TableJoinOption")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "JoinTableCumulative")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "JoinHistoricalCumulative")
            'End Of NEW PARTICULARS


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UptimeUsedInProductionTable")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "TableIsAdjustable")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "HonourTableShutInPeriods")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "RateMultiplier")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ReservesMultiplier")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ValueMultiplier")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "OilcutDeclineEquation")
            ' The _cut, _rate and _Gasrate groups share one shape: a decline equation name, ac,
            ' bc, UR, a cumulative at plateau start, a value on plateau, a plateau fraction and a
            ' start option. A parameter added to one group has to be added to all three for them
            ' to stay parallel.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ac_cut")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "bc_cut")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UR_cut")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumOilAtPlateauStart_cut")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilCutOnPlateau")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PlateauFraction_cut")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "IndependentRateAndCutDeclines")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "DeclineLiquidCalculationType")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "OilCutPredictionStartOption")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "LiquidRate_Initial")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "LiquidRate_Terminal")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "LiquidRateStartOption")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "OilrateDeclineEquation")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ac_rate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "bc_rate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UR_rate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumOilAtPlateauStart_rate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilRateOnPlateau")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PlateauFraction_rate")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "OilRatePredictionStartOption")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "GasrateDeclineEquation")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ac_Gasrate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "bc_Gasrate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "UR_Gasrate")
            ' This gas column ends in _rate, not _Gasrate like its neighbours, so the suffix alone
            ' does not pick out the gas group.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumGasAtPlateauStart_rate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "GasRateOnPlateau")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PlateauFraction_Gasrate")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "GasRatePredictionStartOption")



            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CgrConstant")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WgrConstant")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Cgr_Terminal")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Wgr_Terminal")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "CgrWgrStartOption")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "TubingName")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "ControllablePressureDrop")
            'The next 2 constraints have to match naming convention as the code is interogated in
            'ExReGuideIThinkIDidThis in the EX (well) Class
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "BhpLimit")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ThpLimit")


            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "CalculateThp")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "ProduceAtTableRates")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "LocalReservoirPressureOption")

            ' Unit box items require so much structure that we probably have to code their location
            ' (new text boxes will be added via the gui so a palette could contain fancy buttons that
            ' interact with the canvas - some write to the db software just needs to write ordinary
            ' data to cells)

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumOilAtPredictionStart")
            ' The cumulatives at prediction start are one ftdouble column per stream: oil, gas,
            ' water, produced gas, injected gas, injected water and, below, lift gas.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumGasAtPredictionStart")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumWaterAtPredictionStart")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumProdGasAtPredictionStart")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumInjGasAtPredictionStart")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumInjWaterAtPredictionStart")
            'This should technically be part of production summary but it may be usefully input given the IA limitations
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumLiftGasAtPredictionStart")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CumOperatingDaysAtPredStart")
            ' The read-from-history flag is stored beside three separate ftDate columns and a text
            ' database name, and each is set independently of the others.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "ReadCumsAtPredStartFromHist")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "DateHistCumsHaveBeenReadFor")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "DateHistCumsHaveBeenReadOn")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "DateHistCumsActuallyAvailable")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "DBfromWhichHistCumsRead")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "OilUR_Limit")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "ProducedGasUR_Limit")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "GorStartOption")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gor_Initial")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Gor_Terminal")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "MinimumDaysShutInIfChoked")


            ' The sign-off columns come in name and date pairs: CompletedBy with CompletedDate,
            ' ApprovedBy with ApprovedDate, and EndorsedBy with EndorsedDate. A further stage
            ' would need both a name and a date column.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "CompletedBy")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "CompletedDate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ApprovedBy")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "ApprovedDate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "EndorsedBy")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "EndorsedDate")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Project")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ProjectGroupOverriding")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftBoolean, "DisabledInScenario")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "APIatZeroCumOil")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "delAPI_delCumOil")

            '20230719 - Activity and production linkage should be added here - then just subsumed into production.
            ' just a cost, may add whatever timing in future
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "Cost")
            ' Cost is a bare ftdouble, and its currency is held as text in CurrencyUnit. Two rows
            ' with different units cannot be summed directly.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "CurrencyUnit")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "CashFlow")

            'just leaving a place to mark the contribution to the count of wells (multiple count for a mulit well per sp entity)
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "WellCountContribution")

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "ActivityGroup")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "CompletionLinkage")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "CompletionLag")

            ' Remarks is ftMemo here as in GUIReservoirs, and it is the last column defined before
            ' the update.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftMemo, "Remarks")

        End With


        ' Every GUIWells column is constructed before this single call. Anything defined after it
        ' is not included in this update.
        newTableDefinition.UpdateDatabase()

    End Sub
    ''' <summary>
    ''' TimeStepsSpecifications has no AddIdColumn call, unlike the GUI tables. Its Run column is
    ''' set to ftClusteredOrSimple instead of ftClusteredIndexOrPartOfIndexOrientedTable.
    ''' </summary>
    Private Sub UpdateTimeStepsSpecificationsTable()

        'A table that will define simulation time increments.  By defauly a default will be used.
        Dim newTableDefinition As New DatabaseTableSpecification(Me, "TimeStepsSpecifications", True)

        Dim newColumnDefinition As ColumnSpecification

        With newTableDefinition

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "Run")
            ' Run is the only column in this table with an index setting. The date and step
            ' columns have none.
            newColumnDefinition.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

            ' If and when assertion 1 on P45 of my thesis is relaxed it will be necessary to rethink the code

            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "StartDate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftDate, "EndDate")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftString, "StepLengthUnit")
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftdouble, "PrimaryStepLength")
            ' SubstepsPerPrimaryStep is the only ftInteger column in these three tables, so it
            ' holds whole counts only. PrimaryStepLength is ftdouble and can be fractional, and
            ' its unit is stored separately as text in StepLengthUnit.
            newColumnDefinition = New ColumnSpecification(newTableDefinition, FutureDataType.ftInteger, "SubstepsPerPrimaryStep")
        End With

        ' All five TimeStepsSpecifications columns are defined before this call, which is the only
        ' point where the definition reaches the database.
        newTableDefinition.UpdateDatabase()

    End Sub
#End Region

End Class
