''' <summary>
''' Exports the payment profiles of chosen entities, for every forecast of a Model run, to a sheet
''' of an Excel workbook: one row per date with the payment and the cumulative payment.
''' </summary>
Public Class ExportPaymentsForm

    Private m_Run As DatabaseRun

    Public Sub New()
        InitializeComponent()
        ' The active Model's run is preselected; the Browse button can replace it.
        If FutureApp.ActiveModel IsNot Nothing Then SetRun(FutureApp.ActiveModel.DatabaseRunOpenedFrom)
    End Sub

    Private Sub SetRun(ByVal Run As DatabaseRun)
        m_Run = Run
        RunTextBox.Text = If(Run Is Nothing, "", Run.LongName)
        ' The entity table is rebuilt for each new run, listing only entities with payments;
        ' choosing Nothing clears the run text.
        EntitiesSelection.FillTable(Run, Nothing, EvvezoFilteredSelectionEntities.ListTypes.EntitiesWithPayment)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForModelRun(Me, AddressOf SetRun)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' With no run chosen, nothing happens and the dialog stays open.
            If m_Run Is Nothing Then Exit Sub
            Dim FileName As String
            ' Choosing an existing file raises no overwrite prompt; the file goes to
            ' GetOrCreateSpreadsheetGearWorkbookForWriting.
            Using SFD As New SaveFileDialog With {.Filter = "Excel workbook (*.xlsx)|*.xlsx|Excel 97-2003 workbook (*.xls)|*.xls", .OverwritePrompt = False}
                If SFD.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                FileName = SFD.FileName
            End Using
            SetMicePointers(Cursors.WaitCursor)
            ' Row 0 is the header, so Rows.Count is always one more than the number of data rows.
            Dim Rows As New List(Of Object()) From {New Object() {"Forecast", "Entity", "Cash flow", "Currency", "Date", "Payment", "Cumulative payment"}}
            ' A Model run is expanded into its profile runs. Any other run type is exported on its
            ' own.
            Dim Forecasts As List(Of DatabaseRun) = If(m_Run.RunType = DatabaseRun.RunTypes.Model, m_Run.GetProfileRuns, New List(Of DatabaseRun) From {m_Run})
            For Each Forecast As DatabaseRun In Forecasts
                For Each EntityName As String In EntitiesSelection.GetChosenEntityAndTypeNames.Keys
                    Dim PaymentSet As New SetOfDatabasePaymentProfiles(Forecast, EntityName, True)
                    For Each Profile As DatabasePaymentsProfile In PaymentSet.PaymentProfiles
                        For i As Integer = 0 To Profile.UpperBound
                            Rows.Add(New Object() {Forecast.CaseName, EntityName, Profile.CashFlow, Profile.CurrencyUnit, Profile.Dates(i), Profile.Payments(i), Profile.CumulativePayments(i)})
                        Next
                    Next
                Next
            Next
            ' The rows are copied into a two-dimensional array with columns 0 to 6. For example, 3
            ' data rows give Rows.Count 4 and Values(3, 6).
            Dim Values(Rows.Count - 1, 6) As Object
            For r As Integer = 0 To Rows.Count - 1
                For c As Integer = 0 To 6
                    Values(r, c) = Rows(r)(c)
                Next
            Next
            Dim oWorkbook As SpreadsheetGear.IWorkbook = GetOrCreateSpreadsheetGearWorkbookForWriting(FileName)
            Dim oSheet As SpreadsheetGear.IWorksheet = FindOrCreateExcelSheetSSG(oWorkbook, "FUTURE_Payments", True)
            oSheet.Range(0, 0, 0, 0).Value = "Payments of '" & m_Run.LongName & "' in '" & m_Run.Database.Address & "'"
            ' The target runs from row 2 to Rows.Count + 1, so 4 rows fill rows 2 to 5. Row 0
            ' keeps the title and row 1 stays blank.
            FillRangeWithArray(oSheet.Range(2, 0, Rows.Count + 1, 6), False, Values)
            BackgroundSaveExcelWorkbookSGG(oWorkbook)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' This also runs after an Exit Sub inside the Try, so the cursor is always put back.
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

End Class
