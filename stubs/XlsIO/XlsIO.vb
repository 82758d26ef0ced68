' Stand-in for Syncfusion.XlsIO, which can't be had. Written for FUTURE from the calls its files make
' (engine, application, workbooks opened from streams or created, sheets, ranges, export of a range
' to a DataTable); the work is handed on to EPPlus 4.5.3.3 (.xlsx/.xlsm, with formula recalculation).
' The .xls (Excel 97-2003) format is not supported. Rows and columns are one-based, as the callers use them.
Imports System.IO
Imports OfficeOpenXml

Namespace Syncfusion.XlsIO

    Public Enum ExcelVersion
        Excel97to2003
        Excel2007
        Excel2010
        Excel2013
        Excel2016
        Xlsx
    End Enum

    <Flags>
    Public Enum ExcelParseOptions
        [Default] = 0
    End Enum

    <Flags>
    Public Enum ExcelExportDataTableOptions
        None = 0
        ''' <summary>The first row of the range gives the column names.</summary>
        ColumnNames = 1
        ''' <summary>Formulas give their recalculated results.</summary>
        ComputedFormulaValues = 2
        ''' <summary>Column types come from the cells (number, date, logical, text).</summary>
        DefaultStyleColumnTypes = 4
        ''' <summary>Dates stay serial (OLE Automation) numbers instead of DateTime.</summary>
        PreserveOleDate = 8
    End Enum

    Public Class ExcelEngine
        Implements IDisposable
        Public ReadOnly Property Excel As New IApplication
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each book As IWorkbook In Excel.Workbooks.List.ToArray
                book.Close()
            Next
        End Sub
    End Class

    Public Class IApplication
        Friend Sub New()
            Workbooks = New IWorkbooks(Me)
        End Sub
        Public Property DefaultVersion As ExcelVersion = ExcelVersion.Xlsx
        Public ReadOnly Property Workbooks As IWorkbooks
    End Class

    Public Class IWorkbooks
        Private ReadOnly m_App As IApplication
        Friend ReadOnly List As New List(Of IWorkbook)
        Friend Sub New(app As IApplication)
            m_App = app
        End Sub
        ''' <summary>Reads the whole stream; a FileStream's file becomes the workbook's file.</summary>
        Public Function Open(stream As Stream) As IWorkbook
            Return Open(stream, ExcelParseOptions.Default)
        End Function
        ''' <summary>
        ''' The options argument is ignored here, so every stream is read the same way, unlike
        ''' Syncfusion XlsIO, where the parse options change how a file is read.
        ''' </summary>
        Public Function Open(stream As Stream, options As ExcelParseOptions) As IWorkbook
            Dim bytes As New MemoryStream
            stream.CopyTo(bytes)
            Dim data() As Byte = bytes.ToArray
            Dim fileName As String = If(TypeOf stream Is FileStream, DirectCast(stream, FileStream).Name, Nothing)
            If data.Length >= 4 AndAlso data(0) = &HD0 AndAlso data(1) = &HCF AndAlso data(2) = &H11 AndAlso data(3) = &HE0 Then
                Throw New NotSupportedException("'" & fileName & "': the .xls (Excel 97-2003) format is not supported; save the workbook as .xlsx.")
            End If
            Dim book As New IWorkbook(Me, New ExcelPackage(New MemoryStream(data)), fileName)
            List.Add(book)
            Return book
        End Function
        Public Function Create() As IWorkbook
            Return Create(New String() {"Sheet1", "Sheet2", "Sheet3"})
        End Function
        Public Function Create(sheetNames() As String) As IWorkbook
            Dim book As New IWorkbook(Me, New ExcelPackage(), Nothing)
            For Each name As String In sheetNames
                book.Worksheets.Create(name)
            Next
            List.Add(book)
            Return book
        End Function
        Friend ReadOnly Property Application As IApplication
            Get
                Return m_App
            End Get
        End Property
    End Class

    Public Class IWorkbook
        Private ReadOnly m_Books As IWorkbooks
        Friend Package As ExcelPackage
        Private m_FileName As String

        Friend Sub New(books As IWorkbooks, package As ExcelPackage, fileName As String)
            m_Books = books
            Me.Package = package
            m_FileName = fileName
            Worksheets = New IWorksheets(Me)
            For Each ws As ExcelWorksheet In package.Workbook.Worksheets
                Worksheets.List.Add(New IWorksheet(Me, ws))
            Next
        End Sub
        Public ReadOnly Property Worksheets As IWorksheets
        Public ReadOnly Property FullFileName As String
            Get
                Return m_FileName
            End Get
        End Property
        ''' <summary>
        ''' Every workbook in this stub reports the application's DefaultVersion, whatever file it
        ''' came from, and MaxRowCount and MaxColumnCount follow that setting too; in Syncfusion
        ''' XlsIO a workbook's Version reflects its own file format.
        ''' </summary>
        Public ReadOnly Property Version As ExcelVersion
            Get
                Return m_Books.Application.DefaultVersion
            End Get
        End Property
        Public ReadOnly Property MaxRowCount As Integer
            Get
                Return If(Version = ExcelVersion.Excel97to2003, 65536, ExcelPackage.MaxRows)
            End Get
        End Property
        Public ReadOnly Property MaxColumnCount As Integer
            Get
                Return If(Version = ExcelVersion.Excel97to2003, 256, ExcelPackage.MaxColumns)
            End Get
        End Property
        Public Sub Save()
            If m_FileName Is Nothing Then Throw New InvalidOperationException("The workbook has no file yet: use SaveAs.")
            SaveAs(m_FileName)
        End Sub
        Public Sub SaveAs(fileName As String)
            Dim full As String = Path.GetFullPath(fileName)
            If Path.GetExtension(full).ToLowerInvariant = ".xls" Then
                Throw New NotSupportedException("'" & full & "': saving in the .xls (Excel 97-2003) format is not supported; use .xlsx.")
            End If
            ' Formulas are saved with their recalculated results.
            Package.Workbook.Calculate()
            File.WriteAllBytes(full, Package.GetAsByteArray())
            ' GetAsByteArray closes the package: go on working on a fresh copy of what was written.
            Dim reopened As New ExcelPackage(New MemoryStream(File.ReadAllBytes(full)))
            For Each sheet As IWorksheet In Worksheets
                sheet.Ws = reopened.Workbook.Worksheets(sheet.Ws.Name)
            Next
            Package = reopened
            m_FileName = full
        End Sub
        Public Sub Close()
            m_Books.List.Remove(Me)
            Package.Dispose()
        End Sub
    End Class

    Public Class IWorksheets
        Implements IEnumerable(Of IWorksheet)
        Private ReadOnly m_Book As IWorkbook
        Friend ReadOnly List As New List(Of IWorksheet)
        Friend Sub New(book As IWorkbook)
            m_Book = book
        End Sub
        ''' <summary>Nothing when the workbook holds no sheet of that name.</summary>
        Default Public ReadOnly Property Item(name As String) As IWorksheet
            Get
                Return List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As IWorksheet
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function Create(name As String) As IWorksheet
            Dim sheet As New IWorksheet(m_Book, m_Book.Package.Workbook.Worksheets.Add(name))
            List.Add(sheet)
            Return sheet
        End Function
        Public Function GetEnumerator() As IEnumerator(Of IWorksheet) Implements IEnumerable(Of IWorksheet).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class IWorksheet
        Friend Ws As ExcelWorksheet
        Friend Sub New(book As IWorkbook, ws As ExcelWorksheet)
            Workbook = book
            Me.Ws = ws
            MigrantRange = New IMigrantRange(Me)
        End Sub
        Public ReadOnly Property Workbook As IWorkbook
        Public ReadOnly Property MigrantRange As IMigrantRange
        Public Property Name As String
            Get
                Return Ws.Name
            End Get
            Set(value As String)
                If value <> Ws.Name Then Ws.Name = value
            End Set
        End Property
        ''' <summary>
        ''' A range in A1 notation ("A1:D20"), on this sheet unless the address names another sheet
        ''' of the workbook ("'Sheet 2'!A1:D20"), or a range named in the workbook.
        ''' </summary>
        Public ReadOnly Property Range(address As String) As IRange
            Get
                Dim names As ExcelNamedRangeCollection = Workbook.Package.Workbook.Names
                If names.ContainsKey(address.Trim) Then
                    Dim named As ExcelNamedRange = names(address.Trim)
                    Return New IRange(Workbook.Worksheets(named.Worksheet.Name), named.Start.Row, named.Start.Column, named.End.Row, named.End.Column)
                End If
                Dim cells As String = address.Trim.Replace("$", "")
                Dim sheet As IWorksheet = Me
                Dim separator As Integer = cells.LastIndexOf("!"c)
                If separator >= 0 Then
                    sheet = Workbook.Worksheets(cells.Substring(0, separator).Trim("'"c).Replace("''", "'"))
                    cells = cells.Substring(separator + 1)
                End If
                If sheet Is Nothing Then Throw New ArgumentException("The workbook has no sheet named in '" & address & "'.")
                Dim a As New ExcelAddress(cells)
                Return New IRange(sheet, a.Start.Row, a.Start.Column, a.End.Row, a.End.Column)
            End Get
        End Property
        Public ReadOnly Property Range(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(Me, row, column, row, column)
            End Get
        End Property
        ''' <summary>The block from A1 to the last cell holding anything.</summary>
        Public ReadOnly Property UsedRange As IRange
            Get
                ' This block always starts at A1, unlike Syncfusion XlsIO, whose UsedRange starts
                ' at the first cell in use.
                If Ws.Dimension Is Nothing Then Return Range(1, 1)
                Return New IRange(Me, 1, 1, Ws.Dimension.End.Row, Ws.Dimension.End.Column)
            End Get
        End Property
        ''' <summary>Removes every value, formula and format of the sheet.</summary>
        Public Sub Clear()
            If Ws.Dimension IsNot Nothing Then Ws.Cells(Ws.Dimension.Address).Clear()
        End Sub
        Public Sub SetText(row As Integer, column As Integer, text As String)
            Ws.Cells(row, column).Value = text
        End Sub
        Public Sub SetNumber(row As Integer, column As Integer, number As Double)
            Ws.Cells(row, column).Value = number
        End Sub
        Public Sub SetColumnWidth(column As Integer, width As Double)
            Ws.Column(column).Width = width
        End Sub
        ''' <summary>Writes the array down from (row, column) when isVertical, else across; returns its length.</summary>
        Public Function ImportArray(values() As String, firstRow As Integer, firstColumn As Integer, isVertical As Boolean) As Integer
            For i As Integer = 0 To values.Length - 1
                If isVertical Then SetText(firstRow + i, firstColumn, values(i)) Else SetText(firstRow, firstColumn + i, values(i))
            Next
            Return values.Length
        End Function

        ''' <summary>
        ''' Copies the range into a new DataTable, one row a sheet row. With ColumnNames the first row
        ''' names the columns (blank or repeated names get ColumnN). With DefaultStyleColumnTypes a
        ''' column whose cells are all numbers becomes Double, all logical Boolean, all dates DateTime
        ''' (unless PreserveOleDate), otherwise String; without it every column is String, numbers
        ''' written in full and dates as shown (or as serial numbers with PreserveOleDate).
        ''' </summary>
        Public Function ExportDataTable(range As IRange, options As ExcelExportDataTableOptions) As DataTable
            If (options And ExcelExportDataTableOptions.ComputedFormulaValues) <> 0 Then Workbook.Package.Workbook.Calculate()
            Dim preserveDates As Boolean = (options And ExcelExportDataTableOptions.PreserveOleDate) <> 0
            Dim typed As Boolean = (options And ExcelExportDataTableOptions.DefaultStyleColumnTypes) <> 0
            Dim firstDataRow As Integer = range.Row
            Dim table As New DataTable(Name)
            Dim names As New List(Of String)
            For c As Integer = range.Column To range.LastColumn
                Dim name As String = ""
                If (options And ExcelExportDataTableOptions.ColumnNames) <> 0 Then name = Ws.Cells(range.Row, c).Text.Trim
                If name = "" OrElse names.Contains(name, StringComparer.OrdinalIgnoreCase) Then name = "Column" & (c - range.Column + 1)
                names.Add(name)
            Next
            If (options And ExcelExportDataTableOptions.ColumnNames) <> 0 Then firstDataRow += 1
            Dim values(range.LastRow - firstDataRow, names.Count - 1) As Object
            For c As Integer = 0 To names.Count - 1
                Dim type As System.Type = Nothing
                For r As Integer = firstDataRow To range.LastRow
                    Dim cell As ExcelRange = Ws.Cells(r, range.Column + c)
                    Dim v As Object = cell.Value
                    If TypeOf v Is String AndAlso CStr(v) = "" Then v = Nothing
                    If TypeOf v Is DateTime Then v = CDate(v).ToOADate
                    If v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v) Then
                        Dim isDate As Boolean = cell.Style.Numberformat.Format IsNot Nothing AndAlso IsDateFormat(cell.Style.Numberformat.Format)
                        If Not typed Then
                            ' Text columns: numbers in full, or dates as shown unless kept serial.
                            v = If(isDate AndAlso Not preserveDates, cell.Text, CDbl(v).ToString("R", Globalization.CultureInfo.CurrentCulture))
                        ElseIf isDate AndAlso Not preserveDates Then
                            v = DateTime.FromOADate(CDbl(v))
                        Else
                            v = CDbl(v)
                        End If
                    End If
                    If TypeOf v Is ExcelErrorValue OrElse (Not typed AndAlso TypeOf v Is Boolean) Then v = cell.Text
                    values(r - firstDataRow, c) = v
                    If v IsNot Nothing Then type = If(type Is Nothing OrElse type Is v.GetType, v.GetType, GetType(String))
                Next
                table.Columns.Add(names(c), If(type, GetType(String)))
            Next
            For r As Integer = 0 To values.GetUpperBound(0)
                Dim row As DataRow = table.NewRow
                For c As Integer = 0 To names.Count - 1
                    Dim v As Object = values(r, c)
                    If v Is Nothing Then
                        row(c) = DBNull.Value
                    ElseIf table.Columns(c).DataType Is GetType(String) Then
                        row(c) = If(TypeOf v Is Double, CDbl(v).ToString(Globalization.CultureInfo.CurrentCulture), v.ToString)
                    Else
                        row(c) = v
                    End If
                Next
                table.Rows.Add(row)
            Next
            Return table
        End Function
        Private Shared Function IsDateFormat(format As String) As Boolean
            Dim f As String = Text.RegularExpressions.Regex.Replace(format, "\[[^\]]*\]|""[^""]*""", "").ToLowerInvariant
            Return f.Contains("d") OrElse f.Contains("y") OrElse (f.Contains("m") AndAlso Not f.Contains("0"))
        End Function
    End Class

    ''' <summary>A block of cells, from (Row, Column) to (LastRow, LastColumn), one-based.</summary>
    Public Class IRange
        Private ReadOnly m_Sheet As IWorksheet
        Friend Sub New(sheet As IWorksheet, row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer)
            m_Sheet = sheet
            Me.Row = Math.Min(row, lastRow) : Me.LastRow = Math.Max(row, lastRow)
            Me.Column = Math.Min(column, lastColumn) : Me.LastColumn = Math.Max(column, lastColumn)
        End Sub
        Public ReadOnly Property Worksheet As IWorksheet
            Get
                Return m_Sheet
            End Get
        End Property
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property LastRow As Integer
        Public ReadOnly Property LastColumn As Integer
        Private ReadOnly Property Cells As ExcelRange
            Get
                Return m_Sheet.Ws.Cells(Row, Column, LastRow, LastColumn)
            End Get
        End Property
        Private Sub Fill(value As Object)
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    m_Sheet.Ws.Cells(r, c).Value = value
                Next
            Next
        End Sub
        ''' <summary>Text of the first cell as shown; setting it writes the text into every cell.</summary>
        Public Property Text As String
            Get
                Return m_Sheet.Ws.Cells(Row, Column).Text
            End Get
            Set(value As String)
                Fill(value)
            End Set
        End Property
        Public Property Number As Double
            Get
                Dim v As Object = m_Sheet.Ws.Cells(Row, Column).Value
                If TypeOf v Is DateTime Then Return CDate(v).ToOADate
                Return If(v Is Nothing OrElse Not IsNumeric(v), Double.NaN, CDbl(v))
            End Get
            Set(value As Double)
                Fill(value)
            End Set
        End Property
        ''' <summary>Formula of the first cell, with its leading "="; setting it fills the range.</summary>
        Public Property Formula As String
            Get
                Return "=" & m_Sheet.Ws.Cells(Row, Column).Formula
            End Get
            Set(value As String)
                Cells.Formula = value.TrimStart("="c)
            End Set
        End Property
        Public Property NumberFormat As String
            Get
                Return m_Sheet.Ws.Cells(Row, Column).Style.Numberformat.Format
            End Get
            Set(value As String)
                Cells.Style.Numberformat.Format = value
            End Set
        End Property
        Public ReadOnly Property CellStyle As IStyle
            Get
                Return New IStyle(Cells)
            End Get
        End Property
    End Class

    ''' <summary>Reaches any cell or block of a sheet by (row, column) or (row, column, lastRow, lastColumn).</summary>
    Public Class IMigrantRange
        Private ReadOnly m_Sheet As IWorksheet
        Friend Sub New(sheet As IWorksheet)
            m_Sheet = sheet
        End Sub
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(m_Sheet, row, column, row, column)
            End Get
        End Property
        Default Public ReadOnly Property Item(row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer) As IRange
            Get
                Return New IRange(m_Sheet, row, column, lastRow, lastColumn)
            End Get
        End Property
    End Class

    Public Class IStyle
        Friend Sub New(cells As ExcelRange)
            Font = New IFont(cells)
        End Sub
        Public ReadOnly Property Font As IFont
    End Class

    Public Class IFont
        Private ReadOnly m_Cells As ExcelRange
        Friend Sub New(cells As ExcelRange)
            m_Cells = cells
        End Sub
        Public Property Bold As Boolean
            Get
                Return m_Cells.Style.Font.Bold
            End Get
            Set(value As Boolean)
                m_Cells.Style.Font.Bold = value
            End Set
        End Property
    End Class
End Namespace
