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
End Class
