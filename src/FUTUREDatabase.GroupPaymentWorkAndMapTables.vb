Imports FutureUtilities

Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase

#Region " Internal (cached) database structures. "
#End Region

  Private Sub UpdateWellsFlowingToNodeOrGroupTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim NodeOrGroupCol, WellCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "WellsFlowingToNodeOrGroup", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    ' Run is marked for the clustered index. NodeOrGroup and Well carry index requirements as
    ' well, so rows are keyed by run, node or group, and well. The share columns have no index.
    NewColumnRef.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    NodeOrGroupCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "NodeOrGroup")
    NodeOrGroupCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    WellCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Well")
    WellCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfProduction")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfOil")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfWater")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfTotalGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfLiftGas")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateCategoryMembershipTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim CategoryCol, EntityCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "CategoryMembership", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    ' Rows are keyed by Run, then Category and Entity. Membership has no other columns, so each
    ' row is just the link between a category and an entity.
    NewColumnRef.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    CategoryCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Category")
    CategoryCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    EntityCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Entity")
    EntityCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' The reporting group table
  ''' </summary>
  Private Sub UpdateReportingGroupTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "ReportingGroup", True)

    ' This table has an id column, so Run is only clustered or simply indexed here, not part of an
    ' index-oriented key as it is in the tables without one.
    TableSpecRef.AddIdColumn()

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    NewColumnRef.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "GroupLabel")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Entity")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "EntityType")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "ShareOfProduction")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "AndOrOptionIsAnd")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "IsOnlyCurrentYearWells")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "IsPotentialRates")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "IsGroupOfNodes")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' Adds the same eight columns to any table passed in, in this order. Calling it after a column
  ''' has been declared puts these columns after that column.
  ''' </summary>
  Private Shared Sub AddStandardDatabaseItemColumnsTo(ByVal TableSpec As DatabaseTableSpecification)
    Dim NewColumnRef As ColumnSpecification

    ' Only this column is created here; the spec for the whole table is applied later, when the
    ' caller runs UpdateDatabase.
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "Name")

    ' FolderID is a double here, the same type as FolderParent in FutureFolders, not an
    ' autonumber.
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "FolderID")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "LoadedFromAddress")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftInteger, "FileSize")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "FileLastModified")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "Owner")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "DateLoaded")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "Description")
  End Sub

  Private Sub UpdatePipelineTables()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim PipelineIDCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "PipelineTables", False)

    ''  Create a new column
    PipelineIDCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "PipelineID")
    PipelineIDCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    'Standard database item columns
    AddStandardDatabaseItemColumnsTo(TableSpecRef)

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "FLO_defn")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "WFR_defn")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "GFR_defn")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ALQ_defn")

    ' Indices 1 to 6 are filled and read, and the loops below depend on exactly that range. Adding
    ' an entity needs a new entry here and a larger upper bound in both loops.
    Dim Entities(7) As String

    Entities(1) = "FLO"
    Entities(2) = "THP"
    Entities(3) = "WFR"
    Entities(4) = "GFR"
    Entities(5) = "ALQ"
    Entities(6) = "BHP"

    Dim i As Integer
    ' Each entity gets a binary column named with an "_Array" suffix. Entities(1) = "FLO", for
    ' example, gives FLO_Array.
    For i = 1 To 6
      '  Create a new column as Long
      NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBinaryLargeObject, Entities(i) & "_Array")
    Next i

    ' This loop runs after the first, so all six "_values" memo columns follow all six "_Array"
    ' columns. FLO, for example, gives FLO_values.
    For i = 1 To 6
      '  Create a new column as memo
      NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, Entities(i) & "_values")
    Next i

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
    ' The same rule applies here: PipelinesMainTable is set only after the table has been brought
    ' up to date.
    PipelinesMainTable = TableSpecRef
  End Sub

  Private Sub UpdateRecurrentPaymentsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim PaymentNameCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "RecurrentPayments", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    NewColumnRef.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    PaymentNameCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "PaymentName")
    PaymentNameCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentNode")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "CurrencyUnit")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "CashFlowName")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "StartDate")

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "EndDate")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "PerDayTerm")

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, "Remarks")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateFlowRatePaymentTermsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "FlowRatePaymentTerms", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    RunCol = NewColumnRef
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentPayment")

    ' IndexNumber orders the terms under one ParentPayment. The only indexed column in this table
    ' is Run.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "IndexNumber")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Name")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "PaymentPerUnit")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "RateType")

    ' StartDate is stored as a double in this table, while RecurrentPayments and WorkSequences
    ' store StartDate as a date. Code reading the two tables the same way would need a conversion.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "StartDate")

    ' AppliesFromRate and AppliesUpToRate bound the flow-rate range for a term. Both are doubles,
    ' so they hold rates, not row positions.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "AppliesFromRate")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "AppliesUpToRate")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, "Remarks")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateWorkSequencesTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim SequenceNameCol, RunCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "WorkSequences", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    RunCol = NewColumnRef
    ' Run and WorkSequenceName together key this table. ConvertSequencesTable fills exactly these
    ' two columns together with StartDate and UseSimpleSequence.
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    SequenceNameCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "WorkSequenceName")
    SequenceNameCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "StartDate")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "UseSimpleSequence")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "KeepScheduleDuringCalculation")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "CurrencyUnit")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "CashFlowName")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "CostsPerDay")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateTempStringListsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim ListIdCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "TempStringLists", False)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ListId")
    ListIdCol = NewColumnRef
    ' ListId is the only indexed column. All entries of one list share a ListId and are stored one
    ' per row in ListEntry.
    ListIdCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ListEntry")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "DateCreated")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' Creates one WorkSequences row for each distinct pair of Run and Sequence in WorkItems. It
  ''' expects both tables to exist with the columns queried here.
  ''' </summary>
  Private Sub ConvertSequencesTable()
    Dim WorkSequencesCheckRS As FutureRecordSet
    Dim SelectQ As String
    Dim WorkItemsRecords As FutureRecordSet
    Dim WorkSequencesRecords As SqlInsertion
    WorkSequencesCheckRS = OpenReadOnlyRecordSet("SELECT WorkSequenceName FROM WorkSequences")
    ' Any existing WorkSequences row stops the conversion, so it only runs while that table is
    ' empty. Rows added by hand before the first call also block it.
    If Not WorkSequencesCheckRS.EOF Then
      WorkSequencesCheckRS.Close()
      WorkSequencesCheckRS = Nothing
      Exit Sub
    End If
    WorkSequencesCheckRS.Close()
    SelectQ = "SELECT DISTINCT Run, Sequence FROM WorkItems"
    WorkSequencesCheckRS = OpenReadOnlyRecordSet(SelectQ)
    ' When WorkItems is empty, nothing is inserted and WorkSequences stays empty, so the
    ' conversion is tried again on the next call.
    If Not WorkSequencesCheckRS.EOF Then
      While Not WorkSequencesCheckRS.EOF
        ' Apostrophes in Run and Sequence are doubled because both values are embedded in quoted
        ' SQL literals. Without this, a name containing an apostrophe would break the query.
        SelectQ = "SELECT StartDate, ConstraintType FROM WorkItems WHERE Run = '" & Replace(CStr(WorkSequencesCheckRS.Fields("Run").Value), "'", "''") & "' AND Sequence = '" & Replace(CStr(WorkSequencesCheckRS.Fields("Sequence").Value), "'", "''") & "' ORDER by StartDate"
        ' This query always returns at least one row, because the pair being looked up was read
        ' from the same table.
        WorkItemsRecords = OpenReadOnlyRecordSet(SelectQ)
        WorkSequencesRecords = New SqlInsertion(Me)

        WorkSequencesRecords.TableName = "WorkSequences"
        WorkSequencesRecords.AddField("Run", WorkSequencesCheckRS.Fields("Run").Value, FutureDataType.ftString)
        WorkSequencesRecords.AddField("WorkSequenceName", WorkSequencesCheckRS.Fields("Sequence").Value, FutureDataType.ftString)
        ' Only the first row is read. Because of ORDER BY StartDate, that row is the earliest
        ' item. For example, two items in one sequence, one starting at day 5 and one at day 2,
        ' give the sequence a StartDate of day 2.
        WorkSequencesRecords.AddField("StartDate", WorkItemsRecords.Fields("StartDate").Value, FutureDataType.ftDate)
        ' The choice rests on the earliest item alone. A null ConstraintType there marks the
        ' sequence as simple, and any value marks it as not simple, whatever the later items hold.
        If IsDBNull(WorkItemsRecords.Fields("Constrainttype").Value) Then
          WorkSequencesRecords.AddField("UseSimpleSequence", True, FutureDataType.ftBoolean)
        Else
          WorkSequencesRecords.AddField("UseSimpleSequence", False, FutureDataType.ftBoolean)
        End If
        ' Each sequence is inserted on its own as soon as it is built. If a call stops after the
        ' first insert, WorkSequences is no longer empty, so the check at the top skips every
        ' remaining sequence on later calls.
        WorkSequencesRecords.SubmitSingleRecordImmediately()
        ' The inner recordset is closed on every pass, so each sequence opens and releases its own
        ' reader.
        WorkItemsRecords.Close()
        WorkSequencesCheckRS.MoveNext()
      End While
    End If
    WorkSequencesCheckRS.Close()
    WorkSequencesCheckRS = Nothing
    WorkItemsRecords = Nothing
  End Sub

  Private Sub UpdateWorkItemsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim ParentScenarioCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "WorkItems", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    ParentScenarioCol = NewColumnRef
    ' WorkItems is indexed by Run only. Lookups by Run and Sequence, as in ConvertSequencesTable,
    ' filter Sequence without an index.
    ParentScenarioCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "WorkItemName")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "WorkType")

    ' Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Sequence")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "Cost")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "Duration")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "StartDate")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "FinishDate")

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, "Remarks")

    ' ConstraintType is an integer column, and a null value in it is what marks a sequence as
    ' simple during conversion.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "ConstraintType")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftDate, "ConstraintDate")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ItemColor")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "MasterItem")

    ' Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateDependencyLinksTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim ParentScenarioCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "DependencyLinks", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    ParentScenarioCol = NewColumnRef
    ParentScenarioCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    'Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Sequence")

    ' LinkID is an integer and is not indexed. Links are found through Run, and Sequence is stored
    ' beside it.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "LinkID")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Predecessor")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Successor")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "LinkType")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "LinkLag")

    ' Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' The map labels table.
  ''' </summary>
  Private Sub UpdateMapLabelsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunCol, MapLabelCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "GUIMapLabels", True)

    ' The id column comes before Run. Run and MapLabel then carry the index requirements.
    TableSpecRef.AddIdColumn()

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    RunCol = NewColumnRef
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    MapLabelCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "MapLabel")
    MapLabelCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentEntity")

    Dim TextPropertiesIfMemoIsFalse As ColumnSpecification

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextCaption")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextFontFamilyName")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "TextFontSizeInPoint")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "TextIsBold")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "TextIsItalic")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextAlignment")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextLineAlignment")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextColorName")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ShapeID")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "BaseFillColor")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "FillTransparency")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsTop")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsLeft")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsWidth")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsHeight")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "RotationAngle")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, "Remarks")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentContainer")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' The map container labels table.
  ''' </summary>
  Private Sub UpdateMapContainerLabelsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunCol, MapContainerLabelCol As ColumnSpecification

    ' The columns up to ParentContainer match those of GUIMapLabels in name and type. Columns
    ' added to one table are not added to the other.
    TableSpecRef = New DatabaseTableSpecification(Me, "GUIMapContainerLabels", True)

    TableSpecRef.AddIdColumn()

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    RunCol = NewColumnRef
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable

    ''  Create a new column
    MapContainerLabelCol = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "MapContainerLabel")
    MapContainerLabelCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentEntity")

    Dim TextPropertiesIfMemoIsFalse As ColumnSpecification

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextCaption")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextFontFamilyName")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "TextFontSizeInPoint")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "TextIsBold")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "TextIsItalic")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextAlignment")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextLineAlignment")

    ''  Create a new column
    TextPropertiesIfMemoIsFalse = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "TextColorName")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ShapeID")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "BaseFillColor")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "FillTransparency")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsTop")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsLeft")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsWidth")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "BoundsHeight")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "RotationAngle")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftMemo, "Remarks")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "ParentContainer")

    ' The columns from NestLevel onward exist only for container labels. They hold nesting depth,
    ' folded state and the sizes for the folded and unfolded states.
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftInteger, "NestLevel")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "IsFolded")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "RoundedCorners")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "CaptionHeight")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "FoldedWidth")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "FoldedHeight")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "UnfoldedWidth")

    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftdouble, "UnfoldedHeight")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' The ExportForVOLTS table.
  ''' </summary>
  Private Sub UpdateExportForVOLTSTable()
    Dim TableSpec As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunNameCol As ColumnSpecification

    ' Rows are grouped by RunNameForFUTURE, the only indexed column. Each row holds one entity's
    ' volumes for the month starting at DateAtStartOfMonth.
    TableSpec = New DatabaseTableSpecification(Me, "ExportForVOLTS", False)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "RunNameForFUTURE")
    RunNameCol = NewColumnRef
    RunNameCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "RunNameForVOLTS")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "EntityName")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "DateAtStartOfMonth")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "Oil")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "ProducedGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "InjectionGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "InjectionWater")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "ProducedWater")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "LiftGas")

    ''Make the table actually have these specifications
    TableSpec.UpdateDatabase()
  End Sub

  ''' <summary>
  ''' The ExportForPHDWin table.
  ''' </summary>
  Private Sub UpdateExportForPHDWinTable()
    Dim TableSpec As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunNameCol As ColumnSpecification

    ' This table matches ExportForVOLTS apart from the run name column, plus TotalGas and
    ' OperatingDays.
    TableSpec = New DatabaseTableSpecification(Me, "ExportForPHDWin", False)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "RunNameForFUTURE")
    RunNameCol = NewColumnRef
    RunNameCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "RunNameForPHDWin")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "EntityName")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "DateAtStartOfMonth")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "Oil")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "TotalGas")
    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "ProducedGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "InjectionGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "InjectionWater")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "ProducedWater")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "LiftGas")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "OperatingDays")

    ''Make the table actually have these specifications
    TableSpec.UpdateDatabase()
  End Sub

  Private Sub UpdateUserWindowsIDsTable()
    Dim TableSpec As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunCol As ColumnSpecification

    TableSpec = New DatabaseTableSpecification(Me, "UserWindowsIDs", False)

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "FutureUser")
    ' FutureUser is the indexed key. Each right is a separate boolean column, so a new right needs
    ' a new column here.
    RunCol = NewColumnRef
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "Administrator")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "Approver")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "Endorser")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "SubmitWells")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "SubmitNodes")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "SubmitModifications")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "Calculate")

    ''Make the table actually have these specifications
    TableSpec.UpdateDatabase()
  End Sub

  Private Sub UpdateRunAccessListsTable()
    Dim TableSpecRef As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim RunCol As ColumnSpecification

    TableSpecRef = New DatabaseTableSpecification(Me, "RunAccessLists", True)

    '  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "Run")
    RunCol = NewColumnRef
    ' Rows are found by Run. Each row names a FutureUser, a FutureUserGroup, or both, together
    ' with one WritePermission flag.
    RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "FutureUser")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftString, "FutureUserGroup")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpecRef, FutureDataType.ftBoolean, "WritePermission")

    ''Make the table actually have these specifications
    TableSpecRef.UpdateDatabase()
  End Sub

  Private Sub UpdateFutureFoldersTable()

    Dim TableSpec As DatabaseTableSpecification, NewColumnRef As ColumnSpecification
    Dim FolderNameCol, FolderParentCol As ColumnSpecification

    TableSpec = New DatabaseTableSpecification(Me, "FutureFolders", False)

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftAutoNumber, "FolderID")

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "FolderName")
    FolderNameCol = NewColumnRef
    FolderNameCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple

    ''  Create a new column
    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftdouble, "FolderParent")
    FolderParentCol = NewColumnRef
    ' FolderParent has a simple index of its own, separate from the FolderName index. It is a
    ' double, like the FolderID columns in the item tables.
    FolderParentCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "DateCreated")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "LastModified")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "Owner")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftBoolean, "FrozenFlag")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftString, "FrozenBy")

    NewColumnRef = New ColumnSpecification(TableSpec, FutureDataType.ftDate, "DateFrozen")

    ''Make the table actually have these specifications
    TableSpec.UpdateDatabase()
    ' A folder row is written only when this call created the table. Later calls find the table
    ' already present, so the row is not written again.
    If TableSpec.NewlyCreated Then
      Dim NewFolder As New Folder(Me)
      NewFolder.WritePropertiesToDatabase()
    End If

    ' The spec is cached only after UpdateDatabase, so FolderMainTable always refers to a spec
    ' that has been applied to the database.
    FolderMainTable = TableSpec
  End Sub

End Class
