Imports Syncfusion.WinForms.ListView
Imports Syncfusion.WinForms.ListView.Enums
Imports Syncfusion.WinForms.ListView.Events

Public Class EvvezoFilteredSelectionEntities
    Inherits EvvezoFilteredSelectionBase

#Region "Constants used in this class"

    Protected filterIndicator As String = "◀".ToString

#End Region

#Region "Elements that appear on screen"

    Private WithEvents typeFilterSfComboBox As SfComboBox
    Private TypeDGVColumn As DataGridViewTextBoxColumn

#End Region

#Region "Class-scope variables"

    Private m_ActiveTypeFilters As New List(Of String)
    Private m_NumAvailableEntityTypes As Integer

#End Region

#Region "Constructors"

    Public Sub New()
        ' Create the new column and add it to the grid view.
        TypeDGVColumn = New DataGridViewTextBoxColumn With {.Name = "EntityTypesColumn",
                                                            .HeaderText = "Type",
                                                            .DataPropertyName = "EntityTypeColumns"}
        ' Index 0 makes Type the first grid column. Its DataPropertyName is set again in
        ' InitializeSource.
        Me.AvailableDGV.Columns.Insert(0, TypeDGVColumn)
        ' Create the filter combo box and add it to the same form, next to the DisplayOptionPanel
        typeFilterSfComboBox = New SfComboBox()
        InitializeTypeFilterSfComboBox()
        Me.Controls.Add(typeFilterSfComboBox)
        'required to position the combobox
        Me.Controls.SetChildIndex(typeFilterSfComboBox, Me.Controls.GetChildIndex(Me.DisplayOptionPanel))
        typeFilterSfComboBox.Dock = DockStyle.Top

    End Sub

    'Copied and edited from EvvezoFilteredSelectionProfiles
    Protected Sub InitializeTypeFilterSfComboBox()
        With typeFilterSfComboBox
            .AllowSelectAll = True
            .ComboBoxMode = ComboBoxMode.MultiSelection
            .DelimiterChar = ", "
            .ShowToolTip = True
            .DropDownControl.ShowButtons = False
            .ThemeName = "Office2019Colorful"
        End With

    End Sub

    'Copied from EvvezoFilteredSelectionProfiles
    Private Sub UpdateEntityTypesSelection(entityTypes As ICollection(Of String))
        ' Duplicates are collapsed and the result is sorted, e.g. Well, Field, Well gives
        ' Field, Well. Blank types from unmatched entities become a single empty entry.
        Dim entityTypesList As List(Of String) = entityTypes.Distinct.OrderBy(Function(t) t).ToList
        typeFilterSfComboBox.BeginUpdate()
        typeFilterSfComboBox.DataSource = entityTypesList
        m_NumAvailableEntityTypes = entityTypesList.Count
        ' Every type starts checked, which is the state that clears the filter when the
        ' drop-down closes.
        typeFilterSfComboBox.CheckedItems.Clear()
        For Each t In entityTypesList
            typeFilterSfComboBox.CheckedItems.Add(t)
        Next
        typeFilterSfComboBox.EndUpdate()
    End Sub

    Private Sub typeFilterSfComboBox_DropDownClosed(sender As Object, e As DropDownClosedEventArgs) Handles typeFilterSfComboBox.DropDownClosed

        Try
            'When the whole list of Types in the SfComboBox is checked, it does not make sense to have an equality filter
            If typeFilterSfComboBox.CheckedItems.Count = m_NumAvailableEntityTypes Then
                Me.ActiveTypeFilters = New List(Of String)
            Else
                ' The cast holds because the data source is a List(Of String).
                Me.ActiveTypeFilters = typeFilterSfComboBox.CheckedItems.Cast(Of String).ToList
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Property ActiveTypeFilters As List(Of String)
        Get
            Return m_ActiveTypeFilters
        End Get
        Set(value As List(Of String))
            ' Assign a new list rather than changing the current one in place, because only
            ' this setter calls UpdateTypeFilters.
            m_ActiveTypeFilters = value
            'The Property Set is always followed by doing the updating of the grids
            UpdateTypeFilters()
        End Set
    End Property

#End Region

#Region "Private Methods"

    ' Creates the filter for Types If the list of Types is not empty there is a filter (it applies only if something is actually checked)
    Private Sub UpdateTypeFilters()
        If ActiveTypeFilters.Count > 0 Then
            ' The filter is built on the grid column Name. That Name matches the data column
            ' renamed to "EntityTypesColumn" in InitializeSource, so the two names must stay
            ' equal.
            AdditionalFilter = CreateEqualityFilter(TypeDGVColumn.Name, ActiveTypeFilters, False)
            AddFilterIndicator(TypeDGVColumn)

        Else
            AdditionalFilter = Nothing
            RemoveFilterIndicator(TypeDGVColumn)
        End If
    End Sub

#End Region

#Region "Public Methods"
    'This is the equivalent to InitializeSource but in entity terms
    Public Overloads Sub InitializeSource(sourceDictionary As IDictionary(Of String, String))

        Dim sourceDataTable As DataTable = sourceDictionary.ToDataTable()
        ' These column names are read back in GetChosenEntityAndTypeNames,
        ' GetTypesOfChosenEntities and the type filter, so renaming them here breaks all
        ' three.
        sourceDataTable.Columns("KeysColumn").ColumnName = "EntityNamesColumn"
        sourceDataTable.Columns("ValuesColumn").ColumnName = "EntityTypesColumn"

        InitializeSource(sourceDataTable, sourceDataTable.Columns("EntityNamesColumn"), False)

        ' We do not specify the original EntityTypesColumn value when using the InitialiseSource function above
        ' Thus, it is important to set the DGV DataPropertyName manually to avoid disconnect between what is displayed
        'and what the user intends to select
        AvailableDGV.Columns("EntityTypesColumn").DataPropertyName = "EntityTypesColumn"

        'Calling TypeFilterSelectionUpdate
        UpdateEntityTypesSelection(sourceDictionary.Values)

    End Sub

    Enum ListTypes
        EntitiesWithProfiles
        EntitiesWithPayment
        EntitiesWithFlowPressure
    End Enum

    ''' <summary>
    ''' Given a run, it goes from the EntitiesWithProfiles list to return the type of the entity (SQ.EntitiesWithProfiles contains the name of every entity)
    ''' Then it calls the most similar InitializeSource to place the contents on the EvvezoFilteredSelectionEntities
    ''' </summary>
    ''' <param name="dbRun">The run to get the types from</param>
    ''' <param name="referenceDbRun">The reference run for model coherence, if required; otherwise set to Nothing</param>
    ''' <param name="listType"> Optional parameter that decides the source list of entity names:
    ''' EntitiesWithProfiles (default), EntitiesWithPayment, EntitiesWithFlowPressure</param>
    Public Sub FillTable(dbRun As DatabaseRun, Optional referenceDBRun As DatabaseRun = Nothing, Optional listType As ListTypes = ListTypes.EntitiesWithProfiles)

        ' A missing run still reinitialises the source, using an empty dictionary.
        If dbRun Is Nothing Then
            'If we do not compare rows with a db run and dbRun is nothing, send an empty dictionary
            InitializeSource(New SortedDictionary(Of String, String))

        Else
            'Variables definition
            Dim sqNames As SortedDictionary(Of String, String)
            Dim namesList As List(Of String)

            'If we are only given a model run, we can use this model run as reference
            'If we are given a future run, we have to check that the reference run is a future run of the model run
            'If both runs are future runs, we have to check that the model run is the parent run of the future run
            'Otherwise, there won't be any correspondance between entity fields and reference run fields to fill the entity type field

            If referenceDBRun Is Nothing Then
                ' Only a model run serves as its own reference. Future and flow calculation
                ' runs use their parent, and any other run type gets no reference, which
                ' leaves every type blank.
                Select Case dbRun.RunType
                    Case DatabaseRun.RunTypes.Model
                        referenceDBRun = dbRun
                    Case DatabaseRun.RunTypes.Forecast
                        referenceDBRun = dbRun.ParentRun
                    Case Else
                        referenceDBRun = Nothing
                End Select

            End If

            If listType = ListTypes.EntitiesWithProfiles Then
                sqNames = dbRun.EntitiesWithProfiles
            Else

                If listType = ListTypes.EntitiesWithFlowPressure Then
                    namesList = dbRun.EntitiesWithFlowPressureRelations
                ElseIf listType = ListTypes.EntitiesWithPayment Then
                    namesList = dbRun.EntitiesWithPayments
                Else
                    namesList = New List(Of String)
                End If

                'Create a SortedDictionary with the data from namesList and an empty string as aux value 

                sqNames = New SortedDictionary(Of String, String)(StringComparer.Ordinal)

                ' TryAdd drops repeated names silently. The empty value marks the type as
                ' unknown until the reference lookups fill it in. Ordinal comparison keeps
                ' names that differ only in case as separate entries.
                For Each name As String In namesList
                    If Not sqNames.ContainsKey(name) Then sqNames.Add(name, "")
                Next

            End If

            'If we have a reference db run and an SQ with elements, let's fill the types when they are empty
            If Not referenceDBRun Is Nothing AndAlso sqNames.Any AndAlso String.IsNullOrWhiteSpace(sqNames.First.Value) Then
                'Existing EvvezoFilteredSelectionEntities own methods
                FillEntityType(referenceDBRun, sqNames, "HCField", "GUIHCFields", "Field")
                ' Each lookup overwrites the type of any name it finds, so the later line
                ' wins: a name listed in both Categories and Connectors ends up as
                ' "Production-Injection Link". This block runs only when the first entry's
                ' type is blank, and only that first entry is checked.
                FillEntityType(referenceDBRun, sqNames, "Reservoir", "GUIReservoirs", "Reservoir")
                FillEntityType(referenceDBRun, sqNames, "Node", "GUIPlatforms", "Node")
                FillEntityType(referenceDBRun, sqNames, "Well", "GUIWells", "Well")
                FillEntityType(referenceDBRun, sqNames, "GroupLabel", "ReportingGroup", "Reporting Group")
                FillEntityType(referenceDBRun, sqNames, "Project", "Projects", "Project")
                FillEntityType(referenceDBRun, sqNames, "ProjectGroup", "ProjectGroups", "Project Group")
                FillEntityType(referenceDBRun, sqNames, "Name", "SpreadsheetOutputs", "User Calculation")
                FillEntityType(referenceDBRun, sqNames, "Name", "Categories", "Category")
                FillEntityType(referenceDBRun, sqNames, "Name", "InterTankFlows", "Inter-Tank Flow")
                FillEntityType(referenceDBRun, sqNames, "Name", "Connectors", "Production-Injection Link")
            End If

            'Then start initialising the Source
            InitializeSource(sqNames)

        End If

    End Sub

    'Fills the table with the entities of the given model and their types
    Public Sub FillTable(sourceModel As Model)

        Dim typesSourceDictionary As New Dictionary(Of String, String)

        ' A missing model also reaches InitializeSource, with an empty dictionary.
        If Not sourceModel Is Nothing Then

            FillEntityType(sourceModel.HCFields, typesSourceDictionary, "Field")
            FillEntityType(sourceModel.Reservoirs, typesSourceDictionary, "Reservoir")
            FillEntityType(sourceModel.NonBaseNodes(), typesSourceDictionary, "Node")
            FillEntityType(sourceModel.WellElements(), typesSourceDictionary, "Well")
            FillEntityType(sourceModel.ReportingGroups, typesSourceDictionary, "Reporting Group")
            FillEntityType(sourceModel.Projects, typesSourceDictionary, "Project")
            FillEntityType(sourceModel.ProjectGroups, typesSourceDictionary, "Project Group")
            FillEntityType(sourceModel.SpreadsheetOutputs, typesSourceDictionary, "User Calculation")
            FillEntityType(sourceModel.Categories, typesSourceDictionary, "Category")
            FillEntityType(sourceModel.InterTankFlows, typesSourceDictionary, "Inter-Tank Flow")
            FillEntityType(sourceModel.Connectors, typesSourceDictionary, "Production-Injection Link")
            FillEntityType(sourceModel.Networks, typesSourceDictionary, "Network")
            FillEntityType(sourceModel.WorkSequences, typesSourceDictionary, "Work Sequence")
            FillEntityType(sourceModel.PlannedChanges, typesSourceDictionary, "Planned Change")
            FillEntityType(sourceModel.Curbs, typesSourceDictionary, "Curb")
            FillEntityType(sourceModel.RecurrentPayments, typesSourceDictionary, "Recurrent Payment")
            FillEntityType(sourceModel.ActivityGroups, typesSourceDictionary, "Activity Group")

        End If

        InitializeSource(typesSourceDictionary)

    End Sub

    ' Returns the chosen entity names as keys and their types as values
    Public Function GetChosenEntityAndTypeNames() As SortedList(Of String, String)
        Dim namesSortedList As New SortedList(Of String, String)

        For Each row As DataRow In GetChosenRows()
            ' Names are the keys here, so the same name on two chosen rows makes Add throw.
            namesSortedList.Add(CStr(row("EntityNamesColumn")), CStr(row("EntityTypesColumn")))
        Next

        Return namesSortedList
    End Function

    ''' <summary>
    ''' Allows getting a list of the types of the selected entities (Field, Reservoir, Node, Well, Project, etc.)
    ''' </summary>
    ''' <returns></returns>
    Public Function GetTypesOfChosenEntities() As HashSet(Of Type)
        Dim typeOfEntityHashSet As New HashSet(Of Type)
        'Next should be only the main data table
        If Me.MainDT Is Nothing Then
            Return typeOfEntityHashSet
        End If

        Dim entityType As String
        For Each row As DataRow In GetChosenRows()
            entityType = CStr(row("EntityTypesColumn"))
            Select Case entityType
                Case "Field"
                    typeOfEntityHashSet.Add(GetType(HCField))
                Case "Reservoir"
                    typeOfEntityHashSet.Add(GetType(Reservoir))
                Case "Node"
                    typeOfEntityHashSet.Add(GetType(Node))
                Case "Well"
                    typeOfEntityHashSet.Add(GetType(Well))
                Case "Reporting Group"
                    typeOfEntityHashSet.Add(GetType(ReportingGroup))
                Case "Project"
                    typeOfEntityHashSet.Add(GetType(Project))
                Case "Project Group"
                    typeOfEntityHashSet.Add(GetType(ProjectGroup))
                Case "User Calculation"
                    typeOfEntityHashSet.Add(GetType(SpreadsheetCalculation))
                Case "Category"
                    typeOfEntityHashSet.Add(GetType(Category))
                Case "Inter-Tank Flow"
                    typeOfEntityHashSet.Add(GetType(InterTankFlow))
                ' Every other type maps to EntityInModel, including blank ones and types such
                ' as "Network" or "Production-Injection Link". The set holds each class only
                ' once.
                Case Else
                    typeOfEntityHashSet.Add(GetType(EntityInModel))
            End Select
        Next

        Return typeOfEntityHashSet
    End Function

#End Region

#Region "Private Functions"

    ' This function is just a re-coding of the sub by the same name found in EvvezoFilteredSelectionProfiles
    Private Sub FillEntityType(sourceList As IEnumerable(Of EntityInModel),
                                entityList As IDictionary(Of String, String),
                                entityTypeToReport As String)

        For Each entity As EntityInModel In sourceList
            ' With the Dictionary passed by FillTable(Model), Add throws on a duplicate name.
            ' Two entities sharing a name across collections, such as a Node and a Well, stop
            ' the fill with an exception.
            entityList.Add(entity.Name, entityTypeToReport)
        Next
    End Sub
    Private Sub FillEntityType(referenceDBrun As DatabaseRun,
                                entityDictionary As IDictionary(Of String, String),
                                dbFieldName As String, dbTableName As String, entityTypeToReport As String)

        If Not referenceDBrun Is Nothing Then

            'Creates a SELECT DISTINCT that gets the names in the given field of the given table for the reference run
            Dim distinctQuery As String = "SELECT DISTINCT " & dbFieldName & " AS Field_Name FROM " & dbTableName &
                " WHERE  Run = '" & Replace(CStr(referenceDBrun.ID), "'", "''") & "'"

            Dim sqlDataReader As FutureRecordSet = referenceDBrun.Database.OpenReadOnlyRecordSet(distinctQuery)

            'Then for the rows, analyse if this one coincides
            If Not sqlDataReader.EOF Then
                sqlDataReader.MoveFirst()

                While Not sqlDataReader.EOF

                    'Get the value from the field row 
                    Dim name As String = RemoveDBNullsFromString(sqlDataReader.Fields("Field_Name").Value, "")

                    'Only add the type if the entity name appears as one of the entities given
                    If entityDictionary.ContainsKey(name) Then
                        entityDictionary(name) = entityTypeToReport
                    End If

                    'We go to the next row
                    sqlDataReader.MoveNext()
                End While
            End If

            'Close the datareader
            sqlDataReader.Close()

        End If
    End Sub

#End Region


End Class
