Partial Class EvvezoBrowser
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TreeView As TreeView
    Friend WithEvents ListView As ListView

    Friend WithEvents RunSpectreContextMenuStrip As ContextMenuStrip
    Friend WithEvents RunPrivilegeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RunViewHistoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LockUnlockToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents CutRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents DeleteRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents PlotResultsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PropertiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As ToolStripSeparator
    Friend WithEvents NewRunSpectreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FolderNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RunNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SpectreNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HistoricalRunNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HistoricalSpectreNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AssetGroupNewToolStripSeparator As ToolStripSeparator
    Friend WithEvents CountryNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LeaseNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FieldNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PlatformNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WellNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReservoirNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FutureUserContextMenuStrip As ContextMenuStrip
    Friend WithEvents ViewUserPrivilegesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As ToolStripSeparator
    Friend WithEvents CutUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As ToolStripSeparator
    Friend WithEvents DeleteUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As ToolStripSeparator
    Friend WithEvents NewUserOrUserGroupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewUserGroupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TreeNodeImageList As ImageList
    Friend WithEvents ListViewSmallImageList As ImageList
    Friend WithEvents ListViewLargeImageList As ImageList
    Friend WithEvents ListViewContextMenuStrip As ContextMenuStrip
    Friend WithEvents ViewListViewToolStripMenuItem As ToolStripMenuItem

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        LargeIconsLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "LargeIconsLVToolStripMenuItem", .Text = "Large Icons"}
        SmallIconsLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "SmallIconsLVToolStripMenuItem", .Text = "Small Icons"}
        DetailsToolLVStripMenuItem = New ToolStripMenuItem With {.Name = "DetailsToolLVStripMenuItem", .Text = "Details"}
        ToolStripSeparator11 = New ToolStripSeparator With {.Name = "ToolStripSeparator11"}
        NewLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "NewLVToolStripMenuItem", .Text = "New"}
        FolderLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "FolderLVToolStripMenuItem", .Text = "Folder"}
        RunLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "RunLVToolStripMenuItem", .Text = "Run"}
        SpectreLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "SpectreLVToolStripMenuItem", .Text = "Spectre"}
        HistoricalRunLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "HistoricalRunLVToolStripMenuItem", .Text = "Historical Run"}
        HistoricalSpectreLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "HistoricalSpectreLVToolStripMenuItem", .Text = "Historical Spectre"}
        UserDisplayToolStripSeparator = New ToolStripSeparator With {.Name = "UserDisplayToolStripSeparator"}
        UserNewLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "UserNewLVToolStripMenuItem", .Text = "User"}
        UserGroupLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "UserGroupLVToolStripMenuItem", .Text = "User Group"}
        AssetsGroupToolStripSeparator = New ToolStripSeparator With {.Name = "AssetsGroupToolStripSeparator"}
        ReservoirLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "ReservoirLVToolStripMenuItem", .Text = "Reservoir"}
        WellLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "WellLVToolStripMenuItem", .Text = "Well"}
        PlatformLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "PlatformLVToolStripMenuItem", .Text = "Platform"}
        FieldLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "FieldLVToolStripMenuItem", .Text = "Field"}
        LeaseLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "LeaseLVToolStripMenuItem", .Text = "Lease"}
        CountryLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "CountryLVToolStripMenuItem", .Text = "Country"}
        ToolStripSeparator12 = New ToolStripSeparator With {.Name = "ToolStripSeparator12"}
        PasteLVToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteLVToolStripMenuItem", .Text = "Paste"}
        FromRSMFileToolStripMenuItem = New ToolStripMenuItem With {.Name = "FromRSMFileToolStripMenuItem", .Text = "From RSM File"}
        FromExcelToolStripMenuItem = New ToolStripMenuItem With {.Name = "FromExcelToolStripMenuItem", .Text = "From Excel"}
        FromRSMFileToolStripMenuItem1 = New ToolStripMenuItem With {.Name = "FromRSMFileToolStripMenuItem1", .Text = "From RSM File"}
        FromExcelToolStripMenuItem1 = New ToolStripMenuItem With {.Name = "FromExcelToolStripMenuItem1", .Text = "From Excel"}
        OpenPreviousVersionToolStripMenuItem = New ToolStripMenuItem With {.Name = "OpenPreviousVersionToolStripMenuItem", .Text = "Open Previous Version"}
        MergeSpectreTimeStepsMenuItem = New ToolStripMenuItem With {.Name = "MergeSpectreTimeStepsMenuItem", .Text = "Merge Spectre Time Steps"}
        SaveToFileToolStripMenuItem = New ToolStripMenuItem With {.Name = "SaveToFileToolStripMenuItem", .Text = "Save to File"}
        PasteWithoutSpectresToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteWithoutSpectresToolStripMenuItem", .Text = "Paste Without Spectres"}
        PasteWithoutSpectresToolStripMenuItem1 = New ToolStripMenuItem With {.Name = "PasteWithoutSpectresToolStripMenuItem1", .Text = "Paste Without Spectres"}
        ToolStripSeparator1 = New ToolStripSeparator With {.Name = "ToolStripSeparator1"}
        CopyAsPathToolStripMenuItem = New ToolStripMenuItem With {.Name = "CopyAsPathToolStripMenuItem", .Text = "Copy as Path"}
        SplitContainer1 = New SplitContainer With {.Name = "SplitContainer1"}
        TreeView = New TreeView With {.Name = "TreeView"}
        ListView = New ListView With {.Name = "ListView"}
        RunSpectreContextMenuStrip = New ContextMenuStrip(components) With {.Name = "RunSpectreContextMenuStrip"}
        RunPrivilegeToolStripMenuItem = New ToolStripMenuItem With {.Name = "RunPrivilegeToolStripMenuItem", .Text = "Privileges"}
        RunViewHistoryToolStripMenuItem = New ToolStripMenuItem With {.Name = "RunViewHistoryToolStripMenuItem", .Text = "View History"}
        LockUnlockToolStripMenuItem = New ToolStripMenuItem With {.Name = "LockUnlockToolStripMenuItem", .Text = "Lock/Unlock"}
        ToolStripSeparator13 = New ToolStripSeparator With {.Name = "ToolStripSeparator13"}
        CutRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "CutRunSpectreToolStripMenuItem", .Text = "Cut"}
        CopyRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "CopyRunSpectreToolStripMenuItem", .Text = "Copy"}
        PasteRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteRunSpectreToolStripMenuItem", .Text = "Paste"}
        ToolStripSeparator14 = New ToolStripSeparator With {.Name = "ToolStripSeparator14"}
        DeleteRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "DeleteRunSpectreToolStripMenuItem", .Text = "Delete"}
        RenameRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "RenameRunSpectreToolStripMenuItem", .Text = "Rename"}
        ToolStripSeparator15 = New ToolStripSeparator With {.Name = "ToolStripSeparator15"}
        PlotResultsToolStripMenuItem = New ToolStripMenuItem With {.Name = "PlotResultsToolStripMenuItem", .Text = "Plot Results"}
        PropertiesToolStripMenuItem = New ToolStripMenuItem With {.Name = "PropertiesToolStripMenuItem", .Text = "Properties"}
        ToolStripSeparator22 = New ToolStripSeparator With {.Name = "ToolStripSeparator22"}
        NewRunSpectreToolStripMenuItem = New ToolStripMenuItem With {.Name = "NewRunSpectreToolStripMenuItem", .Text = "New"}
        FolderNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "FolderNewToolStripMenuItem", .Text = "Folder"}
        RunNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "RunNewToolStripMenuItem", .Text = "Run"}
        SpectreNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "SpectreNewToolStripMenuItem", .Text = "Spectre"}
        HistoricalRunNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "HistoricalRunNewToolStripMenuItem", .Text = "Historical Run"}
        HistoricalSpectreNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "HistoricalSpectreNewToolStripMenuItem", .Text = "Historical Spectre"}
        AssetGroupNewToolStripSeparator = New ToolStripSeparator With {.Name = "AssetGroupNewToolStripSeparator"}
        CountryNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "CountryNewToolStripMenuItem", .Text = "Country"}
        LeaseNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "LeaseNewToolStripMenuItem", .Text = "Lease"}
        FieldNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "FieldNewToolStripMenuItem", .Text = "Field"}
        PlatformNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "PlatformNewToolStripMenuItem", .Text = "Platform"}
        WellNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "WellNewToolStripMenuItem", .Text = "Well"}
        ReservoirNewToolStripMenuItem = New ToolStripMenuItem With {.Name = "ReservoirNewToolStripMenuItem", .Text = "Reservoir"}
        FutureUserContextMenuStrip = New ContextMenuStrip(components) With {.Name = "FutureUserContextMenuStrip"}
        ViewUserPrivilegesToolStripMenuItem = New ToolStripMenuItem With {.Name = "ViewUserPrivilegesToolStripMenuItem", .Text = "View User Privileges"}
        ToolStripSeparator19 = New ToolStripSeparator With {.Name = "ToolStripSeparator19"}
        CutUserToolStripMenuItem = New ToolStripMenuItem With {.Name = "CutUserToolStripMenuItem", .Text = "Cut"}
        CopyUserToolStripMenuItem = New ToolStripMenuItem With {.Name = "CopyUserToolStripMenuItem", .Text = "Copy"}
        PasteUserToolStripMenuItem = New ToolStripMenuItem With {.Name = "PasteUserToolStripMenuItem", .Text = "Paste"}
        ToolStripSeparator20 = New ToolStripSeparator With {.Name = "ToolStripSeparator20"}
        DeleteUserToolStripMenuItem = New ToolStripMenuItem With {.Name = "DeleteUserToolStripMenuItem", .Text = "Delete"}
        ToolStripSeparator21 = New ToolStripSeparator With {.Name = "ToolStripSeparator21"}
        NewUserOrUserGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "NewUserOrUserGroupToolStripMenuItem", .Text = "New"}
        NewUserToolStripMenuItem = New ToolStripMenuItem With {.Name = "NewUserToolStripMenuItem", .Text = "User"}
        NewUserGroupToolStripMenuItem = New ToolStripMenuItem With {.Name = "NewUserGroupToolStripMenuItem", .Text = "User Group"}
        TreeNodeImageList = New ImageList(components)
        ListViewSmallImageList = New ImageList(components)
        ListViewLargeImageList = New ImageList(components)
        ListViewContextMenuStrip = New ContextMenuStrip(components) With {.Name = "ListViewContextMenuStrip"}
        ViewListViewToolStripMenuItem = New ToolStripMenuItem With {.Name = "ViewListViewToolStripMenuItem", .Text = "View"}
        RunSpectreContextMenuStrip.Items.AddRange(New ToolStripItem() {RunPrivilegeToolStripMenuItem, RunViewHistoryToolStripMenuItem, LockUnlockToolStripMenuItem, OpenPreviousVersionToolStripMenuItem, MergeSpectreTimeStepsMenuItem, SaveToFileToolStripMenuItem, ToolStripSeparator13, CutRunSpectreToolStripMenuItem, CopyRunSpectreToolStripMenuItem, PasteRunSpectreToolStripMenuItem, PasteWithoutSpectresToolStripMenuItem, ToolStripSeparator14, DeleteRunSpectreToolStripMenuItem, RenameRunSpectreToolStripMenuItem, ToolStripSeparator1, CopyAsPathToolStripMenuItem, ToolStripSeparator15, PlotResultsToolStripMenuItem, PropertiesToolStripMenuItem, ToolStripSeparator22, NewRunSpectreToolStripMenuItem})
        NewRunSpectreToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {FolderNewToolStripMenuItem, RunNewToolStripMenuItem, SpectreNewToolStripMenuItem, HistoricalRunNewToolStripMenuItem, HistoricalSpectreNewToolStripMenuItem, AssetGroupNewToolStripSeparator, CountryNewToolStripMenuItem, LeaseNewToolStripMenuItem, FieldNewToolStripMenuItem, PlatformNewToolStripMenuItem, WellNewToolStripMenuItem, ReservoirNewToolStripMenuItem})
        SpectreNewToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {FromRSMFileToolStripMenuItem, FromExcelToolStripMenuItem})
        FutureUserContextMenuStrip.Items.AddRange(New ToolStripItem() {ViewUserPrivilegesToolStripMenuItem, ToolStripSeparator19, CutUserToolStripMenuItem, CopyUserToolStripMenuItem, PasteUserToolStripMenuItem, ToolStripSeparator20, DeleteUserToolStripMenuItem, ToolStripSeparator21, NewUserOrUserGroupToolStripMenuItem})
        NewUserOrUserGroupToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {NewUserToolStripMenuItem, NewUserGroupToolStripMenuItem})
        ListViewContextMenuStrip.Items.AddRange(New ToolStripItem() {ViewListViewToolStripMenuItem, ToolStripSeparator11, NewLVToolStripMenuItem, ToolStripSeparator12, PasteLVToolStripMenuItem, PasteWithoutSpectresToolStripMenuItem1})
        ViewListViewToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {LargeIconsLVToolStripMenuItem, SmallIconsLVToolStripMenuItem, DetailsToolLVStripMenuItem})
        NewLVToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {FolderLVToolStripMenuItem, RunLVToolStripMenuItem, SpectreLVToolStripMenuItem, HistoricalRunLVToolStripMenuItem, HistoricalSpectreLVToolStripMenuItem, UserDisplayToolStripSeparator, UserNewLVToolStripMenuItem, UserGroupLVToolStripMenuItem, AssetsGroupToolStripSeparator, ReservoirLVToolStripMenuItem, WellLVToolStripMenuItem, PlatformLVToolStripMenuItem, FieldLVToolStripMenuItem, LeaseLVToolStripMenuItem, CountryLVToolStripMenuItem})
        SpectreLVToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {FromRSMFileToolStripMenuItem1, FromExcelToolStripMenuItem1})
        DetailsToolLVStripMenuItem.Checked = True : ListViewLargeImageList.ImageSize = New Size(32, 32)
        Dim images As Image() = {My.Resources.FolderClosed, My.Resources.futuresModel_OilGreen, My.Resources.SplineChart, My.Resources.FolderOpened, My.Resources.Database,
            My.Resources.DatabaseRole, My.Resources.Reservoir_oilGreen, My.Resources.proddatafromDB, My.Resources.StatusInformationOutline, My.Resources.StatusInformationOutline,
            My.Resources.scenarios, My.Resources.forecast, My.Resources.StatusInformationOutline, My.Resources.OfficeExcel2013, My.Resources.Image, My.Resources.NetworkProduction}
        For Each il As ImageList In New ImageList() {TreeNodeImageList, ListViewSmallImageList, ListViewLargeImageList}
            il.ColorDepth = ColorDepth.Depth32Bit : il.Images.AddRange(images)
        Next
        With TreeView : .Dock = DockStyle.Fill : .HideSelection = False : .ImageList = TreeNodeImageList : .SelectedImageIndex = 3 : .ContextMenuStrip = ListViewContextMenuStrip : End With
        With ListView : .Dock = DockStyle.Fill : .View = View.Details : .FullRowSelect = True : .LabelEdit = True : .SmallImageList = ListViewSmallImageList : .LargeImageList = ListViewLargeImageList : .ContextMenuStrip = RunSpectreContextMenuStrip : End With
        SplitContainer1.Dock = DockStyle.Fill : SplitContainer1.Panel1.Controls.Add(TreeView) : SplitContainer1.Panel2.Controls.Add(ListView)
        Controls.Add(SplitContainer1) : Name = "EvvezoBrowser" : Size = New Size(600, 400)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then components?.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
