Partial Public Class EvvezoBrowser
    Inherits System.Windows.Forms.UserControl

    ' Text of the list item as it was when its label edit began; ListView_AfterLabelEdit renames
    ' the item only when the new text differs from it.
    Private OldItemName As String

#Region "Tree and list"

    ''' <summary>
    ''' Fills the tree with the database's folders, the head folder ("DB:") at the top. Each node is
    ''' named by its folder's ID, so SelectedNodeID and FolderPath work on it. The backup folder is
    ''' left out unless ShowBackupFolder is set.
    ''' </summary>
    Private Sub LoadFoldersTree()
        ' Read once before walking the tree: BackupFolderID may create the backup folder, which
        ' would change the head folder's list while it is being walked.
        Dim BackupFolderID As String = If(ShowBackupFolder, "", Database.BackupFolderID)
        Dim HeadNode As TreeNode = AddFolderNode(TreeView.Nodes, Database.HeadFolder, BackupFolderID)
        HeadNode.ImageIndex = 4
        HeadNode.SelectedImageIndex = 4
        HeadNode.Expand()
    End Sub

    Private Function AddFolderNode(ByVal Nodes As TreeNodeCollection, ByVal FolderToAdd As Folder, ByVal BackupFolderID As String) As TreeNode
        Dim Node As TreeNode = Nodes.Add(FolderToAdd.ID, FolderToAdd.Name, 0, 3)
        Node.Tag = FolderToAdd
        For Each SubFolder As Folder In FolderToAdd.Folders
            If SubFolder.ID <> BackupFolderID Then AddFolderNode(Node.Nodes, SubFolder, BackupFolderID)
        Next
        Return Node
    End Function

    ''' <summary>
    ''' Assets in the tree, from the Assets table, "All Assets" at the top.
    ''' </summary>
    Private Sub ShowAssets()
        LoadTreeFromTable("SELECT ID, AssetName, AssetParent FROM Assets ORDER BY AssetName", "AssetName", "AssetParent", ImageIndexForDbItem.Asset)
    End Sub

    ''' <summary>
    ''' User groups in the tree, from the UserGroups table, "All Users" and "All User Groups" at the top.
    ''' </summary>
    Private Sub ShowUsers()
        LoadTreeFromTable("SELECT ID, UserGroupName, ParentID FROM UserGroups ORDER BY UserGroupName", "UserGroupName", "ParentID", ImageIndexForDbItem.UserGroup)
    End Sub

    ''' <summary>
    ''' One node per row, named by its ID and placed under the row its parent field names; rows
    ''' whose parent is not in the table are top-level nodes.
    ''' </summary>
    Private Sub LoadTreeFromTable(ByVal Sql As String, ByVal NameField As String, ByVal ParentField As String, ByVal ImageIndex As Integer)
        Dim NodesByID As New Dictionary(Of String, TreeNode)
        Dim ParentIDs As New Dictionary(Of String, String)
        Dim RS As FutureRecordSet = Database.OpenReadOnlyRecordSet(Sql)
        While Not RS.EOF
            Dim ID As String = CStr(RS.Fields("ID").Value)
            NodesByID(ID) = New TreeNode(RemoveDBNullsFromString(RS.Fields(NameField).Value, ""), ImageIndex, ImageIndex) With {.Name = ID}
            ParentIDs(ID) = RemoveDBNullsFromString(RS.Fields(ParentField).Value, "-1")
            RS.MoveNext()
        End While
        RS.Close()
        For Each ID As String In NodesByID.Keys
            Dim ParentNode As TreeNode = Nothing
            If NodesByID.TryGetValue(ParentIDs(ID), ParentNode) Then ParentNode.Nodes.Add(NodesByID(ID)) Else TreeView.Nodes.Add(NodesByID(ID))
        Next
    End Sub

    ''' <summary>
    ''' Selects the descendant of NodeToSearch named NodeID (which loads its list), unless a node
    ''' was already found during this reload.
    ''' </summary>
    Private Sub FindSelectedNode(ByVal NodeID As String, ByVal NodeToSearch As TreeNode)
        If m_IsNodeFound Then Exit Sub
        Dim FoundNode As TreeNode = GetNodeGivenFolderID(NodeID, NodeToSearch)
        If FoundNode IsNot Nothing Then
            TreeView.SelectedNode = FoundNode
            FoundNode.Expand()
            m_IsNodeFound = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the list with the contents of the folder of Node (the top node of Tree if Node is
    ''' Nothing): its subfolders, then its Models/Spectres/Scenarios/Forecasts, pipelines, images and
    ''' spreadsheets, those limited to TypeToOpen. Each row's Tag is its DatabaseItem.
    ''' </summary>
    Private Sub LoadList(ByVal Tree As TreeView, ByVal Node As TreeNode)
        If Node Is Nothing Then Node = Tree.TopNode
        If ListView.Columns.Count = 0 Then
            ListView.Columns.Add("Name", 250)
            ListView.Columns.Add("Type", 110)
            ListView.Columns.Add("Date Modified", 130)
            ListView.Columns.Add("Modified By", 110)
            ListView.Columns.Add("Size (KB)", 80, HorizontalAlignment.Right)
        End If
        ListView.BeginUpdate()
        ListView.Items.Clear()
        If Node IsNot Nothing Then
            Dim FolderShown As Folder = TryCast(Node.Tag, Folder)
            If FolderShown Is Nothing Then
                ' Assets and user groups: the list shows the node's children
                For Each ChildNode As TreeNode In Node.Nodes
                    ListView.Items.Add(ChildNode.Text, ChildNode.ImageIndex)
                Next
            Else
                Dim Rows As New List(Of ListViewItem)
                Dim BackupFolderID As String = If(ShowBackupFolder, "", Database.BackupFolderID)
                For Each SubFolder As Folder In FolderShown.Folders
                    If SubFolder.ID <> BackupFolderID Then Rows.Add(NewListRow(SubFolder))
                Next
                For Each Item As DatabaseItem In FolderShown.GetAllDbItems()
                    If TypeOf Item IsNot Folder AndAlso IsOfTypeToOpen(Item) Then Rows.Add(NewListRow(Item))
                Next
                ListView.Items.AddRange(Rows.ToArray)
            End If
        End If
        If lvwColumnSorter.Order <> SortOrder.None Then ListView.Sort()
        ListView.EndUpdate()
    End Sub

    Private Function NewListRow(ByVal Item As DatabaseItem) As ListViewItem
        Dim Row As New ListViewItem(Item.Name, FindListViewImageIndexForDBitem(Item))
        Row.SubItems.Add(Item.DatabaseItemType)
        Row.SubItems.Add(Item.DateLastModified.ToString("g"))
        Row.SubItems.Add(Item.LastModifiedBy)
        Row.SubItems.Add(If(TypeOf Item Is Folder, "", Item.GetSizeAsString_InKB()))
        Row.Tag = Item
        Return Row
    End Function

    ''' <summary>
    ''' True if the item is of the kind TypeToOpen lets the list show.
    ''' </summary>
    Private Function IsOfTypeToOpen(ByVal Item As DatabaseItem) As Boolean
        Dim Run As DatabaseRun = TryCast(Item, DatabaseRun)
        Select Case m_TypeToOpen
            Case TypesToOpen.All
                Return True
            Case TypesToOpen.Models
                Return Run IsNot Nothing AndAlso Run.RunType = DatabaseRun.RunTypes.Model
            Case TypesToOpen.Spectres
                Return Run IsNot Nothing AndAlso Run.IsSpectre
            Case TypesToOpen.Scenarios_And_Forecasts
                Return Run IsNot Nothing AndAlso (Run.RunType = DatabaseRun.RunTypes.Scenario OrElse Run.RunType = DatabaseRun.RunTypes.Forecast)
            Case TypesToOpen.Scenarios
                Return Run IsNot Nothing AndAlso Run.RunType = DatabaseRun.RunTypes.Scenario
            Case TypesToOpen.Forecasts
                Return Run IsNot Nothing AndAlso Run.RunType = DatabaseRun.RunTypes.Forecast
            Case TypesToOpen.Spreadsheets
                Return TypeOf Item Is DatabaseSpreadsheet
            Case TypesToOpen.Pipelines
                Return TypeOf Item Is DatabasePipeline
            Case TypesToOpen.Images
                Return TypeOf Item Is DatabaseImage
        End Select
        Return False
    End Function

#End Region

#Region "Tree and list events"

    Private Sub TreeView_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TreeView.BeforeSelect
        RaiseEvent BeforeSelectedFolderChanged(Me, e)
    End Sub

    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView.AfterSelect
        Try
            If e.Node Is Nothing Then Exit Sub
            LoadList(TreeView, e.Node)
            RaiseEvent AfterSelectedFolderChanged(Me, e)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView.SelectedIndexChanged
        RaiseEvent ListSelectionChanged(Me, e)
    End Sub

    ''' <summary>
    ''' A double-clicked folder is shown in the tree and list; any other item is opened when the
    ''' browser explores (dialogs choose the item through their own handlers).
    ''' </summary>
    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListView.DoubleClick
        Try
            Dim Item As DatabaseItem = SelectedDatabaseItem
            If Item Is Nothing Then Exit Sub
            RaiseEvent ListViewItemDoubleClick(Me, e)
            If TypeOf Item Is Folder Then
                Dim FolderNode As TreeNode = If(TreeView.SelectedNode Is Nothing, Nothing, GetNodeGivenFolderID(Item.ID, TreeView.SelectedNode))
                If FolderNode IsNot Nothing Then TreeView.SelectedNode = FolderNode
            ElseIf BrowserRole = ftBrowserRoles.ftExplore Then
                SetMicePointers(Cursors.WaitCursor)
                Item.GetCurrentDbItemWithMyLongName().Open()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

    Private Sub ListView_BeforeLabelEdit(ByVal sender As Object, ByVal e As LabelEditEventArgs) Handles ListView.BeforeLabelEdit
        OldItemName = ListView.Items(e.Item).Text
    End Sub

    ''' <summary>
    ''' Renames the edited item in the database; a failed rename puts the old text back.
    ''' </summary>
    Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As LabelEditEventArgs) Handles ListView.AfterLabelEdit
        Try
            If e.Label Is Nothing OrElse e.Label.Trim = OldItemName Then Exit Sub
            Dim Item As DatabaseItem = TryCast(ListView.Items(e.Item).Tag, DatabaseItem)
            If Item Is Nothing Then Exit Sub
            Item.Rename(e.Label, True)
            ' As after Properties: the folder reads its items again, so renamed sub-runs show too.
            Item.ParentFolder.RequireRefreshOfContents()
            ' Reload after the edit has finished, so the rows are not rebuilt under it
            BeginInvoke(Sub() Database.RaiseGuiNeedsUpdatingEvent(Me))
        Catch ex As Exception
            e.CancelEdit = True
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

End Class
