' Stand-in for the SpreadsheetGear workbook library, which can't be had. Written for FUTURE from the
' calls its files make (workbook sets, workbooks, sheets, ranges, fonts, page setup); the work is
' handed on to EPPlus 4.5.3.3, which reads and writes .xlsx/.xlsm and recalculates formulas.
' .csv and .txt are read and written as plain text; .xls (FileFormat.Excel8) is not supported.
' Ranges are zero-based (row, column), as the callers use them.
Imports System.IO
Imports OfficeOpenXml

Namespace SpreadsheetGear

    ''' <summary>
    ''' Workbooks are built on EPPlus packages, and each worksheet and range refers back to the book
    ''' that owns it. A range keeps zero-based corners and turns them into EPPlus's one-based cells
    ''' whenever it reads or writes. Writing a value, formula or clear marks the book Dirty. The
    ''' next value read or save then recalculates the whole book first. Saving to .xlsx/.xlsm writes
    ''' the bytes, reopens them as a new package, and points every sheet and its shapes at the
    ''' reopened copy.
    ''' </summary>
    Public Enum FileFormat
        OpenXMLWorkbook
        OpenXMLWorkbookMacroEnabled
        Excel8
        CSV
        UnicodeText
    End Enum

    Public Enum ValueType
        Empty
        Number
        Text
        Logical
        [Error]
    End Enum

    Public Enum PageOrientation
        Portrait
        Landscape
    End Enum

    Public Enum UnderlineStyle
        None
        [Single]
        [Double]
    End Enum

    ''' <summary>What the collections of this library share: a list read by index and enumerated.</summary>
    Public MustInherit Class IListOf(Of T)
        Implements IEnumerable(Of T)
        Friend ReadOnly List As New List(Of T)
        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class Factory
        Private Sub New()
        End Sub
        Public Shared Function GetWorkbookSet() As IWorkbookSet
            Return New IWorkbookSet(Globalization.CultureInfo.CurrentCulture)
        End Function
        Public Shared Function GetWorkbookSet(culture As Globalization.CultureInfo) As IWorkbookSet
            Return New IWorkbookSet(culture)
        End Function
        Public Shared Function GetWorkbook(fileName As String) As IWorkbook
            Return GetWorkbookSet().Workbooks.Open(fileName)
        End Function
    End Class

    Public Class IWorkbookSet
        Friend Sub New(culture As Globalization.CultureInfo)
            Me.Culture = culture
            Workbooks = New IWorkbooks(Me)
        End Sub
        Public ReadOnly Property Culture As Globalization.CultureInfo
        Public ReadOnly Property Workbooks As IWorkbooks
        ''' <summary>Formulas are recalculated when a value is read after inputs have changed.</summary>
        Public Property CalculationOnDemand As Boolean
    End Class

    Public Class IWorkbooks
        Private ReadOnly m_Set As IWorkbookSet
        Friend ReadOnly List As New List(Of IWorkbook)
        Friend Sub New(owner As IWorkbookSet)
            m_Set = owner
        End Sub
        Public Function Add() As IWorkbook
            Dim book As New IWorkbook(m_Set, New ExcelPackage(), "Book" & (List.Count + 1), FileFormat.OpenXMLWorkbook)
            book.Worksheets.Add()
            List.Add(book)
            Return book
        End Function
        Public Function Open(fileName As String) As IWorkbook
            Dim full As String = Path.GetFullPath(fileName)
            Dim bytes() As Byte = File.ReadAllBytes(full)
            Dim format As FileFormat = FormatFromName(full)
            ' Zip content is an Open XML workbook whatever the extension (e.g. a temporary copy).
            If bytes.Length > 1 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B AndAlso format <> FileFormat.OpenXMLWorkbookMacroEnabled Then format = FileFormat.OpenXMLWorkbook
            Dim book As IWorkbook
            Select Case format
                ' This stub throws for the .xls format, unlike SpreadsheetGear, which opens Excel
                ' 97-2003 workbooks.
                Case FileFormat.Excel8
                    Throw New NotSupportedException("'" & full & "': the .xls (Excel 97-2003) format is not supported; save the workbook as .xlsx.")
                Case FileFormat.CSV, FileFormat.UnicodeText
                    book = New IWorkbook(m_Set, New ExcelPackage(), full, format)
                    book.Worksheets.Add().ReadText(full, format)
                Case Else
                    book = New IWorkbook(m_Set, New ExcelPackage(New MemoryStream(bytes)), full, format)
            End Select
            List.Add(book)
            Return book
        End Function
        Friend Shared Function FormatFromName(fileName As String) As FileFormat
            Select Case Path.GetExtension(fileName).ToLowerInvariant
                Case ".xlsx" : Return FileFormat.OpenXMLWorkbook
                Case ".xlsm" : Return FileFormat.OpenXMLWorkbookMacroEnabled
                Case ".csv" : Return FileFormat.CSV
                Case ".txt" : Return FileFormat.UnicodeText
                Case Else : Return FileFormat.Excel8
            End Select
        End Function
    End Class

    Public Class IWorkbook
        Friend Package As ExcelPackage
        ''' <summary>Set when a value or formula is written, cleared by the next recalculation.</summary>
        Friend Dirty As Boolean
        Private m_FullName As String
        Private m_Active As IWorksheet

        Friend Sub New(owner As IWorkbookSet, package As ExcelPackage, fullName As String, format As FileFormat)
            WorkbookSet = owner
            Me.Package = package
            m_FullName = fullName
            FileFormat = format
            Worksheets = New IWorksheets(Me)
            For Each ws As ExcelWorksheet In package.Workbook.Worksheets
                Worksheets.List.Add(New IWorksheet(Me, ws))
            Next
        End Sub
        Public ReadOnly Property WorkbookSet As IWorkbookSet
        Public ReadOnly Property Worksheets As IWorksheets
        Public Property FileFormat As FileFormat
        Public ReadOnly Property FullName As String
            Get
                Return m_FullName
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(m_FullName)
            End Get
        End Property
        Public Property ActiveWorksheet As IWorksheet
            Get
                If m_Active Is Nothing AndAlso Worksheets.Count > 0 Then m_Active = Worksheets(0)
                Return m_Active
            End Get
            Set(value As IWorksheet)
                m_Active = value
            End Set
        End Property
        Public Function NumberToDateTime(serialDate As Double) As DateTime
            Return DateTime.FromOADate(serialDate)
        End Function
        ''' <summary>Recalculates every formula of the workbook (EPPlus Calculate).</summary>
        Friend Sub Calculate()
            Package.Workbook.Calculate()
            Dirty = False
        End Sub
        Public Sub Save()
            SaveAs(m_FullName, FileFormat)
        End Sub
        Public Sub SaveAs(fileName As String, format As FileFormat)
            Dim full As String = Path.GetFullPath(fileName)
            Select Case format
                ' This stub throws here as well, whereas SpreadsheetGear can save a workbook in
                ' the Excel 97-2003 format.
                Case FileFormat.Excel8
                    Throw New NotSupportedException("'" & full & "': saving in the .xls (Excel 97-2003) format is not supported; use .xlsx.")
                Case FileFormat.CSV, FileFormat.UnicodeText
                    If Dirty Then Calculate()
                    ActiveWorksheet.WriteText(full, format)
                Case Else
                    ' Formulas are saved with their recalculated results.
                    If Dirty Then Calculate()
                    For Each sheet As IWorksheet In Worksheets
                        sheet.Shapes.DrawCharts()
                    Next
                    File.WriteAllBytes(full, Package.GetAsByteArray())
                    ' GetAsByteArray closes the package: go on working on a fresh copy of what was written.
                    Dim reopened As New ExcelPackage(New MemoryStream(File.ReadAllBytes(full)))
                    For Each sheet As IWorksheet In Worksheets
                        sheet.Ws = reopened.Workbook.Worksheets(sheet.Ws.Name)
                        sheet.Shapes.Rebind()
                    Next
                    Package = reopened
            End Select
            m_FullName = full
            FileFormat = format
        End Sub
        Public Sub Close()
            WorkbookSet.Workbooks.List.Remove(Me)
            Package.Dispose()
        End Sub
    End Class

    Public Class IWorksheets
        Inherits IListOf(Of IWorksheet)
        Private ReadOnly m_Book As IWorkbook
        Friend Sub New(book As IWorkbook)
            m_Book = book
        End Sub
        ''' <summary>Nothing when the workbook holds no sheet of that name.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As IWorksheet
            Get
                Return List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        ''' <summary>Adds a sheet named SheetN and makes it the active sheet.</summary>
        Public Function Add() As IWorksheet
            Dim i As Integer = List.Count + 1
            Do While Item("Sheet" & i) IsNot Nothing
                i += 1
            Loop
            Dim sheet As New IWorksheet(m_Book, m_Book.Package.Workbook.Worksheets.Add("Sheet" & i))
            List.Add(sheet)
            m_Book.ActiveWorksheet = sheet
            Return sheet
        End Function
    End Class

    Public Class ISheet
        Friend Ws As ExcelWorksheet
        Friend Sub New(book As IWorkbook, ws As ExcelWorksheet)
            Workbook = book
            Me.Ws = ws
            PageSetup = New IPageSetup(Me)
        End Sub
        Public ReadOnly Property Workbook As IWorkbook
        Public ReadOnly Property PageSetup As IPageSetup
        Public Property Name As String
            Get
                Return Ws.Name
            End Get
            Set(value As String)
                If value <> Ws.Name Then Ws.Name = value
            End Set
        End Property
    End Class

    Public Class IWorksheet
        Inherits ISheet
        Friend Sub New(book As IWorkbook, ws As ExcelWorksheet)
            MyBase.New(book, ws)
            Shapes = New Shapes.IShapes(Me)
        End Sub
        Public ReadOnly Property Shapes As Shapes.IShapes
        ''' <summary>All the cells of the sheet; index it by (row, column) or by address.</summary>
        Public ReadOnly Property Cells As IRange
            Get
                Return New IRange(Me, 0, 0, ExcelPackage.MaxRows - 1, ExcelPackage.MaxColumns - 1)
            End Get
        End Property
        Public ReadOnly Property Range As IRange
            Get
                Return Cells
            End Get
        End Property

        Friend Sub ReadText(fileName As String, format As FileFormat)
            Using parser As New FileIO.TextFieldParser(fileName, If(format = FileFormat.CSV, Text.Encoding.Default, Text.Encoding.Unicode))
                parser.SetDelimiters(If(format = FileFormat.CSV, ",", vbTab))
                Dim row As Integer = 1
                Do Until parser.EndOfData
                    Dim fields() As String = parser.ReadFields()
                    For c As Integer = 0 To fields.Length - 1
                        Dim number As Double
                        If Double.TryParse(fields(c), Globalization.NumberStyles.Float, Workbook.WorkbookSet.Culture, number) Then
                            Ws.Cells(row, c + 1).Value = number
                        ElseIf fields(c) <> "" Then
                            Ws.Cells(row, c + 1).Value = fields(c)
                        End If
                    Next
                    row += 1
                Loop
            End Using
        End Sub
        Friend Sub WriteText(fileName As String, format As FileFormat)
            Dim separator As String = If(format = FileFormat.CSV, ",", vbTab)
            Dim sb As New Text.StringBuilder
            If Ws.Dimension IsNot Nothing Then
                For r As Integer = 1 To Ws.Dimension.End.Row
                    Dim fields As New List(Of String)
                    For c As Integer = 1 To Ws.Dimension.End.Column
                        Dim field As String = Ws.Cells(r, c).Text
                        If format = FileFormat.CSV AndAlso (field.Contains(",") OrElse field.Contains("""")) Then field = """" & field.Replace("""", """""") & """"
                        fields.Add(field)
                    Next
                    sb.AppendLine(String.Join(separator, fields))
                Next
            End If
            File.WriteAllText(fileName, sb.ToString, If(format = FileFormat.CSV, Text.Encoding.Default, Text.Encoding.Unicode))
        End Sub
    End Class

    Public Class IRange
        Private ReadOnly m_Sheet As IWorksheet
        Private ReadOnly m_Row1, m_Col1, m_Row2, m_Col2 As Integer

        Friend Sub New(sheet As IWorksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            m_Sheet = sheet
            m_Row1 = Math.Min(row1, row2) : m_Row2 = Math.Max(row1, row2)
            m_Col1 = Math.Min(col1, col2) : m_Col2 = Math.Max(col1, col2)
        End Sub

        ''' <summary>The cell at (row, column) counted from the top left cell of this range.</summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(m_Sheet, m_Row1 + row, m_Col1 + column, m_Row1 + row, m_Col1 + column)
            End Get
        End Property
        Default Public ReadOnly Property Item(row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer) As IRange
            Get
                Return New IRange(m_Sheet, m_Row1 + row1, m_Col1 + column1, m_Row1 + row2, m_Col1 + column2)
            End Get
        End Property
        ''' <summary>A range given in A1 notation ("B2", "A1:C10"), on the sheet of this range.</summary>
        Default Public ReadOnly Property Item(address As String) As IRange
            Get
                Dim a As New ExcelAddress(address.Replace("$", ""))
                Return New IRange(m_Sheet, a.Start.Row - 1, a.Start.Column - 1, a.End.Row - 1, a.End.Column - 1)
            End Get
        End Property

        Public ReadOnly Property Worksheet As IWorksheet
            Get
                Return m_Sheet
            End Get
        End Property
        Public ReadOnly Property RowCount As Integer
            Get
                Return m_Row2 - m_Row1 + 1
            End Get
        End Property
        Public ReadOnly Property ColumnCount As Integer
            Get
                Return m_Col2 - m_Col1 + 1
            End Get
        End Property
        ''' <summary>Address with the sheet name, as charts refer to their data.</summary>
        Friend ReadOnly Property FullAddress As String
            Get
                Return Cells.FullAddressAbsolute
            End Get
        End Property

        Private ReadOnly Property Cells As ExcelRange
            Get
                Return m_Sheet.Ws.Cells(m_Row1 + 1, m_Col1 + 1, m_Row2 + 1, m_Col2 + 1)
            End Get
        End Property
        Private ReadOnly Property Book As IWorkbook
            Get
                Return m_Sheet.Workbook
            End Get
        End Property

        ''' <summary>
        ''' One cell gives its value (numbers as Double, dates as serial numbers, formulas as their
        ''' recalculated result); several cells give an Object(,). Setting an array fills the range
        ''' from it; setting anything else writes it into every cell.
        ''' </summary>
        Public Property Value As Object
            Get
                If Book.Dirty Then Book.Calculate()
                If RowCount = 1 AndAlso ColumnCount = 1 Then Return CellValue(m_Row1, m_Col1)
                Dim values(RowCount - 1, ColumnCount - 1) As Object
                For r As Integer = 0 To RowCount - 1
                    For c As Integer = 0 To ColumnCount - 1
                        values(r, c) = CellValue(m_Row1 + r, m_Col1 + c)
                    Next
                Next
                Return values
            End Get
            Set(value As Object)
                Dim values As Array = TryCast(value, Array)
                If values IsNot Nothing AndAlso values.Rank = 2 Then
                    For r As Integer = 0 To Math.Min(RowCount, values.GetLength(0)) - 1
                        For c As Integer = 0 To Math.Min(ColumnCount, values.GetLength(1)) - 1
                            SetCellValue(m_Row1 + r, m_Col1 + c, values.GetValue(r + values.GetLowerBound(0), c + values.GetLowerBound(1)))
                        Next
                    Next
                ElseIf values IsNot Nothing AndAlso values.Rank = 1 Then
                    For i As Integer = 0 To Math.Min(ColumnCount, values.Length) - 1
                        SetCellValue(m_Row1, m_Col1 + i, values.GetValue(i + values.GetLowerBound(0)))
                    Next
                Else
                    For r As Integer = m_Row1 To m_Row2
                        For c As Integer = m_Col1 To m_Col2
                            SetCellValue(r, c, value)
                        Next
                    Next
                End If
                Book.Dirty = True
            End Set
        End Property

        Private Function CellValue(row As Integer, col As Integer) As Object
            Dim v As Object = m_Sheet.Ws.Cells(row + 1, col + 1).Value
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate
            If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan).TotalDays
            If v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v) Then Return CDbl(v)
            Return v
        End Function
        Private Sub SetCellValue(row As Integer, col As Integer, v As Object)
            Dim cell As ExcelRange = m_Sheet.Ws.Cells(row + 1, col + 1)
            If TypeOf v Is DBNull Then v = Nothing
            If TypeOf v Is DateTime Then
                If cell.Style.Numberformat.NumFmtID = 0 Then cell.Style.Numberformat.Format = "m/d/yyyy"
                v = CDate(v).ToOADate
            ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso Not TypeOf v Is Char AndAlso IsNumeric(v) Then
                v = CDbl(v)
            End If
            cell.Value = v
        End Sub

        ''' <summary>Formula of the top left cell, with its leading "="; setting it fills the range.</summary>
        Public Property Formula As String
            Get
                Dim f As String = m_Sheet.Ws.Cells(m_Row1 + 1, m_Col1 + 1).Formula
                If String.IsNullOrEmpty(f) Then Return Convert.ToString(Value)
                Return "=" & f
            End Get
            Set(value As String)
                If value IsNot Nothing AndAlso value.StartsWith("=") Then
                    Cells.Formula = value.Substring(1)
                    Book.Dirty = True
                Else
                    Me.Value = value
                End If
            End Set
        End Property
        Public ReadOnly Property ValueType As ValueType
            Get
                Dim v As Object = Item(0, 0).Value
                If v Is Nothing Then Return ValueType.Empty
                If TypeOf v Is Double Then Return ValueType.Number
                If TypeOf v Is Boolean Then Return ValueType.Logical
                If TypeOf v Is ExcelErrorValue Then Return ValueType.Error
                If TypeOf v Is String AndAlso CStr(v) = "" Then Return ValueType.Empty
                Return ValueType.Text
            End Get
        End Property
        Public Property NumberFormat As String
            Get
                Return m_Sheet.Ws.Cells(m_Row1 + 1, m_Col1 + 1).Style.Numberformat.Format
            End Get
            Set(value As String)
                Cells.Style.Numberformat.Format = value
            End Set
        End Property
        ''' <summary>Width of the columns in characters of the standard font.</summary>
        Public Property ColumnWidth As Double
            Get
                Return m_Sheet.Ws.Column(m_Col1 + 1).Width
            End Get
            Set(value As Double)
                ' The stub sets at most 1001 columns from the first column of the range.
                ' SpreadsheetGear sets every column of the range, so here a width given through
                ' Cells leaves every column past the 1001st as it was.
                For c As Integer = m_Col1 To Math.Min(m_Col2, m_Col1 + 1000)
                    m_Sheet.Ws.Column(c + 1).Width = value
                Next
            End Set
        End Property
        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Cells)
            End Get
        End Property
        Public ReadOnly Property Interior As IInterior
            Get
                Return New IInterior(Cells)
            End Get
        End Property
        ''' <summary>Empties the cells (values and formulas) and leaves their formats.</summary>
        Public Sub ClearContents()
            Dim used As ExcelAddressBase = m_Sheet.Ws.Dimension
            If used Is Nothing Then Exit Sub
            Dim r1 As Integer = Math.Max(m_Row1 + 1, used.Start.Row), r2 As Integer = Math.Min(m_Row2 + 1, used.End.Row)
            Dim c1 As Integer = Math.Max(m_Col1 + 1, used.Start.Column), c2 As Integer = Math.Min(m_Col2 + 1, used.End.Column)
            If r1 > r2 OrElse c1 > c2 Then Exit Sub
            Dim filled As New List(Of Integer())
            For Each cell As ExcelRangeBase In m_Sheet.Ws.Cells(r1, c1, r2, c2)
                filled.Add({cell.Start.Row, cell.Start.Column})
            Next
            For Each rc As Integer() In filled
                m_Sheet.Ws.Cells(rc(0), rc(1)).Value = Nothing
            Next
            Book.Dirty = True
        End Sub
    End Class

    Public Class IInterior
        Private ReadOnly m_Cells As ExcelRange
        Friend Sub New(cells As ExcelRange)
            m_Cells = cells
        End Sub
        Public Property Color As System.Drawing.Color
            Get
                Dim argb As String = m_Cells.Style.Fill.BackgroundColor.Rgb
                If String.IsNullOrEmpty(argb) Then Return System.Drawing.Color.Empty
                Return System.Drawing.Color.FromArgb(Convert.ToInt32(argb, 16))
            End Get
            Set(value As System.Drawing.Color)
                m_Cells.Style.Fill.PatternType = Style.ExcelFillStyle.Solid
                m_Cells.Style.Fill.BackgroundColor.SetColor(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Font of cells (written through to them at once) or of chart text (kept here and drawn when
    ''' the workbook is saved).
    ''' </summary>
    Public Class IFont
        Private ReadOnly m_Cells As ExcelRange
        Friend m_Name As String = "Calibri", m_Size As Double = 11, m_Color As System.Drawing.Color = System.Drawing.Color.Black
        Friend m_Bold, m_Italic, m_Strike, m_Super, m_Sub As Boolean
        Private m_Underline As UnderlineStyle
        Friend Sub New(Optional cells As ExcelRange = Nothing)
            m_Cells = cells
        End Sub
        Private ReadOnly Property F As Style.ExcelFont
            Get
                Return m_Cells.Style.Font
            End Get
        End Property
        Public Property Name As String
            Get
                Return If(m_Cells Is Nothing, m_Name, F.Name)
            End Get
            Set(value As String)
                m_Name = value : If m_Cells IsNot Nothing Then F.Name = value
            End Set
        End Property
        Public Property Size As Double
            Get
                Return If(m_Cells Is Nothing, m_Size, F.Size)
            End Get
            Set(value As Double)
                m_Size = value : If m_Cells IsNot Nothing Then F.Size = CSng(value)
            End Set
        End Property
        Public Property Bold As Boolean
            Get
                Return If(m_Cells Is Nothing, m_Bold, F.Bold)
            End Get
            Set(value As Boolean)
                m_Bold = value : If m_Cells IsNot Nothing Then F.Bold = value
            End Set
        End Property
        Public Property Italic As Boolean
            Get
                Return If(m_Cells Is Nothing, m_Italic, F.Italic)
            End Get
            Set(value As Boolean)
                m_Italic = value : If m_Cells IsNot Nothing Then F.Italic = value
            End Set
        End Property
        Public Property Strikethrough As Boolean
            Get
                Return If(m_Cells Is Nothing, m_Strike, F.Strike)
            End Get
            Set(value As Boolean)
                m_Strike = value : If m_Cells IsNot Nothing Then F.Strike = value
            End Set
        End Property
        Public Property Superscript As Boolean
            Get
                Return If(m_Cells Is Nothing, m_Super, F.VerticalAlign = Style.ExcelVerticalAlignmentFont.Superscript)
            End Get
            Set(value As Boolean)
                m_Super = value
                If m_Cells IsNot Nothing AndAlso (value OrElse Superscript) Then F.VerticalAlign = If(value, Style.ExcelVerticalAlignmentFont.Superscript, Style.ExcelVerticalAlignmentFont.None)
            End Set
        End Property
        Public Property Subscript As Boolean
            Get
                Return If(m_Cells Is Nothing, m_Sub, F.VerticalAlign = Style.ExcelVerticalAlignmentFont.Subscript)
            End Get
            Set(value As Boolean)
                m_Sub = value
                If m_Cells IsNot Nothing AndAlso (value OrElse Subscript) Then F.VerticalAlign = If(value, Style.ExcelVerticalAlignmentFont.Subscript, Style.ExcelVerticalAlignmentFont.None)
            End Set
        End Property
        ''' <summary>Kept only: xlsx cell fonts carry no outline or shadow.</summary>
        Public Property OutlineFont As Boolean
        Public Property Shadow As Boolean
        Public Property Underline As UnderlineStyle
            Get
                If m_Cells Is Nothing Then Return m_Underline
                Select Case F.UnderLineType
                    Case Style.ExcelUnderLineType.Single : Return UnderlineStyle.Single
                    Case Style.ExcelUnderLineType.Double : Return UnderlineStyle.Double
                    Case Else : Return UnderlineStyle.None
                End Select
            End Get
            Set(value As UnderlineStyle)
                m_Underline = value
                If m_Cells IsNot Nothing Then
                    F.UnderLineType = If(value = UnderlineStyle.Single, Style.ExcelUnderLineType.Single, If(value = UnderlineStyle.Double, Style.ExcelUnderLineType.Double, Style.ExcelUnderLineType.None))
                End If
            End Set
        End Property
        Public Property Color As System.Drawing.Color
            Get
                If m_Cells Is Nothing OrElse String.IsNullOrEmpty(F.Color.Rgb) Then Return m_Color
                Return System.Drawing.Color.FromArgb(Convert.ToInt32(F.Color.Rgb, 16))
            End Get
            Set(value As System.Drawing.Color)
                m_Color = value : If m_Cells IsNot Nothing Then F.Color.SetColor(value)
            End Set
        End Property
    End Class

    ''' <summary>Printing layout of a sheet: orientation and header/footer texts (Excel codes such as &amp;F allowed).</summary>
    Public Class IPageSetup
        Private ReadOnly m_Sheet As ISheet
        Friend Sub New(sheet As ISheet)
            m_Sheet = sheet
        End Sub
        Private ReadOnly Property HF As ExcelHeaderFooter
            Get
                Return m_Sheet.Ws.HeaderFooter
            End Get
        End Property
        Public Property Orientation As PageOrientation
            Get
                Return If(m_Sheet.Ws.PrinterSettings.Orientation = eOrientation.Landscape, PageOrientation.Landscape, PageOrientation.Portrait)
            End Get
            Set(value As PageOrientation)
                m_Sheet.Ws.PrinterSettings.Orientation = If(value = PageOrientation.Landscape, eOrientation.Landscape, eOrientation.Portrait)
            End Set
        End Property
        Public Property LeftHeader As String
            Get
                Return HF.OddHeader.LeftAlignedText
            End Get
            Set(value As String)
                HF.OddHeader.LeftAlignedText = value
            End Set
        End Property
        Public Property CenterHeader As String
            Get
                Return HF.OddHeader.CenteredText
            End Get
            Set(value As String)
                HF.OddHeader.CenteredText = value
            End Set
        End Property
        Public Property RightHeader As String
            Get
                Return HF.OddHeader.RightAlignedText
            End Get
            Set(value As String)
                HF.OddHeader.RightAlignedText = value
            End Set
        End Property
        Public Property LeftFooter As String
            Get
                Return HF.OddFooter.LeftAlignedText
            End Get
            Set(value As String)
                HF.OddFooter.LeftAlignedText = value
            End Set
        End Property
        Public Property CenterFooter As String
            Get
                Return HF.OddFooter.CenteredText
            End Get
            Set(value As String)
                HF.OddFooter.CenteredText = value
            End Set
        End Property
        Public Property RightFooter As String
            Get
                Return HF.OddFooter.RightAlignedText
            End Get
            Set(value As String)
                HF.OddFooter.RightAlignedText = value
            End Set
        End Property
    End Class
End Namespace
