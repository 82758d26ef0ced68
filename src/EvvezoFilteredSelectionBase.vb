''' <summary>
''' A list of items from which the user chooses some by ticking them. Above the list, a panel of
''' display options: a text filter on the item names, showing the chosen items only, choosing or
''' clearing all shown items, and reading a list of names from the clipboard. Derived controls
''' supply the items (InitializeSource) and may add columns and a further row filter.
''' </summary>
Public Class EvvezoFilteredSelectionBase
    Inherits UserControl

    ''' <summary>
    ''' The same name is used for the Boolean column added to the item table, for the grid column
    ''' bound to it, and inside the row filter text, so these three stay linked only while they
    ''' share this constant.
    ''' </summary>
    Private Const CHOSEN_COLUMN As String = "IsChosenColumn"
    ''' <summary>
    ''' Appended to a column header by AddFilterIndicator and stripped by RemoveFilterIndicator;
    ''' both test for it at the end of the header text, so it is added at most once.
    ''' </summary>
    Private Const FILTER_MARK As String = " ◀"

    ''' <summary>Raised when items are chosen or unchosen.</summary>
    Public Event ChosenItemsChanged(sender As Object, e As EventArgs)
    ''' <summary>Raised after the chosen items were read from a list of names.</summary>
    Public Event ChosenItemsReadFromList(sender As Object, e As EventArgs)

    Protected ReadOnly AvailableDGV As EvvezoDataGridView
    Protected ReadOnly DisplayOptionPanel As FlowLayoutPanel
    Private ReadOnly m_ChosenGridColumn As DataGridViewCheckBoxColumn
    Private ReadOnly m_NameGridColumn As DataGridViewTextBoxColumn
    Private ReadOnly m_NameFilterTextBox As TextBox
    Private ReadOnly m_ChosenOnlyCheckBox As CheckBox
    ''' <summary>
    ''' Stays empty until InitializeSource names the key column; the name filter, the name grid
    ''' column and every lookup of item names read the key through this field.
    ''' </summary>
    Private m_KeyColumnName As String = ""
    ''' <summary>
    ''' Added to the row filter in brackets, after the name and chosen-only parts.
    ''' </summary>
    Private m_AdditionalFilter As String

    ''' <summary>The table of items, with a Boolean column marking the chosen ones.</summary>
    Protected Property MainDT As DataTable

    Public Sub New()
        ' Bound to the Boolean column that InitializeSource adds, so ticking a box writes True or
        ' False into the item table's row.
        m_ChosenGridColumn = New DataGridViewCheckBoxColumn With {.Name = CHOSEN_COLUMN, .HeaderText = "", .DataPropertyName = CHOSEN_COLUMN, .Width = 30, .AutoSizeMode = DataGridViewAutoSizeColumnMode.None}
        ' DataPropertyName is left unset here; InitializeSource binds it to the key column.
        m_NameGridColumn = New DataGridViewTextBoxColumn With {.Name = "NameColumn", .HeaderText = "Name", .ReadOnly = True, .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill}
        ' With AutoGenerateColumns off, the grid shows only the columns added here and any that
        ' derived controls add, not every column of the item table.
        AvailableDGV = New EvvezoDataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                     .RowHeadersVisible = False, .IsBuiltInContextMenuEnabled = False, .AutoCommitCheckBoxOnChange = True}
        AvailableDGV.Columns.AddRange(New DataGridViewColumn() {m_ChosenGridColumn, m_NameGridColumn})

        DisplayOptionPanel = New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True}
        m_NameFilterTextBox = New TextBox With {.Width = 150}
        m_ChosenOnlyCheckBox = New CheckBox With {.Text = "Chosen only", .AutoSize = True}
        Dim chooseShownButton As New Button With {.Text = "Choose shown", .AutoSize = True}
        Dim clearButton As New Button With {.Text = "Clear", .AutoSize = True}
        Dim readListButton As New Button With {.Text = "Read list...", .AutoSize = True}
        DisplayOptionPanel.Controls.AddRange(New Control() {New Label With {.Text = "Filter:", .AutoSize = True, .Margin = New Padding(3, 6, 0, 0)},
                                                            m_NameFilterTextBox, m_ChosenOnlyCheckBox, chooseShownButton, clearButton, readListButton})
        ' Docking is laid out from the last added control backwards, so the panel added last takes
        ' the top edge and the grid fills what remains.
        Controls.Add(AvailableDGV)
        Controls.Add(DisplayOptionPanel)

        ' The filter is rebuilt on every keystroke and every change of the chosen-only box.
        AddHandler m_NameFilterTextBox.TextChanged, Sub() ApplyRowFilter()
        AddHandler m_ChosenOnlyCheckBox.CheckedChanged, Sub() ApplyRowFilter()
        AddHandler chooseShownButton.Click, AddressOf ChooseShownButton_Click
        AddHandler clearButton.Click, Sub() ClearChosenRows()
        AddHandler readListButton.Click, AddressOf ReadListButton_Click
        AddHandler AvailableDGV.CellValueChanged, AddressOf AvailableDGV_CellValueChanged
    End Sub

#Region "Source and filters"

    ''' <summary>
    ''' Shows the table's rows, named by keyColumn. With keepChosenItems, names chosen before stay
    ''' chosen; otherwise nothing is chosen.
    ''' </summary>
    Protected Sub InitializeSource(sourceTable As DataTable, keyColumn As DataColumn, keepChosenItems As Boolean)
        ' The chosen names are read before MainDT is replaced, because GetChosenItemNames reads
        ' the old table. The HashSet compares case-sensitively, so "ab" does not keep "AB" chosen.
        Dim previouslyChosen As New HashSet(Of String)(If(keepChosenItems, GetChosenItemNames(), New List(Of String)))
        m_KeyColumnName = keyColumn.ColumnName
        ' The column is added to the caller's own table. A table passed in again keeps the column,
        ' and the loop below overwrites every row's value.
        If Not sourceTable.Columns.Contains(CHOSEN_COLUMN) Then sourceTable.Columns.Add(CHOSEN_COLUMN, GetType(Boolean))
        For Each row As DataRow In sourceTable.Rows
            row(CHOSEN_COLUMN) = previouslyChosen.Contains(CStr(row(m_KeyColumnName)))
        Next
        MainDT = sourceTable
        m_NameGridColumn.DataPropertyName = m_KeyColumnName
        ' A new DataView is made for each source, so ApplyRowFilter must run again to carry over
        ' the current filter.
        AvailableDGV.DataSource = New DataView(MainDT)
        ApplyRowFilter()
        ' Raised even when no item ends up chosen, so listeners can refresh their counts.
        RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>A further row filter (DataView syntax) set by derived controls; Nothing for none.</summary>
    Protected Property AdditionalFilter As String
        Get
            Return m_AdditionalFilter
        End Get
        Set(value As String)
            m_AdditionalFilter = value
            ' Setting Nothing or "" drops this part of the filter. Setting it before any source is
            ' shown only stores the value, because ApplyRowFilter exits while there is no
            ' DataView.
            ApplyRowFilter()
        End Set
    End Property

    ''' <summary>A DataView filter keeping the rows whose column holds one of the values (or none of them).</summary>
    Protected Function CreateEqualityFilter(columnName As String, values As IEnumerable(Of String), negate As Boolean) As String
        ' An empty list gives Nothing, which AdditionalFilter treats as no filter, so negate with
        ' no values keeps every row.
        If values Is Nothing OrElse Not values.Any Then Return Nothing
        ' Example: column "Type" with values A and O'B gives "[Type] IN ('A','O''B')", with quotes
        ' doubled; a Nothing value becomes ''.
        Dim inList As String = "[" & columnName & "] IN (" & String.Join(",", values.Select(Function(v) "'" & If(v, "").Replace("'", "''") & "'")) & ")"
        Return If(negate, "NOT (" & inList & ")", inList)
    End Function

    Protected Sub AddFilterIndicator(column As DataGridViewColumn)
        If Not column.HeaderText.EndsWith(FILTER_MARK) Then column.HeaderText &= FILTER_MARK
    End Sub

    Protected Sub RemoveFilterIndicator(column As DataGridViewColumn)
        If column.HeaderText.EndsWith(FILTER_MARK) Then column.HeaderText = column.HeaderText.Substring(0, column.HeaderText.Length - FILTER_MARK.Length)
    End Sub

    Private Sub ApplyRowFilter()
        Dim view = TryCast(AvailableDGV.DataSource, DataView)
        ' There is no DataView before InitializeSource or after ClearDataSource, and then nothing
        ' is filtered.
        If view Is Nothing Then Exit Sub
        Dim parts As New List(Of String)
        Dim text As String = m_NameFilterTextBox.Text.Trim
        If text <> "" Then
            ' Brackets make the LIKE wildcards literal, so "5*" matches names containing "5*"
            ' rather than names starting with 5.
            Dim escaped As String = text.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
            parts.Add("[" & m_KeyColumnName & "] LIKE '*" & escaped & "*'")
        End If
        If m_ChosenOnlyCheckBox.Checked Then parts.Add("[" & CHOSEN_COLUMN & "] = True")
        If Not String.IsNullOrEmpty(m_AdditionalFilter) Then parts.Add("(" & m_AdditionalFilter & ")")
        ' Example: the text "ab" with chosen-only ticked gives "[Name] LIKE '*ab*' AND
        ' [IsChosenColumn] = True", taking Name as the key column. With no parts the filter is "",
        ' which shows every row.
        view.RowFilter = String.Join(" AND ", parts)
    End Sub

#End Region

#Region "Chosen items"

    Protected Function GetChosenRows() As List(Of DataRow)
        If MainDT Is Nothing Then Return New List(Of DataRow)
        ' Works on every row of the table, whatever the filter hides. A row whose chosen cell
        ' holds DBNull counts as not chosen.
        Return MainDT.Rows.Cast(Of DataRow).Where(Function(r) r(CHOSEN_COLUMN) IsNot DBNull.Value AndAlso CBool(r(CHOSEN_COLUMN))).ToList
    End Function

    Public Function GetChosenItemNames() As List(Of String)
        Return GetChosenRows().Select(Function(r) CStr(r(m_KeyColumnName))).ToList
    End Function

    Public Function GetChosenItemsCount() As Integer
        Return GetChosenRows().Count
    End Function

    Public ReadOnly Property TotalItemCount As Integer
        Get
            Return If(MainDT Is Nothing, 0, MainDT.Rows.Count)
        End Get
    End Property

    ''' <summary>Also chooses the items with these names (names not in the list are ignored).</summary>
    Public Sub ChooseListedItems(names As IEnumerable(Of String))
        If MainDT Is Nothing OrElse names Is Nothing Then Exit Sub
        ' Matches ignore case, and duplicate names collapse. Rows already chosen stay chosen, and
        ' the event is raised once after the loop.
        Dim wanted As New HashSet(Of String)(names, StringComparer.OrdinalIgnoreCase)
        For Each row As DataRow In MainDT.Rows
            If wanted.Contains(CStr(row(m_KeyColumnName))) Then row(CHOSEN_COLUMN) = True
        Next
        RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub ClearChosenRows()
        If MainDT Is Nothing Then Exit Sub
        For Each row As DataRow In MainDT.Rows
            row(CHOSEN_COLUMN) = False
        Next
        RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub ClearDataSource()
        ' From here on GetChosenRows returns an empty list, TotalItemCount is 0 and filter changes
        ' do nothing until InitializeSource runs again.
        AvailableDGV.DataSource = Nothing
        MainDT = Nothing
        RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub ClearSelection()
        ' Removes only the grid's highlight; the ticked items stay chosen.
        AvailableDGV.ClearSelection()
    End Sub

    Private Sub ChooseShownButton_Click(sender As Object, e As EventArgs)
        ' The grid holds only the rows that pass the current filter, so just the shown items are
        ' chosen.
        For Each row As DataGridViewRow In AvailableDGV.Rows
            Dim item = TryCast(row.DataBoundItem, DataRowView)
            If item IsNot Nothing Then item.Row(CHOSEN_COLUMN) = True
        Next
        RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Chooses the items named in the clipboard text, one name a line (or tab-separated).</summary>
    Private Sub ReadListButton_Click(sender As Object, e As EventArgs)
        Try
            If Not Clipboard.ContainsText Then
                EvvezoTaskDialog.ShowInformationMessage(Me.FindForm, "Copy a list of names (one a line) to the clipboard first.", "", "Read list")
                Exit Sub
            End If
            ' Example: "A\r\nB\tC " gives A, B and C; the empty piece between CR and LF is
            ' dropped.
            Dim names = Clipboard.GetText.Split({vbCr, vbLf, vbTab}, StringSplitOptions.RemoveEmptyEntries).Select(Function(n) n.Trim)
            ChooseListedItems(names)
            ' Raised after the ChosenItemsChanged event that ChooseListedItems raises.
            RaiseEvent ChosenItemsReadFromList(Me, EventArgs.Empty)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub AvailableDGV_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        ' Header cells have RowIndex -1 and are skipped; changes in other columns raise nothing.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = m_ChosenGridColumn.Index Then RaiseEvent ChosenItemsChanged(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
