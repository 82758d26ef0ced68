' Holds the controls and working state of the application's main ribbon window, a form derived
' from the Syncfusion RibbonForm. The controls are the ribbon's six tabs with their tool strips,
' buttons and menus, a backstage view, a four-page tab control whose pages pair with four dock
' objects, and a status strip with a progress bar and a label. The state covers a tab-to-dock map,
' a model-to-GUI map, two MRU lists, references to child and editor forms, status-update delegates
' and cut/copy/paste bookkeeping. Only fields are declared, and only ModelAndGUIMap has an
' initialiser, so every other field starts at its type's default.
Imports System.Threading
Imports Syncfusion.Windows.Forms.Tools
Imports FutureUtilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMainV2
  Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' The control fields are declared WithEvents so that handler methods can bind to them with
  ''' Handles clauses. Assigning a different object to such a field detaches those handlers from the
  ''' old object and attaches them to the new one. Friend makes each control reachable from any code
  ''' in the same assembly, not just from this form.
  ''' </summary>
  Friend WithEvents RibbonControlAdv1 As Syncfusion.Windows.Forms.Tools.RibbonControlAdv
  ''' <summary>
  ''' With FileToolStripTabItem, declared further down, the ribbon has six ToolStripTabItem fields
  ''' in all: File, Home, Results, Import, Tools and Help.
  ''' </summary>
  Friend WithEvents HomeToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  Friend WithEvents ResultsToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  Friend WithEvents ImportToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  Friend WithEvents ToolsToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  Friend WithEvents HelpToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  ''' <summary>
  ''' The status strip's progress bar and text label are the two Private WithEvents fields declared
  ''' further down. They are not Friend like the other controls.
  ''' </summary>
  Friend WithEvents StatusStripEx1 As Syncfusion.Windows.Forms.Tools.StatusStripEx
  ''' <summary>
  ''' ToolStripEx fields are ribbon groups. ToolStripPanelItem fields are panels inside a group that
  ''' lay out several smaller items together.
  ''' </summary>
  Friend WithEvents ToolStripEx7 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripPanelItem4 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents CutToolStripButton As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' A ToolStripSplitButton raises ButtonClick when its main face is pressed and opens its
  ''' drop-down from the arrow. The Copy and Copy-as-text menu items raise their own Click events,
  ''' so all three paths need separate handling.
  ''' </summary>
  Friend WithEvents CopyToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
  Friend WithEvents FormatPainterToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CopyAsTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripEx8 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripPanelItem5 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents UndoToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RedoToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem6 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ToolStripEx9 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' A ToolStripDropDownButton only opens its drop-down when clicked. The actions themselves sit on
  ''' the menu items, such as the three edit items declared next.
  ''' </summary>
  Friend WithEvents DialogEditToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents EditWellElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  ''' <summary>
  ''' The edit, table-edit and add-new entity menus form three parallel series over the same entity
  ''' kinds (well element, node, reservoir, and the further kinds declared lower down). Adding an
  ''' entity kind to one series means adding the matching item to the other two.
  ''' </summary>
  Friend WithEvents TableEditToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents TableEditWellElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents AddNewWellElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripPanelItem1 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
  Friend WithEvents AddNewReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  ''' <summary>
  ''' The selection items for dialog editing and table editing are separate fields from the per-kind
  ''' items, so each can be enabled independently of them.
  ''' </summary>
  Friend WithEvents EditSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ToolStripEx11 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripEx12 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ModelSettingsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx13 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Oil and gas reserves reports are declared as two mirrored sets. Each has a selection item, a
  ''' separator, and by-well, by-reservoir and by-field items. A change to one set usually needs the
  ''' same change in the other.
  ''' </summary>
  Friend WithEvents OilReservesReportToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents OilReservesSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents OilReservesByWellToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents GasReservesReportToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents ToolStripEx14 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripEx15 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents OilReservesByReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents OilReservesByFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents GasReservesSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents GasReservesByWellToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents GasReservesByReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents GasReservesByFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripPanelItem3 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  ''' <summary>
  ''' Chart-related buttons on the Results tab: viewing profile and FPR charts, exporting a chart as
  ''' a picture, and exporting profiles to Excel.
  ''' </summary>
  Friend WithEvents ViewProfilesChartToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem2 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ViewFPRChartToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ExportChartAsPictureToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ExportProfilesToExcelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem7 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ExportPaymentProfilesToolStripButton As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' A drop-down whose two menu items each name an external reserves format as the export target.
  ''' </summary>
  Friend WithEvents ExportToReservesToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents VOLTSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents PHDWinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripEx17 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Help-tab items follow: license key update, home page, customer support, tutorials, technical
  ''' reference, help contents and search, about, and credits.
  ''' </summary>
  Friend WithEvents UpdateLicenseKeyToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx18 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents EvvezoHomePageToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents CustomerSupportToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem8 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents VideoTutorialsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents TechnicalReferenceToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx19 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents HelpContentsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents HelpSearchToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx20 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents HelpAboutToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents HelpCreditsToolStripButton As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' Import-tab items: a VFP table import, production data from three sources, properties from
  ''' Excel, and a spreadsheet import.
  ''' </summary>
  Friend WithEvents ImportVFPTableToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx22 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripEx23 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ToolStripEx25 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ProdDataFromRSMToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ProdDataFromDatabaseToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ProdDataFromExcelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ImportPropertiesFromExcelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx26 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ImportSpreadsheetToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem10 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ToolStripEx5 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Profile utilities: aggregating several profiles, and the inverse action of uncompressing one
  ''' profile.
  ''' </summary>
  Friend WithEvents AggregateProfilesToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents UncompressProfileToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx6 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents CompareModelsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem14 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ToolStripEx24 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Tools-tab model maintenance items: anonymising a model, permissions, resetting approvals,
  ''' deleting empty entities, spreadsheet exports, and the save-with-calculation button on the Home
  ''' tab.
  ''' </summary>
  Friend WithEvents AnonymizeModelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem13 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents PermissionsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ResetApprovalsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents DeleteEmptyEntitiesToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem15 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents SpreadsheetExportsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents SaveWithCalcOnHomeTabToolStripButton As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' BackStageView1 is the component that supplies the File backstage. BackStage1 is the panel it
  ''' shows, holding the BackStageTab and BackStageSeparator fields declared below.
  ''' </summary>
  Friend WithEvents BackStageView1 As Syncfusion.Windows.Forms.BackStageView
  Friend WithEvents BackStage1 As Syncfusion.Windows.Forms.BackStage
  ''' <summary>
  ''' The main work area is a tab control with four pages: databases, models, charts and reports.
  ''' Each page has a matching FutureGUIDock field, and the pairs are what m_TabsAndDocksMap
  ''' records.
  ''' </summary>
  Friend WithEvents MainTabControlAdv As EvvezoTabControlAdv
  Friend WithEvents DatabasesTabPageAdv As EvvezoTabPageAdv
  Friend WithEvents ModelsTabPageAdv As EvvezoTabPageAdv
  Friend WithEvents ChartsTabPageAdv As EvvezoTabPageAdv
  Friend WithEvents ReportsTabPageAdv As EvvezoTabPageAdv
  Friend WithEvents DatabasesDockPage As FutureGUIDock
  Friend WithEvents ModelsDockPage As FutureGUIDock
  Friend WithEvents ChartsDockPage As FutureGUIDock
  Friend WithEvents ReportsDockPage As FutureGUIDock
  ''' <summary>
  ''' Backstage tabs are declared in the order Home, New, Open, Info, Save, Save As, Print, Close,
  ''' Options, About, Exit, with three separators between groups. That is eleven tabs and three
  ''' separators.
  ''' </summary>
  Friend WithEvents HomeBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents NewBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents OpenBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents BackStageSeparator1 As Syncfusion.Windows.Forms.BackStageSeparator
  Friend WithEvents InfoBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents SaveBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents SaveAsBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents PrintBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents CloseBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents BackStageSeparator2 As Syncfusion.Windows.Forms.BackStageSeparator
  Friend WithEvents OptionsBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents AboutBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  Friend WithEvents BackStageSeparator3 As Syncfusion.Windows.Forms.BackStageSeparator
  Friend WithEvents ExitBackStageTab As Syncfusion.Windows.Forms.BackStageTab
  ''' <summary>
  ''' Buttons and labels placed on the backstage pages. Several actions appear both here and on the
  ''' ribbon File tab (new model, new FTRS and FTRL, browse for model or database, save, exit), so
  ''' behaviour changes may need to be made in both places.
  ''' </summary>
  Friend WithEvents BackstageHomeBrowseForModelButton As System.Windows.Forms.Button
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents BackstageHomeNewFTRSButton As System.Windows.Forms.Button
  Friend WithEvents BackstageHomeNewModelButton As System.Windows.Forms.Button
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents BackstageNewFTRLButton As System.Windows.Forms.Button
  Friend WithEvents BackstageNewFTRSButton As System.Windows.Forms.Button
  Friend WithEvents BackstageNewModelButton As System.Windows.Forms.Button
  Friend WithEvents BackstageBrowseForDatabaseButton As System.Windows.Forms.Button
  Friend WithEvents BackstageBrowseForModelButton As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents Label11 As System.Windows.Forms.Label
  Friend WithEvents Label12 As System.Windows.Forms.Label
  Friend WithEvents Label13 As System.Windows.Forms.Label
  Friend WithEvents Label14 As System.Windows.Forms.Label
  Friend WithEvents BackstageSaveAsBrowseForDBButton As System.Windows.Forms.Button
  Friend WithEvents BackstageSaveAsInCurrentDBButton As System.Windows.Forms.Button
  ''' <summary>
  ''' A WinForms HelpProvider supplies F1 help text or help-file links for the controls registered
  ''' with it.
  ''' </summary>
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
  ''' <summary>
  ''' Private, unlike the surrounding Friend controls. Only this class can touch the progress bar
  ''' and status label, so other code has to go through this form's own members to report status.
  ''' </summary>
  Private WithEvents ToolStripProgressBar As Syncfusion.Windows.Forms.Tools.StatusStripProgressBar
  Private WithEvents ToolStripStatusLabel As Syncfusion.Windows.Forms.Tools.StatusStripLabel
  Friend WithEvents BackstageSaveButton As System.Windows.Forms.Button
  Friend WithEvents BackstageOptionsButton As System.Windows.Forms.Button
  Friend WithEvents BackstageExitButton As System.Windows.Forms.Button
  ''' <summary>
  ''' The File ribbon tab repeats the backstage commands as ribbon buttons: new model/FTRS/FTRL,
  ''' open model, open database, quick save, save as, and exit.
  ''' </summary>
  Friend WithEvents FileToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem
  Friend WithEvents ToolStripEx28 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents NewModelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem17 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents NewFTRSToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents NewFTRLToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx29 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Each of the open-model, open-database and save-as drop-downs has a Browse menu item and a
  ''' separator held in its own field. That lets code find that position in the drop-down's item
  ''' list without searching for it.
  ''' </summary>
  Friend WithEvents OpenModelToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents OpenModelBrowseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents OpenModelBrowseSeparator As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents OpenDatabaseToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents OpenDatabaseBrowseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents OpenDatabaseBrowseSeparator As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ToolStripEx30 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents QuickSaveToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents SaveAsToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents SaveAsBrowseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents SaveAsBrowseSeparator As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ToolStripEx32 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents ExitToolStripButton As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' A Syncfusion ImageListAdv that holds images for use by other controls on the form.
  ''' </summary>
  Friend WithEvents FuturesImageListAdv As Syncfusion.Windows.Forms.Tools.ImageListAdv
  ''' <summary>
  ''' The create-from-Excel drop-down collects bulk-creation items for wells, reservoirs, category
  ''' membership, HC fields, planned changes, curbs, projects and nodes. Separator17 is declared
  ''' alongside them.
  ''' </summary>
  Friend WithEvents CreateFromExcelToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Friend WithEvents CreateFromExcelWellsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelReservoirsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripEx35 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  ''' <summary>
  ''' Database administration items: model approvals, users and admins, removing a user lock, model
  ''' permissions, model search, refreshing all DB connections, renaming a DB item, changing the
  ''' Spectre GUID, and running maintenance now.
  ''' </summary>
  Friend WithEvents ModelApprovalsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem11 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents UsersAndAdminsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RemoveUserLockToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ChangeModelPermissionsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripEx34 As Syncfusion.Windows.Forms.Tools.ToolStripEx
  Friend WithEvents SearchForModelToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RefreshAllDBConnectionsToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem12 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ChangeDBItemNameToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ChangeSpectreGUIDToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RunMaintenanceNowToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripPanelItem9 As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem
  Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' The remaining dialog-edit items come in separator-divided groups: categorization, activity
  ''' group and reporting group; HC field, inter-tank flow and network; planned change, curb and
  ''' work sequence; recurrent payment and spreadsheet calculation. The table-edit and add-new
  ''' series below repeat the same grouping.
  ''' </summary>
  Friend WithEvents EditCategorizationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditActivityGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditReportingGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents EditHCFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditInterTankFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditNetworkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents EditPlannedChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditCurbToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditWorkSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents EditRecurrentPaymentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents EditSpreadsheetCalculationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TableEditCategorizationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditActivityGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditReportingGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TableEditHCFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditInterTankFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditNetworkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TableEditPlannedChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditCurbToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditWorkSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TableEditRecurrentPaymentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditSpreadsheetCalculationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewCategorizationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewActivityGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewReportingGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents AddNewHCFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewInterTankFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewNetworkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents AddNewPlannedChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewCurbToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewWorkSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents AddNewRecurrentPaymentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewSpreadsheetCalculationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelCategoryMembershipToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelHCFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelPlannedChangesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelCurbsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelProjectsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents CreateFromExcelNodesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
  ''' <summary>
  ''' Paste is a split button like Copy, with three drop-down variants: plain paste, paste as text,
  ''' and paste format.
  ''' </summary>
  Friend WithEvents PasteToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
  Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents PasteAsTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents PasteFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  ''' <summary>
  ''' The production-injection link appears once in each of the edit, table-edit and add-new series.
  ''' It keeps the three series aligned.
  ''' </summary>
  Friend WithEvents EditProductionInjectionLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TableEditProductionInjectionLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents AddNewProductionInjectionLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
  ''' <summary>
  ''' Map and diagram buttons: exporting the map or the current view, changing a diagram item's
  ''' shape, rotating left or right, and opening the chatbot window held in m_AIForm.
  ''' </summary>
  Friend WithEvents ExportMapToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ExportViewToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents DiagramItemShapeToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RotateLeftToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents RotateRightToolStripButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ChatBotToolStripButton As System.Windows.Forms.ToolStripButton

#Region "CLASS ATTRIBUTES"
#Region "Class variables"

  ''' <summary>
  ''' System.Drawing.Color is a structure, so this field can never be Nothing. Until assigned it
  ''' holds Color.Empty, whose IsEmpty property is True.
  ''' </summary>
  Private QATBackColor As System.Drawing.Color

#Region "form Windows"

  ''' <summary>
  ''' A reference of type MapAlignmentSettings. It is Nothing until assigned.
  ''' </summary>
  Private m_defaultMapAlignment As MapAlignmentSettings

  ''' <summary>
  ''' Has no initialiser, so it is Nothing until created, and any lookup before then raises
  ''' NullReferenceException. Once created, the indexer raises KeyNotFoundException for a page that
  ''' was never added, and Add raises ArgumentException for a page added twice. TryGetValue avoids
  ''' the first exception.
  ''' </summary>
  Private m_TabsAndDocksMap As Dictionary(Of TabPageAdv, FutureGUIDock)

#End Region

  ''' <summary>
  ''' The chatbot window. It is Nothing until first assigned, so code that opens it has to handle
  ''' that case.
  ''' </summary>
  Private m_AIForm As FormChatbotAI

  ''' <summary>
  ''' The only field here created inline. In VB such initialisers run in the constructor right after
  ''' the base-class constructor call, so the map exists before any later constructor code. Keys are
  ''' Model objects, compared by Model's Equals and GetHashCode, which means reference identity
  ''' unless Model overrides them. Add raises ArgumentException for a model already present, while
  ''' assigning through the indexer replaces the existing entry.
  ''' </summary>
  Private ModelAndGUIMap As New Dictionary(Of Model, ModelMainGUIControl)

#Region "Events"

#End Region

  ''' <summary>
  ''' A Boolean, so it starts False.
  ''' </summary>
  Private m_Initialising As Boolean

  ''' <summary>
  ''' At class level, Dim means Private. WithEvents lets the form handle the MRU lists' events with
  ''' Handles clauses, and replacing either list object moves those handlers to the new list.
  ''' </summary>
  Dim WithEvents m_MRUDatabases As MenuItemsMRUList
  Dim WithEvents m_MRUFutureModels As MenuItemMRUListDoubleEntry

#Region "Status bar and progress bar functions"
  ''' <summary>
  ''' Both flags start False and belong to the status-bar and progress-bar updates. Nothing in the
  ''' declarations ties them to a particular update beyond their names.
  ''' </summary>
  Private m_UpdateForStatusStripProgressBarAlreadyInQueue As Boolean
  Private m_UpdateForStatusBarTextAlreadyInQueue As Boolean
#End Region

#Region "Form windows"
  ''' <summary>
  ''' Two fields of the same frmProfileOnScreen type, so two such windows can be referenced at once:
  ''' a general one and one tied to the context menu. Each is Nothing until assigned.
  ''' </summary>
  Private m_FrmProfileOnScreen As frmProfileOnScreen
  Private m_ProfileOnScreenForContextMenu As frmProfileOnScreen
  Private m_FPRSelectionForm As FPRSelectionForm

  ''' <summary>
  ''' Holds the create-curbs-from-Excel form between uses. It is Nothing until assigned.
  ''' </summary>
  Private m_CreateCurbsFromExcelForm As CreateCurbsFromExcel
#End Region

  ''' <summary>
  ''' A Public field rather than a property, so any code can read or set it and no logic runs when
  ''' it changes. It starts False.
  ''' </summary>
  Public IsClosing As Boolean

  ''' <summary>
  ''' Starts False, so the warning it controls is off until code sets the field to True.
  ''' </summary>
  Friend ShowWarningAboutWellsMissingFromAggregateChart As Boolean

  ''' <summary>
  ''' An enum field starts at the value 0. That is the filterOptions member whose value is 0, if
  ''' there is one.
  ''' </summary>
  Friend wellFilterOption As SelectWellForm.filterOptions

#Region "Class private functions called by invoke on worskheet thread"
  ''' <summary>
  ''' The delegate fields are Nothing until assigned. Invoking one before it is set raises
  ''' NullReferenceException.
  ''' </summary>
  Private DelegatetoUpdateStatusBarText As SubWithStringParam

  Private DelegatetoUpdateStatusStripProgressBar As SubWithDoubleAndStringParam
#End Region

  ''' <summary>
  ''' Starts as Nothing until code assigns the software name.
  ''' </summary>
  Private m_SoftwareName As String

#End Region 'CLASS VARIABLES
#End Region ' CLASS ATTRIBUTES

#Region "Declarations from MainFormSubForEntityClasses"

  ''' <summary>
  ''' Form for editing wells
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditWellForm As EditWellForm
  ''' <summary>
  ''' Form for editing pipes
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditNetworkForm As EditNetworkForm
  ''' <summary>
  ''' Form for editing tanks
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditNodeForm As EditNodeForm
  ''' <summary>
  ''' Form for editing reservoirs
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditReservoirForm As EditReservoirForm
  ''' <summary>
  ''' Form for editing modifications
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditModificationForm As EditModificationForm
  ''' <summary>
  ''' Form for editing activpity groups
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditActivityGroupForm As EditActivityGroupForm
  ''' <summary>
  ''' Form for editing recurrent expenditures
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditRecurrentPaymentForm As EditRecurrentPaymentForm
  ''' <summary>
  ''' Form for editing a work sequence
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditWorkSequenceForm As EditWorkSequenceForm
  ''' <summary>
  ''' Form for editing reporting groups
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditReportingGroupForm As EditReportingGroupForm
  ''' <summary>
  ''' Form for editing hydrocarbon fields
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditHCFieldForm As EditHCFieldForm
  ''' <summary>
  ''' Form for editing spreadsheet calculations
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditSpreadsheetCalculation As EditSpreadsheetCalculationForm
  ''' <summary>
  ''' Form for editing categorisations
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditCategorisationForm As EditCategorisationForm
  ''' <summary>
  ''' Form for editing intertank flow
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditInterTankFlowForm As EditInterTankFlow
  ''' <summary>
  ''' Form for editing a label and or a container
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditMapLabelOrContainerForm As EditMapLabelOrContainerForm
  ''' <summary>
  ''' Form for editing connections
  ''' </summary>
  ''' <remarks></remarks>
  Private _EditConnectorForm As EditConnectorForm
#End Region

#Region "Declarations from MainFormSubNetwork"
  ''' <summary>
  ''' List of entities in the copy list. Used to update the property value of an entity if the original entity is edited and saved.
  ''' </summary>
  ''' <remarks></remarks>
  Friend EntitiesInClipboard As List(Of EntityInModel)
  ''' <summary>
  ''' Over all cut/copy status of entities selected on the screen. 
  ''' To be used for cases with mixed entity type selection
  ''' </summary>
  ''' <remarks></remarks>
  Private m_CutCopyStatus As DatabaseItem.CutCopyStates

  ''' <summary>
  ''' Created empty when the main form starts; a paste lists here the nodes whose step-parent is still to be found.
  ''' </summary>
  Friend NodesMissingStepParentAfterPaste As List(Of Node.StepParentMissingDuringPaste)

  ''' <summary>
  ''' Created empty when the main form starts; a paste lists here the planned changes whose new parent or step-parent is still to be found.
  ''' </summary>
  Friend PlannedChangesMissingNewParentOrStepAfterPaste As List(Of PlannedChangeProperties.NewParentOrStepParentMissingDuringPaste)
  ''' <summary>
  ''' Over all status of pasting of entities 
  ''' </summary>
  ''' <remarks></remarks>
  Private _OverwriteOrCreateCopyStatus As OverwriteOrCreateCopyStates
#End Region

#Region "Declarations from MainFormRibbon"
  ''' <summary>
  ''' FormWindowState.Normal is the enum's zero member, so this field holds Normal until the first
  ''' assignment.
  ''' </summary>
  Private lastWindowState As System.Windows.Forms.FormWindowState
#End Region

End Class
