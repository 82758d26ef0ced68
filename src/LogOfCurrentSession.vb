''' <summary>
''' Shows log entries in a modal grid and lets the user narrow them in place with row filters. The
''' entries come either from the active model's current run and its child runs, or from the whole
''' session. ReadLog must run before the filter handlers, because it creates the DataView that every
''' filter step writes to. Both queries fill a typed template, so the two date columns hold Date
''' values that the grid formats with the stored date format. A run filter and a text filter are
''' kept apart and joined by CombinedFilterString. An error while applying either one clears both
''' filters and both menu marks.
''' </summary>
Friend Class LogOfCurrentSession
    Inherits FutureBaseModalForm

    Dim xDataTable As DataTable

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        LogDataGridView.DoubleBuffered(True)
    End Sub

    Friend Sub ReadLog(OnlyForCurrentCalculation As Boolean)
        Dim QryString As String
        If OnlyForCurrentCalculation Then
            Me.Text = "Log of calculation of current profiles"
            Dim CurrentRun As DatabaseRun
            ' With no active model, CurrentRun stays Nothing and the message branch below is
            ' taken.
            If FutureApp.ActiveModel IsNot Nothing Then CurrentRun = FutureApp.ActiveModel(False)

            If CurrentRun IsNot Nothing Then
                ' Selects entries of the current run or of any run whose parent is it, grouped by
                ' run name and newest first within each run.
                QryString = $"SELECT LogEntries.DateTimeOfEntry, LogEntries.EntryType AS Level, Runs.RunName AS RunName, LogEntries.TimeStepStart, LogEntries.EntityName,  " &
                $" LogEntries.TextOfEntry FROM LogEntries INNER JOIN Runs ON LogEntries.Run = Runs.Run WHERE (Runs.Run = '{CurrentRun.ID}' OR Runs.ParentRun = '{CurrentRun.ID}') ORDER BY RunName ASC, DateTimeOfEntry DESC"
                xDataTable = FutureApp.ActiveModel.Database.OpenDataTable(QryString, GetDataTableTemplate)
            Else
                ' Returns before the grid is bound, so no rows are loaded by this call.
                EvvezoTaskDialog.EvvezoMsgBox("No log entries found - run 'Save with Calculations' and try again.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Exit Sub
            End If
        Else
            Me.Text = "Log of current session"
            ' The LEFT JOIN keeps entries whose run has no row in Runs; their RunName is null.
            QryString = "SELECT LogEntries.DateTimeOfEntry, LogEntries.EntryType AS Level, Runs.RunName AS RunName, LogEntries.TimeStepStart, LogEntries.EntityName, LogEntries.TextOfEntry " &
               "FROM LogEntries LEFT JOIN Runs ON LogEntries.Run = Runs.Run ORDER BY DateTimeOfEntry DESC"
            xDataTable = FutureApp.DBForUndoChanges.OpenDataTable(QryString, GetDataTableTemplate)
        End If
        ' Filters are applied to this view, not to the grid or the table.
        dv = New DataView(xDataTable)

        LogDataGridView.DataSource = dv
        ' Adds the time to hundredths of a second after the stored date pattern, so entries within
        ' one second can still be told apart.
        LogDataGridView.Columns("DateTimeOfEntry").DefaultCellStyle.Format = FutureApp.StoredDateFormat & " HH:mm:ss.ff"
        LogDataGridView.Columns("TimeStepStart").DefaultCellStyle.Format = FutureApp.StoredDateFormat
    End Sub
    ''' <summary>
    ''' Builds an empty six-column table. Only the two date columns get an explicit type; the rest
    ''' keep the DataColumn default of String.
    ''' </summary>
    Private Function GetDataTableTemplate() As DataTable
        Dim xTable As New DataTable
        For i = 0 To 5
            Dim xColumn As New DataColumn
            Select Case i
                Case 0
                    xColumn.ColumnName = "DateTimeOfEntry"
                    xColumn.DataType = GetType(Date)
                Case 1
                    xColumn.ColumnName = "Level"
                Case 2
                    xColumn.ColumnName = "RunName"
                Case 3
                    xColumn.ColumnName = "TimeStepStart"
                    xColumn.DataType = GetType(Date)
                Case 4
                    xColumn.ColumnName = "EntityName"
                Case 5
                    xColumn.ColumnName = "TextOfEntry"
            End Select
            xTable.Columns.Add(xColumn)
        Next
        Return xTable

    End Function
    ''' <summary>
    ''' Sizes all columns to their content, then lets TextOfEntry fill the remaining width without
    ''' going narrower than its content width. Errors here are ignored.
    ''' </summary>
    Private Sub LogOfCurrentSession_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            LogDataGridView.AutoResizeColumns()
            Dim xColumn As DataGridViewColumn = LogDataGridView.Columns("TextOfEntry")
            xColumn.MinimumWidth = xColumn.Width
            xColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        Catch

        End Try

    End Sub

    Private Sub ExitButton_Click(eventSender As Object, eventArgs As EventArgs) Handles ExitButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            LogDataGridView.CopySelectedCellsToClipboard()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Dim dv As DataView
    Dim runFilter As String
    Dim textFilter As String


    ''' <summary>
    ''' With runFilter "[RunName] = 'A'" and a text filter, the result is "[RunName] = 'A' AND
    ''' (...)". When runFilter is empty, textFilter is returned; if that is also empty, the view
    ''' shows every row.
    ''' </summary>
    Private ReadOnly Property CombinedFilterString As String
        Get
            If Len(runFilter) > 0 Then
                If Len(textFilter) > 0 Then
                    Return runFilter & " AND " & textFilter
                Else
                    Return runFilter
                End If
            Else
                Return textFilter
            End If
        End Get
    End Property

    Private Sub ByCurrentRunIDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByCurrentRunIDToolStripMenuItem.Click
        Try
            ' With no current row there is no run name to filter on, so an unchecked mark is left
            ' unchanged.
            If LogDataGridView.CurrentRow Is Nothing AndAlso Not ByCurrentRunIDToolStripMenuItem.Checked Then
                Exit Sub
            End If

            ByCurrentRunIDToolStripMenuItem.Checked = Not ByCurrentRunIDToolStripMenuItem.Checked
            If ByCurrentRunIDToolStripMenuItem.Checked Then
                ' Doubles single quotes, so a name like O'Neil becomes 'O''Neil'. A null run name
                ' makes CStr throw, and the catch then clears all filters.
                runFilter = "[RunName] = '" & CStr(LogDataGridView.CurrentRow.Cells.Item("RunName").Value).Replace("'", "''") & "'"
            Else
                runFilter = String.Empty
            End If
            dv.RowFilter = CombinedFilterString

        Catch
            ResetFilters()

        End Try
    End Sub

    Private Sub ToolStripTextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        Try
            ' Only Enter applies the text, so typing alone leaves the view unchanged.
            If e.KeyCode = Keys.Enter Then

                If String.IsNullOrWhiteSpace(ToolStripTextBox1.Text) Then
                    textFilter = String.Empty
                    TextToolStripMenuItem.Checked = False
                Else
                    ' LIKE wildcards are escaped before quotes are doubled, so "50%" gives the
                    ' pattern '%50[%]%'.
                    Dim searchText As String = EscapeLikeText(ToolStripTextBox1.Text).Replace("'", "''")
                    ' Matches the text anywhere in the message, the level or the entity name.
                    textFilter = "(([TextOfEntry] LIKE '%" & searchText & "%') OR ([Level] LIKE '%" & searchText & "%') OR ([EntityName] LIKE '%" & searchText & "%'))"
                    TextToolStripMenuItem.Checked = True
                End If
                dv.RowFilter = CombinedFilterString

            End If
        Catch
            ResetFilters()

        End Try
    End Sub

    Private Sub ClearFiltersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearFiltersToolStripMenuItem.Click
        Try
            ResetFilters()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Wraps each LIKE wildcard or bracket in brackets so the DataView filter matches it literally;
    ''' for example, "a*b" becomes "a[*]b".
    ''' </summary>
    Private Function EscapeLikeText(value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Clears both filter parts and unchecks both menu marks, but leaves the search text box as
    ''' typed.
    ''' </summary>
    Private Sub ResetFilters()
        runFilter = String.Empty
        textFilter = String.Empty
        dv.RowFilter = CombinedFilterString
        ByCurrentRunIDToolStripMenuItem.Checked = False
        TextToolStripMenuItem.Checked = False
    End Sub

End Class
