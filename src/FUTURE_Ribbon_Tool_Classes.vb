' Implements a combobox paired with a browse button, and a derived control that fills the combobox
' from an MRU list and keeps one validated entry. The base class lays out the pair: the combobox
' width is always Width minus ButtonWidth minus SeparatorWidth, recomputed by each size setter,
' and the height is forced to the combobox height plus 1. In the derived control, typing, picking
' from the list, the browse dialogs and the Text setter all go through ValidateEntry, which hands
' the accepted or fallback value to PushNewEntryToGUI; that method updates the MRU, the combobox
' and the stored selection, then raises EntryChanged. SetMRU decides whether entries are file
' paths or database long names, so Initialize and SetMRUListID or SetDatabase should run before
' the control is used.
Imports System.ComponentModel
Imports System.Windows.Forms

''' ------------------------------------------------------------------------------------
''' <summary>
''' base class for controls comprising a drop down combobox listing a
''' Most-Recently-Used selection list and a button control which,
''' when clicked, shows file or folder browsing dialog box.
''' </summary>
''' ------------------------------------------------------------------------------------
Partial Public MustInherit Class EvvezoDropDownBrowseButtonControl

    ''' <summary>
    ''' Starts at 0. EvvezoDropdownBrowseMRU sets it to 10 in its constructor.
    ''' </summary>
    Private m_separatorWidth As Integer = 0
#Region "Constructor"

    ''' <summary>
    ''' Protected because the class is MustInherit; only derived controls such as the MRU variant
    ''' can be created.
    ''' </summary>
    Protected Sub New()
        ' InitializeComponent must run after the base constructor so that ComboBoxControl,
        ' ButtonControl and ToolTip1 exist before any property touches them.
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "Text, size, and visibility definitions"
    ''' <summary>Set and get the "Text" property, which determines the 
    ''' text displayed by the dropdown Combobox control itself.</summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description( _
        "The text associated with the Combobox dropdown control.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            ' Reads the combobox text live; the derived MRU control overrides this to return its
            ' last validated entry instead.
            Return ComboBoxControl.Text
        End Get
        Set(ByVal value As String)
            ComboBoxControl.Text = value
        End Set
    End Property

    ''' <summary>Set and get the "ButtonText" property, which determines the 
    ''' text displayed by the associated button control.</summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description( _
        "The text associated with the Button control.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property ButtonText() As String
        Get
            Return ButtonControl.Text
        End Get
        Set(ByVal value As String)
            ButtonControl.Text = value
        End Set
    End Property

    ''' <summary>Set and get the "SeparatorWidth" property, which determines the space
    ''' between the Combobox control and the Button control.</summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description( _
        "Width of space between the dropdown and the button.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property SeparatorWidth() As Integer
        Get
            Return m_separatorWidth
        End Get
        Set(ByVal value As Integer)
            ' Keeps the separator from exceeding the space left beside the button. For example,
            ' with Width 100 and ButtonWidth 75, a request for 40 is cut to 25, leaving the
            ' combobox 0 wide.
            If value > Me.Width - Me.ButtonWidth Then value = Me.Width - Me.ButtonWidth
            m_separatorWidth = value
            ' Every width change ends here so the combobox absorbs whatever space is left over.
            UpdateTextBoxWidth()
        End Set
    End Property

    ''' <summary>Set and get the "ButtonWidth" property, which controls
    ''' the width of the Button control</summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Description("The width of the Button control.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property ButtonWidth() As Integer
        Get
            Return ButtonControl.Width
        End Get
        Set(ByVal value As Integer)
            ' Same clamp as SeparatorWidth, applied from the other side: the button may not exceed
            ' Width minus SeparatorWidth.
            If value > Me.Width - Me.SeparatorWidth Then value = Me.Width - Me.SeparatorWidth
            ButtonControl.Width = value
            UpdateTextBoxWidth()
        End Set
    End Property

    ''' <summary>Override the default Width property</summary>
    Public Shadows Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
        Set(ByVal value As Integer)
            ' Shadows rather than overrides, so only calls made through this type reach the
            ' relayout; the Resize handler covers changes made through the base Control.
            MyBase.Width = value
            Me.UpdateTextBoxWidth()
        End Set
    End Property

    ''' <summary>Override the default Height property, forcing it to the 
    ''' height required by the contained Combobox and Button.</summary>
    Public Shadows Property Height() As Integer
        Get
            Return MyBase.Height
        End Get
        Set(ByVal value As Integer)
            ' The requested height is ignored; the control always matches the combobox plus one
            ' pixel, so a 21-pixel combobox gives a height of 22 for both the control and the
            ' button.
            Dim H As Integer = Me.ComboBoxControl.Height + 1
            MyBase.Height = H
            ButtonControl.Height = H
        End Set
    End Property

    ''' <summary>Override the default Size property</summary>
    ''' <remarks>This maps the default Size property onto the WxH properties 
    ''' defined here.</remarks>
    Public Shadows Property Size() As System.Drawing.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            ' Height is applied before Width so the forced height is set first and the width
            ' setter then recomputes the combobox width.
            Me.Height = value.Height
            Me.Width = value.Width
        End Set
    End Property

    ''' <summary>Update the size of the contained Combobox control, based
    ''' on the total size and value of the Separator and Button</summary>
    Private Sub UpdateTextBoxWidth()

        ' Worked example: Width 300, ButtonWidth 75 and SeparatorWidth 10 give a combobox width of
        ' 215.
        ComboBoxControl.Width = Me.Width - ButtonWidth - SeparatorWidth
    End Sub

#End Region

    Private Sub EvvezoDropDownBrowseButtonControl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Reassigning Size runs the shadowed setter, which forces the height and recomputes the
        ' combobox width after any resize, including one from the designer or docking.
        Me.Size = Me.Size
        ' Collapses the text selection so the combobox text is not left highlighted after a
        ' relayout.
        Me.ComboBoxControl.Select(0, 0)
    End Sub

    Public Sub SetComboBoxToolTip(ToolTipText As String)
        ' Both tooltip helpers share the single ToolTip1 component, one text per child control.
        ToolTip1.SetToolTip(ComboBoxControl, ToolTipText)
    End Sub

    Public Sub SetButtonToolTip(ToolTipText As String)
        ToolTip1.SetToolTip(ButtonControl, ToolTipText)
    End Sub
End Class

''' <summary>
''' Ties the combobox to an MRU list and keeps one validated entry, either a file path or a database
''' item long name depending on the list.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class EvvezoDropdownBrowseMRU
    Inherits EvvezoDropDownBrowseButtonControl

#Region "Constructors"

    ''' <summary>
    ''' The active MRU list; when it is Nothing the combobox has no data source and no autocomplete.
    ''' </summary>
    Private m_MRU As MRU
    ''' <summary>
    ''' The database used to resolve entries; Nothing means entries are checked against the file
    ''' system.
    ''' </summary>
    Private m_DB As FUTUREDatabase
    ''' <summary>
    ''' Data source for the combobox, built over m_MRU.Items.
    ''' </summary>
    Private m_bindingList As BindingList(Of String)
    Private m_DialogTitle As String = ""
    Private m_BrowserMode As ftrBrowserMode = ftrBrowserMode.Open
    Private m_DBRecentFolderType As FUTUREDatabase.RecentFolderTypes = FUTUREDatabase.RecentFolderTypes.OpenRun
    ''' <summary>Item types which can be selected using a Root File Dialog type
    ''' form.
    ''' </summary>
    Private m_DBItemTypeFilter As EvvezoBrowser.TypesToOpen = EvvezoBrowser.TypesToOpen.All
    ''' <summary>
    ''' Only the open database dialog receives this option; the save dialog ignores it.
    ''' </summary>
    Private m_ShowDBBackupFolders As Boolean
    ''' <summary>
    ''' The item behind m_SelectedLongName; it is set only when a database entry is accepted in Open
    ''' mode.
    ''' </summary>
    Private m_selectedDBItem As DatabaseItem
    ''' <summary>
    ''' The last accepted entry, or an empty string when there is none; the Text property returns
    ''' this value.
    ''' </summary>
    Private m_SelectedLongName As String = ""

    Public Sub New()
        MyBase.New
        Me.ButtonText = "Browse..."
        ' ButtonWidth is set before SeparatorWidth because the separator clamp reads the button
        ' width, and the button clamp reads the separator, which is still 0 here.
        Me.ButtonWidth = 75
        Me.SeparatorWidth = 10
        Me.ComboBoxControl.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

#End Region

#Region "Events and Event Handlers"

    Private Sub ComboBoxControl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBoxControl.Validating
        Try
            ' Skips validation when the text still matches the accepted entry, ignoring case, so
            ' leaving the box unchanged does not push the entry again or raise EntryChanged.
            If Not String.Equals(Me.ComboBoxControl.Text, m_SelectedLongName, StringComparison.OrdinalIgnoreCase) Then ValidateEntry(Me.ComboBoxControl.Text)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to a BindingList of strings with no ValueMember, SelectedValue is the chosen string
    ''' itself.
    ''' </summary>
    Private Sub ComboBoxControl_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxControl.SelectionChangeCommitted
        Try
            ValidateEntry(CStr(Me.ComboBoxControl.SelectedValue))
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Launches a file or database item selection dialog and updates the 
    ''' combobox to reflect the selection.
    ''' </summary>
    Private Sub ButtonControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonControl.Click
        Try
            Dim newEntry As String
            ' A named list means entries are file paths, so the file dialogs are used with the MRU
            ' passed along; this check takes priority over a set database.
            If m_MRU?.IsNamedList = True Then
                If Me.FileBrowserMode = ftrBrowserMode.Open Then
                    ' Me.Text is the validated entry, not the raw combobox text, so the dialog
                    ' starts from the last accepted value.
                    newEntry = ShowOpenFileDialog(Me.FileDialogTitle, Me.Text, m_MRU,
                                                True)
                Else
                    newEntry = ShowSaveFileDialog(Me.FileDialogTitle,
                                                Me.Text, m_MRU, True)
                End If

            ElseIf Me.m_DB IsNot Nothing Then
                If Me.FileBrowserMode = ftrBrowserMode.Open Then
                    ' Only the open variant passes the backup folder option.
                    newEntry = ShowOpenDBItemDialog(Me.m_DB, Me.DBRecentFolderType,
                            Me.DBItemFilter, Me.FileDialogTitle, Me.Text,
                            Me.ShowDBBackupFolder)
                Else
                    newEntry = ShowSaveDBItemDialog(Me.m_DB, Me.DBRecentFolderType,
                            Me.DBItemFilter, Me.FileDialogTitle, Me.Text)
                End If
            Else
                ' With neither a named list nor a database there is nothing to browse, so the user
                ' is informed and the empty entry skips validation below.
                EvvezoTaskDialog.ShowInformationMessage(fMainForm, "Please specify a valid FUTURES database.",
                                                         "", "", "")
                newEntry = String.Empty
            End If
            ' A blank dialog result leaves the current selection as it is.
            If Not String.IsNullOrWhiteSpace(newEntry) Then ValidateEntry(newEntry)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

#Region "Properties and Methods Exposed to Owner form"

    Public Sub Initialize(ByVal MRUListID As String,
                ByVal browseDialogMode As ftrBrowserMode, Optional ByVal dialogTitle As String = "")
        ' SetMRUListID runs first, so the revalidation inside SetMRU uses the browser mode in
        ' force before this call.
        SetMRUListID(MRUListID)
        Me.FileBrowserMode = browseDialogMode
        Me.FileDialogTitle = dialogTitle
    End Sub

    ''' <summary>
    ''' This overload sets dialog options only; the MRU list and database still come from
    ''' SetMRUListID or SetDatabase.
    ''' </summary>
    Public Sub Initialize(ByVal browseDialogMode As ftrBrowserMode,
                        Optional ByVal dialogTitle As String = "",
                        Optional ByVal DB_RecentFolderType As FUTUREDatabase.RecentFolderTypes = FUTUREDatabase.RecentFolderTypes.OpenRun,
                        Optional ByVal DB_ItemTypeFilter As EvvezoBrowser.TypesToOpen = EvvezoBrowser.TypesToOpen.All,
                        Optional ByVal DB_ShowBackupFolder As Boolean = False)
        Me.FileBrowserMode = browseDialogMode
        Me.FileDialogTitle = dialogTitle
        Me.DBRecentFolderType = DB_RecentFolderType
        Me.DBItemFilter = DB_ItemTypeFilter
        Me.ShowDBBackupFolder = DB_ShowBackupFolder
    End Sub

    Public Sub SetDatabase(ByVal newDB As FUTUREDatabase)
        m_DB = newDB
        ' SetMRU reassigns m_DB in every branch, so the database finally kept is whatever the list
        ' ID resolves to, or Nothing, not necessarily newDB itself.
        SetMRUListID(m_DB?.Address)
    End Sub

    Public Sub SetMRUListID(ByVal value As String)
        Me.SetMRU(MyFutureUserSettings.GetMRU(value))
    End Sub

    Private Sub SetMRU(ByVal newMRU As MRU)

        ' If newMRU is a named list, then .Items will contain a list of 
        ' file addresses. If  newMRU is a db address or alias list
        ' then .Items will contain long names of database items
        If newMRU IsNot Nothing Then
            Me.m_MRU = newMRU
            ' PushNewEntryToGUI calls ResetBindings after adding to the MRU so the combobox
            ' re-reads these items.
            m_bindingList = New BindingList(Of String)(Me.m_MRU.Items)

            If newMRU.IsNamedList Then
                m_DB = Nothing
            Else
                ' A list that is not named carries a database address as its ListID, which is
                ' resolved back to a database.
                m_DB = FutureApp.FutureDatabaseFromAddress(newMRU.ListID)
            End If
            With Me.ComboBoxControl
                .MaxDropDownItems = m_MRU.MaxItemCount
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.ListItems

                .DataSource = m_bindingList
                ' Widens the drop-down to fit the longest item.
                Extensions.ResizeDropDownWidthToFitItems(Me.ComboBoxControl)
            End With
        Else
            Me.m_MRU = Nothing
            m_bindingList = Nothing
            m_DB = Nothing
            With Me.ComboBoxControl
                .DataSource = Nothing
                .AutoCompleteMode = AutoCompleteMode.None
            End With
        End If
        ' Rechecks the current entry against the new source; if it no longer validates it is
        ' cleared, because it equals m_SelectedLongName.
        ValidateEntry(m_SelectedLongName)
    End Sub

    Public Overrides Property Text() As String
        Get
            ' Returns the validated entry rather than whatever is typed in the box.
            Return m_SelectedLongName
        End Get
        Set(ByVal value As String)
            ' Assigned text is accepted only if it validates; otherwise the previous entry stays
            ' or is cleared, as in ValidateEntry.
            ValidateEntry(value)
        End Set
    End Property

    ''' <summary>Gets or sets whether the control is used to
    ''' open or save a file.
    ''' </summary>
    Public Property FileBrowserMode() As ftrBrowserMode
        Get
            Return Me.m_BrowserMode
        End Get
        Set(ByVal value As ftrBrowserMode)
            Me.m_BrowserMode = value
        End Set
    End Property

    ''' <summary>Gets or Sets file dialog title, which must be set before the form
    ''' is displayed</summary>
    Public Property FileDialogTitle() As String
        Get
            ' A blank title falls back to "Open" or "Save As", with " in (address)" appended when
            ' a database is set.
            If String.IsNullOrWhiteSpace(m_DialogTitle) Then
                Dim dbText As String = ""
                If m_DB IsNot Nothing Then dbText = $" in ({m_DB.Address})"
                If Me.FileBrowserMode = ftrBrowserMode.Open Then
                    Return "Open" & dbText
                Else
                    Return "Save As" & dbText
                End If
            Else
                Return m_DialogTitle
            End If
        End Get
        Set(ByVal value As String)
            Me.m_DialogTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets folder option can be passed if a db is specified, but a Named List is not.
    ''' </summary>
    Public Property DBRecentFolderType() As FUTUREDatabase.RecentFolderTypes
        Get
            Return Me.m_DBRecentFolderType
        End Get
        Set(value As FUTUREDatabase.RecentFolderTypes)
            Me.m_DBRecentFolderType = value
        End Set
    End Property

    Public Property DBItemFilter() As EvvezoBrowser.TypesToOpen
        Get
            Return Me.m_DBItemTypeFilter
        End Get
        Set(ByVal value As EvvezoBrowser.TypesToOpen)
            Me.m_DBItemTypeFilter = value
        End Set
    End Property

    Public Property ShowDBBackupFolder() As Boolean
        Get
            Return Me.m_ShowDBBackupFolders
        End Get
        Set(ByVal value As Boolean)
            Me.m_ShowDBBackupFolders = value
        End Set
    End Property

    Public ReadOnly Property DBItem() As DatabaseItem
        Get
            ' Nothing in file mode, in database save mode, and after the selection is cleared.
            Return m_selectedDBItem
        End Get
    End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Decides acceptance from four cases: file mode Open needs an existing file; file mode Save
    ''' needs an existing parent directory; database Open needs a non-blank long name that resolves
    ''' to an item; database Save needs the folder for that long name to resolve.
    ''' </summary>
    Private Sub ValidateEntry(entryToValidate As String)
        Dim entryIsValid As Boolean = False
        Dim newDBItem As DatabaseItem = Nothing
        If m_DB Is Nothing Then
            If Me.FileBrowserMode = ftrBrowserMode.Open Then
                entryIsValid = System.IO.File.Exists(entryToValidate)
            Else
                entryIsValid = System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(entryToValidate))
            End If
        Else
            If Me.FileBrowserMode = ftrBrowserMode.Open Then
                If Not String.IsNullOrWhiteSpace(entryToValidate) Then
                    newDBItem = m_DB.DatabaseItemFromLongName(entryToValidate)
                    If newDBItem IsNot Nothing Then entryIsValid = True
                End If
            Else
                If m_DB.DatabaseFolderFromLongNameOfItemWithin(entryToValidate) IsNot Nothing Then entryIsValid = True
            End If
        End If

        If entryIsValid = True Then
            PushNewEntryToGUI(entryToValidate, newDBItem)
        Else
            ' A rejected entry that is blank, or equal to the current one ignoring case, clears
            ' the selection; this covers a current entry that has stopped validating.
            If String.IsNullOrWhiteSpace(entryToValidate) OrElse entryToValidate.Equals(m_SelectedLongName,
                                                StringComparison.OrdinalIgnoreCase) Then
                PushNewEntryToGUI(String.Empty)
            Else
                ' Any other rejected entry reverts to the previous selection, so typing an invalid
                ' "B" over an accepted "A" restores "A" along with its database item.
                PushNewEntryToGUI(m_SelectedLongName, m_selectedDBItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every path through ValidateEntry ends here, so EntryChanged fires even when a rejected entry
    ''' only restores the previous value.
    ''' </summary>
    Private Sub PushNewEntryToGUI(validatedEntry As String, Optional newDBItem As DatabaseItem = Nothing)

        If String.IsNullOrWhiteSpace(validatedEntry) Then
            With ComboBoxControl
                ' Clearing SelectedIndex before Text avoids leaving a bound item selected with
                ' empty text.
                .SelectedIndex = -1
                .Text = String.Empty
                m_SelectedLongName = String.Empty
                m_selectedDBItem = Nothing
            End With
        Else
            ' Records the entry in the MRU before rebinding so the refreshed list includes it.
            m_MRU?.AddMostRecentItem(validatedEntry)
            m_bindingList?.ResetBindings()
            With Me.ComboBoxControl
                ' With a binding list the first item is selected after the refresh; without one
                ' the text is written directly.
                If m_bindingList IsNot Nothing Then .SelectedIndex = 0 Else .Text = validatedEntry
                Extensions.ResizeDropDownWidthToFitItems(Me.ComboBoxControl)
                m_SelectedLongName = validatedEntry
                m_selectedDBItem = newDBItem
            End With
        End If
        ' Leaves the caret at the start with no highlight, matching the Resize handler.
        Me.ComboBoxControl.Select(0, 0)
        OnEntryChanged()
    End Sub

    Public Event EntryChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Overridable so derived controls can act before or instead of raising the event.
    ''' </summary>
    Protected Overridable Sub OnEntryChanged()
        RaiseEvent EntryChanged(Me, New System.EventArgs())
    End Sub

#End Region

End Class
