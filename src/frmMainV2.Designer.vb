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

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        RibbonControlAdv1 = New Syncfusion.Windows.Forms.Tools.RibbonControlAdv With {.Name = "RibbonControlAdv1"}
        HomeToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "HomeToolStripTabItem", .Text = "Home"}
        ResultsToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "ResultsToolStripTabItem", .Text = "Results"}
        ImportToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "ImportToolStripTabItem", .Text = "Import"}
        ToolsToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "ToolsToolStripTabItem", .Text = "Tools"}
        HelpToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "HelpToolStripTabItem", .Text = "Help"}
        StatusStripEx1 = New Syncfusion.Windows.Forms.Tools.StatusStripEx With {.Name = "StatusStripEx1"}
        ToolStripEx7 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx7", .Text = "Clipboard"}
        ToolStripPanelItem4 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem4"}
        CutToolStripButton = New ToolStripButton With {.Name = "CutToolStripButton", .Text = "Cut", .Image = My.Resources.Cut}
        CopyToolStripSplitButton = New ToolStripSplitButton With {.Name = "CopyToolStripSplitButton", .Text = "Copy", .Image = My.Resources.Copy}
        FormatPainterToolStripButton = New ToolStripButton With {.Name = "FormatPainterToolStripButton", .Text = "Format Painter"}
        CopyToolStripMenuItem = New ToolStripMenuItem With {.Name = "CopyToolStripMenuItem", .Text = "Copy", .Image = My.Resources.Copy}
        CopyAsTextToolStripMenuItem = New ToolStripMenuItem With {.Name = "CopyAsTextToolStripMenuItem", .Text = "Copy as Text"}
        ToolStripEx8 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx8", .Text = "Undo"}
        ToolStripPanelItem5 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem5"}
        UndoToolStripButton = New ToolStripButton With {.Name = "UndoToolStripButton", .Text = "Undo", .Image = My.Resources.Undo}
        RedoToolStripButton = New ToolStripButton With {.Name = "RedoToolStripButton", .Text = "Redo", .Image = My.Resources.Redo}
        ToolStripPanelItem6 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem6"}
        ToolStripEx9 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx9", .Text = "Edit"}
        DialogEditToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "DialogEditToolStripDropDownButton", .Text = "Dialog Edit"}
        EditWellElementToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditWellElementToolStripMenuItem", .Text = "Well Element"}
        EditNodeToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditNodeToolStripMenuItem", .Text = "Node"}
        EditReservoirToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditReservoirToolStripMenuItem", .Text = "Reservoir"}
        TableEditToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "TableEditToolStripDropDownButton", .Text = "Table Edit"}
        TableEditWellElementToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditWellElementToolStripMenuItem", .Text = "Well Element"}
        TableEditNodeToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditNodeToolStripMenuItem", .Text = "Node"}
        TableEditReservoirToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditReservoirToolStripMenuItem", .Text = "Reservoir"}
        AddNewToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "AddNewToolStripDropDownButton", .Text = "Add New"}
        AddNewWellElementToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewWellElementToolStripMenuItem", .Text = "Well Element"}
        AddNewNodeToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewNodeToolStripMenuItem", .Text = "Node"}
        ToolStripPanelItem1 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem1"}
        ToolStripButton6 = New ToolStripButton With {.Name = "ToolStripButton6", .Visible = False}
        ToolStripButton7 = New ToolStripButton With {.Name = "ToolStripButton7", .Visible = False}
        ToolStripButton8 = New ToolStripButton With {.Name = "ToolStripButton8", .Visible = False}
        AddNewReservoirToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewReservoirToolStripMenuItem", .Text = "Reservoir"}
        EditSelectionToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditSelectionToolStripMenuItem", .Text = "Selection"}
        ToolStripSeparator1 = New ToolStripSeparator With {.Name = "ToolStripSeparator1"}
        ToolStripEx11 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx11", .Text = "Model"}
        ToolStripEx12 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx12", .Text = "Forecasts"}
        ModelSettingsToolStripButton = New ToolStripButton With {.Name = "ModelSettingsToolStripButton", .Text = "Model Settings"}
        ToolStripEx13 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx13", .Text = "Reports"}
        OilReservesReportToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "OilReservesReportToolStripDropDownButton", .Text = "Oil Reserves Report"}
        OilReservesSelectionToolStripMenuItem = New ToolStripMenuItem With {.Name = "OilReservesSelectionToolStripMenuItem", .Text = "Selection"}
        ToolStripSeparator2 = New ToolStripSeparator With {.Name = "ToolStripSeparator2"}
        OilReservesByWellToolStripMenuItem = New ToolStripMenuItem With {.Name = "OilReservesByWellToolStripMenuItem", .Text = "By Well"}
        GasReservesReportToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "GasReservesReportToolStripDropDownButton", .Text = "Gas Reserves Report"}
        ToolStripEx14 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx14", .Text = "Charts"}
        ToolStripEx15 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx15", .Text = "Export"}
        OilReservesByReservoirToolStripMenuItem = New ToolStripMenuItem With {.Name = "OilReservesByReservoirToolStripMenuItem", .Text = "By Reservoir"}
        OilReservesByFieldToolStripMenuItem = New ToolStripMenuItem With {.Name = "OilReservesByFieldToolStripMenuItem", .Text = "By Field"}
        GasReservesSelectionToolStripMenuItem = New ToolStripMenuItem With {.Name = "GasReservesSelectionToolStripMenuItem", .Text = "Selection"}
        ToolStripSeparator3 = New ToolStripSeparator With {.Name = "ToolStripSeparator3"}
        GasReservesByWellToolStripMenuItem = New ToolStripMenuItem With {.Name = "GasReservesByWellToolStripMenuItem", .Text = "By Well"}
        GasReservesByReservoirToolStripMenuItem = New ToolStripMenuItem With {.Name = "GasReservesByReservoirToolStripMenuItem", .Text = "By Reservoir"}
        GasReservesByFieldToolStripMenuItem = New ToolStripMenuItem With {.Name = "GasReservesByFieldToolStripMenuItem", .Text = "By Field"}
        ToolStripPanelItem3 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem3"}
        ViewProfilesChartToolStripButton = New ToolStripButton With {.Name = "ViewProfilesChartToolStripButton", .Text = "View Profiles Chart"}
        ToolStripPanelItem2 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem2"}
        ViewFPRChartToolStripButton = New ToolStripButton With {.Name = "ViewFPRChartToolStripButton", .Text = "View FPR Chart"}
        ExportChartAsPictureToolStripButton = New ToolStripButton With {.Name = "ExportChartAsPictureToolStripButton", .Text = "Export Chart as Picture"}
        ExportProfilesToExcelToolStripButton = New ToolStripButton With {.Name = "ExportProfilesToExcelToolStripButton", .Text = "Export Profiles to Excel"}
        ToolStripPanelItem7 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem7"}
        ExportPaymentProfilesToolStripButton = New ToolStripButton With {.Name = "ExportPaymentProfilesToolStripButton", .Text = "Export Payment Profiles"}
        ExportToReservesToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "ExportToReservesToolStripDropDownButton", .Text = "Export to Reserves"}
        VOLTSToolStripMenuItem = New ToolStripMenuItem With {.Name = "VOLTSToolStripMenuItem", .Text = "VOLTS"}
        PHDWinToolStripMenuItem = New ToolStripMenuItem With {.Name = "PHDWinToolStripMenuItem", .Text = "PHDWin"}
        ToolStripEx17 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx17", .Text = "Licence"}
        UpdateLicenseKeyToolStripButton = New ToolStripButton With {.Name = "UpdateLicenseKeyToolStripButton", .Text = "Update License Key"}
        ToolStripEx18 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx18", .Text = "Evvezo"}
        EvvezoHomePageToolStripButton = New ToolStripButton With {.Name = "EvvezoHomePageToolStripButton", .Text = "Evvezo Home Page"}
        CustomerSupportToolStripButton = New ToolStripButton With {.Name = "CustomerSupportToolStripButton", .Text = "Customer Support"}
        ToolStripPanelItem8 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem8"}
        VideoTutorialsToolStripButton = New ToolStripButton With {.Name = "VideoTutorialsToolStripButton", .Text = "Video Tutorials"}
        TechnicalReferenceToolStripButton = New ToolStripButton With {.Name = "TechnicalReferenceToolStripButton", .Text = "Technical Reference"}
        ToolStripEx19 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx19", .Text = "Help"}
        HelpContentsToolStripButton = New ToolStripButton With {.Name = "HelpContentsToolStripButton", .Text = "Help Contents"}
        HelpSearchToolStripButton = New ToolStripButton With {.Name = "HelpSearchToolStripButton", .Text = "Help Search"}
        ToolStripEx20 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx20", .Text = "About"}
        HelpAboutToolStripButton = New ToolStripButton With {.Name = "HelpAboutToolStripButton", .Text = "Help About"}
        HelpCreditsToolStripButton = New ToolStripButton With {.Name = "HelpCreditsToolStripButton", .Text = "Help Credits"}
        ImportVFPTableToolStripButton = New ToolStripButton With {.Name = "ImportVFPTableToolStripButton", .Text = "Import VFP Table"}
        ToolStripEx22 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx22", .Text = "Well Tests"}
        ToolStripEx23 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx23", .Text = "Production Data"}
        ToolStripEx25 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx25", .Text = "Excel"}
        ProdDataFromRSMToolStripButton = New ToolStripButton With {.Name = "ProdDataFromRSMToolStripButton", .Text = "Prod Data from RSM"}
        ProdDataFromDatabaseToolStripButton = New ToolStripButton With {.Name = "ProdDataFromDatabaseToolStripButton", .Text = "Prod Data from Database"}
        ProdDataFromExcelToolStripButton = New ToolStripButton With {.Name = "ProdDataFromExcelToolStripButton", .Text = "Prod Data from Excel", .Image = My.Resources.proddatafromExcel}
        ImportPropertiesFromExcelToolStripButton = New ToolStripButton With {.Name = "ImportPropertiesFromExcelToolStripButton", .Text = "Import Properties from Excel"}
        ToolStripEx26 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx26", .Text = "Other Imports"}
        ImportSpreadsheetToolStripButton = New ToolStripButton With {.Name = "ImportSpreadsheetToolStripButton", .Text = "Import Spreadsheet"}
        ToolStripPanelItem10 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem10"}
        ToolStripEx5 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx5", .Text = "Profiles"}
        AggregateProfilesToolStripButton = New ToolStripButton With {.Name = "AggregateProfilesToolStripButton", .Text = "Aggregate Profiles"}
        UncompressProfileToolStripButton = New ToolStripButton With {.Name = "UncompressProfileToolStripButton", .Text = "Uncompress Profile"}
        ToolStripEx6 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx6", .Text = "Compare"}
        CompareModelsToolStripButton = New ToolStripButton With {.Name = "CompareModelsToolStripButton", .Text = "Compare Models"}
        ToolStripPanelItem14 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem14"}
        ToolStripEx24 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx24", .Text = "Model"}
        AnonymizeModelToolStripButton = New ToolStripButton With {.Name = "AnonymizeModelToolStripButton", .Text = "Anonymize Model", .Image = My.Resources.anonymizemodel}
        ToolStripPanelItem13 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem13"}
        PermissionsToolStripButton = New ToolStripButton With {.Name = "PermissionsToolStripButton", .Text = "Permissions"}
        ResetApprovalsToolStripButton = New ToolStripButton With {.Name = "ResetApprovalsToolStripButton", .Text = "Reset Approvals"}
        DeleteEmptyEntitiesToolStripButton = New ToolStripButton With {.Name = "DeleteEmptyEntitiesToolStripButton", .Text = "Delete Empty Entities"}
        ToolStripPanelItem15 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem15"}
        SpreadsheetExportsToolStripButton = New ToolStripButton With {.Name = "SpreadsheetExportsToolStripButton", .Text = "Spreadsheet Exports"}
        SaveWithCalcOnHomeTabToolStripButton = New ToolStripButton With {.Name = "SaveWithCalcOnHomeTabToolStripButton", .Text = "Save with Calculation"}
        BackStageView1 = New Syncfusion.Windows.Forms.BackStageView(components)
        BackStage1 = New Syncfusion.Windows.Forms.BackStage With {.Name = "BackStage1"}
        MainTabControlAdv = New EvvezoTabControlAdv With {.Name = "MainTabControlAdv"}
        DatabasesTabPageAdv = New EvvezoTabPageAdv With {.Name = "DatabasesTabPageAdv", .Text = "Databases"}
        ModelsTabPageAdv = New EvvezoTabPageAdv With {.Name = "ModelsTabPageAdv", .Text = "Models"}
        ChartsTabPageAdv = New EvvezoTabPageAdv With {.Name = "ChartsTabPageAdv", .Text = "Charts"}
        ReportsTabPageAdv = New EvvezoTabPageAdv With {.Name = "ReportsTabPageAdv", .Text = "Reports"}
        DatabasesDockPage = New FutureGUIDock With {.Name = "DatabasesDockPage"}
        ModelsDockPage = New FutureGUIDock With {.Name = "ModelsDockPage"}
        ChartsDockPage = New FutureGUIDock With {.Name = "ChartsDockPage"}
        ReportsDockPage = New FutureGUIDock With {.Name = "ReportsDockPage"}
        HomeBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "HomeBackStageTab", .Text = "Home"}
        NewBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "NewBackStageTab", .Text = "New"}
        OpenBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "OpenBackStageTab", .Text = "Open"}
        BackStageSeparator1 = New Syncfusion.Windows.Forms.BackStageSeparator With {.Name = "BackStageSeparator1"}
        InfoBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "InfoBackStageTab", .Text = "Info"}
        SaveBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "SaveBackStageTab", .Text = "Save"}
        SaveAsBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "SaveAsBackStageTab", .Text = "Save As"}
        PrintBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "PrintBackStageTab", .Text = "Print"}
        CloseBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "CloseBackStageTab", .Text = "Close"}
        BackStageSeparator2 = New Syncfusion.Windows.Forms.BackStageSeparator With {.Name = "BackStageSeparator2"}
        OptionsBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "OptionsBackStageTab", .Text = "Options"}
        AboutBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "AboutBackStageTab", .Text = "About"}
        BackStageSeparator3 = New Syncfusion.Windows.Forms.BackStageSeparator With {.Name = "BackStageSeparator3"}
        ExitBackStageTab = New Syncfusion.Windows.Forms.BackStageTab With {.Name = "ExitBackStageTab", .Text = "Exit"}
        BackstageHomeBrowseForModelButton = New Button With {.Name = "BackstageHomeBrowseForModelButton", .Text = "Browse for Model"}
        Label3 = New Label With {.Name = "Label3", .Text = "Create a new database"}
        Label2 = New Label With {.Name = "Label2", .Text = "Create a new model"}
        Label1 = New Label With {.Name = "Label1", .Text = "Open a model"}
        BackstageHomeNewFTRSButton = New Button With {.Name = "BackstageHomeNewFTRSButton", .Text = "New FTRS"}
        BackstageHomeNewModelButton = New Button With {.Name = "BackstageHomeNewModelButton", .Text = "New Model"}
        Label6 = New Label With {.Name = "Label6", .Text = "Create a new model or database"}
        BackstageNewFTRLButton = New Button With {.Name = "BackstageNewFTRLButton", .Text = "New FTRL"}
        BackstageNewFTRSButton = New Button With {.Name = "BackstageNewFTRSButton", .Text = "New FTRS"}
        BackstageNewModelButton = New Button With {.Name = "BackstageNewModelButton", .Text = "New Model"}
        BackstageBrowseForDatabaseButton = New Button With {.Name = "BackstageBrowseForDatabaseButton", .Text = "Browse for Database"}
        BackstageBrowseForModelButton = New Button With {.Name = "BackstageBrowseForModelButton", .Text = "Browse for Model"}
        Label4 = New Label With {.Name = "Label4", .Text = "Open a model"}
        Label5 = New Label With {.Name = "Label5", .Text = "Open a database"}
        Label7 = New Label With {.Name = "Label7", .Text = "Information about the active model"}
        Label8 = New Label With {.Name = "Label8", .Text = "Save the active model"}
        Label9 = New Label With {.Name = "Label9", .Text = "Save the active model as"}
        Label10 = New Label With {.Name = "Label10", .Text = "Print"}
        Label11 = New Label With {.Name = "Label11", .Text = "Close the active model"}
        Label12 = New Label With {.Name = "Label12", .Text = "Options"}
        Label13 = New Label With {.Name = "Label13", .Text = "About"}
        Label14 = New Label With {.Name = "Label14", .Text = "Evvezo FUTURE"}
        BackstageSaveAsBrowseForDBButton = New Button With {.Name = "BackstageSaveAsBrowseForDBButton", .Text = "Browse for Database"}
        BackstageSaveAsInCurrentDBButton = New Button With {.Name = "BackstageSaveAsInCurrentDBButton", .Text = "Save in Current Database"}
        HelpProvider1 = New HelpProvider
        ToolStripProgressBar = New Syncfusion.Windows.Forms.Tools.StatusStripProgressBar With {.Name = "ToolStripProgressBar"}
        ToolStripStatusLabel = New Syncfusion.Windows.Forms.Tools.StatusStripLabel With {.Name = "ToolStripStatusLabel", .Text = "Ready"}
        BackstageSaveButton = New Button With {.Name = "BackstageSaveButton", .Text = "Save"}
        BackstageOptionsButton = New Button With {.Name = "BackstageOptionsButton", .Text = "Options"}
        BackstageExitButton = New Button With {.Name = "BackstageExitButton", .Text = "Exit"}
        FileToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "FileToolStripTabItem", .Text = "File"}
        ToolStripEx28 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx28", .Text = "New"}
        NewModelToolStripButton = New ToolStripButton With {.Name = "NewModelToolStripButton", .Text = "New Model"}
        ToolStripPanelItem17 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem17"}
        NewFTRSToolStripButton = New ToolStripButton With {.Name = "NewFTRSToolStripButton", .Text = "New FTRS"}
        NewFTRLToolStripButton = New ToolStripButton With {.Name = "NewFTRLToolStripButton", .Text = "New FTRL"}
        ToolStripEx29 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx29", .Text = "Open"}
        OpenModelToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "OpenModelToolStripDropDownButton", .Text = "Open Model"}
        OpenModelBrowseToolStripMenuItem = New ToolStripMenuItem With {.Name = "OpenModelBrowseToolStripMenuItem", .Text = "Browse..."}
        OpenModelBrowseSeparator = New ToolStripSeparator With {.Name = "OpenModelBrowseSeparator"}
        OpenDatabaseToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "OpenDatabaseToolStripDropDownButton", .Text = "Open Database", .Image = My.Resources.OpenDatabase}
        OpenDatabaseBrowseToolStripMenuItem = New ToolStripMenuItem With {.Name = "OpenDatabaseBrowseToolStripMenuItem", .Text = "Browse..."}
        OpenDatabaseBrowseSeparator = New ToolStripSeparator With {.Name = "OpenDatabaseBrowseSeparator"}
        ToolStripEx30 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx30", .Text = "Save"}
        QuickSaveToolStripButton = New ToolStripButton With {.Name = "QuickSaveToolStripButton", .Text = "Quick Save"}
        SaveAsToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "SaveAsToolStripDropDownButton", .Text = "Save As", .Image = My.Resources.SaveAs}
        SaveAsBrowseToolStripMenuItem = New ToolStripMenuItem With {.Name = "SaveAsBrowseToolStripMenuItem", .Text = "Browse..."}
        SaveAsBrowseSeparator = New ToolStripSeparator With {.Name = "SaveAsBrowseSeparator"}
        ToolStripEx32 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx32", .Text = "Exit"}
        ExitToolStripButton = New ToolStripButton With {.Name = "ExitToolStripButton", .Text = "Exit", .Image = My.Resources._Exit}
        FuturesImageListAdv = New Syncfusion.Windows.Forms.Tools.ImageListAdv(components)
        CreateFromExcelToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "CreateFromExcelToolStripDropDownButton", .Text = "Create from Excel", .Image = My.Resources.createFromExcel}
        CreateFromExcelWellsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelWellsToolStripMenuItem", .Text = "Wells"}
        CreateFromExcelReservoirsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelReservoirsToolStripMenuItem", .Text = "Reservoirs"}
        ToolStripEx35 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx35", .Text = "Approvals and Users"}
        ModelApprovalsToolStripButton = New ToolStripButton With {.Name = "ModelApprovalsToolStripButton", .Text = "Model Approvals"}
        ToolStripPanelItem11 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem11"}
        UsersAndAdminsToolStripButton = New ToolStripButton With {.Name = "UsersAndAdminsToolStripButton", .Text = "Users and Admins"}
        RemoveUserLockToolStripButton = New ToolStripButton With {.Name = "RemoveUserLockToolStripButton", .Text = "Remove User Lock"}
        ChangeModelPermissionsToolStripButton = New ToolStripButton With {.Name = "ChangeModelPermissionsToolStripButton", .Text = "Change Model Permissions"}
        ToolStripEx34 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx34", .Text = "Databases"}
        SearchForModelToolStripButton = New ToolStripButton With {.Name = "SearchForModelToolStripButton", .Text = "Search for Model"}
        RefreshAllDBConnectionsToolStripButton = New ToolStripButton With {.Name = "RefreshAllDBConnectionsToolStripButton", .Text = "Refresh All DB Connections"}
        ToolStripPanelItem12 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem12"}
        ChangeDBItemNameToolStripButton = New ToolStripButton With {.Name = "ChangeDBItemNameToolStripButton", .Text = "Change DB Item Name"}
        ChangeSpectreGUIDToolStripButton = New ToolStripButton With {.Name = "ChangeSpectreGUIDToolStripButton", .Text = "Change Spectre GUID"}
        RunMaintenanceNowToolStripButton = New ToolStripButton With {.Name = "RunMaintenanceNowToolStripButton", .Text = "Run Maintenance Now"}
        ToolStripPanelItem9 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem9"}
        ToolStripButton3 = New ToolStripButton With {.Name = "ToolStripButton3", .Visible = False}
        ToolStripButton4 = New ToolStripButton With {.Name = "ToolStripButton4", .Visible = False}
        ToolStripButton5 = New ToolStripButton With {.Name = "ToolStripButton5", .Visible = False}
        EditCategorizationToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditCategorizationToolStripMenuItem", .Text = "Categorization"}
        EditActivityGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditActivityGroupToolStripMenuItem", .Text = "Activity Group"}
        EditReportingGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditReportingGroupToolStripMenuItem", .Text = "Reporting Group"}
        ToolStripSeparator7 = New ToolStripSeparator With {.Name = "ToolStripSeparator7"}
        EditHCFieldToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditHCFieldToolStripMenuItem", .Text = "HC Field"}
        EditInterTankFlowToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditInterTankFlowToolStripMenuItem", .Text = "Inter Tank Flow"}
        EditNetworkToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditNetworkToolStripMenuItem", .Text = "Network"}
        ToolStripSeparator8 = New ToolStripSeparator With {.Name = "ToolStripSeparator8"}
        EditPlannedChangeToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditPlannedChangeToolStripMenuItem", .Text = "Planned Change"}
        EditCurbToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditCurbToolStripMenuItem", .Text = "Curb"}
        EditWorkSequenceToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditWorkSequenceToolStripMenuItem", .Text = "Work Sequence"}
        ToolStripSeparator9 = New ToolStripSeparator With {.Name = "ToolStripSeparator9"}
        EditRecurrentPaymentToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditRecurrentPaymentToolStripMenuItem", .Text = "Recurrent Payment"}
        EditSpreadsheetCalculationToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditSpreadsheetCalculationToolStripMenuItem", .Text = "Spreadsheet Calculation"}
        TableEditSelectionToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditSelectionToolStripMenuItem", .Text = "Selection"}
        ToolStripSeparator10 = New ToolStripSeparator With {.Name = "ToolStripSeparator10"}
        TableEditCategorizationToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditCategorizationToolStripMenuItem", .Text = "Categorization"}
        TableEditActivityGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditActivityGroupToolStripMenuItem", .Text = "Activity Group"}
        TableEditReportingGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditReportingGroupToolStripMenuItem", .Text = "Reporting Group"}
        ToolStripSeparator11 = New ToolStripSeparator With {.Name = "ToolStripSeparator11"}
        TableEditHCFieldToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditHCFieldToolStripMenuItem", .Text = "HC Field"}
        TableEditInterTankFlowToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditInterTankFlowToolStripMenuItem", .Text = "Inter Tank Flow"}
        TableEditNetworkToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditNetworkToolStripMenuItem", .Text = "Network"}
        ToolStripSeparator12 = New ToolStripSeparator With {.Name = "ToolStripSeparator12"}
        TableEditPlannedChangeToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditPlannedChangeToolStripMenuItem", .Text = "Planned Change"}
        TableEditCurbToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditCurbToolStripMenuItem", .Text = "Curb"}
        TableEditWorkSequenceToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditWorkSequenceToolStripMenuItem", .Text = "Work Sequence"}
        ToolStripSeparator13 = New ToolStripSeparator With {.Name = "ToolStripSeparator13"}
        TableEditRecurrentPaymentToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditRecurrentPaymentToolStripMenuItem", .Text = "Recurrent Payment"}
        TableEditSpreadsheetCalculationToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditSpreadsheetCalculationToolStripMenuItem", .Text = "Spreadsheet Calculation"}
        AddNewCategorizationToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewCategorizationToolStripMenuItem", .Text = "Categorization"}
        AddNewActivityGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewActivityGroupToolStripMenuItem", .Text = "Activity Group"}
        AddNewReportingGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewReportingGroupToolStripMenuItem", .Text = "Reporting Group"}
        ToolStripSeparator14 = New ToolStripSeparator With {.Name = "ToolStripSeparator14"}
        AddNewHCFieldToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewHCFieldToolStripMenuItem", .Text = "HC Field"}
        AddNewInterTankFlowToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewInterTankFlowToolStripMenuItem", .Text = "Inter Tank Flow"}
        AddNewNetworkToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewNetworkToolStripMenuItem", .Text = "Network"}
        ToolStripSeparator15 = New ToolStripSeparator With {.Name = "ToolStripSeparator15"}
        AddNewPlannedChangeToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewPlannedChangeToolStripMenuItem", .Text = "Planned Change"}
        AddNewCurbToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewCurbToolStripMenuItem", .Text = "Curb"}
        AddNewWorkSequenceToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewWorkSequenceToolStripMenuItem", .Text = "Work Sequence"}
        ToolStripSeparator16 = New ToolStripSeparator With {.Name = "ToolStripSeparator16"}
        AddNewRecurrentPaymentToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewRecurrentPaymentToolStripMenuItem", .Text = "Recurrent Payment"}
        AddNewSpreadsheetCalculationToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewSpreadsheetCalculationToolStripMenuItem", .Text = "Spreadsheet Calculation"}
        CreateFromExcelCategoryMembershipToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelCategoryMembershipToolStripMenuItem", .Text = "Category Membership"}
        CreateFromExcelHCFieldsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelHCFieldsToolStripMenuItem", .Text = "HC Fields"}
        CreateFromExcelPlannedChangesToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelPlannedChangesToolStripMenuItem", .Text = "Planned Changes"}
        CreateFromExcelCurbsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelCurbsToolStripMenuItem", .Text = "Curbs"}
        CreateFromExcelProjectsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelProjectsToolStripMenuItem", .Text = "Projects"}
        CreateFromExcelNodesToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelNodesToolStripMenuItem", .Text = "Nodes"}
        ToolStripSeparator17 = New ToolStripSeparator With {.Name = "ToolStripSeparator17"}
        PasteToolStripSplitButton = New ToolStripSplitButton With {.Name = "PasteToolStripSplitButton", .Text = "Paste", .Image = My.Resources.Paste}
        PasteToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteToolStripMenuItem", .Text = "Paste", .Image = My.Resources.Paste}
        PasteAsTextToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteAsTextToolStripMenuItem", .Text = "Paste as Text"}
        PasteFormatToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteFormatToolStripMenuItem", .Text = "Paste Format"}
        EditProductionInjectionLinkToolStripMenuItem = New ToolStripMenuItem With {.Name = "EditProductionInjectionLinkToolStripMenuItem", .Text = "Production Injection Link"}
        TableEditProductionInjectionLinkToolStripMenuItem = New ToolStripMenuItem With {.Name = "TableEditProductionInjectionLinkToolStripMenuItem", .Text = "Production Injection Link"}
        AddNewProductionInjectionLinkToolStripMenuItem = New ToolStripMenuItem With {.Name = "AddNewProductionInjectionLinkToolStripMenuItem", .Text = "Production Injection Link"}
        ToolStripSeparator19 = New ToolStripSeparator With {.Name = "ToolStripSeparator19"}
        ExportMapToolStripButton = New ToolStripButton With {.Name = "ExportMapToolStripButton", .Text = "Export Map"}
        ExportViewToolStripButton = New ToolStripButton With {.Name = "ExportViewToolStripButton", .Text = "Export View"}
        DiagramItemShapeToolStripButton = New ToolStripButton With {.Name = "DiagramItemShapeToolStripButton", .Text = "Diagram Item Shape"}
        RotateLeftToolStripButton = New ToolStripButton With {.Name = "RotateLeftToolStripButton", .Text = "Rotate Left", .Image = My.Resources.RotateLeft}
        RotateRightToolStripButton = New ToolStripButton With {.Name = "RotateRightToolStripButton", .Text = "Rotate Right", .Image = My.Resources.RotateRight}
        ChatBotToolStripButton = New ToolStripButton With {.Name = "ChatBotToolStripButton", .Text = "Chat Bot", .Image = My.Resources.chatbot}
        PasteWithoutChildNodesToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteWithoutChildNodesToolStripMenuItem", .Text = "Paste Without Child Nodes"}
        UndoListToolStripButton = New ToolStripButton With {.Name = "UndoListToolStripButton", .Text = "Undo List"}
        OpenPreviousVersionOfModelToolStripButton = New ToolStripButton With {.Name = "OpenPreviousVersionOfModelToolStripButton", .Text = "Open Previous Version of Model"}
        DebugToolStripEx = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "DebugToolStripEx", .Text = "Debug"}
        DebugToggleToolStripButton = New ToolStripButton With {.Name = "DebugToggleToolStripButton", .Text = "Debug Toggle"}
        DebugButtonToolStripButton = New ToolStripButton With {.Name = "DebugButtonToolStripButton", .Text = "Debug"}
        ToolStripEx33 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx33", .Text = "Settings"}
        OptionsToolStripButton = New ToolStripButton With {.Name = "OptionsToolStripButton", .Text = "Options"}
        ViewSessionLogToolStripSplitButton = New ToolStripSplitButton With {.Name = "ViewSessionLogToolStripSplitButton", .Text = "View Session Log"}
        SessionLogToolStripMenuItem = New ToolStripMenuItem With {.Name = "SessionLogToolStripMenuItem", .Text = "Session Log"}
        LogOfCurrentCalculationRunToolStripMenuItem = New ToolStripMenuItem With {.Name = "LogOfCurrentCalculationRunToolStripMenuItem", .Text = "Log of Current Calculation Run"}
        CloseToolStripButton = New ToolStripButton With {.Name = "CloseToolStripButton", .Text = "Close", .Image = My.Resources.Close}
        MapLayoutToolStripTabItem = New Syncfusion.Windows.Forms.Tools.ToolStripTabItem With {.Name = "MapLayoutToolStripTabItem", .Text = "Map Layout"}
        ToolStripEx1 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx1", .Text = "Calculate"}
        ToolStripEx2 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx2", .Text = "Map"}
        ToolStripEx4 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx4", .Text = "Scenarios"}
        ScenariosToolStripButton = New ToolStripButton With {.Name = "ScenariosToolStripButton", .Text = "Scenarios", .Image = My.Resources.scenarios}
        ToolStripEx10 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx10", .Text = "Projects"}
        ProjectsToolStripButton = New ToolStripButton With {.Name = "ProjectsToolStripButton", .Text = "Projects", .Image = My.Resources.projects}
        AlignmentToolStripEx = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "AlignmentToolStripEx", .Text = "Alignment"}
        ReadNetworkLayoutToolStripButton = New ToolStripButton With {.Name = "ReadNetworkLayoutToolStripButton", .Text = "Read Network Layout"}
        ToolStripButton10 = New ToolStripButton With {.Name = "ToolStripButton10", .Visible = False}
        ForecastsToolStripButton = New ToolStripButton With {.Name = "ForecastsToolStripButton", .Text = "Forecasts"}
        DifferenceForecastToolStripButton = New ToolStripButton With {.Name = "DifferenceForecastToolStripButton", .Text = "Difference Forecast"}
        ReadScenarioSettingsToolStripPanelItem = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ReadScenarioSettingsToolStripPanelItem"}
        AssignToProjectToolStripButton = New ToolStripButton With {.Name = "AssignToProjectToolStripButton", .Text = "Assign to Project", .Image = My.Resources.AssignToProject}
        SaveAsCurrentDBSeparator = New ToolStripSeparator With {.Name = "SaveAsCurrentDBSeparator"}
        OpenFromCurrentDatabaseToolStripMenuItem = New ToolStripMenuItem With {.Name = "OpenFromCurrentDatabaseToolStripMenuItem", .Text = "From current database"}
        OpenFromCurrentDatabaseSeparator = New ToolStripSeparator With {.Name = "OpenFromCurrentDatabaseSeparator"}
        OpenCurrentDatabaseToolStripMenuItem = New ToolStripMenuItem With {.Name = "OpenCurrentDatabaseToolStripMenuItem", .Text = "Current Database"}
        OpenCurrentDatabaseSeparator = New ToolStripSeparator With {.Name = "OpenCurrentDatabaseSeparator"}
        SaveAsToCurrentDatabaseToolStripMenuItem = New ToolStripMenuItem With {.Name = "SaveAsToCurrentDatabaseToolStripMenuItem", .Text = "To Current Database"}
        BackgroundColorToolStripButton = New ToolStripButton With {.Name = "BackgroundColorToolStripButton", .Text = "Background Color", .Image = My.Resources.BackgroundColor}
        BackgroundImageToolStripDropDownButton = New ToolStripDropDownButton With {.Name = "BackgroundImageToolStripDropDownButton", .Text = "Background Image"}
        SelectImageFromFileToolStripMenuItem = New ToolStripMenuItem With {.Name = "SelectImageFromFileToolStripMenuItem", .Text = "Select Image from File"}
        RemoveBackgroundToolStripMenuItem = New ToolStripMenuItem With {.Name = "RemoveBackgroundToolStripMenuItem", .Text = "Remove Background"}
        LockBackgroundImageToolStripMenuItem = New ToolStripMenuItem With {.Name = "LockBackgroundImageToolStripMenuItem", .Text = "Lock Background Image", .CheckOnClick = True}
        ToolStripPanelItem19 = New Syncfusion.Windows.Forms.Tools.ToolStripPanelItem With {.Name = "ToolStripPanelItem19"}
        ShowGridlinesToolStripCheckBox = New Syncfusion.Windows.Forms.Tools.ToolStripCheckBox With {.Name = "ShowGridlinesToolStripCheckBox", .Text = "Show Gridlines"}
        SnapToGridToolStripCheckBox = New Syncfusion.Windows.Forms.Tools.ToolStripCheckBox With {.Name = "SnapToGridToolStripCheckBox", .Text = "Snap to Grid"}
        PreventOverlapToolStripCheckBox = New Syncfusion.Windows.Forms.Tools.ToolStripCheckBox With {.Name = "PreventOverlapToolStripCheckBox", .Text = "Prevent Overlap"}
        RemoveOverlapToolStripButton = New ToolStripButton With {.Name = "RemoveOverlapToolStripButton", .Text = "Remove Overlap", .Image = My.Resources.RemoveOverlap}
        ToolStripEx3 = New Syncfusion.Windows.Forms.Tools.ToolStripEx With {.Name = "ToolStripEx3", .Text = "Map Items"}
        DiagramItemFillColorToolStripButton = New ToolStripButton With {.Name = "DiagramItemFillColorToolStripButton", .Text = "Diagram Item Fill Color"}
        ImportImageToolStripButton = New ToolStripButton With {.Name = "ImportImageToolStripButton", .Text = "Import Image"}
        ToolStripSeparator5 = New ToolStripSeparator With {.Name = "ToolStripSeparator5"}
        ToolStripSeparator4 = New ToolStripSeparator With {.Name = "ToolStripSeparator4"}
        SelectImageFromDatabaseToolStripMenuItem = New ToolStripMenuItem With {.Name = "SelectImageFromDatabaseToolStripMenuItem", .Text = "Select Image from Database"}
        WellTestFromDatabaseToolStripButton = New ToolStripButton With {.Name = "WellTestFromDatabaseToolStripButton", .Text = "Well Test from Database"}
        WelltestFromExcelToolStripButton = New ToolStripButton With {.Name = "WelltestFromExcelToolStripButton", .Text = "Welltest from Excel", .Image = My.Resources.welltestfromExcel}
        StochasticToolStripButton = New ToolStripButton With {.Name = "StochasticToolStripButton", .Text = "Stochastic"}
        CompareNamesToHistoricalToolStripButton = New ToolStripButton With {.Name = "CompareNamesToHistoricalToolStripButton", .Text = "Compare Names to Historical"}
        CompareNamesInOpenModelsToolStripButton = New ToolStripButton With {.Name = "CompareNamesInOpenModelsToolStripButton", .Text = "Compare Names in Open Models"}
        ReadScenarioSettingsToolStripButton = New ToolStripButton With {.Name = "ReadScenarioSettingsToolStripButton", .Text = "Read Scenario Settings"}
        ImpactOfActivityReportToolStripButton = New ToolStripButton With {.Name = "ImpactOfActivityReportToolStripButton", .Text = "Impact of Activity Report"}
        PaymentsReportToolStripButton = New ToolStripButton With {.Name = "PaymentsReportToolStripButton", .Text = "Payments Report"}
        ToolStripLabel1 = New ToolStripLabel With {.Name = "ToolStripLabel1", .Visible = False}
        ToolStripLabel6 = New ToolStripLabel With {.Name = "ToolStripLabel6", .Visible = False}
        ToolStripLabel2 = New ToolStripLabel With {.Name = "ToolStripLabel2", .Visible = False}
        ToolStripLabel3 = New ToolStripLabel With {.Name = "ToolStripLabel3", .Visible = False}
        ToolStripLabel4 = New ToolStripLabel With {.Name = "ToolStripLabel4", .Visible = False}
        ToolStripLabel5 = New ToolStripLabel With {.Name = "ToolStripLabel5", .Visible = False}
        ModelsEmptyPanel = New Panel With {.Name = "ModelsEmptyPanel"}
        OpenModelButton = New Button With {.Name = "OpenModelButton", .Text = "Open Model"}
        NewModelButton = New Button With {.Name = "NewModelButton", .Text = "New Model"}
        DatabasesEmptyPanel = New Panel With {.Name = "DatabasesEmptyPanel"}
        Label16 = New Label With {.Name = "Label16", .Text = "No database is open."}
        OpenDatabaseButton = New Button With {.Name = "OpenDatabaseButton", .Text = "Open Database"}
        NewFTRSButton = New Button With {.Name = "NewFTRSButton", .Text = "New FTRS"}
        Label15 = New Label With {.Name = "Label15", .Text = "No model is open."}
        ChartsEmptyPanel = New Panel With {.Name = "ChartsEmptyPanel"}
        Label17 = New Label With {.Name = "Label17", .Text = "No chart is shown."}
        ViewFPRChartButton = New Button With {.Name = "ViewFPRChartButton", .Text = "View FPR Chart"}
        ViewForecastButton = New Button With {.Name = "ViewForecastButton", .Text = "View Forecast"}
        ReportsEmptyPanel = New Panel With {.Name = "ReportsEmptyPanel"}
        Label18 = New Label With {.Name = "Label18", .Text = "No report is shown."}
        GasReservesByWellButton = New Button With {.Name = "GasReservesByWellButton", .Text = "Gas Reserves by Well"}
        OilReservesByWellButton = New Button With {.Name = "OilReservesByWellButton", .Text = "Oil Reserves by Well"}
        CreateFromExcelActivityGroupsToolStripMenuItem = New ToolStripMenuItem With {.Name = "CreateFromExcelActivityGroupsToolStripMenuItem", .Text = "Activity Groups"}
        ToolStripSeparator18 = New ToolStripSeparator With {.Name = "ToolStripSeparator18"}
        ToolStripSeparator6 = New ToolStripSeparator With {.Name = "ToolStripSeparator6"}
        SaveWithCalcOnFileTabToolStripButton = New ToolStripButton With {.Name = "SaveWithCalcOnFileTabToolStripButton", .Text = "Save with Calculation"}
        ReleaseNotesToolStripButton = New ToolStripButton With {.Name = "ReleaseNotesToolStripButton", .Text = "Release Notes"}
        ToolStripProgressBar.Visible = False
        StatusStripEx1.Items.AddRange(New ToolStripItem() {ToolStripStatusLabel, ToolStripProgressBar})
        OpenModelToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {OpenFromCurrentDatabaseToolStripMenuItem, OpenFromCurrentDatabaseSeparator, OpenModelBrowseSeparator, OpenModelBrowseToolStripMenuItem})
        OpenDatabaseToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {OpenCurrentDatabaseToolStripMenuItem, OpenCurrentDatabaseSeparator, OpenDatabaseBrowseSeparator, OpenDatabaseBrowseToolStripMenuItem})
        SaveAsToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {SaveAsToCurrentDatabaseToolStripMenuItem, SaveAsCurrentDBSeparator, SaveAsBrowseSeparator, SaveAsBrowseToolStripMenuItem})
        CopyToolStripSplitButton.DropDownItems.AddRange(New ToolStripItem() {CopyToolStripMenuItem, CopyAsTextToolStripMenuItem})
        PasteToolStripSplitButton.DropDownItems.AddRange(New ToolStripItem() {PasteToolStripMenuItem, PasteAsTextToolStripMenuItem, PasteFormatToolStripMenuItem, PasteWithoutChildNodesToolStripMenuItem})
        DialogEditToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {EditSelectionToolStripMenuItem, ToolStripSeparator1, EditWellElementToolStripMenuItem, EditNodeToolStripMenuItem, EditReservoirToolStripMenuItem, EditProductionInjectionLinkToolStripMenuItem, ToolStripSeparator19, EditCategorizationToolStripMenuItem, EditActivityGroupToolStripMenuItem, EditReportingGroupToolStripMenuItem, ToolStripSeparator7, EditHCFieldToolStripMenuItem, EditInterTankFlowToolStripMenuItem, EditNetworkToolStripMenuItem, ToolStripSeparator8, EditPlannedChangeToolStripMenuItem, EditCurbToolStripMenuItem, EditWorkSequenceToolStripMenuItem, ToolStripSeparator9, EditRecurrentPaymentToolStripMenuItem, EditSpreadsheetCalculationToolStripMenuItem})
        TableEditToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {TableEditSelectionToolStripMenuItem, ToolStripSeparator10, TableEditWellElementToolStripMenuItem, TableEditNodeToolStripMenuItem, TableEditReservoirToolStripMenuItem, TableEditProductionInjectionLinkToolStripMenuItem, ToolStripSeparator18, TableEditCategorizationToolStripMenuItem, TableEditActivityGroupToolStripMenuItem, TableEditReportingGroupToolStripMenuItem, ToolStripSeparator11, TableEditHCFieldToolStripMenuItem, TableEditInterTankFlowToolStripMenuItem, TableEditNetworkToolStripMenuItem, ToolStripSeparator12, TableEditPlannedChangeToolStripMenuItem, TableEditCurbToolStripMenuItem, TableEditWorkSequenceToolStripMenuItem, ToolStripSeparator13, TableEditRecurrentPaymentToolStripMenuItem, TableEditSpreadsheetCalculationToolStripMenuItem})
        AddNewToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {AddNewWellElementToolStripMenuItem, AddNewNodeToolStripMenuItem, AddNewReservoirToolStripMenuItem, AddNewProductionInjectionLinkToolStripMenuItem, ToolStripSeparator6, AddNewCategorizationToolStripMenuItem, AddNewActivityGroupToolStripMenuItem, AddNewReportingGroupToolStripMenuItem, ToolStripSeparator14, AddNewHCFieldToolStripMenuItem, AddNewInterTankFlowToolStripMenuItem, AddNewNetworkToolStripMenuItem, ToolStripSeparator15, AddNewPlannedChangeToolStripMenuItem, AddNewCurbToolStripMenuItem, AddNewWorkSequenceToolStripMenuItem, ToolStripSeparator16, AddNewRecurrentPaymentToolStripMenuItem, AddNewSpreadsheetCalculationToolStripMenuItem})
        OilReservesReportToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {OilReservesSelectionToolStripMenuItem, ToolStripSeparator2, OilReservesByWellToolStripMenuItem, OilReservesByReservoirToolStripMenuItem, OilReservesByFieldToolStripMenuItem})
        GasReservesReportToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {GasReservesSelectionToolStripMenuItem, ToolStripSeparator3, GasReservesByWellToolStripMenuItem, GasReservesByReservoirToolStripMenuItem, GasReservesByFieldToolStripMenuItem})
        ExportToReservesToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {VOLTSToolStripMenuItem, PHDWinToolStripMenuItem})
        CreateFromExcelToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {CreateFromExcelWellsToolStripMenuItem, CreateFromExcelReservoirsToolStripMenuItem, CreateFromExcelNodesToolStripMenuItem, CreateFromExcelHCFieldsToolStripMenuItem, CreateFromExcelActivityGroupsToolStripMenuItem, ToolStripSeparator17, CreateFromExcelCategoryMembershipToolStripMenuItem, CreateFromExcelPlannedChangesToolStripMenuItem, CreateFromExcelCurbsToolStripMenuItem, CreateFromExcelProjectsToolStripMenuItem})
        BackgroundImageToolStripDropDownButton.DropDownItems.AddRange(New ToolStripItem() {SelectImageFromFileToolStripMenuItem, SelectImageFromDatabaseToolStripMenuItem, ToolStripSeparator4, RemoveBackgroundToolStripMenuItem, ToolStripSeparator5, LockBackgroundImageToolStripMenuItem})
        ViewSessionLogToolStripSplitButton.DropDownItems.AddRange(New ToolStripItem() {SessionLogToolStripMenuItem, LogOfCurrentCalculationRunToolStripMenuItem})
        ToolStripPanelItem17.Items.AddRange(New ToolStripItem() {NewFTRSToolStripButton, NewFTRLToolStripButton})
        ToolStripPanelItem11.Items.AddRange(New ToolStripItem() {UsersAndAdminsToolStripButton, RemoveUserLockToolStripButton, ChangeModelPermissionsToolStripButton})
        ToolStripPanelItem12.Items.AddRange(New ToolStripItem() {ChangeDBItemNameToolStripButton, ChangeSpectreGUIDToolStripButton, RunMaintenanceNowToolStripButton})
        ToolStripPanelItem9.Items.AddRange(New ToolStripItem() {ToolStripButton3, ToolStripButton4, ToolStripButton5})
        ToolStripPanelItem4.Items.AddRange(New ToolStripItem() {CutToolStripButton, CopyToolStripSplitButton, FormatPainterToolStripButton})
        ToolStripPanelItem5.Items.AddRange(New ToolStripItem() {UndoToolStripButton, RedoToolStripButton})
        ToolStripPanelItem6.Items.AddRange(New ToolStripItem() {UndoListToolStripButton})
        ToolStripPanelItem1.Items.AddRange(New ToolStripItem() {ToolStripButton6, ToolStripButton7, ToolStripButton8})
        ToolStripPanelItem13.Items.AddRange(New ToolStripItem() {PermissionsToolStripButton, ResetApprovalsToolStripButton, DeleteEmptyEntitiesToolStripButton})
        ToolStripPanelItem15.Items.AddRange(New ToolStripItem() {SaveWithCalcOnHomeTabToolStripButton, SpreadsheetExportsToolStripButton})
        ReadScenarioSettingsToolStripPanelItem.Items.AddRange(New ToolStripItem() {ReadScenarioSettingsToolStripButton})
        ToolStripPanelItem19.Items.AddRange(New ToolStripItem() {ShowGridlinesToolStripCheckBox, SnapToGridToolStripCheckBox, PreventOverlapToolStripCheckBox})
        ToolStripPanelItem3.Items.AddRange(New ToolStripItem() {ViewProfilesChartToolStripButton, ViewFPRChartToolStripButton})
        ToolStripPanelItem2.Items.AddRange(New ToolStripItem() {ExportChartAsPictureToolStripButton, ExportProfilesToExcelToolStripButton})
        ToolStripPanelItem7.Items.AddRange(New ToolStripItem() {ExportPaymentProfilesToolStripButton, ExportToReservesToolStripDropDownButton})
        ToolStripPanelItem10.Items.AddRange(New ToolStripItem() {AggregateProfilesToolStripButton, UncompressProfileToolStripButton})
        ToolStripPanelItem14.Items.AddRange(New ToolStripItem() {CompareNamesToHistoricalToolStripButton, CompareNamesInOpenModelsToolStripButton})
        ToolStripPanelItem8.Items.AddRange(New ToolStripItem() {VideoTutorialsToolStripButton, TechnicalReferenceToolStripButton})
        ToolStripEx28.Items.AddRange(New ToolStripItem() {NewModelToolStripButton, ToolStripPanelItem17})
        ToolStripEx29.Items.AddRange(New ToolStripItem() {OpenModelToolStripDropDownButton, OpenDatabaseToolStripDropDownButton, OpenPreviousVersionOfModelToolStripButton})
        ToolStripEx30.Items.AddRange(New ToolStripItem() {QuickSaveToolStripButton, SaveAsToolStripDropDownButton, SaveWithCalcOnFileTabToolStripButton, CloseToolStripButton})
        ToolStripEx35.Items.AddRange(New ToolStripItem() {ModelApprovalsToolStripButton, ToolStripPanelItem11})
        ToolStripEx34.Items.AddRange(New ToolStripItem() {SearchForModelToolStripButton, RefreshAllDBConnectionsToolStripButton, ToolStripPanelItem12, ToolStripPanelItem9})
        ToolStripEx32.Items.AddRange(New ToolStripItem() {ExitToolStripButton})
        ToolStripEx7.Items.AddRange(New ToolStripItem() {PasteToolStripSplitButton, ToolStripPanelItem4})
        ToolStripEx8.Items.AddRange(New ToolStripItem() {ToolStripPanelItem5, ToolStripPanelItem6})
        ToolStripEx9.Items.AddRange(New ToolStripItem() {DialogEditToolStripDropDownButton, TableEditToolStripDropDownButton, AddNewToolStripDropDownButton, ToolStripPanelItem1})
        ToolStripEx11.Items.AddRange(New ToolStripItem() {ModelSettingsToolStripButton, ToolStripPanelItem13})
        ToolStripEx12.Items.AddRange(New ToolStripItem() {ForecastsToolStripButton, StochasticToolStripButton, DifferenceForecastToolStripButton})
        ToolStripEx1.Items.AddRange(New ToolStripItem() {ToolStripPanelItem15})
        ToolStripEx4.Items.AddRange(New ToolStripItem() {ScenariosToolStripButton, ReadScenarioSettingsToolStripPanelItem})
        ToolStripEx10.Items.AddRange(New ToolStripItem() {ProjectsToolStripButton, AssignToProjectToolStripButton})
        ToolStripEx2.Items.AddRange(New ToolStripItem() {BackgroundColorToolStripButton, BackgroundImageToolStripDropDownButton, ExportMapToolStripButton, ExportViewToolStripButton})
        ToolStripEx3.Items.AddRange(New ToolStripItem() {DiagramItemFillColorToolStripButton, DiagramItemShapeToolStripButton, RotateLeftToolStripButton, RotateRightToolStripButton})
        AlignmentToolStripEx.Items.AddRange(New ToolStripItem() {ToolStripPanelItem19, RemoveOverlapToolStripButton, ReadNetworkLayoutToolStripButton, ToolStripButton10})
        ToolStripEx13.Items.AddRange(New ToolStripItem() {OilReservesReportToolStripDropDownButton, GasReservesReportToolStripDropDownButton, ImpactOfActivityReportToolStripButton, PaymentsReportToolStripButton, ToolStripLabel1, ToolStripLabel2, ToolStripLabel3, ToolStripLabel4, ToolStripLabel5, ToolStripLabel6})
        ToolStripEx14.Items.AddRange(New ToolStripItem() {ToolStripPanelItem3})
        ToolStripEx15.Items.AddRange(New ToolStripItem() {ToolStripPanelItem2, ToolStripPanelItem7})
        ToolStripEx22.Items.AddRange(New ToolStripItem() {WelltestFromExcelToolStripButton, WellTestFromDatabaseToolStripButton})
        ToolStripEx23.Items.AddRange(New ToolStripItem() {ProdDataFromExcelToolStripButton, ProdDataFromDatabaseToolStripButton, ProdDataFromRSMToolStripButton})
        ToolStripEx25.Items.AddRange(New ToolStripItem() {ImportPropertiesFromExcelToolStripButton, CreateFromExcelToolStripDropDownButton})
        ToolStripEx26.Items.AddRange(New ToolStripItem() {ImportVFPTableToolStripButton, ImportImageToolStripButton, ImportSpreadsheetToolStripButton})
        ToolStripEx5.Items.AddRange(New ToolStripItem() {ToolStripPanelItem10})
        ToolStripEx6.Items.AddRange(New ToolStripItem() {CompareModelsToolStripButton, ToolStripPanelItem14})
        ToolStripEx24.Items.AddRange(New ToolStripItem() {AnonymizeModelToolStripButton})
        ToolStripEx33.Items.AddRange(New ToolStripItem() {OptionsToolStripButton, ViewSessionLogToolStripSplitButton})
        ToolStripEx17.Items.AddRange(New ToolStripItem() {UpdateLicenseKeyToolStripButton})
        DebugToolStripEx.Items.AddRange(New ToolStripItem() {DebugToggleToolStripButton, DebugButtonToolStripButton})
        ToolStripEx18.Items.AddRange(New ToolStripItem() {EvvezoHomePageToolStripButton, CustomerSupportToolStripButton, ChatBotToolStripButton, ToolStripPanelItem8})
        ToolStripEx19.Items.AddRange(New ToolStripItem() {HelpContentsToolStripButton, HelpSearchToolStripButton, ReleaseNotesToolStripButton})
        ToolStripEx20.Items.AddRange(New ToolStripItem() {HelpAboutToolStripButton, HelpCreditsToolStripButton})
        AlignmentToolStripEx.ShowLauncher = True
        RibbonControlAdv1.Header.AddMainItem(FileToolStripTabItem) : FileToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx28, ToolStripEx29, ToolStripEx30, ToolStripEx35, ToolStripEx34, ToolStripEx32})
        RibbonControlAdv1.Header.AddMainItem(HomeToolStripTabItem) : HomeToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx7, ToolStripEx8, ToolStripEx9, ToolStripEx11, ToolStripEx12, ToolStripEx1, ToolStripEx4, ToolStripEx10})
        RibbonControlAdv1.Header.AddMainItem(MapLayoutToolStripTabItem) : MapLayoutToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx2, ToolStripEx3, AlignmentToolStripEx})
        RibbonControlAdv1.Header.AddMainItem(ResultsToolStripTabItem) : ResultsToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx13, ToolStripEx14, ToolStripEx15})
        RibbonControlAdv1.Header.AddMainItem(ImportToolStripTabItem) : ImportToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx22, ToolStripEx23, ToolStripEx25, ToolStripEx26, ToolStripEx5})
        RibbonControlAdv1.Header.AddMainItem(ToolsToolStripTabItem) : ToolsToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx6, ToolStripEx24, ToolStripEx33, ToolStripEx17, DebugToolStripEx})
        RibbonControlAdv1.Header.AddMainItem(HelpToolStripTabItem) : HelpToolStripTabItem.Panel.Controls.AddRange(New Control() {ToolStripEx18, ToolStripEx19, ToolStripEx20})
        HomeBackStageTab.Controls.AddRange(New Control() {Label1, BackstageHomeBrowseForModelButton, Label2, BackstageHomeNewModelButton, Label3, BackstageHomeNewFTRSButton})
        NewBackStageTab.Controls.AddRange(New Control() {Label6, BackstageNewModelButton, BackstageNewFTRSButton, BackstageNewFTRLButton})
        OpenBackStageTab.Controls.AddRange(New Control() {Label4, BackstageBrowseForModelButton, Label5, BackstageBrowseForDatabaseButton})
        InfoBackStageTab.Controls.AddRange(New Control() {Label7})
        SaveBackStageTab.Controls.AddRange(New Control() {Label8, BackstageSaveButton})
        SaveAsBackStageTab.Controls.AddRange(New Control() {Label9, BackstageSaveAsInCurrentDBButton, BackstageSaveAsBrowseForDBButton})
        PrintBackStageTab.Controls.AddRange(New Control() {Label10})
        CloseBackStageTab.Controls.AddRange(New Control() {Label11})
        OptionsBackStageTab.Controls.AddRange(New Control() {Label12, BackstageOptionsButton})
        AboutBackStageTab.Controls.AddRange(New Control() {Label13, Label14})
        ExitBackStageTab.Controls.AddRange(New Control() {BackstageExitButton})
        BackStage1.Controls.AddRange(New Control() {HomeBackStageTab, NewBackStageTab, OpenBackStageTab, BackStageSeparator1, InfoBackStageTab, SaveBackStageTab, SaveAsBackStageTab, PrintBackStageTab, CloseBackStageTab, BackStageSeparator2, OptionsBackStageTab, AboutBackStageTab, BackStageSeparator3, ExitBackStageTab})
        With BackStageView1 : .BackStage = BackStage1 : .HostForm = Me : .HostControl = RibbonControlAdv1 : End With
        DatabasesEmptyPanel.Controls.AddRange(New Control() {Label16, OpenDatabaseButton, NewFTRSButton}) : DatabasesEmptyPanel.Dock = DockStyle.Fill : DatabasesDockPage.Controls.Add(DatabasesEmptyPanel)
        DatabasesDockPage.Dock = DockStyle.Fill : DatabasesTabPageAdv.Controls.Add(DatabasesDockPage)
        ModelsEmptyPanel.Controls.AddRange(New Control() {Label15, OpenModelButton, NewModelButton}) : ModelsEmptyPanel.Dock = DockStyle.Fill : ModelsDockPage.Controls.Add(ModelsEmptyPanel)
        ModelsDockPage.Dock = DockStyle.Fill : ModelsTabPageAdv.Controls.Add(ModelsDockPage)
        ChartsEmptyPanel.Controls.AddRange(New Control() {Label17, ViewForecastButton, ViewFPRChartButton}) : ChartsEmptyPanel.Dock = DockStyle.Fill : ChartsDockPage.Controls.Add(ChartsEmptyPanel)
        ChartsDockPage.Dock = DockStyle.Fill : ChartsTabPageAdv.Controls.Add(ChartsDockPage)
        ReportsEmptyPanel.Controls.AddRange(New Control() {Label18, OilReservesByWellButton, GasReservesByWellButton}) : ReportsEmptyPanel.Dock = DockStyle.Fill : ReportsDockPage.Controls.Add(ReportsEmptyPanel)
        ReportsDockPage.Dock = DockStyle.Fill : ReportsTabPageAdv.Controls.Add(ReportsDockPage)
        MainTabControlAdv.Dock = DockStyle.Fill : MainTabControlAdv.TabPages.AddRange(New TabPage() {DatabasesTabPageAdv, ModelsTabPageAdv, ChartsTabPageAdv, ReportsTabPageAdv})
        For Each host As Control In New Control() {HomeBackStageTab, NewBackStageTab, OpenBackStageTab, InfoBackStageTab, SaveBackStageTab, SaveAsBackStageTab, PrintBackStageTab, CloseBackStageTab, OptionsBackStageTab, AboutBackStageTab, ExitBackStageTab, DatabasesEmptyPanel, ModelsEmptyPanel, ChartsEmptyPanel, ReportsEmptyPanel}
            Dim y As Integer = 30
            For Each c As Control In host.Controls
                c.Location = New Point(40, y) : c.AutoSize = TypeOf c Is Label : If TypeOf c Is Button Then c.Size = New Size(260, 34)
                y += c.Height + 12
            Next
        Next
        ClientSize = New Size(1280, 800) : Name = "frmMainV2" : Text = "FUTURE"
        Controls.AddRange(New Control() {MainTabControlAdv, StatusStripEx1, RibbonControlAdv1})
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then components?.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
