' Drives the approval manager view over three grids: wells, nodes and modifications. The hosting
' constructor applies the saved user display settings and builds a DGVInfo bundle for each grid.
' It also gives all three grids one shared context menu, whose opening handler makes the selected
' well or node active in its parent network and enables items by grid, selection and approval
' status. The cell-painting handlers overlay coloured markers on node, well and scenario cells.
' The filter handlers configure column, approval-status or enabled-state filters and then call
' ApplyFilters on the active grid. Categorisation menu items are rebuilt on every menu opening and
' kept in a list so they can be cleared before the next rebuild and on Dispose.
Partial Friend Class MACTableForm
    Inherits FUTURE.ModelViewControl

    ''' <summary>
    ''' Starts True and is set False only after CreateApprovalFilters and InitializeDGVInfo have run
    ''' in the hosting constructor, so the checkbox changes made from user settings happen while the
    ''' form still counts as initialising.
    ''' </summary>
    Private m_initializing As Boolean = True
    ''' <summary>
    ''' Top-level categorisation items added to AssignToCategoryToolStripMenuItem during each menu
    ''' opening are recorded here. ClearCategorisationMenuItems is called on them before every
    ''' rebuild and again in Dispose.
    ''' </summary>
    Private m_CategorisationMenuItemsToClear As New List(Of ToolStripMenuItem)
    ''' <summary>
    ''' Derived from the form's font when the instance is created, assigned to the legend labels in
    ''' the default constructor, and disposed in Dispose together with the other two fonts.
    ''' </summary>
    Private ItalicsFont As New Font(Me.Font, FontStyle.Italic)
    Private StrikeOutFont As New Font(Me.Font, FontStyle.Strikeout)
    Private ItalicStrikeOutFont As New Font(Me.Font, FontStyle.Italic Or FontStyle.Strikeout)

    ''' <summary>
    ''' Only the first selected visible cell decides the active entity and type; the rest of the
    ''' selection matters only for the single-row, single-column and same-approval checks. Any
    ''' exception is reported through ErrorsFromGUI instead of stopping the menu from opening.
    ''' </summary>
    Friend Overrides Sub ViewSpecificContextMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Try
            Dim activeDGV As EvvezoDataGridView = GetActiveDGV()
            Dim isScopeActiveColumn As Boolean = activeDGV.IsSelectionSingleColumn
            Dim activeNode As Node = Nothing
            Dim dgvInfo As DGVInfo = GetDGVInfo(activeDGV)
            Dim selProperty As EntityInModel
            Dim cSelectedType As Type

            ' With no visible selection, selProperty, cSelectedType and activeNode stay Nothing.
            ' The approval block below checks selProperty before using it.
            If activeDGV.GetSelectedVisibleCellCount > 0 Then
                selProperty = CType(activeDGV.SelectedVisibleCells.Item(0).OwningRow.Tag, EntityInModel)
                ' The cell's own Tag takes precedence over the row's entity. A Node held by a cell
                ' becomes the active node, and the cell Tag's type drives the categorisation
                ' lookup; otherwise the row entity's type is used.
                If activeDGV.SelectedVisibleCells.Item(0).Tag IsNot Nothing Then
                    cSelectedType = activeDGV.SelectedVisibleCells.Item(0).Tag.GetType
                    If TypeOf activeDGV.SelectedVisibleCells.Item(0).Tag Is Node Then activeNode = CType(activeDGV.SelectedVisibleCells.Item(0).Tag, Node)
                Else
                    cSelectedType = selProperty.GetType
                End If

                If activeNode Is Nothing AndAlso TypeOf selProperty Is Node Then activeNode = selProperty

                ' Well is tested before the general Node case so that wells set ActiveWellElement
                ' while every other non-Nothing node sets ActiveNode. In both branches the parent
                ' network is made active first, because the element is then assigned on
                ' ParentModel.ActiveNetwork.
                If TypeOf activeNode Is Well Then
                    Dim selWell As Well = CType(activeNode, Well)
                    ParentModel.ActiveNetwork = selWell.ParentNetwork
                    ParentModel.ActiveNetwork.ActiveWellElement = selWell
                ElseIf TypeOf activeNode Is Node Then
                    Dim selnode As Node = CType(activeNode, Node)
                    ParentModel.ActiveNetwork = selnode.ParentNetwork
                    ParentModel.ActiveNetwork.ActiveNode = selnode
                End If

                Dim activeColumnIndex As Integer = activeDGV.SelectedVisibleCells.Item(0).ColumnIndex
            End If

            Dim isSingleSelection As Boolean = activeDGV.IsSelectionSingleRow

            'view parent network
            If isSingleSelection Then
                If (activeDGV Is WellsDGV) OrElse (activeDGV Is NodesDGV) Then
                    ViewParentNetworkToolStripMenuItem.Enabled = True
                Else
                    ViewParentNetworkToolStripMenuItem.Enabled = False
                End If
            Else
                ViewParentNetworkToolStripMenuItem.Enabled = False
            End If
            'assign to project
            If ParentModel.Projects.Count > 0 Then
                If (activeDGV Is WellsDGV OrElse activeDGV Is ModificationsDGV) Then
                    AssignToProjectToolStripMenuItem.Enabled = True
                    If activeDGV.IsSelectionSingleRow Then
                        AssignToProjectToolStripMenuItem.Text = "Assign '" & GetSelectedEntities.First.Name & "' To Project"
                    Else
                        AssignToProjectToolStripMenuItem.Text = "Assign selection To Project"
                    End If
                Else
                    AssignToProjectToolStripMenuItem.Enabled = False
                    AssignToProjectToolStripMenuItem.Text = "Assign To Project"
                End If
            Else
                AssignToProjectToolStripMenuItem.Enabled = False
                AssignToProjectToolStripMenuItem.Text = "Assign To Project"
            End If
            'assign to reporting group condition
            If ParentModel.ReportingGroups.Count > 0 Then
                If (activeDGV Is WellsDGV OrElse activeDGV Is NodesDGV) Then
                    AssignToReportingGroupToolStripMenuItem.Enabled = True
                    If activeDGV.IsSelectionSingleRow Then
                        AssignToReportingGroupToolStripMenuItem.Text = "Assign '" & selProperty.Name & "' To Reporting Group"
                    Else
                        AssignToReportingGroupToolStripMenuItem.Text = "Assign " & dgvInfo.EntityTypeAsString & "s To Reporting Group"
                    End If
                Else
                    AssignToReportingGroupToolStripMenuItem.Enabled = False
                    AssignToReportingGroupToolStripMenuItem.Text = "Assign To Reporting Group"
                End If
            Else
                AssignToReportingGroupToolStripMenuItem.Enabled = False
                AssignToReportingGroupToolStripMenuItem.Text = "Assign To Reporting Group"
            End If

            ' The defaults leave only Working enabled. The Select below then offers the next step
            ' in the chain Working, Submitted, Approved, Endorsed, gated by the database's
            ' Approver and Endorser flags.
            SetToWorkingToolStripMenuItem.Enabled = True
            SetToSubmittedToolStripMenuItem.Enabled = False
            SetToApprovedToolStripMenuItem.Enabled = False
            SetToEndorsedToolStripMenuItem.Enabled = False

            ' Uses non-short-circuit And, so AreSelectedApprovalsTheSame runs even without a
            ' selection; it returns False for an empty selection. Example: if every selected row
            ' is Submitted and the user is an approver, Set To Approved and Set To Working are the
            ' enabled items.
            If AreSelectedApprovalsTheSame() And selProperty IsNot Nothing Then


                Select Case selProperty.ApprovalStatus
                    Case EntityInModel.ApprovalStates.Working
                        SetToWorkingToolStripMenuItem.Enabled = False
                        SetToSubmittedToolStripMenuItem.Enabled = True
                    Case EntityInModel.ApprovalStates.Submitted
                        SetToApprovedToolStripMenuItem.Enabled = ParentModel.Database.Approver
                    Case EntityInModel.ApprovalStates.Approved
                        SetToEndorsedToolStripMenuItem.Enabled = ParentModel.Database.Endorser
                End Select

            End If

            'disable wells item
            With DisableWellScenarioToolStripMenuItem
                .Enabled = False
                .Checked = False
                .Text = "Exclude From Calculations"
            End With

            ' Earlier dynamic items are cleared first so categorisations are not duplicated across
            ' openings. New ones are built only when the selection lies in a single column, from
            ' the categorisations the model returns for the selected type.
            ClearCategorisationMenuItems()
            Dim mainclassItem As ToolStripMenuItem
            Dim subEntitiesItem As ToolStripMenuItem
            Dim enableCatMenu As Boolean = False
            If isScopeActiveColumn Then
                For Each cat As Categorisation In ParentModel(cSelectedType)

                    enableCatMenu = True

                    mainclassItem = New ToolStripMenuItem
                    With mainclassItem
                        .Text = cat.Name
                        .Tag = cat
                    End With
                    'first add a choose option to the menu item. This will directly assign the 
                    subEntitiesItem = New ToolStripMenuItem
                    ' Every item, including the choose-from-list entry, is routed to the shared
                    ' ApplyCategory handler. Its Tag carries either the Categorisation itself or
                    ' one of its Category entries.
                    With subEntitiesItem
                        .Text = KChooseFromListOption
                        .Tag = cat
                        AddHandler .Click, AddressOf ApplyCategory
                        mainclassItem.DropDownItems.Add(subEntitiesItem)
                    End With

                    For Each subCat As Category In cat.Categories
                        subEntitiesItem = New ToolStripMenuItem
                        With subEntitiesItem
                            .Text = subCat.Name
                            .Tag = subCat
                            AddHandler .Click, AddressOf ApplyCategory
                            mainclassItem.DropDownItems.Add(subEntitiesItem)
                        End With
                    Next
                    AssignToCategoryToolStripMenuItem.DropDownItems.Add(mainclassItem)
                    ' Recorded so the item can be removed on the next opening or on Dispose.
                    m_CategorisationMenuItemsToClear.Add(mainclassItem)
                Next
            End If

            ' The category menu is enabled only if at least one categorisation was found for the
            ' selected type.
            If enableCatMenu Then
                AssignToCategoryToolStripMenuItem.Enabled = True
            Else
                AssignToCategoryToolStripMenuItem.Enabled = False
            End If

            ' Example: on the wells grid with its split panel expanded the text becomes "Hide
            ' Summary and Approval Details"; on a collapsed nodes grid it becomes "Show Approval
            ' Details".
            Dim showOrHide As String
            If dgvInfo.SplitPanel.IsCollapsed Then
                showOrHide = "Show "
            Else
                showOrHide = "Hide "
            End If
            Dim sWellSummaryText As String
            If (activeDGV Is WellsDGV) Then
                sWellSummaryText = "Summary and "
            Else
                sWellSummaryText = ""
            End If
            ShowHideSummaryAndApprovalPDetailsToolStripMenuItem.Text = showOrHide & sWellSummaryText & "Approval Details"
        Catch exc As Exception
            ErrorsFromGUI(True, exc, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the distinct row entities behind the selected visible cells, in first-seen order.
    ''' Rows whose Tag is not an EntityInModel are skipped. Example: three selected cells across two
    ''' rows give two entities.
    ''' </summary>
    Private Function GetSelectedRowEntities() As List(Of EntityInModel)
        Dim firstRows As New List(Of EntityInModel)
        Dim selentity As EntityInModel
        For Each cell In GetActiveDGV.SelectedVisibleCells
            selentity = TryCast(cell.OwningRow.Tag, EntityInModel)
            'if entity not added yet...
            If selentity IsNot Nothing Then
                If firstRows.Contains(selentity) = False Then
                    firstRows.Add(selentity)
                End If
            End If
        Next
        Return firstRows
    End Function

    ''' <summary>
    ''' Returns False when nothing is selected, otherwise compares every entity with the first.
    ''' Example: Working, Working, Submitted returns False at the third entry.
    ''' </summary>
    Private Function AreSelectedApprovalsTheSame() As Boolean
        Dim firstRows As List(Of EntityInModel) = GetSelectedRowEntities()
        If firstRows.Count = 0 Then Return False
        Dim firstApprovalstate As EntityInModel.ApprovalStates = firstRows(0).ApprovalStatus
        For i As Integer = 1 To firstRows.Count - 1
            If firstRows(i).ApprovalStatus <> firstApprovalstate Then Return False
        Next
        Return True
    End Function




    Private Sub DisableWellScenarioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisableWellScenarioToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' Draws a filled 5 by 5 pixel square in the cell's top-left corner: the outline first, then
    ''' the fill.
    ''' </summary>
    Private Sub DrawTopLeftBlueSquare(ByVal e As DataGridViewCellPaintingEventArgs)
        Dim w As Integer = 5
        Dim b As Integer = w
        Dim pnts() As Point = _
          {New Point(e.CellBounds.Left, e.CellBounds.Top), _
           New Point(e.CellBounds.Left + w, e.CellBounds.Top), _
           New Point(e.CellBounds.Left + w, e.CellBounds.Top + b), _
           New Point(e.CellBounds.Left, e.CellBounds.Top + b)}
        e.Graphics.DrawPolygon(Pens.Blue, pnts)
        e.Graphics.FillPolygon(Brushes.Blue, pnts)
    End Sub

    ''' <summary>
    ''' Draws a filled right triangle with 10-pixel legs, its right angle at the cell's top-right
    ''' corner.
    ''' </summary>
    Private Sub DrawTopRightRedTriangle(ByVal e As DataGridViewCellPaintingEventArgs)
        Dim w As Integer = 10
        Dim b As Integer = w
        Dim pnts() As Point = _
          {New Point(e.CellBounds.Right - w, e.CellBounds.Top), _
           New Point(e.CellBounds.Right, e.CellBounds.Top), _
           New Point(e.CellBounds.Right, e.CellBounds.Top + b)}
        e.Graphics.DrawPolygon(Pens.Red, pnts)
        e.Graphics.FillPolygon(Brushes.Red, pnts)
    End Sub

    ''' <summary>
    ''' Header cells (index -1) and the suspended, closing or GUI-less states fall through to the
    ''' grid's default painting. For handled cells the default content is painted first, then the
    ''' markers, and Handled is set so the grid does not paint over them.
    ''' </summary>
    Private Sub dgvMACTAble_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles WellsDGV.CellPainting
        Try
            If SuspendRefresh Then Exit Sub
            If ParentModel.IsClosing Then Exit Sub
            If Not ParentModel.UseGUIs Then Exit Sub
            If e.ColumnIndex < 0 Then Exit Sub
            If e.RowIndex < 0 Then Exit Sub
            ' The node and well name columns get a blue square when the node has planned changes
            ' or curbs, and a red triangle when its collective status is mixed. Cells in these two
            ' columns are expected to carry a Node in their Tag.
            If e.ColumnIndex = m_W_NodeClm.Index Or e.ColumnIndex = m_WellClm.Index Then
                Dim tag As Node = CType(WellsDGV.Item(e.ColumnIndex, e.RowIndex).Tag, Node)
                e.Paint(e.ClipBounds, e.PaintParts)
                If tag.PlannedChanges.Count > 0 Or tag.Curbs.Count > 0 Then DrawTopLeftBlueSquare(e)
                If tag.CollectiveStatus = CollectiveNodeStates.MixedState Then DrawTopRightRedTriangle(e)
                e.Handled = True
            End If
            ' Scenario columns run from the first oil-remaining column up to, but not including,
            ' the remarks column. Example: with the first at index 4 and remarks at 10, columns 4
            ' to 9 are checked. Status comparison relies on the enum order, so Working and any
            ' lower state get the red triangle.
            If e.ColumnIndex >= m_OilRemainingClms(0).Index And e.ColumnIndex < m_W_RemarksClm.Index Then
                Dim tag As WellProperties = GetWellInScenario(e.ColumnIndex, e.RowIndex)
                If tag IsNot Nothing AndAlso (tag.Status <= EntityInModel.ApprovalStates.Working) Then
                    e.Paint(e.ClipBounds, e.PaintParts)
                    DrawTopRightRedTriangle(e)
                    e.Handled = True
                End If
            End If

        Catch exc As Exception
            ErrorsFromGUI(True, exc, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the wells painter for the parent, step-parent and node columns, but skips cells
    ''' whose Node tag is Nothing. Its scenario range runs from the first enabled-wells column to
    ''' the remarks column.
    ''' </summary>
    Private Sub dgvNodesTable_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles NodesDGV.CellPainting
        Try
            If SuspendRefresh Then Exit Sub
            If ParentModel.IsClosing Then Exit Sub
            If Not ParentModel.UseGUIs Then Exit Sub
            If e.ColumnIndex < 0 Then Exit Sub
            If e.RowIndex < 0 Then Exit Sub
            If e.ColumnIndex = m_N_ParentNodeClm.Index OrElse e.ColumnIndex = m_N_StepParentClm.Index OrElse e.ColumnIndex = m_N_NodeClm.Index Then
                Dim tag As Node = CType(NodesDGV.Item(e.ColumnIndex, e.RowIndex).Tag, Node)
                If tag IsNot Nothing Then
                    e.Paint(e.ClipBounds, e.PaintParts)
                    If tag.PlannedChanges.Count > 0 Or tag.Curbs.Count > 0 Then DrawTopLeftBlueSquare(e)
                    If tag.CollectiveStatus = CollectiveNodeStates.MixedState Then DrawTopRightRedTriangle(e)
                    e.Handled = True
                End If
            End If
            If CBool(e.ColumnIndex >= m_N_EnabledWellsClms(0).Index And e.ColumnIndex < m_N_RemarksClm.Index) Then
                Dim tag As NodeProperties = GetNodeInScenario(e.ColumnIndex, e.RowIndex)
                If tag IsNot Nothing AndAlso (tag.Status <= EntityInModel.ApprovalStates.Working) Then
                    e.Paint(e.ClipBounds, e.PaintParts)
                    DrawTopRightRedTriangle(e)
                    e.Handled = True
                End If
            End If

        Catch exc As Exception
            ErrorsFromGUI(True, exc, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Always builds the designer controls. Context menu images are loaded only when the main form
    ''' exists, and the legend labels get the italic and strikeout fonts so they show what each
    ''' style means.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If fMainForm IsNot Nothing Then
            ApplyContextMenuImages()
        End If
        ItalicsWellsLabel.Font = ItalicsFont
        StrikeOutWellsLabel.Font = StrikeOutFont
        ItalicsNodesLabel.Font = ItalicsFont
        StrikeOutNodesLabel.Font = StrikeOutFont
    End Sub

    Private Sub ApplyContextMenuImages()
        ReadSettingsFromSavedScenarioToolStripMenuItem.Image = fMainForm.GetFuturesImage("copyscenarios")
    End Sub

    ''' <summary>
    ''' Calls the default constructor first so that controls and fonts exist before they are styled.
    ''' InitializeViewControl must run before m_Model is read, because m_ParentModelGUI is used
    ''' right after it.
    ''' </summary>
    Public Sub New(hostModelGUI As ModelMainGUIControl)
        Me.New()
        Dim backColour As Color = Color.White
        Me.BackColor = backColour
        WellSplitPanel.Panel1.BackColor = backColour
        WellSplitPanel.Panel2.BackColor = backColour
        dgvWellSummary.BackgroundColor = backColour
        NodesSplitPanel.Panel1.BackColor = backColour
        NodesSplitPanel.Panel2.BackColor = backColour
        ModificationsSplitPanel.Panel1.BackColor = backColour
        ModificationsSplitPanel.Panel2.BackColor = backColour
        InitializeViewControl(hostModelGUI, 1051)
        m_Model = m_ParentModelGUI.ModelRepresented
        ' Re-asserted so the checkbox assignments from user settings below run while the form
        ' counts as initialising.
        m_initializing = True
        If MyFutureUserSettings.ItalicizeInjectionWells Then
            DisplayWellsItalicsCheckBox.Checked = True
        End If
        If MyFutureUserSettings.StrikeoutDisabledWells Then
            DisplayWellsStrikeOutCheckBox.Checked = True
        End If
        If MyFutureUserSettings.ItalicizeInjectionNodes Then
            DisplayNodesItalicsCheckBox.Checked = True
        End If
        If MyFutureUserSettings.StrikeoutDisabledNodes Then
            DisplayNodesStrikeOutCheckBox.Checked = True
        End If
        SetSplitPanelCollapsedState(WellSplitPanel, MyFutureUserSettings.HideWellApprovalsBottomPanel)
        SetSplitPanelCollapsedState(NodesSplitPanel, MyFutureUserSettings.HideNodeApprovalsBottomPanel)
        SetSplitPanelCollapsedState(ModificationsSplitPanel, MyFutureUserSettings.HideModificationsApprovalsBottomPanel)
        ' Turns on double buffering for the three main grids, which are repainted cell by cell
        ' with custom overlays.
        WellsDGV.DoubleBuffered(True)
        NodesDGV.DoubleBuffered(True)
        ModificationsDGV.DoubleBuffered(True)
        ' Approval filters and grid info are built before m_initializing is cleared; the tables
        ' and legends are filled only afterwards.
        CreateApprovalFilters()
        InitializeDGVInfo()
        m_initializing = False
        Me.Text = "Approval Manager"
        InitializeApprovalTables()
        InitializeLegendTables()
        UpdateMenuImages()
        ' All three grids share one context menu. The opening handler works out which grid is
        ' active through GetActiveDGV.
        WellsDGV.ContextMenuStrip = MergedContextMenu
        NodesDGV.ContextMenuStrip = MergedContextMenu
        ModificationsDGV.ContextMenuStrip = MergedContextMenu
    End Sub

    Private Sub UpdateMenuImages()
        ViewParentNetworkToolStripMenuItem.Image = fMainForm.GetFuturesImage("networkproduction")
        ShowHideSummaryAndApprovalPDetailsToolStripMenuItem.Image = fMainForm.GetFuturesImage("showorhide")
    End Sub

    ''' <summary>
    ''' The cleanup steps run inside Try so that MyBase.Dispose in Finally is reached even if
    ''' clearing the tables or menu items throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ClearTables()
            ClearCategorisationMenuItems()
            m_Model = Nothing
            ItalicsFont.Dispose()
            StrikeOutFont.Dispose()
            ItalicStrikeOutFont.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Bundles the controls belonging to each main grid. GetDGVInfo hands these back to the context
    ''' menu handler, which reads SplitPanel for the show/hide text and EntityTypeAsString for the
    ''' reporting group label.
    ''' </summary>
    Private Sub InitializeDGVInfo()
        WellsDGVInfo = New DGVInfo
        NodesDGVInfo = New DGVInfo
        ModificationsDGVInfo = New DGVInfo
        With WellsDGVInfo
            .HeaderDGV = WellsHeadersDGV
            .EntityTypeAsString = "Well"
            .SplitPanel = WellSplitPanel
            .LegendDGV = dgvLegendForWells
            .ApprovalsDGV = dgvWellApproval
            .ApprovalsLabel = WellApprovalLabel
        End With
        With NodesDGVInfo
            .HeaderDGV = NodesHeadersDGV
            .EntityTypeAsString = "Node"
            .SplitPanel = NodesSplitPanel
            .LegendDGV = dgvLegendForNodes
            .ApprovalsDGV = dgvNodeApproval
            .ApprovalsLabel = NodeApprovalLabel
        End With
        With ModificationsDGVInfo
            .HeaderDGV = ModificationsHeadersDGV
            .EntityTypeAsString = "Modification"
            .SplitPanel = ModificationsSplitPanel
            .LegendDGV = dgvLegendForModifications
            .ApprovalsDGV = dgvModificationApproval
            .ApprovalsLabel = ModificationApprovalLabel
        End With
    End Sub

    ''' <summary>
    ''' The current-cell filter items are enabled only for a single-row selection whose current
    ''' column has a filter. Otherwise activeColumn stays Nothing, and the clear-column item below
    ''' is disabled as well.
    ''' </summary>
    Private Sub FilterByToolStripMenuItem_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles FilterByToolStripMenuItem.DropDownOpening
        Try
            'Special menu:
            'approval filters;
            'enabled filter - for wells only

            Dim activeDGV As EvvezoDataGridView = GetActiveDGV()
            Dim activeColumn As FilterForDgvOnColumn
            If activeDGV.IsSelectionSingleRow Then
                FilterApprovalEqualsToolStripMenuItem.Enabled = True
                FilterApprovalDoesNotEqualToolStripMenuItem.Enabled = True
                If activeDGV.CurrentCell IsNot Nothing Then activeColumn = EvvezoDataGridView.FilterAndScenarioForThisColumn(activeDGV.CurrentCell.OwningColumn).Filter
                If activeColumn IsNot Nothing Then
                    Dim activeColumnName As String = activeDGV.CurrentCell.OwningColumn.Name
                    FilterEqualsCurrentCellToolStripMenuItem.Enabled = True
                    FilterDoesNotEqualCurrentCellToolStripMenuItem.Enabled = True
                    FilterContainsToolStripMenuItem.Enabled = True
                    FilterDoesNotContainToolStripMenuItem.Enabled = True
                    FilterEqualsCurrentCellToolStripMenuItem.Text = activeColumnName & " Equals Current Cell"
                    FilterDoesNotEqualCurrentCellToolStripMenuItem.Text = activeColumnName & " Does Not Equal Current Cell"
                    FilterContainsToolStripMenuItem.Text = activeColumnName & " Contains..."
                    FilterDoesNotContainToolStripMenuItem.Text = activeColumnName & " Does Not Contain..."
                Else
                    FilterEqualsCurrentCellToolStripMenuItem.Enabled = False
                    FilterDoesNotEqualCurrentCellToolStripMenuItem.Enabled = False
                    FilterContainsToolStripMenuItem.Enabled = False
                    FilterDoesNotContainToolStripMenuItem.Enabled = False
                End If
            Else
                FilterApprovalEqualsToolStripMenuItem.Enabled = False
                FilterApprovalDoesNotEqualToolStripMenuItem.Enabled = False
                FilterEqualsCurrentCellToolStripMenuItem.Enabled = False
                FilterDoesNotEqualCurrentCellToolStripMenuItem.Enabled = False
                FilterContainsToolStripMenuItem.Enabled = False
                FilterDoesNotContainToolStripMenuItem.Enabled = False
            End If
            ' Clear All is enabled only when the grid reports at least one active filter. The
            ' clear-column and clear-approval items include the active filter's text in their
            ' captions.
            If activeDGV.ActiveFilters.Count > 0 Then
                ClearAllFiltersToolStripMenuItem.Enabled = True
            Else
                ClearAllFiltersToolStripMenuItem.Enabled = False
            End If
            If (activeColumn IsNot Nothing) AndAlso activeColumn.IsActive Then
                ClearFilterOnColumnToolStripMenuItem.Text = "Clear Filter on Current Column (" & activeColumn.ToString & ")"
                ClearFilterOnColumnToolStripMenuItem.Enabled = True
            Else
                ClearFilterOnColumnToolStripMenuItem.Text = "Clear Filter on Current Column"
                ClearFilterOnColumnToolStripMenuItem.Enabled = False
            End If

            Dim approvalFilter As FilterForDgvOnProperty = ApprovalFilterForMainDgv(activeDGV)
            If approvalFilter.IsActive Then
                ClearFilterOnApprovalToolStripMenuItem.Text = "Clear Filter on Approval Status (" & approvalFilter.ToString() & ")"
                ClearFilterOnApprovalToolStripMenuItem.Enabled = True
            Else
                ClearFilterOnApprovalToolStripMenuItem.Text = "Clear Filter on Approval Status"
                ClearFilterOnApprovalToolStripMenuItem.Enabled = False
            End If
            ' The enabled-state filter items and their separator are shown only for the wells
            ' grid; the clear item is enabled only when WellEnabledFilter is active.
            If activeDGV Is WellsDGV Then
                Me.FilterEnabledEqualsToolStripMenuItem.Visible = True
                Me.FilterEnabledDoesNotEqualToolStripMenuItem.Visible = True
                Me.ClearFilterOnEnabledToolStripMenuItem.Visible = True
                ClearFilterOnEnabledToolStripMenuItem.Enabled = WellEnabledFilter.IsActive
                Me.FilterEnabledDisabledToolStripSeparator.Visible = True

            Else
                Me.FilterEnabledEqualsToolStripMenuItem.Visible = False
                Me.FilterEnabledDoesNotEqualToolStripMenuItem.Visible = False
                Me.ClearFilterOnEnabledToolStripMenuItem.Visible = False
                Me.FilterEnabledDisabledToolStripSeparator.Visible = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both menu items, and the sender chooses Is or IsNot. It exits early when
    ''' there is no grid, no current cell, or a column without a Tag, so only tagged columns are
    ''' filtered. The current cell's value becomes the filter text.
    ''' </summary>
    Private Sub FilterCellEqualsToolStripMenu(sender As Object, e As System.EventArgs) Handles _
               FilterEqualsCurrentCellToolStripMenuItem.Click, FilterDoesNotEqualCurrentCellToolStripMenuItem.Click

        Try
            Dim sDGV As EvvezoDataGridView = GetActiveDGV()
            If sDGV Is Nothing Then Exit Sub
            If sDGV.CurrentCell Is Nothing Then Exit Sub

            Dim col As DataGridViewColumn = sDGV.Columns(sDGV.CurrentCell.ColumnIndex)
            If col.Tag Is Nothing Then Exit Sub
            Dim activeFilter As FilterForDgvOnColumn
            activeFilter = EvvezoDataGridView.FilterAndScenarioForThisColumn(col).Filter
            If sender Is FilterEqualsCurrentCellToolStripMenuItem Then
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_Is
            Else
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_IsNot
            End If
            activeFilter.SetText(CType(sDGV.CurrentCell.Value, String))
            sDGV.ApplyFilters()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The prompt's header names the column and the operation. The filter type is set before the
    ''' prompt, so it stays changed even when the reply is blank or cancelled; in that case the text
    ''' is left as it was and the filters are not reapplied.
    ''' </summary>
    Private Sub FilterContainsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FilterContainsToolStripMenuItem.Click, FilterDoesNotContainToolStripMenuItem.Click
        Try
            Dim sDGV As EvvezoDataGridView = GetActiveDGV()
            Dim col As DataGridViewColumn = sDGV.Columns(sDGV.CurrentCell.ColumnIndex)
            If col.Tag Is Nothing Then Exit Sub
            Dim activeFilter As FilterForDgvOnColumn
            activeFilter = EvvezoDataGridView.FilterAndScenarioForThisColumn(col).Filter
            Dim headerText As String
            If sender Is FilterContainsToolStripMenuItem Then
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_Contains
                headerText = "Filter - " & col.Name & " contains"
            Else
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_ContainsNot
                headerText = "Filter - " & col.Name & " does not contain"
            End If
            Dim sInputString As String = InputBox(headerText)
            If Not String.IsNullOrWhiteSpace(sInputString) Then
                activeFilter.SetText(sInputString)
                sDGV.ApplyFilters()
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The approval filter covers the whole table rather than one column. Its text is the current
    ''' row's status enum name, for example "Submitted", and the sender chooses Is or IsNot.
    ''' </summary>
    Private Sub FilterApprovalToolStripMenu(sender As Object, e As System.EventArgs) Handles FilterApprovalEqualsToolStripMenuItem.Click, FilterApprovalDoesNotEqualToolStripMenuItem.Click
        Try
            Dim sDGV As EvvezoDataGridView = GetActiveDGV()
            Dim selProperty As EntityInModel = CType(sDGV.CurrentRow.Tag, EntityInModel)

            'approval state filter is applied for the whole table
            Dim activeFilter As FilterForDgvOnProperty = ApprovalFilterForMainDgv(sDGV)
            If sender Is FilterApprovalEqualsToolStripMenuItem Then
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_Is
            Else
                activeFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_IsNot
            End If

            activeFilter.SetText(selProperty.ApprovalStatus.ToString)
            sDGV.ApplyFilters()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub FilterEnabledToolStripMenu(sender As Object, e As EventArgs) Handles FilterEnabledEqualsToolStripMenuItem.Click, FilterEnabledDoesNotEqualToolStripMenuItem.Click
        Try
            ' The enabled filter exists only for wells, whose menu items are hidden on the other
            ' grids. Reaching this from another grid raises an exception that is reported through
            ' ErrorsFromGUI.
            If GetActiveDGV IsNot WellsDGV Then Throw New ApplicationException("Filter should be disabled. Please contact Product Support - tel 555 0100 or email support@vendor.example. ")
            Dim selWell As Well = CType(WellsDGV.CurrentRow.Tag, Well)

            If sender Is FilterEnabledEqualsToolStripMenuItem Then
                WellEnabledFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_Is
            Else
                WellEnabledFilter.TextFilterType = FilterForDgv.TextFilterTypes.tft_IsNot
            End If
            ' The current well's collective status, as its enum name, becomes the filter text.
            WellEnabledFilter.SetText(selWell.CollectiveStatus.ToString)
            WellsDGV.ApplyFilters()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the active grid's existing filters without changing any filter settings.
    ''' </summary>
    Private Sub ReapplyFiltersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReapplyFiltersToolStripMenuItem.Click
        Try
            GetActiveDGV.ApplyFilters()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
