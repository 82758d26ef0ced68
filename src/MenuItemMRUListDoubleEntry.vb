' Shows a recent-files menu where each stored entry joins a run long name and a database address
' with a separator string. The nested MRUFutureModelInfo splits an entry back into its parts. That
' split builds the menu label and tooltip, and on click it raises a two-argument OpenFile event
' that shadows the base one. The two-string AddEntry and RemoveEntry overloads build the joined
' string. The single-string AddEntry rejects strings without the separator, so the list holds only
' joined entries. Entries that cannot be parsed get empty labels, and the base list treats those
' as bad and removes them.
Imports System.IO

Public Class MenuItemMRUListDoubleEntry
    Inherits MenuItemsMRUList

    ''' <summary>
    ''' Separator between the two parts of every entry; if it changes, entries already in the list
    ''' that use the old separator will parse as invalid.
    ''' </summary>
    Private ReadOnly Property jointStr() As String
        Get
            Return "@@@"
        End Get
    End Property
    ''' <summary>
    ''' An entry is valid only when the split gives exactly two parts and both the run short name
    ''' and the DB file name are non-blank; otherwise every derived field is reset to empty.
    ''' </summary>
    Private Class MRUFutureModelInfo
        Private m_RunNameAndDBAddress As String
        Private m_DBAddress As String
        Private m_RunLongName As String
        Private m_RunShortName As String
        Private m_DBFileName As String
        Private m_joiningString As String
        Private m_IsValidEntry As Boolean
        Public Sub New(ByVal MRULongEntry As String, joiningString As String)
            m_RunNameAndDBAddress = MRULongEntry
            m_joiningString = joiningString
            ParseMRUEntry()
            If String.IsNullOrWhiteSpace(m_RunShortName) OrElse String.IsNullOrWhiteSpace(m_DBFileName) Then
                m_DBAddress = String.Empty
                m_RunLongName = String.Empty
                m_RunShortName = String.Empty
                m_DBFileName = String.Empty
                m_IsValidEntry = False
            Else
                m_IsValidEntry = True
            End If
        End Sub
        Private Function GetRunShortName(ByVal RunLongName As String) As String
            ' Text after the last backslash. With no backslash, LastIndexOf returns -1 and the
            ' whole name is kept, so "C:\runs\Base" gives "Base".
            Return RunLongName.Substring(RunLongName.LastIndexOf("\"c) + 1)
        End Function
        Private Sub ParseMRUEntry()
            ' Splits on the whole separator string, so "C:\runs\Base@@@D:\data\m.db" gives two
            ' parts; a run name that itself contains the separator gives more parts and leaves the
            ' fields unset.
            Dim arr = Split(m_RunNameAndDBAddress, m_joiningString)
            If arr.Length = 2 Then
                m_RunLongName = arr(0)
                m_DBAddress = arr(1)
                m_DBFileName = Path.GetFileName(m_DBAddress)
                m_RunShortName = GetRunShortName(m_RunLongName)
            End If
        End Sub
        Public ReadOnly Property RunNameAndDBAddress() As String
            Get
                Return m_RunNameAndDBAddress
            End Get
        End Property
        Public ReadOnly Property DBAddress() As String
            Get
                Return m_DBAddress
            End Get
        End Property
        Public ReadOnly Property RunLongName() As String
            Get
                Return m_RunLongName
            End Get
        End Property
        Public ReadOnly Property RunShortName() As String
            Get
                Return m_RunShortName
            End Get
        End Property
        Public ReadOnly Property DBFileName() As String
            Get
                Return m_DBFileName
            End Get
        End Property
        Public ReadOnly Property IsValidEntry() As Boolean
            Get
                Return m_IsValidEntry
            End Get
        End Property

    End Class
    Public Shadows Event OpenFile(ByVal RunLongName As String, DBAddress As String)
    Public Sub New(ByVal linkedMRU As MRU, ByVal file_menu As ToolStripDropDownItem, ByVal IsSeparatorNeeded As Boolean)
        MyBase.New(linkedMRU, file_menu, IsSeparatorNeeded)

    End Sub

    ''' <summary>
    ''' Returns a short label to display, and a tooltip
    ''' </summary>
    Protected Overrides Function GetDisplayNameAndTooltip(ByVal MRUEntry As String) As (String, String)
        Try
            Dim MRUFinfo As New MRUFutureModelInfo(MRUEntry, jointStr)
            If MRUFinfo.IsValidEntry Then
                With MRUFinfo
                    ' For the entry above, the label is "C:\runs\Base  [in D:\data\m.db]".
                    Dim label As String = .RunLongName & "  [in " & .DBAddress & "]"
                    Dim tooltip As String = .RunLongName & Environment.NewLine & " in " & Environment.NewLine & .DBAddress
                    Return (label, tooltip)
                End With
            Else
                Return (String.Empty, String.Empty)
            End If

        Catch ex As Exception ' this is to cover files that might not exist anymore
            ' A parsing exception returns empty strings, so the base list drops the entry instead
            ' of failing the whole menu rebuild.
            Return (String.Empty, String.Empty)
        End Try
    End Function

    ' See what menu item was selected and open that file.
    Protected Overrides Sub MruItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            Dim menu_item As ToolStripMenuItem = sender
            If menu_item.Tag IsNot Nothing Then
                ' IsValidEntry is not checked here, so for a tag that does not parse, handlers
                ' receive empty strings.
                Dim MRUFinfo As New MRUFutureModelInfo(menu_item.Tag.ToString, jointStr)
                RaiseEvent OpenFile(MRUFinfo.RunLongName, MRUFinfo.DBAddress)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ' Add a file to the list.
    Public Overrides Sub AddEntry(ByVal file_name As String)
        ' Only joined strings are stored, even when callers use the inherited single-string
        ' signature.
        If file_name.Contains(jointStr) Then
            MyBase.AddEntry(file_name)
        Else
            Throw New NotSupportedException()
        End If
    End Sub
    Public Overloads Sub AddEntry(ByVal RunLongName As String, DBAddress As String)
        Me.AddEntry(RunLongName & jointStr & DBAddress)
    End Sub

    ' Remove a file from the list.
    Public Overloads Sub RemoveEntry(ByVal RunLongName As String, DBAddress As String)
        ' Calls the inherited RemoveEntry, which rebuilds the menu only when this exact joined
        ' string is present.
        Me.RemoveEntry(RunLongName & jointStr & DBAddress)
    End Sub
End Class
