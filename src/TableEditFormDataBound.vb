' Provides a modal grid editor for the entities of one type, with one row for each entity in each
' chosen scenario; the rows are bound to presentation models through a list manager built for that
' type. The constructor sets up the grid, the columns (through overridable hooks) and the source
' list. Before the form loads, the caller fills EntitiesCollection or ScenarioEntitiesCollection,
' and PopulateRows derives the other one and binds the grid. Every begin-edit, begin-paste,
' rename, add and delete is recorded in one group UserEdit, with one child edit per entity. OK
' commits and notifies listeners, while Cancel (or No when closing) undoes the whole group. Cell
' validation depends on the ColumnTypes value stored in each column's Tag.
Option Explicit On
Option Infer On


Public Class TableEditFormDataBound
    Inherits FutureBaseModalForm
    Implements ITableEditForm

    ''' <summary>
    ''' Set only by the designer constructor; Load and Shown return at once when it is True, so they
    ''' never touch model objects that are not there.
    ''' </summary>
    Private m_CreatedInDesigner As Boolean = False

    'Lists Model-level collections
    Private ReadOnly _ScenariosCollection As New List(Of Scenario)
    'Lists EntityInModels that appear in this Table, across all scenarios (used for populating rows)
    Private ReadOnly _EntitiesCollection As New List(Of EntityInModel)
    'Lists EntityInScenarios that appear in this Table, across all scenarios (used for users to pick scenarios)
    Private ReadOnly _ScenarioEntitiesCollection As New List(Of EntityInScenario)

    ''' <summary>Used for creating new entities added by the user</summary>
    Private m_EntityType As System.Type
    Private m_EntityTypeName As String

    ''' <summary>
    ''' Manages the rows bound to the grid; created as the last step of the public constructor, so
    ''' it is Nothing while the column hooks run.
    ''' </summary>
    Private PMSourceList As IDataList

    ''' <summary>
    ''' Its IsMetric flag is set in the constructor from the model's Units string, so that derived
    ''' tables can label their columns.
    ''' </summary>
    Protected m_UnitLabel As New UnitsLabel(False)
    Protected ParentModel As Model
    ''' <summary>
    ''' Parent undo record for everything done in this session; Cancel undoes it as one unit.
    ''' </summary>
    Private m_GroupEdit As UserEdit
    ''' <summary>
    ''' Holds at most one child UserEdit per model entity, so repeated edits to the same entity
    ''' update its record instead of adding new ones.
    ''' </summary>
    Private m_IndividualEdits As New Dictionary(Of EntityInModel, UserEdit)
    ''' <summary>
    ''' Set just before a button closes the form, so that FormClosing does not ask again whether to
    ''' save.
    ''' </summary>
    Private m_IsClosingFromButton As Boolean = False

    Public ReadOnly Property ScenariosCollection As List(Of Scenario)
        Get
            Return _ScenariosCollection
        End Get
    End Property

    Public ReadOnly Property EntitiesCollection As List(Of EntityInModel)
        Get
            Return _EntitiesCollection
        End Get
    End Property

    Public ReadOnly Property ScenarioEntitiesCollection As List(Of EntityInScenario)
        Get
            Return _ScenarioEntitiesCollection
        End Get
    End Property


    ' This constructor is used ONLY by the Designer and it should NEVER be called explicitly
    ' It hides the default parameter-less constructor generated automatically by the compiler (Default constructor is generated if there are no other constructors defined)
    Protected Sub New()
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        m_CreatedInDesigner = True
    End Sub

    ''' <summary>
    ''' The order matters: the editable scenarios are loaded first, then the grid behaviour is set,
    ''' then the group edit is created, then the columns are built, and the source list comes last.
    ''' CreateTableSpecificColumns and InitializeColumns are overridable and run from this base
    ''' constructor. By .NET rules this happens before the derived constructor body and the derived
    ''' field initializers, so overrides can rely only on state set here.
    ''' </summary>
    Public Sub New(Parent_Model As Model, entityType As Type, Optional entityTypeFriendlyName As String = "")
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ParentModel = Parent_Model
        m_EntityType = entityType
        ' A blank or whitespace-only friendly name falls back to the type's own name; for example,
        ' a type named Well gives "Wells Table" as the caption.
        If String.IsNullOrWhiteSpace(entityTypeFriendlyName) Then
            m_EntityTypeName = m_EntityType.Name
        Else
            m_EntityTypeName = entityTypeFriendlyName
        End If

        Me.Text = Me.EntityTypeName & "s Table"

        Me.ScenariosCollection.AddRange(Parent_Model.GetEditableScenarios())

        With Me.DGVEditTable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Font = .Font ' the designer's style has no font, and Mono does not fall back to the grid's

            .AutoGenerateColumns = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .DoubleBuffered(True)

            ' put back these 4 lines to correct loss of ability to enter data into Wells table Steady-State Pressure.
            .AutoCommitCheckBoxOnChange = True
            .AutoCommitBrowseDialogOnChange = True
            .AutoCommitComboBoxOnChange = True
            .AutoDropDownComboBoxOnBeginEdit = True

            .AutoSizeColumnOnEndEdit = True
        End With

        ' Any Units value other than exactly "Metric" is treated as non-metric.
        If Me.ParentModel.Units = "Metric" Then
            Me.m_UnitLabel.IsMetric = True
        Else
            Me.m_UnitLabel.IsMetric = False
        End If

        UpdateContextMenuLabelWithEntityType()
        m_GroupEdit = New UserEdit(Me.ParentModel, EntityTypeName & " Table Edit")

        ' A failure while building columns is reported and the form is still built, possibly with
        ' some columns missing.
        Try
            Me.CreateTableSpecificColumns()
            Me.InitializeColumns()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

        'Right click menu:
        AddHandler Me.CopyToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.CopyToolStripMenuItem_Click
        AddHandler Me.PasteToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.PasteToolStripMenuItem_Click
        AddHandler Me.FillDownToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.FillDownToolStripMenuItem_Click
        AddHandler Me.EnterValueToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.FillMultipleCellsWithValueToolStripMenuItem_Click
        CreateSourceListForDGV()

    End Sub

    ''' <summary>
    ''' Maps the entity type to its presentation-model type, then builds GenericPMListManager of
    ''' that type by reflection, because the type is only known at run time.
    ''' </summary>
    Private Sub CreateSourceListForDGV()
        Dim entType As System.Type = Utilities.GetPMType(EntityType)
        PMSourceList = CType(Activator.CreateInstance(GetType(GenericPMListManager(Of )).MakeGenericType(entType)), IDataList)
    End Sub

    ''' <summary>
    ''' Only ScenariosCollection is changed here. FillScenarioEntitiesCollection rebuilds the
    ''' scenario entities from it, and PopulateRows calls that only when ScenarioEntitiesCollection
    ''' is empty. The picker appears only when the user setting is on and more than one scenario is
    ''' editable. If nothing is picked, or the picker is skipped, every editable scenario is used.
    ''' </summary>
    Friend Sub UserSelectsScenarios() Implements ITableEditForm.UserSelectsScenarios
        ScenariosCollection.Clear()
        Dim EditableScenariosInModel As List(Of Scenario) = ParentModel.GetEditableScenarios()
        If MyFutureUserSettings.SelectScenariosWhenEditingTableOfEntities And EditableScenariosInModel.Count > 1 Then
            Dim ScenarioListForm As New PickScenario(ParentModel)
            Call ScenarioListForm.ShowDialog(fMainForm)
            For i As Integer = 0 To ScenarioListForm.ScenariosListBox.SelectedItems.Count - 1
                ' The list box holds scenario names, and each name is resolved back to a Scenario
                ' through the model.
                ScenariosCollection.Add(ParentModel.ScenarioFoundFromName(CType(ScenarioListForm.ScenariosListBox.SelectedItems(i), String)))
            Next
            ScenarioListForm.Close()
            ScenarioListForm.Dispose()
        End If
        If ScenariosCollection.Count = 0 Then ScenariosCollection.AddRange(EditableScenariosInModel)
    End Sub

    Private ReadOnly Property EntityType() As Type
        Get
            Return m_EntityType
        End Get
    End Property

    Private ReadOnly Property EntityTypeName() As String
        Get
            Return m_EntityTypeName
        End Get
    End Property

    Private ReadOnly Property ITableEditForm_EntitiesCollection As List(Of EntityInModel) Implements ITableEditForm.EntitiesCollection
        Get
            Return EntitiesCollection
        End Get
    End Property

    Private ReadOnly Property ITableEditForm_ScenarioEntitiesCollection As List(Of EntityInScenario) Implements ITableEditForm.ScenarioEntitiesCollection
        Get
            Return ScenarioEntitiesCollection
        End Get
    End Property

    ''' <summary>
    ''' The designer-created grid is exposed through the interface so that callers can reach it
    ''' without knowing this class.
    ''' </summary>
    Public ReadOnly Property DGVEditTable As EvvezoDataGridView Implements ITableEditForm.DGVEditTable
        Get
            Return m_DGVEditTable
        End Get
    End Property

    ''' <summary>
    ''' The base table has only Remarks and Id, both bound by property name and placed in one
    ''' "Remarks/Id" group; derived tables override this method to add their own columns.
    ''' </summary>
    Protected Overridable Sub CreateTableSpecificColumns()
        Dim idGroup As String = "Remarks/Id"
        Call AddColumn("RemarksAsSingleString", "Remarks", ColumnTypes.Text, idGroup, "", False)
        Call AddColumn("ID", "Id", ColumnTypes.Text, idGroup, "", False)
    End Sub

    ''' <summary>
    ''' Runs after the columns are made. Derived tables override this to fill their columns' items.
    ''' </summary>
    Protected Overridable Sub InitializeColumns()

    End Sub

    ''' <summary>
    ''' Each column's Tag holds one of these values; validation, the error messages and paste checks
    ''' read the kind back from the Tag.
    ''' </summary>
    Enum ColumnTypes
        ComboBox
        Text
        Check
        Number
        Fraction
        asDate
        BrowseDB
        ColorList
        ShapeList
        Font
    End Enum

    ''' <summary>
    ''' A caller that binds the grid itself before showing the form skips the row generation here.
    ''' When both collections are empty, PopulateRows still binds an empty list, so that rows added
    ''' later have a list to join.
    ''' </summary>
    Protected Sub TableEditForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If m_CreatedInDesigner Then Exit Sub

            If Me.EntitiesCollection.Count > 0 OrElse Me.ScenarioEntitiesCollection.Count > 0 Then
                If Me.DGVEditTable.DataSource Is Nothing Then
                    fMainForm.UpdateStatusBarText("Generating table...")
                    Dim mc As Cursor = Cursors.WaitCursor
                    Call Utilities.SetMicePointers(mc)
                    Me.PopulateRows()
                    fMainForm.UpdateStatusBarText("Ready")
                End If
            Else
                PopulateRows()
                EvvezoTaskDialog.EvvezoMessageBox.Show("The selected table is empty. You can use right-click context menu to add items.")
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' The wait cursor set above is always reset here, even when population fails.
            Dim mc As Cursor = Cursors.Default
            Call Utilities.SetMicePointers(mc)
        End Try
    End Sub

    ''' <summary>
    ''' Fills whichever collection is missing from the other. When the scenario entities are empty,
    ''' they become the cross product of entities and scenarios; otherwise, an empty entity list is
    ''' filled with the distinct parents of the scenario entities. Only ScenarioEntitiesCollection
    ''' is bound, so every row is one entity in one scenario. The return value is always 0.
    ''' </summary>
    Public Function PopulateRows() As Integer Implements ITableEditForm.PopulateRows
        If Me.ScenarioEntitiesCollection.Count = 0 Then FillScenarioEntitiesCollection() Else If Me.EntitiesCollection.Count = 0 Then Me.FillModelEntitiesCollection()

        DerivedTableSpecificActionsBeforePopulatingRows()

        Me.PMSourceList.BindToDataGridView(Me.DGVEditTable, Me.ScenarioEntitiesCollection)

        Return 0
    End Function

    ''' <summary>
    ''' Hook for derived tables; it runs after both collections are filled and before binding.
    ''' </summary>
    Protected Overridable Sub DerivedTableSpecificActionsBeforePopulatingRows()

    End Sub

    Private Sub TableEditForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If m_CreatedInDesigner Then Exit Sub
            With Me.DGVEditTable
                .AutoResizeColumnHeadersHeight()
                ' The header height is enlarged after auto-sizing; for example, an auto height of
                ' 40 becomes 60.
                .ColumnHeadersHeight = CInt(.ColumnHeadersHeight * 1.5)
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            End With
            Me.MenuStrip1.Visible = False
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The form closes even if the undo fails. The flag is set first, so FormClosing does not
    ''' prompt again.
    ''' </summary>
    Protected Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Try
            Call Me.CancelAllChanges()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            m_IsClosingFromButton = True
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The group edit is undone first and listeners are notified afterwards, so that they see the
    ''' reverted values.
    ''' </summary>
    Private Sub CancelAllChanges()
        Try
            Dim mc As Cursor = Cursors.WaitCursor
            Call Utilities.SetMicePointers(mc)
            Me.m_GroupEdit.Undo()
            Call NotifyChanges()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Dim mc As Cursor = Cursors.Default
            Call Utilities.SetMicePointers(mc)
        End Try
    End Sub

    ''' <summary>
    ''' The flag is set before DialogResult, because setting DialogResult on a modal form closes it
    ''' and raises FormClosing. If the commit throws, the flag is cleared and the form stays open.
    ''' </summary>
    Protected Overridable Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Try
            Call AcceptAllChangesAndSendNotifications()
            m_IsClosingFromButton = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            m_IsClosingFromButton = False
        End Try
    End Sub

    Private Sub AcceptAllChangesAndSendNotifications()
        ' A value still being typed in the current cell is committed here, so that it reaches the
        ' bound object before the notification.
        If Me.DGVEditTable.IsCurrentCellDirty() Then
            Me.DGVEditTable.EndEdit()
        End If

        Call Me.NotifyChanges()
    End Sub

    ''' <summary>
    ''' Raises a change notification on each entity still listed and not deleted, marks the model as
    ''' unsaved, then tells the model that a user action has finished.
    ''' </summary>
    Private Sub NotifyChanges()

        For Each entity As EntityInModel In EntitiesCollection
            If Not entity.IsDeleted Then Call entity.NotifyPropertyChanged("NotifyChanges")
        Next

        ParentModel.ChangesMadeButNotSaved = True
        ParentModel.RaiseUserActionCompletedEvent(Me)

    End Sub

    Private Sub UpdateContextMenuLabelWithEntityType()
        Me.AddItemToolStripMenuItem.Text = "Add New " & EntityTypeName
        Me.DeleteItemsToolStripMenuItem.Text = "Delete Selected " & EntityTypeName & "(s)"
    End Sub

    ''' <summary>
    ''' Builds a column of the grid class that matches ColumnType and tags it with that type for
    ''' later validation. The header gets the units on a second line, so "Rate" with "bbl/d" shows
    ''' as Rate, newline, (bbl/d). A blank DataPropertyName leaves the column unbound and named by
    ''' its header text. Returns the index that Columns.Add gives.
    ''' </summary>
    Protected Function AddColumn(DataPropertyName As String,
                     HeaderText As String,
                     ColumnType As ColumnTypes,
                     columnGroupName As String,
                     Optional UnitsText As String = "",
                     Optional IsReadOnly As Boolean = False) As Integer
        Dim col As DataGridViewColumn

        Dim EditableDGV As DataGridView
        EditableDGV = Me.m_DGVEditTable

        Select Case ColumnType
            Case ColumnTypes.ComboBox
                ' Combo columns sort their items and show no drop-down button until edited; the
                ' constructor turns on automatic drop-down on begin edit.
                Dim comboColumn As New DataGridViewComboBoxColumn With {.Sorted = True}
                col = comboColumn
                col.Tag = ColumnTypes.ComboBox
                comboColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            Case ColumnTypes.Check 'checkbox
                col = New DataGridViewCheckBoxColumn()
                col.Tag = ColumnTypes.Check
            Case ColumnTypes.asDate
                col = New DataGridViewCalendarColumn()
                CType(col, DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateFormat
                col.ValueType = GetType(Date)
                col.Tag = ColumnTypes.asDate
            Case ColumnTypes.Fraction
                col = New DataGridViewTextBoxColumn()
                col.ValueType = GetType(Double)
                col.Tag = ColumnTypes.Fraction
            Case ColumnTypes.Number
                col = New DataGridViewTextBoxColumn()
                col.ValueType = GetType(Double)
                col.Tag = ColumnTypes.Number
            Case ColumnTypes.BrowseDB
                col = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseDatabase)
                col.ValueType = GetType(String)
                col.Tag = ColumnTypes.BrowseDB
            Case ColumnTypes.ColorList
                col = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseColor)
                col.ValueType = GetType(String)
                col.Tag = ColumnTypes.ColorList
            Case ColumnTypes.ShapeList
                col = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseShape)
                col.ValueType = GetType(String)
                col.Tag = ColumnTypes.ShapeList
            Case ColumnTypes.Font
                col = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.Font)
                col.ValueType = GetType(String)
                col.Tag = ColumnTypes.Font
            Case Else '(Text)
                col = New DataGridViewTextBoxColumn
                col.ValueType = GetType(String)
                col.Tag = ColumnTypes.Text
        End Select
        With col
            .ReadOnly = IsReadOnly
            .SortMode = DataGridViewColumnSortMode.NotSortable
            If UnitsText = "" Then
                .HeaderText = HeaderText
            Else
                .HeaderText = HeaderText & Environment.NewLine &
                              "(" & UnitsText & ")"
            End If
            If String.IsNullOrWhiteSpace(DataPropertyName) Then
                .Name = HeaderText
            Else
                .Name = DataPropertyName
                .DataPropertyName = DataPropertyName
            End If
        End With

        Dim Index As Integer = EditableDGV.Columns.Add(col)

        ' The reserved group name "Frozen" pins the column and keeps it out of any group, so it
        ' gets no jump button.
        If columnGroupName = "Frozen" Then
            col.Frozen = True
            Return Index
        End If

        Dim colMaterialGroup As DataGridViewColumnGroup

        colMaterialGroup = DGVEditTable.ColumnGroupByName(columnGroupName)
        ' The first column added under a new group name creates the group and a toolbar button
        ' that scrolls to that column. Later columns only join the group.
        If colMaterialGroup Is Nothing Then
            colMaterialGroup = CreateColumnGroup(columnGroupName)
            CreateJumpButton(columnGroupName, col.Index)
        End If
        colMaterialGroup.AddColumn(col)
        Return Index
    End Function

    Private Function CreateColumnGroup(columnGroupName As String) As DataGridViewColumnGroup
        Dim colGroup As DataGridViewColumnGroup = DGVEditTable.AddColumnGroup(columnGroupName)
        colGroup.HeaderText = columnGroupName
        ' The group header takes about a third of the column header height.
        colGroup.FractionOfHeaderHeight = 0.33
        Return colGroup
    End Function

    Private Sub CreateJumpButton(GroupName As String, firstColumnIndex As Integer)
        Dim NewJumpToColumnButton As New ToolStripButton
        With NewJumpToColumnButton
            .Text = GroupName
            .Name = GroupName & "Button"
            .Tag = firstColumnIndex
        End With
        AddHandler NewJumpToColumnButton.Click, AddressOf JumpToColumn
        Me.ToolStrip1.Items.Add(NewJumpToColumnButton)
    End Sub

    ''' <summary>
    ''' The button's Tag holds the index of the group's first column, and setting
    ''' FirstDisplayedScrollingColumnIndex scrolls it to the left edge.
    ''' </summary>
    Private Sub JumpToColumn(sender As Object, e As EventArgs)
        Try
            Dim clickedButton As ToolStripButton = TryCast(sender, ToolStripButton)
            If clickedButton IsNot Nothing Then Me.DGVEditTable.FirstDisplayedScrollingColumnIndex = CInt(clickedButton.Tag)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both typing and pasting. Editing is refused for cells showing "#NA", for rows that
    ''' are not at working approval level, and for cells that a derived table marks read-only. Only
    ''' an allowed edit records the entity in the group undo, before its value changes.
    ''' </summary>
    Protected Overridable Sub DGVEditTable_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles m_DGVEditTable.CellBeginEdit, m_DGVEditTable.CellBeginPaste
        Try
            Dim associatedScenarioEntityPM As ScenarioEntityPresentationModel = CType(DGVEditTable.Rows(e.RowIndex).DataBoundItem, ScenarioEntityPresentationModel)
            If CType(Me.DGVEditTable(e.ColumnIndex, e.RowIndex).Value, String) = "#NA" Then
                e.Cancel = True
            ElseIf Not associatedScenarioEntityPM.IsAtWorkingLevel Then
                e.Cancel = True
            Else
                e.Cancel = IsCellSupposedToBeReadOnly(e.RowIndex, e.ColumnIndex)
            End If
            If Not e.Cancel Then AddToOrUpdateGroupUndo(e.RowIndex)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only the column named "Name" is handled. It refreshes the entity's undo record, so that the
    ''' recorded new object name follows the rename.
    ''' </summary>
    Private Sub CellEndEditOrPasteEventHandler(sender As Object, e As DataGridViewCellEventArgs) Handles m_DGVEditTable.CellEndEdit, m_DGVEditTable.CellEndPaste
        Try
            If e.ColumnIndex <> m_DGVEditTable.Columns("Name").Index Then Exit Sub
            AddToOrUpdateGroupUndo(e.RowIndex)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The row's bound presentation model leads back to its model entity, so rows of the same
    ''' entity in different scenarios share one undo record.
    ''' </summary>
    Private Sub AddToOrUpdateGroupUndo(rowIndexEdited As Integer)
        'Try to add edit to existing undo edit group or create a new one
        Dim associatedScenarioEntityPM As ScenarioEntityPresentationModel = CType(Me.m_DGVEditTable.Rows(rowIndexEdited).DataBoundItem, ScenarioEntityPresentationModel)
        Dim entityAddedOrEdited As EntityInModel = associatedScenarioEntityPM.ModelEntity
        AddEntityToGroupUndo(entityAddedOrEdited, False)
    End Sub

    ''' <summary>
    ''' The first call for an entity creates a child edit under the group, flagged as new when the
    ''' entity was just added. Later calls only update its name and end time. The group is submitted
    ''' on every call.
    ''' </summary>
    Private Sub AddEntityToGroupUndo(entityAddedOrEdited As EntityInModel, isNewEntity As Boolean)
        Dim individualEdit As UserEdit
        If m_IndividualEdits.TryGetValue(entityAddedOrEdited, individualEdit) Then
            individualEdit.NewObjectName = entityAddedOrEdited.Name
            individualEdit.TimeAtEndOfEdit = Now
        Else
            individualEdit = New UserEdit(entityAddedOrEdited, Me.m_GroupEdit)
            m_IndividualEdits.Add(entityAddedOrEdited, individualEdit)
            individualEdit.NewlyCreatedEntityFlag = isNewEntity
        End If
        Me.m_GroupEdit.SubmitGroupToDbForUndoChanges()
    End Sub


    ''' <summary>
    ''' Only dirty, editable cells are checked. When the grid is set to ignore invalid parameters, a
    ''' value of "#NA" is let through. A failed check shows a message chosen by the column's Tag and
    ''' cancels, which keeps the focus in the cell.
    ''' </summary>
    Protected Overridable Sub DGVEditTable_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles m_DGVEditTable.CellValidating
        Try
            If Not DGVEditTable.IsCurrentCellDirty Then Exit Sub
            If Me.DGVEditTable(e.ColumnIndex, e.RowIndex).ReadOnly OrElse Me.DGVEditTable.Columns(e.ColumnIndex).ReadOnly Then Exit Sub
            If Not m_DGVEditTable.IgnoreErrorOnInvalidParameter OrElse CType(e.FormattedValue, String) <> "#NA" Then
                Dim msg As String = ""

                Dim ableDgvTable As EvvezoDataGridView
                ' Only an exact EvvezoDataGridView is validated. A sender of any derived type
                ' exits here.
                If sender.GetType Is GetType(EvvezoDataGridView) Then
                    ableDgvTable = CType(sender, EvvezoDataGridView)
                Else
                    Exit Sub
                End If
                Dim col As DataGridViewColumn = ableDgvTable.Columns(e.ColumnIndex)

                If Not IsEntryValid(CType(e.FormattedValue, String), ableDgvTable, e.ColumnIndex, e.RowIndex) Then
                    ' A Text column never fails IsEntryValid, so the last branch covers only other
                    ' unvalidated kinds.
                    Select Case CType(col.Tag, ColumnTypes)
                        Case ColumnTypes.asDate
                            msg = "Please enter a valid date."
                        Case ColumnTypes.Fraction
                            msg = "Please enter a valid fraction between 0 and 1."
                        Case ColumnTypes.Number
                            msg = "Please enter a valid number."
                        Case ColumnTypes.Check
                            msg = "Check value not valid."
                        Case ColumnTypes.ComboBox
                            msg = "Please select from the available options only."
                        Case Else
                            msg = "Invalid entry."
                    End Select
                    If msg > "" Then
                        EvvezoTaskDialog.EvvezoMsgBox(msg, Microsoft.VisualBasic.MsgBoxStyle.Information, "Evvezo FUTURES")
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once for each cell being pasted. A value equal to the current one is skipped. The inner
    ''' Try lets a comparison that throws, such as one on a Nothing value, go on to validation. An
    ''' invalid value cancels that cell's paste and leaves an error text on the cell; a valid one
    ''' clears that text.
    ''' </summary>
    Protected Sub DGVEditTable_CellPasteValidating(sender As Object, e As CellPasteValidatingEventArgs) Handles m_DGVEditTable.CellPasteValidating
        Dim ableDgvTable As EvvezoDataGridView = Nothing
        Dim ableDgvTableCell As DataGridViewCell = Nothing
        Try
            Try
                If e.ValueForPasting.Equals(m_DGVEditTable(e.ColumnIndex, e.RowIndex).Value) Then Exit Sub
            Catch ex As Exception
            End Try
            If sender.GetType Is GetType(EvvezoDataGridView) Then
                ableDgvTable = CType(sender, EvvezoDataGridView)
                ableDgvTableCell = ableDgvTable(e.ColumnIndex, e.RowIndex)

            End If
            If IsEntryValid(CType(e.ValueForPasting, String), ableDgvTable, e.ColumnIndex, e.RowIndex) Then
                ableDgvTableCell.ErrorText = ""
            Else
                e.Cancel = True
                ableDgvTableCell.ErrorText = "Pasted value is invalid and has been ignored"
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Worked cases: in a Fraction column, "0.25" passes and "1.5" fails because Val gives 1.5,
    ''' which is greater than 1. An empty value, or one containing "unchanged" in any case, passes
    ''' both Number and Fraction columns. A Check value must parse as a Boolean, such as "True". A
    ''' combo value must be one of that cell's items. Text and the browse kinds always pass.
    ''' </summary>
    Private Function IsEntryValid(ValueToCheck As String, DataGridViewTable As EvvezoDataGridView, columnIndex As Integer, rowIndex As Integer) As Boolean
        Dim col As DataGridViewColumn = DataGridViewTable.Columns(columnIndex)

        Select Case CType(col.Tag, ColumnTypes)
            Case ColumnTypes.asDate
                Dim DateTested As Date
                If Not Date.TryParse(ValueToCheck, DateTested) Then
                    Return False
                End If
            Case ColumnTypes.Number, ColumnTypes.Fraction
                'ignore values that contain "unchanged" for the text of "No Change in Mass or Pressure"
                If Len(ValueToCheck) = 0 OrElse ValueToCheck.ToLower.Contains("unchanged") Then
                    Return True
                End If
                If Not IsNumeric(ValueToCheck) Then
                    Return False
                End If
                'only values between 0 to 1
                If CInt(col.Tag) = CInt(ColumnTypes.Fraction) AndAlso (Val(ValueToCheck) > 1 Or Val(ValueToCheck) < 0) Then
                    Return False
                End If
            Case ColumnTypes.Check
                Dim checkFromString As Boolean
                If Not Boolean.TryParse(ValueToCheck, checkFromString) Then
                    Return False
                End If
            Case ColumnTypes.ComboBox
                Dim combo As DataGridViewComboBoxCell = CType(DataGridViewTable(columnIndex, rowIndex), DataGridViewComboBoxCell)
                If Not combo.Items.Contains(ValueToCheck) Then Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Menu items are enabled to match the current state each time the menu opens: Paste needs text
    ''' on the clipboard, Enter Value needs a single-column selection, and Delete needs whole rows
    ''' or the whole grid selected.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Try
            If Clipboard.ContainsText Then Me.PasteToolStripMenuItem.Enabled = True Else Me.PasteToolStripMenuItem.Enabled = False

            If Me.DGVEditTable.IsSelectionSingleColumn() Then
                Me.EnterValueToolStripMenuItem.Enabled = True
            Else
                Me.EnterValueToolStripMenuItem.Enabled = False
            End If

            If (Me.DGVEditTable.AreAllCellsSelected(False) OrElse Me.DGVEditTable.SelectedRows.Count > 0) Then Me.DeleteItemsToolStripMenuItem.Enabled = True Else Me.DeleteItemsToolStripMenuItem.Enabled = False

            Me.ViewChartToolStripMenuItem.Enabled = False
            'Currently this is only sensible if wells table
            If Me.Text = "Wells Table" Then
                If Me.DGVEditTable.SelectedVisibleCells.Count = 1 AndAlso Me.DGVEditTable.SelectedVisibleCells(0).ColumnIndex = Me.DGVEditTable.Columns("Name of Entity").Index AndAlso CStr(Me.DGVEditTable.SelectedVisibleCells(0).Value) <> "" Then
                    Me.ViewChartToolStripMenuItem.Enabled = True
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the database run named in the current row's "Name of Spectre" column and asks for that
    ''' entity's profiles. The chart is shown only when profiles were added, and it is disposed
    ''' either way.
    ''' </summary>
    Private Sub ViewChartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewChartToolStripMenuItem.Click
        Try
            Dim grdTbl As DataGridView = Me.DGVEditTable
            Dim aChartForm As frmFutureProfileChart = New frmFutureProfileChart
            Dim currentRowIndex As Integer = grdTbl.CurrentCell.RowIndex
            Dim currentRunDB As DatabaseRun = ParentModel.Database.DatabaseRunFromLongName(CStr(grdTbl("Name of Spectre", currentRowIndex).Value))
            If aChartForm.AddProfilesForOneEntity(currentRunDB, CStr(grdTbl("Name of Entity", currentRowIndex).Value)) Then aChartForm.ShowAsModalDialog(Module1.fMainForm)
            aChartForm.Dispose()
            aChartForm = Nothing
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Optional callback that a caller can set to fill in starting values on each newly added
    ''' entity before it is recorded and shown.
    ''' </summary>
    Public Property SetInitialParametersForAddedEntity As Action(Of EntityInModel)

    ''' <summary>
    ''' A created entity is given its starting values, recorded in the group undo as new, and then
    ''' gets one bound row per scenario in ScenariosCollection, each of which is selected. The
    ''' model's user-action event is raised even when no entity was created.
    ''' </summary>
    Private Sub AddItemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddItemToolStripMenuItem.Click
        Try
            Dim entityAdded As EntityInModel = fMainForm.GUIAddNewEntity(Me.EntityType, ParentModel, False)
            If entityAdded IsNot Nothing Then
                SetInitialParametersForAddedEntity?.Invoke(entityAdded)

                'add to group edit undo -- creates individual user edit if one does not exist.
                AddEntityToGroupUndo(entityAdded, True)

                Me.DGVEditTable.ClearSelection()

                'update: add to EntitiesCollection
                EntitiesCollection.Add(entityAdded)

                'update: add to scenario entity collection
                For Each aScen As Scenario In ScenariosCollection
                    Dim scenEnt As EntityInScenario = entityAdded(aScen)
                    ScenarioEntitiesCollection.Add(scenEnt)
                    'update:  add to PM List
                    Dim index As Integer = Me.PMSourceList.AddScenarioEntityPM(scenEnt)
                    Me.DGVEditTable.Rows.Item(index).Selected = True
                Next

            End If
            entityAdded = Nothing
            Me.ParentModel.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Selected rows are first reduced to distinct model entities, so that selecting one entity's
    ''' rows in two scenarios deletes it once. Removal then checks every scenario of the model, but
    ''' only scenario entities that are shown in this table lose their rows. Each deletion is
    ''' recorded in the group edit, which is submitted once at the end.
    ''' </summary>
    Private Sub DeleteItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteItemsToolStripMenuItem.Click
        Try
            'Do this on a copy to avoid collection changed messages.
            Dim EntitiesToDelete As New List(Of EntityInModel)

            For Each selectedEntityRow As DataGridViewRow In Me.DGVEditTable.SelectedRows
                Dim entity As EntityInModel = CType(selectedEntityRow.DataBoundItem, ScenarioEntityPresentationModel).ModelEntity
                If Not EntitiesToDelete.Contains(entity) Then EntitiesToDelete.Add(entity)
            Next

            For Each EntityToDelete As EntityInModel In EntitiesToDelete
                EntitiesCollection.Remove(EntityToDelete)
                'For Each Scenario of the project
                For Each aScen As Scenario In Me.ParentModel.Scenarios
                    'Only process scenarios for which we have row views
                    Dim entityInScen As EntityInScenario = EntityToDelete(aScen)
                    If Me.ScenarioEntitiesCollection.Contains(entityInScen) Then
                        ScenarioEntitiesCollection.Remove(entityInScen)
                        PMSourceList.RemoveScenarioEntityPM(entityInScen)
                    End If

                Next

                'Add to UserEdit object if doing user edits
                EntityToDelete.Delete(m_GroupEdit)
            Next

            Me.m_GroupEdit.SubmitGroupToDbForUndoChanges()
            Me.ParentModel.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Hook for derived tables; it is consulted both when editing starts and when cells are
    ''' formatted, so a cell reported here is both locked and greyed.
    ''' </summary>
    Protected Overridable Function IsCellSupposedToBeReadOnly(rowIndex As Integer, columnIndex As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Read-only shading is applied first and approval colouring second, so a submitted, approved
    ''' or endorsed row keeps its approval back colour even on read-only cells, while their grey
    ''' text stays.
    ''' </summary>
    Private Sub DGVEditTable_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles m_DGVEditTable.CellFormatting
        ApplyReadOnlyFormat(e)
        ApplyApprovalStatusFormat(e)
    End Sub

    Private Sub ApplyReadOnlyFormat(ByRef e As DataGridViewCellFormattingEventArgs)
        If Me.DGVEditTable(e.ColumnIndex, e.RowIndex).ReadOnly OrElse Me.DGVEditTable.Rows(e.RowIndex).ReadOnly OrElse Me.DGVEditTable.Columns(e.ColumnIndex).ReadOnly OrElse CType(Me.DGVEditTable(e.ColumnIndex, e.RowIndex).Value, String) = "#NA" OrElse IsCellSupposedToBeReadOnly(e.RowIndex, e.ColumnIndex) Then
            With e.CellStyle
                .BackColor = Color.LightGray
                .ForeColor = Color.DimGray
                .SelectionBackColor = Color.Gray
            End With
        End If
    End Sub

    Private Sub ApplyApprovalStatusFormat(ByRef e As DataGridViewCellFormattingEventArgs)
        'Apply formatting to Approval levels ----  working =Normal, color lines by status-----
        Dim associatedScenarioEntityPM As ScenarioEntityPresentationModel = CType(Me.DGVEditTable.Rows(e.RowIndex).DataBoundItem, ScenarioEntityPresentationModel)
        With e.CellStyle
            Select Case associatedScenarioEntityPM.ApprovalStatus
                Case EntityInModel.ApprovalStates.Submitted
                    .BackColor = EntityInModel.ApprovalColors.Submitted
                    ' The selection colour is the status colour shaded by -0.3, so a selected row
                    ' is still shown in its status colour.
                    .SelectionBackColor = FUTUREApplication.ShadeColor(EntityInModel.ApprovalColors.Submitted, -0.3F)
                Case EntityInModel.ApprovalStates.Approved
                    .BackColor = EntityInModel.ApprovalColors.Approved
                    .SelectionBackColor = FUTUREApplication.ShadeColor(EntityInModel.ApprovalColors.Approved, -0.3F)
                Case EntityInModel.ApprovalStates.Endorsed
                    .BackColor = EntityInModel.ApprovalColors.Endorsed
                    .SelectionBackColor = FUTUREApplication.ShadeColor(EntityInModel.ApprovalColors.Endorsed, -0.3F)
                Case EntityInModel.ApprovalStates.Working
                    'no change 
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Adds each parent entity once, however many scenarios it appears in, keeping the order of
    ''' first appearance.
    ''' </summary>
    Private Sub FillModelEntitiesCollection()

        For Each scenarioEntity As EntityInScenario In Me.ScenarioEntitiesCollection
            Dim parentEntity As EntityInModel = scenarioEntity.ModelEntity
            If Not Me.EntitiesCollection.Contains(parentEntity) Then Me.EntitiesCollection.Add(parentEntity)
        Next

    End Sub

    ''' <summary>
    ''' Builds the cross product ordered by entity, then scenario; for example, 3 entities and 2
    ''' scenarios give 6 rows, with each entity's two rows next to each other.
    ''' </summary>
    Protected Sub FillScenarioEntitiesCollection()

        Me.ScenarioEntitiesCollection.Clear()

        For Each entity As EntityInModel In Me.EntitiesCollection
            For Each scenario As Scenario In Me.ScenariosCollection
                Me.ScenarioEntitiesCollection.Add(entity(scenario))
            Next
        Next

    End Sub
    ''' <summary>
    ''' Removes the handlers added in the constructor and by CreateJumpButton before the base
    ''' dispose.
    ''' </summary>
    Public Overloads Sub Dispose() Implements ITableEditForm.Dispose

        'Right click menu:
        RemoveHandler Me.CopyToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.CopyToolStripMenuItem_Click
        RemoveHandler Me.PasteToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.PasteToolStripMenuItem_Click
        RemoveHandler Me.FillDownToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.FillDownToolStripMenuItem_Click
        RemoveHandler Me.EnterValueToolStripMenuItem.Click, AddressOf Me.m_DGVEditTable.FillMultipleCellsWithValueToolStripMenuItem_Click

        'Remove Handler for Column Group Buttons
        For Each JumpButton As ToolStripButton In Me.ToolStrip1.Items
            RemoveHandler JumpButton.Click, AddressOf JumpToColumn
        Next

        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' Passes straight through to the base form, so that the interface can show the dialog.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements ITableEditForm.ShowDialog
        Return MyBase.ShowDialog(owner)
    End Function

    ''' <summary>
    ''' Virtual function to allow specific editing features to be triggered by UI editing events
    ''' </summary>
    Protected Overridable Sub m_DGVEditTable_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles m_DGVEditTable.CellValueChanged
        Me.m_DGVEditTable.Invalidate()
    End Sub

    ''' <summary>
    ''' Closing by any other means than the buttons asks whether to save: Yes commits like OK, No
    ''' undoes like Cancel, and Cancel keeps the form open.
    ''' </summary>
    Private Sub TableEditFormDataBound_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyClass.FormClosing
        Try
            'checking if the edittable form is closed after the button click
            If m_IsClosingFromButton Then Exit Sub
            Select Case EvvezoTaskDialog.EvvezoMessageBox.Show("Do you want to save the current edits on " & Me.Text & "?", Me.Text, MessageBoxButtons.YesNoCancel)
                Case System.Windows.Forms.DialogResult.Yes
                    AcceptAllChangesAndSendNotifications()
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Case System.Windows.Forms.DialogResult.No
                    CancelAllChanges()
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Case System.Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
            End Select
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
