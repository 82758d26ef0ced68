Imports System.IO

''' <summary>
''' Shows the sheets of a workbook, one tab a sheet, as grids of the cells' displayed text. In
''' SelectRange mode the user marks cells and OK returns their address in SelectedRange, e.g.
''' "'Sheet 1'!B2:D20".
''' </summary>
Public Class ExcelViewer

    ''' <summary>
    ''' SelectRange shows the OK button and the selection label, and turns the close button into
    ''' Cancel.
    ''' </summary>
    Public Enum ViewMode
        ViewExcel
        SelectRange
    End Enum

    Private ReadOnly m_Mode As ViewMode
    Private m_SelectedRange As String = ""

    ''' <summary>Opens the workbook file read-only (it may be open in Excel).</summary>
    Public Sub New(ExcelFileName As String, Mode As ViewMode)
        Me.New(Mode)
        Using engine As New Syncfusion.XlsIO.ExcelEngine
            ' FileShare.ReadWrite lets the file open while another process has it open for
            ' writing. ShowWorkbook copies each cell's text into the grids, so the engine and
            ' stream can be disposed right after.
            Using stream As New FileStream(ExcelFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ShowWorkbook(engine.Excel.Workbooks.Open(stream))
            End Using
        End Using
        Text = "Excel - " & Path.GetFileName(ExcelFileName)
    End Sub

    Public Sub New(Workbook As Syncfusion.XlsIO.IWorkbook, Mode As ViewMode)
        Me.New(Mode)
        ' The caller's workbook is only read; it is neither closed nor disposed here.
        ShowWorkbook(Workbook)
    End Sub

    Private Sub New(Mode As ViewMode)
        ' This call is required by the designer.
        InitializeComponent()
        m_Mode = Mode
        OKButton.Visible = (Mode = ViewMode.SelectRange)
        SelectionLabel.Visible = (Mode = ViewMode.SelectRange)
        CancelButton_Renamed.Text = If(Mode = ViewMode.SelectRange, "Cancel", "Close")
    End Sub

    ''' <summary>Address of the cells marked when OK was pressed.</summary>
    Public ReadOnly Property SelectedRange As String
        Get
            Return m_SelectedRange
        End Get
    End Property

    Private Sub ShowWorkbook(Workbook As Syncfusion.XlsIO.IWorkbook)
        SheetsTabControl.TabPages.Clear()
        For Each sheet As Syncfusion.XlsIO.IWorksheet In Workbook.Worksheets
            Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                .RowHeadersWidth = 60, .SelectionMode = DataGridViewSelectionMode.CellSelect}
            Dim used As Syncfusion.XlsIO.IRange = sheet.UsedRange
            ' Columns and rows start at A1 even when the used range starts further in, so grid
            ' indexes match sheet positions. ConvertToXLColumnName takes the zero-based index, the
            ' same index a grid column has.
            For c As Integer = 1 To used.LastColumn
                Dim column As New DataGridViewTextBoxColumn With {.HeaderText = ADONETUtilities.ConvertToXLColumnName(c - 1), .SortMode = DataGridViewColumnSortMode.NotSortable, .Width = 80}
                grid.Columns.Add(column)
            Next
            For r As Integer = 1 To used.LastRow
                Dim values(used.LastColumn - 1) As Object
                For c As Integer = 1 To used.LastColumn
                    ' Text is the cell's displayed text, so numbers and dates appear as formatted
                    ' in the sheet and are all held as strings.
                    values(c - 1) = sheet.Range(r, c).Text
                Next
                ' Grid row r-1 holds sheet row r; the header shows the sheet's one-based number.
                grid.Rows(grid.Rows.Add(values)).HeaderCell.Value = r.ToString
            Next
            AddHandler grid.SelectionChanged, AddressOf Grid_SelectionChanged
            Dim page As New TabPage(sheet.Name)
            page.Controls.Add(grid)
            SheetsTabControl.TabPages.Add(page)
        Next
    End Sub

    ''' <summary>The block spanning the marked cells of the sheet shown, or "" when none is marked.</summary>
    Private Function RangeOfSelection() As String
        If SheetsTabControl.SelectedTab Is Nothing Then Return ""
        ' Each tab holds exactly one control, its grid, added by ShowWorkbook.
        Dim grid As DataGridView = DirectCast(SheetsTabControl.SelectedTab.Controls(0), DataGridView)
        If grid.SelectedCells.Count = 0 Then Return ""
        ' Takes the smallest block holding every marked cell. Example: cells at grid (1,1) and
        ' (19,3) give r1=1, c1=1, r2=19, c2=3, which is "B2:D20". Cells that are not side by side
        ' still give one spanning block.
        Dim r1 As Integer = Integer.MaxValue, c1 As Integer = Integer.MaxValue, r2 As Integer = -1, c2 As Integer = -1
        For Each cell As DataGridViewCell In grid.SelectedCells
            r1 = Math.Min(r1, cell.RowIndex) : r2 = Math.Max(r2, cell.RowIndex)
            c1 = Math.Min(c1, cell.ColumnIndex) : c2 = Math.Max(c2, cell.ColumnIndex)
        Next
        Dim address As String = ADONETUtilities.ConvertToXLColumnName(c1) & (r1 + 1)
        ' A single cell gives just "B2", without ":".
        If r2 > r1 OrElse c2 > c1 Then address &= ":" & ADONETUtilities.ConvertToXLColumnName(c2) & (r2 + 1)
        ' The sheet name is always quoted, with apostrophes doubled. Example: Bob's with B2 gives
        ' "'Bob''s'!B2".
        Return "'" & SheetsTabControl.SelectedTab.Text.Replace("'", "''") & "'!" & address
    End Function

    Private Sub Grid_SelectionChanged(sender As Object, e As EventArgs)
        SelectionLabel.Text = "Selected range: " & RangeOfSelection()
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            m_SelectedRange = RangeOfSelection()
            ' The error message is shown through ErrorsFromGUI, and the viewer stays open for
            ' another try.
            If m_SelectedRange = "" Then Throw New ApplicationException("Please select the cells of the range.")
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton_Renamed.Click
        ' Both Cancel and Close (the button's label in ViewExcel mode) end with
        ' DialogResult.Cancel, and SelectedRange keeps its previous value.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
