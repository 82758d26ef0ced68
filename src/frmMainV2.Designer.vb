Partial Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

    Friend WithEvents SnapToGridToolStripCheckBox As Syncfusion.Windows.Forms.Tools.ToolStripCheckBox
    Friend WithEvents PreventOverlapToolStripCheckBox As Syncfusion.Windows.Forms.Tools.ToolStripCheckBox
    Friend WithEvents RemoveOverlapToolStripButton As ToolStripButton
    Friend WithEvents ToolStripEx3 As Syncfusion.Windows.Forms.Tools.ToolStripEx
    Friend WithEvents DiagramItemFillColorToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImportImageToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectImageFromDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WellTestFromDatabaseToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WelltestFromExcelToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StochasticToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CompareNamesToHistoricalToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CompareNamesInOpenModelsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReadScenarioSettingsToolStripButton As System.Windows.Forms.ToolStripButton

    Friend WithEvents ImpactOfActivityReportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PaymentsReportToolStripButton As System.Windows.Forms.ToolStripButton

    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripLabel6 As ToolStripLabel
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents ToolStripLabel4 As ToolStripLabel
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents ModelsEmptyPanel As Panel
    Friend WithEvents OpenModelButton As Button
    Friend WithEvents NewModelButton As Button
    Friend WithEvents DatabasesEmptyPanel As Panel
    Friend WithEvents Label16 As Label
    Friend WithEvents OpenDatabaseButton As Button
    Friend WithEvents NewFTRSButton As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents ChartsEmptyPanel As Panel
    Friend WithEvents Label17 As Label
    Friend WithEvents ViewFPRChartButton As Button
    Friend WithEvents ViewForecastButton As Button
    Friend WithEvents ReportsEmptyPanel As Panel
    Friend WithEvents Label18 As Label
    Friend WithEvents GasReservesByWellButton As Button
    Friend WithEvents OilReservesByWellButton As Button
    Friend WithEvents CreateFromExcelActivityGroupsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents SaveWithCalcOnFileTabToolStripButton As ToolStripButton
    Friend WithEvents ReleaseNotesToolStripButton As ToolStripButton
End Class
