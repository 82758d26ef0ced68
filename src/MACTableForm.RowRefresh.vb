' Keeps the three approval grids (wells, nodes and modifications) in step with the model, where
' each row's Tag holds the model entity it shows. RefreshTableRows does a full pass: it removes
' rows whose entity is deleted, appends rows for entities the grid lacks, refreshes every row's
' details and then updates the summary table. Per-row refresh picks a well, node or modification
' routine by grid name, and each routine rewrites that row's cell values, cell tags, font, back
' colour and header tooltip from the entity. Reserves and cums at start for well rows can be
' skipped in the full pass and filled later on a background thread. A lock and an in-progress flag
' stop a second background pass from starting while one is running.
Imports System.Threading

Partial Friend Class MACTableForm
    Inherits ModelViewControl

    ''' <summary>
    ''' Count of scenarios looped over for node well counts and modification dates. It indexes the
    ''' per-scenario column arrays, so each of those arrays needs at least this many entries, in the
    ''' same order as ParentModel.Scenarios.
    ''' </summary>
    Private m_NumberOfRunScenarios As Integer
    ''' <summary>
    ''' Set under the lock when a background reserves-and-cums pass starts, and cleared when that
    ''' pass ends, whether it succeeds or fails; a start that finds it set exits at once.
    ''' </summary>
    Private m_RefreshOfReservesAndCumsInProgress As Boolean
    ''' <summary>
    ''' Guards the test-and-set of the in-progress flag, so two threads starting together cannot
    ''' both get past the check.
    ''' </summary>
    Private ReadOnly m_RefreshOfReservesAndCumsLock As New Object
    Private m_FieldClm As DataGridViewColumn
    Private m_ReservoirClm As DataGridViewColumn
    Private m_W_NodeClm As DataGridViewColumn
    Private m_WellClm As DataGridViewColumn
    Private m_W_ActivityGpClm As DataGridViewColumn
    Private m_W_ProjectGroupClm As DataGridViewColumn
    Private m_W_ProjectClm As DataGridViewColumn
    Private m_W_RemarksClm As DataGridViewColumn
    Private m_N_NetworkClm As DataGridViewColumn
    Private m_N_ParentNodeClm As DataGridViewColumn
    Private m_N_StepParentClm As DataGridViewColumn
    Private m_N_NodeClm As DataGridViewColumn
    ''' <summary>
    ''' Per-scenario columns: entry i is the column for ParentModel.Scenarios(i).
    ''' </summary>
    Private m_N_EnabledWellsClms() As DataGridViewColumn
    Private m_N_TotalWellsClms() As DataGridViewColumn
    Private m_M_TypeClm As DataGridViewColumn
    Private m_M_ModificationClm As DataGridViewColumn
    Private m_M_EntityAffectedClm As DataGridViewColumn
    Private m_M_ActivityGpClm As DataGridViewColumn
    Private m_M_ProjectClm As DataGridViewColumn
    Private m_M_ProjectGpClm As DataGridViewColumn
    Private m_M_RemarksClm As DataGridViewColumn
    ''' <summary>
    ''' Per-scenario date columns; implementation dates are filled only for Curb modifications and
    ''' emptied for every other type.
    ''' </summary>
    Private m_M_ImplementationDate() As DataGridViewColumn
    Private m_M_TerminationDate() As DataGridViewColumn
    Private m_N_RemarksClm As DataGridViewColumn
    Private m_HistGasRateClm As DataGridViewColumn
    Private m_OilRemainingClms() As DataGridViewColumn
    Private m_GasRemainingClms() As DataGridViewColumn
    Private m_StartingOilRateClms() As DataGridViewColumn
    Private m_StartingGasRateClms() As DataGridViewColumn
    Private m_StartDateClms() As DataGridViewColumn
    Private m_AutofitClms() As DataGridViewColumn
    Private WellsDGVInfo, NodesDGVInfo, ModificationsDGVInfo As DGVInfo
    ' Set by edits; the refresh runs when the user action completes.
    Private m_RefreshRequired, m_FullRefreshRequired As Boolean
    Private Const KChooseFromListOption As String = "Choose from list..."

    Private m_SuspendRefresh As Boolean

    ''' <summary>
    ''' Any exception is wrapped in a FUTUREException carrying curErrorMessage, which is updated
    ''' before each stage so the message names the stage that failed.
    ''' </summary>
    Friend Sub RefreshTableRows(DGVToRefresh As EvvezoDataGridView)

        Dim curErrorMessage As String
        ' For example, an entity type string of "Well" gives the prefix "Wells Table: ".
        Dim tablePrefix As String = GetDGVInfo(DGVToRefresh).EntityTypeAsString & "s Table: "

        Try

            If SuspendRefresh OrElse ParentModel.IsClosing OrElse ParentModel.UseGUIs = False Then Return
            Dim EntitiesToAdd As New List(Of EntityInModel)

            curErrorMessage = tablePrefix & "Errors encountered while removing deleted items."
            ' The index only advances past rows that are kept, because RemoveAt shifts the next
            ' row into the current index. Example: rows A (deleted), B (deleted), C: index 0
            ' removes A, then B, then keeps C, moves to 1, which equals the new RowCount of 1, and
            ' the loop stops.
            Dim iCurRow As Integer = 0
            Dim NumberRemoved As Integer = 0
            While iCurRow <> DGVToRefresh.RowCount
                If CType(DGVToRefresh.Rows(iCurRow).Tag, EntityInModel).IsDeleted() Then
                    DGVToRefresh.Rows.RemoveAt(iCurRow)
                    NumberRemoved += 1
                Else
                    iCurRow += 1
                End If
            End While

            ' Only the row count is compared with the model's entity count; when they match, no
            ' scan for missing entities is made.
            If DGVToRefresh.RowCount < GetEntityCountInModel(DGVToRefresh) Then
                curErrorMessage = tablePrefix & "Errors encountered while adding items."
                Dim EntitiesAlreadyInTable As New List(Of EntityInModel)
                For iCurRow = 0 To DGVToRefresh.RowCount - 1
                    EntitiesAlreadyInTable.Add(CType(DGVToRefresh.Rows(iCurRow).Tag, EntityInModel))
                Next
                For Each aEntity As EntityInModel In GetEntitiesInModel(DGVToRefresh)
                    ' Contains does a linear search, so this step costs roughly rows times
                    ' entities.
                    If EntitiesAlreadyInTable.Contains(aEntity) = False Then EntitiesToAdd.Add(aEntity)
                Next
                ' New rows get only their Tag here; the loop below fills their cells.
                AddEntitiesToTable(EntitiesToAdd, DGVToRefresh)
            End If

            ' True skips reserves and cums at start for well rows;
            ' RefreshRowReservesAndCumsAtStart fills them separately, for example through the
            ' background pass.
            For iCurRow = 0 To DGVToRefresh.RowCount - 1
                curErrorMessage = tablePrefix & "Error encountered while refreshing details for row " & iCurRow.ToString & "."
                RefreshRowDetails(iCurRow, DGVToRefresh, True)
            Next

            curErrorMessage = tablePrefix & "Error encountered while updating Summary Table."
            ' Runs last so the summary sees the final set of rows.
            UpdateSummaryTable(DGVToRefresh)

        Catch ex As Exception

            Dim theVBEx As New FUTUREException(curErrorMessage, ex)
            Throw theVBEx

        End Try

    End Sub

    ''' <summary>
    ''' Adds one row, tags it with the entity and fills its cells, including reserves and cums for
    ''' wells. Errors are reported through Utilities.ErrorsFromGUI, not thrown. The Finally returns
    ''' newRowIndex even after an error.
    ''' </summary>
    Private Function AddEntityToTable(entityToAdd As EntityInModel, DGVToAddTo As EvvezoDataGridView) As Integer

        ' Returns with index of the row the entity has been added to.

        Dim newRowIndex As Integer

        Try

            With DGVToAddTo.Rows
                newRowIndex = .Add()
                .Item(newRowIndex).Tag = entityToAdd
                RefreshRowDetails(newRowIndex, DGVToAddTo)
            End With

        Catch ex As Exception

            Dim CurErrMsg As String

            If entityToAdd Is Nothing = False Then
                CurErrMsg = "Error encountered when adding '" & entityToAdd.Name & "' to Approval Manager Window."
            Else
                CurErrMsg = "Error encountered when adding null Entity to Approval Manager Window. Please contact Product Support - tel +44 20 7946 0958 or email support@vendor.example. "
            End If

            ' Reported to the user and swallowed; the caller still gets a row index.
            Utilities.ErrorsFromGUI(True, ex, CurErrMsg, Nothing)

        Finally

            AddEntityToTable = newRowIndex

        End Try

    End Function

    ''' <summary>
    ''' Adds the rows in one batch by copying row 0, so the grid needs a row to copy. If the grid is
    ''' empty, the first entity is added singly to make that template row and the rest are copied
    ''' after it. Copied rows get only a Tag and their own style; their cells still hold row 0's
    ''' contents until a refresh. RefreshTableRows refreshes every row afterwards. Example: empty
    ''' grid, 3 entities: the first becomes row 0 and 2 copies land at rows 1 and 2.
    ''' </summary>
    Private Sub AddEntitiesToTable(entitiesToAdd As List(Of EntityInModel), DGVToAddTo As EvvezoDataGridView)

        Try

            If entitiesToAdd.Count = 0 Then Exit Sub

            Dim addedEntity As EntityInModel
            With DGVToAddTo.Rows
                Dim remainder As List(Of EntityInModel)
                Dim iCurRow As Integer
                If .Count = 0 Then
                    AddEntityToTable(entitiesToAdd(0), DGVToAddTo)
                    remainder = New List(Of EntityInModel)
                    For iCurRow = 1 To entitiesToAdd.Count - 1
                        remainder.Add(entitiesToAdd(iCurRow))
                    Next
                Else
                    ' remainder refers to the caller's list, which is only read here.
                    remainder = entitiesToAdd
                End If
                If remainder.Count = 0 Then Exit Sub
                ' The count before copying is where the copies begin. Example: 5 rows and 3
                ' entities give copies at rows 5, 6 and 7.
                Dim firstNewRow As Integer = .Count
                .AddCopies(0, remainder.Count)
                For iCurRow = 0 To remainder.Count - 1
                    addedEntity = remainder(iCurRow)
                    .Item(firstNewRow + iCurRow).Tag = addedEntity
                    ' Mono's copies share row 0's style, so each gets its own for its approval colour.
                    .Item(firstNewRow + iCurRow).DefaultCellStyle = New DataGridViewCellStyle(.Item(0).DefaultCellStyle)
                Next
            End With

        Catch ex As Exception

            ' Reported with an empty message and swallowed.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns at once; the pass runs on a new thread named after the model.
    ''' </summary>
    Friend Sub RefreshAllRowsReservesAndCumsAtStart_Async()

        Dim refreshThread As New Thread(AddressOf RefreshAllRowsReservesAndCumsAtStart) With {.Name = "Refreshing WAM table for run " & ParentModel.Name}
        refreshThread.Start()

    End Sub

    ''' <summary>
    ''' Background pass that refreshes reserves and cums at start for every well row. The rows are
    ''' copied into an array first, so rows added or removed during the pass do not change what is
    ''' visited. One failing row is skipped so the rest still refresh. Afterwards the model's
    ''' database closes its main connection if this is not the main thread.
    ''' </summary>
    Private Sub RefreshAllRowsReservesAndCumsAtStart()

        Try

            ' Test and set happen together under the lock; a pass already running makes this call
            ' exit without doing anything.
            SyncLock m_RefreshOfReservesAndCumsLock
                If m_RefreshOfReservesAndCumsInProgress Then Exit Sub

                m_RefreshOfReservesAndCumsInProgress = True
            End SyncLock

            Dim lastRow As Integer = WellsDGV.Rows.Count - 1
            ' The array has lastRow + 1 slots; an empty grid gives lastRow = -1, an empty array
            ' and no loop iterations.
            Dim rowsToRefresh(lastRow) As DataGridViewRow
            WellsDGV.Rows.CopyTo(rowsToRefresh, 0)

            For iRow As Integer = 0 To lastRow
                Try
                    RefreshRowReservesAndCumsAtStart(rowsToRefresh(iRow))
                Catch ex As Exception
                End Try
            Next

            ' ?. keeps this step from failing when ParentModel is Nothing.
            If ParentModel?.Database IsNot Nothing Then ParentModel.Database.CloseMainConnectionIfNotMainThread()

            m_RefreshOfReservesAndCumsInProgress = False

        Catch ex As Exception

            ' Cleared here as well, so a failed pass does not block later ones.
            m_RefreshOfReservesAndCumsInProgress = False

        End Try

    End Sub

    ''' <summary>
    ''' Finds the row whose Tag is this exact object (reference identity), refreshes only the first
    ''' match with reserves and cums included, and does nothing if no row matches.
    ''' </summary>
    Private Sub RefreshRowDetails(ForEntity As EntityInModel, dgvToRefresh As EvvezoDataGridView)

        For Each curRow As DataGridViewRow In dgvToRefresh.Rows
            If curRow.Tag Is ForEntity Then
                RefreshRowDetails(curRow.Index, dgvToRefresh)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Exits without doing anything when refresh is suspended, the model is closing, GUIs are off
    ''' or the index is out of range. A row with no entity throws. The routine is chosen by
    ''' comparing grid names, so a grid matching none of the three names is only repainted.
    ''' </summary>
    Private Sub RefreshRowDetails(iRow As Integer, dGVToRefresh As EvvezoDataGridView, Optional OmitReservesAndCumsAtStart As Boolean = False)

        If SuspendRefresh Then Exit Sub

        If ParentModel.IsClosing Then Exit Sub

        If ParentModel.UseGUIs = False Then Exit Sub

        If iRow < 0 OrElse iRow >= dGVToRefresh.RowCount Then Exit Sub

        If CType(dGVToRefresh.Rows(iRow).Tag, EntityInModel) Is Nothing Then Throw New FUTUREException("Entity is missing in row " & iRow.ToString & " of " & dGVToRefresh.Name & ".")
        Select Case dGVToRefresh.Name
            Case WellsDGV.Name
                RefreshWellRowDetails(iRow, OmitReservesAndCumsAtStart)
            Case NodesDGV.Name
                RefreshNodeRowDetails(iRow)
            Case ModificationsDGV.Name
                RefreshModificationRowDetails(iRow)
        End Select
        ' Mono does not repaint a row when its default style changes, so the row's new colour and font are painted here.
        dGVToRefresh.InvalidateRow(iRow)

    End Sub

    ''' <summary>
    ''' A well with no reservoir or parent node gets the AppWorkspace back colour and nothing else
    ''' is updated. Otherwise the font, category cells, named-entity cells, remarks, approval colour
    ''' and tooltip are rewritten from the well.
    ''' </summary>
    Private Sub RefreshWellRowDetails(iRow As Integer, OmitReservesAndCumsAtStart As Boolean)


        Dim aWell As Well = CType(WellsDGV.Rows(iRow).Tag, Well)
        Dim resOfWell As Reservoir = aWell.ParentReservoir
        Dim parentNode As Node = aWell.ParentNode

        If resOfWell Is Nothing OrElse parentNode Is Nothing Then
            WellsDGV.Rows(iRow).DefaultCellStyle.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.AppWorkspace)
            Exit Sub
        End If

        With WellsDGV.Rows(iRow)
            ' The font is reset on every refresh, so unticking a box removes a font applied
            ' earlier. Nothing means the row uses the grid's default font.
            If DisplayWellsStrikeOutCheckBox.Checked Then
                If aWell.CollectiveStatus = CollectiveNodeStates.AllDisabled Then
                    .DefaultCellStyle.Font = StrikeOutFont
                Else
                    .DefaultCellStyle.Font = Nothing
                End If
            Else
                .DefaultCellStyle.Font = Nothing
            End If

            If DisplayWellsItalicsCheckBox.Checked Then
                If aWell.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection OrElse aWell.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    ' A font already set here can only be the strike-out font, so both styles
                    ' combine. Example: an all-disabled gas injection well with both boxes ticked
                    ' ends with ItalicStrikeOutFont.
                    If .DefaultCellStyle.Font Is Nothing Then
                        .DefaultCellStyle.Font = ItalicsFont
                    Else
                        .DefaultCellStyle.Font = ItalicStrikeOutFont
                    End If
                End If
            End If

            ' Only categorisations that have a column in this grid are filled. Wells use a direct
            ' or inherited category, and an empty cell has a Nothing Tag.
            For Each aCategorisation As Categorisation In ParentModel.Categorisations
                If aCategorisation.ColumnInWellApprovalManager Is Nothing = False Then
                    Dim aCategory As Category = aWell.GetDirectOrInheritedCategory(aCategorisation)
                    With .Cells(aCategorisation.ColumnInWellApprovalManager.Index)
                        If aCategory Is Nothing Then
                            .Value = ""
                            .Tag = Nothing
                        Else
                            .Value = aCategory.Name
                            .Tag = aCategory
                        End If
                    End With
                End If
            Next

            ' The cell Tag holds the object shown. When it is the same object, Value is written
            ' only if the name changed; when it differs, both are set. A Nothing field gives empty
            ' text.
            With .Cells(m_FieldClm.Index)
                If .Tag Is resOfWell.HCField Then
                    If resOfWell.HCField Is Nothing = False Then
                        If CStr(.Value) <> resOfWell.HCField.Name Then .Value = resOfWell.HCField.Name
                    Else
                        If CStr(.Value) <> "" Then .Value = ""
                    End If
                Else
                    .Tag = resOfWell.HCField
                    If resOfWell.HCField Is Nothing = False Then
                        .Value = resOfWell.HCField.Name
                    Else
                        .Value = ""
                    End If
                End If
            End With

            With .Cells(m_ReservoirClm.Index)
                If .Tag Is resOfWell Then
                    If CStr(.Value) <> resOfWell.Name Then .Value = resOfWell.Name
                Else
                    .Tag = resOfWell
                    .Value = resOfWell.Name
                End If
            End With

            With .Cells(m_W_NodeClm.Index)
                If .Tag Is parentNode Then
                    If CStr(.Value) <> parentNode.Name Then .Value = parentNode.Name
                Else
                    .Tag = parentNode
                    .Value = parentNode.Name
                End If
            End With

            With .Cells(m_WellClm.Index)
                If .Tag Is aWell Then
                    If CStr(.Value) <> aWell.Name Then .Value = aWell.Name
                Else
                    .Tag = aWell
                    .Value = aWell.Name
                End If
            End With

            ' Activity group and project are rewritten on every refresh, both Tag and Value.
            With .Cells(m_W_ActivityGpClm.Index)
                .Tag = aWell.ActivityGroup
                If aWell.ActivityGroup Is Nothing Then
                    .Value = ""
                Else
                    .Value = aWell.ActivityGroup.Name
                End If
            End With

            With .Cells(m_W_ProjectClm.Index)
                .Tag = aWell.Project
                If aWell.Project Is Nothing Then
                    .Value = ""
                Else
                    .Value = aWell.Project.Name
                End If
            End With

            ' The project group column is maintained only when the model uses project groups;
            ' otherwise it is left untouched.
            If ParentModel.UseProjectGroups = True Then
                With .Cells(m_W_ProjectGroupClm.Index)
                    If aWell.ProjectGroupResultant Is Nothing Then
                        If .Tag Is Nothing = False Then .Tag = Nothing
                        If Not CStr(.Value) = "" Then .Value = ""
                    Else
                        Dim pjGp As ProjectGroup = aWell.ProjectGroupResultant
                        If .Tag Is pjGp Then
                            If CStr(.Value) <> pjGp.Name Then .Value = pjGp.Name
                        Else
                            .Tag = pjGp
                            .Value = pjGp.Name
                        End If
                    End If
                End With
            End If

            ' Skipped when the caller asked for it, as RefreshTableRows does.
            If OmitReservesAndCumsAtStart = False Then RefreshRowReservesAndCumsAtStart(WellsDGV.Rows(iRow))

            Dim newValueS As String = aWell.RemarksAsSingleLineString
            .Cells(m_W_RemarksClm.Index).Value = newValueS

            ' The colour is compared first so it is only assigned when it changes.
            If .DefaultCellStyle.BackColor <> aWell.ApprovalColor Then .DefaultCellStyle.BackColor = aWell.ApprovalColor

            .HeaderCell.ToolTipText = aWell.ApprovalDetailsText

        End With

    End Sub

    ''' <summary>
    ''' Follows the same steps as the well routine. A node with no parent network is greyed and left
    ''' otherwise untouched, and categories come from GetCategory on the node alone.
    ''' </summary>
    Private Sub RefreshNodeRowDetails(iRow As Integer)

        Dim aNode As Node = CType(NodesDGV.Rows(iRow).Tag, Node)

        If aNode.ParentNetwork Is Nothing Then
            NodesDGV.Rows(iRow).DefaultCellStyle.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.AppWorkspace)
            Exit Sub
        End If

        With NodesDGV.Rows(iRow)

            If DisplayNodesStrikeOutCheckBox.Checked Then
                If aNode.CollectiveStatus = CollectiveNodeStates.AllDisabled Then
                    .DefaultCellStyle.Font = StrikeOutFont
                Else
                    .DefaultCellStyle.Font = Nothing
                End If
            Else
                .DefaultCellStyle.Font = Nothing
            End If

            If DisplayNodesItalicsCheckBox.Checked Then
                If aNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection OrElse aNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    If .DefaultCellStyle.Font Is Nothing Then
                        .DefaultCellStyle.Font = ItalicsFont
                    Else
                        .DefaultCellStyle.Font = ItalicStrikeOutFont
                    End If
                End If
            End If

            For Each aCategorisation As Categorisation In ParentModel.Categorisations
                If aCategorisation.ColumnInNodeApprovalManager Is Nothing = False Then
                    Dim aCategory As Category = aNode.GetCategory(aCategorisation)
                    With .Cells(aCategorisation.ColumnInNodeApprovalManager.Index)
                        If aCategory Is Nothing Then
                            .Value = ""
                            .Tag = Nothing
                        Else
                            .Value = aCategory.Name
                            .Tag = aCategory
                        End If
                    End With
                End If
            Next

            With .Cells(m_N_NetworkClm.Index)
                If .Tag Is aNode.ParentNetwork Then
                    If aNode.ParentNetwork.Name.Equals(CStr(.Value)) = False Then .Value = aNode.ParentNetwork.Name
                Else
                    .Tag = aNode.ParentNetwork
                    .Value = aNode.ParentNetwork.Name
                End If
            End With


            With .Cells(m_N_ParentNodeClm.Index)
                ' A head node's parent cell is tagged with the node itself. The text always comes
                ' from ParentNodeAsString.
                If aNode.IsHeadNode Then
                    .Tag = aNode
                Else
                    .Tag = aNode.ParentNode
                End If
                .Value = aNode.ParentNodeAsString
            End With

            ' Step Parent Node

            With .Cells(m_N_StepParentClm.Index)
                If .Tag Is aNode.StepParentNode Then
                    If aNode.StepParentNodeAsString.Equals(CStr(.Value)) = False Then .Value = aNode.StepParentNodeAsString
                Else
                    .Tag = aNode.StepParentNode
                    .Value = aNode.StepParentNodeAsString
                End If
            End With

            ' Node

            With .Cells(m_N_NodeClm.Index)
                If .Tag Is aNode Then
                    If aNode.Name.Equals(CStr(.Value)) = False Then .Value = aNode.Name
                Else
                    .Tag = aNode
                    .Value = aNode.Name
                End If
            End With


            Dim curNodeProp As NodeProperties

            ' Indexing the node by a scenario gives its per-scenario properties, from which the
            ' enabled and total well counts are shown for each scenario.
            For iScenario As Integer = 0 To m_NumberOfRunScenarios - 1
                curNodeProp = CType(aNode(ParentModel.Scenarios(iScenario)), NodeProperties)
                .Cells(m_N_EnabledWellsClms(iScenario).Index).Value = curNodeProp.EnabledWellCount
                .Cells(m_N_TotalWellsClms(iScenario).Index).Value = curNodeProp.TotalWellCount
            Next

            Dim newValueS As String = aNode.RemarksAsSingleLineString
            ' Remarks go into the row's last cell, so the node grid's remarks column must remain
            ' its last column.
            If newValueS.Equals(CStr(.Cells(.Cells.Count - 1).Value)) = False Then .Cells(.Cells.Count - 1).Value = newValueS

            If .DefaultCellStyle.BackColor.Equals(aNode.ApprovalColor) = False Then .DefaultCellStyle.BackColor = aNode.ApprovalColor

            .HeaderCell.ToolTipText = aNode.ApprovalDetailsText

        End With

    End Sub

    ''' <summary>
    ''' Unlike wells and nodes, there is no greyed case; EntityActedOn must be set, since its Name
    ''' is read in both branches.
    ''' </summary>
    Private Sub RefreshModificationRowDetails(iRow As Integer)

        Dim aMod As Modification = CType(ModificationsDGV.Rows(iRow).Tag, Modification)

        With ModificationsDGV.Rows(iRow)

            ' Modification Type

            Dim newValueS As String = aMod.GetType.Name

            With .Cells(m_M_TypeClm.Index)
                If newValueS.Equals(CStr(.Value)) = False Then .Value = newValueS
            End With

            ' Modification Description

            With .Cells(m_M_ModificationClm.Index)
                If .Tag Is aMod Then
                    If aMod.Name.Equals(CStr(.Value)) = False Then .Value = aMod.Name
                Else
                    .Tag = aMod
                    .Value = aMod.Name
                End If
            End With

            ' Entity affected

            With .Cells(m_M_EntityAffectedClm.Index)
                If .Tag Is aMod.EntityActedOn Then
                    If aMod.EntityActedOn.Name.Equals(CStr(.Value)) = False Then .Value = aMod.EntityActedOn.Name
                Else
                    .Tag = aMod.EntityActedOn
                    .Value = aMod.EntityActedOn.Name
                End If
            End With

            ' Activity Group

            With .Cells(m_M_ActivityGpClm.Index)
                .Tag = aMod.ActivityGroup
                If aMod.ActivityGroup Is Nothing Then
                    .Value = ""
                Else
                    .Value = aMod.ActivityGroup.Name
                End If
            End With

            ' Project

            With .Cells(m_M_ProjectClm.Index)
                ' ProjectAsString gives the text for the project, including when the project is
                ' Nothing.
                If .Tag Is aMod.Project Then
                    If aMod.ProjectAsString.Equals(CStr(.Value)) = False Then .Value = aMod.ProjectAsString
                Else
                    .Tag = aMod.Project
                    .Value = aMod.ProjectAsString
                End If
            End With

            ' Project Group

            If ParentModel.UseProjectGroups = True Then
                With .Cells(m_M_ProjectGpClm.Index)
                    Dim aPGp As ProjectGroup = aMod.ProjectGroupResultant
                    If .Tag Is aPGp Then
                        If aMod.ProjectGroupResultantAsString.Equals(CStr(.Value)) = False Then .Value = aMod.ProjectGroupResultantAsString
                    Else
                        .Tag = aPGp
                        .Value = aMod.ProjectGroupResultantAsString
                    End If
                End With
            End If

            Dim curAct As ModificationProperties

            For iScenario As Integer = 0 To m_NumberOfRunScenarios - 1
                curAct = CType(aMod(ParentModel.Scenarios(iScenario)), ModificationProperties)
                Dim aCell As DataGridViewCell = .Cells(m_M_ImplementationDate(iScenario).Index)
                Dim bCell As DataGridViewCell = .Cells(m_M_TerminationDate(iScenario).Index)
                ' An exact type test, so a subclass of Curb takes the other branch. CDate of an
                ' empty cell gives the default Date, so an empty cell is rewritten unless the
                ' property holds that default.
                If aMod.GetType = GetType(Curb) Then
                    Dim curCurb As CurbProperties = CType(curAct, CurbProperties)
                    ' Reads as "if not equal": the date is written only when it differs from the
                    ' cell.
                    If CDate(aCell.Value) = curCurb.ImplementationDate = False Then aCell.Value = curCurb.ImplementationDate
                    If CDate(bCell.Value) = curCurb.TerminationDate = False Then bCell.Value = curCurb.TerminationDate
                Else
                    If aCell.Value Is Nothing = False Then aCell.Value = Nothing
                    If CDate(bCell.Value) = curAct.TerminationDate = False Then bCell.Value = curAct.TerminationDate
                End If
            Next

            newValueS = aMod.RemarksAsSingleLineString
            With .Cells(m_M_RemarksClm.Index)
                ' Same pattern: remarks are written only when the text differs.
                If CStr(.Value) = newValueS = False Then .Value = newValueS
            End With

            If .DefaultCellStyle.BackColor <> aMod.ApprovalColor Then .DefaultCellStyle.BackColor = aMod.ApprovalColor

            .HeaderCell.ToolTipText = aMod.ApprovalDetailsText

        End With

    End Sub

End Class
