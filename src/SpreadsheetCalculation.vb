Imports System.IO

''' <summary>
''' Links a workbook to a model. At each date of the calculation the SpreadsheetInputOrExports write
''' their values into the workbook, the workbook recalculates, and the SpreadsheetOutputs read their
''' results back. The workbook is a copy of a spreadsheet stored in the database (DbSpreadsheet), or,
''' for the calculations a forecast run builds for its SpreadsheetExports, a file (SetFileAddress).
''' With UsesSuccessiveRowsOrColumns each date uses the next row (dates in a column) or the next
''' column (a row of dates) after the cells named; otherwise the same cells are used for every date.
''' </summary>
Public Class SpreadsheetCalculation
    Inherits EntityInModel

    Enum DatesForWriteReadOptions
        EveryReportStep
        FromExcelRange
        SpecifiedDates
    End Enum

    Private m_DbSpreadsheetId As String = ""
    Private m_DatesForWriteRead As DatesForWriteReadOptions = DatesForWriteReadOptions.EveryReportStep
    Private m_DateRange As String = ""
    Private m_UsesSuccessiveRowsOrColumns As Boolean
    Private m_Uses_A_RowOfDates As Boolean
    Private m_SaveAtEndOfCalculationFlag As Boolean
    Private m_FileAddress As String = ""
    Private m_SsgWorkbook As SpreadsheetGear.IWorkbook
    Private m_CopyLocation As String = ""
    Private m_CurrentReadWriteStep As Integer
    Private m_CurrentDate As Date
    Private ReadOnly m_SpreadsheetInputOrExports As New List(Of SpreadsheetInputOrExport)
    Private ReadOnly m_SpreadsheetOutputs As New List(Of SpreadsheetOutput)

    Public Sub New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Public Sub New(Parent_Model As Model, CalculationName As String)
        MyBase.New(Parent_Model, CalculationName)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            Return ParentModel.SpreadsheetCalculations
        End Get
    End Property
    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property
    Protected Overrides Sub Delete_EntitySpecific()
        ' Copies are iterated, because each deletion takes the item out of these lists.
        For Each inputOrExport In m_SpreadsheetInputOrExports.ToArray
            inputOrExport.Delete(Nothing)
        Next
        For Each output In m_SpreadsheetOutputs.ToArray
            output.Delete(Nothing)
        Next
        DisposeOfSsgWorkbook()
    End Sub

#Region "Settings (stored)"
    Public Property DbSpreadsheetId As String
        Get
            Return m_DbSpreadsheetId
        End Get
        Set(value As String)
            If value <> m_DbSpreadsheetId Then DisposeOfSsgWorkbook()
            m_DbSpreadsheetId = value
        End Set
    End Property
    Public Property DatesForWriteRead As DatesForWriteReadOptions
        Get
            Return m_DatesForWriteRead
        End Get
        Set(value As DatesForWriteReadOptions)
            m_DatesForWriteRead = value
        End Set
    End Property
    ''' <summary>Address of the cells holding the dates, e.g. "Inputs!A2:A40".</summary>
    Public Property DateRange As String
        Get
            Return m_DateRange
        End Get
        Set(value As String)
            m_DateRange = value
        End Set
    End Property
    Public Property UsesSuccessiveRowsOrColumns As Boolean
        Get
            Return m_UsesSuccessiveRowsOrColumns
        End Get
        Set(value As Boolean)
            m_UsesSuccessiveRowsOrColumns = value
        End Set
    End Property
    Public Property Uses_A_RowOfDates As Boolean
        Get
            Return m_Uses_A_RowOfDates
        End Get
        Set(value As Boolean)
            m_Uses_A_RowOfDates = value
        End Set
    End Property
    Public Property SaveAtEndOfCalculationFlag As Boolean
        Get
            Return m_SaveAtEndOfCalculationFlag
        End Get
        Set(value As Boolean)
            m_SaveAtEndOfCalculationFlag = value
        End Set
    End Property
#End Region

    Public ReadOnly Property DbSpreadsheet As DatabaseSpreadsheet
        Get
            If String.IsNullOrEmpty(m_DbSpreadsheetId) Then Return Nothing
            Return ParentModel.Database.DatabaseSpreadsheetFromId(m_DbSpreadsheetId)
        End Get
    End Property
    Public ReadOnly Property SpreadsheetInputOrExports As List(Of SpreadsheetInputOrExport)
        Get
            Return m_SpreadsheetInputOrExports
        End Get
    End Property
    Public ReadOnly Property SpreadsheetOutputs As List(Of SpreadsheetOutput)
        Get
            Return m_SpreadsheetOutputs
        End Get
    End Property
    ''' <summary>Index of the date being written and read: the calculation step, or the index in the list of dates.</summary>
    Public ReadOnly Property CurrentReadWriteStep As Integer
        Get
            Return m_CurrentReadWriteStep
        End Get
    End Property
    Friend ReadOnly Property CurrentDate As Date
        Get
            Return m_CurrentDate
        End Get
    End Property

    ''' <summary>Works on this workbook file (created when missing) instead of a database spreadsheet.</summary>
    Public Sub SetFileAddress(FileAddress As String)
        If FileAddress <> m_FileAddress Then DisposeOfSsgWorkbook()
        m_FileAddress = FileAddress
    End Sub

#Region "Workbook"
    ''' <summary>Opened on first use: the file, or a fresh copy of the database spreadsheet.</summary>
    Friend ReadOnly Property SsgWorkbook As SpreadsheetGear.IWorkbook
        Get
            If m_SsgWorkbook Is Nothing Then
                If m_FileAddress <> "" Then
                    m_SsgWorkbook = ADONETUtilities.GetOrCreateSpreadsheetGearWorkbookForWriting(m_FileAddress)
                Else
                    If DbSpreadsheet Is Nothing Then Throw New ApplicationException("Spreadsheet calculation '" & Name & "' has no spreadsheet. Please choose a spreadsheet stored in the database.")
                    m_CopyLocation = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & "." & DbSpreadsheet.FileExtension.TrimStart("."c))
                    DbSpreadsheet.WriteSpreadsheetToFile(m_CopyLocation)
                    m_SsgWorkbook = ADONETUtilities.GetSpreadsheetGearWorkbook(m_CopyLocation)
                End If
                m_SsgWorkbook.WorkbookSet.CalculationOnDemand = True
            End If
            Return m_SsgWorkbook
        End Get
    End Property

    ''' <summary>
    ''' The cells at Address ("Sheet!A1:B2", or "A1:B2" on the first sheet). With MovedToCurrentStep
    ''' and successive rows or columns, they are moved on by CurrentReadWriteStep along the dates.
    ''' </summary>
    Default Public Shadows ReadOnly Property Range(Address As String, MovedToCurrentStep As Boolean) As SpreadsheetGear.IRange
        Get
            Dim sheet As SpreadsheetGear.IWorksheet
            Dim cells As String = Address.Trim
            Dim separator As Integer = cells.LastIndexOf("!"c)
            If separator >= 0 Then
                sheet = SsgWorkbook.Worksheets(cells.Substring(0, separator).Trim("'"c, "="c, " "c).Replace("''", "'"))
                If sheet Is Nothing Then Throw New ApplicationException("Spreadsheet calculation '" & Name & "': no sheet named in '" & Address & "'.")
                cells = cells.Substring(separator + 1)
            Else
                sheet = SsgWorkbook.Worksheets(0)
            End If
            Dim rng As SpreadsheetGear.IRange = sheet.Cells(cells)
            If MovedToCurrentStep AndAlso UsesSuccessiveRowsOrColumns Then
                If Uses_A_RowOfDates Then
                    rng = rng(0, CurrentReadWriteStep, rng.RowCount - 1, CurrentReadWriteStep + rng.ColumnCount - 1)
                Else
                    rng = rng(CurrentReadWriteStep, 0, CurrentReadWriteStep + rng.RowCount - 1, rng.ColumnCount - 1)
                End If
            End If
            Return rng
        End Get
    End Property

    Public Sub SaveSpreadsheet()
        If m_SsgWorkbook Is Nothing Then Exit Sub
        If m_FileAddress <> "" Then
            m_SsgWorkbook.Save()
        Else
            ' The stored spreadsheet stays as it is: the calculated copy goes to the export folder.
            Dim fileName As String = ParentModel.Name & " - " & Name & Path.GetExtension(m_SsgWorkbook.FullName)
            For Each c As Char In Path.GetInvalidFileNameChars
                fileName = fileName.Replace(c, "_"c)
            Next
            m_SsgWorkbook.SaveAs(Path.Combine(FutureApp.ExportDirectory, fileName), m_SsgWorkbook.FileFormat)
        End If
    End Sub

    Public Sub DisposeOfSsgWorkbook()
        If m_SsgWorkbook IsNot Nothing Then m_SsgWorkbook.Close()
        m_SsgWorkbook = Nothing
        If m_CopyLocation <> "" AndAlso File.Exists(m_CopyLocation) Then File.Delete(m_CopyLocation)
        m_CopyLocation = ""
    End Sub
#End Region

#Region "Write and read"
    ''' <summary>Writes and reads for the current calculation step of the forecast run.</summary>
    Public Sub WriteAndReadNow()
        WriteAndRead(ParentModel.MeAsForecastRun.CurrentTimeStepIndex, ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep)
    End Sub

    ''' <summary>Writes and reads for every date of the calculation, in order.</summary>
    Public Sub WriteAndReadForAllDates()
        Dim dates() As Date = DatesForWriteAndRead()
        For i As Integer = 0 To dates.GetUpperBound(0)
            WriteAndRead(i, dates(i))
        Next
    End Sub

    Private Sub WriteAndRead(StepIndex As Integer, StepDate As Date)
        m_CurrentReadWriteStep = StepIndex
        m_CurrentDate = StepDate
        For Each inputOrExport As SpreadsheetInputOrExport In m_SpreadsheetInputOrExports
            inputOrExport.WriteToSpreadsheet()
        Next
        ' Reading a value recalculates the workbook after the writes above.
        For Each output As SpreadsheetOutput In m_SpreadsheetOutputs
            If output.ResultsProfile IsNot Nothing AndAlso StepIndex <= output.ResultsProfile.UpperBound Then output.ReadFromSpreadsheet()
        Next
    End Sub

    ''' <summary>
    ''' The dates in DateRange for FromExcelRange (cells holding no date are skipped), otherwise the
    ''' calculation steps of the forecast run.
    ''' </summary>
    Friend Function DatesForWriteAndRead() As Date()
        If DatesForWriteRead <> DatesForWriteReadOptions.FromExcelRange Then Return ParentModel.MeAsForecastRun.TimeStepArray
        Dim dates As New List(Of Date)
        Dim rng As SpreadsheetGear.IRange = Me(DateRange, False)
        For r As Integer = 0 To rng.RowCount - 1
            For c As Integer = 0 To rng.ColumnCount - 1
                Dim cellValue As Object = rng(r, c).Value
                If rng(r, c).ValueType = SpreadsheetGear.ValueType.Number Then
                    dates.Add(SsgWorkbook.NumberToDateTime(CDbl(cellValue)))
                ElseIf TypeOf cellValue Is String AndAlso IsDate(cellValue) Then
                    dates.Add(CDate(cellValue))
                End If
            Next
        Next
        Return dates.ToArray
    End Function
#End Region

End Class
