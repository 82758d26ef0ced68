' Loads entity properties from a range of an Excel workbook into a model and exposes bindable
' state for the dialog: source file, range, entity type, unit system, scenario option and
' column-to-property mappings. Changing the source re-reads a preview table and rebuilds the
' mappings; changing the entity type or units rebuilds the property list the mappings choose from.
' An import runs as PrepareTableAndScenarioEntities, then MainProcess, then PostProcess. These
' share the import table, target entity list, grouped undoable edit and table edit form held in
' fields. A failure, or cancelling the edit form, undoes the grouped edit.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class LoadEntityPropsFromExcelPresentationModel
    Implements INotifyPropertyChanged, IPropertiesToXML, IDisposable

    ''' <summary>
    ''' ReadPropertiesFromProxy parses these names back from text; ApplyToSingleScenario is 0, so it
    ''' is the value a failed Enum.TryParse leaves behind.
    ''' </summary>
    Public Enum ScenarioOptions As Integer
        ApplyToSingleScenario = 0
        ApplyToAllScenarios = 1
        ApplyToScenariosInData = 2
    End Enum

    Private m_SourceExcelFilePath As String
    Private m_sourceExcelRange As String
    Private m_HasDataHeaders As Boolean
    ''' <summary>
    ''' Preview of the selected range, rebuilt by UpdatePreviewData and bound through
    ''' DataPreviewBindingSource; its column count decides how many column mappings exist.
    ''' </summary>
    Private m_DTPreview As DataTable = New DataTable
    Private m_SelectedEntityType As Type
    Private m_IsMetric As Boolean
    Private m_SelectedScenario As Scenario
    ''' <summary>
    ''' Backing field for the three mutually exclusive IsAppliedTo* properties;
    ''' ReadPropertiesFromProxy writes it directly and then re-applies the matching setter.
    ''' </summary>
    Private m_scenarioOption As ScenarioOptions = ScenarioOptions.ApplyToSingleScenario
    Private ReadOnly m_DestinationModel As Model
    Private ReadOnly m_UnitLabel As UnitsLabel = New UnitsLabel(False)
    Private ReadOnly m_EntityTypes As BindingList(Of Type) = New BindingList(Of Type)
    Private ReadOnly m_ScenariosList As BindingList(Of Scenario)
    ''' <summary>
    ''' Choices offered to every column mapping, in display order: Ignored, a separator, entity
    ''' name, an optional scenario name, then type-specific entries with separators between groups.
    ''' The one shared separator instance appears several times.
    ''' </summary>
    Private ReadOnly m_AvailableEntityProperties As BindingList(Of EntityPropertyInformation) = New BindingList(Of EntityPropertyInformation)
    ''' <summary>
    ''' One mapping per preview column, in column order, each pairing the source column name with
    ''' the chosen EntityPropertyInformation instance.
    ''' </summary>
    Private ReadOnly m_ColumnMappingsList As BindingList(Of ColumnMapping) = New BindingList(Of ColumnMapping)
    ''' <summary>
    ''' Caption used for the message boxes shown by the import and by ReadPropertiesFromProxy.
    ''' </summary>
    Public Property messageBoxCaption As String
    Public Property DataPreviewBindingSource As BindingSource = New BindingSource
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' With no argument the caller's member name is used; the setters here pass names explicitly,
    ''' sometimes naming a related property such as SelectedEntityTypeIndex so bound index controls
    ''' refresh.
    ''' </summary>
    Public Overridable Sub NotifyPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = "")
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Order matters: the type list must exist before the first type is selected, and that
    ''' selection builds the property list while m_scenarioOption is still single-scenario, so no
    ''' scenario-name entry is added. Setting IsMetric then rebuilds the mappings a second time.
    ''' ScenariosList.First needs at least one editable scenario; with none it throws.
    ''' </summary>
    Public Sub New(destinationModel As Model)
        m_DestinationModel = destinationModel

        ' Read in available entity types
        CreateEntityTypesList()
        SelectedEntityType = EntityTypes.First
        ' Only the exact string "Metric" selects metric units; any other value, including a
        ' different letter case, gives False.
        If m_DestinationModel.Units = "Metric" Then
            IsMetric = True
        Else
            IsMetric = False
        End If

        ' Read in scenarios
        m_ScenariosList = New BindingList(Of Scenario)(m_DestinationModel.GetEditableScenarios)
        ' The field already defaults to single-scenario; the setter is called so the scenario-name
        ' entry is removed and the change is announced.
        IsAppliedToSingleScenario = True
        SelectedScenario = m_ScenariosList.First

    End Sub

    ''' <summary>
    ''' Each of the three source setters re-reads the preview before notifying, so a path set while
    ''' the range is blank just produces an empty preview and no mappings.
    ''' </summary>
    Public Property SourceExcelFilePath() As String
        Get
            Return m_SourceExcelFilePath
        End Get
        Set(ByVal value As String)
            m_SourceExcelFilePath = value
            UpdatePreviewData()
            NotifyPropertyChanged("SourceExcelFilePath")
        End Set
    End Property

    Public Property SourceExcelRange() As String
        Get
            Return m_sourceExcelRange
        End Get
        Set(ByVal value As String)
            m_sourceExcelRange = value
            UpdatePreviewData()
            NotifyPropertyChanged("SourceExcelRange")
        End Set
    End Property

    Public Property SourceHasDataHeaders() As Boolean
        Get
            Return m_HasDataHeaders
        End Get
        Set(ByVal value As Boolean)
            m_HasDataHeaders = value
            UpdatePreviewData()
            NotifyPropertyChanged("SourceHasDataHeaders")
        End Set
    End Property

    ''' <summary>
    ''' Index view of SelectedEntityType for combo boxes; an index outside EntityTypes makes the
    ''' list indexer throw, and -1 is returned while nothing is selected.
    ''' </summary>
    Public Property SelectedEntityTypeIndex As Integer
        Get
            Return EntityTypes.IndexOf(SelectedEntityType)
        End Get
        Set(ByVal value As Integer)
            SelectedEntityType = EntityTypes.Item(value)
        End Set
    End Property

    Public Property SelectedEntityType As Type
        Get
            Return m_SelectedEntityType
        End Get
        Set(ByVal value As Type)
            ' Assigning the type already selected does nothing, so the property list and mappings
            ' survive. A new type renames the shared entity-name entry (Well gives "Well Name"),
            ' rebuilds the property list and discards the mappings. A type not in EntityTypes
            ' throws and leaves the selection unchanged.
            If m_SelectedEntityType IsNot value Then
                If EntityTypes.Contains(value) Then
                    m_SelectedEntityType = value
                    EntityPropertyInformation.EntityNamePropInfo.DisplayName = m_SelectedEntityType.Name & " Name"
                    ResetColumnMappings(True)
                    NotifyPropertyChanged("SelectedEntityTypeIndex")
                Else
                    Throw New NotImplementedException("The specified Type is not yet implemented.")
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ScenarioOption As ScenarioOptions
        Get
            Return m_scenarioOption
        End Get
    End Property

    ''' <summary>
    ''' The three IsAppliedTo* setters behave like radio buttons: only True is acted on, False is
    ''' ignored, and another option is chosen by setting its own property True. Single- and
    ''' all-scenario modes drop the scenario-name entry; data mode adds it.
    ''' </summary>
    Public Property IsAppliedToSingleScenario As Boolean
        Get
            Return m_scenarioOption = ScenarioOptions.ApplyToSingleScenario
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_scenarioOption = ScenarioOptions.ApplyToSingleScenario
                RemoveScenarioNamesFromPropertiesList()
                NotifyPropertyChanged("IsAppliedToSingleScenario")
            End If
        End Set
    End Property

    Public Property IsAppliedToAllScenarios As Boolean
        Get
            Return m_scenarioOption = ScenarioOptions.ApplyToAllScenarios
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_scenarioOption = ScenarioOptions.ApplyToAllScenarios
                RemoveScenarioNamesFromPropertiesList()
                NotifyPropertyChanged("IsAppliedToAllScenarios")
            End If
        End Set
    End Property

    Public Property IsAppliedToScenariosInData As Boolean
        Get
            Return m_scenarioOption = ScenarioOptions.ApplyToScenariosInData
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_scenarioOption = ScenarioOptions.ApplyToScenariosInData
                AddScenarioNamesToPropertiesList()
                NotifyPropertyChanged("IsAppliedToScenariosInData")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Index 2 is where CreateEntityPropertiesList puts entity name (after Ignored and a
    ''' separator), so the scenario entry lands just before it. Nothing is inserted into an empty
    ''' list, and Contains prevents a second copy when the option is set True twice.
    ''' </summary>
    Private Sub AddScenarioNamesToPropertiesList()
        If EntityPropertiesList.Any Then
            If Not EntityPropertiesList.Contains(EntityPropertyInformation.ScenarioNamePropInfo) Then
                EntityPropertiesList.Insert(2, EntityPropertyInformation.ScenarioNamePropInfo)
                EntityPropertiesList.ResetBindings()
            End If
        End If
    End Sub

    Private Sub RemoveScenarioNamesFromPropertiesList()
        ' Mappings pointing at the scenario entry are switched to Ignored first, so no column
        ' keeps a choice the combo boxes no longer offer.
        SetColumnMappingsToIgnore(EntityPropertyInformation.ScenarioNamePropInfo)
        If EntityPropertiesList.Remove(EntityPropertyInformation.ScenarioNamePropInfo) Then
            EntityPropertiesList.ResetBindings()
        End If
    End Sub

    ''' <summary>
    ''' Compares by reference, matching the shared EntityPropertyInformation instances used for
    ''' these special entries.
    ''' </summary>
    Private Sub SetColumnMappingsToIgnore(propertyInfoToReset As EntityPropertyInformation)
        For Each columnMap As ColumnMapping In ColumnMappingsList
            If columnMap.PropertyInfo Is propertyInfoToReset Then
                columnMap.PropertyInfo = EntityPropertyInformation.IgnoredPropInfo
            End If
        Next
    End Sub

    Public Property SelectedScenarioIndex As Integer
        Get
            Return ScenariosList.IndexOf(SelectedScenario)
        End Get
        Set(ByVal value As Integer)
            SelectedScenario = ScenariosList.Item(value)
        End Set
    End Property

    ''' <summary>
    ''' Any value is accepted without checking ScenariosList; PerformDataValidityChecks rejects
    ''' Nothing later, in single-scenario mode only.
    ''' </summary>
    Public Property SelectedScenario As Scenario
        Get
            Return m_SelectedScenario
        End Get
        Set(ByVal value As Scenario)
            m_SelectedScenario = value
            NotifyPropertyChanged("SelectedScenarioIndex")
        End Set
    End Property

    Public Property IsMetric As Boolean
        Get
            Return m_IsMetric
        End Get
        Set(ByVal value As Boolean)
            ' The unit label is updated before ResetColumnMappings(True), which rebuilds the
            ' property list and replaces current mappings with name-matched ones.
            m_IsMetric = value
            m_UnitLabel.IsMetric = value
            ResetColumnMappings(True)
            NotifyPropertyChanged("IsMetric")
        End Set
    End Property

    Public ReadOnly Property EntityTypes() As BindingList(Of Type)
        Get
            Return m_EntityTypes
        End Get
    End Property

    Public ReadOnly Property ScenariosList() As BindingList(Of Scenario)
        Get
            Return m_ScenariosList
        End Get
    End Property

    Public ReadOnly Property EntityPropertiesList() As BindingList(Of EntityPropertyInformation)
        Get
            Return m_AvailableEntityProperties
        End Get
    End Property

    Public ReadOnly Property ColumnMappingsList() As BindingList(Of ColumnMapping)
        Get
            Return m_ColumnMappingsList
        End Get
    End Property

    ''' <summary>
    ''' The last-used list stored under "ExcelImportFiles" is passed to the dialog; a blank result
    ''' leaves the current path and preview untouched. Errors are reported through ErrorsFromGUI
    ''' instead of being rethrown.
    ''' </summary>
    Public Sub BrowseForExcelFile()
        Try
            Dim newFilePath As String = FileUtilities.ShowOpenFileDialog("Open Excel File", SourceExcelFilePath,
                                                                         MyFutureUserSettings.GetMRU("ExcelImportFiles"), True)
            If Not String.IsNullOrWhiteSpace(newFilePath) Then
                SourceExcelFilePath = newFilePath
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from the range dialog are reported here rather than propagating to the caller.
    ''' </summary>
    Public Sub BrowseForExcelRange()
        Try
            ExcelUtilities.ShowSelectRangeDialog(m_SourceExcelFilePath, SourceExcelRange)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' State carried from PrepareTableAndScenarioEntities through MainProcess to PostProcess;
    ''' ClearModuleLevelVariables releases it and can undo the entity creation.
    ''' </summary>
    Private dataTableForImport As DataTable
    Private groupEditForEntitiesCreated As UserEdit
    Private entitiesInScenario As List(Of EntityInScenario)
    Private xTableEditForm As ITableEditForm

#Region " Import Entity Properties from Excel "

    ''' <summary>
    ''' With IsUndoRequired, the grouped edit recording newly created entities is undone; otherwise
    ''' only the reference is dropped and the edits stay. The import table and edit form are
    ''' disposed and the entity list emptied, so a later run starts clean. Every step checks for
    ''' Nothing, so it can follow a partial or failed preparation.
    ''' </summary>
    Private Sub ClearModuleLevelVariables(IsUndoRequired As Boolean)
        If IsUndoRequired Then
            If groupEditForEntitiesCreated IsNot Nothing Then
                groupEditForEntitiesCreated.Undo()
                groupEditForEntitiesCreated = Nothing
            End If
        End If
        groupEditForEntitiesCreated = Nothing

        If dataTableForImport IsNot Nothing Then
            dataTableForImport.Dispose()
            dataTableForImport = Nothing
        End If

        If entitiesInScenario IsNot Nothing Then
            entitiesInScenario.Clear()
            entitiesInScenario = Nothing
        End If

        If xTableEditForm IsNot Nothing Then
            xTableEditForm.Dispose()
            xTableEditForm = Nothing
        End If

    End Sub

    ''' <summary>
    ''' First import stage: builds the table, validates it, renames columns to property names, finds
    ''' or creates target entities under one undoable group edit, orders the columns and prepares
    ''' the edit form where the type uses one. On any exception it reports, undoes and returns
    ''' False; the wait cursor is restored in every case.
    ''' </summary>
    Public Function PrepareTableAndScenarioEntities() As Boolean
        Try
            Utilities.SetMicePointers(Cursors.WaitCursor)

            ' Setup data preview datatable
            If m_DTPreview.Rows.Count = 0 OrElse SelectedEntityType IsNot GetType(WorkSequence) Then
                dataTableForImport = m_DTPreview.Copy
            Else
                dataTableForImport = ReadDataIntoDatatable(SourceExcelFilePath, SourceExcelRange, SourceHasDataHeaders, False)
            End If

            ' Check data table to be imported
            PerformDataValidityChecks(dataTableForImport)

            ' Rename column headers to property names and remove all ignored columns
            ApplyPropertyNamesToDataTableAndRemoveIgnoredColumns(dataTableForImport)

            ' Every entity created inside GetListOfEntitiesInScenario is recorded in this group,
            ' so a single Undo removes them all.
            groupEditForEntitiesCreated = New UserEdit(m_DestinationModel,
                                                       "Create " & SelectedEntityType.Name &
                                                       "(s) from Excel file")
            entitiesInScenario = GetListOfEntitiesInScenario(dataTableForImport, groupEditForEntitiesCreated)
            ' If nothing had to be created the empty group is deleted and the field cleared,
            ' leaving ClearModuleLevelVariables nothing to undo.
            If groupEditForEntitiesCreated.LowerEdits.Count > 0 Then
                groupEditForEntitiesCreated.SubmitGroupToDbForUndoChanges()
            Else
                ' Discard the group edit
                groupEditForEntitiesCreated.Delete()
                groupEditForEntitiesCreated = Nothing
            End If

            ' Sort column order of the dataTable to import based on the order of the properties list
            SortColumnOrderForImport()

            ' Prepare table edit form
            If SelectedEntityType Is GetType(WorkSequence) Then
                ' Each date column is converted only if it was mapped, so either may be absent.
                If (dataTableForImport.Columns.Contains("StartDate")) Then
                    dataTableForImport.ConvertColumnOADateToDate("StartDate")
                End If
                If (dataTableForImport.Columns.Contains("TerminationDate")) Then
                    dataTableForImport.ConvertColumnOADateToDate("TerminationDate")
                End If
            Else
                ' Activity groups need neither column removal nor an edit form, because
                ' ImportActivityGroups reads the table directly. For the other types, entity-name
                ' and scenario-name columns are removed because entities reach the form through
                ' ScenarioEntitiesCollection, and PasteData pastes every remaining column by name.
                If SelectedEntityType IsNot GetType(ActivityGroup) Then
                    ' Remove the entity name and scenario name columns
                    dataTableForImport.Columns.Remove(EntityPropertyInformation.EntityNamePropInfo.PropertyName)
                    If ScenarioOption = ScenarioOptions.ApplyToScenariosInData Then
                        dataTableForImport.Columns.Remove(EntityPropertyInformation.ScenarioNamePropInfo.PropertyName)
                    End If
                    ' Create the edit form
                    xTableEditForm = GetTableEditForm(SelectedEntityType)
                End If
            End If

            Return True
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ClearModuleLevelVariables(True)
            Return False
        Finally
            Utilities.SetMicePointers(Cursors.Default)
        End Try
    End Function

    ''' <summary>
    ''' Second stage, chosen by entity type; it reads the fields filled by
    ''' PrepareTableAndScenarioEntities, so it must follow a call of that method that returned True.
    ''' </summary>
    Public Function MainProcess() As Boolean
        If SelectedEntityType Is GetType(WorkSequence) Then
            Return ImportWorkSequences()
        ElseIf SelectedEntityType Is GetType(ActivityGroup) Then
            Return ImportActivityGroups()
        Else
            Return PasteData()
        End If
    End Function

    ''' <summary>
    ''' For each group in the entity list, selects its rows by entity name, and in data-scenario
    ''' mode also by scenario name, so one group name in two scenarios gets two separate row sets. A
    ''' False from the per-group import, or any exception, undoes created entities and clears state.
    ''' </summary>
    Private Function ImportActivityGroups() As Boolean
        Try
            For Each activityGroupInScenario As ActivityGroupProperties In entitiesInScenario
                Dim activityGroupName As String = activityGroupInScenario.Name
                Dim checkRowsForEntityAndScenarioName = Function(r As DataRow) (r.Field(Of String)(
                                                                                EntityPropertyInformation.EntityNamePropInfo.PropertyName) =
                                                                                activityGroupName) And
                                                                               (r.Field(Of String)(
                                                                                EntityPropertyInformation.ScenarioNamePropInfo.PropertyName) =
                                                                                activityGroupInScenario.ParentScenario.ScenarioName)
                Dim checkRowsOnlyForEntityName = Function(r As DataRow) (r.Field(Of String)(
                                                                         EntityPropertyInformation.EntityNamePropInfo.PropertyName) =
                                                                         activityGroupName)


                Dim activitiesForGroup As DataTable
                If IsAppliedToScenariosInData Then
                    activitiesForGroup = (From row As DataRow In dataTableForImport Where checkRowsForEntityAndScenarioName(row)).CopyToDataTable
                Else
                    activitiesForGroup = (From row As DataRow In dataTableForImport Where checkRowsOnlyForEntityName(row)).CopyToDataTable
                End If

                If activitiesForGroup IsNot Nothing AndAlso activitiesForGroup.Rows.Count > 0 Then
                    If Not ImportActivitiesToSingleActivityGroup(activityGroupInScenario, activitiesForGroup) Then
                        ClearModuleLevelVariables(True)
                        Return False
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ClearModuleLevelVariables(True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For each row the named activity is moved into the group at model level, then the linkage and
    ''' lag columns present are written to its properties for the group's scenario. An unknown
    ''' activity name prompts the user: a nonzero answer skips the row, zero returns False so the
    ''' caller undoes the import.
    ''' </summary>
    Private Function ImportActivitiesToSingleActivityGroup(scenarioActivityGroup As ActivityGroupProperties,
                                                           activitiesForImport As DataTable) As Boolean

        For Each activityRow As DataRow In activitiesForImport.Rows
            ' Read in activity name
            Dim activityName As String = Utilities.RemoveDBNullsFromString(activityRow.Item("ActivityName"), "")
            Dim foundActivity As Activity = scenarioActivityGroup.ParentModel.ActivityFoundFromName(activityName, False)

            If foundActivity Is Nothing Then
                If EvvezoTaskDialog.ShowWarningWithPrompt(fMainForm,
                                    "Activity '" & activityName & "' was not found. Do you want to continue?", "", "", "") <> 0 Then
                    Continue For
                Else
                    Return False
                End If
            Else
                ' Move activity into specified group
                foundActivity.ActivityGroup = scenarioActivityGroup.ActivityGroup
            End If

            ' Retrieve activity properties instance
            Dim activityProps As ActivityProperties = foundActivity(scenarioActivityGroup.ParentScenario)

            ' Read in other properties from the datatable
            For Each propInfoColumn As DataColumn In activitiesForImport.Columns
                ' Only columns present in the table are applied, so unmapped properties keep their
                ' values. Linkage text is parsed case-insensitively; blank or unrecognised text
                ' falls back to group start for the start linkage and group end for the end
                ' linkage, and a blank lag becomes 0.
                Select Case propInfoColumn.ColumnName
                    Case "StartDateLinkage"
                        Dim startLinkage As ActivityProperties.LinkageToGroup
                        If [Enum].TryParse(Utilities.RemoveDBNullsFromString(activityRow.Item("StartDateLinkage"), ""),
                                           True, startLinkage) Then
                            activityProps.StartLinkage = startLinkage
                        Else
                            activityProps.StartLinkage = ActivityProperties.LinkageToGroup.ToGroupStart
                        End If
                    Case "StartDateLag"
                        activityProps.StartLag = Utilities.RemoveDBNulls(activityRow.Item("StartDateLag"), 0.0)
                    Case "EndDateLinkage"
                        Dim endLinkage As ActivityProperties.LinkageToGroup
                        If [Enum].TryParse(Utilities.RemoveDBNullsFromString(activityRow.Item("EndDateLinkage"), ""),
                                           True, endLinkage) Then
                            activityProps.CompletionLinkage = endLinkage
                        Else
                            activityProps.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
                        End If
                    Case "EndDateLag"
                        activityProps.CompletionLag = Utilities.RemoveDBNulls(activityRow.Item("EndDateLag"), 0.0)
                End Select
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' For each work sequence: gathers its rows, orders them by start date or else completion date,
    ''' and sets the sequence start from the first row. It then drops redundant timing columns and
    ''' rebuilds the work items. Any exception is reported, created entities are undone and state is
    ''' cleared.
    ''' </summary>
    Private Function ImportWorkSequences() As Boolean
        Try
            For Each workSequenceInScenario As WorkSequenceProperties In entitiesInScenario
                Dim workSequenceName As String = workSequenceInScenario.Name
                Dim checkRowsForEntityAndScenarioName = Function(r As DataRow) (r.Field(Of String)(
                                                                                EntityPropertyInformation.EntityNamePropInfo.PropertyName) =
                                                                                workSequenceName) And
                                                                               (r.Field(Of String)(
                                                                                EntityPropertyInformation.ScenarioNamePropInfo.PropertyName) =
                                                                                workSequenceInScenario.ParentScenario.ScenarioName)
                Dim checkRowsOnlyForEntityName = Function(r As DataRow) (r.Field(Of String)(
                                                                         EntityPropertyInformation.EntityNamePropInfo.PropertyName) =
                                                                         workSequenceName)

                Dim workItemRows As IEnumerable(Of DataRow)
                If IsAppliedToScenariosInData Then
                    workItemRows = From row As DataRow In dataTableForImport Where checkRowsForEntityAndScenarioName(row)
                Else
                    workItemRows = From row As DataRow In dataTableForImport Where checkRowsOnlyForEntityName(row)
                End If

                ' Order by start date / completion date 1st before importing into sequence
                Dim workItemsForSequence As DataTable
                ' Sorting puts rows in sequence order because work items are appended one after
                ' another; with neither date column the sheet's row order is kept.
                If dataTableForImport.Columns.Contains("StartDate") Then
                    workItemsForSequence = (From r As DataRow In workItemRows Order By r.Item("StartDate")).CopyToDataTable
                ElseIf dataTableForImport.Columns.Contains("TerminationDate") Then
                    workItemsForSequence = (From r As DataRow In workItemRows Order By r.Item("TerminationDate")).CopyToDataTable
                Else
                    workItemsForSequence = workItemRows.CopyToDataTable
                End If

                ' With start dates, the earliest start becomes the sequence start, and a blank
                ' cell keeps the existing one. With only completion dates, the start moves back
                ' only if the first completion is earlier: a start at day 10 and first completion
                ' at day 6 moves it to day 6, giving that item 0 days instead of a negative
                ' duration.
                If workItemsForSequence IsNot Nothing AndAlso workItemsForSequence.Rows.Count > 0 Then
                    ' Get Work Sequence start date from datatable
                    If (workItemsForSequence.Columns.Contains("StartDate")) Then
                        ' this means start date is specified
                        workSequenceInScenario.StartDate = Utilities.RemoveDBNullsFromDate(workItemsForSequence.Rows(0).Item("StartDate"),
                                                                                           workSequenceInScenario.StartDate)
                    ElseIf (workItemsForSequence.Columns.Contains("TerminationDate")) Then
                        ' this means completion date is specified
                        Dim completionDate As Date = Utilities.RemoveDBNullsFromDate(workItemsForSequence.Rows(0).Item("TerminationDate"),
                                                                                     workSequenceInScenario.StartDate)
                        If completionDate < workSequenceInScenario.StartDate Then
                            ' Completion date is not consistent
                            workSequenceInScenario.StartDate = completionDate
                        End If
                    End If

                    ' One timing source is kept, in priority completion date, then duration, then
                    ' start date; with StartDate and Duration both mapped, StartDate is dropped
                    ' and durations are used as given. The StartDate case in
                    ' ImportWorkItemsToSingleWorkSequence therefore runs only when start date is
                    ' the sole timing column.
                    If workItemsForSequence.Columns.Contains("TerminationDate") Then
                        workItemsForSequence.TryRemoveColumn("StartDate")
                        workItemsForSequence.TryRemoveColumn("Duration")
                    ElseIf workItemsForSequence.Columns.Contains("Duration") Then
                        workItemsForSequence.TryRemoveColumn("StartDate")
                    End If

                    ImportWorkItemsToSingleWorkSequence(workSequenceInScenario, workItemsForSequence)
                End If
            Next
            Return True
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ClearModuleLevelVariables(True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves a name to a work item. An existing activity in no sequence gets a new item; one
    ''' already in this sequence is moved to the end and reused. One in another sequence is refused
    ''' with a message and Nothing returned. An unknown name creates a new item, named with a GUID
    ''' when blank.
    ''' </summary>
    Private Function AddWorkItem(parentSequence As WorkSequenceProperties, workItemName As String) As WorkItem
        Dim addedWorkItem As WorkItem = Nothing
        Dim foundActivityBase As ActivityBaseProperties = parentSequence.ParentScenario.ActivityBasePropertiesFoundFromName(workItemName)
        If foundActivityBase IsNot Nothing Then
            If foundActivityBase.ImplementationWork Is Nothing Then
                ' Activity base is not in the sequence, safe to add
                addedWorkItem = New WorkItem(parentSequence, workItemName) With {.ActivityBaseProps = foundActivityBase}
            ElseIf foundActivityBase.ImplementationWork.ParentSequenceProperties Is parentSequence Then

                ' Activity base found is already implemented in the current sequence but needs to be moved to the bottom
                foundActivityBase.ImplementationWork.Move(parentSequence.Count - 1 - foundActivityBase.ImplementationWork.CurrentPlaceInSequence)
                addedWorkItem = foundActivityBase.ImplementationWork
            Else
                ' Activity base found is assigned to a different work sequence
                EvvezoTaskDialog.
                    EvvezoMsgBox(
                    "The Activity '" & foundActivityBase.ActivityBase.Name &
                    "' cannot be added, since it is already in the work sequence '" &
                    foundActivityBase.ImplementationWork.ParentSequenceProperties.WorkSequence.Name & "'",
                    MsgBoxStyle.Exclamation, "Problem - unable to add activity")
            End If
        Else
            ' Activity name not found as an existing Activity
            If String.IsNullOrWhiteSpace(workItemName) Then
                ' Create a unique Activity name
                workItemName = Guid.NewGuid.ToString()
            End If
            addedWorkItem = New WorkItem(parentSequence, workItemName)
        End If
        Return addedWorkItem
    End Function

    ''' <summary>
    ''' Existing items are cleared, then each row appends an item while a running start date,
    ''' beginning at the sequence start, advances to each added item's finish date. Rows for which
    ''' AddWorkItem returns Nothing are skipped and do not advance it.
    ''' </summary>
    Private Sub ImportWorkItemsToSingleWorkSequence(scenarioWorkSequence As WorkSequenceProperties,
                                                    workItemsForImport As DataTable)
        ' Dividing by this factor multiplies by one million, so a sheet value of 2.5 is stored as
        ' 2,500,000.
        Dim conversionToMMCost As Double = 0.000001

        scenarioWorkSequence.ClearWorkItems()
        Dim workItemJustAdded As WorkItem = Nothing
        Dim StartDate As Date = scenarioWorkSequence.StartDate
        For Each workItemRow As DataRow In workItemsForImport.Rows
            Dim newWorkItem As WorkItem = AddWorkItem(scenarioWorkSequence,
                                                      Utilities.RemoveDBNullsFromString(workItemRow.Item("WorkItemName"), ""))
            If newWorkItem IsNot Nothing Then
                ' Read in other properties from the datatable
                For Each propInfoColumn As DataColumn In workItemsForImport.Columns
                    Select Case propInfoColumn.ColumnName
                        Case "FixedCost"
                            newWorkItem.FixedCostElement = Utilities.RemoveDBNulls(workItemRow.Item("FixedCost"),
                                                                                   0.0) / conversionToMMCost
                        Case "Color"
                            newWorkItem.ItemColor = Utilities.RemoveDBNullsFromHTMLColorString(workItemRow.Item("Color"), Color.Empty)
                        Case "Remarks"
                            newWorkItem.Remarks = Utilities.RemoveDBNullsFromString(workItemRow.Item("Remarks"), "")
                        ' Duration is measured from the running start: with the running start at
                        ' day 0 and a completion at day 12, the item lasts 12 days and the next
                        ' item starts at its finish.
                        Case "TerminationDate"
                            Dim completionDate As Date = Utilities.RemoveDBNullsFromDate(workItemRow.Item("TerminationDate"), StartDate)
                            newWorkItem.Duration = (completionDate - StartDate).TotalDays
                        Case "Duration"
                            newWorkItem.Duration = Utilities.RemoveDBNulls(workItemRow.Item("Duration"), 0.0)
                        ' Start dates become durations after the fact: each new item starts at 0,
                        ' and the previous item's duration is set to the gap between this row's
                        ' start and the previous item's start. Starts at days 0 and 7 give the
                        ' first item 7 days; the last item keeps 0.
                        Case "StartDate"
                            newWorkItem.Duration = 0
                            If workItemJustAdded IsNot Nothing Then
                                ' Update the duration of the previous work item added to the sequence based on the current work item's Start Date
                                Dim startDate_ As Date = Utilities.RemoveDBNullsFromDate(workItemRow.Item("StartDate"), StartDate)
                                workItemJustAdded.Duration = (startDate_ - workItemJustAdded.StartDate).TotalDays
                            End If

                    End Select
                Next
                ' keep track of the item just added, to assist with tweaking its duration later on
                workItemJustAdded = newWorkItem
                ' FinishDate chains items end to end; in start-date mode it equals the item's own
                ' start, since its duration is still 0 here.
                StartDate = workItemJustAdded.FinishDate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Final stage for types with a table edit form: loads the target entities into the form,
    ''' builds its rows, then pastes each import column into the grid column of the same name from
    ''' row 0 down. A column that pastes only in part shows a message with the property's display
    ''' name but does not stop the import.
    ''' </summary>
    Public Function PasteData() As Boolean
        Try
            ' If the option chosen is replicate load data across all scenarios, replicate data table block as many as the total number of scenarios
            If ScenarioOption = ScenarioOptions.ApplyToAllScenarios Then
                dataTableForImport = CreateTableWithReplicatedRows(dataTableForImport,
                                                                   m_DestinationModel.CountOfEditableScenarios)
            End If

            With xTableEditForm
                .ScenarioEntitiesCollection.Clear()
                .ScenarioEntitiesCollection.AddRange(entitiesInScenario)

                ' Populate datagridview
                .PopulateRows()
                For columnIndex As Integer = 0 To dataTableForImport.Columns.Count - 1
                    Dim columnName As String = dataTableForImport.Columns(columnIndex).ColumnName
                    Dim colValues As String() = dataTableForImport.GetColumnDataAsArray(Of String)(columnName)
                    ' Lookup by name works because import columns were renamed to property names,
                    ' and those names came from the grid's own column Names in
                    ' CreateEntityPropertiesList.
                    Dim startCell As DataGridViewCell = .DGVEditTable(columnName, 0)
                    If Not .DGVEditTable.PasteFromStringArray(colValues, startCell, True) Then
                        Dim propertyDisplayName As String = GetPropertyDisplayName(columnName)
                        EvvezoTaskDialog.
                            EvvezoMessageBox.Show("Some data For '" & propertyDisplayName & "' were invalid and were ignored.",
                                                   messageBoxCaption)
                    End If
                Next
            End With

            Return True
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ClearModuleLevelVariables(True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finishes the import. Work sequences and activity groups are already applied, so only a
    ''' success message is shown; other types open the edit form modally and a Cancel undoes the
    ''' created entities. State is cleared either way, and True is returned only when no undo was
    ''' needed and no error occurred.
    ''' </summary>
    Public Function PostProcess() As Boolean
        Try
            Dim IsUndoNeeded As Boolean
            If SelectedEntityType Is GetType(WorkSequence) Then
                IsUndoNeeded = False
                EvvezoTaskDialog.ShowInformationMessage(fMainForm, "Work sequences successfully updated.", "", "", "")
            ElseIf SelectedEntityType Is GetType(ActivityGroup) Then
                IsUndoNeeded = False
                EvvezoTaskDialog.ShowInformationMessage(fMainForm, "Activity Groups successfully updated.", "", "", "")
            Else
                Select Case xTableEditForm.ShowDialog(fMainForm)
                    Case DialogResult.Cancel
                        IsUndoNeeded = True
                    Case Else
                        IsUndoNeeded = False
                End Select
            End If

            Utilities.SetMicePointers(Cursors.WaitCursor)
            ClearModuleLevelVariables(IsUndoNeeded)

            Return Not IsUndoNeeded
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ClearModuleLevelVariables(True)
            Return False
        Finally
            Utilities.SetMicePointers(Cursors.Default)
        End Try
    End Function

#End Region

#Region "Helper Functions for Importing Data"

    ''' <summary>
    ''' Moves each import column to its property's position in EntityPropertiesList, skipping
    ''' properties without a column. With list order Name, Rate, Depth and columns Depth, Name, Name
    ''' goes to 0 and Depth to 1.
    ''' </summary>
    Private Sub SortColumnOrderForImport()
        Dim columnIndex As Integer
        Dim newOutputOrder As Integer = 0
        ' Sort the column ordinals as per the Entities Properties List
        For Each propertyInfo In EntityPropertiesList
            columnIndex = dataTableForImport.Columns.IndexOf(propertyInfo.PropertyName)
            If columnIndex > -1 Then
                dataTableForImport.Columns(columnIndex).SetOrdinal(newOutputOrder)
                newOutputOrder += 1
            End If
        Next
    End Sub

    ''' <summary>
    '''     Create a table having a number of replicated rows. This is not the same
    '''     as simply copying the same datatable twice (the source) onto a new table.
    ''' </summary>
    ''' <param name="sourceDT">Original table to copy data from</param>
    ''' <param name="TotalCopiesNeeded">Total copies of the source rows needed in the new table.</param>
    ''' <returns></returns>
    Private Function CreateTableWithReplicatedRows(sourceDT As DataTable, TotalCopiesNeeded As Integer) As DataTable

        ' Fewer than one copy gives Nothing; otherwise the copy is the first block and each
        ' further pass appends every source row again from its value array.
        If TotalCopiesNeeded < 1 Then
            Return Nothing
        Else
            Dim newDT As DataTable = sourceDT.Copy
            For n As Integer = 1 To TotalCopiesNeeded - 1
                For Each row As DataRow In sourceDT.Rows
                    newDT.Rows.Add(row.ItemArray)
                Next
            Next

            Return newDT
        End If
    End Function

    ''' <summary>
    ''' Finds the display name through the current mappings and falls back to the property name
    ''' itself when no mapping uses it.
    ''' </summary>
    Private Function GetPropertyDisplayName(propertyName As String) As String
        For Each mapping As ColumnMapping In ColumnMappingsList
            If mapping.PropertyInfo.PropertyName = propertyName Then
                Return mapping.PropertyInfo.DisplayName
            End If
        Next
        Return propertyName
    End Function

    ''' <summary>
    ''' Reads the entity-name column, one entry per row with repeats, and resolves it to entities in
    ''' scenarios according to the scenario option. In all-scenarios mode each editable scenario is
    ''' processed in turn and the results appended. Entities newly created in the model are then
    ''' listed in one information message.
    ''' </summary>
    Private Function GetListOfEntitiesInScenario(sourceDataTable As DataTable,
                                                 groupEdit As UserEdit) As List(Of EntityInScenario)
        Dim entityNames As List(Of String) = sourceDataTable.GetColumnDataAsList(Of String)(
            EntityPropertyInformation.EntityNamePropInfo.PropertyName)
        Dim resultsTuple As (List(Of EntityInScenario), List(Of EntityInModel))

        Dim entitiesForImport As List(Of EntityInScenario) = Nothing
        Dim newlyCreatedEntites As List(Of EntityInModel) = Nothing
        Select Case ScenarioOption
            Case ScenarioOptions.ApplyToSingleScenario
                resultsTuple = GetEntitiesInScenario(entityNames, SelectedScenario, groupEdit)
                entitiesForImport = resultsTuple.Item1
                newlyCreatedEntites = resultsTuple.Item2

            Case ScenarioOptions.ApplyToAllScenarios
                entitiesForImport = New List(Of EntityInScenario)
                newlyCreatedEntites = New List(Of EntityInModel)
                For Each editableScenario In m_DestinationModel.GetEditableScenarios
                    resultsTuple = GetEntitiesInScenario(entityNames, editableScenario, groupEdit)
                    entitiesForImport.AddRange(resultsTuple.Item1)
                    newlyCreatedEntites.AddRange(resultsTuple.Item2)
                Next

            Case ScenarioOptions.ApplyToScenariosInData
                ' Scenario names are read row by row like entity names, so index n of both lists
                ' comes from the same row.
                Dim scenarioNames As List(Of String) = sourceDataTable.GetColumnDataAsList(Of String)(
                    EntityPropertyInformation.ScenarioNamePropInfo.PropertyName)

                resultsTuple = GetEntitiesInScenario(entityNames, scenarioNames, groupEdit)
                entitiesForImport = resultsTuple.Item1
                newlyCreatedEntites = resultsTuple.Item2
        End Select

        ' Prompt the user as to the number of new entities created.
        If newlyCreatedEntites.Count > 0 Then
            Dim message As New Text.StringBuilder("New entities created: " & Environment.NewLine)
            message.AppendGroupedList(", ", newlyCreatedEntites.Select(Function(e) e.Name), 0, 0, "")
            EvvezoTaskDialog.ShowInformationMessage(fMainForm,
                                                     "Number of new entities created: " & newlyCreatedEntites.Count.ToString(),
                                                     "", "", message.ToString)
        End If

        Return entitiesForImport
    End Function

    ''' <summary>
    ''' Runs after PerformDataValidityChecks has rejected duplicate assignments, so no two columns
    ''' are renamed to the same property name. Columns are looked up by their original source names,
    ''' which still match the preview's headers.
    ''' </summary>
    Private Sub ApplyPropertyNamesToDataTableAndRemoveIgnoredColumns(dtToModify As DataTable)
        For Each mapping As ColumnMapping In ColumnMappingsList
            If mapping.PropertyInfo Is EntityPropertyInformation.IgnoredPropInfo Then
                ' Column is mapped to Ignore - this will be removed
                dtToModify.Columns.Remove(mapping.SourceColumnName)
            Else
                ' Column in source table is renamed to the actual Property Names
                dtToModify.Columns(mapping.SourceColumnName).ColumnName = mapping.PropertyInfo.PropertyName
            End If
        Next
    End Sub

    ''' <summary>
    '''     Checks the datatable to be imported for the following validity checks:
    '''     <list type="bullet">
    '''         <term>Existence of at least one row and one column</term>
    '''         <term>Existence of 'Entity Name' in at least one of the columns</term>
    '''         <term>Existence of 'Destination Scenario' for the whole datatable</term>
    '''     </list>
    ''' </summary>
    Private Sub PerformDataValidityChecks(dtForImport As DataTable)
        ' The checks run in this order and the first failure throws an invalid-data exception,
        ' which PrepareTableAndScenarioEntities reports before undoing.
        If dtForImport.Rows.Count = 0 OrElse dtForImport.Columns.Count = 0 Then
            Throw New FUTUREInvalidDataException("There is no data to load.")
        End If

        If IsMappingAssignmentDuplicated() Then
            Throw New FUTUREInvalidDataException("Some data columns were assigned to the same property.")
        End If

        If Not ColumnMappingsList.Any(Function(x) x.PropertyInfo Is EntityPropertyInformation.EntityNamePropInfo) Then
            Throw _
                New FUTUREInvalidDataException(
                    "One of the columns must be assigned to Entity Name.")
        End If

        If IsAppliedToSingleScenario Then
            If SelectedScenario Is Nothing Then
                Throw New FUTUREInvalidDataException("Destination Scenario has Not been selected")
            End If
        Else
            If IsAppliedToScenariosInData Then
                If Not ColumnMappingsList.Any(Function(x) x.PropertyInfo Is EntityPropertyInformation.ScenarioNamePropInfo) Then
                    Throw _
                        New FUTUREInvalidDataException(
                            "One of the columns must be assigned to Scenario Name.")
                End If
            End If
        End If

        If SelectedEntityType Is GetType(WorkSequence) Then
            ' Work-item and activity-name entries are matched by PropertyName text, because those
            ' entries are new instances each time the property list is rebuilt, not shared ones.
            If Not ColumnMappingsList.Any(Function(x) x.PropertyInfo.PropertyName = "WorkItemName") Then
                Throw _
                    New FUTUREInvalidDataException(
                        "One of the columns must be assigned to WorkItem Name.")
            End If
        ElseIf SelectedEntityType Is GetType(ActivityGroup) Then
            If Not ColumnMappingsList.Any(Function(x) x.PropertyInfo.PropertyName = "ActivityName") Then
                Throw _
                    New FUTUREInvalidDataException(
                        "One of the columns must be assigned to Activity Name.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pairs each row's entity name with its scenario name, finding or creating both. New scenarios
    ''' are counted by comparing the model's scenario count before and after, and reported once. A
    ''' repeated entity/scenario pair is kept once for work sequences, where several rows describe
    ''' items of one sequence, and throws for every other type.
    ''' </summary>
    Private Function GetEntitiesInScenario(entityNames As List(Of String),
                                           scenarioNames As List(Of String),
                                           groupEdit As UserEdit
                                           ) As (List(Of EntityInScenario), List(Of EntityInModel))

        ' Create list of entities in scenario
        Dim entitiesInScenarioList As New List(Of EntityInScenario)
        Dim newlyCreatedEntites As New List(Of EntityInModel)

        ' Contingency: create scenario if does not exist
        Dim currentScenarioEntitiesCount = m_DestinationModel.Scenarios.Count
        For n As Integer = 0 To entityNames.Count - 1
            Dim entityTuple = fMainForm.FindOrCreateEntityInModel(entityNames(n), SelectedEntityType, m_DestinationModel, groupEdit)
            If entityTuple.Item2 Then newlyCreatedEntites.Add(entityTuple.Item1)
            Dim scenarioEntity = m_DestinationModel.FindOrCreateScenario(scenarioNames(n))
            Dim foundEntityInScenario = entityTuple.Item1(scenarioEntity)
            If entitiesInScenarioList.Contains(foundEntityInScenario) Then
                If SelectedEntityType IsNot GetType(WorkSequence) Then
                    Throw New FUTUREInvalidDataException("Duplicate entry found for '" & entityNames(n) & "' in scenario '" & scenarioNames(n) & "'.")
                End If
            Else
                entitiesInScenarioList.Add(foundEntityInScenario)
            End If
        Next

        Dim newScenarioEntitiesCount = m_DestinationModel.Scenarios.Count
        If currentScenarioEntitiesCount <> newScenarioEntitiesCount Then
            EvvezoTaskDialog.
                EvvezoMessageBox.Show("Number of new scenarios created: " & (newScenarioEntitiesCount - currentScenarioEntitiesCount).ToString,
                                    messageBoxCaption)
        End If

        Return (entitiesInScenarioList, newlyCreatedEntites)

    End Function

    ''' <summary>
    ''' Works like the overload above but against one fixed scenario; entity creation goes into
    ''' groupEdit, and the second tuple item lists only entities newly created in the model.
    ''' </summary>
    Private Function GetEntitiesInScenario(entityNames As List(Of String),
                                           destinationScenario As Scenario,
                                           groupEdit As UserEdit
                                           ) As (List(Of EntityInScenario), List(Of EntityInModel))

        ' EntityNames might contain the same entity name twice, e.g. for two different WorkItems of the same work sequence.
        ' The same EntityInScenario is then found twice, so it is added to the list only once.

        ' Create list of entities in scenario
        Dim entitiesInScenarioList As New List(Of EntityInScenario)
        Dim newlyCreatedEntites As New List(Of EntityInModel)
        For n As Integer = 0 To entityNames.Count - 1
            Dim entityTuple = fMainForm.FindOrCreateEntityInModel(entityNames(n), SelectedEntityType, m_DestinationModel, groupEdit)
            If entityTuple.Item2 Then newlyCreatedEntites.Add(entityTuple.Item1)
            Dim scenarioEntity = destinationScenario
            Dim foundEntityInScenario = entityTuple.Item1(scenarioEntity)
            If entitiesInScenarioList.Contains(foundEntityInScenario) Then
                'by doing nothing here we abort the addition of the item twice into the list but the item is already in the list from before so there is no need to refind or create it
                If SelectedEntityType IsNot GetType(WorkSequence) Then
                    Throw New FUTUREInvalidDataException("Duplicate entry found for '" & entityNames(n) & "'.")
                End If
            Else
                entitiesInScenarioList.Add(foundEntityInScenario)
            End If
        Next

        Return (entitiesInScenarioList, newlyCreatedEntites)
    End Function

    ''' <summary>
    ''' Groups mappings by the referenced property entry; any entry other than Ignored chosen by two
    ''' or more columns is a duplicate, for example two columns both set to "Start Date".
    ''' </summary>
    Public Function IsMappingAssignmentDuplicated() As Boolean

        Dim propertiesAssignmentGroupProj = Function(x As ColumnMapping) x.PropertyInfo
        Dim query = ColumnMappingsList.GroupBy(propertiesAssignmentGroupProj)

        For Each propertyGroup In query
            If propertyGroup.Key IsNot EntityPropertyInformation.IgnoredPropInfo Then
                If propertyGroup.Count > 1 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the preview from path, range and header flag. A blank path or range gives an empty
    ''' table, and a read failure is reported and also gives an empty table, so mappings are rebuilt
    ''' every time. ResetColumnMappings(False) keeps earlier choices by column position where it
    ''' can.
    ''' </summary>
    Private Sub UpdatePreviewData()
        Try
            Utilities.SetMicePointers(Cursors.WaitCursor)

            ' 1) Clear Preview datasource
            If String.IsNullOrWhiteSpace(SourceExcelFilePath) OrElse String.IsNullOrWhiteSpace(SourceExcelRange) Then
                m_DTPreview = New DataTable
            Else
                ' Call to new functions for reading into datatable with Syncfusion
                ' 2) Extract table from Excel import parameters
                Try
                    m_DTPreview = ReadDataIntoDatatable(SourceExcelFilePath, SourceExcelRange, SourceHasDataHeaders, True)
                Catch ex As Exception
                    Utilities.ErrorsFromGUI(True,
                                            New FUTUREInvalidDataException("Errors encountered reading data - " & ex.Message), "", Nothing)
                    m_DTPreview = New DataTable
                End Try
            End If
            DataPreviewBindingSource.DataSource = m_DTPreview
            DataPreviewBindingSource.ResetBindings(True)

            ' 3) Re-create Column Mappings
            ResetColumnMappings(False)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetMicePointers(Cursors.Default)
        End Try
    End Sub

    ''' <summary>
    ''' When the property list is kept, earlier choices are saved by column position and restored if
    ''' any was not Ignored. Old [Ignored, Name] with a new three-column preview restores columns 0
    ''' and 1 and name-matches column 2. If all were Ignored, or the list is rebuilt, every column
    ''' is name-matched.
    ''' </summary>
    Private Sub ResetColumnMappings(IsEntityPropertiesListResetNeeded As Boolean)
        ' Store previous column mapping info
        Dim propsMappingFromBeforeReset As EntityPropertyInformation() = Nothing
        Dim oldMappingWasNotAllIgnored As Boolean
        If IsEntityPropertiesListResetNeeded Then
            oldMappingWasNotAllIgnored = False
        Else
            oldMappingWasNotAllIgnored = False
            ReDim propsMappingFromBeforeReset(ColumnMappingsList.Count - 1)
            For i As Integer = 0 To ColumnMappingsList.Count - 1
                propsMappingFromBeforeReset(i) = ColumnMappingsList(i).PropertyInfo
                If propsMappingFromBeforeReset(i) IsNot EntityPropertyInformation.IgnoredPropInfo Then
                    oldMappingWasNotAllIgnored = True
                End If
            Next
        End If

        ' 1) Clear column mappings
        ColumnMappingsList.Clear()

        ' 2) Reset properties list if necessary
        If IsEntityPropertiesListResetNeeded Then
            CreateEntityPropertiesList()
        End If

        ' 3) Re-create the column mappings
        Dim columnName As String
        For n As Integer = 0 To m_DTPreview.Columns.Count - 1
            columnName = m_DTPreview.Columns(n).ColumnName
            ColumnMappingsList.Add(New ColumnMapping(ColumnMappingsList, columnName))

            If oldMappingWasNotAllIgnored AndAlso n < propsMappingFromBeforeReset.Length Then
                ' Restore any previous mapping for properties if available
                ColumnMappingsList(n).PropertyInfo = propsMappingFromBeforeReset(n)
            Else
                ' Set property info from matching column source name else set to Ignored
                Dim matchingProperty = FindEntityPropertyFromName(ColumnMappingsList(n).SourceColumnName)
                If matchingProperty IsNot Nothing Then ColumnMappingsList(n).PropertyInfo = matchingProperty
            End If
        Next
        ColumnMappingsList.ResetBindings()

    End Sub

    ''' <summary>
    ''' Case-insensitive, with display names tried first, so a header "start date" matches the
    ''' "Start Date" entry before property names are considered.
    ''' </summary>
    Private Function FindEntityPropertyFromName(nameToFind As String) As EntityPropertyInformation
        ' Find display name first.  If this fails, test with the property name as well.
        Dim matchingProperty = EntityPropertiesList.ToList.Find(Function(x) String.Equals(x.DisplayName, nameToFind, StringComparison.OrdinalIgnoreCase))
        If matchingProperty Is Nothing Then matchingProperty = EntityPropertiesList.ToList.Find(Function(x) String.Equals(x.PropertyName, nameToFind, StringComparison.OrdinalIgnoreCase))
        Return matchingProperty
    End Function

    ''' <summary>
    ''' Formula results are always read as computed values. PreserveOleDate is added only for
    ''' unformatted reads, used for the work-sequence import, and ColumnNames takes headers from the
    ''' first row when requested.
    ''' </summary>
    Private Function ReadDataIntoDatatable(excelFilePath As String,
                                           excelRange As String,
                                           hasDataHeaders As Boolean,
                                           IsReadAsFormattedText As Boolean) As DataTable

        Dim dataTableOptions As Syncfusion.XlsIO.ExcelExportDataTableOptions = Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues
        If Not IsReadAsFormattedText Then
            dataTableOptions = dataTableOptions Or Syncfusion.XlsIO.ExcelExportDataTableOptions.PreserveOleDate
        End If
        If hasDataHeaders Then
            dataTableOptions = dataTableOptions Or Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames
        End If
        Return ExcelUtilities.GetDataTableFromXLSIORange(excelFilePath, excelRange, dataTableOptions)

    End Function

#End Region

#Region "Entity Property Methods"

    ''' <summary>
    ''' ActivityGroup is added first, so the constructor's EntityTypes.First selects it; list
    ''' position is also the index SelectedEntityTypeIndex exposes.
    ''' </summary>
    Private Sub CreateEntityTypesList()
        With m_EntityTypes
            .Add(GetType(ActivityGroup))
            .Add(GetType(Reservoir))
            .Add(GetType(InterTankFlow))
            .Add(GetType(Network))
            .Add(GetType(Node))
            .Add(GetType(Well))
            .Add(GetType(PlannedChange))
            .Add(GetType(Curb))
            .Add(GetType(WorkSequence))
        End With
    End Sub

    ''' <summary>
    ''' Only the listed types have an edit form; ActivityGroup and WorkSequence reach the Case Else
    ''' and throw, so callers branch on those two first.
    ''' </summary>
    Private Function GetTableEditForm(entityType As Type) As ITableEditForm
        Select Case entityType
            Case GetType(PlannedChange)
                Return New TableEditPlannedChangeForm(m_DestinationModel)
            Case GetType(Curb)
                Return New TableEditCurbForm(m_DestinationModel)
            Case GetType(Reservoir)
                Return New TableEditReservoirForm(m_DestinationModel)
            Case GetType(InterTankFlow)
                Return New TableEditInterTankFlowForm(m_DestinationModel)
            Case GetType(Network)
                Return New TableEditNetworkForm(m_DestinationModel)
            Case GetType(Node)
                Return New TableEditNodeForm(m_DestinationModel)
            Case GetType(Well)
                Return New TableEditWellSegmentForm(m_DestinationModel)
            Case Else
                Throw New NotImplementedException("Load properties for selected entity type is not yet implemented.")
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the choices from scratch. Work sequences and activity groups use fixed lists. Other
    ''' types borrow a temporary edit form: each grid column group adds a separator and one entry
    ''' per column, with the column Name as property name. A header "Rate", new line, "(m3/d)" gives
    ''' display "Rate" and unit "m3/d". The form is disposed afterwards.
    ''' </summary>
    Private Sub CreateEntityPropertiesList()
        With EntityPropertiesList
            .Clear()

            .Add(EntityPropertyInformation.IgnoredPropInfo)
            AddSeparatorLine()
            .Add(EntityPropertyInformation.EntityNamePropInfo)
            ' Added for both non-single options, directly after the entity-name entry.
            If Not IsAppliedToSingleScenario Then .Add(EntityPropertyInformation.ScenarioNamePropInfo)
        End With

        If SelectedEntityType Is GetType(WorkSequence) Then
            AddWorkSequenceSpecificPropertiesList()
        ElseIf SelectedEntityType Is GetType(ActivityGroup) Then
            AddActivityGroupSpecificPropertiesList()
        Else
            ' The code below is to go through the datagridview properties of the selected form (subject to change with changes to the GUI) in order to sequentially retrieve the 
            ' datagridview column names for display purposes and so that they can be used to derive the property values in the model.
            Dim columnsSourceForm As ITableEditForm = GetTableEditForm(SelectedEntityType)
            Dim dgvEditTable As EvvezoDataGridView = columnsSourceForm.DGVEditTable

            For Each dgcg As DataGridViewColumnGroup In dgvEditTable.ColumnGroups
                AddSeparatorLine()
                For n As Integer = 0 To dgcg.ColumnCount - 1
                    Dim columnHeaderText As String() = Split(dgcg(n).HeaderText, Environment.NewLine)
                    Dim propertyName As String = dgcg(n).Name()
                    Dim displayname As String = columnHeaderText(0)
                    Dim propertyUnit As String = ""
                    If columnHeaderText.Count > 1 Then propertyUnit = RemoveParentheses(columnHeaderText(1))
                    EntityPropertiesList.Add(New EntityPropertyInformation(propertyName, displayname, propertyUnit))
                Next
            Next
            columnsSourceForm.Dispose()
        End If

        ' Notify changes to the bindings on the combobox
        EntityPropertiesList.ResetBindings()

    End Sub

    ''' <summary>
    ''' These property names must match the column names the work-sequence import tests, such as
    ''' "TerminationDate"; the display names are what header matching in FindEntityPropertyFromName
    ''' tries first.
    ''' </summary>
    Private Sub AddWorkSequenceSpecificPropertiesList()
        With EntityPropertiesList
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("WorkItemName", "WorkItem Name", ""))
            .Add(New EntityPropertyInformation("FixedCost", "Fixed Cost", "MM"))
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("StartDate", "Start Date", ""))
            .Add(New EntityPropertyInformation("TerminationDate", "Completion Date", ""))
            .Add(New EntityPropertyInformation("Duration", "Duration", ""))
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("Color", "Color", ""))
            .Add(New EntityPropertyInformation("Remarks", "Remarks", ""))
        End With
    End Sub

    ''' <summary>
    ''' These property names must match the columns read in ImportActivitiesToSingleActivityGroup
    ''' and the "ActivityName" check in PerformDataValidityChecks.
    ''' </summary>
    Private Sub AddActivityGroupSpecificPropertiesList()
        With EntityPropertiesList
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("ActivityName", "Activity", ""))
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("StartDateLinkage", "Start Date Linkage", ""))
            .Add(New EntityPropertyInformation("StartDateLag", "Start Date Lag", ""))
            AddSeparatorLine()
            .Add(New EntityPropertyInformation("EndDateLinkage", "Completion Date Linkage", ""))
            .Add(New EntityPropertyInformation("EndDateLag", "Completion Date Lag", ""))
        End With
    End Sub

    ''' <summary>
    ''' Strips every parenthesis, so "(m/s)" becomes "m/s"; blank input is returned unchanged.
    ''' </summary>
    Private Function RemoveParentheses(originalText As String) As String
        If String.IsNullOrWhiteSpace(originalText) Then Return originalText
        Return originalText.Replace("(", "").Replace(")", "")
    End Function

    Private Sub AddSeparatorLine()
        EntityPropertiesList.Add(EntityPropertyInformation.SeparatorPropInfo)
    End Sub

#End Region

#Region "XML Serialization"

    ''' <summary>
    ''' Serialises a proxy built from this model, not the model itself.
    ''' </summary>
    Public Sub WritePropertiesToXML(filename As String) Implements IPropertiesToXML.WritePropertiesToXML
        FileUtilities.SerializeToXMLFile(New SerializableProxyForLoadEntityPropertiesPM(Me), filename)
    End Sub

    Public Sub ReadPropertiesFromXML(filename As String) Implements IPropertiesToXML.ReadPropertiesFromXML
        ' Read the XML to SerializableProxyForLoadEntityPropertiesPM
        Dim xmlPM As SerializableProxyForLoadEntityPropertiesPM = FileUtilities.DeserializeFromXMLFile(Of SerializableProxyForLoadEntityPropertiesPM)(filename)
        ReadPropertiesFromProxy(xmlPM)
    End Sub

    ''' <summary>
    ''' Order matters: entity type first, rebuilding the property list, then scenario option, then
    ''' file, range and header flag, each re-reading the preview and rebuilding mappings. Only then
    ''' are the saved property names applied. Problems are collected and shown together rather than
    ''' stopping the load.
    ''' </summary>
    Private Sub ReadPropertiesFromProxy(proxyToApply As SerializableProxyForLoadEntityPropertiesPM)
        Dim infoMsg As New Text.StringBuilder

        With proxyToApply
            ' An unresolved type name, or a type not in EntityTypes, keeps the current type and
            ' adds a message.
            Dim entityType As Type = Type.GetType(.SelectedEntityTypeName)
            If entityType IsNot Nothing AndAlso EntityTypes.Contains(entityType) Then
                SelectedEntityType = entityType
            Else
                infoMsg.AppendLine("'" & .SelectedEntityTypeName & "' is not a valid Entity type.")
            End If

            ' A failed parse leaves m_scenarioOption at its default, single scenario, so the
            ' Select below still applies a valid option.
            If Not [Enum].TryParse(Of ScenarioOptions)(.ScenarioOptionString, True, m_scenarioOption) Then
                infoMsg.AppendLine("'" & .ScenarioOptionString & "' is not a valid scenario option.")
            End If
            Select Case ScenarioOption
                Case ScenarioOptions.ApplyToScenariosInData : IsAppliedToScenariosInData = True
                Case ScenarioOptions.ApplyToAllScenarios : IsAppliedToAllScenarios = True
                Case ScenarioOptions.ApplyToSingleScenario
                    IsAppliedToSingleScenario = True
                    Dim foundScenario As Scenario = m_DestinationModel.ScenarioFoundFromName(.SelectedScenarioName)
                    If foundScenario IsNot Nothing Then
                        ' Assigned to the field, so no SelectedScenarioIndex notification is
                        ' raised for this change.
                        m_SelectedScenario = foundScenario
                    Else
                        infoMsg.AppendLine("'" & .SelectedScenarioName & "' is not a valid scenario.")
                    End If
            End Select

            SourceExcelFilePath = .SourceExcelFile
            SourceExcelRange = .SourceExcelRange
            SourceHasDataHeaders = .SourceHasDataHeaders

            Dim properiesErrorMessage As String = ApplyPropNameListToColumnMappingsList(.MappedPropertyNames)
            If Not String.IsNullOrWhiteSpace(properiesErrorMessage) Then
                infoMsg.AppendLine(properiesErrorMessage)
            End If
        End With

        If infoMsg.Length > 0 Then
            EvvezoTaskDialog.EvvezoMessageBox.Show(infoMsg.ToString, messageBoxCaption)
        End If

    End Sub

    ''' <summary>
    ''' Applies saved names by position. With 5 names and 3 columns only the first 3 are used; with
    ''' 2 names and 3 columns the third keeps whatever ResetColumnMappings gave it. Names are
    ''' matched as in FindEntityPropertyFromName, unmatched names set their column to Ignored, and
    ''' the collected messages are returned, empty when everything fitted.
    ''' </summary>
    Private Function ApplyPropNameListToColumnMappingsList(namesList As List(Of String)) As String
        Dim report As New Text.StringBuilder
        Dim lastOkColumn As Integer
        Select Case namesList.Count
            Case ColumnMappingsList.Count
                ' Fine - list counts are the same
                lastOkColumn = namesList.Count - 1
            Case Is > ColumnMappingsList.Count
                ' Take only ColumnMappingsList.Count entries
                lastOkColumn = ColumnMappingsList.Count - 1
                report.AppendLine("The listed columns in the XML template exceeds the available columns from excel. The excess was discarded.")
            Case Is < ColumnMappingsList.Count
                ' Then those who were not listed in XML are defaulted to Ignore
                lastOkColumn = namesList.Count - 1
                report.AppendLine("The listed columns in the XML template is less than available columns from excel. The remaining columns were set to <Ignore>.")
        End Select

        For n As Integer = 0 To lastOkColumn
            Dim foundProperty = FindEntityPropertyFromName(namesList(n))
            If foundProperty Is Nothing Then
                ColumnMappingsList(n).PropertyInfo = EntityPropertyInformation.IgnoredPropInfo
                report.AppendLine("'" & namesList(n) & "' is not a valid entity property.")
            Else
                ColumnMappingsList(n).PropertyInfo = foundProperty
            End If
        Next

        Return report.ToString
    End Function


#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Releases only the preview table; the import-run objects are released through
    ''' ClearModuleLevelVariables.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_DTPreview?.Dispose()
    End Sub

#End Region
End Class
