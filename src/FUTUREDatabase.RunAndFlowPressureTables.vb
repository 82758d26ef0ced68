' Declares the database tables for runs, links to their previous versions, adjustable tables, and
' flow, pressure and cumulative results, as part of FUTUREDatabase. Each private Update method
' builds a DatabaseTableSpecification bound to this database. It attaches typed
' ColumnSpecification objects by passing the table to each constructor, marks the key columns with
' index requirements, and then calls UpdateDatabase to apply the specification. The methods share
' no state, except that UpdateRunsTable keeps its specification in RunsMainTable; every other
' specification is a local that goes out of scope when its method ends. Within each method the
' order is fixed: all columns and their index settings are in place before UpdateDatabase runs.
Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase


#Region "SpecifyDatabaseTables"

    ''' <summary>
    ''' Specifies the Runs table, whose rows are keyed by the Run string and hold a run's names,
    ''' scenario and parent links, dates and step settings, option flags, approval and lock details,
    ''' window placement, correlation inputs and summary counts. Only Run, ParentRun and FolderID
    ''' carry index requirements here. The finished specification is kept in RunsMainTable after the
    ''' update.
    ''' </summary>
    Private Sub UpdateRunsTable()
        ' Each ColumnSpecification below receives Rt in its constructor, and that is how it joins
        ' this table; no separate add call appears anywhere in the method.
        Dim Rt As New DatabaseTableSpecification(Me, "Runs", True)
        Dim Col As ColumnSpecification
        ' Col is a reused handle. It refers to the most recently created column only so that
        ' column's settings can be changed before the next assignment replaces it.
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "DBformat")
        Dim RunCol As ColumnSpecification
        ' Run gets its own variable because it is the key column. In every table in this file the
        ' Run column carries an index requirement, and in all but AdjustableTables it is the
        ' clustered-or-index-oriented kind.
        RunCol = New ColumnSpecification(Rt, FutureDataType.ftString, "Run")
        RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "RunName")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "LongName")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "RunType")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "Size_MB")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ParentRun")
        ' Set through Col right after construction, while Col still refers to ParentRun; moving
        ' this line below the next assignment would attach the simple index to ParentScenario
        ' instead.
        Col.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ParentScenario")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ScenarioName")

        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "ScenarioIsEditable")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "IndexNumber")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "CaseName")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "ImpactsReported")

        Dim RunCol1 As ColumnSpecification
        ' FolderID is stored as ftdouble rather than ftInteger, as used for IndexNumber. It gets a
        ' separate variable only so its simple-only index can be set.
        RunCol1 = New ColumnSpecification(Rt, FutureDataType.ftdouble, "FolderID")
        RunCol1.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        Col = New ColumnSpecification(Rt, FutureDataType.ftMemo, "Description")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "InputDB")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "OutputDB")
        ' Dates use ftDate, while the step and output step lengths are ftdouble with their units
        ' kept in separate string columns.
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "StartDate")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "EndDate")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "StepLength")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "StepUnits")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "OutputStepLength")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "RunUnits")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "CurrencyString")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "FutureVersion")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "Colour")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "Source")
        ' Three ftDate columns record completion times, separate from the run's StartDate and
        ' EndDate.
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DateOfComputation")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DatePropsWriteComplete")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DateProfilesWriteComplete")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "Author")
        ' Window placement takes four integer columns per window (left, top, height and width),
        ' for two windows.
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "ReservoirsWindowLeft")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "ReservoirsWindowTop")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "ReservoirsWindowHeight")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "ReservoirsWindowWidth")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "WAMWindowLeft")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "WAMWindowTop")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "WAMWindowHeight")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "WAMWindowWidth")
        ' Run-level option switches are plain ftBoolean columns; nothing in this method gives them
        ' defaults.
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "TrackOilAndGasComposition")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "UseProdPerCalDayInDeclinePlot")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "UseExactDatesForNewWellsEtc")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "UseReportStepsForNewWellsEtc")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "UseCompressedProfiles")

        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "WritePermissionRule")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ReadPermissionRule")

        ' Approval and confirmation each get a boolean flag, a string for who acted and a date.
        ' DescriptionOfApproval is ftMemo, the same type as Description.
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "FrozenFlag")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ApprovedAndFrozenBy")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DateOfApproval")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "ConfirmedFlag")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "ConfirmedBy")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DateOfConfirmation")
        Col = New ColumnSpecification(Rt, FutureDataType.ftMemo, "DescriptionOfApproval")

        ' Lock details span three columns of two types: a session string, a user name string and a
        ' lock date.
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "SessionID")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "NameOfUserLockingRun")
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "DateTimeRunLocked")


        ' The CurrentCopy_ group records when the copy was made and the source database and run
        ' names it came from.
        Col = New ColumnSpecification(Rt, FutureDataType.ftDate, "CurrentCopy_DateCreated")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "CurrentCopy_SourceDB")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "CurrentCopy_SourceRunName")

        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "AT_LinearInterpInLiquid")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "DisableInteractiveDecline_b")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "ShowWellTestsInDeclineCharts")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "UseProjectGroups")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "MinimumDaysShutIn")

        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "RunNamePriorToBackupOrDelete")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "BackupCopy")

        Dim c2 As ColumnSpecification
        ' c2 is kept so the earlier name ContinueAfterCalculationFailure can be added to OldNames.
        ' The specification then carries both the current and the former name of this column.
        c2 = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "ContinueAfterCalcFailure")
        c2.OldNames.Add("ContinueAfterCalculationFailure")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "AlwaysProduceAtTableRates")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "HistoricalSpectre")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "WellTestSpectre")

        ' Six ftInteger count columns; nothing in this file computes their values.
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfWells")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfReservoirs")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfNodes")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfChanges")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfCurbs")
        Col = New ColumnSpecification(Rt, FutureDataType.ftInteger, "NumberOfProjects")

        ' Nine ftdouble correlation columns follow in three groups of three, each group covering
        ' rates, reserves and durations. They are followed by three probability columns for the
        ' same three kinds.
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "InterFieldRatesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "InterFieldReservesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "InterSeqDurationsCorrel")

        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraFieldRatesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraFieldReservesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraFieldDurationsCorrel")

        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraResRatesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraResReservesCorrel")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "IntraSeqDurationsCorrel")

        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "DurationsProbability")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "RatesProbability")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "ReservesProbability")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "SalesEntity")
        Col = New ColumnSpecification(Rt, FutureDataType.ftBoolean, "HideProjGpOverriding")

        ' UdfName and UdfType are strings, while UdfFieldToMetricFactor and KscfGasPerBoe are
        ' doubles; these columns only hold values, and no conversion takes place in this method.
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "UdfName")
        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "UdfType")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "UdfFieldToMetricFactor")
        Col = New ColumnSpecification(Rt, FutureDataType.ftdouble, "KscfGasPerBoe")

        Col = New ColumnSpecification(Rt, FutureDataType.ftString, "LinearSolver")

        ' Applies the whole specification to the database. It comes after every column and index
        ' setting, so any new Runs column must be constructed above this call.
        Rt.UpdateDatabase()

        ' Assigned only after UpdateDatabase returns, so if the update throws, RunsMainTable is
        ' left unchanged by this method.
        Me.RunsMainTable = Rt
    End Sub

    ''' <summary>
    ''' Specifies PreviousVersionsOfRuns, which links a Run string to a PreviousVersion string with
    ''' an integer IndexNumber. No size specification is set, and the table specification is not
    ''' kept after the update.
    ''' </summary>
    Private Sub UpdatePreviousVersionsOfRunsTable()

        Dim Pt As New DatabaseTableSpecification(Me, "PreviousVersionsOfRuns", True)
        Dim PCol As ColumnSpecification
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Run")
        PCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "PreviousVersion")
        ' PreviousVersion takes the simple-or-index-oriented requirement, while Run takes the
        ' clustered-or-index-oriented one, so both link columns are indexed and IndexNumber is
        ' not.
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        ' DCol is declared only to construct the column; no setting is changed on it afterwards.
        Dim DCol As New ColumnSpecification(Pt, FutureDataType.ftInteger, "IndexNumber")
        Pt.UpdateDatabase()
    End Sub

    ''' <summary>
    ''' Specifies AdjustableTables, whose rows belong to a named table within a run. Each row holds
    ''' an X value, an OADate and Oil, Gas, Water and LiftGas values. It also holds five derivative
    ''' columns with respect to X, one for OADate and one for each of those four quantities.
    ''' </summary>
    Private Sub UpdateAdjustableTables()
        Dim Pt As New DatabaseTableSpecification(Me, "AdjustableTables", True)
        Dim PCol As ColumnSpecification
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Run")
        ' Run here uses ftClusteredOrSimple rather than the clustered-or-index-oriented
        ' requirement found in the other tables, and Name is simple-only; no
        ' OracleSizeSpecification is set for this table.
        PCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Name")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "X")
        ' OADate is an ftdouble column rather than ftDate, so it can be paired with its derivative
        ' dOADate_dX just like the other value columns.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OADate")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Oil")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Water")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "dOADate_dX")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "dOil_dX")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "dGas_dX")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "dWater_dX")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "dLiftGas_dX")
        Pt.UpdateDatabase()
    End Sub


    ''' <summary>
    ''' Specifies FlowPressureData, which holds scalar ftdouble pressures and per-operating-day
    ''' rates. These sit beside Run, Name, DatePoint, FlowType, CalculationType and an integer
    ''' OrderWritten. FlowPressureArrays below defines the same eight value names with a different
    ''' column type.
    ''' </summary>
    Private Sub UpdateFlowPressureDataTable()
        Dim Pt As New DatabaseTableSpecification(Me, "FlowPressureData", True)
        ' The "1M" size string is set before any column is added. It is assigned in this method
        ' and the two after it, and in no other method here.
        Pt.OracleSizeSpecification = "1M"
        Dim PCol As ColumnSpecification
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Run")
        PCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Name")
        ' Only Run and Name are indexed in this table. DatePoint, FlowType and CalculationType are
        ' left without an index requirement, whereas FlowPressureArrays indexes all three.
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftDate, "DatePoint")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "FlowType")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "CalculationType")
        ' OrderWritten is an integer column with no counterpart in FlowPressureArrays, so an order
        ' of writing is recorded only in this table.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftInteger, "OrderWritten")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "JunctionPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "BoundaryPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OilPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "TotalGasPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "WaterPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjWaterPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjGasPerOpDay")
        Pt.UpdateDatabase()
    End Sub

    ''' <summary>
    ''' Specifies FlowPressureArrays, which keeps the same eight quantities as FlowPressureData but
    ''' stores each one as ftBinaryLargeObject instead of a double. How the bytes in each value are
    ''' laid out is set by the code that writes them, not by this specification.
    ''' </summary>
    Private Sub UpdateFlowPressureArrays()
        Dim Pt As New DatabaseTableSpecification(Me, "FlowPressureArrays", True)
        Pt.OracleSizeSpecification = "1M"
        Dim PCol As ColumnSpecification
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Run")
        ' All five descriptive columns (Run, Name, DatePoint, FlowType and CalculationType) get
        ' index requirements here. Run takes the clustered-or-index-oriented kind and the others
        ' take simple-or-index-oriented, while the eight binary columns are not indexed.
        PCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Name")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftDate, "DatePoint")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "FlowType")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "CalculationType")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        ' Binary columns start here. Changing one of these to ftdouble would make it match
        ' FlowPressureData, but existing binary content would no longer fit the declared type.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "JunctionPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "BoundaryPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "OilPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "TotalGasPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "WaterPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "LiftGasPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "InjWaterPerOpDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftBinaryLargeObject, "InjGasPerOpDay")
        Pt.UpdateDatabase()
    End Sub

    ''' <summary>
    ''' Specifies CumulativesandPressures; the table name string uses a lowercase "and", unlike the
    ''' method name, and the string is what identifies the table. Most quantities come as a total
    ''' plus a PerCalendarDay column. From UserFluid onward they come as triples that also add a
    ''' Capacity column.
    ''' </summary>
    Private Sub UpdateCumulativesAndPressuresTable()
        Dim Pt As New DatabaseTableSpecification(Me, "CumulativesandPressures", True)
        Pt.OracleSizeSpecification = "1M"
        Dim PCol As ColumnSpecification
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Run")
        PCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "Name")
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftDate, "DatePoint")
        ' DatePoint is indexed in this table with the same requirement as Name, unlike in
        ' FlowPressureData, where it carries none.
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        PCol = New ColumnSpecification(Pt, FutureDataType.ftString, "EntityId")
        ' EntityId takes ftSimpleOnly rather than the simple-or-index-oriented requirement used
        ' for Name and DatePoint, so it is indexed but not listed as part of an index-oriented
        ' table.
        PCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        ' Nine total-and-rate pairs follow, for example Oil with OilPerCalendarDay, through
        ' InjectionWater with InjectionWaterPerCalendarDay; a new fluid added here should keep the
        ' pairing so the pattern stays uniform.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Oil")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OilPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Condensate")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "CondensatePerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "GasPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Water")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "WaterPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ProducedGas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ProducedGasPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjectionGas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjectionGasPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "SolutionGas")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "SolutionGasPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjectionWater")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjectionWaterPerCalendarDay")

        ' Three pressure columns are followed by OperatingDays, CalendarDaysInPeriod and
        ' UptimeFraction, all stored as doubles, with no relation between them enforced by this
        ' specification.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ReservoirOrInPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OutPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LocalReservoirPressure")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OperatingDays")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "CalendarDaysInPeriod")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "UptimeFraction")
        ' The well counts in this table are ftdouble, whereas the Runs table stores its counts as
        ' ftInteger.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ActiveWells2")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "AbandonedWells")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "FlowingWells")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ProducingWells")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjectingWells")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ShutInWells")


        ' The gas composition columns run from C1 to C7 and then CO2, N2, H2S and Other, followed
        ' by gas specific gravity, oil density and choke size, each as a single double with no
        ' per-day counterpart.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C1")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C2")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C3")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C4")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C5")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C6")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_C7")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_CO2")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_N2")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_H2S")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_Other")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Gas_SpecificGravity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OilDensity_API")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Choke_64thInch")
        ' Eight standalone capacity columns; here ProdGasCapacity and InjGasCapacity abbreviate
        ' the produced and injection gas names used for the totals above.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "OilCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "TotalGasCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ProdGasCapacity") 'produced gas capacity
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjGasCapacity")  'injection gas capacity
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "WaterCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "InjWaterCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiquidCapacity")

        ' From here, each quantity gets three columns: a total, a PerCalendarDay value and a
        ' Capacity value.
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "UserFluid")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "UserFluidPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "UserFluidCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerSupplied")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerSuppliedPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerSuppliedCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerUsed")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerUsedPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerUsedCapacity")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerGenerated")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerGeneratedPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "PowerGeneratedCapacity")

        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "GHG")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "GHGPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "GHGCapacity")

        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasUsed")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasUsedPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "LiftGasUsedCapacity")

        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Voidage")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "VoidagePerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "VoidageCapacity")

        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "Replacement")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ReplacementPerCalendarDay")
        PCol = New ColumnSpecification(Pt, FutureDataType.ftdouble, "ReplacementCapacity")
        ' As in the other methods, the update comes last. This specification is held only in the
        ' local Pt, so it goes out of scope when the method returns.
        Pt.UpdateDatabase()
    End Sub

#End Region

End Class
