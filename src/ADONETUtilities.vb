' Wraps SpreadsheetGear workbook, worksheet, chart and range handling, and builds OLE DB
' connection strings chosen by file extension. Opening an existing file always goes through a
' retrying loader, which GetOrCreateSpreadsheetGearWorkbookForWriting also uses. Sheet and chart
' lookups both go through FindExcelSheetSSG, whose Nothing result means the name is free.
' GetRangeSSG turns one-based row and column numbers into an A1 reference through
' ConvertToXLColumnName, which takes a zero-based index.
Imports System.IO
Friend Module ADONETUtilities
    ''' <summary>
    ''' Creates an empty workbook in a new workbook set. The set uses the application's culture when
    ''' useCurrentCultureInfo is True and the library default otherwise.
    ''' </summary>
    Public Function GetSpreadsheetGearWorkbook(Optional useCurrentCultureInfo As Boolean = True) As SpreadsheetGear.IWorkbook
        Dim objWorkbookSet As SpreadsheetGear.IWorkbookSet
        If useCurrentCultureInfo = True Then
            objWorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet(My.Application.Culture)
        Else
            objWorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet
        End If
        Dim xlWorkBook As SpreadsheetGear.IWorkbook = objWorkbookSet.Workbooks.Add
        objWorkbookSet.CalculationOnDemand = True
        Return xlWorkBook
    End Function
    Public Function GetSpreadsheetGearWorkbook(ExcelFileName As String) As SpreadsheetGear.IWorkbook
        Dim watch As New System.Diagnostics.Stopwatch()
        watch.Start()
        Dim IsLocked As Boolean
        Dim xlWorkBook As SpreadsheetGear.IWorkbook
        ' Any exception while opening is treated as a possible lock. A failure that happens more
        ' than 1000 ms after the first attempt is rethrown to the caller, which allows about ten
        ' attempts.
        Do
            Try
                IsLocked = False
                xlWorkBook = SpreadsheetGear.Factory.GetWorkbook(ExcelFileName)
            Catch ex As Exception
                If watch.ElapsedMilliseconds > 1000 Then Throw
                'Wait 1 tenth second and try again
                IsLocked = True
                System.Threading.Thread.Sleep(100)
            End Try
        Loop While IsLocked
        Return xlWorkBook
    End Function

    Friend Function GetOrCreateSpreadsheetGearWorkbookForWriting(xlFilename As String) As SpreadsheetGear.IWorkbook
        ' A blank workbook in its own set is made first. It is saved to xlFilename when no file
        ' exists there; otherwise it is replaced by the workbook opened from disk.
        Dim objWorkbooks As SpreadsheetGear.IWorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet
        Dim xlWorkBook As SpreadsheetGear.IWorkbook = objWorkbooks.Workbooks.Add
        Try
            If Not My.Computer.FileSystem.FileExists(xlFilename) Then
                ' A blank name fails the FileExists test, so it is rejected here before SaveAs.
                ' The save format comes from the name's extension.
                If Len(xlFilename) = 0 Then Throw New ApplicationException("File name is blank")
                xlWorkBook.SaveAs(xlFilename, Utilities.SpreadsheetGearFileFormatFromFileName(xlFilename))
            Else
                xlWorkBook = GetSpreadsheetGearWorkbook(xlFilename)
            End If
            objWorkbooks.CalculationOnDemand = True
        Catch ex As Exception
            xlWorkBook = Nothing
            Throw New ApplicationException("Error encountered opening/creating Excel file '" & xlFilename & "'.", ex)
        End Try
        Return xlWorkBook
    End Function
    Friend Function FindOrCreateExcelSheetSSG(xlWorkbook As SpreadsheetGear.IWorkbook,
                               sheetName As String, Optional overwriteExisting As Boolean = True) As SpreadsheetGear.IWorksheet

        Dim dataSheet As SpreadsheetGear.IWorksheet = FindExcelSheetSSG(xlWorkbook, sheetName)
        Dim newSheetName As String
        ' With overwriteExisting True (the default), an existing sheet is reused. Otherwise the
        ' loop exits only when FindExcelSheetSSG returns Nothing, so this path always ends by
        ' adding a new sheet.
        If overwriteExisting = False AndAlso dataSheet IsNot Nothing Then
            Dim i As Integer = 0
            'Append "_" & i where i is a unique counter until we find a sheetname that's not used
            Do While dataSheet IsNot Nothing
                i += 1
                ' Names over 28 characters are cut before the suffix, so a 40-character name
                ' becomes its first 28 characters plus "_1", 30 characters in all.
                If Len(sheetName) > 28 Then
                    newSheetName = sheetName.Substring(0, 28) & "_" & i
                Else
                    newSheetName = sheetName & "_" & i
                End If
                dataSheet = FindExcelSheetSSG(xlWorkbook, newSheetName)
            Loop
        Else
            newSheetName = sheetName
        End If
        If dataSheet Is Nothing Then
            dataSheet = xlWorkbook.Worksheets.Add
        Else
            ' A reused sheet loses its values and formulas but keeps its formatting. The name is
            ' assigned in both branches.
            dataSheet.Cells.ClearContents()
        End If
        dataSheet.Name = newSheetName
        If dataSheet Is Nothing Then
            Throw New ApplicationException("Error encountered returning sheet '" & sheetName & "' for Excel file '" & xlWorkbook.FullName & "'.")
        Else
            Return dataSheet
        End If
    End Function
    Friend Function FindExcelSheetSSG(xlWorkbook As SpreadsheetGear.IWorkbook, chartName As String) As SpreadsheetGear.IWorksheet
        ' The parameter holds a sheet name. Callers read a Nothing result as meaning no sheet of
        ' that name exists.
        Dim sheet As SpreadsheetGear.IWorksheet = xlWorkbook.Worksheets(chartName)
        Return sheet
    End Function
    Friend Function FindOrCreateExcelChartSSG(xlWorkbook As SpreadsheetGear.IWorkbook, chartName As String, Optional overwriteExisting As Boolean = True) As SpreadsheetGear.Charts.IChart
        Dim xlChart As SpreadsheetGear.Charts.IChart
        ' One cell of the active sheet serves as replacement source data, so an existing chart is
        ' re-pointed at it.
        Dim emptyRng As SpreadsheetGear.IRange = xlWorkbook.ActiveWorksheet.Cells("A65535")
        Dim dataSheet As SpreadsheetGear.IWorksheet = FindExcelSheetSSG(xlWorkbook, chartName)
        Dim newSheetName As String
        ' Same naming rule as FindOrCreateExcelSheetSSG: reuse the name when overwriteExisting is
        ' True, else take the first free "_n" suffix, truncating names over 28 characters.
        If overwriteExisting = False AndAlso dataSheet IsNot Nothing Then
            Dim i As Integer = 0
            'Append "_" & i where i is a unique counter until we find a sheetname that's not used
            Do While dataSheet IsNot Nothing
                i += 1
                If Len(chartName) > 28 Then
                    newSheetName = chartName.Substring(0, 28) & "_" & i
                Else
                    newSheetName = chartName & "_" & i
                End If
                dataSheet = FindExcelSheetSSG(xlWorkbook, newSheetName)
            Loop
        Else
            newSheetName = chartName
        End If
        Dim oShape As SpreadsheetGear.Shapes.IShape
        If dataSheet Is Nothing Then
            dataSheet = xlWorkbook.Worksheets.Add
            'Set Orientation to Landscape
            dataSheet.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Landscape
            'Add workbook name to footer
            dataSheet.PageSetup.LeftFooter = xlWorkbook.FullName
            dataSheet.Range.Interior.Color() = SpreadsheetGear.Drawing.Color.GetSpreadsheetGearColor(System.Drawing.Color.Aqua)
            dataSheet.Name = newSheetName
            ' The chart shape is 800 by 550 at the top-left corner and carries the sheet's name,
            ' which is how the Else branch finds it again.
            oShape = dataSheet.Shapes.AddChart(0, 0, 800, 550)
            oShape.Name = newSheetName
            xlChart = oShape.Chart
            xlChart.PlotArea.Format.Fill.ForeColor.RGB = SpreadsheetGear.Drawing.Color.GetSpreadsheetGearColor(System.Drawing.Color.LightGray)
            xlChart.PlotArea.Format.Fill.Solid()
            If xlChart.SeriesCollection.Count > 0 Then xlChart.SetSourceData(emptyRng, SpreadsheetGear.Charts.RowCol.Columns)
        Else
            ' Only a shape whose name equals the sheet name supplies the chart. If none matches,
            ' xlChart stays Nothing and the exception below is thrown.
            For Each oShape In dataSheet.Shapes
                If oShape.Name = newSheetName Then
                    xlChart = oShape.Chart
                    xlChart.SetSourceData(emptyRng, SpreadsheetGear.Charts.RowCol.Columns)
                End If
            Next
        End If

        If xlChart Is Nothing Then
            Throw New ApplicationException("Error encountered returning chart '" & chartName & "' for Excel file '" & xlWorkbook.Name & "'.")
        Else
            Return xlChart
        End If
    End Function
    Friend Function GetRangeSSG(xlSheet As SpreadsheetGear.IWorksheet, R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer) As SpreadsheetGear.IRange
        ' Row and column arguments are one-based, so columns are shifted to zero-based. For
        ' example, (2, 1, 5, 3) gives "A2:C5".
        Dim sC1 As String = ConvertToXLColumnName(C1 - 1)
        Dim sC2 As String = ConvertToXLColumnName(C2 - 1)
        Return xlSheet.Range(sC1 & R1 & ":" & sC2 & R2)

    End Function
    Public Function GetConnectionString(sourceFullPathAndName As String, Optional ExcelDataHasHeaders As Boolean = False) As String
        Dim fileExtension As String
        Try
            ' An ArgumentException from GetExtension is reported as error 7777. Lowercasing lets
            ' ".XLSX" match ".xlsx".
            fileExtension = System.IO.Path.GetExtension(sourceFullPathAndName)
            fileExtension = fileExtension.ToLower
        Catch ex As ArgumentException
            Err.Raise(7777, "GetConnectionString", sourceFullPathAndName & " is not a valid filename")
        End Try
        Dim sHeaderString As String
        ' All Excel cases share the same HDR and IMEX settings; only the provider and the version
        ' string differ by extension.
        If ExcelDataHasHeaders = True Then sHeaderString = "YES" Else sHeaderString = "NO"
        Dim sConnectionString As String
        Select Case fileExtension
            Case ".xls"
                sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" &
                    "Data Source=" & sourceFullPathAndName & ";" &
                    "Extended Properties=""Excel 8.0;HDR=" & sHeaderString & ";IMEX=1"";"
            Case ".xlsx"
                sConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" &
                    "Data Source=" & sourceFullPathAndName & ";" &
                    "Extended Properties=""Excel 12.0 Xml;HDR=" & sHeaderString & ";IMEX=1"";"
            Case ".xlsb"
                sConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" &
                    "Data Source=" & sourceFullPathAndName & ";" &
                    "Extended Properties=""Excel 12.0;HDR=" & sHeaderString & ";IMEX=1"";"
            Case ".xlsm"
                sConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" &
                    "Data Source=" & sourceFullPathAndName & ";" &
                    "Extended Properties=""Excel 12.0 Macro;HDR=" & sHeaderString & ";IMEX=1"";"
            ' A .udl file is passed by name so the connection settings are read from that file.
            Case ".udl"
                sConnectionString = "File Name= " & sourceFullPathAndName & ";"
            Case ".ftr" 'MsAccess
                sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" &
                    "Data Source=" & sourceFullPathAndName & ";" &
                    "User Id=Admin;" &
                    "Password=;"
            ' Any other extension raises error 7000 instead of returning.
            Case Else
                Err.Raise(7000, "Connect Database File", "Unrecognized file extension")
        End Select
        Return sConnectionString
    End Function
    Function ConvertToXLColumnName(zeroColumnIndex As Integer) As String
        Dim name As String
        Try
            Dim remainder As Integer
            name = ""
            ' Negative indices give an empty string. The loop is a base-26 conversion with no zero
            ' digit: a remainder of 0 means Z and borrows one from the quotient. Index 25 becomes
            ' 26, giving "Z" and quotient 1-1=0, so the result is "Z". Index 51 becomes 52, giving
            ' "Z" with quotient 1, then "A", so the result is "AZ".
            If zeroColumnIndex >= 0 Then
                Dim columnIndex = zeroColumnIndex + 1
                ' The Integer condition converts to Boolean, so the loop runs while columnIndex is
                ' nonzero.
                While columnIndex
                    remainder = columnIndex Mod 26
                    columnIndex \= 26
                    If remainder = 0 Then
                        name = "Z" & name
                        columnIndex -= 1
                    Else
                        name = Chr(remainder + 64) & name
                    End If
                End While
            End If
        Catch ex As Exception
            ' Errors go to Utilities.ErrorsFromGUI instead of propagating, and Finally returns
            ' whatever name holds.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ConvertToXLColumnName = name
        End Try
    End Function
End Module
