<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModelMainGUIControl
    Inherits FUTURE.FutureGUIDockableControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BaseModelContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditItemsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditItemsInTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditWellsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditCurbsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditPlannedChangesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddCategorizationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddActivityGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddHCFieldMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddReservoirMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddInterTankFlowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNetworkMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddProductionInjectionLinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNodeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddWellElementMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddPlannedChangeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddCurbMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddReportingGroupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddWorkSequenceMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddRecurrentPaymentMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSpreadsheetCalculationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteWithoutSubentitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewForecastMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewForecastHistoricalMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewForecastWithMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewLowerForecastsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewFPRMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewStochasticChartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportToExcelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModelTabControlAdv = New EvvezoTabControlAdv()
        Me.PasteSpecialMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaseModelContextMenuStrip.SuspendLayout()
        CType(Me.ModelTabControlAdv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BaseModelContextMenuStrip
        '
        Me.BaseModelContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditItemsMenuItem, Me.EditItemsInTableMenuItem, Me.EditWellsToolStripMenuItem, Me.EditCurbsToolStripMenuItem, Me.EditPlannedChangesToolStripMenuItem, Me.ToolStripSeparator1, Me.AddMenuItem, Me.ToolStripSeparator2, Me.CutMenuItem, Me.CopyMenuItem, Me.PasteMenuItem, Me.PasteSpecialMenuItem, Me.DeleteMenuItem, Me.ToolStripSeparator3, Me.ViewForecastMenuItem, Me.ViewForecastHistoricalMenuItem, Me.ViewForecastWithMenuItem, Me.ViewLowerForecastsMenuItem, Me.ViewFPRMenuItem, Me.ViewStochasticChartToolStripMenuItem, Me.ToolStripSeparator5, Me.ExportToExcelMenuItem})
        Me.BaseModelContextMenuStrip.Name = "BaseModelContextMenuStrip"
        Me.BaseModelContextMenuStrip.Size = New System.Drawing.Size(259, 446)
        '
        'EditItemsMenuItem
        '
        Me.EditItemsMenuItem.Name = "EditItemsMenuItem"
        Me.EditItemsMenuItem.ShortcutKeys = CType(System.Windows.Forms.Keys.F2, System.Windows.Forms.Keys)
        Me.EditItemsMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.EditItemsMenuItem.Text = "Edit Items"
        '
        'EditItemsInTableMenuItem
        '
        Me.EditItemsInTableMenuItem.Name = "EditItemsInTableMenuItem"
        Me.EditItemsInTableMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.EditItemsInTableMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.EditItemsInTableMenuItem.Text = "Edit Items using Table"
        '
        'EditWellsToolStripMenuItem
        '
        Me.EditWellsToolStripMenuItem.Name = "EditWellsToolStripMenuItem"
        Me.EditWellsToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.EditWellsToolStripMenuItem.Text = "Edit Well Elements"
        '
        'EditCurbsToolStripMenuItem
        '
        Me.EditCurbsToolStripMenuItem.Name = "EditCurbsToolStripMenuItem"
        Me.EditCurbsToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.EditCurbsToolStripMenuItem.Text = "Edit Curbs"
        '
        'EditPlannedChangesToolStripMenuItem
        '
        Me.EditPlannedChangesToolStripMenuItem.Name = "EditPlannedChangesToolStripMenuItem"
        Me.EditPlannedChangesToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.EditPlannedChangesToolStripMenuItem.Text = "Edit Planned Changes"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(255, 6)
        '
        'AddMenuItem
        '
        Me.AddMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddCategorizationMenuItem, Me.AddActivityGroup, Me.ToolStripSeparator6, Me.AddHCFieldMenuItem, Me.AddReservoirMenuItem, Me.AddInterTankFlowMenuItem, Me.AddNetworkMenuItem, Me.AddProductionInjectionLinkToolStripMenuItem, Me.AddNodeMenuItem, Me.AddWellElementMenuItem, Me.ToolStripSeparator8, Me.AddPlannedChangeMenuItem, Me.AddCurbMenuItem, Me.AddReportingGroupMenuItem, Me.AddWorkSequenceMenuItem, Me.ToolStripSeparator7, Me.AddRecurrentPaymentMenuItem, Me.AddSpreadsheetCalculationMenuItem})
        Me.AddMenuItem.Name = "AddMenuItem"
        Me.AddMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.AddMenuItem.Text = "Add"
        '
        'AddCategorizationMenuItem
        '
        Me.AddCategorizationMenuItem.Name = "AddCategorizationMenuItem"
        Me.AddCategorizationMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddCategorizationMenuItem.Text = "Categorization"
        '
        'AddActivityGroup
        '
        Me.AddActivityGroup.Name = "AddActivityGroup"
        Me.AddActivityGroup.Size = New System.Drawing.Size(226, 22)
        Me.AddActivityGroup.Text = "Activity Group"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(223, 6)
        '
        'AddHCFieldMenuItem
        '
        Me.AddHCFieldMenuItem.Name = "AddHCFieldMenuItem"
        Me.AddHCFieldMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddHCFieldMenuItem.Text = "Field"
        '
        'AddReservoirMenuItem
        '
        Me.AddReservoirMenuItem.Name = "AddReservoirMenuItem"
        Me.AddReservoirMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddReservoirMenuItem.Text = "Reservoir"
        '
        'AddInterTankFlowMenuItem
        '
        Me.AddInterTankFlowMenuItem.Name = "AddInterTankFlowMenuItem"
        Me.AddInterTankFlowMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddInterTankFlowMenuItem.Text = "Inter-Tank Flow"
        '
        'AddNetworkMenuItem
        '
        Me.AddNetworkMenuItem.Name = "AddNetworkMenuItem"
        Me.AddNetworkMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddNetworkMenuItem.Text = "Network"
        '
        'AddProductionInjectionLinkToolStripMenuItem
        '
        Me.AddProductionInjectionLinkToolStripMenuItem.Name = "AddProductionInjectionLinkToolStripMenuItem"
        Me.AddProductionInjectionLinkToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddProductionInjectionLinkToolStripMenuItem.Text = "Production-Injection Link"
        '
        'AddNodeMenuItem
        '
        Me.AddNodeMenuItem.Name = "AddNodeMenuItem"
        Me.AddNodeMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddNodeMenuItem.Text = "Node"
        '
        'AddWellElementMenuItem
        '
        Me.AddWellElementMenuItem.Name = "AddWellElementMenuItem"
        Me.AddWellElementMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddWellElementMenuItem.Text = "Well Element"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(223, 6)
        '
        'AddPlannedChangeMenuItem
        '
        Me.AddPlannedChangeMenuItem.Name = "AddPlannedChangeMenuItem"
        Me.AddPlannedChangeMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddPlannedChangeMenuItem.Text = "Planned Change"
        '
        'AddCurbMenuItem
        '
        Me.AddCurbMenuItem.Name = "AddCurbMenuItem"
        Me.AddCurbMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddCurbMenuItem.Text = "Curb"
        '
        'AddReportingGroupMenuItem
        '
        Me.AddReportingGroupMenuItem.Name = "AddReportingGroupMenuItem"
        Me.AddReportingGroupMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddReportingGroupMenuItem.Text = "Reporting Group"
        '
        'AddWorkSequenceMenuItem
        '
        Me.AddWorkSequenceMenuItem.Name = "AddWorkSequenceMenuItem"
        Me.AddWorkSequenceMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddWorkSequenceMenuItem.Text = "Work (e.g. drilling) Sequence"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(223, 6)
        '
        'AddRecurrentPaymentMenuItem
        '
        Me.AddRecurrentPaymentMenuItem.Name = "AddRecurrentPaymentMenuItem"
        Me.AddRecurrentPaymentMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddRecurrentPaymentMenuItem.Text = "Recurrent Payment"
        '
        'AddSpreadsheetCalculationMenuItem
        '
        Me.AddSpreadsheetCalculationMenuItem.Name = "AddSpreadsheetCalculationMenuItem"
        Me.AddSpreadsheetCalculationMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AddSpreadsheetCalculationMenuItem.Text = "Spreadsheet Calculation"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(255, 6)
        '
        'CutMenuItem
        '
        Me.CutMenuItem.Name = "CutMenuItem"
        Me.CutMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.CutMenuItem.Text = "Cut"
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Name = "CopyMenuItem"
        Me.CopyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.CopyMenuItem.Text = "Copy"
        '
        'PasteMenuItem
        '
        Me.PasteMenuItem.Name = "PasteMenuItem"
        Me.PasteMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.PasteMenuItem.Text = "Paste"
        '
        'PasteFormatToolStripMenuItem
        '
        Me.PasteFormatToolStripMenuItem.Name = "PasteFormatToolStripMenuItem"
        Me.PasteFormatToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.PasteFormatToolStripMenuItem.Text = "Paste Format"
        '
        'PasteWithoutSubentitiesToolStripMenuItem
        '
        Me.PasteWithoutSubentitiesToolStripMenuItem.Name = "PasteWithoutSubentitiesToolStripMenuItem"
        Me.PasteWithoutSubentitiesToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.PasteWithoutSubentitiesToolStripMenuItem.Text = "Paste without sub-entities"
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "DeleteMenuItem"
        Me.DeleteMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.DeleteMenuItem.Text = "Delete"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(255, 6)
        '
        'ViewForecastMenuItem
        '
        Me.ViewForecastMenuItem.Name = "ViewForecastMenuItem"
        Me.ViewForecastMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.ViewForecastMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewForecastMenuItem.Text = "View Forecast"
        '
        'ViewForecastHistoricalMenuItem
        '
        Me.ViewForecastHistoricalMenuItem.Name = "ViewForecastHistoricalMenuItem"
        Me.ViewForecastHistoricalMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.ViewForecastHistoricalMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewForecastHistoricalMenuItem.Text = "View Forecast with Historical"
        '
        'ViewForecastWithMenuItem
        '
        Me.ViewForecastWithMenuItem.Name = "ViewForecastWithMenuItem"
        Me.ViewForecastWithMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewForecastWithMenuItem.Text = "View Forecast with..."
        '
        'ViewLowerForecastsMenuItem
        '
        Me.ViewLowerForecastsMenuItem.Name = "ViewLowerForecastsMenuItem"
        Me.ViewLowerForecastsMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewLowerForecastsMenuItem.Text = "View lower Forecasts with..."
        '
        'ViewFPRMenuItem
        '
        Me.ViewFPRMenuItem.Name = "ViewFPRMenuItem"
        Me.ViewFPRMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.ViewFPRMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewFPRMenuItem.Text = "View Flow-Pressure (FPR) Chart"
        '
        'ViewStochasticChartToolStripMenuItem
        '
        Me.ViewStochasticChartToolStripMenuItem.Name = "ViewStochasticChartToolStripMenuItem"
        Me.ViewStochasticChartToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ViewStochasticChartToolStripMenuItem.Text = "View Stochastic Chart"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(255, 6)
        '
        'ExportToExcelMenuItem
        '
        Me.ExportToExcelMenuItem.Name = "ExportToExcelMenuItem"
        Me.ExportToExcelMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.ExportToExcelMenuItem.Text = "Export Forecast to Excel..."
        '
        'ModelTabControlAdv
        '
        Me.ModelTabControlAdv.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.ModelTabControlAdv.BeforeTouchSize = New System.Drawing.Size(882, 525)
        Me.ModelTabControlAdv.DisableInactivePageImage = True
        Me.ModelTabControlAdv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ModelTabControlAdv.FocusOnTabClick = False
        Me.ModelTabControlAdv.HotTrack = True
        Me.ModelTabControlAdv.ImageAlignmentR = Syncfusion.Windows.Forms.Tools.RelativeImageAlignment.BottomLeft
        Me.ModelTabControlAdv.ImageOffset = 15
        Me.ModelTabControlAdv.IsTabTextVisible = True
        Me.ModelTabControlAdv.Location = New System.Drawing.Point(0, 0)
        Me.ModelTabControlAdv.Name = "ModelTabControlAdv"
        Me.ModelTabControlAdv.Padding = New System.Drawing.Point(15, 3)
        Me.ModelTabControlAdv.RotateTextWhenVertical = True
        Me.ModelTabControlAdv.ShowToolTips = True
        Me.ModelTabControlAdv.Size = New System.Drawing.Size(882, 525)
        Me.ModelTabControlAdv.SizeMode = Syncfusion.Windows.Forms.Tools.TabSizeMode.Fixed
        Me.ModelTabControlAdv.TabIndex = 1
        Me.ModelTabControlAdv.ThemeStyle.PrimitiveButtonStyle.DisabledNextPageImage = Nothing
        '
        'PasteSpecialMenuItem
        '
        Me.PasteSpecialMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteFormatToolStripMenuItem, Me.PasteWithoutSubentitiesToolStripMenuItem})
        Me.PasteSpecialMenuItem.Name = "PasteSpecialMenuItem"
        Me.PasteSpecialMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.PasteSpecialMenuItem.Text = "Paste Special ..."
        '
        'ModelMainGUIControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(882, 525)
        Me.Controls.Add(Me.ModelTabControlAdv)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ModelMainGUIControl"
        Me.BaseModelContextMenuStrip.ResumeLayout(False)
        CType(Me.ModelTabControlAdv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BaseModelContextMenuStrip As Windows.Forms.ContextMenuStrip
    Friend WithEvents EditItemsMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditItemsInTableMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents AddMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddCategorizationMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddActivityGroup As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddHCFieldMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddReservoirMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddInterTankFlowMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNetworkMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNodeMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents CutMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewForecastMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewForecastHistoricalMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewForecastWithMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewFPRMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportToExcelMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As Windows.Forms.ToolStripSeparator
    Friend WithEvents AddWellElementMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddPlannedChangeMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddCurbMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddReportingGroupMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddWorkSequenceMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddRecurrentPaymentMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSpreadsheetCalculationMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewLowerForecastsMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditWellsToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCurbsToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditPlannedChangesToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModelTabControlAdv As EvvezoTabControlAdv
    Friend WithEvents ViewStochasticChartToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddProductionInjectionLinkToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteFormatToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteWithoutSubentitiesToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteSpecialMenuItem As Windows.Forms.ToolStripMenuItem
End Class
