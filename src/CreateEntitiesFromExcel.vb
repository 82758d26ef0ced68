''' <summary>
''' Base of the dialogs that create entities of the active model from a list in an Excel workbook:
''' the user names the workbook and the range (without header); OK reads the range (formulas as
''' their results, empty cells as Nothing) and hands it to CreateEntitiesFromDataArray.
''' </summary>
Public Class CreateEntitiesFromExcel

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>Title of the file dialog; derived forms add what the list holds.</summary>
    Protected Overridable ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return "Select the Excel workbook holding the list of "
        End Get
    End Property

    ''' <summary>
    ''' Creates the entities from the rows of the range (first index the row) and returns those
    ''' created.
    ''' </summary>
    Protected Overridable Function CreateEntitiesFromDataArray(dataArray As Object(,)) As List(Of EntityInModel)
        Return New List(Of EntityInModel)
    End Function

    Private Sub CreateEntitiesFromExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Derived designers may set a smaller size: the form grows to show the whole layout.
        Dim width As Integer = Math.Max(ClientSize.Width, 645)
        Dim height As Integer = MainTableLayoutPanel.GetPreferredSize(New Size(width, 0)).Height
        ClientSize = New Size(width, Math.Max(ClientSize.Height, height))
    End Sub

    Private Sub BrowseWorkbookButton_Click(sender As Object, e As EventArgs) Handles BrowseWorkbookButton.Click
        Try
            Using ofd As New OpenFileDialog
                ofd.Title = TitleForOpenFileDialog
                ofd.Filter = "Excel Workbook (*.xlsx;*.xlsm)|*.xlsx;*.xlsm|All files (*.*)|*.*"
                If My.Computer.FileSystem.FileExists(TextWorkbook.Text) Then ofd.FileName = TextWorkbook.Text
                If ofd.ShowDialog(Me) = DialogResult.OK Then TextWorkbook.Text = ofd.FileName
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub BrowseRangeButton_Click(sender As Object, e As EventArgs) Handles BrowseRangeButton.Click
        Try
            Dim rangeText As String = DataBox.Text
            If ExcelUtilities.ShowSelectRangeDialog(TextWorkbook.Text, rangeText) = DialogResult.OK Then DataBox.Text = rangeText
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            If FutureApp.ActiveModel Is Nothing Then Throw New ApplicationException("There is no active model to create the entities in.")
            If Not My.Computer.FileSystem.FileExists(TextWorkbook.Text) Then Throw New ApplicationException("Please specify an existing Excel workbook.")
            If String.IsNullOrWhiteSpace(DataBox.Text) Then Throw New ApplicationException("Please specify the Excel range holding the list.")
            Utilities.SetToWaitCursor()
            Dim table As DataTable = ExcelUtilities.GetDataTableFromXLSIORange(TextWorkbook.Text, DataBox.Text, Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues Or Syncfusion.XlsIO.ExcelExportDataTableOptions.DefaultStyleColumnTypes)
            Dim created As List(Of EntityInModel) = CreateEntitiesFromDataArray(table.To2DArray(False, True))
            Utilities.SetToDefaultCursor()
            If created.Count > 0 Then
                FutureApp.ActiveModel.ChangesMadeButNotSaved = True
                FutureApp.ActiveModel.RaiseUserActionCompletedEvent(Me)
            End If
            EvvezoTaskDialog.EvvezoMsgBox(created.Count & " entities created or updated.", MsgBoxStyle.Information, "Evvezo FUTURES")
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton_Renamed.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
