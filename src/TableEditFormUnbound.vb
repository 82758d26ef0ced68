' A modal grid editor shows one row per entity per scenario and lets the user edit those rows, add
' entities and mark entities for deletion. When OK is pressed, it writes the rows back to the
' model. The constructor builds the columns through the overridable CreateTableSpecificColumns and
' SetupTable. Load fills the rows through PopulateRows and ReadRowDataFromEntity, and btnOk_Click
' runs WriteTableToEntity, which calls WriteRowDataToEntity for each eligible row.
' ReadRowDataFromEntity stores each row's EntityInScenario in the row Tag, and AddColumn stores
' each column's ColumnTypes value in the column Tag; deletion, validation and write-back read
' these tags. Columns are grouped by name into a show/hide menu and toolbar buttons that scroll to
' a group.
Imports System.ComponentModel

Public Class TableEditFormUnbound
    Inherits FutureBaseModalForm
    Implements ITableEditForm

    ''' <summary>
    ''' Model entities being edited. A subclass fills this list, or PopulateRows derives it from
    ''' ScenarioEntitiesCollection; item 0 decides the entity type, the menu captions and the undo
    ''' group name.
    ''' </summary>
    Private m_EntitiesCollection As List(Of EntityInModel)
    ''' <summary>
    ''' Scenarios whose rows are shown. It starts as the model's editable scenarios and can be
    ''' refilled by UserSelectsScenarios.
    ''' </summary>
    Private m_ScenariosCollection As List(Of Scenario)
    ''' <summary>
    ''' One EntityInScenario per grid row, in row order; PopulateRows binds row i to item i.
    ''' </summary>
    Private m_ScenarioEntitiesCollection As List(Of EntityInScenario)
    ''' <summary>
    ''' Entities the user chose to delete. Their rows are only hidden until OK runs
    ''' WriteTableToEntity, and Cancel clears the list so nothing is deleted.
    ''' </summary>
    Private m_EntitiesSelectedForDeletion As New List(Of EntityInModel)
    ''' <summary>
    ''' Shared with subclasses for unit captions; the public constructor sets its IsMetric flag from
    ''' the model.
    ''' </summary>
    Protected m_UnitLabel As New UnitsLabel(False)
    Protected ParentModel As Model
    ''' <summary>
    ''' True only for the parameterless designer constructor, which sets no model; Load and Shown
    ''' check it and do nothing.
    ''' </summary>
    Private m_CreatedInDesigner As Boolean = False
    ''' <summary>
    ''' Runtime type of the first entity, recorded by PopulateRows and passed to the main form when
    ''' the user adds a new item.
    ''' </summary>
    Private m_EntityType As Type

    ''' <summary>
    ''' AddColumn stores this value in each column's Tag. Numeric values follow declaration order
    ''' from 0, so Fraction is 4, which IsEntryValid relies on.
    ''' </summary>
    Public Enum ColumnTypes
        ComboBox
        Text
        Check
        Number
        Fraction
        asDate
        BrowseDB
        ColorList
        ShapeList
    End Enum

    Public Enum DisabledStatus
        Disabled
        DisabledReadOnly
        RowDisabled
        RowDisabledReadOnly
    End Enum

    ''' <summary>
    ''' Parameterless constructor for the forms designer; it skips all model setup, so ParentModel
    ''' stays Nothing.
    ''' </summary>
    Protected Sub New()

        'This call is required by the Windows Form Designer. 
        InitializeComponent()

        FormTools.ApplyOSFont(Me)

        m_CreatedInDesigner = True
    End Sub

    ''' <summary>
    ''' creates a (embedded) table edit form.
    ''' </summary>
    ''' <remarks>Call Setup in subclass to fillup tables</remarks>
    Public Sub New(ByVal Parent_Model As Model, ByVal formCaption As String)

        'This call is required by the Windows Form Designer. 
        InitializeComponent()

        FormTools.ApplyOSFont(Me)

        'Add any initialization after the InitializeComponent() call.
        ParentModel = Parent_Model
        Me.Text = formCaption

        Dim xDGVTable As EvvezoDataGridView
        xDGVTable = Me.DGVEditTable
        xDGVTable.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        xDGVTable.DefaultCellStyle.Font = xDGVTable.Font ' the designer's style has no font, and Mono does not fall back to the grid's
        ' Double buffering reduces flicker while the grid repaints many cells.
        xDGVTable.DoubleBuffered(True)

        'this allows you to click on combobox and toggelby just one click
        xDGVTable.AutoCommitCheckBoxOnChange = True
        xDGVTable.AutoCommitBrowseDialogOnChange = True
        xDGVTable.AutoCommitComboBoxOnChange = True
        xDGVTable.AutoDropDownComboBoxOnBeginEdit = True
        xDGVTable.AutoSizeColumnOnEndEdit = True

        ' Only the exact string "Metric" selects metric labels; any other value, including a
        ' different capitalization, gives field units.
        If ParentModel.Units = "Metric" Then
            m_UnitLabel.IsMetric = True
        Else
            m_UnitLabel.IsMetric = False
        End If


        ' These lists must exist before CreateTableSpecificColumns and SetupTable run below,
        ' because overrides may read or fill them.
        m_EntitiesCollection = New List(Of EntityInModel)
        m_ScenarioEntitiesCollection = New List(Of EntityInScenario)
        m_ScenariosCollection = New List(Of Scenario)

        ' The scenario list starts as all editable scenarios; UserSelectsScenarios can narrow it
        ' before rows are populated.
        Me.ScenariosCollection.AddRange(Parent_Model.GetEditableScenarios)

        ' Both calls below are overridable and run inside the base constructor. A subclass
        ' override therefore executes before the subclass's own field initializers and constructor
        ' body, and can rely only on state set above.
        Me.CreateTableSpecificColumns()

        Me.SetupTable()

        ' context menu binding

        AddHandler CopyToolStripMenuItem.Click, AddressOf m_dgvEditTable.CopyToolStripMenuItem_Click
        ' The context menu commands are handled by the grid itself; Dispose removes these same
        ' handlers.
        AddHandler PasteToolStripMenuItem.Click, AddressOf m_dgvEditTable.PasteToolStripMenuItem_Click
        AddHandler FillDownToolStripMenuItem.Click, AddressOf m_dgvEditTable.FillDownToolStripMenuItem_Click
        AddHandler EnterValueToolStripMenuItem.Click, AddressOf m_dgvEditTable.FillMultipleCellsWithValueToolStripMenuItem_Click
    End Sub

    ''' <summary>
    ''' Add the any unbound  entities here for manipulation in the table.
    ''' </summary>
    Public ReadOnly Property EntitiesCollection As List(Of EntityInModel) Implements ITableEditForm.EntitiesCollection
        Get
            Return m_EntitiesCollection
        End Get
    End Property

    Public Property ScenariosCollection As List(Of Scenario)
        Get
            Return m_ScenariosCollection
        End Get
        Set(value As List(Of Scenario))
            ' Assigning a different list clears the scenario entities, so PopulateRows rebuilds
            ' them for the new scenarios. Assigning the same instance changes nothing.
            If value IsNot m_ScenariosCollection Then
                m_ScenarioEntitiesCollection.Clear()
                m_ScenariosCollection = value
            End If
        End Set
    End Property

    Public ReadOnly Property ScenarioEntitiesCollection As List(Of EntityInScenario) Implements ITableEditForm.ScenarioEntitiesCollection
        Get
            Return m_ScenarioEntitiesCollection
        End Get
    End Property

    ''' <summary>
    ''' Custom ordering: two dates compare as dates, two numbers compare as doubles, then a Nothing
    ''' sorts first, else the texts are compared. For example, "10" against "9" is numeric and gives
    ''' 1, so 9 sorts first, where a text comparison would put "10" first.
    ''' </summary>
    Private Sub DataGridView1_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles m_dgvEditTable.SortCompare
        Try
            If IsDate(e.CellValue1) And IsDate(e.CellValue2) Then
                e.SortResult = DateTime.Compare(CDate(e.CellValue1), CDate(e.CellValue2))
            ElseIf IsNumeric(e.CellValue1) And IsNumeric(e.CellValue2) Then
                Dim xValue1 As Double = CDbl(e.CellValue1)
                Dim xValue2 As Double = CDbl(e.CellValue2)
                If xValue1 < xValue2 Then
                    e.SortResult = -1
                ElseIf xValue1 = xValue2 Then
                    e.SortResult = 0
                Else
                    e.SortResult = 1
                End If
            ElseIf e.CellValue1 Is Nothing Then
                e.SortResult = -1
            ElseIf e.CellValue2 Is Nothing Then
                e.SortResult = 1
            Else
                e.SortResult = String.Compare(e.CellValue1.ToString, e.CellValue2.ToString)
            End If
            ' Handled makes the grid use SortResult; if an exception occurs first, Handled stays
            ' False and the grid uses its own comparison.
            e.Handled = True
        Catch ex As Exception
            ErrorsFromGUI(False, ex)
        End Try
    End Sub

    ''' <summary>
    ''' These three conversions go through ParentModel. In the third one the multipliers are ByRef,
    ''' so any value the model assigns to them comes back to the caller.
    ''' </summary>
    Friend Function ConvertFromFieldToGuiUnitsString(ByVal Value As Double, ByVal PhyQuantity As Module1.PhysicalQuantityList, Optional ByVal MetricMultiplier As Double = 1, Optional ByVal FieldMultiplier As Double = 1) As String
        Return ParentModel.ConvertFromFieldToGuiUnitsString(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    Friend Function ConvertFromFieldToGuiUnitsDbl(ByVal Value As Double, ByVal PhyQuantity As Module1.PhysicalQuantityList, Optional ByVal MetricMultiplier As Double = 1, Optional ByVal FieldMultiplier As Double = 1) As Double
        Return ParentModel.ConvertFromFieldToGuiUnitsDbl(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    Friend Function ConvertFromGuiStringToFieldUnits(ByVal Value As String, ByVal PhyQuantity As Module1.PhysicalQuantityList, Optional ByRef MetricMultiplier As Double = 1, Optional ByRef FieldMultiplier As Double = 1) As Double
        Return ParentModel.ConvertFromGuiStringToFieldUnits(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    ''' <summary>
    ''' Clearing the pending deletions means entities hidden by Delete stay in the model when the
    ''' dialog is cancelled.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            m_EntitiesSelectedForDeletion.Clear()
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the grid to the model in this order: open an undo group, delete pending entities,
    ''' submit the group, write each eligible row, then notify each changed entity once. It reads
    ''' EntitiesCollection(0), so at least one entity must be loaded.
    ''' </summary>
    Protected Overridable Sub WriteTableToEntity()
        Dim xDataGridView As DataGridView = Me.DGVEditTable
        Dim xRow As DataGridViewRow
        Dim xErroredEntities As New HashSet(Of EntityInModel) 'to display message at end; running in non-interactive mode so they don't each pop a dialog
        Dim xEntity As EntityInScenario
        ' Reset so the flag checked at the end reflects only errors raised during this pass.
        FutureApp.ErrorEncounteredAndReportedOnlyToLog = False
        Dim xCursorPointer As System.Windows.Forms.Cursor
        xCursorPointer = Cursors.WaitCursor
        Call SetMicePointers(xCursorPointer)

        ' The group is named from the first entity's type, e.g. "Well Table Edit" for an entity
        ' class named Well.
        Dim xUserEdit As New UserEdit(EntitiesCollection(0).ParentModel, EntitiesCollection(0).GetType.Name & " Table Edit")
        'Write the edited remarks to DB etc.
        For Each xEntIm As EntityInModel In EntitiesCollection
            ' A child UserEdit is created under the group for each entity not pending deletion,
            ' before any row values are written. A failure creating one is ignored so the other
            ' entities still proceed.
            If Not Me.m_EntitiesSelectedForDeletion.Contains(xEntIm) Then
                Try
                    Dim xEdt As New UserEdit(xEntIm, xUserEdit)
                Catch ex As Exception
                End Try
            End If
        Next


        ' Deletion happens only here, after the user confirmed with OK; entities already deleted
        ' elsewhere are skipped.
        For Each xEnt As EntityInModel In m_EntitiesSelectedForDeletion
            If Not xEnt.IsDeleted Then
                xEnt.Delete(xUserEdit)
            End If
        Next
        Me.m_EntitiesSelectedForDeletion.Clear()

        ' The undo group is submitted after the deletions and before any row values are written.
        xUserEdit.SubmitGroupToDbForUndoChanges()
        Dim xEntityList As New HashSet(Of EntityInModel) 'to avoid multiple calls to notify property changed
        ' Rows are walked in grid order, so the several rows of one entity (one per scenario) all
        ' write to the same model entity. For the base Remarks and Id columns, the last row of an
        ' entity wins.
        For Each xRow In xDataGridView.Rows
            Try
                Dim xEntityInScenario As EntityInScenario = xRow.Tag
                Dim xEntityInModel As EntityInModel = xEntityInScenario.ModelEntity
                ' Rows are left unwritten when hidden (pending deletion), without a model entity,
                ' tied to a deleted entity, or tied to an entity whose approval status is not
                ' Working.
                If xRow.Visible = True And xEntityInModel IsNot Nothing AndAlso (Not xEntityInModel.IsDeleted And xEntityInModel.ApprovalStatus = EntityInModel.ApprovalStates.Working) Then
                    xEntityList.Add(xEntityInModel)
                    Me.WriteRowDataToEntity(xRow)
                End If
            Catch ex As Exception
                ' A failing row is logged with its entity name and scenario and collected for the
                ' summary; the loop continues with the next row.
                xEntity = xRow.Tag
                xErroredEntities.Add(xEntity.ModelEntity)
                ErrorsFromGUI(False, ex, "Name of " & xEntity.GetType.ToString & " causing error = '" & xEntity.Name & " (" & xEntity.ParentScenario.ScenarioName & ")")

            End Try
        Next
        For Each xEntityItem As EntityInModel In xEntityList
            xEntityItem.NotifyPropertyChanged("WriteTableToEntity")
        Next
        ' The model is marked unsaved and the completion event is raised even when some rows
        ' failed.
        ParentModel.ChangesMadeButNotSaved = True
        ParentModel.RaiseUserActionCompletedEvent(Me)
        xCursorPointer = Cursors.Default
        Call SetMicePointers(xCursorPointer)
        ' The summary dialog appears only when something during this pass set the log-only error
        ' flag; the flag is reset afterwards.
        If Not FutureApp.ErrorEncounteredAndReportedOnlyToLog Then Exit Sub
        Dim xEntityNames As String
        For Each aEntity As EntityInModel In xErroredEntities
            ' Names accumulate as "A; B; " in hash set order.
            xEntityNames &= aEntity.Name & "; "
        Next
        EvvezoTaskDialog.EvvezoMsgBox("Errors encountered while applying changes to " & xEntityNames & vbLf & "See Session Log for details.", MsgBoxStyle.Exclamation, "Errors in Table Edit")
        FutureApp.ErrorEncounteredAndReportedOnlyToLog = False
    End Sub

    ''' <summary>
    ''' If WriteTableToEntity throws, the error is reported and the dialog stays open with no
    ''' DialogResult set.
    ''' </summary>
    Protected Overridable Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            WriteTableToEntity()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Setups the columns for the table
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub SetupTable()
    End Sub

    ''' <summary>
    ''' Base write-back for the Remarks and Id columns. An override that removes these columns
    ''' cannot call it, since the named cell lookup would fail. A Nothing cell value makes ToString
    ''' throw, which WriteTableToEntity catches and logs for that row.
    ''' </summary>
    Protected Overridable Sub WriteRowDataToEntity(ByVal xRow As DataGridViewRow)
        Dim xEntity As EntityInModel = CType(xRow.Tag, EntityInScenario).ModelEntity
        xEntity.SetRemarksFromSingleLineString(xRow.Cells("Remarks").Value.ToString)
        xEntity.Id = xRow.Cells("Id").Value.ToString
    End Sub

    ''' <summary>
    ''' The row Tag is set first so the row stays tied to its entity even if a later cell assignment
    ''' throws; deletion, adding and write-back all read this Tag.
    ''' </summary>
    Protected Overridable Sub ReadRowDataFromEntity(ByVal xRow As DataGridViewRow, ByVal xEntity As EntityInScenario)
        xRow.Tag = xEntity
        xRow.Cells("Remarks").Value = xEntity.ModelEntity.RemarksAsSingleLineString
        xRow.Cells("Id").Value = xEntity.ModelEntity.Id
    End Sub

    ''' <summary>
    ''' Both base columns go into the "Remarks/Id" group, so they share one header band, one menu
    ''' entry and one toolbar button.
    ''' </summary>
    Protected Overridable Sub CreateTableSpecificColumns()
        Me.AddColumn("Remarks", ColumnTypes.Text, "Remarks/Id")
        Me.AddColumn("Id", ColumnTypes.Text, "Remarks/Id")
    End Sub

    ''' <summary>
    ''' Builds a column of the requested kind, tags it with its ColumnTypes value, and registers it
    ''' with a menu group and a column group. Text and any value outside the listed cases become a
    ''' plain string column tagged Text.
    ''' </summary>
    Protected Sub AddColumn(ByVal HeaderText As String, ByVal ColumnType As ColumnTypes, ByVal MenuGroupName As String, Optional ByVal UnitsText As String = "", Optional ByVal IsReadOnly As Boolean = False)


        Dim xDataGridView As EvvezoDataGridView = m_dgvEditTable
        Dim xSortableDataGridViewTextBoxColumn As DataGridViewColumn
        Select Case ColumnType
            Case ColumnTypes.ComboBox
                '- combo box column
                Dim xComboBoxColumn As New DataGridViewComboBoxColumn
                xSortableDataGridViewTextBoxColumn = xComboBoxColumn
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.ComboBox
                xComboBoxColumn.Sorted = True
                ' The drop-down button is hidden until the cell enters edit mode.
                xComboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.[Nothing]
            Case ColumnTypes.Check
                xSortableDataGridViewTextBoxColumn = New DataGridViewCheckBoxColumn
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.Check


            Case ColumnTypes.asDate

                Dim xCalendarCol As New DataGridViewCalendarColumn
                ' Dates are shown in the application's stored date format and held as DateTime
                ' values.
                xCalendarCol.CustomFormatString = FutureApp.StoredDateFormat
                xCalendarCol.ValueType = GetType(DateTime)

                xSortableDataGridViewTextBoxColumn = xCalendarCol
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.asDate


            Case ColumnTypes.Fraction
                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                ' Fraction and Number columns are built the same way; the 0 to 1 range for
                ' fractions is checked in IsEntryValid.
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(Double)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.Fraction
            Case ColumnTypes.Number
                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(Double)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.Number
            Case ColumnTypes.BrowseDB

                ' The three browse kinds differ only in the button type passed to the column; all
                ' hold strings.
                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseDatabase)
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(String)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.BrowseDB

            Case ColumnTypes.ColorList

                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseColor)
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(String)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.ColorList

            Case ColumnTypes.ShapeList

                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseShape)
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(String)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.ShapeList

            Case Else
                xSortableDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                xSortableDataGridViewTextBoxColumn.ValueType = GetType(String)
                xSortableDataGridViewTextBoxColumn.Tag = ColumnTypes.Text

        End Select

        With xSortableDataGridViewTextBoxColumn


            ' Read-only columns are grayed and get a tooltip explaining that they cannot be edited
            ' here.
            If IsReadOnly = True Then
                .ReadOnly = IsReadOnly
                .ToolTipText = "This property cannot be edited in Table Edit mode."
                .DefaultCellStyle.ForeColor = Color.Gray
            End If

            ' Automatic sorting on an unbound grid raises SortCompare, which
            ' DataGridView1_SortCompare handles.
            .SortMode = DataGridViewColumnSortMode.Automatic

            ' Units text adds a second header line, e.g. "Rate" with "bbl/d" gives "Rate" above
            ' "(bbl/d)".
            If UnitsText = "" Then
                .HeaderText = HeaderText
            Else
                .HeaderText = HeaderText & Environment.NewLine & "(" & UnitsText & ")"
            End If

            ' The column is named by the header text without units, so code finds it as
            ' Cells("Rate"); header texts must therefore be unique within one table.
            .Name = HeaderText


        End With
        xDataGridView.Columns.Add(xSortableDataGridViewTextBoxColumn)

        ' Frozen columns keep their normal colors when selected and get no menu entry or column
        ' group, so they cannot be hidden or jumped to.
        If MenuGroupName = "Frozen" Then
            xSortableDataGridViewTextBoxColumn.Frozen = True
            xSortableDataGridViewTextBoxColumn.DefaultCellStyle.SelectionBackColor = xSortableDataGridViewTextBoxColumn.DefaultCellStyle.BackColor
            xSortableDataGridViewTextBoxColumn.DefaultCellStyle.SelectionForeColor = xSortableDataGridViewTextBoxColumn.DefaultCellStyle.ForeColor
            Exit Sub
        End If

        ' The menu group and the column group are created on the first use of a group name and
        ' reused after that.
        AddColumnToMenuList(HeaderText, GetMenuGroup(MenuGroupName))
        GetColumnGroup(MenuGroupName).AddColumn(xSortableDataGridViewTextBoxColumn)
    End Sub

    Private Function GetColumnGroup(ByVal columnGroupName As String) As DataGridViewColumnGroup

        ' A group is created once per name; its header band takes a third of the header height.
        Dim xColGrp As DataGridViewColumnGroup = Me.DGVEditTable.ColumnGroupByName(columnGroupName)

        If xColGrp Is Nothing Then
            'This is where column groups are created.
            'Also note that column group stuff requires External Renderer
            xColGrp = Me.DGVEditTable.AddColumnGroup(columnGroupName)
            xColGrp.HeaderText = columnGroupName
            xColGrp.FractionOfHeaderHeight = 0.33
        End If
        Return xColGrp
    End Function

    Private Function GetMenuGroup(ByVal MenuGroupName As String) As ToolStripMenuItem
        ' Looks items up by Name, which AddGroupToMenuList sets to the group name.
        If Me.mnuSelectColumns.DropDownItems.ContainsKey(MenuGroupName) Then
            Return CType(Me.mnuSelectColumns.DropDownItems(MenuGroupName), ToolStripMenuItem)
        Else
            Return Me.AddGroupToMenuList(MenuGroupName)
        End If
    End Function


    ''' <summary>
    ''' CheckOnClick is off because ShowHideColumn flips Checked itself; with both, one click would
    ''' toggle twice. Items start checked because new columns are visible.
    ''' </summary>
    Protected Sub AddColumnToMenuList(ByVal ItemName As String, ByVal MenuGroup As ToolStripMenuItem)
        Dim xMenuItem As New ToolStripMenuItem
        With xMenuItem
            .CheckOnClick = False
            .Checked = True
            .Text = ItemName
            AddHandler .Click, AddressOf Me.ShowHideColumn

        End With
        MenuGroup.DropDownItems.Add(xMenuItem)
    End Sub

    ''' <summary>
    ''' Each group gets a show/hide menu item and a toolbar button, and each holds the other in its
    ''' Tag; JumpToColumn goes from the button to the menu item to its first column.
    ''' </summary>
    Private Function AddGroupToMenuList(ByVal GroupName As String) As ToolStripMenuItem

        Dim xMenuItem As New ToolStripMenuItem
        With xMenuItem
            .CheckOnClick = False
            .Checked = True
            .Text = GroupName
            .Name = GroupName
            ' Double-clicking the group item shows or hides the whole group.
            .DoubleClickEnabled = True
            AddHandler .DoubleClick, AddressOf Me.ShowHideGroup
        End With


        Me.mnuSelectColumns.DropDownItems.Add(xMenuItem)

        Dim xButton As New ToolStripButton
        With xButton
            .Text = GroupName
            .Name = GroupName & "Button"
            AddHandler .Click, AddressOf Me.JumpToColumn
        End With

        Me.ToolStrip1.Items.Add(xButton)

        xMenuItem.Tag = xButton
        xButton.Tag = xMenuItem
        Return xMenuItem

    End Function


    ''' <summary>
    ''' Scrolls so the group's first listed column becomes the first scrolling column. The menu text
    ''' equals the column name because AddColumn uses HeaderText for both, and On Error Resume Next
    ''' turns any failure into a no-op.
    ''' </summary>
    Private Sub JumpToColumn(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim xDataGridView As EvvezoDataGridView = Me.DGVEditTable()
        Dim xButton As ToolStripButton = TryCast(sender, ToolStripButton)
        If xButton Is Nothing Then Exit Sub

        Dim xMenuItem As ToolStripMenuItem = CType(xButton.Tag, ToolStripMenuItem)
        Dim xColName As String = xMenuItem.DropDownItems(0).Text

        xDataGridView.FirstDisplayedScrollingColumnIndex = xDataGridView.Columns(xColName).Index

    End Sub

    ''' <summary>
    ''' Flips the menu check and the column's visibility separately. After any single change the
    ''' group item is set to Indeterminate, whatever the other columns' states are.
    ''' </summary>
    Private Sub ShowHideColumn(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim xDataGridView As EvvezoDataGridView = Me.DGVEditTable()
        Dim xMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        xMenuItem.Checked = Not xMenuItem.Checked
        xDataGridView.Columns(xMenuItem.Text).Visible = Not xDataGridView.Columns(xMenuItem.Text).Visible
        With CType(xMenuItem.OwnerItem, ToolStripMenuItem)
            .CheckState = CheckState.Indeterminate
        End With
    End Sub

    ''' <summary>
    ''' Show / hide group of columns
    ''' </summary>
    Protected Sub ShowHideGroup(ByVal sender As Object, ByVal e As EventArgs)
        ' Sets every column in the group to the group's new check state, e.g. unchecking a group
        ' of three hides all three even if one was already hidden.
        On Error Resume Next
        Dim xDataGridView As EvvezoDataGridView = Me.DGVEditTable()
        Dim xMenuItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If xMenuItem Is Nothing Then Exit Sub
        xMenuItem.Checked = Not xMenuItem.Checked

        For Each xDropDownItem As ToolStripMenuItem In xMenuItem.DropDownItems
            If xMenuItem.Checked Then
                xDropDownItem.Checked = True 'assumes each parent in the selected group has one column only
                xDataGridView.Columns(xDropDownItem.Text).Visible = True
            Else
                xDropDownItem.Checked = False
                xDataGridView.Columns(xDropDownItem.Text).Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Flips a caller's Boolean in place through ByRef.
    ''' </summary>
    Protected Sub Toggle(ByRef ToggleThis As Boolean)
        ToggleThis = Not (ToggleThis)
    End Sub

    ''' <summary>
    ''' Enables or disables a whole row through the grid, leaving the column at SkipColumnIndex as
    ''' it is.
    ''' </summary>
    Public Sub ToggleRow(ByVal Enable As Boolean, ByVal RowIndex As Integer, ByVal SkipColumnIndex As Integer)
        If Enable = True Then
            Me.DGVEditTable.EnableRow(RowIndex, SkipColumnIndex)
        Else
            Me.DGVEditTable.DisableRow(RowIndex, SkipColumnIndex)
        End If
    End Sub

    Public Sub EnableCell(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
        Me.DGVEditTable.EnableCell(ColumnIndex, RowIndex)
    End Sub

    Public Sub DisableCell(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
        Me.DGVEditTable.DisableCell(ColumnIndex, RowIndex)
    End Sub

    ''' <summary>
    ''' Replaces a combo column's items with the comma-separated values. Spaces are kept, so "Oil,
    ''' Gas" yields "Oil" and " Gas", and errors are ignored.
    ''' </summary>
    Protected Sub SetupColumnComboBoxList(ByRef clmComboBox As DataGridViewComboBoxColumn, ByVal ListStringCSV As String)
        On Error Resume Next

        Dim commaFields As String() = Split(ListStringCSV, ",")  'values separated by a comma

        ' updates items in current row combobox every time user selects a new scenario
        clmComboBox.Items.Clear()
        clmComboBox.Items.AddRange(commaFields)
    End Sub

    ''' <summary>
    ''' Clears any error text left on the cell, such as the mark set when a paste was rejected.
    ''' </summary>
    Private Sub dgvEditTable_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_dgvEditTable.CellEndEdit
        Try
            Me.DGVEditTable(e.ColumnIndex, e.RowIndex).ErrorText = ""
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    '  Generally, the choice to implement the  this or OK-FormClosing route for data entry validation is a matter of user experience or preference. If you want the user to be alerted to invalid data as soon as they try to leave the cell, and you want to prevent them from leaving the cell, you would handle the CellValidating event. If you want to check the data when the user is done with the form or attempts to save it without disrupting their workflow, you would handle the FormClosing event, or of overriding the CommitRowInputToDataGridView
    ''' <summary>
    ''' overrides the function for data entry validation.
    ''' </summary>
    ''' <remarks>For EvvezoDataGridView you do not need this function to paste</remarks>
    ''' 
    Protected Overridable Sub dgvEditTable_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles m_dgvEditTable.CellValidating
        Try
            Dim xDataGridView As EvvezoDataGridView
            Dim xColumn As DataGridViewColumn
            Dim xMsgString As String = ""

            ' GetType Is matches only the exact EvvezoDataGridView type, so a grid of a derived
            ' type skips validation.
            If sender.GetType Is GetType(EvvezoDataGridView) Then
                xDataGridView = CType(sender, EvvezoDataGridView)
                xColumn = xDataGridView.Columns(e.ColumnIndex)
            Else
                Exit Sub
            End If

            '****************************
            'skip if empty
            If Trim(e.FormattedValue) = "" Then
                Exit Sub
            End If


            ' Invalid input shows a message for the column kind and cancels validation, which
            ' keeps the user in the cell until the entry passes.
            If Not IsEntryValid(e.FormattedValue, xDataGridView, e.ColumnIndex, e.RowIndex) Then

                Select Case CType(xColumn.Tag, ColumnTypes)
                    Case ColumnTypes.asDate
                        xMsgString = "Please enter a valid date."
                    Case ColumnTypes.Fraction
                        xMsgString = "Please enter a valid fraction between 0 and 1."
                    Case ColumnTypes.Number
                        xMsgString = "Please enter a valid number."
                    Case ColumnTypes.Check
                        xMsgString = "Check value not valid."
                    Case ColumnTypes.ComboBox
                        xMsgString = "Please select from the available options only."
                    Case Else
                        xMsgString = "Invalid entry."
                End Select

                If xMsgString > "" Then
                    EvvezoTaskDialog.EvvezoMsgBox(xMsgString, MsgBoxStyle.Information, "Evvezo FUTURES")
                    e.Cancel = True
                End If


            End If


        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    '  Generally, the choice to implement the  this or OK-FormClosing route for data entry validation is a matter of user experience or preference. If you want the user to be alerted to invalid data as soon as they try to leave the cell, and you want to prevent them from leaving the cell, you would handle the CellValidating event. If you want to check the data when the user is done with the form or attempts to save it without disrupting their workflow, you would handle the FormClosing event, or of overriding the CommitRowInputToDataGridView
    Protected Sub dgvEditTable_CellPasteValidating(sender As Object, e As CellPasteValidatingEventArgs) Handles m_dgvEditTable.CellPasteValidating
        ' Pasted values are checked with the same rules as typed ones. A rejected value is
        ' cancelled and the cell keeps an error mark until an edit of that cell ends.
        Try
            Dim xDataGridView As EvvezoDataGridView
            Dim xCell As DataGridViewCell
            If sender.GetType Is GetType(EvvezoDataGridView) Then
                xDataGridView = CType(sender, EvvezoDataGridView)
                xCell = xDataGridView.Item(e.ColumnIndex, e.RowIndex) 'work with e.Cancel, e.Value, e.FormattedValue, e.ActualValue, e.ProposedValue, etc.
            End If
            If Not IsEntryValid(e.ValueForPasting, xDataGridView, e.ColumnIndex, e.RowIndex) Then
                e.Cancel = True
                xCell.ErrorText = "Pasted value is invalid and has been ignored"
            Else
                xCell.ErrorText = ""
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub
    ''' <summary>
    ''' checks if the table entry is valid as determined by the column type.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function IsEntryValid(ByVal ValueToCheck As String, ByVal DataGridViewTable As DataGridView, ByVal ColumnIndex As Integer, ByVal RowIndex As Integer) As Boolean
        ' Validity depends on the column kind; Text and the browse kinds accept anything.
        Dim xDataGridViewColumn As DataGridViewColumn = DataGridViewTable.Columns(ColumnIndex)
        Dim xBoolTest As Boolean

        Dim xColumnType As ColumnTypes = CType(xDataGridViewColumn.Tag, ColumnTypes)
        Select Case xColumnType
            Case ColumnTypes.asDate
                If Not IsDate(ValueToCheck) Then Return False
            Case ColumnTypes.Fraction, ColumnTypes.Number
                '// Check validation rules
                If Len(ValueToCheck) = 0 OrElse ValueToCheck.ToLower.Contains("unchanged") Then
                    Return True
                ElseIf Not IsNumeric(ValueToCheck) Then
                    Return False
                ElseIf CInt(xDataGridViewColumn.Tag) = 4 AndAlso (Val(ValueToCheck) > 1 Or Val(ValueToCheck) < 0) Then
                    Return False
                End If

            Case ColumnTypes.Check
                ' Boolean.TryParse accepts "True" or "false" in any case, but not "1" or "yes".
                If Not Boolean.TryParse(ValueToCheck, xBoolTest) Then
                    Return False
                End If
            Case ColumnTypes.ComboBox
                ' A combo entry must be one of the cell's items; otherwise the overridable hook
                ' below decides, and the base hook rejects it.
                Dim xCell As DataGridViewComboBoxCell = CType(DataGridViewTable(ColumnIndex, RowIndex), DataGridViewComboBoxCell)

                If Not xCell.Items.Contains(ValueToCheck) Then
                    Return IsApparentlyInvalidEntryValidForComboBoxAfterCompleteFillOfItems(ValueToCheck, xCell)
                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Is valid entry even though it does not seems to be valid. Needed for combo box edit cell which is filled dynaimcally on the fly. 
    ''' </summary>
    ''' <param name="ValueToCheck"></param>
    ''' <param name="ComboBoxCell"></param>
    ''' <remarks>added 7-7-2018</remarks>
    Protected Overridable Function IsApparentlyInvalidEntryValidForComboBoxAfterCompleteFillOfItems(ByVal ValueToCheck As String, ByVal ComboBoxCell As DataGridViewComboBoxCell) As Boolean
        ' Base rule: a value missing from the items is invalid. Subclasses whose combo items are
        ' filled during editing can accept it here.
        Return False
    End Function

    Public ReadOnly Property DGVEditTable() As EvvezoDataGridView Implements ITableEditForm.DGVEditTable
        Get
            Return Me.m_dgvEditTable
        End Get

    End Property


    Protected Sub TableEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Rows are built only when entities exist and the grid is still empty, so loading
            ' again does not add duplicate rows; a grid left empty is closed by Shown.
            If Me.m_CreatedInDesigner = True Then Exit Sub
            If Me.EntitiesCollection.Count = 0 Then Exit Sub
            If Me.DGVEditTable.Rows.Count = 0 Then
                fMainForm.UpdateStatusBarText("Generating table...")
                Dim xCursorPointer As System.Windows.Forms.Cursor
                xCursorPointer = Cursors.WaitCursor
                Call SetMicePointers(xCursorPointer)
                ' PopulateRows counts the rows that failed rather than stopping, and the warning
                ' reports that count.
                Dim xErrorCount As Integer = PopulateRows()
                If xErrorCount > 0 Then
                    EvvezoTaskDialog.EvvezoMessageBox.Show("WARNING - " & xErrorCount.ToString & " errors were encountered loading the table. Click on 'Tools/View log of current session' (from main menu) for details.", "Errors Encountered")
                End If
                fMainForm.UpdateStatusBarText("Ready")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        Finally
            ' The cursor is restored here in every case, including after an exception.
            Dim xCursorPointer As System.Windows.Forms.Cursor
            xCursorPointer = Cursors.Default
            Call SetMicePointers(xCursorPointer)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the distinct model entities behind the scenario entities, keeping first-seen order;
    ''' entities already listed are not added again.
    ''' </summary>
    Private Sub FillModelEntitiesCollection()

        For Each xEntityInScenario As EntityInScenario In Me.ScenarioEntitiesCollection
            Dim xEntity As EntityInModel = xEntityInScenario.ModelEntity
            If Not Me.EntitiesCollection.Contains(xEntity) Then
                Me.EntitiesCollection.Add(xEntity)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds one entry per entity per scenario, entity first. With entities A and B and
    ''' scenarios S1 and S2 the order is A/S1, A/S2, B/S1, B/S2, so an entity's rows are adjacent;
    ''' the entity's default indexed property gives its instance in a scenario.
    ''' </summary>
    Protected Sub FillScenarioEntitiesCollection()

        Me.ScenarioEntitiesCollection.Clear()
        For Each xEntity As EntityInModel In Me.EntitiesCollection

            For Each aScenario As Scenario In Me.ScenariosCollection
                Me.ScenarioEntitiesCollection.Add(xEntity(aScenario))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills whichever of the two lists is empty from the other, creates one row per scenario
    ''' entity and loads each; it returns the number of rows that failed to load. If both lists are
    ''' already filled, neither is changed.
    ''' </summary>
    Public Overridable Function PopulateRows() As Integer Implements ITableEditForm.PopulateRows 'returns error count as integer
        Dim xErrorCount As Integer = 0
        If Me.ScenarioEntitiesCollection.Count = 0 Then
            Me.FillScenarioEntitiesCollection()
        ElseIf Me.EntitiesCollection.Count = 0 Then
            Me.FillModelEntitiesCollection()
        End If

        ' Index 0 needs at least one entity after the fill above.
        m_EntityType = Me.EntitiesCollection(0).GetType

        Dim xNameOfEntity As String = Me.EntitiesCollection(0).GetType.Name
        Me.AddItemToolStripMenuItem.Text = "Add New " & xNameOfEntity
        Me.DeleteItemsToolStripMenuItem.Text = "Delete Selected " & xNameOfEntity & "(s)"

        m_EntitiesSelectedForDeletion.Clear()

        ' Rows are created in one step: one row is added and then copied, e.g. 6 scenario entities
        ' give 1 row plus 5 copies, and the rows are bound to entities by index below.
        Me.DGVEditTable.Rows.Add()
        If Me.ScenarioEntitiesCollection.Count > 1 Then
            Me.DGVEditTable.Rows.AddCopies(0, Me.ScenarioEntitiesCollection.Count - 1)
        End If


        For xIndex As Integer = 0 To Me.ScenarioEntitiesCollection.Count - 1
            Try
                ' A failing row is counted and logged, and loading continues with the next one.
                Me.ReadRowDataFromEntity(Me.DGVEditTable.Rows(xIndex), Me.ScenarioEntitiesCollection(xIndex))
            Catch ex As Exception
                xErrorCount += 1
                ErrorsFromGUI(False, ex)
            End Try
        Next
        Return xErrorCount
    End Function

    Private Sub TableEditForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If Me.m_CreatedInDesigner = True Then Exit Sub

            Dim xDataGridView As EvvezoDataGridView = Me.DGVEditTable
            xDataGridView.AutoResizeColumnHeadersHeight()
            ' After auto-sizing, the header height is raised by half, e.g. 40 pixels become 60.
            xDataGridView.ColumnHeadersHeight *= 1.5
            xDataGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

            ' With no rows there is nothing to edit, so the form closes as soon as it is shown;
            ' otherwise the menu strip is hidden.
            If xDataGridView.RowCount = 0 Then Me.Close()
            Me.MenuStrip1.Visible = False
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Empties both lists and refills the scenarios from the user's pick. The fallback is all
    ''' editable scenarios when picking is off, only one exists, or nothing was picked. Clear
    ''' empties the list in place without going through the setter, so the scenario entities are
    ''' cleared explicitly; this has to run before rows are populated for PopulateRows to use these
    ''' scenarios.
    ''' </summary>
    Friend Sub UserSelectsScenarios() Implements ITableEditForm.UserSelectsScenarios
        Me.ScenariosCollection.Clear()
        m_ScenarioEntitiesCollection.Clear()

        Dim xScenarioList As List(Of Scenario) = Me.ParentModel.GetEditableScenarios
        If MyFutureUserSettings.SelectScenariosWhenEditingTableOfEntities = True And xScenarioList.Count > 1 Then

            Dim xPickScenariosForm As New PickScenario(Me.ParentModel)
            xPickScenariosForm.ShowDialog(fMainForm)
            For xIndex As Integer = 0 To xPickScenariosForm.ScenariosListBox.SelectedItems.Count - 1
                ' Selected names are mapped back to scenarios by name.
                Me.ScenariosCollection.Add(Me.ParentModel.ScenarioFoundFromName(CStr(xPickScenariosForm.ScenariosListBox.SelectedItems(xIndex))))
            Next
            xPickScenariosForm.Close()
            xPickScenariosForm.Dispose()
        End If

        If Me.ScenariosCollection.Count = 0 Then
            Me.ScenariosCollection.AddRange(xScenarioList)
        End If


    End Sub
    ''' <summary>
    ''' DBNull values become empty text, so later ToString and comparison calls see "". The
    ''' assignment raises this event again, but the value is then no longer DBNull, so it stops.
    ''' </summary>
    Protected Overridable Sub dgvEditTable_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles m_dgvEditTable.CellValueChanged
        Try
            If TypeOf Me.DGVEditTable().Item(e.ColumnIndex, e.RowIndex).Value Is DBNull Then Me.DGVEditTable().Item(e.ColumnIndex, e.RowIndex).Value = ""
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handling DataError keeps the grid from showing its default error dialog. For combo columns
    ''' the bad value is blanked, and errors in other columns are dropped silently.
    ''' </summary>
    Private Sub dgvEditTable_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles m_dgvEditTable.DataError

        Dim xDataGridView As DataGridView = CType(sender, DataGridView)
        Try
            If ColumnTypes.ComboBox = CType(xDataGridView.Columns(e.ColumnIndex).Tag, ColumnTypes) Then
                xDataGridView(e.ColumnIndex, e.RowIndex).Value = ""
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each command is enabled only when it can act: Paste needs clipboard text, Enter Value needs
    ''' a single-column selection, and Delete needs at least one fully selected row.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Try
            If Clipboard.ContainsText = True Then
                Me.PasteToolStripMenuItem.Enabled = True
            Else
                Me.PasteToolStripMenuItem.Enabled = False
            End If

            If Me.DGVEditTable.IsSelectionSingleColumn = True Then
                Me.EnterValueToolStripMenuItem.Enabled = True
            Else
                Me.EnterValueToolStripMenuItem.Enabled = False
            End If

            If Me.DGVEditTable.SelectedRows.Count > 0 Then
                Me.DeleteItemsToolStripMenuItem.Enabled = True
            Else
                Me.DeleteItemsToolStripMenuItem.Enabled = False

            End If

            ' The chart command is enabled only on a form captioned exactly "Wells Table", with
            ' exactly one visible selected cell in the "Name of Entity" column and a value there
            ' that is not empty.
            Me.ViewChartToolStripMenuItem.Enabled = False
            With Me.DGVEditTable
                If Me.Text = "Wells Table" Then
                    If .SelectedVisibleCells.Count = 1 Then
                        If .SelectedVisibleCells(0).ColumnIndex = .Columns("Name of Entity").Index Then 'this should be the column index 
                            If CStr(.SelectedVisibleCells(0).Value) <> "" Then
                                Me.ViewChartToolStripMenuItem.Enabled = True
                            End If
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    Private Sub ViewChartToolStripMenuItem_Click(sender As Object, ByVal e As System.EventArgs) Handles ViewChartToolStripMenuItem.Click
        Try
            With Me.DGVEditTable
                Dim xFutureProfileChart As New frmFutureProfileChart

                ' Reads the run name and entity name from the current cell's row and shows the
                ' chart only when profiles were added; the chart form is disposed either way.
                Dim xRow As Integer = .CurrentCell.RowIndex
                Dim xSpectre As DatabaseRun

                xSpectre = Me.ParentModel.Database.DatabaseRunFromLongName(CStr(.Item("Name of Spectre", xRow).Value))
                If xFutureProfileChart.AddProfilesForOneEntity(xSpectre, CStr(.Item("Name of Entity", xRow).Value)) = True Then
                    xFutureProfileChart.ShowAsModalDialog(fMainForm)
                End If
                xFutureProfileChart.Dispose()
                xFutureProfileChart = Nothing
            End With
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Call user to enter table edit info
    ''' </summary>
    Private Sub AddItemToolStripMenuItem_Click(sender As Object, ByVal e As System.EventArgs) Handles AddItemToolStripMenuItem.Click
        Try
            ' The entity type recorded by PopulateRows decides what kind of entity is created. The
            ' new entity is appended as one row per current scenario, with those rows selected,
            ' and a Nothing or deleted result adds no rows.
            Dim xNewEntity As EntityInModel = fMainForm.GUIAddNewEntity(Me.m_EntityType, Me.ParentModel, True)

            If xNewEntity IsNot Nothing AndAlso Not xNewEntity.IsDeleted Then
                Dim xRowIndex As Integer
                Me.DGVEditTable.ClearSelection()
                For Each xScenario As Scenario In Me.ScenariosCollection
                    Dim xEntityInScenario As EntityInScenario = xNewEntity(xScenario)
                    xRowIndex = Me.DGVEditTable.Rows.Add()
                    Me.ReadRowDataFromEntity(Me.DGVEditTable.Rows(xRowIndex), xEntityInScenario)
                    Me.DGVEditTable.Rows(xRowIndex).Selected = True
                Next
            End If
            xNewEntity = Nothing

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub DeleteItemsToolStripMenuItem_Click(sender As Object, ByVal e As System.EventArgs) Handles DeleteItemsToolStripMenuItem.Click
        Try
            ' Deletion is only marked here: every row of each selected entity is hidden in all
            ' scenarios, even if just one of its rows was selected, and entities already pending
            ' are not added twice. WriteTableToEntity skips the hidden rows and deletes the
            ' entities on OK.
            Dim NewEntitiesSelectedForDeletion As New List(Of EntityInModel)
            For Each xDataGridViewSelectedRow As DataGridViewRow In Me.DGVEditTable.SelectedRows
                Dim xEntity As EntityInModel = CType(xDataGridViewSelectedRow.Tag, EntityInScenario).ModelEntity
                If Not NewEntitiesSelectedForDeletion.Contains(xEntity) And Not Me.m_EntitiesSelectedForDeletion.Contains(xEntity) Then
                    NewEntitiesSelectedForDeletion.Add(xEntity)
                End If
            Next
            Me.m_EntitiesSelectedForDeletion.AddRange(NewEntitiesSelectedForDeletion)

            Me.DGVEditTable.ClearSelection()
            For Each xDataGridViewRow As DataGridViewRow In Me.DGVEditTable.Rows
                Dim xEntity As EntityInModel = CType(xDataGridViewRow.Tag, EntityInScenario).ModelEntity
                If NewEntitiesSelectedForDeletion.Contains(xEntity) Then
                    xDataGridViewRow.Visible = False
                End If
            Next

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Protected Shared Sub FillComboBoxCellWithSingleValue(ByVal ComboBoxCell As DataGridViewComboBoxCell, ByVal ValueToUse As String)
        ' The value is cleared before the items so the cell never holds a value missing from its
        ' list; the single item is then added and selected.
        ComboBoxCell.Value = Nothing
        ComboBoxCell.Items.Clear()
        ComboBoxCell.Items.Add(ValueToUse)
        ComboBoxCell.Value = ValueToUse
    End Sub


    Public Overloads Sub Dispose() Implements ITableEditForm.Dispose
        ' Removes the handlers added in the constructor and the toolbar button handlers, then
        ' disposes the base. This Overloads method runs only when called through this type or
        ' ITableEditForm; a call through IDisposable reaches the base Dispose directly.
        RemoveHandler CopyToolStripMenuItem.Click, AddressOf m_dgvEditTable.CopyToolStripMenuItem_Click
        RemoveHandler PasteToolStripMenuItem.Click, AddressOf m_dgvEditTable.PasteToolStripMenuItem_Click
        RemoveHandler FillDownToolStripMenuItem.Click, AddressOf m_dgvEditTable.FillDownToolStripMenuItem_Click
        RemoveHandler EnterValueToolStripMenuItem.Click, AddressOf m_dgvEditTable.FillMultipleCellsWithValueToolStripMenuItem_Click
        For Each xJumpToColumn As ToolStripButton In Me.ToolStrip1.Items
            RemoveHandler xJumpToColumn.Click, AddressOf JumpToColumn
        Next
        MyBase.Dispose()
    End Sub

    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements ITableEditForm.ShowDialog
        ' Forwards to the base dialog so callers holding ITableEditForm can show this form
        ' modally.
        Return MyBase.ShowDialog(owner)
    End Function
End Class
