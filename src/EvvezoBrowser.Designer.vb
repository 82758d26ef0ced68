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
End Class
