' Defines the database schema for per-run profile results, payments and GUI layout tables, and
' performs a one-off data migration into one of them. Each Update…Table method follows the same
' pattern: it builds a DatabaseTableSpecification bound to this database, creates
' ColumnSpecification objects that take that spec in their constructor, sets IndexRequirements on
' the key columns, and finally calls UpdateDatabase. Apart from setting IndexRequirements, the
' column variables are never used again, so passing the spec to the constructor is the only thing
' linking a column to its table. UpdateImagesTable also keeps its spec in ImagesMainTable.
' ConvertHCFieldsToTable queries GUIHCFields, so that table must already exist (as created by
' UpdateGUIHCFieldsTable) before the conversion runs.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Data.SqlServerCe
Imports System.Data.OleDb
Imports SpreadsheetGear
Imports FutureTypes
Imports Highs
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms
Imports System.Xml.Serialization
Imports System.IO.Compression
Imports FutureUtilities
Imports Syncfusion.Licensing
Imports System.Data.SqlClient
Imports Syncfusion.WinForms.ListView

Partial Public Class FUTUREDatabase
  Inherits GenericWriteableDatabase


  ''' <summary>
  ''' Builds the ProfileArrays table, keyed by the Run and Name string columns. Apart from a few
  ''' scalar date and flag columns, every column is a binary large object. Each row therefore
  ''' carries whole blobs of values for one run and name, and adding a new quantity means adding a
  ''' column here rather than adding rows.
  ''' </summary>
  Private Sub UpdateProfileArraysTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "ProfileArrays", True)
    ' The size string is set on the spec before any columns are attached. Only PaymentsMade sets
    ' it too; the GUI and Images tables leave it unset.
    tableSpec.OracleSizeSpecification = "1M"
    Dim tRunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    ' Run takes the strongest index requirement and Name, on the next line, the companion one, so
    ' the two can form a composite index-oriented key. Changing either requirement changes how the
    ' table is keyed.
    tRunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
    Dim tNameCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Name")
    tNameCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
    Dim tEntityIdCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "EntityId")
    ' EntityId gets a simple index only and is never part of the index-oriented key, so lookups by
    ' entity still have an index without widening the key.
    tEntityIdCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
    ' These two date columns and the three booleans that follow are ordinary scalar values stored
    ' alongside the blobs in the same row.
    Dim tDateOfFirstDataCol As New ColumnSpecification(tableSpec, FutureDataType.ftDate, "DateOfFirstData")
    Dim tDateOfLastDataCol As New ColumnSpecification(tableSpec, FutureDataType.ftDate, "DateOfLastData")
    Dim tUsesCompressedArraysCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "UsesCompressedArrays")
    Dim tRatesCalculatedFromCumulativesCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, _
                                                                 "RatesCalculatedFromCumulatives")
    Dim tNoCompositionDataCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "NoCompositionData")

    ' From here on every column is ftBinaryLargeObject, DatePoint included. In this table even the
    ' dates live in a blob rather than in one row per date.
    Dim tDatePointCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "DatePoint")
    Dim tOilCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Oil")
    ' Most flow quantities come as a pair: a base column and a matching PerCalendarDay column.
    ' When adding a quantity, add both columns so the pattern stays consistent.
    Dim tOilPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "OilPerCalendarDay")
    Dim tCondensateCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Condensate")
    Dim tCondensatePerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "CondensatePerCalendarDay")
    Dim tTotalGasCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "TotalGas")
    Dim tTotalGasPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "TotalGasPerCalendarDay")
    Dim tWaterCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Water")
    Dim tWaterPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "WaterPerCalendarDay")
    Dim tLiquidCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Liquid")
    Dim tLiquidPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "LiquidPerCalendarDay")
    Dim tLiftGasCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "LiftGas")
    Dim tLiftGasPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "LiftGasPerCalendarDay")
    Dim tProducedGasCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ProducedGas")
    Dim tProducedGasPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "ProducedGasPerCalendarDay")
    Dim tInjectionGasCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "InjectionGas")
    Dim tInjectionGasPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "InjectionGasPerCalendarDay")
    Dim tSolutionGasCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "SolutionGas")
    Dim tSolutionGasPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "SolutionGasPerCalendarDay")
    Dim tInjectionWaterCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "InjectionWater")
    Dim tInjectionWaterPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "InjectionWaterPerCalendarDay")
    Dim tReservoirOrInPressureCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                "ReservoirOrInPressure")
    Dim tOutPressureCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "OutPressure")
    Dim tLocalReservoirPressureCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                              "LocalReservoirPressure")

    ' Operating time and well-count columns are blobs as well, not integers, so they follow the
    ' same per-row storage as the flow quantities.
    Dim tOperatingDaysCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "OperatingDays")
    Dim tUptimeFractionCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "UptimeFraction")
    Dim tActiveWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ActiveWells")
    Dim tAbandonedWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "AbandonedWells")
    Dim tFlowingWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "FlowingWells")
    Dim tProducingWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ProducingWells")
    Dim tInjectingWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "InjectingWells")
    Dim tShutInWellsCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ShutInWells")

    ' One blob column per gas component, plus gravity, density and choke columns. The
    ' NoCompositionData flag declared earlier is stored in the same row.
    Dim tGas_C1 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C1")
    Dim tGas_C2 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C2")
    Dim tGas_C3 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C3")
    Dim tGas_C4 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C4")
    Dim tGas_C5 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C5")
    Dim tGas_C6 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C6")
    Dim tGas_C7 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_C7")
    Dim tGas_CO2 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_CO2")
    Dim tGas_N2 As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_N2")
    Dim tGas_H2S As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_H2S")
    Dim tGas_Other As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_Other")
    Dim tGas_SpecificGravity As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Gas_SpecificGravity")
    Dim tOilDensity_SG As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "OilDensity_SG")
    Dim tChoke_64thInch As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Choke_64thInch")

    ' Capacity columns have no PerCalendarDay partner, unlike the flow columns above.
    Dim tOilCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "OilCapacity")
    Dim tTotalGasCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "TotalGasCapacity")
    Dim tProducedGasCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ProducedGasCapacity")
    Dim tLiftGasCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "LiftGasCapacity")
    Dim tInjectionGasCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "InjectionGasCapacity")
    Dim tWaterCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "WaterCapacity")
    Dim tInjectionWaterCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "InjectionWaterCapacity")
    Dim tLiquidCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "LiquidCapacity")

    ' From this group onward, quantities come as triples: the value, its PerCalendarDay form and
    ' its Capacity.
    Dim tUserFluidCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "UserFluid")
    Dim tUserFluidPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                               "UserFluidPerCalendarDay")
    Dim tUserFluidCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                         "UserFluidCapacity")

    Dim tPowerSuppliedCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "PowerSupplied")
    Dim tPowerSuppliedPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "PowerSuppliedPerCalendarDay")
    Dim tPowerSuppliedCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                             "PowerSuppliedCapacity")

    Dim tPowerUsedCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "PowerUsed")
    Dim tPowerUsedPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "PowerUsedPerCalendarDay")
    Dim tPowerUsedCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                         "PowerUsedCapacity")

    Dim tPowerGeneratedCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "PowerGenerated")
    Dim tPowerGeneratedPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                    "PowerGeneratedPerCalendarDay")
    Dim tPowerGeneratedCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                              "PowerGeneratedCapacity")
    Dim tGHGCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "GHG")
    Dim tGHGPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "GHGPerCalendarDay")
    Dim tGHGCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "GHGCapacity")
    Dim tLiftGasUsedCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "LiftGasUsed")
    Dim tLiftGasUsedPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "LiftGasUsedPerCalendarDay")
    Dim tLiftGasUsedCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                           "LiftGasUsedCapacity")

    Dim tVoidageCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Voidage")
    Dim tVoidagePerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "VoidagePerCalendarDay")
    Dim tVoidageCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "VoidageCapacity")
    Dim tReplacementCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "Replacement")
    Dim tReplacementPerCalendarDayCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                                   "ReplacementPerCalendarDay")
    Dim tReplacementCapacityCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject,
                                                           "ReplacementCapacity")
    ' Called once, after every column has been attached, so the spec it applies holds the full
    ' column list built above.
    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' ProfileEntityTypes stores one row per run and entity, holding the entity's type, its start
  ''' date and its parent names as plain strings. Only Run carries an index requirement here, and it
  ''' uses the clustered-or-simple option rather than the index-oriented one.
  ''' </summary>
  Private Sub UpdateProfileEntityTypesTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "ProfileEntityTypes", True)
    Dim tRunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    tRunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
    Dim tEntityCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Entity")
    Dim tTypeCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Type")
    Dim tStartDateCol As New ColumnSpecification(tableSpec, FutureDataType.ftDate, "StartDate")
    Dim tParentFieldCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ParentField")
    Dim tParentReservoirCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ParentReservoir")
    Dim tParentNodeCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ParentNode")
    Dim tParentProjectCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ParentProject")
    Dim tParentProjectGroupCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ParentProjectGroup")
    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' PaymentsMade stores one scalar row per payment, entity and date, with a double amount and a
  ''' currency string. Unlike ProfileArrays, dates and amounts are individual columns, not blobs.
  ''' </summary>
  Private Sub UpdatePaymentsMadeTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "PaymentsMade", True)
    tableSpec.OracleSizeSpecification = "1M"
    Dim tRunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    tRunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
    Dim tPaymentNameCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "PaymentName")
    Dim tEntityNameCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "EntityName")
    ' EntityName and CashFlow each get a simple index only, in addition to the clustered-or-simple
    ' index on Run.
    tEntityNameCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
    Dim tDatePointCol As New ColumnSpecification(tableSpec, FutureDataType.ftDate, "DatePoint")
    Dim tCashFlowCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "CashFlow")
    tCashFlowCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
    Dim tCashAmountCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "CashAmount")
    Dim tCurrencyUnitCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "CurrencyUnit")

    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' GUINetworks stores per-run, per-network display settings. These cover window geometry as
  ''' integers, colours, background image and map placement as doubles, and a few calculation
  ''' settings stored as strings, doubles and booleans.
  ''' </summary>
  Private Sub UpdateGUINetworksTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "GUINetworks", True)
    ' The GUI tables add an Id column before the other columns; the profile and payment tables do
    ' not.
    tableSpec.AddIdColumn()
    Dim tIrunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    ' Run and Network use the same index pairing as Run and Name in ProfileArrays.
    tIrunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
    Dim tNetworkCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Network")
    tNetworkCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
    Dim tTypeCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Type")
    Dim tQuickViewsCol As New ColumnSpecification(tableSpec, FutureDataType.ftMemo, "QuickViews")
    Dim tBoundaryPressureCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BoundaryPressure")
    Dim tUptimeFactorsIndependentCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "UptimeFactorsIndependent")
    Dim tCalculationTypeCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "CalculationType")
    Dim tWindowLeftCol As New ColumnSpecification(tableSpec, FutureDataType.ftInteger, "WindowLeft")
    Dim tWindowTopCol As New ColumnSpecification(tableSpec, FutureDataType.ftInteger, "WindowTop")
    Dim tWindowHeightCol As New ColumnSpecification(tableSpec, FutureDataType.ftInteger, "WindowHeight")
    Dim tWindowWidthCol As New ColumnSpecification(tableSpec, FutureDataType.ftInteger, "WindowWidth")
    ' The stored column name is spelled BackColour even though the variable says Color. Only the
    ' string matters to the schema, so renaming the variable is harmless, but changing the string
    ' changes the column.
    Dim tBackColorCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackColour")
    Dim tBackColorNameCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackColorName")
    Dim tFitImageToMapCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "FitImageToMap")
    Dim tNodeIconZoomFactorCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "NodeIconZoomFactor")
    Dim tStraightLinesCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "StraightLines")
    Dim tRemarksCol As New ColumnSpecification(tableSpec, FutureDataType.ftMemo, "Remarks")
    Dim tBackgroundImageGuidCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackgroundImageGuid")
    Dim tNodeDisplayTypeCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "NodeDisplayType")
    ' SimplexEPS is a plain double setting per network, stored next to the display columns.
    Dim tSimplexEPSCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "SimplexEPS")
    Dim tUseUllageFromWellDowntimeCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "UseUllageFromWellDowntime")

    ' These eleven columns, from BackColorHTML to MapHeight, are repeated with the same names and
    ' types in GUIReservoirsContainers.
    Dim tBackColorHTMLCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackColorHTML")
    Dim tIsImageFixedAspectRatioCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "IsImageFixedAspectRatio")
    Dim tBackgroundImageTopCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageTop")
    Dim tBackgroundImageLeftCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageLeft")
    Dim tBackgroundImageWidthCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageWidth")
    Dim tBackgroundImageHeightCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageHeight")
    Dim tBackgroundImageAngleCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageAngle")
    Dim tMapTopCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapTop")
    Dim tMapLeftCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapLeft")
    Dim tMapWidthCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapWidth")
    Dim tMapHeightCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapHeight")
    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' GUIReservoirsContainers is a reduced form of GUINetworks. It has the same Id/Run key pattern
  ''' and the shared image and map block, but no window geometry, Type or calculation settings.
  ''' </summary>
  Private Sub UpdateGUIReservoirsContainersTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "GUIReservoirsContainers", True)
    tableSpec.AddIdColumn()
    Dim tIrunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    tIrunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
    Dim tReservoirsContainerCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ReservoirsContainer")
    tReservoirsContainerCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
    Dim tQuickViewsCol As New ColumnSpecification(tableSpec, FutureDataType.ftMemo, "QuickViews")
    Dim tStraightLinesCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "StraightLines")
    Dim tRemarksCol As New ColumnSpecification(tableSpec, FutureDataType.ftMemo, "Remarks")
    Dim tBackgroundImageGuidCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackgroundImageGuid")
    Dim tBackColorHTMLCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "BackColorHTML")
    Dim tIsImageFixedAspectRatioCol As New ColumnSpecification(tableSpec, FutureDataType.ftBoolean, "IsImageFixedAspectRatio")
    Dim tBackgroundImageTopCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageTop")
    Dim tBackgroundImageLeftCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageLeft")
    Dim tBackgroundImageWidthCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageWidth")
    Dim tBackgroundImageHeightCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageHeight")
    Dim tBackgroundImageAngleCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BackgroundImageAngle")
    Dim tMapTopCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapTop")
    ' The variable is named tLeftCol but the column is MapLeft, matching the name used in
    ' GUINetworks.
    Dim tLeftCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapLeft")
    Dim tMapWidthCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapWidth")
    Dim tMapHeightCol As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "MapHeight")
    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' Images is not scoped by run: its key is ImageGUID alone, with the clustered or index-oriented
  ''' requirement. The image itself is a blob, and its placement is given by two corner points
  ''' stored as doubles.
  ''' </summary>
  Private Sub UpdateImagesTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "Images", False)
    Dim tImageGuidCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "ImageGUID")
    tImageGuidCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
    ' The standard item columns are attached right after the key column and before the image
    ' columns, which fixes their position in the spec's column list.
    AddStandardDatabaseItemColumnsTo(tableSpec)
    Dim tImageFileCol As New ColumnSpecification(tableSpec, FutureDataType.ftBinaryLargeObject, "ImageFile")
    Dim tTopLeftXCoord As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "TopLeftXCoord")
    Dim tTopLeftYCoord As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "TopLeftYCoord")
    Dim tBottomRightXCoord As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BottomRightXCoord")
    Dim tBottomRightYCoord As New ColumnSpecification(tableSpec, FutureDataType.ftdouble, "BottomRightYCoord")
    tableSpec.UpdateDatabase()
    ' Assigned only after UpdateDatabase returns. If the update throws, ImagesMainTable keeps its
    ' previous value instead of pointing at an unapplied spec.
    ImagesMainTable = tableSpec
  End Sub

  ''' <summary>
  ''' GUIHCFields holds only Id, Run and HCField. Its rows are filled by ConvertHCFieldsToTable from
  ''' the HCField values already in GUIReservoirs.
  ''' </summary>
  Private Sub UpdateGUIHCFieldsTable()
    Dim tableSpec As New DatabaseTableSpecification(Me, "GUIHCFields", True)
    tableSpec.AddIdColumn()
    Dim tIrunCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "Run")
    tIrunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
    Dim tHCFieldCol As New ColumnSpecification(tableSpec, FutureDataType.ftString, "HCField")
    tHCFieldCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
    tableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' Copies the distinct run and field pairs from GUIReservoirs into GUIHCFields, but only while
  ''' GUIHCFields is empty.
  ''' </summary>
  Private Sub ConvertHCFieldsToTable()
    ' To keep the build as simple as possible we only populated the GUIHCFields table
    Dim tsql As String
    Dim rsFields As FutureRecordSet
    ' To keep the build as simple as possible we only populated the GUIHCFields table
    ' The code below does the population the first time if the GUIHCFields table is empty

    tsql = "SELECT HCField FROM GUIHCFields"
    ' If any row exists, the method treats the conversion as already done and returns, so repeat
    ' calls leave existing data untouched.
    rsFields = OpenReadOnlyRecordSet(tsql)
    If (rsFields.EOF = False) Then
      rsFields.Close()
      rsFields = Nothing
      Exit Sub
    End If
    ' Closed here because the same variable is reused for the second query.
    rsFields.Close()

    ' DISTINCT applies to the pair, so one field name under two runs yields two rows. For example,
    ' source rows (R1,A), (R1,A) and (R2,A) produce two inserts.
    tsql = "SELECT DISTINCT Run, HCField FROM GUIReservoirs"
    rsFields = OpenReadOnlyRecordSet(tsql)
    If (rsFields.EOF = False) Then
      ' The insertion is configured once. AddField declares both fields and their types using the
      ' first record's values, then each loop pass only changes the values and submits. Setup
      ' happens only inside the EOF check, so an empty GUIReservoirs builds no insertion at all.
      With New SqlInsertion(Me)
        .TableName = "GUIHCFields"
        .AddField("Run", rsFields.Fields("Run").Value, FutureDataType.ftString)
        .AddField("HCField", rsFields.Fields("HCField").Value, FutureDataType.ftString)
        Dim tHCField As String
        While rsFields.EOF = False
          ' A null HCField becomes an empty string here and is skipped by the length test, so a
          ' row such as (R1, NULL) inserts nothing.
          tHCField = RemoveDBNullsFromString(rsFields.Fields("HCField").Value, "")
          If Len(tHCField) > 0 Then
            .ChangeValue("Run", rsFields.Fields("Run").Value)
            .ChangeValue("HCField", tHCField)
            ' Each record is submitted as soon as its values are set, giving one insert per kept
            ' row rather than a batch.
            .SubmitSingleRecordImmediately()
          End If
          ' MoveNext sits outside the If, so skipped rows still advance the cursor. Without this,
          ' an empty field name would loop forever.
          rsFields.MoveNext()
        End While
      End With
    End If
    ' Reached on both the empty and non-empty source paths, so the second recordset is always
    ' closed.
    rsFields.Close()
    rsFields = Nothing
  End Sub



End Class
