Imports System.IO
Imports FUTURE.Utilities
Imports MindFusion.Diagramming
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class EvvezoBrowser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reloads the data in the Evvezo Browser. Used when browser is running in debugging thread
    ''' </summary>
    Public Sub ReloadData_PossiblyFromAnotherThread()
        ' Invoke needs a window handle, so calls made before the handle exists are dropped rather
        ' than throwing. Invoke is synchronous: the calling thread waits until ReloadData has
        ' finished on the UI thread.
        If IsHandleCreated Then
            Invoke(DelegatetoReloadData)
        End If
    End Sub

    ''' <summary>
    ''' Used to enable calling ReloadData_PossiblyFromAnotherThread from another debugging thread.
    ''' </summary>
    Public Delegate Sub SubWithNoParams()

    ''' <summary>
    ''' Stores the refrence of the SubWithNoParams(actually reloading data) which is required for the implementation of ReloadData_PossiblyFromAnotherThread.  
    ''' </summary>
    Private DelegatetoReloadData As SubWithNoParams =
        Sub()
            ' Calls ReloadData with its defaults, so selection and scroll position are not kept.
            ReloadData()
        End Sub

    Private Sub NewRunSpectreToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewRunSpectreToolStripMenuItem.DropDownOpening
        Try

            ' ftUserGroup has no case, so the menu keeps whatever visibility was set last.
            Select Case DisplayType

                Case DisplayTypes.ftFolder
                    FolderNewToolStripMenuItem.Visible = True
                    RunNewToolStripMenuItem.Visible = True
                    SpectreNewToolStripMenuItem.Visible = True
                    HistoricalRunNewToolStripMenuItem.Visible = True
                    HistoricalSpectreNewToolStripMenuItem.Visible = True
                    AssetGroupNewToolStripSeparator.Visible = False
                    CountryNewToolStripMenuItem.Visible = False
                    LeaseNewToolStripMenuItem.Visible = False
                    FieldNewToolStripMenuItem.Visible = False
                    PlatformNewToolStripMenuItem.Visible = False
                    WellNewToolStripMenuItem.Visible = False
                    ReservoirNewToolStripMenuItem.Visible = False

                Case DisplayTypes.ftAsset
                    FolderNewToolStripMenuItem.Visible = False
                    RunNewToolStripMenuItem.Visible = False
                    SpectreNewToolStripMenuItem.Visible = False
                    HistoricalRunNewToolStripMenuItem.Visible = False
                    HistoricalSpectreNewToolStripMenuItem.Visible = False
                    AssetGroupNewToolStripSeparator.Visible = False
                    CountryNewToolStripMenuItem.Visible = True
                    LeaseNewToolStripMenuItem.Visible = True
                    FieldNewToolStripMenuItem.Visible = True
                    PlatformNewToolStripMenuItem.Visible = True
                    WellNewToolStripMenuItem.Visible = True
                    ReservoirNewToolStripMenuItem.Visible = True

            End Select

        Catch Ex As Exception
            ErrorsFromGUI(True, Ex, "", Nothing)
        End Try

    End Sub

    Private Sub RenameRunSpectreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameRunSpectreToolStripMenuItem.Click

        Try

            ' Change the value of OldItemName to current item name. Used in frmMain ListView_AfterLabelEdit
            OldItemName = SelectedDatabaseItem.Name
            ' OldItemName is set before editing starts, so the after-edit handler can compare
            ' against the name as it was.
            ListView.FocusedItem.BeginEdit()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub FolderLVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderLVToolStripMenuItem.Click, FolderNewToolStripMenuItem.Click
        ' Routine to create new folder.
        ' Change to respective label in edit mode after it is created.

        Try

            Dim NewLVItem As New ListViewItem
            Dim CurrentFolder As Folder = Database.DatabaseFolderFromId(SelectedNodeID)
            Dim NewFolder = New Folder(CurrentFolder, "")

            ' update lists and tree
            Database.RequireFoldersAndRunsRefresh()
            ' ReloadData calls CheckIfFoldersAndRunsNeedRefreshing, which picks up the refresh
            ' flag set on the line above, so the new folder is in the rebuilt list.
            ReloadData()

            ' change created item to edit mode.
            For Each item As ListViewItem In ListView.Items
                ' Items are matched by display text after the reload; every item with that text is
                ' scrolled to and put into edit mode.
                If item.Text = NewFolder.Name Then
                    item.EnsureVisible()
                    item.BeginEdit()
                End If
            Next

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub RunLVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RunLVToolStripMenuItem.Click, RunNewToolStripMenuItem.Click
        ' Routine to create new model.
        ' Call frmexplorernewitemname to enter the name for the new run and create and save a model run

        Dim NewRunName As String
        Dim Cur As Cursor

        Try

            ' Changing cursor
            Cur = Cursors.WaitCursor
            ' The cursor is reset in Finally, which also runs on the cancel exit and after an
            ' exception.
            SetMicePointers(Cur)

            ' Showing form to enter model name
            Dim NewItemNameDialog As New frmExplorerNewItemName
            NewItemNameDialog.Text = "Enter name for new Model"
            NewItemNameDialog.NewItemNameTextBox.Text = "New Model"
            NewItemNameDialog.ShowDialog(fMainForm)
            If NewItemNameDialog.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Cur = Cursors.Default
                SetMicePointers(Cur)
                Exit Sub
            End If
            ' The name is taken exactly as typed in the dialog.
            NewRunName = NewItemNameDialog.NewItemNameTextBox.Text
            NewItemNameDialog = Nothing

            ' creating a new run, naming and saving it. This creates all the dependencies. At this point save it to the database
            With fMainForm.CreateNewModel(NewRunName, Database, SelectedNodeID)
                ' The model is saved before ReloadData so the reloaded list includes it.
                .SaveRunToFile()
            End With

            ' update lists and tree
            ReloadData()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Cur = Cursors.Default
            SetMicePointers(Cur)
        End Try

    End Sub

    Private Sub CutOrCopyRunSpectreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyRunSpectreToolStripMenuItem.Click, CutRunSpectreToolStripMenuItem.Click

        ' copying one particular item to clipboard
        Try

            ' Any sender other than the Copy item is treated as Cut.
            If sender Is CopyRunSpectreToolStripMenuItem Then
                SendSelectedDBItemsToClipboard(DatabaseItem.CutCopyStates.ftCopy)
            Else
                SendSelectedDBItemsToClipboard(DatabaseItem.CutCopyStates.ftCut)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the selected database items to the clipboard with the cut/copy specifed
    ''' </summary>
    ''' <param name="CutCopyStatus">CutCopyStatus to be applied to the items copied</param>
    ''' <remarks>Used in line with Spectre objects moved between databases</remarks>
    Friend Sub SendSelectedDBItemsToClipboard(ByVal CutCopyStatus As DatabaseItem.CutCopyStates)

        ' clear explorer text item copied
        FutureApp.ExplorerItemsCopied.Clear()

        ' The clipboard is already cleared, so an empty selection also discards whatever was
        ' copied before.
        If ListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        For Each item As DatabaseItem In SelectedDatabaseItems
            ' Every item gets the same status, which PasteFromClipboard relies on when it reads
            ' only the first one.
            item.CutCopyStatus = CutCopyStatus
            FutureApp.ExplorerItemsCopied.Add(item)
        Next item

    End Sub

    Private Sub PasteLVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteLVToolStripMenuItem.Click,
        PasteRunSpectreToolStripMenuItem.Click,
        PasteWithoutSpectresToolStripMenuItem.Click, PasteWithoutSpectresToolStripMenuItem1.Click

        Dim Cur As Cursor

        Try

            ' Changing cursor
            Cur = Cursors.WaitCursor
            SetMicePointers(Cur)

            ' Determine if the Model has been pasted with or without it's child spectres
            If sender Is PasteWithoutSpectresToolStripMenuItem OrElse sender Is PasteWithoutSpectresToolStripMenuItem1 Then
                PasteFromClipboard(False)
            Else
                PasteFromClipboard(True)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally

            ' changing cursor back
            Cur = Cursors.Default
            SetMicePointers(Cur)

        End Try
    End Sub

    ''' <summary>
    ''' Pastes the database items currently in the application clipboard
    ''' </summary>
    ''' <param name="ShouldSpectresBeIncluded">True if any spectres below models should be pasted, False if not</param>
    ''' <remarks>Used in line with Spectre objects moved between databases</remarks>
    Friend Sub PasteFromClipboard(ShouldSpectresBeIncluded As Boolean)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' The process for pasting items into the database is slightly complex
        ' because it has to work for cut/paste as well as copy and paste,
        ' and there are a few complications because cut/copy may be
        ' between databases.
        '
        ' See the cut/copy code for more comment on how this is achieved.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' clear the List collecting IDs of items already processed
        ' This used to allow us to handle pasting runs with the same ID more than once,
        ' and if a run has already been processed, while preventing pasting child
        ' items twice where we process both the items and their children.
        FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Clear()

        ' check if any explorer items were copied 
        If FutureApp.ExplorerItemsCopied Is Nothing OrElse FutureApp.ExplorerItemsCopied.Count = 0 Then
            ' Exits before ExplorerItemsCopied(0) is read, so an empty or missing clipboard pastes
            ' nothing and raises no GUI update.
            Exit Sub
        End If

        ' get selected folder/run name
        Dim item As DatabaseItem = Nothing
        Dim TargetFolder As Folder = Nothing
        ' Only the first item's status and database are read, so every item in the list must share
        ' them; SendSelectedDBItemsToClipboard stamps one status on all of them. Both are captured
        ' here because a cut clears the list further down.
        Dim CutCopyStatus As DatabaseItem.CutCopyStates = FutureApp.ExplorerItemsCopied(0).CutCopyStatus
        Dim CopiedItemDatabase As FUTUREDatabase = FutureApp.ExplorerItemsCopied(0).Database

        Select Case DisplayType

            Case DisplayTypes.ftFolder

                ' Prefers the selected list item; when there is none, SelectedFolder is used as
                ' the paste target.
                If SelectedDatabaseItem IsNot Nothing Then
                    item = SelectedDatabaseItem.GetCurrentDbItemWithMyLongName
                End If

                ' check that an item was selected
                If item Is Nothing Then
                    ' otherwise if we have selected a folder, use this instead
                    item = SelectedFolder
                End If


                ' get selected folder for pasting
                If item.GetType Is GetType(Folder) Then
                    ' GetType Is compares exact types, so a subclass of Folder or DatabaseRun
                    ' leaves TargetFolder as Nothing.
                    TargetFolder = CType(item, Folder)
                End If

                ' if  item selected is a DatabaseRun
                ' get parent folder to paste to
                If item.GetType Is GetType(DatabaseRun) Then
                    ' A selected run pastes into the folder that holds it.
                    TargetFolder = CType(item, DatabaseRun).ParentFolder
                End If

                ' determine whether Models or Spectres are pasted to the selected Folder
                Dim IsMainRunTypeAModel = True
                ' IsMainRunTypeAModel stays True only when no copied run is a Model; the first
                ' Model found sets it False and ends the scan.
                For Each copiedItem As DatabaseItem In FutureApp.ExplorerItemsCopied
                    If TypeOf copiedItem Is DatabaseRun Then
                        If CType(copiedItem, DatabaseRun).RunType = DatabaseRun.RunTypes.Model Then
                            IsMainRunTypeAModel = False
                            Exit For
                        End If
                    End If
                Next

                ' Paste the Things in the Clipboard into the selected Folder
                For Each copiedItem As DatabaseItem In FutureApp.ExplorerItemsCopied

                    ' Need to paste Spectres now!
                    If IsMainRunTypeAModel And TypeOf copiedItem Is DatabaseRun AndAlso
                        (CType(copiedItem, DatabaseRun).RunType = DatabaseRun.RunTypes.Forecast) Then
                        ' Paste the spectre into the selected Folder
                        CType(copiedItem, DatabaseRun).Paste(TargetFolder, True, True)
                    ElseIf TypeOf copiedItem Is DatabaseRun AndAlso
                        (CType(copiedItem, DatabaseRun).RunType = DatabaseRun.RunTypes.Model) AndAlso
                        ShouldSpectresBeIncluded = False Then

                        ' Don't paste any spectres from the Model's associated SpectresFolder 
                        CType(copiedItem, DatabaseRun).Paste(TargetFolder, False, ShouldSpectresBeIncluded)
                    Else
                        ' Reached by folders, by Models when spectres are included, and by
                        ' Forecast runs when the clipboard also holds a Model.
                        copiedItem.Paste(TargetFolder)
                    End If

                Next

        End Select

        ' If we have a cut, clear our internal clipboard, to drop references
        ' to the cut objects.  We don't need it any more and we don't want
        ' references to old items.  We take this step both after cut and
        ' after paste in case of changes to Databases and items between these.
        If CutCopyStatus = DatabaseItem.CutCopyStates.ftCut Then
            ' After a cut the clipboard is emptied, so pasting a second time does nothing; a copy
            ' stays in the list and can be pasted again.
            FutureApp.ExplorerItemsCopied.Clear()
            ' Also trigger a refresh of the source database
            If CopiedItemDatabase IsNot Database Then
                CopiedItemDatabase.RaiseGuiNeedsUpdatingEvent(Me)
            End If
        End If

        'update current database
        Database.RaiseGuiNeedsUpdatingEvent(Me)


        ' report errors:
        FutureApp.CheckAndReportErrorsIfAny("Unable to copy some items, since they already exist in the destination database.", MsgBoxStyle.Information)

        ' clear the List collecting IDs of items already pasted
        FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Clear()

    End Sub

    Private Sub DeleteRunSpectreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteRunSpectreToolStripMenuItem.Click
        ' delete spectre/run item selected items from the database.

        Try

            ' Changing cursor
            Dim Cur As Cursor = Cursors.WaitCursor
            SetMicePointers(Cur)

            DeleteSelectedDBItems()

            ' changing cursor back
            Cur = Cursors.Default
            SetMicePointers(Cur)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try

    End Sub

    ''' <summary>
    ''' Delete the selected Database items from the database
    ''' </summary>
    Friend Sub DeleteSelectedDBItems()

        Dim Message As String
        Dim item As DatabaseItem
        Dim FolderOfDeletedItem As Folder

        ' getting selected items
        Dim ListOfSelectedDatabaseItems As List(Of DatabaseItem) = SelectedDatabaseItems

        ' Check if there are any selected DatabaseItems in lists
        If ListOfSelectedDatabaseItems.Count = 0 Then
            ' no items slected
            Exit Sub
        End If

        ' Keep track of the parent folder, so that it can be refreshed after deleting.
        FolderOfDeletedItem = ListOfSelectedDatabaseItems(0).ParentFolder

        ' constructing message to be given to the dialog box:
        If ListOfSelectedDatabaseItems.Count = 1 Then
            item = ListOfSelectedDatabaseItems(0)
            Message = "Are you sure you want to delete the " & item.DatabaseItemType & " '" & item.Name & "'?"
        Else
            ' Shown for two or more items, with the count in the text.
            Message = "Are you sure you want to delete the " & CStr(ListOfSelectedDatabaseItems.Count) & " selected item?"
        End If

        ' checking intention to delete
        If EvvezoTaskDialog.EvvezoMessageBox.Show(Message, "Confirm Delete From FUTURES Database", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            ' Nothing is deleted unless the user answers Yes.
            For Each item In ListOfSelectedDatabaseItems

                ' deleting item from the database. The function determines whether item is folder or run.
                item.DeleteFromDatabase()

            Next

            ' Force a refresh of the current folder
            FolderOfDeletedItem.RequireRefreshOfContents()

            ' update lists and tree
            Database.RaiseGuiNeedsUpdatingEvent(Me)

        End If

    End Sub

    Private Sub OpenPreviousVersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenPreviousVersionToolStripMenuItem.Click

        ' Essentially just calls the dialog to select the previous version to open
        Try

            Dim item As DatabaseItem = SelectedDatabaseItem.GetCurrentDbItemWithMyLongName
            ' Exact type check: only a DatabaseRun opens the version dialog; anything else gets
            ' the info message.
            If item.GetType Is GetType(DatabaseRun) Then

                ' Available total list of previous versions shown for RUN
                Dim Run As DatabaseRun = CType(item, DatabaseRun)

                ' Find the Previous version item to open
                Dim VersionSelectionForm As New OpenPreviousVersionForm(Run)

                Try
                    ' Open that version
                    If VersionSelectionForm.ShowDialog(fMainForm) = DialogResult.OK Then

                        ' Get it from the database and open it!
                        VersionSelectionForm.DBRunToRestore?.Open()

                        ' Refresh the browser
                        Database.RequireFoldersAndRunsRefresh()
                        ' The refresh flag is set first so the restored version shows in the reloaded
                        ' list.
                        ReloadData()

                    End If
                Finally
                    VersionSelectionForm.Close()
                    VersionSelectionForm.Dispose()
                    VersionSelectionForm = Nothing
                End Try
            Else
                ' selected item is not of DatabaseRun type, therefore error message
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please select a single Model to open.", "Open Previous Versions", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

#Region "ReloadData & FindSelectedNode"
    ''' <summary>
    ''' Realods the treeview and listview to show the updated data
    ''' </summary>
    ''' <param name="KeepSelection">bool value to keep the selection as before reloading data. Used mostly after OnEditLabel</param>
    ''' <param name="KeepScrollPosition">bool value to keep the Current Scroll Position as before reloading data. Used after Opening Output window and closing it</param>
    Public Sub ReloadData(Optional ByVal KeepSelection As Boolean = False, Optional ByVal KeepScrollPosition As Boolean = False)

        Dim OldTextFocusedItem As String = Nothing
        Dim OldTextListViewItems As List(Of String) = Nothing
        Dim OldScrollPosition As String = Nothing

        If KeepSelection Then
            ' Selection is captured as item text before the list is rebuilt; after the reload
            ' every item with a matching text is selected again, so duplicate names all come back
            ' selected.
            OldTextListViewItems = New List(Of String)(ListView.SelectedItems.Cast(Of ListViewItem)().[Select](Function(x) x.Text))

            If Not ListView.FocusedItem Is Nothing Then
                OldTextFocusedItem = ListView.FocusedItem.Text
            End If
        End If

        If KeepScrollPosition Then
            ' TopItem is only read in Details and List views; in other views OldScrollPosition
            ' stays Nothing and the restore step below finds no item.
            If ListView.View = View.Details OrElse ListView.View = View.List Then
                If ListView.TopItem IsNot Nothing Then
                    OldScrollPosition = ListView.TopItem.Text
                End If
            End If
        End If

        ' starting to update data
        ListView.BeginUpdate()
        TreeView.BeginUpdate()

        Dim specialtext As String

        ' getting old selected node ID.
        Dim NodeID As String = SelectedNodeID

        ' make sure the folders and runs of the database are up to date
        Database.CheckIfFoldersAndRunsNeedRefreshing(True)

        ' if SelectedNodeID is not available, then continue with head folder.
        ' This happens if the ftNodeID was deleted, or this is first time
        If NodeID = "" Then
            ' An empty SelectedNodeID falls back to the head folder, so the first load always has
            ' a node to look for.
            NodeID = Database.HeadFolder.ID
        End If

        ' clear the path for the GoForward and GoBack buttons since they are based on current paths.
        ForwardPath.Clear()
        BackPath.Clear()

        ' create top most node
        TreeView.Nodes.Clear()

        Select Case DisplayType

            Case DisplayTypes.ftFolder
                LoadFoldersTree()

            Case DisplayTypes.ftAsset
                ShowAssets()

            Case DisplayTypes.ftUserGroup
                ShowUsers()

        End Select

        ' Find the Selected node from the point of ftNodeID obtained at start of the procedure.
        ' Look in the top level with tempNode variable, and for m_IsNodeFound lookin in to deeper levels.
        ' once found, make it selected.
        m_IsNodeFound = False
        Dim tempNode As TreeNode
        For Each tempNode In TreeView.Nodes
            If tempNode.Name = NodeID Then
                TreeView.SelectedNode = tempNode
                tempNode.Expand()
                m_IsNodeFound = True
                Exit For
            End If

            ' Node found not in top level, now start checking children recursively
            FindSelectedNode(NodeID, tempNode)
        Next

        ' if the node is not found, which may happen if selected node is deleted,
        ' Display an info message and select the Mainfolder.
        If (Not m_IsNodeFound) Then
            specialtext = "The "
            Select Case DisplayType

                Case DisplayTypes.ftAsset
                    specialtext = specialtext & "asset "

                Case DisplayTypes.ftFolder
                    specialtext = specialtext & "folder "

                Case DisplayTypes.ftUserGroup
                    specialtext = specialtext & "user group "

            End Select
            specialtext = specialtext & "you were viewing has been deleted from the database."
            EvvezoTaskDialog.EvvezoMsgBox(specialtext, vbInformation, "Evvezo FUTURES")

            ' Assumes the tree has at least one node after loading; the first top-level node
            ' becomes the selection.
            TreeView.SelectedNode = TreeView.Nodes(0)

            ' Loads the list for the fallback node directly.
            LoadList(TreeView, TreeView.SelectedNode)

        End If

        If KeepSelection Then
            For Each item As ListViewItem In ListView.Items
                If OldTextListViewItems.Contains(item.Text) Then
                    item.Selected = True
                End If
            Next

            ' The focused item is looked up again by its old text, since the earlier ListViewItem
            ' objects were replaced.
            ListView.FocusedItem = GetItemByName(OldTextFocusedItem)
        End If
        TreeView.EndUpdate()
        ListView.EndUpdate()

        ' Scroll position is restored last, by the text of the previous top item.
        If KeepScrollPosition Then
            Dim ScrollTo = GetItemByName(OldScrollPosition)
            If ScrollTo IsNot Nothing Then
                ListView.TopItem = ScrollTo
            End If

        End If

    End Sub

    ''' <summary>
    ''' Gets the path for the given Folder
    ''' </summary>
    ''' <param name="Node">optional, the selected node is used if not given</param>
    ''' <param name="FolderID">optional</param>
    ''' <returns>Path string</returns>
    Public Function FolderPath(Optional ByVal Node As TreeNode = Nothing, Optional ByVal FolderID As Double = 0) As String
        Dim Path As String
        Dim TempNode As New TreeNode
        Dim parentNode As New TreeNode

        If Node Is Nothing Then
            TempNode = TreeView.SelectedNode
        Else
            TempNode = Node
        End If
        parentNode = TempNode.Parent
        If parentNode Is Nothing Then
            ' A node with no parent returns its text with no separator.
            Path = TempNode.Text
        Else
            Path = ""

            While parentNode IsNot Nothing
                ' Prefixes each node's text while walking up, then the root text goes in front.
                ' Example: Wells under Field A under Head gives "Head\Field A\Wells"; a root node
                ' gives just its own text.
                Path = "\" & TempNode.Text & Path
                TempNode = TempNode.Parent
                parentNode = parentNode.Parent
            End While
            Path = TempNode.Text & Path
        End If

        Return Path
    End Function
#End Region

    Public Event AfterSelectedFolderChanged As AfterSelectedFolderChangedEventHandler
    Public Event BeforeSelectedFolderChanged As BeforeSelectedFolderChangedEventHandler
    Public Event ListViewItemDoubleClick As ListViewItemDoubleClickEventHandler
    Public Event ListSelectionChanged As ListSelectionChangedEventHandler

    'Primary Declarations...

    Friend ItemsTypes As New Collection

    ''' <summary>
    ''' The 10 is only the initial capacity of the non-generic Stack; it grows past it.
    ''' </summary>
    Public BackPath As New Stack(10)
    Public ForwardPath As New Stack(10)
    Private m_IsNodeFound As Boolean = False

    Private m_TypeToOpen As TypesToOpen = TypesToOpen.All

    Public ShowBackupFolder As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Create an instance of a ListView column sorter and assign it
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter()
        ' The sorter is attached once here; column clicks reuse this same instance.
        Me.ListView.ListViewItemSorter = lvwColumnSorter
        UpdateMenuAndListImages()
    End Sub

    Private Sub UpdateMenuAndListImages()
        ' Uses fMainForm during construction, so the main form must already exist when this
        ' control is created.
        With fMainForm
            Me.RunPrivilegeToolStripMenuItem.Image = .GetFuturesImage("databaserole")
            Me.CutRunSpectreToolStripMenuItem.Image = .GetFuturesImage("cut")
            Me.CopyRunSpectreToolStripMenuItem.Image = .GetFuturesImage("copy")
            Me.PasteRunSpectreToolStripMenuItem.Image = .GetFuturesImage("paste")
            Me.DeleteRunSpectreToolStripMenuItem.Image = .GetFuturesImage("delete")
            Me.RenameRunSpectreToolStripMenuItem.Image = .GetFuturesImage("rename")
            Me.NewLVToolStripMenuItem.Image = .GetFuturesImage("new")
            Me.PasteLVToolStripMenuItem.Image = .GetFuturesImage("paste")
            Me.FolderLVToolStripMenuItem.Image = .GetFuturesImage("folderopen")
        End With
    End Sub

#Region " New Menu items :Spectre , Folder from Excel, rsm...... "


    ' Create new Spectre from RSM file.
    Private Sub FromRSMFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FromRSMFileToolStripMenuItem.Click, FromRSMFileToolStripMenuItem1.Click
        ' Create new Spectre from RSM file
        Try

            'form loading rsm data into the database
            Dim LoadingForm As New LoadRSMData
            'get name to create new run with
            Dim frmNewItem As New frmExplorerNewItemName
            Dim NewRunName As String
            frmNewItem.Text = "Enter New Spectre name"
            frmNewItem.ShowDialog(fMainForm)
            If frmNewItem.DialogResult = Windows.Forms.DialogResult.Cancel Then
                ' Cancel resets the cursor and leaves without opening the loading form.
                Dim Cur As Cursor = Cursors.Default
                SetMicePointers(Cur)
                Exit Sub
            End If
            NewRunName = frmNewItem.NewItemNameTextBox.Text

            frmNewItem = Nothing

            'populate form variables
            With LoadingForm
                .DatabaseTextBox.Text = DatabaseAddress
                ' The run name is the selected tree path plus the new name, joined with a
                ' backslash.
                .RunNameTextBox.Text = FolderPath() & "\" & NewRunName
                .RunNameTextBox.Enabled = True
                .RunNameLabel.Enabled = True
                .RunBrowseButton.Enabled = True
                .ShowDialog(fMainForm)
            End With


            ' update lists and tree
            Database.RequireFoldersAndRunsRefresh()
            ' Reloads whether or not the loading dialog created anything.
            ReloadData()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ' Create new Spectre from Excel, as from an RSM file.
    Private Sub FromExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FromExcelToolStripMenuItem.Click, FromExcelToolStripMenuItem1.Click
        Try
            Dim frmNewItem As New frmExplorerNewItemName
            frmNewItem.Text = "Enter New Spectre name"
            If frmNewItem.ShowDialog(fMainForm) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Using LoadingForm As New LoadProductionTableFromExcel
                LoadingForm.DatabaseTextBox.Text = DatabaseAddress
                LoadingForm.RunNameTextBox.Text = FolderPath() & "\" & frmNewItem.NewItemNameTextBox.Text
                LoadingForm.ShowDialog(fMainForm)
            End Using
            Database.RequireFoldersAndRunsRefresh()
            ReloadData()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

#Region " ChangeView "

    ' Routine to change the view

    ' Form Subs:
    Private Sub ChangeView(ByVal sender As Object, ByVal e As EventArgs) Handles SmallIconsLVToolStripMenuItem.Click, DetailsToolLVStripMenuItem.Click, LargeIconsLVToolStripMenuItem.Click

        Try

            ' Only the three view menu items are wired here, so the cast always gets a
            ' ToolStripMenuItem.
            Dim MI As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)

            ' Set View to desired value:
            If MI Is LargeIconsLVToolStripMenuItem Then
                ListView.View = View.LargeIcon
            ElseIf MI Is SmallIconsLVToolStripMenuItem Then
                ListView.View = View.SmallIcon
            ElseIf MI Is DetailsToolLVStripMenuItem Then
                ListView.View = View.Details
            End If

            ' Update the checked status of all the menu items:
            LargeIconsLVToolStripMenuItem.Checked = False
            SmallIconsLVToolStripMenuItem.Checked = False
            DetailsToolLVStripMenuItem.Checked = False
            If Not (MI Is Nothing) Then
                MI.Checked = True
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

#End Region

#Region " Sorting Base on column  "

    ' The class instance that will assist us in controlling the ListView column click sort routine
    Private lvwColumnSorter As ListViewColumnSorter

    ' This is the code for the LISTVIEW
    Private Sub ListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView.ColumnClick
        Try
            ' Every column click passes Ascending; handling of repeated clicks is left to
            ' SortListView.
            SortListView(e.Column, SortOrder.Ascending)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region
 

End Class
