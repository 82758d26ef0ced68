Partial Class MACTableForm
    Inherits ModelViewControl

    Friend WithEvents WellsDGV As EvvezoDataGridView
    Friend WithEvents WellsHeadersDGV As EvvezoDataGridView
    Friend WithEvents dgvWellSummary As EvvezoDataGridView
    Friend WithEvents ApprovalManagerContextMenuStrip As ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents SetToWorkingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetToSubmittedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetToApprovedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetToEndorsedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SummaryLabel As Label
    Friend WithEvents dgvLegendForWells As EvvezoDataGridView
    Friend WithEvents DisableWellScenarioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterByToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterEqualsCurrentCellToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterDoesNotEqualCurrentCellToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AssignToProjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents PlacehToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewParentNetworkToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckHistoricalsButton As Button
    Friend WithEvents ReapplyFiltersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterEnabledDisabledToolStripSeparator As ToolStripSeparator
    Friend WithEvents DisplayWellsItalicsCheckBox As CheckBox
    Friend WithEvents DisplayWellsStrikeOutCheckBox As CheckBox
    Friend WithEvents ItalicsWellsLabel As Label
    Friend WithEvents StrikeOutWellsLabel As Label
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents IncludeDisabledWellsCheckBox As CheckBox
    Friend WithEvents DisplayFieldCheckBox As CheckBox
    Friend WithEvents FilterContainsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearAllFiltersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterDoesNotContainToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AssignToReportingGroupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FilterApprovalEqualsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents WellsTabPage As TabPage
    Friend WithEvents NodesTabPage As TabPage

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        NodesDGV = New EvvezoDataGridView : ModificationsTabPage = New TabPage : ModificationsDGV = New EvvezoDataGridView
        NodesHeadersDGV = New EvvezoDataGridView : ModificationsHeadersDGV = New EvvezoDataGridView : DataGridViewTextBoxColumn1 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn2 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn3 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn7 = New DataGridViewTextBoxColumn : FilterApprovalDoesNotEqualToolStripMenuItem = New ToolStripMenuItem
        ClearFilterOnColumnToolStripMenuItem = New ToolStripMenuItem : ToolStripSeparator10 = New ToolStripSeparator
        ToolStripSeparator11 = New ToolStripSeparator : ClearFilterOnApprovalToolStripMenuItem = New ToolStripMenuItem
        ToolStripSeparator12 = New ToolStripSeparator : FilterEnabledEqualsToolStripMenuItem = New ToolStripMenuItem
        FilterEnabledDoesNotEqualToolStripMenuItem = New ToolStripMenuItem : ClearFilterOnEnabledToolStripMenuItem = New ToolStripMenuItem
        AssignToCategoryToolStripMenuItem = New ToolStripMenuItem : SaveReadSelectionToolStripMenuItem = New ToolStripMenuItem
        SaveCurrentSelectionToFileToolStripMenuItem = New ToolStripMenuItem : ReadSelectionFromFileToolStripMenuItem = New ToolStripMenuItem
        clmEntities = New DataGridViewTextBoxColumn : clmMaturity = New DataGridViewTextBoxColumn : clmCumulatives = New DataGridViewTextBoxColumn
        clmHistoricalRates = New DataGridViewTextBoxColumn : clmOilReserves = New DataGridViewTextBoxColumn : clmGasReserves = New DataGridViewTextBoxColumn
        clmOilStartingRates = New DataGridViewTextBoxColumn : clmGasStartingRates = New DataGridViewTextBoxColumn : clmStartDate = New DataGridViewTextBoxColumn
        clmAutoFit = New DataGridViewTextBoxColumn : clmRemarks = New DataGridViewTextBoxColumn : ModHeaderBasicColumn = New DataGridViewTextBoxColumn
        ModHeaderMaturityColumn = New DataGridViewTextBoxColumn : ModHeaderImplementationColumn = New DataGridViewTextBoxColumn
        ModHeaderTerminationColumn = New DataGridViewTextBoxColumn : ModHeaderRemarksColumn = New DataGridViewTextBoxColumn
        ToolStripSeparator2 = New ToolStripSeparator : ReadSettingsFromSavedScenarioToolStripMenuItem = New ToolStripMenuItem
        ToolStripSeparator3 = New ToolStripSeparator : WellSplitPanel = New EvvezoCollapsibleSplitContainer : WellsLegendPanel = New Panel
        FlowLayoutPanel2 = New FlowLayoutPanel : FlowLayoutPanel1 = New FlowLayoutPanel
        ShowHideSummaryAndApprovalPDetailsToolStripMenuItem = New ToolStripMenuItem : NodesSplitPanel = New EvvezoCollapsibleSplitContainer
        WellsDGV = New EvvezoDataGridView : WellsHeadersDGV = New EvvezoDataGridView : dgvWellSummary = New EvvezoDataGridView
        ApprovalManagerContextMenuStrip = New ContextMenuStrip : ToolStripSeparator1 = New ToolStripSeparator
        SetToWorkingToolStripMenuItem = New ToolStripMenuItem : SetToSubmittedToolStripMenuItem = New ToolStripMenuItem
        SetToApprovedToolStripMenuItem = New ToolStripMenuItem : SetToEndorsedToolStripMenuItem = New ToolStripMenuItem : SummaryLabel = New Label
        dgvLegendForWells = New EvvezoDataGridView : DisableWellScenarioToolStripMenuItem = New ToolStripMenuItem
        FilterByToolStripMenuItem = New ToolStripMenuItem : FilterEqualsCurrentCellToolStripMenuItem = New ToolStripMenuItem
        FilterDoesNotEqualCurrentCellToolStripMenuItem = New ToolStripMenuItem : AssignToProjectToolStripMenuItem = New ToolStripMenuItem
        ToolStripSeparator4 = New ToolStripSeparator : Column7 = New DataGridViewTextBoxColumn : Column9 = New DataGridViewTextBoxColumn
        Column10 = New DataGridViewTextBoxColumn : Column8 = New DataGridViewTextBoxColumn : PlacehToolStripMenuItem = New ToolStripMenuItem
        ViewParentNetworkToolStripMenuItem = New ToolStripMenuItem : CheckHistoricalsButton = New Button
        ReapplyFiltersToolStripMenuItem = New ToolStripMenuItem : FilterEnabledDisabledToolStripSeparator = New ToolStripSeparator
        DisplayWellsItalicsCheckBox = New CheckBox : DisplayWellsStrikeOutCheckBox = New CheckBox : ItalicsWellsLabel = New Label
        StrikeOutWellsLabel = New Label : ToolStripSeparator8 = New ToolStripSeparator : IncludeDisabledWellsCheckBox = New CheckBox
        DisplayFieldCheckBox = New CheckBox : FilterContainsToolStripMenuItem = New ToolStripMenuItem : ClearAllFiltersToolStripMenuItem = New ToolStripMenuItem
        FilterDoesNotContainToolStripMenuItem = New ToolStripMenuItem : AssignToReportingGroupToolStripMenuItem = New ToolStripMenuItem
        FilterApprovalEqualsToolStripMenuItem = New ToolStripMenuItem : TabControl1 = New TabControl : WellsTabPage = New TabPage : NodesTabPage = New TabPage
        NodesLegendPanel = New Panel : dgvLegendForNodes = New EvvezoDataGridView : DataGridViewTextBoxColumn9 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn10 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn11 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn12 = New DataGridViewTextBoxColumn : FlowLayoutPanel5 = New FlowLayoutPanel : DisplayNodesStrikeOutCheckBox = New CheckBox
        StrikeOutNodesLabel = New Label : FlowLayoutPanel6 = New FlowLayoutPanel : DisplayNodesItalicsCheckBox = New CheckBox : ItalicsNodesLabel = New Label
        dgvWellApproval = New EvvezoDataGridView : clmLevel = New DataGridViewTextBoxColumn : clmDate = New DataGridViewTextBoxColumn
        clmUserName = New DataGridViewTextBoxColumn : WellApprovalLabel = New Label : dgvNodeApproval = New EvvezoDataGridView
        DataGridViewTextBoxColumn13 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn14 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn15 = New DataGridViewTextBoxColumn : NodeApprovalLabel = New Label
        ModificationsSplitPanel = New EvvezoCollapsibleSplitContainer : Panel1 = New Panel : dgvLegendForModifications = New EvvezoDataGridView
        DataGridViewTextBoxColumn16 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn17 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn18 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn19 = New DataGridViewTextBoxColumn
        dgvModificationApproval = New EvvezoDataGridView : DataGridViewTextBoxColumn4 = New DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn5 = New DataGridViewTextBoxColumn : DataGridViewTextBoxColumn6 = New DataGridViewTextBoxColumn
        ModificationApprovalLabel = New Label
        SuspendLayout()
        ApprovalManagerContextMenuStrip.Items.AddRange({SetToWorkingToolStripMenuItem, SetToSubmittedToolStripMenuItem, SetToApprovedToolStripMenuItem, SetToEndorsedToolStripMenuItem, ToolStripSeparator1, DisableWellScenarioToolStripMenuItem, ToolStripSeparator2, FilterByToolStripMenuItem, ToolStripSeparator3, AssignToProjectToolStripMenuItem, AssignToReportingGroupToolStripMenuItem, AssignToCategoryToolStripMenuItem, ToolStripSeparator4, ViewParentNetworkToolStripMenuItem, ToolStripSeparator8, SaveReadSelectionToolStripMenuItem, ReadSettingsFromSavedScenarioToolStripMenuItem, ToolStripSeparator12, ShowHideSummaryAndApprovalPDetailsToolStripMenuItem})
        FilterByToolStripMenuItem.DropDownItems.AddRange({FilterEqualsCurrentCellToolStripMenuItem, FilterDoesNotEqualCurrentCellToolStripMenuItem, FilterContainsToolStripMenuItem, FilterDoesNotContainToolStripMenuItem, ClearFilterOnColumnToolStripMenuItem, ToolStripSeparator10, FilterApprovalEqualsToolStripMenuItem, FilterApprovalDoesNotEqualToolStripMenuItem, ClearFilterOnApprovalToolStripMenuItem, FilterEnabledDisabledToolStripSeparator, FilterEnabledEqualsToolStripMenuItem, FilterEnabledDoesNotEqualToolStripMenuItem, ClearFilterOnEnabledToolStripMenuItem, ToolStripSeparator11, ClearAllFiltersToolStripMenuItem, ReapplyFiltersToolStripMenuItem})
        AssignToProjectToolStripMenuItem.DropDownItems.Add(PlacehToolStripMenuItem) : AssignToReportingGroupToolStripMenuItem.DropDownItems.Add("(none)")
        SaveReadSelectionToolStripMenuItem.DropDownItems.AddRange({SaveCurrentSelectionToFileToolStripMenuItem, ReadSelectionFromFileToolStripMenuItem})
        SetToWorkingToolStripMenuItem.Text = "Set to Working" : SetToSubmittedToolStripMenuItem.Text = "Set to Submitted" : SetToApprovedToolStripMenuItem.Text = "Set to Approved" : SetToEndorsedToolStripMenuItem.Text = "Set to Endorsed"
        DisableWellScenarioToolStripMenuItem.Text = "Disable Well in Scenario" : FilterByToolStripMenuItem.Text = "Filter By" : AssignToProjectToolStripMenuItem.Text = "Assign To Project" : AssignToReportingGroupToolStripMenuItem.Text = "Assign To Reporting Group"
        AssignToCategoryToolStripMenuItem.Text = "Assign To Category" : ViewParentNetworkToolStripMenuItem.Text = "View Parent Network" : SaveReadSelectionToolStripMenuItem.Text = "Save/Read Selection" : PlacehToolStripMenuItem.Text = "(none)"
        ReadSettingsFromSavedScenarioToolStripMenuItem.Text = "Read Settings from Saved Scenario..." : ShowHideSummaryAndApprovalPDetailsToolStripMenuItem.Text = "Hide Summary and Approval Details"
        FilterEqualsCurrentCellToolStripMenuItem.Text = "Equals Current Cell" : FilterDoesNotEqualCurrentCellToolStripMenuItem.Text = "Does Not Equal Current Cell" : FilterContainsToolStripMenuItem.Text = "Contains..." : FilterDoesNotContainToolStripMenuItem.Text = "Does Not Contain..."
        ClearFilterOnColumnToolStripMenuItem.Text = "Clear Filter on Column" : FilterApprovalEqualsToolStripMenuItem.Text = "Approval Equals Current Cell" : FilterApprovalDoesNotEqualToolStripMenuItem.Text = "Approval Does Not Equal Current Cell"
        ClearFilterOnApprovalToolStripMenuItem.Text = "Clear Filter on Approval" : FilterEnabledEqualsToolStripMenuItem.Text = "Enabled Equals Current Cell" : FilterEnabledDoesNotEqualToolStripMenuItem.Text = "Enabled Does Not Equal Current Cell"
        ClearFilterOnEnabledToolStripMenuItem.Text = "Clear Filter on Enabled" : ClearAllFiltersToolStripMenuItem.Text = "Clear All Filters" : ReapplyFiltersToolStripMenuItem.Text = "Reapply Filters"
        SaveCurrentSelectionToFileToolStripMenuItem.Text = "Save Current Selection to File..." : ReadSelectionFromFileToolStripMenuItem.Text = "Read Selection from File..."
        WellsHeadersDGV.Columns.AddRange({clmEntities, clmMaturity, clmCumulatives, clmHistoricalRates, clmOilReserves, clmGasReserves, clmOilStartingRates, clmGasStartingRates, clmStartDate, clmAutoFit, clmRemarks})
        clmEntities.HeaderText = "Wells" : clmMaturity.HeaderText = "Maturity" : clmCumulatives.HeaderText = "Cumulative Production" : clmHistoricalRates.HeaderText = "Last Historical Rates" : clmOilReserves.HeaderText = "Oil Remaining"
        clmGasReserves.HeaderText = "Gas Remaining" : clmOilStartingRates.HeaderText = "Oil Starting Rates" : clmGasStartingRates.HeaderText = "Gas Starting Rates" : clmStartDate.HeaderText = "Start Date" : clmAutoFit.HeaderText = "Auto Fit" : clmRemarks.HeaderText = "Remarks"
        NodesHeadersDGV.Columns.AddRange({DataGridViewTextBoxColumn1, DataGridViewTextBoxColumn2, DataGridViewTextBoxColumn3, DataGridViewTextBoxColumn7})
        DataGridViewTextBoxColumn1.HeaderText = "Nodes" : DataGridViewTextBoxColumn2.HeaderText = "Enabled" : DataGridViewTextBoxColumn3.HeaderText = "Approval" : DataGridViewTextBoxColumn7.HeaderText = "Remarks"
        ModificationsHeadersDGV.Columns.AddRange({ModHeaderBasicColumn, ModHeaderMaturityColumn, ModHeaderImplementationColumn, ModHeaderTerminationColumn, ModHeaderRemarksColumn})
        ModHeaderBasicColumn.HeaderText = "Modifications" : ModHeaderMaturityColumn.HeaderText = "Maturity" : ModHeaderImplementationColumn.HeaderText = "Implementation" : ModHeaderTerminationColumn.HeaderText = "Termination" : ModHeaderRemarksColumn.HeaderText = "Remarks"
        For Each h In {WellsHeadersDGV, NodesHeadersDGV, ModificationsHeadersDGV} : h.AllowUserToAddRows = False : h.RowHeadersVisible = False : h.ScrollBars = ScrollBars.None : h.ColumnHeadersHeight = 40 : h.Height = 42 : Next
        dgvLegendForWells.Columns.AddRange({Column7, Column9, Column10, Column8}) : dgvLegendForNodes.Columns.AddRange({DataGridViewTextBoxColumn9, DataGridViewTextBoxColumn10, DataGridViewTextBoxColumn11, DataGridViewTextBoxColumn12})
        dgvLegendForModifications.Columns.AddRange({DataGridViewTextBoxColumn16, DataGridViewTextBoxColumn17, DataGridViewTextBoxColumn18, DataGridViewTextBoxColumn19})
        For Each g In {dgvLegendForWells, dgvLegendForNodes, dgvLegendForModifications} : g.AllowUserToAddRows = False : g.ColumnHeadersVisible = False : g.RowHeadersVisible = False : g.ReadOnly = True : g.Rows.Add() : g.Size = New Size(404, 24) : Next
        dgvWellApproval.Columns.AddRange({clmLevel, clmDate, clmUserName}) : dgvNodeApproval.Columns.AddRange({DataGridViewTextBoxColumn13, DataGridViewTextBoxColumn14, DataGridViewTextBoxColumn15})
        dgvModificationApproval.Columns.AddRange({DataGridViewTextBoxColumn4, DataGridViewTextBoxColumn5, DataGridViewTextBoxColumn6})
        For Each c In {clmLevel, DataGridViewTextBoxColumn13, DataGridViewTextBoxColumn4} : c.HeaderText = "Level" : Next
        For Each c In {clmDate, DataGridViewTextBoxColumn14, DataGridViewTextBoxColumn5} : c.HeaderText = "Date" : Next
        For Each c In {clmUserName, DataGridViewTextBoxColumn15, DataGridViewTextBoxColumn6} : c.HeaderText = "User Name" : Next
        For Each g In {dgvWellApproval, dgvNodeApproval, dgvModificationApproval} : g.AllowUserToAddRows = False : g.RowHeadersVisible = False : g.ReadOnly = True : g.Width = 340 : Next
        dgvWellSummary.AllowUserToAddRows = False : dgvWellSummary.RowHeadersVisible = False : dgvWellSummary.ReadOnly = True
        For Each g In {WellsDGV, NodesDGV, ModificationsDGV} : g.AllowUserToAddRows = False : Next
        For Each l In {WellApprovalLabel, NodeApprovalLabel, ModificationApprovalLabel} : l.Text = "Approval History" : l.TextAlign = ContentAlignment.MiddleRight : Next
        SummaryLabel.Text = "Reservoir Summary"
        FlowLayoutPanel1.Controls.AddRange({DisplayWellsItalicsCheckBox, ItalicsWellsLabel}) : FlowLayoutPanel2.Controls.AddRange({DisplayWellsStrikeOutCheckBox, StrikeOutWellsLabel})
        FlowLayoutPanel6.Controls.AddRange({DisplayNodesItalicsCheckBox, ItalicsNodesLabel}) : FlowLayoutPanel5.Controls.AddRange({DisplayNodesStrikeOutCheckBox, StrikeOutNodesLabel})
        For Each c In {DisplayWellsItalicsCheckBox, DisplayWellsStrikeOutCheckBox, DisplayNodesItalicsCheckBox, DisplayNodesStrikeOutCheckBox, ItalicsWellsLabel, StrikeOutWellsLabel, ItalicsNodesLabel, StrikeOutNodesLabel} : c.AutoSize = True : Next
        ItalicsWellsLabel.Text = "Injection wells" : StrikeOutWellsLabel.Text = "Disabled wells" : ItalicsNodesLabel.Text = "Injection nodes" : StrikeOutNodesLabel.Text = "Disabled nodes"
        For Each f In {FlowLayoutPanel1, FlowLayoutPanel2, FlowLayoutPanel5, FlowLayoutPanel6} : f.AutoSize = True : f.WrapContents = False : f.Size = f.PreferredSize : Next
        DesignerLayout.Row(WellsLegendPanel, dgvLegendForWells, Nothing, FlowLayoutPanel1, Nothing, FlowLayoutPanel2, Nothing, IncludeDisabledWellsCheckBox, "Include disabled wells", DisplayFieldCheckBox, "Display field", CheckHistoricalsButton, "Check historicals...")
        DesignerLayout.Row(NodesLegendPanel, dgvLegendForNodes, Nothing, FlowLayoutPanel6, Nothing, FlowLayoutPanel5, Nothing)
        DesignerLayout.Row(Panel1, dgvLegendForModifications, Nothing)
        DesignerLayout.DockIn(WellSplitPanel.Panel1, DockStyle.Fill, WellsDGV)
        DesignerLayout.DockIn(WellSplitPanel.Panel1, DockStyle.Top, WellsHeadersDGV)
        DesignerLayout.DockIn(WellSplitPanel.Panel2, DockStyle.Fill, dgvWellSummary)
        DesignerLayout.DockIn(WellSplitPanel.Panel2, DockStyle.Top, SummaryLabel)
        DesignerLayout.DockIn(WellSplitPanel.Panel2, DockStyle.Right, dgvWellApproval)
        DesignerLayout.DockIn(WellSplitPanel.Panel2, DockStyle.Top, WellApprovalLabel, WellsLegendPanel)
        DesignerLayout.DockIn(NodesSplitPanel.Panel1, DockStyle.Fill, NodesDGV)
        DesignerLayout.DockIn(NodesSplitPanel.Panel1, DockStyle.Top, NodesHeadersDGV)
        DesignerLayout.DockIn(NodesSplitPanel.Panel2, DockStyle.Right, dgvNodeApproval)
        DesignerLayout.DockIn(NodesSplitPanel.Panel2, DockStyle.Top, NodeApprovalLabel, NodesLegendPanel)
        DesignerLayout.DockIn(ModificationsSplitPanel.Panel1, DockStyle.Fill, ModificationsDGV)
        DesignerLayout.DockIn(ModificationsSplitPanel.Panel1, DockStyle.Top, ModificationsHeadersDGV)
        DesignerLayout.DockIn(ModificationsSplitPanel.Panel2, DockStyle.Right, dgvModificationApproval)
        DesignerLayout.DockIn(ModificationsSplitPanel.Panel2, DockStyle.Top, ModificationApprovalLabel, Panel1)
        For Each s In {WellSplitPanel, NodesSplitPanel, ModificationsSplitPanel} : s.Orientation = Orientation.Horizontal : s.Size = New Size(1000, 600) : s.SplitterDistance = 420 : Next
        DesignerLayout.DockIn(WellsTabPage, DockStyle.Fill, WellSplitPanel)
        DesignerLayout.DockIn(NodesTabPage, DockStyle.Fill, NodesSplitPanel)
        DesignerLayout.DockIn(ModificationsTabPage, DockStyle.Fill, ModificationsSplitPanel)
        TabControl1.TabPages.AddRange({WellsTabPage, NodesTabPage, ModificationsTabPage})
        WellsTabPage.Text = "Wells" : NodesTabPage.Text = "Nodes" : ModificationsTabPage.Text = "Modifications"
        DesignerLayout.DockIn(Me, DockStyle.Fill, TabControl1)
        Size = New Size(1000, 640) : Name = "MACTableForm"
        ResumeLayout(False)
        DesignerLayout.NameAll(Me)
    End Sub

End Class
