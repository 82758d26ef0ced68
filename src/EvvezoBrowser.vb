' The class holds the browser control's context-menu items, its database connection and properties
' that turn tree and list selections into database objects. List items carry their DatabaseItem in
' Tag, and tree nodes carry a folder ID in Name. SelectedFolder looks that ID up through Database,
' so DatabaseAddress must have opened a database first. SelectedFolder, and TypeToOpen when its
' value changes and refreshData is true, call ReloadData to rebuild the displayed data.
Imports SpreadsheetGear
Imports System.ComponentModel
Imports FutureUtilities


Partial Public Class EvvezoBrowser ' A UserControl
    Inherits System.Windows.Forms.UserControl

#Region "Controls, variables and properties"

    Friend WithEvents LargeIconsLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmallIconsLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailsToolLVStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpectreLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoricalRunLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoricalSpectreLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserDisplayToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UserNewLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserGroupLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssetsGroupToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReservoirLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WellLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlatformLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FieldLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeaseLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CountryLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PasteLVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromRSMFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromRSMFileToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromExcelToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenPreviousVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeSpectreTimeStepsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteWithoutSpectresToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteWithoutSpectresToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyAsPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Set only by the DatabaseAddress setter here, and Nothing until an open through it succeeds.
    ''' </summary>
    Private WithEvents m_Database As FUTUREDatabase
    Private m_DatabaseAddress As String
    Private m_BrowserRole As ftBrowserRoles
    ''' <summary>
    ''' Stored as given. The public getter checks it against the list's current column count each
    ''' time it is read.
    ''' </summary>
    Private m_IndexOfListViewColumnForInitialSorting As Integer
    ' What the tree shows; this version's browser shows folders only.
    Private DisplayType As DisplayTypes = DisplayTypes.ftFolder


    Public Property IndexOfListViewColumnForInitialSorting() As Integer
        Get
            ' Out-of-range indexes fall back to the first column. For example, with a stored value
            ' of 5 and three columns, the getter returns 0.
            If m_IndexOfListViewColumnForInitialSorting < ListView.Columns.Count Then
                Return (m_IndexOfListViewColumnForInitialSorting)
            Else
                Return (0)
            End If
        End Get
            Set(ByVal value As Integer)
                ' Not validated here, so it can be set before the list has its columns.
                m_IndexOfListViewColumnForInitialSorting = value
            End Set
    End Property

    '----------------------------
    ' Properties
    '----------------------------

    Public ReadOnly Property SelectedDatabaseItems() As List(Of DatabaseItem)
        Get
            ' A new list is built on each read, so an empty selection gives an empty list rather
            ' than Nothing. Selected rows with no Tag are skipped.
            Dim items As New List(Of DatabaseItem)
            For i As Integer = 0 To ListView.SelectedItems.Count - 1
                If ListView.SelectedItems(i).Tag IsNot Nothing Then
                    ' Each item added is the result of GetCurrentDbItemWithMyLongName, not the
                    ' tagged object itself. SelectedDatabaseItem returns the tag directly.
                    Dim dbItem As DatabaseItem = DirectCast(ListView.SelectedItems(i).Tag, DatabaseItem).GetCurrentDbItemWithMyLongName()
                    items.Add(dbItem)
                End If
            Next
            Return items
        End Get
    End Property

    Public Function FindListViewImageIndexForDBitem(ByVal DBitem As DatabaseItem) As Integer
        ' 12 is what is returned for a run whose RunType is not listed below, or for any other
        ' item type string.
        Dim imageIndex As Integer = 12
        ' This is an exact type test, so only objects whose runtime type is exactly DatabaseRun
        ' use the RunType switch. Other items use the type string, so a Spectre run gives 2 and a
        ' Folder gives 0.
        If DBitem.GetType() Is GetType(DatabaseRun) Then
            Select Case DirectCast(DBitem, DatabaseRun).RunType
                Case DatabaseRun.RunTypes.Model
                    imageIndex = 1
                Case DatabaseRun.RunTypes.Scenario
                    imageIndex = 10
                Case DatabaseRun.RunTypes.Forecast
                    imageIndex = 11
                Case DatabaseRun.RunTypes.Spectre
                    imageIndex = 2
                Case DatabaseRun.RunTypes.HistoricalSpectre
                    imageIndex = 7
                Case DatabaseRun.RunTypes.WellTestSpectre
                    ' HistoricalSpectre and WellTestSpectre share image 7.
                    imageIndex = 7
            End Select
        Else
            Select Case DBitem.DatabaseItemType
                Case "Folder"
                    imageIndex = 0
                Case "UserGroup"
                    imageIndex = 5
                Case "Asset"
                    imageIndex = 6
                Case "Spreadsheet"
                    imageIndex = 13
                Case "Image"
                    imageIndex = 14
                Case "Pipeline"
                    imageIndex = 15
            End Select
        End If
        Return imageIndex
    End Function

    Public ReadOnly Property SelectedFolder() As Folder
        Get
            ' If the selected node's ID no longer matches a folder, the view is reloaded and the
            ' exception tells the caller to retry against the refreshed tree. With an empty tree
            ' the ID is "".
            Dim selFolder As Folder = Database.DatabaseFolderFromId(SelectedNodeID)
            If selFolder Is Nothing Then
                ReloadData(False, False)
                Throw New ApplicationException("There has been a change in Folder structure or naming. Please try again.")
            End If
            Return selFolder
        End Get
    End Property

    Public ReadOnly Property SelectedDatabaseItem() As DatabaseItem
        Get
            Dim dbItem As DatabaseItem = Nothing
            ' The focused item wins only if it is also selected. A focused, selected item without
            ' a Tag returns Nothing and does not fall back to the other selected items.
            If ListView.FocusedItem IsNot Nothing AndAlso ListView.FocusedItem.Selected Then
                If ListView.FocusedItem.Tag IsNot Nothing Then
                    dbItem = DirectCast(ListView.FocusedItem.Tag, DatabaseItem)
                End If
            ElseIf ListView.SelectedItems.Count > 0 AndAlso ListView.SelectedItems(0).Tag IsNot Nothing Then
                ' When the focus is elsewhere, the first entry in the selection collection is
                ' used.
                dbItem = DirectCast(ListView.SelectedItems(0).Tag, DatabaseItem)
            End If
            Return dbItem
        End Get
    End Property

    Public ReadOnly Property SelectedNodeID() As String
        Get
            If TreeView.SelectedNode IsNot Nothing Then
                ' Node names hold folder IDs, the same key GetNodeGivenFolderID matches on.
                Return TreeView.SelectedNode.Name
            ElseIf TreeView.TopNode IsNot Nothing Then
                ' With nothing selected, the first visible node stands in for the selection.
                Return TreeView.TopNode.Name
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' refreshData only affects the setter. The getter ignores it.
    ''' </summary>
    Public Property TypeToOpen(Optional ByVal refreshData As Boolean = True) As EvvezoBrowser.TypesToOpen
        Get
            Return m_TypeToOpen
        End Get
        Set(ByVal value As EvvezoBrowser.TypesToOpen)
            ' Assigning the current value does nothing, so no reload happens.
            If value <> m_TypeToOpen Then
                m_TypeToOpen = value
                If refreshData Then
                    ReloadData(False, False)
                End If
            End If
        End Set
    End Property

    Public Property DatabaseAddress() As String
        Get
            Return m_DatabaseAddress
        End Get
        Set(ByVal value As String)
            ' The address is stored before the open, so it stays set even when the open fails and
            ' Database is Nothing. Assigning the same address again then retries the open.
            If m_DatabaseAddress <> value OrElse m_Database Is Nothing Then
                m_DatabaseAddress = value
                ' A Nothing result from the application object means the open failed.
                m_Database = Module1.FutureApp.FutureDatabaseFromAddress(m_DatabaseAddress)
                If m_Database Is Nothing Then
                    ' Err.Raise surfaces as an exception to the caller. Database stays Nothing
                    ' until a later assignment succeeds.
                    Err.Raise(7000, "EvvezoBrowser.DatabaseAddress_Set", "Unable to open database '" & value & "'")
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Database() As FUTUREDatabase
        Get
            Return m_Database
        End Get
    End Property

    Public Property BrowserRole() As ftBrowserRoles
        Get
            Return m_BrowserRole
        End Get
        Set(ByVal value As ftBrowserRoles)
            ' Stored without side effects. Nothing in the members shown here reads it.
            m_BrowserRole = value
        End Set
    End Property

    ''' <summary>
    ''' Searches depth first through the descendants of NodeToSearch, but not NodeToSearch itself. A
    ''' node is tested before its children, and the first node whose Name equals the ID is returned,
    ''' or Nothing if none matches.
    ''' </summary>
    Private Function GetNodeGivenFolderID(ByVal selectedFolderID As String, ByVal NodeToSearch As System.Windows.Forms.TreeNode) As System.Windows.Forms.TreeNode
        For Each node As System.Windows.Forms.TreeNode In NodeToSearch.Nodes
            If node.Name = selectedFolderID Then
                Return node
            End If
            ' Recursion goes into each child before moving to the next sibling. So for a match at
            ' root/A/B and another at root/C, the one under A is returned.
            Dim foundNode As System.Windows.Forms.TreeNode = GetNodeGivenFolderID(selectedFolderID, node)
            If foundNode IsNot Nothing Then
                Return foundNode
            End If
        Next
        Return Nothing
    End Function

#End Region
End Class
