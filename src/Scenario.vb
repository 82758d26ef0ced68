''' <summary>
''' A set of per-scenario properties of a model, stored as a sub-run (RunType Scenario) of the
''' model's run. Every EntityInModel with scenario properties holds one EntityInScenario for each
''' scenario of its model.
''' </summary>
Public Class Scenario
    Inherits Run

    ''' <summary>
    ''' Set once in the constructor; every Run setting in the last region is read through this
    ''' model, so a scenario cannot hold values of its own for them.
    ''' </summary>
    Private m_ParentModel As Model
    Private m_ScenarioName As String
    ''' <summary>
    ''' New scenarios start editable, and ReadPropertiesFromRecordSet also falls back to True when
    ''' the stored ScenarioIsEditable value is null.
    ''' </summary>
    Private m_IsEditable As Boolean = True
    ''' <summary>
    ''' Taken when this object is constructed and never changed in this class, so DateCreated
    ''' reports when the in-memory scenario was built, not a value read from the database.
    ''' </summary>
    Private m_DateCreated As Date = Now
    ''' <summary>
    ''' NaN is the "not set" value for all three probabilities: it is the starting value, the
    ''' fallback for null columns when reading, and it is written back unchanged by
    ''' WritePropertiesToDatabase.
    ''' </summary>
    Public Property DurationsProbability As Double = Double.NaN
    Public Property RatesProbability As Double = Double.NaN
    Public Property ReservesProbability As Double = Double.NaN
    ''' <summary>
    ''' Names of scenarios in another model that this scenario's settings are copied to.
    ''' </summary>
    Public ScenariosToMapTo As New List(Of String)
    ''' <summary>
    ''' The database run last read into this scenario, and its adjustable tables, kept while the
    ''' scenario's entities read their properties.
    ''' </summary>
    Friend Delta As DatabaseRun
    ''' <summary>
    ''' Filled in OpenAndReadDbRun before the entities read their rows and set back to Nothing at
    ''' the end of that method, so it holds data only during that read; Delta is not cleared.
    ''' </summary>
    Friend DataTableOfAllAdjustableTables As DataTable

    ''' <summary>
    ''' Joins the model's scenarios with a free default name and gives every entity with scenario
    ''' properties its properties in this scenario.
    ''' </summary>
    Public Sub New(ByVal Parent_Model As Model)
        MyBase.New(False)
        m_ParentModel = Parent_Model
        ' The search starts at the scenario count plus one and steps up past names already used;
        ' with Scenario_1 and Scenario_3 present the count is 2, so it tries Scenario_3, finds it
        ' taken, and settles on Scenario_4.
        Dim Number As Integer = Parent_Model.Scenarios.Count + 1
        Do While Parent_Model.ScenarioFoundFromName("Scenario_" & Number) IsNot Nothing
            Number += 1
        Loop
        m_ScenarioName = "Scenario_" & Number
        ' The scenario is added to the model's list before the entity loop, so it is already one
        ' of the model's scenarios while each entity's properties are set up.
        Parent_Model.Scenarios.Add(Me)
        ' The loop runs over a copy of the entity list, so changes to the model's entity
        ' collection during setup do not disturb the enumeration.
        For Each Entity As EntityInModel In Parent_Model.Entities.ToList
            If Entity.HasScenarioProperties Then
                ' AddNewScenarioEntity returns the entity's new properties object for this
                ' scenario, and New_SetupProperties is called on that same object.
                Entity.AddNewScenarioEntity(Me).New_SetupProperties()
            End If
        Next
    End Sub

    Public ReadOnly Property ParentModel As Model
        Get
            Return m_ParentModel
        End Get
    End Property

    Public Property ScenarioName As String
        Get
            Return m_ScenarioName
        End Get
        Set(ByVal value As String)
            ' The name is trimmed before any check, so " Base " is stored as "Base". Setting the
            ' current name returns early, which also keeps ScenarioFoundFromName from finding this
            ' scenario itself and throwing.
            value = Trim(value)
            If value = m_ScenarioName Then Exit Property
            If value = "" Then Throw New ApplicationException("A scenario cannot be given a blank name.")
            ' Uniqueness is whatever the model's ScenarioFoundFromName lookup treats as a match;
            ' the exception leaves the old name in place.
            If m_ParentModel.ScenarioFoundFromName(value) IsNot Nothing Then
                Throw New ApplicationException("A scenario named '" & value & "' already exists in " & m_ParentModel.Name & ".")
            End If
            m_ScenarioName = value
        End Set
    End Property

    Public Property IsEditable As Boolean
        Get
            Return m_IsEditable
        End Get
        Set(ByVal value As Boolean)
            m_IsEditable = value
        End Set
    End Property

    ''' <summary>
    ''' The database run the scenario was last read from or saved to, so Scenario(False).ID gives
    ''' its stored run ID.
    ''' </summary>
    Default Public ReadOnly Property myDBRun(ByVal RefreshOnlyInBackground As Boolean) As DatabaseRun
        Get
            Return DatabaseRunOpenedFrom(RefreshOnlyInBackground)
        End Get
    End Property

    Public ReadOnly Property IsActiveScenario As Boolean
        Get
            ' Compares references, so only this exact object counts as active, not another
            ' scenario with the same name.
            Return m_ParentModel.ActiveScenario Is Me
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' ScenariosForm puts Scenario objects straight into its list box, which shows this text,
        ' so the list shows scenario names.
        Return ScenarioName
    End Function

#Region " Entities in this scenario "
    ''' <summary>
    ''' Returns Nothing when the model has no entity of that name whose type is the given type or
    ''' derived from it; otherwise it returns that entity's properties for this scenario.
    ''' </summary>
    Private Function PropertiesOfEntityFoundFromName(ByVal EntityName As String, ByVal EntityType As Type) As EntityInScenario
        Dim Entity As EntityInModel = m_ParentModel.EntityFoundFromNameAndType_IncludingDerivedTypes(EntityName, EntityType, False)
        If Entity Is Nothing Then Return Nothing
        Return Entity.EntityInSpecifiedScenario(Me)
    End Function

    Public Function ActivityBasePropertiesFoundFromName(ByVal ActivityName As String) As ActivityBaseProperties
        ' CType passes Nothing through but throws if the entity's properties object is not of the
        ' requested properties class.
        Return CType(PropertiesOfEntityFoundFromName(ActivityName, GetType(ActivityBase)), ActivityBaseProperties)
    End Function

    Public Function WorkSequencePropsFoundFromName(ByVal WorkSequenceName As String) As WorkSequenceProperties
        Return CType(PropertiesOfEntityFoundFromName(WorkSequenceName, GetType(WorkSequence)), WorkSequenceProperties)
    End Function

    Public Function CurbPropsFoundFromName(ByVal CurbName As String) As CurbProperties
        Return CType(PropertiesOfEntityFoundFromName(CurbName, GetType(Curb)), CurbProperties)
    End Function

    ''' <summary>
    ''' Maps each work item kind to one exact properties class; any other kind gives Nothing, which
    ''' makes the eligibility search below return an empty list.
    ''' </summary>
    Private Shared Function PropertiesTypeOfWorkItem(ByVal ItemType As WorkItem.WorkItemTypes) As Type
        Select Case ItemType
            Case WorkItem.WorkItemTypes.Well : Return GetType(WellProperties)
            Case WorkItem.WorkItemTypes.Change : Return GetType(PlannedChangeProperties)
            Case WorkItem.WorkItemTypes.Curb : Return GetType(CurbProperties)
            Case WorkItem.WorkItemTypes.ActivityGroup : Return GetType(ActivityGroupProperties)
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The activities of the item's kind that no work item implements yet in this scenario.
    ''' </summary>
    Public Function GetAllActivityBasePropertiesEligibleForWorkSequence(ByVal ItemType As WorkItem.WorkItemTypes) As List(Of ActivityBaseProperties)
        Dim Eligible As New List(Of ActivityBaseProperties)
        Dim PropertiesType As Type = PropertiesTypeOfWorkItem(ItemType)
        If PropertiesType Is Nothing Then Return Eligible
        For Each Entity As EntityInModel In m_ParentModel.Entities
            If TypeOf Entity Is ActivityBase Then
                Dim Props As EntityInScenario = Entity.EntityInSpecifiedScenario(Me)
                ' The type test is an exact match, not TypeOf, so a subclass of the mapped
                ' properties class is not eligible; an activity already tied to implementation
                ' work is skipped.
                If Props.GetType Is PropertiesType AndAlso CType(Props, ActivityBaseProperties).ImplementationWork Is Nothing Then
                    Eligible.Add(CType(Props, ActivityBaseProperties))
                End If
            End If
        Next
        Return Eligible
    End Function

    Public Function GetSingleActivityPropertiesEligibleForWorkSequence(ByVal ItemType As WorkItem.WorkItemTypes) As ActivityBaseProperties
        ' Returns the first eligible activity in the model's entity order, or Nothing when none is
        ' eligible.
        Return GetAllActivityBasePropertiesEligibleForWorkSequence(ItemType).FirstOrDefault
    End Function

    ''' <summary>
    ''' The cheapest lift-gas cost over the reservoirs in this scenario; +infinity without any.
    ''' </summary>
    Public ReadOnly Property LiftGasCostMinimum As Double
        Get
            ' Starting at +infinity lets the first reservoir always set the minimum; with costs
            ' 2.5 and 1.8 the result is 1.8. A NaN cost never compares lower, so it is never
            ' chosen.
            Dim Minimum As Double = Double.PositiveInfinity
            For Each Res As Reservoir In m_ParentModel.Reservoirs
                Dim Cost As Double = CType(Res.EntityInSpecifiedScenario(Me), ReservoirProperties).LiftGasCost
                If Cost < Minimum Then Minimum = Cost
            Next
            Return Minimum
        End Get
    End Property

    ''' <summary>
    ''' Each well's production model in this scenario decides for itself whether a fit is needed;
    ''' this method only visits every well.
    ''' </summary>
    Public Sub AutoFitAllDeclineIfNecessary()
        For Each WellElement As Well In m_ParentModel.WellElements
            CType(WellElement.EntityInSpecifiedScenario(Me), WellProperties).ProductionModel.AutoFitDeclinesNowIfNecessary()
        Next
    End Sub
#End Region

#Region " Copying, deleting "
    ''' <summary>
    ''' Copies the probabilities and every entity's properties into another scenario of the same
    ''' model.
    ''' </summary>
    Public Sub CopySettingsTo(ByVal AnotherScenario As Scenario)
        ' Only the probabilities, the editable flag and the entity properties are copied; the
        ' target keeps its own name and database identity. Because each target properties object
        ' is looked up through this model's entities, the other scenario must belong to the same
        ' model.
        AnotherScenario.DurationsProbability = DurationsProbability
        AnotherScenario.RatesProbability = RatesProbability
        AnotherScenario.ReservesProbability = ReservesProbability
        AnotherScenario.IsEditable = IsEditable
        For Each Entity As EntityInModel In m_ParentModel.Entities
            If Entity.HasScenarioProperties Then
                Entity.EntityInSpecifiedScenario(Me).CopySettingsTo(Entity.EntityInSpecifiedScenario(AnotherScenario))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes this scenario's properties from every entity and the scenario from its model.
    ''' </summary>
    Public Overrides Sub Delete()
        ' A second call does nothing once the scenario is marked deleted.
        If IsDeleted Then Return
        For Each Entity As EntityInModel In m_ParentModel.Entities
            ' Entities without scenario properties may have no ScenarioEntities list at all.
            If Entity.ScenarioEntities IsNot Nothing Then
                ' The loop runs over a copy because matching entries are removed from the entity's
                ' list inside it; removing from the list being enumerated would throw.
                For Each ScenarioEntity As EntityInScenario In Entity.ScenarioEntities.ToList
                    If ScenarioEntity.ParentScenario Is Me Then
                        Entity.ScenarioEntities.Remove(ScenarioEntity)
                        ScenarioEntity.Delete()
                    End If
                Next
            End If
        Next
        ' The scenario leaves the model's list only after every entity has dropped its properties
        ' for it, and then the base run deletion runs last.
        m_ParentModel.Scenarios.Remove(Me)
        MyBase.Delete()
    End Sub
#End Region

#Region " Database "

    ''' <summary>
    ''' The rows of a table for one run, and for one name when NameField is given; the values
    ''' go in as command parameters.
    ''' </summary>
    Friend Shared Function RowsOfRun(ByVal Database As FUTUREDatabase, ByVal TableName As String, ByVal RunID As String, Optional ByVal NameField As String = Nothing, Optional ByVal NameValue As String = Nothing) As DataTable
        Database.PauseUntilBackgroundTransactionsExecuted("")
        Using Command As IDbCommand = Database.CreateIDbCommand()
            ' One formatted parameter name is used both for the placeholder in the text and for
            ' ParameterName, so the two match for the database in use.
            Command.CommandText = "SELECT * FROM " & TableName & " WHERE Run = " & Database.FormattedParameterName("Run")
            Dim RunParameter As IDbDataParameter = Database.CreateIDbDataParameter(FutureDataType.ftString)
            RunParameter.ParameterName = Database.FormattedParameterName("Run")
            RunParameter.Value = RunID
            Command.Parameters.Add(RunParameter)
            ' Without NameField only the run filter applies and NameValue is ignored;
            ' RowsOfRun(db, "Runs", id) gives SELECT * FROM Runs WHERE Run = the Run parameter.
            If NameField IsNot Nothing Then
                Command.CommandText &= " AND " & NameField & " = " & Database.FormattedParameterName("Name")
                Dim NameParameter As IDbDataParameter = Database.CreateIDbDataParameter(FutureDataType.ftString)
                NameParameter.ParameterName = Database.FormattedParameterName("Name")
                NameParameter.Value = NameValue
                Command.Parameters.Add(NameParameter)
            End If
            ' Filled row by row, so no key constraints are taken over from the table.
            Using Reader As IDataReader = Command.ExecuteReader()
                ' Returning inside the Using blocks still disposes the reader and the command once
                ' the table has been built.
                Return GenericDatabase.TableFromReader(Reader)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads the scenario's Runs row and the properties of every entity in it. Returns the number
    ''' of entities whose properties could not be read.
    ''' </summary>
    Public Function OpenAndReadDbRun(ByVal DbRun As DatabaseRun) As Integer
        Dim ErrorCount As Integer = 0
        ' When the run has no Runs row, the scenario's own fields keep their current values.
        Dim RS As New FutureRecordSet(RowsOfRun(DbRun.Database, "Runs", DbRun.ID))
        If Not RS.EOF Then ReadPropertiesFromRecordSet(RS)
        RS.Close()
        ' The ID and name are taken over only from a scenario run; any other run type is still
        ' recorded as the run opened from, and its entity tables are still read.
        If DbRun.RunType = DatabaseRun.RunTypes.Scenario Then
            ID = DbRun.ID
            ' An empty name on the database run keeps the name already read from the Runs row.
            If DbRun.ScenarioName <> "" Then m_ScenarioName = DbRun.ScenarioName
        End If
        DatabaseRunOpenedFromID = DbRun.ID
        m_DatabaseRunOpenedFrom = DbRun

        Delta = DbRun
        ' Loaded once before the entity loop, for the entities to use while they read their
        ' properties.
        DataTableOfAllAdjustableTables = RowsOfRun(DbRun.Database, "AdjustableTables", DbRun.ID)

        ' One query per table; each row goes to the entity of that name.
        Dim EntitiesByTable As New Dictionary(Of String, Dictionary(Of String, EntityInScenario))
        For Each Entity As EntityInModel In m_ParentModel.Entities
            If Entity.HasScenarioProperties Then
                Dim ScenarioEntity As EntityInScenario = Entity.EntityInSpecifiedScenario(Me)
                ' The key joins the table and its name field with '|', so all entities stored in
                ' the same table under the same name field share one query; the key is split back
                ' into those two parts below.
                Dim TableName As String = ScenarioEntity.DatabaseTableName & "|" & ScenarioEntity.DatabaseFieldHoldingName
                ' The inner lookup ignores case, so a row named "WELL_A" reaches entity "Well_A";
                ' if two entities share a name in the same table, the later one replaces the
                ' earlier.
                If Not EntitiesByTable.ContainsKey(TableName) Then EntitiesByTable.Add(TableName, New Dictionary(Of String, EntityInScenario)(StringComparer.OrdinalIgnoreCase))
                EntitiesByTable(TableName)(Entity.Name) = ScenarioEntity
            End If
        Next
        For Each TableAndEntities In EntitiesByTable
            Dim Parts() As String = TableAndEntities.Key.Split("|"c)
            Try
                RS = New FutureRecordSet(RowsOfRun(DbRun.Database, Parts(0), DbRun.ID))
                Do While Not RS.EOF
                    ' A null name becomes an empty string, and rows whose name matches no entity
                    ' are skipped without counting as errors.
                    Dim EntityName As String = RemoveDBNullsFromString(RS.Fields(Parts(1)).Value, "")
                    Dim ScenarioEntity As EntityInScenario = Nothing
                    If TableAndEntities.Value.TryGetValue(EntityName, ScenarioEntity) Then
                        ' Each row whose entity reports a failed read adds one to the count; the
                        ' entity handles its own exception.
                        If Not ScenarioEntity.ReadPropertiesFromRecordSet_ExceptionsHandled(RS, DbRun.ID, DbRun.Database) Then ErrorCount += 1
                    End If
                    RS.MoveNext()
                Loop
                RS.Close()
            Catch ex As Exception
                ErrorCount += 1
                Utilities.ErrorsFromGUI(False, ex, "Error encountered when reading scenario '" & ScenarioName & "' from table " & Parts(0) & ".")
            End Try
        Next

        DataTableOfAllAdjustableTables = Nothing
        Return ErrorCount
    End Function

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        MyBase.ReadPropertiesFromRecordSet(RS)
        ' A null name keeps the current one, a null editable flag gives True, and null
        ' probabilities give NaN.
        m_ScenarioName = RemoveDBNullsFromString(RS.Fields("ScenarioName").Value, m_ScenarioName)
        m_IsEditable = RemoveDBNullsFromBoolean(RS.Fields("ScenarioIsEditable").Value, True)
        DurationsProbability = RemoveDBNulls(RS.Fields("DurationsProbability").Value, Double.NaN)
        RatesProbability = RemoveDBNulls(RS.Fields("RatesProbability").Value, Double.NaN)
        ReservesProbability = RemoveDBNulls(RS.Fields("ReservesProbability").Value, Double.NaN)
    End Sub

    ''' <summary>
    ''' Writes the scenario's Runs row under the model's run. The entities write their own
    ''' properties in each scenario.
    ''' </summary>
    Friend Overrides Sub WritePropertiesToDatabase(ByVal ID As String, Optional ByVal RunNameToBeUsedInDB As String = "", Optional ByVal FolderIDtoUse As String = "", Optional ByVal xINSERTstr As SqlInsertion = Nothing)
        ' When no insertion is passed in, one is made on the model's database; the scenario fields
        ' are added first so the base write sends them along with its own, and ParentRun links
        ' this row to the model's run.
        If xINSERTstr Is Nothing Then xINSERTstr = New SqlInsertion(Database)
        With xINSERTstr
            .AddField("ParentRun", m_ParentModel.ID, FutureDataType.ftString)
            .AddField("ScenarioName", ScenarioName, FutureDataType.ftString)
            .AddField("ScenarioIsEditable", IsEditable, FutureDataType.ftBoolean)
            .AddField("DurationsProbability", DurationsProbability, FutureDataType.ftdouble)
            .AddField("RatesProbability", RatesProbability, FutureDataType.ftdouble)
            .AddField("ReservesProbability", ReservesProbability, FutureDataType.ftdouble)
        End With
        MyBase.WritePropertiesToDatabase(ID, RunNameToBeUsedInDB, FolderIDtoUse, xINSERTstr)
    End Sub
#End Region

#Region " Run members taken from the parent model "
    ''' <summary>
    ''' All run settings from here on come from the parent model, so a scenario always shows the
    ''' model's current values and cannot change them separately.
    ''' </summary>
    Public Overrides ReadOnly Property RunType As DatabaseRun.RunTypes
        Get
            Return DatabaseRun.RunTypes.Scenario
        End Get
    End Property
    Public Overrides ReadOnly Property RunTypeAsString As String
        Get
            Return "Scenario"
        End Get
    End Property
    ''' <summary>
    ''' Returns the in-memory creation time, not a date read from the database.
    ''' </summary>
    Public Overrides ReadOnly Property DateCreated As Date
        Get
            Return m_DateCreated
        End Get
    End Property
    ''' <summary>
    ''' A scenario's run is known by its scenario name.
    ''' </summary>
    Public Overrides ReadOnly Property Name_ReadOnly As String
        Get
            Return ScenarioName
        End Get
    End Property
    Public Overrides ReadOnly Property StartDate As Date
        Get
            Return m_ParentModel.StartDate
        End Get
    End Property
    Public Overrides ReadOnly Property EndDate As Date
        Get
            Return m_ParentModel.EndDate
        End Get
    End Property
    ''' <summary>
    ''' The model's database is also the one WritePropertiesToDatabase builds its insertion on.
    ''' </summary>
    Public Overrides ReadOnly Property Database As FUTUREDatabase
        Get
            Return m_ParentModel.Database
        End Get
    End Property
    Public Overrides ReadOnly Property ReadPermissionRule As DatabaseItem.RunPermissionRules
        Get
            Return m_ParentModel.ReadPermissionRule
        End Get
    End Property
    Public Overrides ReadOnly Property WritePermissionRule As DatabaseItem.RunPermissionRules
        Get
            Return m_ParentModel.WritePermissionRule
        End Get
    End Property
    Public Overrides ReadOnly Property UsersWithReadPermission As Specialized.StringCollection
        Get
            Return m_ParentModel.UsersWithReadPermission
        End Get
    End Property
    Public Overrides ReadOnly Property UsersWithWritePermission As Specialized.StringCollection
        Get
            Return m_ParentModel.UsersWithWritePermission
        End Get
    End Property
    Public Overrides ReadOnly Property ShowWellTestsInDeclineCharts As Boolean
        Get
            Return m_ParentModel.ShowWellTestsInDeclineCharts
        End Get
    End Property
    Public Overrides ReadOnly Property DisableInteractiveDecline_b As Boolean
        Get
            Return m_ParentModel.DisableInteractiveDecline_b
        End Get
    End Property
    Public Overrides ReadOnly Property Units As String
        Get
            Return m_ParentModel.Units
        End Get
    End Property
    Public Overrides ReadOnly Property UseProdPerCalDayInDeclineChart As Boolean
        Get
            Return m_ParentModel.UseProdPerCalDayInDeclineChart
        End Get
    End Property
    Public Overrides ReadOnly Property UseExactDatesForNewWellsEtc As Boolean
        Get
            Return m_ParentModel.UseExactDatesForNewWellsEtc
        End Get
    End Property
    Public Overrides ReadOnly Property CurrencyString As String
        Get
            Return m_ParentModel.CurrencyString
        End Get
    End Property
    Public Overrides ReadOnly Property TrackOilAndGasComposition As Boolean
        Get
            Return m_ParentModel.TrackOilAndGasComposition
        End Get
    End Property
    Public Overrides ReadOnly Property CashFlows As List(Of String)
        Get
            Return m_ParentModel.CashFlows
        End Get
    End Property
    Public Overrides ReadOnly Property Currencies As List(Of String)
        Get
            Return m_ParentModel.Currencies
        End Get
    End Property
#End Region

End Class
