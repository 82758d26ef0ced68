''' <summary>
''' Dialog to choose the folder and name under which an item is saved in a database. It starts in
''' the folder most recently used for this kind of dialog. After OK, FullPathLabel holds the
''' folder path, NewItemName the name and TargetFolderID the folder.
''' </summary>
Public Class frmSaveAsExplorer

    Private m_RecentFolderType As FUTUREDatabase.RecentFolderTypes

    Public Sub New(ByVal dbAddress As String, ByVal recentFolderType As FUTUREDatabase.RecentFolderTypes)
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler SaveAsEvvezoBrowser.TreeView.AfterSelect, AddressOf BrowserTreeView_AfterSelect
        AddHandler SaveAsEvvezoBrowser.ListView.ItemSelectionChanged, AddressOf BrowserListView_ItemSelectionChanged

        m_RecentFolderType = recentFolderType
        TypeComboBox.DataSource = [Enum].GetValues(GetType(EvvezoBrowser.TypesToOpen))
        TypeComboBox.SelectedItem = TypeOfItemsSaved(recentFolderType)
        With SaveAsEvvezoBrowser
            .BrowserRole = ftBrowserRoles.ftSaveAsDialog
            .DatabaseAddress = dbAddress
            .TypeToOpen(False) = TypeOfItemsSaved(recentFolderType)
            .ReloadData(False, False)
            OpenRunExplorer.SelectRecentFolder(SaveAsEvvezoBrowser, .Database.RecentFolderID(recentFolderType))
        End With
        UpdateFullPathLabel()
        Me.Text = "Save As - " & dbAddress
    End Sub

    ''' <summary>
    ''' The kind of item a dialog of this recent-folder type saves, shown in TypeComboBox.
    ''' </summary>
    Private Shared Function TypeOfItemsSaved(ByVal recentFolderType As FUTUREDatabase.RecentFolderTypes) As EvvezoBrowser.TypesToOpen
        Select Case recentFolderType
            Case FUTUREDatabase.RecentFolderTypes.SaveRun, FUTUREDatabase.RecentFolderTypes.OpenRun
                Return EvvezoBrowser.TypesToOpen.Models
            Case FUTUREDatabase.RecentFolderTypes.SaveSpectre, FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre, FUTUREDatabase.RecentFolderTypes.OpenSpectre
                Return EvvezoBrowser.TypesToOpen.Spectres
            Case FUTUREDatabase.RecentFolderTypes.SavePipeline, FUTUREDatabase.RecentFolderTypes.OpenPipeline
                Return EvvezoBrowser.TypesToOpen.Pipelines
            Case FUTUREDatabase.RecentFolderTypes.SaveImage, FUTUREDatabase.RecentFolderTypes.OpenImage
                Return EvvezoBrowser.TypesToOpen.Images
            Case Else
                Return EvvezoBrowser.TypesToOpen.All
        End Select
    End Function

    Public Property DialogTitle As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The short name typed, without surrounding blanks.
    ''' </summary>
    Public ReadOnly Property NewItemName As String
        Get
            Return NameTextBox.Text.Trim
        End Get
    End Property

    ''' <summary>
    ''' Folder path and name, e.g. "Head\Field A\Run1".
    ''' </summary>
    Public ReadOnly Property NewItemLongName As String
        Get
            Return FullPathLabel.Text & "\" & NewItemName
        End Get
    End Property

    Public ReadOnly Property TargetFolderID As String
        Get
            Return SaveAsEvvezoBrowser.SelectedNodeID
        End Get
    End Property

    Private Sub UpdateFullPathLabel()
        If SaveAsEvvezoBrowser.TreeView.SelectedNode IsNot Nothing Then
            FullPathLabel.Text = SaveAsEvvezoBrowser.FolderPath()
        ElseIf SaveAsEvvezoBrowser.TreeView.TopNode IsNot Nothing Then
            FullPathLabel.Text = SaveAsEvvezoBrowser.FolderPath(SaveAsEvvezoBrowser.TreeView.TopNode)
        Else
            FullPathLabel.Text = ""
        End If
    End Sub

#Region "Events"

    Private Sub BrowserTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs)
        UpdateFullPathLabel()
    End Sub

    ''' <summary>
    ''' Clicking an item takes its name as the name to save under.
    ''' </summary>
    Private Sub BrowserListView_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs)
        Dim selectedItem As DatabaseItem = SaveAsEvvezoBrowser.SelectedDatabaseItem
        If e.IsSelected AndAlso selectedItem IsNot Nothing AndAlso TypeOf selectedItem IsNot Folder Then NameTextBox.Text = selectedItem.Name
    End Sub

    Private Sub TypeComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles TypeComboBox.SelectionChangeCommitted
        Try
            SaveAsEvvezoBrowser.TypeToOpen(True) = CType(TypeComboBox.SelectedItem, EvvezoBrowser.TypesToOpen)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' OK needs a name; it remembers the folder for the next dialog of the same kind.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            If NewItemName = "" Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please enter a name.", "Save As", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            UpdateFullPathLabel()
            If TargetFolderID <> "" Then SaveAsEvvezoBrowser.Database.RecentFolderID(m_RecentFolderType) = TargetFolderID
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

End Class
