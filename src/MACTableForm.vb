' Keeps three approval grids (wells, nodes and modifications) in step with a model by rebuilding
' them when the model raises events. UserActionCompleted reads two flags set through
' SetRefreshRequired and SetFullRefreshRequired, while ApprovalsFullRefreshNeeded always rebuilds
' all three grids. A full rebuild of one grid clears it and recreates its summary, columns, rows
' and unit headers. It then reapplies the filters, the sort and the current cell that were
' captured beforehand. SuspendRefresh gates every full rebuild, and clearing it triggers one at
' once; several helpers map a grid, by reference identity, to its filter, info, entity count or
' entity list.
Imports System.ComponentModel

Partial Class MACTableForm
    Inherits ModelViewControl

    Friend WithEvents NodesLegendPanel As System.Windows.Forms.Panel
    Friend WithEvents dgvLegendForNodes As FUTURE.EvvezoDataGridView
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FlowLayoutPanel5 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents DisplayNodesStrikeOutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StrikeOutNodesLabel As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel6 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents DisplayNodesItalicsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ItalicsNodesLabel As System.Windows.Forms.Label
    Friend WithEvents dgvWellApproval As FUTURE.EvvezoDataGridView
    Friend WithEvents clmLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WellApprovalLabel As System.Windows.Forms.Label
    Friend WithEvents dgvNodeApproval As FUTURE.EvvezoDataGridView
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NodeApprovalLabel As System.Windows.Forms.Label
    Friend WithEvents ModificationsSplitPanel As FUTURE.EvvezoCollapsibleSplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dgvLegendForModifications As FUTURE.EvvezoDataGridView
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvModificationApproval As FUTURE.EvvezoDataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModificationApprovalLabel As System.Windows.Forms.Label

#Region "Properties"

    ''' <summary>
    ''' Passing False does more than store the flag: through the SuspendRefresh setter it
    ''' immediately runs a full rebuild of all three grids.
    ''' </summary>
    Friend Overrides Sub UpdateGUIRefreshState(newValue As Boolean)
        SuspendRefresh = newValue
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can bind the model's
    ''' UserActionCompleted and ApprovalsFullRefreshNeeded events to this form.
    ''' </summary>
    Private WithEvents m_Model As Model

    ''' <summary>
    ''' Acts as a gate: while True, FullTableRefresh(grid) exits at its first check, so model events
    ''' change nothing in the grids.
    ''' </summary>
    Private Property SuspendRefresh As Boolean
        Get
            Return m_SuspendRefresh
        End Get
        Set(value As Boolean)
            m_SuspendRefresh = value
            ' Assigning False forces a full rebuild even when the flag was already False;
            ' assigning True only suppresses later rebuilds and does not redraw anything.
            If Not m_SuspendRefresh Then
                FullTableRefresh()
            End If
        End Set
    End Property

#End Region 'Properties

#Region "Events and Supporting Methods"

    Private Sub MACTableForm_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Try
            ' Setting the property rather than the field matters here, because the setter is what
            ' launches FullTableRefresh.
            If CInt(e.KeyCode) = 116 Then 'F5
                SuspendRefresh = False
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region 'Events and Supporting Methods

#Region "Constructors"

    Private Sub frmMACTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

#End Region 'Constructors

#Region "Clear"

    Public Sub ClearTables()

        ClearTables(WellsDGV)
        ClearTables(NodesDGV)
        ClearTables(ModificationsDGV)

    End Sub

    ''' <summary>
    ''' ColumnCount = 0 removes every column and, with them, all rows, so the grid is empty before
    ''' CreateColumns and RefreshTableRows fill it again.
    ''' </summary>
    Public Sub ClearTables(DGVToRefresh As EvvezoDataGridView)

        DGVToRefresh.ColumnCount = 0
        DGVToRefresh.RowCount = 0

        If DGVToRefresh Is WellsDGV Then
            dgvWellSummary.ColumnCount = 1 'to stop Autosize=True from expanding this column out of control
            dgvWellSummary.RowCount = 0            'Empty
        End If

    End Sub

#End Region 'Clear

#Region "Approval Table Info Getters"

    ''' <summary>
    ''' Has a side effect: when no tab is selected, it selects the wells tab before choosing, so
    ''' callers always get a grid back unless an unexpected tab is active.
    ''' </summary>
    Public Function GetActiveDGV() As EvvezoDataGridView
        Dim SelectedTab = TabControl1.SelectedTab
        If SelectedTab Is Nothing Then
            TabControl1.SelectedTab = WellsTabPage
            SelectedTab = WellsTabPage
        End If

        ' Return the active approval table such that we can perform actions on it
        ' regardless of whether this is for wells, nodes or modifications.
        If SelectedTab Is WellsTabPage Then
            Return WellsDGV
        ElseIf SelectedTab Is NodesTabPage Then
            Return NodesDGV
        ElseIf SelectedTab Is ModificationsTabPage Then
            Return ModificationsDGV
        Else
            Throw New FUTUREException("No valid Approval Table found. Please contact Evvezo - tel +00 000 000 0000 or email support@vendor.example. ")
        End If
    End Function

    ''' <summary>
    ''' Dispatches on object identity (Is), not on grid names, so only the three grid fields of this
    ''' form are accepted; any other grid throws.
    ''' </summary>
    Friend Function ApprovalFilterForMainDgv(Dgv As EvvezoDataGridView) As FilterForDgvOnProperty
        If Dgv Is WellsDGV Then
            Return WellApprovalFilter
        ElseIf Dgv Is NodesDGV Then
            Return NodeApprovalFilter
        ElseIf Dgv Is ModificationsDGV Then
            Return ModificationApprovalFilter
        Else
            Throw New ApplicationException("No valid Approval Filter found. Please contact Evvezo - tel +00 000 000 0000 or email support@vendor.example. ")
        End If
    End Function

    ''' <summary>
    ''' Unlike the other lookups, this one throws nothing for an unknown grid; the function simply
    ''' ends without a Return and yields Nothing.
    ''' </summary>
    Private Function GetDGVInfo(mainDGV As EvvezoDataGridView) As MACTableForm.DGVInfo

        If mainDGV Is WellsDGV Then
            Return WellsDGVInfo
        ElseIf mainDGV Is NodesDGV Then
            Return NodesDGVInfo
        ElseIf mainDGV Is ModificationsDGV Then
            Return ModificationsDGVInfo
        End If

    End Function

#End Region 'Approval Table Info Getters

#Region "Main Update to Approval Tables"

    ''' <summary>
    ''' Results: no parent model gives 1, a model whose Scenarios is Nothing gives 0, otherwise the
    ''' scenario count. A value of 0 makes FullTableRefresh exit before clearing anything.
    ''' </summary>
    Private Sub RefreshNumberOfRunScenarios()
        If ParentModel Is Nothing Then
            m_NumberOfRunScenarios = 1
        Else
            If ParentModel.Scenarios Is Nothing Then
                m_NumberOfRunScenarios = 0
            Else
                m_NumberOfRunScenarios = ParentModel.Scenarios.Count
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks a partial update, which the next UserActionCompleted event carries out.
    ''' </summary>
    Private Sub SetRefreshRequired()
        m_RefreshRequired = True
    End Sub

    ''' <summary>
    ''' Sets both flags, so the handler takes the full-rebuild branch even if a partial update was
    ''' also requested.
    ''' </summary>
    Private Sub SetFullRefreshRequired()
        m_FullRefreshRequired = True
        m_RefreshRequired = True
    End Sub

    ''' <summary>
    ''' Batches work until the model reports a completed user action, then performs at most one kind
    ''' of update: a full rebuild, or a partial one.
    ''' </summary>
    Private Sub m_ParentRun_GuiNeedsUpdating(sender As Object, e As FutureEventArgs) Handles m_Model.UserActionCompleted
        Try
            If m_FullRefreshRequired Then
                FullTableRefresh()
            ElseIf m_RefreshRequired Then
                ' The partial path refreshes rows in all three grids, but runs UpdateApprovalTable
                ' and ApplyFilters only on the grid of the selected tab.
                Dim ActiveDGV = GetActiveDGV()
                RefreshTableRows()
                UpdateApprovalTable(ActiveDGV)
                RefreshAllRowsReservesAndCumsAtStart_Async()
                ActiveDGV.ApplyFilters()
            End If

            ' Both flags are cleared only after a successful update; if an exception jumps to
            ' Catch, they stay set and the next event tries again.
            m_FullRefreshRequired = False
            m_RefreshRequired = False

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the flag-driven handler, this one rebuilds unconditionally, subject only to the
    ''' checks inside FullTableRefresh(grid).
    ''' </summary>
    Private Sub m_model_ApprovalsFullRefreshNeeded(sender As Object, e As FutureEventArgs) Handles m_Model.ApprovalsFullRefreshNeeded
        FullTableRefresh()
    End Sub

    ''' <summary>
    ''' Update the full approval table for each of the select groups of represented entities in the model.
    ''' </summary>
    ''' <remarks>
    ''' Restore any sorting or filtering prior to clearing DGVs.
    ''' </remarks>
    Friend Sub FullTableRefresh()
        ' The order matters: the reserves and cumulatives refresh starts only after the wells grid
        ' has been rebuilt, and before the nodes and modifications grids are rebuilt.
        FullTableRefresh(WellsDGV)
        RefreshAllRowsReservesAndCumsAtStart_Async()
        FullTableRefresh(NodesDGV)
        FullTableRefresh(ModificationsDGV)
    End Sub

    ''' <summary>
    ''' Generic call to update the full approval table for each of the type specific methods called from FullTableRefresh
    ''' above.  The generic method reduces the rebuilding of DGVs for the well, node and modification tab.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FullTableRefresh(DGVToRefresh As EvvezoDataGridView)
        Dim LayoutSuspended As Boolean = False
        Try
            ' Each call repeats this check, so a suspended refresh or a closing model makes the
            ' rebuild of all three grids a no-op.
            If SuspendRefresh OrElse ParentModel.IsClosing OrElse Not ParentModel.UseGUIs Then
                Exit Sub 'Exit here when reading in Model Files from the Interface
            End If

            ' The flag is raised for the whole rebuild, and the Finally block clears it on every
            ' exit path, including early exits and exceptions.
            m_initializing = True

            SuspendLayout()      'Stop listening to GUI layout changes
            ' This tracks whether layout is still suspended, so that Finally resumes it exactly
            ' once. That covers an early exit for zero scenarios and any exception thrown before
            ' the normal ResumeLayout.
            LayoutSuspended = True
            Dim SafeCursor = Cursors.WaitCursor
            Utilities.SetMicePointers(SafeCursor)

            'Get scroll and sorted columns
            Dim currentSortOrder = DGVToRefresh.SortOrder
            Dim colIndex As Integer

            ' Only the column's index is saved, because the columns themselves are recreated. For
            ' example, a descending sort on column 3 is applied again to whatever column now sits
            ' at index 3.
            If Not currentSortOrder = SortOrder.None Then
                colIndex = CType(DGVToRefresh.SortedColumn, DataGridViewColumn).Index
            End If
            Dim rowIndex, colIndexSel As Integer
            Dim IsCellActive As Boolean
            ' The row and column of the current cell are saved by position, so they point at
            ' whatever row now holds that index after the rebuild.
            If Not DGVToRefresh.CurrentCell Is Nothing Then
                rowIndex = DGVToRefresh.CurrentCell.RowIndex
                colIndexSel = DGVToRefresh.CurrentCell.ColumnIndex
                IsCellActive = True
            Else
                IsCellActive = False
            End If

            'Clear and update
            RefreshNumberOfRunScenarios()
            ' With no scenarios, the grid keeps its old content, and only the cursor is reset
            ' before leaving.
            If m_NumberOfRunScenarios = 0 Then
                SafeCursor = Cursors.Default
                Utilities.SetMicePointers(SafeCursor)
                Exit Sub
            End If

            ClearTables(DGVToRefresh)

            ' Add in the summary table
            CreateSummaryTable(DGVToRefresh)
            CreateColumns(DGVToRefresh)
            RefreshTableRows(DGVToRefresh)
            UpdateUnitLabels(DGVToRefresh)

            DGVToRefresh.ApplyFilters()

            ' The sort is reapplied after ApplyFilters, so the restored order covers the rows that
            ' remain visible under the filters.
            Select Case currentSortOrder
                Case SortOrder.Ascending
                    DGVToRefresh.Sort(DGVToRefresh.Columns(colIndex), System.ComponentModel.ListSortDirection.Ascending)

                Case SortOrder.Descending
                    DGVToRefresh.Sort(DGVToRefresh.Columns(colIndex), System.ComponentModel.ListSortDirection.Descending)

            End Select

            ' If old current cell is before last row of shortened DGV. Extra check needed
            ' under odd circumstances
            If IsCellActive Then
                ' If the grid now has fewer rows or columns than the saved position, Item throws
                ' and the exception is swallowed, leaving no restored selection.
                Try
                    DGVToRefresh.CurrentCell = DGVToRefresh.Item(colIndexSel, rowIndex)
                Catch ex As Exception
                    'IGNORE - will be invalid position
                End Try
            End If

            ResumeLayout()       'Resume listening to GUI layout changes
            LayoutSuspended = False

            ' Only columns with no automatic sizing (NotSet or None) receive the fixed default
            ' width; columns using any other auto-size mode keep their computed width.
            For Each col As DataGridViewColumn In DGVToRefresh.Columns
                If col.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet OrElse
                   col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None Then
                    col.Width = DEFAULT_COL_WIDTH
                End If
            Next

            ' These two steps run after ResumeLayout, so the header and summary adjustments see
            ' the final column widths.
            AdjustHeaderColumns(DGVToRefresh)
            UpdateSummaryTable(DGVToRefresh)
            SafeCursor = Cursors.Default
            Utilities.SetMicePointers(SafeCursor)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            If LayoutSuspended Then
                ResumeLayout()
            End If
            m_initializing = False
        End Try
    End Sub

    ''' <summary>
    ''' Only the wells grid has unit-dependent headers here; for the nodes and modifications grids
    ''' this method does nothing.
    ''' </summary>
    Public Sub UpdateUnitLabels(DGVToRefresh As EvvezoDataGridView)

        Dim Units = ParentModel.Units_Label 'cache

        ' Update column headers according to the current metric units being used.
        ' Updating column 3, 6 and final column of modifications DGVs
        If DGVToRefresh Is WellsDGV Then

            'Wells DGV
            WellsHeadersDGV.Columns("clmCumulatives").HeaderText = "Cumulative Production/Injection (" & Units.LiqVolume & ", " &
                                                          Units.GasVolume & ")"
            WellsHeadersDGV.Columns("clmHistoricalRates").HeaderText = "Last Historical Rates (" & Units.LiqRate & ", " &
                                                           Units.GasRate_k & " operating)"

            WellsHeadersDGV.Columns("clmOilReserves").HeaderText = "Oil Remaining (" & Units.LiqVolume & ")"
            WellsHeadersDGV.Columns("clmGasReserves").HeaderText = "Gas Remaining (" & Units.GasVolume & ")"

            WellsHeadersDGV.Columns("clmOilStartingRates").HeaderText = "Oil/InjWater Starting Rates (" & Units.LiqRate & " operating)"
            WellsHeadersDGV.Columns("clmGasStartingRates").HeaderText = "Gas/InjGas Starting Rates (" & Units.GasRate_k & " operating)"

            ' This expects the well summary grid to already hold at least five rows. Row 3 is not
            ' relabelled because its text carries no unit.
            dgvWellSummary.Rows(0).Cells(0).Value = "STOIIP/ Total GIIP (" & Units.LiqVolume & "/" & Units.GasVolume & ")"
            dgvWellSummary.Rows(1).Cells(0).Value = "Solution GIIP (" & Units.GasVolume & ")"
            dgvWellSummary.Rows(2).Cells(0).Value = "Cumulative Production (" & Units.LiqVolume & "/" & Units.GasVolume &
                ")"
            dgvWellSummary.Rows(4).Cells(0).Value = "Ultimate Recovery (" & Units.LiqVolume & "/" & Units.GasVolume & ")"

        End If
    End Sub

    ''' <summary>
    ''' Determine active DGV and update this table.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub RefreshTableRows()

        'Rather than implementing in the calling method create a generic subroutine
        'which calls these three methods, reducing the work adding the rows to the
        'individual DGVs
        RefreshTableRows(WellsDGV)
        RefreshTableRows(NodesDGV)
        RefreshTableRows(ModificationsDGV)

    End Sub

    ''' <summary>
    ''' Get count of wells, nodes or modifications for passed DGV.
    ''' </summary>
    ''' <param name="DGVToRefresh">Well/Node/Modification DGV to test.</param>
    ''' <returns>Can be zero rows if Scenario has no wells etc.</returns>
    Public Function GetEntityCountInModel(DGVToRefresh As EvvezoDataGridView) As Integer
        ' Same identity dispatch as GetEntitiesInModel below; keep the two in step so that the
        ' count matches the number of enumerated entities.
        If DGVToRefresh Is WellsDGV Then
            Return ParentModel.WellElements.Count
        ElseIf DGVToRefresh Is NodesDGV Then
            Return ParentModel.NonBaseNodes.Count
        ElseIf DGVToRefresh Is ModificationsDGV Then
            Return ParentModel.NumberOfModifications()
        Else
            Throw New ApplicationException("Unknown Approval Table. Please contact Evvezo - tel +00 000 000 0000 or email support@vendor.example. ")
        End If
    End Function

    ''' <summary>
    ''' For modifications, the list is built by GetAllModifications, whereas the count above comes
    ''' from NumberOfModifications.
    ''' </summary>
    Public Function GetEntitiesInModel(DGVToRefresh As EvvezoDataGridView) As IEnumerable(Of EntityInModel)
        If DGVToRefresh Is WellsDGV Then
            Return ParentModel.WellElements
        ElseIf DGVToRefresh Is NodesDGV Then
            Return ParentModel.NonBaseNodes
        ElseIf DGVToRefresh Is ModificationsDGV Then
            Return ParentModel.GetAllModifications
        Else
            Throw New ApplicationException("Unknown Approval Table. Please contact Evvezo - tel +00 000 000 0000 or email support@vendor.example. ")
        End If
    End Function

#End Region 'Main Update to Approval Tables

End Class
