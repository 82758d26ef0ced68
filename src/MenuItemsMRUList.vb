Imports System.Collections.Specialized
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Shows the entries of the linked MRU as numbered items in a drop-down menu and rebuilds them
''' whenever that MRU raises ListChanged.
''' </summary>
Public Class MenuItemsMRUList

    Private m_FileMenu As ToolStripDropDownItem
    Private m_NumEntries As Integer
    Protected m_FileNames As List(Of String)
    Private m_MenuItems As List(Of ToolStripItem)

    Private m_IsSeparatorNeeded As Boolean

    Public Event OpenFile(ByVal file_name As String)
    WithEvents m_MRU As MRU

    Public Sub New(ByVal linkedMRU As MRU, ByVal file_menu As ToolStripDropDownItem, ByVal IsSeparatorNeeded As Boolean)
        m_MRU = linkedMRU
        m_NumEntries = linkedMRU.MaxItemCount
        m_FileNames = linkedMRU.Items
        m_FileMenu = file_menu

        m_IsSeparatorNeeded = IsSeparatorNeeded

        ' Remember the menu items.
        m_MenuItems = New List(Of ToolStripItem)

        ' Builds the menu at once, so it is filled before any ListChanged arrives.
        UpdateMRUListOnGUI()
    End Sub

    ' The linked list has changed.
    Private Sub m_MRU_ListChanged(sender As Object) Handles m_MRU.ListChanged
        UpdateMRUListOnGUI()
    End Sub

    ' Remove our current menu items from the File menu.
    ' Create menu items for the files.
    ' Add the menu items to the File menu.
    Private Sub UpdateMRUListOnGUI()
        ' Remove existing menu items
        For Each menu_item As ToolStripItem In m_MenuItems
            ' Only items this class added are removed; other items already in the drop-down stay
            ' where they are.
            m_FileMenu.DropDownItems.Remove(menu_item)
        Next menu_item
        m_MenuItems = New List(Of ToolStripItem)

        ' The separator is tracked in m_MenuItems like any entry, which is why the empty check
        ' below treats a lone separator as an empty list.
        If m_IsSeparatorNeeded Then
            Dim sep As ToolStripSeparator = New ToolStripSeparator
            m_MenuItems.Add(sep)
            m_FileMenu.DropDownItems.Add(sep)
        End If

        ' Unshowable entries are removed after the loop, because removing from m_FileNames while
        ' enumerating it would throw InvalidOperationException.
        Dim badFileNames As StringCollection = New StringCollection

        ' Add a menu item for each file we remember.
        Dim i As Integer = 0
        For Each file_name As String In m_FileNames
            Dim tooltip As String
            Dim label As String
            ' Get label and tooltip
            Dim tupleTuple = GetDisplayNameAndTooltip(file_name)
            label = tupleTuple.Item1
            tooltip = tupleTuple.Item2
            If String.IsNullOrEmpty(label) Then
                badFileNames.Add(file_name)
            Else
                ' The counter advances only for shown entries, so numbering stays contiguous when
                ' some are skipped.
                i += 1
                ' The "&" makes the digit the access key, e.g. "&1  a.txt  (in C:\docs\)".
                label = "&" & i.ToString & "  " & label

                Dim meta As New ToolStripMenuItem(label, Nothing, AddressOf MruItem_Click)
                ' The raw entry goes in Tag so the click handler can pass it on unchanged.
                meta.Tag = file_name
                meta.ToolTipText = tooltip
                Dim file_item As ToolStripMenuItem = meta

                ' Remember and add the item.
                m_MenuItems.Add(file_item)
                m_FileMenu.DropDownItems.Add(file_item)
            End If
        Next file_name

        ' Clean up bad file names
        For Each badFileName As String In badFileNames
            m_FileNames.Remove(badFileName)
        Next

        ' If there are no menu items then display a disabled "<empty>" item.
        If (m_MenuItems.Count = 0) OrElse
           (m_MenuItems.Count = 1 AndAlso m_IsSeparatorNeeded) Then
            ' Counts one separator as empty, so the menu never shows only a separator.
            Dim file_item As New ToolStripMenuItem("<empty>")
            file_item.Enabled = False

            ' Remember and add the item.
            m_MenuItems.Add(file_item)
            m_FileMenu.DropDownItems.Add(file_item)
        End If
    End Sub

    ' Return a list to get at the menu items.
    Public ReadOnly Property MenuItems As List(Of ToolStripItem)
        Get
            Return m_MenuItems
        End Get
    End Property

    Protected Overridable Function GetDisplayNameAndTooltip(ByVal MRUEntry As String) As (String, String)
        Try
            ' For "C:\docs\a.txt" this gives "a.txt  (in C:\docs\)". If anything throws, both
            ' strings come back empty and the caller drops the entry.
            Dim label As String = Path.GetFileName(MRUEntry) & "  (in " & Path.GetDirectoryName(MRUEntry) & "\" & ")"
            Dim tooltip As String = MRUEntry
            Return (label, tooltip)
        Catch ex As Exception
            Return (String.Empty, String.Empty)
        End Try
    End Function

    ' See what menu item was selected and open that file.
    Protected Overridable Sub MruItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' A sender that is not a ToolStripMenuItem fails here and is handled by the Catch
            ' below.
            Dim menu_item As ToolStripMenuItem = sender

            If menu_item.Tag IsNot Nothing Then RaiseEvent OpenFile(menu_item.Tag.ToString)
        Catch ex As Exception
            ' Errors are reported here rather than escaping the click handler.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ' Add a file to the list.
    Public Overridable Sub AddEntry(ByVal file_name As String)
        ' If the file name is already in the list, move it to the top.
        If m_FileNames.Contains(file_name) Then m_FileNames.Remove(file_name)

        ' Insert the file name at the start of the list.
        m_FileNames.Insert(0, file_name)

        ' Remove any files past the end of the list.
        While m_FileNames.Count > m_NumEntries
            ' Trims back to MaxItemCount, e.g. with 5 the sixth entry (index 5) goes. With 0 the
            ' list ends up empty.
            m_FileNames.RemoveAt(m_NumEntries)
        End While

        ' Update the File menu.
        UpdateMRUListOnGUI()
    End Sub

    ' Remove a file from the list.
    Public Sub RemoveEntry(ByVal file_name As String)
        ' If the file name is in the list, remove it.
        If m_FileNames.Contains(file_name) Then
            ' AddEntry keeps names unique, so removing one occurrence removes the entry.
            m_FileNames.Remove(file_name)
            ' Update the File menu.
            UpdateMRUListOnGUI()
        End If
    End Sub

    ''' <summary>
    ''' this is now obsolete, we use a list of items, it doesnt have
    ''' anything to do with string collection <italic>(MenuItemsMRUList)</italic>
    ''' </summary>
    Friend Function DEPRECATED_GetLineSeparatedStringOfEntries() As String
        ' Joins entries with LF, e.g. "a", "b" gives "a" & vbLf & "b". An empty list gives "".
        Dim AllStr = ""
        Dim countEnt = m_FileNames.Count
        If countEnt > 0 Then
            AllStr = m_FileNames(0)
            For i As Integer = 1 To countEnt - 1
                AllStr &= vbLf.ToString & m_FileNames(i)
            Next
        Else
            AllStr = ""
        End If
        Return AllStr
    End Function

End Class
