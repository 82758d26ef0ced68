Option Strict On
Imports System.ComponentModel
Imports Syncfusion.WinForms.ListView
Imports Syncfusion.WinForms.ListView.Enums
Partial Public Class CopyRunToScenario
    Inherits FutureBaseModalForm

    Private Structure conflictItem
        Dim destScenarioName As String
        Dim conflictType As conflictTypes
        Dim entityName As String
        Dim entityTypeAsString As String
        Dim propertyName As String
    End Structure
    ''' <summary>
    ''' The member names are shown in the results grid, so they double as user-facing text.
    ''' </summary>
    Private Enum conflictTypes
        Model_Item_Not_In_Database_Scenario
        Database_Scenario_Item_Not_In_Model
        Different_Shared_Property
        Error_Reading_Scenario_Property
        Model_Item_Is_Submitted_For_Approval
    End Enum

    Private m_Model As Model
    Friend NamesToBeSelectedAtFormLoad As SortedSet(Of String)
    Private conflictsCollection As List(Of conflictItem)

    Private Sub copy_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy_Button.Click

        ' Assigned only when SelectedEntitiesRadioButton is checked, and read only in the branch
        ' where AllEntitiesRadioButton is not checked. The form Load handler always checks one of
        ' the two buttons.
        Dim selectedEntityTypeNames As SortedList(Of String, String)    'list cannot be empty if copying select entities only

        Try


            If String.IsNullOrWhiteSpace(DatabaseBrowseControl.Text) OrElse String.IsNullOrWhiteSpace(DBItemBrowseControl.Text) Then

                EvvezoTaskDialog.ShowWarningMessage(Me, "Please specify a Database and a Scenario to copy from.", "Missing information")
                Exit Sub

            End If

            Dim DBRunToOpen As DatabaseRun = TryCast(DBItemBrowseControl.DBItem, DatabaseRun)

            If DBRunToOpen Is Nothing Then

                EvvezoTaskDialog.ShowWarningMessage(Me, "Please specify a valid database Scenario to copy from.", "Missing information")
                Exit Sub

            End If

            Select Case DBRunToOpen.RunType
                Case DatabaseRun.RunTypes.Spectre, DatabaseRun.RunTypes.HistoricalSpectre, DatabaseRun.RunTypes.WellTestSpectre

                    EvvezoTaskDialog.ShowWarningMessage(Me, String.Format("'{0}' is a Spectre. Please select a valid Scenario.", DBRunToOpen.Name))
                    Exit Sub

                Case DatabaseRun.RunTypes.Model
                    ' A Model run stored with DBformat 200 or below is accepted and handled as a
                    ' Scenario; a Model in any later format is rejected and its Scenarios must be
                    ' chosen instead.
                    If DBRunToOpen.DBformat <= 200 Then
                        GoTo Scenario
                    End If
                    EvvezoTaskDialog.ShowWarningMessage(Me, String.Format("'{0}' is a Model. Please select one of its Scenarios (If you cannot find the Scenarios, open the Model in FUTURES and re-save it).", DBRunToOpen.Name))

                    Exit Sub

                Case DatabaseRun.RunTypes.Forecast

                    EvvezoTaskDialog.ShowWarningMessage(Me, String.Format("'{0}' is a Forecast. Please select a valid Scenario.", DBRunToOpen.Name))
                    Exit Sub

                Case DatabaseRun.RunTypes.Scenario
' Empty on purpose: a Scenario, or an old-format Model that jumps here, leaves the Select and goes
' on to copy.
Scenario:

                Case Else

                    ' An unknown run type goes ahead only if the user answers Yes; any other
                    ' answer cancels the copy.
                    If EvvezoTaskDialog.ShowWarningWithPrompt(Me, String.Format("Run type for '{0}' is unknown. Do you want to continue copying from this run?", DBRunToOpen.Name)) <> Windows.Forms.DialogResult.Yes Then
                        Exit Sub
                    End If

            End Select

            'if copying for selected entity types, check that at least one item is chosen
            If SelectedEntitiesRadioButton.Checked Then
                selectedEntityTypeNames = EntitiesSelection.GetChosenEntityAndTypeNames
                If selectedEntityTypeNames.Count = 0 Then
                    EvvezoTaskDialog.ShowInformationMessage(Me, "There are no selected entities to write to")
                    Exit Sub
                End If
            End If

            ' The log must be emptied before the scenario loop, because every destination scenario
            ' adds to the same collection and the count below covers all of them.
            conflictsCollection.Clear() 'may be results from a previous copy attempt
            dgvConflicts.RowCount = 0

            'read settings from database Run passed in to each Scenario chosen for writing
            For Each destinationScenario As Scenario In DestinationScenarioComboBox.CheckedItems

                If AllEntitiesRadioButton.Checked Then
                    'if copying for all entity types, call this method, passing in destination Scenario and Database Run
                    ReadScenarioPropertiesForAllEntities(destinationScenario, DBRunToOpen)
                Else
                    'if copying for selected entity, call this method, passing in destination Scenario, Databse Run, and list of names and types
                    ReadScenarioPropertiesForSelectedEntities(destinationScenario, DBRunToOpen, selectedEntityTypeNames)
                End If

                'This method does what it says, auto-fit post process aggregation ecovery factors to prevent exceptions from over-nomination
                destinationScenario.AutoFitAllDeclineIfNecessary()

            Next

            'Show Results
            If conflictsCollection.Count = 0 Then

                EvvezoTaskDialog.ShowInformationMessage(Me, "Successfully read properties from '" & DBRunToOpen.LongName & "'.", "Success")

            Else

                EvvezoTaskDialog.ShowWarningMessage(Me, String.Format("{0} conflicts were encountered. Please review the results log.", conflictsCollection.Count), "Conflicts encountered")

                FillDGVConflicts()

                Me.TabControl1.SelectedTab = ResultsTabPage

            End If

            ' Raised after both the success path and the conflict path, but not when an exception
            ' reaches the Catch.
            m_Model.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    Private Sub FillDGVConflicts()

        ' The grid has no data source, so the row count must be set before any cell can be written
        ' by index.
        dgvConflicts.RowCount = Me.conflictsCollection.Count
        Dim conflictItem As CopyRunToScenario.conflictItem

        For index As Integer = 0 To Me.conflictsCollection.Count - 1

            conflictItem = Me.conflictsCollection(index)

            dgvConflicts.Item("DestScenarioColumn", index).Value = conflictItem.destScenarioName
            dgvConflicts.Item("TypeColumn", index).Value = conflictItem.entityTypeAsString
            dgvConflicts.Item("NameColumn", index).Value = conflictItem.entityName
            ' The enum member name is shown to the user with underscores turned into spaces. For
            ' example, Model_Item_Not_In_Database_Scenario is shown as "Model Item Not In Database
            ' Scenario", so renaming a member changes the displayed text.
            dgvConflicts.Item("conflictColumn", index).Value = conflictItem.conflictType.ToString.Replace("_", " ")

            Select Case conflictItem.conflictType
                Case conflictTypes.Database_Scenario_Item_Not_In_Model
                    dgvConflicts.Item("ActionColumn", index).Value = "Item ignored"
                Case conflictTypes.Model_Item_Not_In_Database_Scenario, conflictTypes.Model_Item_Is_Submitted_For_Approval
                    dgvConflicts.Item("ActionColumn", index).Value = "Scenario properties retained"
                ' Different_Shared_Property and Error_Reading_Scenario_Property get an empty
                ' action cell.
                Case Else
                    dgvConflicts.Item("ActionColumn", index).Value = ""
            End Select

        Next

        dgvConflicts.AutoResizeColumns()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click

        Me.Close()

    End Sub

    Public ReadOnly Property Model() As Model
        Get
            Return m_Model
        End Get
    End Property
    Public Sub New(ByVal initialModel As Model)


        InitializeComponent()

        FormTools.ApplyOSFont(Me)

        ' Created here, before the form can be shown, because the copy button clears this
        ' collection without checking for Nothing.
        conflictsCollection = New List(Of CopyRunToScenario.conflictItem)
        m_Model = initialModel

        CopyToGroupBox.Text = "Copy to '" & initialModel.Name & "'"

        'set up the browse control for opening
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open)
        DBItemBrowseControl.Initialize(ftrBrowserMode.Open, "Open", FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Scenarios, False)

        'Set it to the active model's database parent
        If Not m_Model.Database Is FutureApp.DBForNewRuns Then
            ' The database box is pre-filled only when the model has a database of its own, and
            ' not the one used for new runs.
            DatabaseBrowseControl.Text = m_Model.Database.Address
        End If
        'General Settings
        InitializeScenarioComboBox()

        ' Must come after InitializeScenarioComboBox, which sets the DataSource this item belongs
        ' to.
        DestinationScenarioComboBox.CheckedItems.Add(m_Model.ActiveScenario)

        Me.EntitiesSelection.FillTable(m_Model)

    End Sub

    Private Sub InitializeScenarioComboBox()

        With DestinationScenarioComboBox

            .ThemeName = "Office2019Colorful"
            .ComboBoxMode = ComboBoxMode.MultiSelection
            .ShowToolTip = True
            .AllowSelectAll = True
            .DelimiterChar = ", "
            'Set the DisplayMember Path value
            .DisplayMember = "ScenarioName"
            'Set the DataSource
            .DataSource = m_Model.Scenarios
            'Sort the comboxbox items.
            .DropDownListView.View.SortDescriptors.Add(New Syncfusion.DataSource.SortDescriptor With {.PropertyName = "ScenarioName", .Direction = Syncfusion.DataSource.ListSortDirection.Ascending})

        End With

    End Sub

    Private Sub DatabaseBrowseControl_EntryChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatabaseBrowseControl.EntryChanged

        Try
            ' The scenario picker is enabled only while the typed address resolves to a database.
            ' On an error it is disabled again.
            Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If db IsNot Nothing Then
                DBItemBrowseControl.Enabled = True
                DBItemBrowseControl.SetDatabase(db)
            Else
                DBItemBrowseControl.Enabled = False
            End If
        Catch ex As System.Exception

            ErrorsFromGUI(True, ex)
            DBItemBrowseControl.Enabled = False

        End Try

    End Sub

    Private Sub CopyRunToScenario_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        dgvConflicts.Columns("ActionColumn").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub

    Private Sub AllEntitiesRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllEntitiesRadioButton.CheckedChanged
        Try
            If Me.AllEntitiesRadioButton.Checked = True Then

                ' Chosen rows are cleared, so switching back to chosen entities starts with
                ' nothing selected.
                Me.EntitiesSelection.ClearChosenRows()
                Me.EntitiesSelection.Enabled = False

            End If
        Catch ex As System.Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub SelectedEntitiesRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedEntitiesRadioButton.CheckedChanged
        Try
            If Me.SelectedEntitiesRadioButton.Checked Then
                Me.EntitiesSelection.Enabled = True

            End If
        Catch ex As System.Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub CopyRunToScenario_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'select radio button as needed

        Try
            ' Set this before the form loads. Otherwise the dialog opens in all-entities mode.
            If NamesToBeSelectedAtFormLoad IsNot Nothing AndAlso NamesToBeSelectedAtFormLoad.Count > 0 Then

                Me.SelectedEntitiesRadioButton.Checked = True

                'go to the entity selection table and choose listed rows
                Me.EntitiesSelection.ChooseListedItems(NamesToBeSelectedAtFormLoad)
                ' Cleared after use, so the preset selection is applied only once.
                NamesToBeSelectedAtFormLoad = Nothing

            Else

                ' Checking this button fires its CheckedChanged handler, which disables the entity
                ' selection table.
                Me.AllEntitiesRadioButton.Checked = True

            End If

        Catch ex As System.Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    Private Sub AddToConflictCollection(destinationScenario As Scenario, conflictType As conflictTypes, entityName As String, entityTypeAsString As String, Optional ByVal propertyName As String = "")

        Dim conflictItem As CopyRunToScenario.conflictItem

        With conflictItem
            ' A Nothing scenario leaves the scenario name as Nothing instead of throwing.
            .destScenarioName = destinationScenario?.ScenarioName
            .conflictType = conflictType
            .entityName = entityName
            .entityTypeAsString = entityTypeAsString
            .propertyName = propertyName
        End With

        Me.conflictsCollection.Add(conflictItem)

    End Sub
    Private Sub AddToConflictCollection(destinationScenario As Scenario, conflictType As conflictTypes, xCollection As List(Of EntityInModel), entityTypeAsString As String)

        For Each item As EntityInModel In xCollection
            AddToConflictCollection(destinationScenario, conflictType, item.Name, entityTypeAsString)
        Next

    End Sub

    ''' <summary>
    ''' Builds a query for all rows of one entity type in the given run. If entityName is blank, the
    ''' entity filter is left off. Single quotes in the values are doubled, so O'Neil becomes
    ''' 'O''Neil'. The table and field names are inserted as they are.
    ''' </summary>
    Private Function GetSQLStatement(DBentityInfo As Utilities.EntityInfo, runID As String, Optional ByVal entityName As String = "") As String

        ' Throws for a type name that gives no table name. Because of this, the type strings
        ' passed in by ReadScenarioPropertiesForAllEntities must be ones EntityInfo maps to a
        ' table.
        If String.IsNullOrWhiteSpace(DBentityInfo.DBTableName) Then
            Throw New FUTUREException("Error encountered in generating SQL statement. '" & DBentityInfo.entityTypeName & "' is not a recognized type name.")
        End If

        Dim sql As String = "SELECT * FROM " & DBentityInfo.DBTableName & " WHERE  Run = '" & Replace(runID, "'", "''") & "'"

        If Not String.IsNullOrWhiteSpace(entityName) Then
            sql &= " AND " & DBentityInfo.DBFieldName & " = '" & Replace(entityName, "'", "''") & "'"
        End If

        Return sql

    End Function

    ''' <summary>
    ''' Each key is an entity name and each value is its type string. A SortedList allows only one
    ''' value per key, so each name can carry only one type here.
    ''' </summary>
    Private Sub ReadScenarioPropertiesForSelectedEntities(ScenarioToCopyTo As Scenario, DBRunToOpen As DatabaseRun, selectedEntityTypeNames As SortedList(Of String, String))

        For Each Kvp As KeyValuePair(Of String, String) In selectedEntityTypeNames

            Dim entityName As String = Kvp.Key
            Dim entityInfoAsString As String = Kvp.Value
            Dim DBentityInfo As New Utilities.EntityInfo(entityInfoAsString)

            'find this entity in the Model
            Dim matchingEntity As EntityInModel = ScenarioToCopyTo.ParentModel.EntityFoundFromNameAndType(entityName, DBentityInfo.entityType, False)

            If matchingEntity IsNot Nothing Then

                '"Approved_By_Me", for example will be considered to be a read-only entity. so no change is to be made to this entity in the Model
                If matchingEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then

                    'entity with same name and type is found in the Model
                    'Construct a SQL statement to get the entity matching the entity-key from the Database Run
                    Dim sql As String = GetSQLStatement(DBentityInfo, DBRunToOpen.ID, entityName)
                    'open a read-only RecordSet for the matching entity from the Database Run
                    Dim rs As FutureRecordSet = DBRunToOpen.Database.OpenReadOnlyRecordSet(sql)
                    'if there is a match on (name, type) from the DRun, read the entity's properties into the SCenario to be copied to
                    'otherwise note the conflict
                    If Not rs.EOF Then
                        'just one record, so no need to call MoveNext
                        rs.MoveFirst()
                        'if exceptions arise, assume this is because of properties that vary by de/serialization
                        Dim success As Boolean = matchingEntity(ScenarioToCopyTo).ReadPropertiesFromRecordSet_ExceptionsHandled(rs, DBRunToOpen.ID, DBRunToOpen.Database)
                        If Not success Then
                            'not successful in reading from this entity in the Database Run
                            AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Error_Reading_Scenario_Property, entityName, entityInfoAsString)
                        End If

                    Else

                        'There is no match on (name, type) from the DB Run for this Model entity
                        'so note the conflict
                        AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Model_Item_Not_In_Database_Scenario, entityName, entityInfoAsString)

                    End If
                    'close the recordSet
                    rs.Close()
                Else
                    'entity with same name and type is an approved version in the Model
                    'conflict
                    AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Model_Item_Is_Submitted_For_Approval, entityName, entityInfoAsString)
                End If
            Else
                'no entity in the Model with same name and type
                'so conflict
                AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Database_Scenario_Item_Not_In_Model, entityName, entityInfoAsString)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Copies one entity type and logs conflicts in both directions. Example: the model has A, B
    ''' and C, and the run has A and D. A is read, D is logged as not in the model, and B and C are
    ''' logged as not in the database scenario.
    ''' </summary>
    Private Sub ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo As Scenario, DBRunToOpen As DatabaseRun, entityTypeName As String, TargetCollection As IEnumerable(Of EntityInModel))

        Dim DBentityInfo As New Utilities.EntityInfo(entityTypeName)


        'make a list of target entities and then knock them off the list
        'as we encounter them in the Database Run

        Dim TargetCollectionList As New List(Of EntityInModel)(TargetCollection)
        Dim nameInFutureDB As String
        Dim matchingEntity As EntityInModel

        'Construct a SQL statement to get all entities of this type from the Database Run
        Dim sql As String = GetSQLStatement(DBentityInfo, DBRunToOpen.ID)
        'open a read-only RecordSet for the matching entity from the Database Run
        Dim rsFromDbRun As FutureRecordSet = DBRunToOpen.Database.OpenReadOnlyRecordSet(sql)

        If Not rsFromDbRun.EOF Then

            rsFromDbRun.MoveFirst()

            'go thru this RecordSet read from Database Run
            While Not rsFromDbRun.EOF

                'read the name of the entity currently being read
                nameInFutureDB = Utilities.RemoveDBNullsFromString(rsFromDbRun.Fields(DBentityInfo.DBFieldName).Value, "")

                'find this entity in the matching Model collection
                matchingEntity = ScenarioToCopyTo.ParentModel.EntityFoundFromNameAndType(nameInFutureDB, DBentityInfo.entityType, False)

                If matchingEntity IsNot Nothing Then
                    'this entity is present in the Model
                    'remove it from Model collection list
                    TargetCollectionList.Remove(matchingEntity)

                    If matchingEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
                        'read the entity's properties into the SCenario to be copied to
                        Dim success As Boolean = matchingEntity(ScenarioToCopyTo).ReadPropertiesFromRecordSet_ExceptionsHandled(rsFromDbRun, DBRunToOpen.ID, DBRunToOpen.Database)
                        If Not success Then
                            'not successful in reading from this entity in the Database Run
                            AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Error_Reading_Scenario_Property, nameInFutureDB, entityTypeName)
                        End If
                    Else
                        'conflict, as the entity that matches is an approved version in the Model
                        AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Model_Item_Is_Submitted_For_Approval, nameInFutureDB, entityTypeName)
                    End If

                Else
                    'no entity of this type of in the Model with a matching name
                    AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Database_Scenario_Item_Not_In_Model, nameInFutureDB, entityTypeName)

                End If

                rsFromDbRun.MoveNext()

            End While

        End If

        'Done with the RecordSet
        rsFromDbRun.Close()

        'TargetcollectionList has items which are present in the Model, but no matching entity of this type
        'should be found in the opened Database Run. These should be included in the conflicts collection
        AddToConflictCollection(ScenarioToCopyTo, conflictTypes.Model_Item_Not_In_Database_Scenario, TargetCollectionList, entityTypeName)


    End Sub

    ''' <summary>
    ''' Returns the number of model entities across the listed types, not the number actually
    ''' written. The copy button ignores the return value.
    ''' </summary>
    Private Function ReadScenarioPropertiesForAllEntities(ScenarioToCopyTo As Scenario, DBRunToOpen As DatabaseRun) As Integer

        Dim mouse As Cursor = System.Windows.Forms.Cursors.WaitCursor
        Utilities.SetMicePointers(mouse)

        Dim m As Model = ScenarioToCopyTo.ParentModel

        Dim count As Integer = 0

        ' The scenario description is overwritten only on this path. Copying for chosen entities
        ' leaves it unchanged.
        ScenarioToCopyTo.Description = DBRunToOpen.Description

        ' Each type string is used both to build the query and as the item type shown in the
        ' conflict log.
        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Reservoir", m.Reservoirs)
        count += m.Reservoirs.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Network", m.Networks)
        count += m.Networks.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Node", m.NonBaseNodes)
        count += m.NonBaseNodes.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Well", m.WellElements)
        count += m.WellElements.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Work Sequence", m.WorkSequences)
        count += m.WorkSequences.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Planned Change", m.PlannedChanges)
        count += m.PlannedChanges.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Curb", m.Curbs)
        count += m.Curbs.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Recurrent Payment", m.RecurrentPayments)
        count += m.RecurrentPayments.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Inter-Tank Flow", m.InterTankFlows)
        count += m.InterTankFlows.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Connector", m.Connectors)
        count += m.Connectors.Count

        ReadScenarioPropertiesForOneEntityType(ScenarioToCopyTo, DBRunToOpen, "Activity Group", m.ActivityGroups)
        count += m.ActivityGroups.Count

        ' The wait cursor is set and reset once per destination scenario.
        mouse = System.Windows.Forms.Cursors.Default
        Utilities.SetMicePointers(mouse)

        Return count

    End Function

End Class
