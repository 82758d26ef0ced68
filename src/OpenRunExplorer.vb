''' <summary>
''' Dialog to pick one or more items of a database, starting in the folder most recently used
''' for this kind of dialog. The chosen items are read from OpenRunEvvezoBrowser after OK.
''' </summary>
Public Class OpenRunExplorer

    Private m_RecentFolderType As FUTUREDatabase.RecentFolderTypes

    Public Sub New(ByVal dbAddress As String, ByVal recentFolderType As FUTUREDatabase.RecentFolderTypes,
                   ByVal dbItemFilter As EvvezoBrowser.TypesToOpen, ByVal ShowBackupFolder As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler OpenRunEvvezoBrowser.ListView.DoubleClick, AddressOf BrowserListView_DoubleClick

        ApplyInitialSettings(dbAddress, recentFolderType, dbItemFilter, ShowBackupFolder)
    End Sub

    ''' <summary>
    ''' Points the dialog at a database, item filter and recent folder, so a kept dialog can be
    ''' shown again with new settings.
    ''' </summary>
    Public Sub ApplyInitialSettings(ByVal dbAddress As String, ByVal recentFolderType As FUTUREDatabase.RecentFolderTypes,
                                    ByVal dbItemFilter As EvvezoBrowser.TypesToOpen, ByVal ShowBackupFolder As Boolean)
        m_RecentFolderType = recentFolderType
        With OpenRunEvvezoBrowser
            .BrowserRole = ftBrowserRoles.ftOpenDialog
            .ShowBackupFolder = ShowBackupFolder
            .DatabaseAddress = dbAddress
            .TypeToOpen(False) = dbItemFilter
            .ReloadData(False, False)
            SelectRecentFolder(OpenRunEvvezoBrowser, .Database.RecentFolderID(recentFolderType))
        End With
        Me.Text = "Open - " & dbAddress
    End Sub

    ''' <summary>
    ''' Selects the folder with the given ID in the browser's tree, if it is there.
    ''' </summary>
    Friend Shared Sub SelectRecentFolder(ByVal browser As EvvezoBrowser, ByVal folderID As String)
        If String.IsNullOrEmpty(folderID) Then Return
        Dim foundNodes As TreeNode() = browser.TreeView.Nodes.Find(folderID, True)
        If foundNodes.Length > 0 Then browser.TreeView.SelectedNode = foundNodes(0)
    End Sub

    Public Property DialogTitle As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' OK remembers the folder shown, for the next dialog of the same kind.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            If OpenRunEvvezoBrowser.Database IsNot Nothing AndAlso OpenRunEvvezoBrowser.SelectedNodeID <> "" Then
                OpenRunEvvezoBrowser.Database.RecentFolderID(m_RecentFolderType) = OpenRunEvvezoBrowser.SelectedNodeID
            End If
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Double-clicking an item that is not a folder chooses it.
    ''' </summary>
    Private Sub BrowserListView_DoubleClick(sender As Object, e As EventArgs)
        Dim selectedItem As DatabaseItem = OpenRunEvvezoBrowser.SelectedDatabaseItem
        If selectedItem IsNot Nothing AndAlso TypeOf selectedItem IsNot Folder Then OK_Button.PerformClick()
    End Sub

End Class
