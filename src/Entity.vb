''' <summary>
''' Base class for persisted objects that uses reflection to map their public read/write properties
''' to database columns, for creating the schema, writing, reading back and copying between
''' entities. Rows are keyed by a Run column holding the run ID and by a name field, which is Name
''' unless DatabaseFieldHoldingName is overridden, in the table given by DatabaseTableName. Writing
''' goes through WritePropertiesToDatabase, which fills an insertion through
''' WritePropertiesToSqlInsertion and then sets Run. Reading goes from
''' RestorePropertiesFromDatabaseRun, or from a record set returned by
''' GetRecordSetOfAllEntitiesOfGivenTypeForRun, into ReadPropertiesFromRecordSet. Enums are stored
''' as their names and StringBuilders as text in both directions.
''' </summary>
Public MustInherit Class Entity
    Protected m_IsDeleted As Boolean = False
    ''' <summary>
    ''' Set to True by the parameterless constructor. Nothing else in this class assigns it.
    ''' </summary>
    Protected m_IsExampleInstance As Boolean
    ''' <summary>
    ''' True only while ReadPropertiesFromRecordSet runs. IsReadingFromDatabaseQuery exposes it.
    ''' </summary>
    Protected m_IsReadingFromDatabaseQuery As Boolean
    ''' <summary>
    ''' Gates UpdateDatabaseSchema. It stays False unless a subclass sets it.
    ''' </summary>
    Protected m_UsesAutomaticSchema As Boolean = False
    ''' <summary>
    ''' Gates CopySettingsTo. It stays False unless a subclass sets it.
    ''' </summary>
    Protected UsesAutomaticCopyTo As Boolean = False

    Public MustOverride ReadOnly Property ParentModel() As Model

#Region " Properties all entities should expose"
    Friend MustOverride Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)

    Public MustOverride Property Name() As String

    Public Sub New()
        m_IsExampleInstance = True
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region

#Region " Shared Automation Schema Generation "

    Friend ReadOnly Property UsesAutomaticSchema() As Boolean
        Get
            Return m_UsesAutomaticSchema
        End Get
    End Property

    Friend ReadOnly Property IsExampleInstance() As Boolean
        Get
            Return m_IsExampleInstance
        End Get
    End Property

    Friend ReadOnly Property IsDeleted() As Boolean
        Get
            Return m_IsDeleted
        End Get
    End Property

    ''' <summary>
    ''' Updates database schema (table and field structure) for the current class's properties
    ''' </summary>
    ''' <remarks>
    ''' This method adds the necessary fields to a database, when your subclass has a new properties.
    ''' The method uses the Reflection capabilities to determine current class's properties
    ''' </remarks>
    Public Overridable Sub UpdateDatabaseSchema(ForDatabase As FUTUREDatabase)
        ' When UsesAutomaticSchema is False, the database is not touched at all.
        If UsesAutomaticSchema Then
            Dim Schema As New FUTUREDatabase.DatabaseTableSpecification(ForDatabase, DatabaseTableName, True)
            ' Run gets the clustered index, so rows group by run, and Name gets a simple index.
            ' This matches the Run-plus-name lookup in RestorePropertiesFromDatabaseRun.
            Dim F1 As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftString, "Run")
            F1.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
            Dim F2 As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftString, "Name")
            F2.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable

            ' Every public property that is both readable and writable gets a column, except Name,
            ' which already has one. The column type follows the .NET type: enums become strings
            ' (they are stored by name), Date becomes date, StringBuilder becomes memo, Double
            ' becomes double, Boolean becomes boolean, and Long, Integer or Short become integer.
            ' Properties of other types get no column.
            For Each PI As Reflection.PropertyInfo In Me.GetType.GetProperties
                If PI.CanRead And PI.CanWrite And PI.Name <> "Name" Then
                    Dim Pt As Type = PI.PropertyType
                    If Pt.IsEnum Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftString, PI.Name)
                    ElseIf Pt Is GetType(Date) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftDate, PI.Name)
                    ElseIf Pt Is GetType(Text.StringBuilder) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftMemo, PI.Name)
                    ElseIf Pt Is GetType(String) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftString, PI.Name)
                    ElseIf Pt Is GetType(Double) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftdouble, PI.Name)
                    ElseIf Pt Is GetType(Boolean) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftBoolean, PI.Name)
                    ElseIf Pt Is GetType(Long) Or Pt Is GetType(Integer) Or Pt Is GetType(Short) Then
                        Dim F As New FUTUREDatabase.ColumnSpecification(Schema, FutureDataType.ftInteger, PI.Name)
                    End If
                End If
            Next
            ' The column specifications are constructed against Schema inside the loop above, so
            ' this call must come after it.
            Schema.UpdateDatabase()

        End If
    End Sub

#End Region

#Region " Copying, reading from records and database writing "

    ''' <summary>
    ''' Runs only when UsesAutomaticCopyTo is True. Name and Id are skipped, so the target keeps its
    ''' identity. AnotherEntity must be of this entity's type or a subtype, because SetValue uses
    ''' properties taken from Me.GetType.
    ''' </summary>
    Public Overridable Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        If UsesAutomaticCopyTo Then
            For Each PI As Reflection.PropertyInfo In Me.GetType.GetProperties
                If PI.CanWrite And PI.CanRead And PI.Name <> "Name" And PI.Name <> "Id" Then
                    Dim Pt As Type = PI.PropertyType
                    If Pt Is GetType(Text.StringBuilder) Then
                        ' A new StringBuilder is made from the text, so the two entities do not
                        ' share one buffer.
                        PI.SetValue(AnotherEntity, New Text.StringBuilder(PI.GetValue(Me, Nothing).ToString), Nothing)
                    ElseIf Pt Is GetType(String) Or Pt.IsEnum Or Pt Is GetType(Date) Or Pt Is GetType(Double) Or Pt Is GetType(Boolean) Or Pt Is GetType(Integer) Or Pt Is GetType(Short) Or Pt Is GetType(Long) Then
                        PI.SetValue(AnotherEntity, PI.GetValue(Me, Nothing), Nothing)
                    End If
                End If
            Next
        End If
    End Sub

    Friend Overridable Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, RunID As String)
        'This method writes the entity's properties and relevant data (hydraulic correlations, black oils, gas compositions, separator OVFs etc)

        'Create a sqlinsertion (column names are guaranteed to be ready)
        Dim SharedSqlInsertion = Database(Me)

        'Run the sub that each class may override to fill in the insertion with current values
        WritePropertiesToSqlInsertion(SharedSqlInsertion)

        ' Run is set after the overridable fill, so the run ID overrides anything
        ' WritePropertiesToSqlInsertion put in that field.
        SharedSqlInsertion.ChangeValue("Run", RunID)

        SharedSqlInsertion.SubmitCurrentValuesToGroup()

    End Sub

    ''' <summary>
    ''' Writes only properties that are readable, writable and already a field of the insertion, so
    ''' extra properties are ignored rather than added. Enums are written by member name, for
    ''' example a member named Open is stored as "Open", which ReadPropertiesFromRecordSet parses
    ''' back. StringBuilders are written as their text.
    ''' </summary>
    Protected Overridable Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As FUTURE.SqlInsertion)
        For Each PI As Reflection.PropertyInfo In Me.GetType.GetProperties
            If PI.CanRead And PI.CanWrite Then
                If SharedSqlInsertion.Fields.Contains(PI.Name) Then
                    Dim Pt As Type = PI.PropertyType
                    If Pt.IsEnum Then
                        SharedSqlInsertion.ChangeValue(PI.Name, [Enum].GetName(Pt, PI.GetValue(Me)))
                    ElseIf Pt Is GetType(Text.StringBuilder) Then
                        SharedSqlInsertion.ChangeValue(PI.Name, PI.GetValue(Me).ToString)
                    Else
                        SharedSqlInsertion.ChangeValue(PI.Name, PI.GetValue(Me))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a fresh insertion for this entity's table: a string Run field first, then one field
    ''' per readable and writable property, including Name. These field names are what
    ''' WritePropertiesToSqlInsertion can fill.
    ''' </summary>
    Friend Overridable Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As FUTURE.SqlInsertion
        Dim SharedSqlInsertion As New FUTURE.SqlInsertion(Database)
        With SharedSqlInsertion
            .TableName = DatabaseTableName()
            .AddField("Run", Nothing, FutureDataType.ftString)

            For Each PI As Reflection.PropertyInfo In Me.GetType.GetProperties
                If PI.CanRead And PI.CanWrite Then
                    .AddField(PI, Me, False, Nothing)
                End If

            Next
        End With
        Return SharedSqlInsertion
    End Function

    ''' <summary>
    ''' Turns any exception from the read into a False result. Properties assigned before the
    ''' failure keep their new values.
    ''' </summary>
    Friend Function ReadPropertiesFromRecordSet_ExceptionsHandled(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase) As Boolean
        Try
            ReadPropertiesFromRecordSet(RS, RunID, DatabaseToRead)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' For each column of the record set's table, looks for a property with the same name, ignoring
    ''' case, so a column RUN matches a property Run. The value comes from the row at
    ''' CurrentRowIndex. A DBNull value or a property without a setter leaves the property
    ''' unchanged, and columns with no matching property are ignored.
    ''' </summary>
    Friend Overridable Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        m_IsReadingFromDatabaseQuery = True
        Try
        Dim ThisClassProperties As Reflection.PropertyInfo() = Me.GetType().GetProperties
        For Each DColumn As System.Data.DataColumn In RS.InternalDataTable.Columns
            For Each PI As Reflection.PropertyInfo In ThisClassProperties
                If PI.Name.ToUpper = DColumn.ColumnName.ToUpper Then
                    Dim VR As Object = RS.InternalDataTable.Rows(RS.CurrentRowIndex).Item(DColumn)
                    ' Exit For leaves only the inner property loop, so the next column is still
                    ' processed.
                    If IsDBNull(VR) Then Exit For
                    If Not PI.CanWrite Then Exit For

                    Dim Pt As Type = PI.PropertyType
                    If Pt.IsEnum Then
                        PI.SetValue(Me, [Enum].Parse(Pt, VR.ToString), Nothing)
                    ElseIf Pt Is GetType(Date) Then
                        PI.SetValue(Me, Utilities.RemoveDBNullsFromDate(VR, #1/1/1900#), Nothing)
                    ElseIf Pt Is GetType(Text.StringBuilder) Then
                        PI.SetValue(Me, New Text.StringBuilder(VR.ToString), Nothing)
                    ElseIf Pt Is GetType(String) Then
                        PI.SetValue(Me, VR.ToString, Nothing)
                    ElseIf Pt Is GetType(Double) Then
                        PI.SetValue(Me, Utilities.RemoveDBNulls(VR, 0.0#), Nothing)
                    ElseIf Pt Is GetType(Boolean) Then
                        PI.SetValue(Me, Utilities.RemoveDBNullsFromBoolean(VR, False), Nothing)
                    ElseIf Pt Is GetType(Integer) Or Pt Is GetType(Short) Or Pt Is GetType(Long) Then
                        ' Integer, Short and Long values go through Convert.ChangeType, so a
                        ' stored integer of another width fits the property's type.
                        PI.SetValue(Me, Convert.ChangeType(VR, Pt), Nothing)
                    End If
                    ' Stops the search after the first name match. A matching property of an
                    ' unlisted type is left unchanged.
                    Exit For
                End If
            Next
        Next
        Finally
            ' Cleared in Finally, so the flag does not stay True when a conversion throws.
            m_IsReadingFromDatabaseQuery = False
        End Try
    End Sub

    Friend ReadOnly Property IsReadingFromDatabaseQuery() As Boolean
        Get
            Return m_IsReadingFromDatabaseQuery
        End Get
    End Property

    ''' <summary>
    ''' Compares ParentModel by reference and throws ApplicationException when EntityToCheck belongs
    ''' to a different model.
    ''' </summary>
    Protected Sub CheckEntityParentRun(ByVal EntityToCheck As Entity)
        If Me.ParentModel IsNot EntityToCheck.ParentModel Then
            Throw New ApplicationException("Parent Run mismatch. Contact Evvezo.")
        End If
    End Sub

    ''' <summary>
    ''' Uses an example instance of EntityType only to learn its table name, then selects every row
    ''' of that table for the run. Single quotes in the ID are doubled, so an ID of A'1 appears as
    ''' 'A''1' in the query.
    ''' </summary>
    Friend Shared Function GetRecordSetOfAllEntitiesOfGivenTypeForRun(ByVal ForRun As DatabaseRun, ByVal EntityType As Type) As FutureRecordSet
        If ForRun Is Nothing Then
            Throw New ApplicationException("Unable to get entity properties")
        End If

        Dim SqlQuery As String
        Dim CandidateEntity As FUTURE.Entity = FutureApp.GetExampleInstance(EntityType)
        SqlQuery = "SELECT * FROM " & CandidateEntity.DatabaseTableName() & " WHERE Run = '" & Replace(ForRun.ID, "'", "''") & "' "

        Return ForRun.Database.OpenReadOnlyRecordSet(SqlQuery)
    End Function

    ''' <summary>
    ''' Returns TRUE if properties of this specific entity have been successfully read from database (using its Run's ID and Name)
    ''' Returns FALSE if entity is not found in Run's database.
    ''' Throws exception if database reading failed
    ''' </summary>
    Friend Overridable Function RestorePropertiesFromDatabaseRun(ByVal DBrun As DatabaseRun) As Boolean
        ' A missing run or a run without read permission throws. False is returned only when no
        ' row is found.
        If DBrun Is Nothing OrElse DBrun.ReadPermission = False Then Throw New ApplicationException("Unable to restore properties for " & Me.Name)
        'Create a sql for current entity
        Dim SqlQuery As String = "SELECT * FROM " & DatabaseTableName() & " WHERE Run = '" & Replace(DBrun.ID, "'", "''") & "' AND " & DatabaseFieldHoldingName() & " = '" & Replace(Me.Name, "'", "''") & "'"
        ' The query matches both the run ID and the name field, with quotes doubled in each. Only
        ' the first row returned is read.
        Dim RS As FutureRecordSet = DBrun.Database.OpenReadOnlyRecordSet(SqlQuery)
        Try
        If Not RS.EOF Then
            Me.ReadPropertiesFromRecordSet(RS, DBrun.ID, DBrun.Database)
            RestorePropertiesFromDatabaseRun = True
        Else
            RestorePropertiesFromDatabaseRun = False
        End If
        Finally
            ' Closed in Finally, so the record set is released whether or not reading throws.
            RS.Close()
            RS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the name of the database field containing entity's name (usually this is just "Name", but may be changed with another property name to implement some non-standard cases
    ''' </summary>
    Friend Overridable Function DatabaseFieldHoldingName() As String
        Return "Name"
    End Function

    ''' <summary>
    ''' Returns the name of the table in which this entity is stored by default (with the assumption all entities have a table of the same name as their class name)
    ''' </summary>
    Friend Overridable Function DatabaseTableName() As String
        ' Appends s unless the class name already ends in a lowercase s. For example, class Well
        ' maps to table Wells, while Gas stays Gas.
        Dim TableName As String = Me.GetType.Name
        If TableName.Last = "s" Then Return TableName Else Return TableName & "s"
    End Function
#End Region

End Class
