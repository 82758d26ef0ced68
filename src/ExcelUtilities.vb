Option Strict On
Imports System.IO
Imports Syncfusion.XlsIO
Module ExcelUtilities

    ''' <summary>
    ''' This function returns the workbook on the given path, or creates a new workbook at the given path if no workbook exists at that path.
    ''' </summary>
    ''' <param name="xlApp">This is Syncfusion.XlsIO.IApplication</param>
    ''' <param name="xlFilename">Full path of the workbook file.</param>
    ''' <param name="arrSheetNames">This is an optional set of sheet names to be used if the workbook is newly created, in which case
    '''                             the new workbook is created with sheets with these names in it. If no sheet name is specified,
    '''                             then the default set as created by XLSIO is used. In any case XLSIO handles it.</param>
    Friend Function GetOrCreateXLSIOWorkbook(ByVal xlApp As Syncfusion.XlsIO.IApplication, ByVal xlFilename As String, Optional arrSheetNames() As String = Nothing) As Syncfusion.XlsIO.IWorkbook
        Try
            Dim Workbook As Syncfusion.XlsIO.IWorkbook
            If My.Computer.FileSystem.FileExists(xlFilename) Then
                ' FileShare.ReadWrite lets the file open while another process already has it
                ' open.
                Using fstream As FileStream = New FileStream(xlFilename, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                    Workbook = xlApp.Workbooks.Open(fstream)
                End Using
            Else
                ' FileExists is False for an empty or blank name, so this check has to sit in the
                ' create branch.
                If String.IsNullOrWhiteSpace(xlFilename) Then Throw New FUTUREException("File name not provided.")
                If arrSheetNames Is Nothing Then
                    Workbook = xlApp.Workbooks.Create()
                Else
                    Workbook = xlApp.Workbooks.Create(arrSheetNames)
                End If
                ' The new workbook is saved at once, so the file exists on disk and the next call
                ' opens it instead of creating it again.
                Workbook.SaveAs(xlFilename)
            End If
            Return Workbook
        Catch ex As Exception
            ' All failures are wrapped here, including the missing-name error above.
            Throw New FUTUREException($"Error encountered opening/creating Excel file '{xlFilename}'.", ex)
        End Try
    End Function

    ''' <summary>
    ''' This function assumes that the workbook exists. The calling function should do the due diligence to ensure that this is so.
    ''' </summary>
    ''' <param name="xlWorkbook">This is a Syncfusion.XlsIO.IWorkbook</param>
    ''' <param name="sheetName">Name of the sheet to be returned.</param>
    ''' <param name="overwriteExisting">Default is true. If true, then the existing sheet is used after clearing. If false, then a new 
    '''                                 sheet with an additional index added to the name is created.</param>
    ''' <returns>the worksheet that is to be used.</returns>
    Friend Function FindOrCreateXLSIOWorkSheet(ByVal xlWorkbook As Syncfusion.XlsIO.IWorkbook, ByVal sheetName As String, Optional overwriteExisting As Boolean = True) As Syncfusion.XlsIO.IWorksheet
        Try
            Dim Workbook As IWorkbook = xlWorkbook
            Dim Worksheet As Syncfusion.XlsIO.IWorksheet = Workbook.Worksheets(sheetName)
            Dim newSheetName As String
            '
            ' Firstly, determine the eventual sheet name if we need to create a new sheet.
            ' (Will only be relevant to be determined if there is an existing sheet and the user not wishing to overwrite it.)
            If overwriteExisting OrElse Worksheet Is Nothing Then
                newSheetName = sheetName
            Else
                Dim i = 0
                Do
                    i += 1
                    ' Names over 28 characters are cut to 28 before the suffix. For example, a
                    ' 30-character name with i = 2 becomes 28 characters plus "_2", 30 in all,
                    ' under Excel's 31-character limit for sheet names.
                    If sheetName.Length > 28 Then
                        newSheetName = sheetName.Substring(0, 28) & "_" & CStr(i)
                    Else
                        newSheetName = sheetName & "_" & CStr(i)
                    End If
                    ' The loop relies on a missing name coming back as Nothing, and it stops at
                    ' the first free suffix: "Data", "Data_1" and "Data_2" taken gives "Data_3".
                    Worksheet = Workbook.Worksheets(newSheetName)

                Loop While Worksheet IsNot Nothing
            End If
            '
            ' Secondly, add this sheet if necessary or clear if it already exists.
            If Worksheet Is Nothing Then
                Worksheet = Workbook.Worksheets.Create(newSheetName)
            Else
                ' Only reached when overwriteExisting is True, because the suffix loop always ends
                ' on a name with no sheet.
                Worksheet.Clear()
            End If
            Return Worksheet
        Catch ex As Exception
            Throw New FUTUREException($"Error encountered returning sheet '{sheetName}' for Excel file '{xlWorkbook.FullFileName}'.", ex)
        End Try
    End Function


    Public Sub SaveXLSIOWorkbook(ByVal xlWorkbook As Syncfusion.XlsIO.IWorkbook, Optional ByVal CloseBookOnCompletion As Boolean = True,
                                 Optional ByVal DisplayMessageOnCompletion As Boolean = True)
        Try
            xlWorkbook.Save()
            If DisplayMessageOnCompletion Then
                Dim mssg = $"Data successfully written to '{xlWorkbook.FullFileName}'"
                EvvezoTaskDialog.ShowInformationMessage(fMainForm,
                                                         mssg,
                                                         "",
                                                         "File Saved",
                                                         "")
            End If
        Catch ex As Exception
            'Sharing violation, probably because the file is open. So, try saving as 'Copy of ...' or 'Copy(NN) of ...' and inform the user.
            Dim FI = My.Computer.FileSystem.GetFileInfo(xlWorkbook.FullFileName)
            Dim dir = FI.DirectoryName
            Dim fName = FI.Name
            Dim newFilename = $"Copy of {fName}"
            Dim j = 0
            ' For "Data.xlsx", this tries "Copy of Data.xlsx", then "Copy(1) of Data.xlsx",
            ' "Copy(2) of Data.xlsx", and so on until a name is free.
            Do While My.Computer.FileSystem.FileExists($"{dir}\{newFilename}")
                j += 1
                newFilename = $"Copy({j}) of {fName}"
            Loop

            ' This is outside any Try, so if the copy also fails the exception leaves the method
            ' and the Close below is skipped.
            xlWorkbook.SaveAs($"{dir}\{newFilename}")
            Dim mssg As String = $"Because of sharing violation, the file has been saved as '{newFilename}'"
            EvvezoTaskDialog.ShowInformationMessage(fMainForm,
                                                     mssg,
                                                     "",
                                                     "File Saved",
                                                     "")

        End Try
        ' This closes the workbook after a normal save or after the copy.
        If CloseBookOnCompletion Then xlWorkbook.Close()
    End Sub



    Public Function GetDataTableFromXLSIORange(ByVal ExcelFileName As String, ByVal RangeText As String,
                                               Optional options As ExcelExportDataTableOptions = ExcelExportDataTableOptions.ColumnNames Or ExcelExportDataTableOptions.DefaultStyleColumnTypes) As DataTable
        Dim tbl As DataTable = Nothing
        Try
            Using xlsEng As ExcelEngine = New ExcelEngine()
                Dim xlsApp = xlsEng.Excel
                xlsApp.DefaultVersion = ExcelVersion.Xlsx

                '
                'pick the file with READ option to avoid having to
                'close a file if open by other processes.
                Dim fStream = New FileStream(ExcelFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim xlWorkbook = xlsApp.Workbooks.Open(fStream, CType(16, ExcelParseOptions))
                ' The range is always read from the first worksheet; a workbook with no sheets
                ' fails here and is reported through the wrapped error.
                Dim rng As IRange = xlWorkbook.Worksheets.FirstOrDefault.Range(RangeText)
                tbl = rng.Worksheet.ExportDataTable(rng, options)
                fStream.Dispose()
            End Using
        Catch ex As Exception
            Throw New FUTUREException($"An error was encountered in reading the range '{RangeText}' from file '{ExcelFileName}'.", ex)
        End Try
        Return tbl
    End Function


    Public Function ShowSelectRangeDialog(ByVal excelFileName As String, ByRef returnRangeText As String) As System.Windows.Forms.DialogResult
        Dim previousCursor As System.Windows.Forms.Cursor
        Try
            previousCursor = System.Windows.Forms.Cursors.WaitCursor
            SetMicePointers(previousCursor)
            If My.Computer.FileSystem.FileExists(excelFileName) Then
                Using excelViewer As New ExcelViewer(excelFileName, ExcelViewer.ViewMode.SelectRange)
                    Dim dlgReturn As DialogResult = excelViewer.ShowDialog(fMainForm)
                    If dlgReturn = DialogResult.OK Then
                        ' returnRangeText keeps its incoming value unless the user confirms with
                        ' OK.
                        returnRangeText = excelViewer.SelectedRange
                    End If
                    Return dlgReturn
                End Using
            Else
                ' Thrown inside the Try, so it reaches the caller unchanged through the Throw
                ' below.
                Throw New FUTUREException($"Error encountered opening file '{excelFileName}'.")
            End If
        Catch ex As Exception
            Throw
        Finally
            ' This always sets the default cursor, not the cursor that was showing before the wait
            ' cursor.
            previousCursor = System.Windows.Forms.Cursors.Default
            SetMicePointers(previousCursor)
        End Try
    End Function


    ''' <summary>
    ''' Writes a two-dimensional array of doubles into the given worksheet.
    ''' </summary>
    ''' <param name="targetSheet">The worksheet into which the array is written</param>
    ''' <param name="arrDouble">The array to be imported</param>
    ''' <param name="firstRow">One-based Index of the row from which the array is loaded</param>
    ''' <param name="firstColumn">One-based Index of the first Column from which the array is loaded</param>
    ''' <param name="Transpose">
    ''' True: The dimension 1 is loaded as rows and dimension 2 is loaded as columns.
    ''' False: The dimension 1 is loaded as columns and dimension 2 is loaded as rows.
    ''' </param>
    ''' <returns>The number of loaded rows if True. The number of loaded columns if False</returns>
    Public Function ImportArray(targetSheet As Syncfusion.XlsIO.IWorksheet, arrDouble(,) As Double, firstRow As Integer, firstColumn As Integer, Transpose As Boolean) As Integer
        With targetSheet.MigrantRange
            If Transpose Then
                ' An array with an empty dimension has an upper bound of -1, so nothing is written
                ' and 0 is returned.
                For rowIndex = 0 To arrDouble.GetUpperBound(0)
                    For colIndex = 0 To arrDouble.GetUpperBound(1)
                        ' Element (i, j) goes to row firstRow + i and column firstColumn + j.
                        .Item(rowIndex + firstRow, colIndex + firstColumn).Number = arrDouble(rowIndex, colIndex)
                    Next
                Next
                Return arrDouble.GetUpperBound(0) + 1
            Else
                For rowIndex = 0 To arrDouble.GetUpperBound(0)
                    For colIndex = 0 To arrDouble.GetUpperBound(1)
                        ' Element (i, j) goes to row firstRow + j and column firstColumn + i. For
                        ' example, a 3-by-5 array fills 5 rows and 3 columns and returns 3.
                        .Item(colIndex + firstRow, rowIndex + firstColumn).Number = arrDouble(rowIndex, colIndex)
                    Next
                Next
                Return arrDouble.GetUpperBound(0) + 1
            End If
        End With
    End Function
End Module
