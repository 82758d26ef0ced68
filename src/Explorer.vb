''' <summary>
''' The database explorer docked on the Databases tab: an EvvezoBrowser over one FUTURES
''' database. Cut, copy, paste and delete from the ribbon act on the items selected in it.
''' </summary>
Public Class Explorer

    ''' <summary>
    ''' Opens the database at DBAddress. If it cannot be opened the error is reported and
    ''' DatabaseAddress stays empty, which callers take as a failed open.
    ''' </summary>
    Public Sub New(ByVal DBAddress As String)
        ' This call is required by the designer.
        InitializeComponent()

        FormTools.ApplyOSFont(Me)
        Try
            ExplorerEvvezoBrowser.BrowserRole = ftBrowserRoles.ftExplore
            ExplorerEvvezoBrowser.DatabaseAddress = DBAddress
            ExplorerEvvezoBrowser.ReloadData(False, False)
            Me.Text = "Database Explorer - " & DBAddress
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The address of the database shown; empty when it could not be opened.
    ''' </summary>
    Public ReadOnly Property DatabaseAddress As String
        Get
            If ExplorerEvvezoBrowser.Database Is Nothing Then Return ""
            Return ExplorerEvvezoBrowser.DatabaseAddress
        End Get
    End Property

    Public ReadOnly Property Database As FUTUREDatabase
        Get
            Return ExplorerEvvezoBrowser.Database
        End Get
    End Property

    ''' <summary>
    ''' The item selected in the list, or Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedDBItem As DatabaseItem
        Get
            Return ExplorerEvvezoBrowser.SelectedDatabaseItem
        End Get
    End Property

    Friend Overrides Sub CutSelectedItems()
        ExplorerEvvezoBrowser.SendSelectedDBItemsToClipboard(DatabaseItem.CutCopyStates.ftCut)
    End Sub

    Friend Overrides Sub CopySelectedItems()
        ExplorerEvvezoBrowser.SendSelectedDBItemsToClipboard(DatabaseItem.CutCopyStates.ftCopy)
    End Sub

    Friend Overrides Sub PasteFromClipboard()
        ExplorerEvvezoBrowser.PasteFromClipboard(True)
    End Sub

    Friend Overrides Sub PasteUnaccompanied()
        ExplorerEvvezoBrowser.PasteFromClipboard(False)
    End Sub

    Friend Overrides Sub DeleteSelectedItems()
        ExplorerEvvezoBrowser.DeleteSelectedDBItems()
    End Sub

End Class
