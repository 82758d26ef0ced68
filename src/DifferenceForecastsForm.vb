''' <summary>
''' Table of a Model's difference forecasts (minuend forecast minus subtrahend forecast). OK writes
''' the rows back: new rows become new difference forecasts, deleted rows are deleted.
''' </summary>
Public Class DifferenceForecastsForm

    Private ReadOnly m_Model As Model
    ''' <summary>
    ''' Rows removed by the user that already had a forecast; those forecasts are deleted only when
    ''' OK is clicked.
    ''' </summary>
    Private ReadOnly m_Deleted As New List(Of DifferenceForecast)

    Public Sub New(ByVal ForModel As Model)
        InitializeComponent()
        m_Model = ForModel
        Me.Text = "Difference Forecasts - " & ForModel.Name
        MinuendColumn.Items.Add("")
        SubtrahendColumn.Items.Add("")
        For Each Forecast As ForecastDefinition In ForModel.ForecastDefinitions
            MinuendColumn.Items.Add(Forecast.Name)
            SubtrahendColumn.Items.Add(Forecast.Name)
        Next
        For Each Difference As DifferenceForecast In ForModel.DifferenceForecasts
            Dim Index As Integer = DifferencesGrid.Rows.Add(Difference.Name, Difference.MinuendForecastName, Difference.SubtrahendForecastName, Difference.Enabled)
            ' The Tag ties the row to its forecast; user-added rows have no Tag until OK creates
            ' one.
            DifferencesGrid.Rows(Index).Tag = Difference
        Next
    End Sub

    Private Sub DifferencesGrid_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DifferencesGrid.UserDeletingRow
        If e.Row.Tag IsNot Nothing Then m_Deleted.Add(CType(e.Row.Tag, DifferenceForecast))
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' Commits a cell still being edited, so the loop below reads its latest value.
            DifferencesGrid.EndEdit()
            For Each Difference As DifferenceForecast In m_Deleted
                Difference.Delete()
            Next
            ' Cleared after deleting, so if a later step throws and OK is clicked again, the same
            ' forecasts are not deleted twice.
            m_Deleted.Clear()
            For Each Row As DataGridViewRow In DifferencesGrid.Rows
                If Row.IsNewRow Then Continue For
                Dim Name As String = CStr(Row.Cells(0).Value)
                ' The new forecast is kept in the Tag, so a retry after an error updates it
                ' instead of creating another.
                If Row.Tag Is Nothing Then Row.Tag = New DifferenceForecast(m_Model, Name)
                Dim Difference As DifferenceForecast = CType(Row.Tag, DifferenceForecast)
                Difference.Name = Name
                Difference.MinuendForecastName = CStr(Row.Cells(1).Value)
                Difference.SubtrahendForecastName = CStr(Row.Cells(2).Value)
                ' A check cell never touched holds Nothing, which is read as False.
                Difference.Enabled = CBool(If(Row.Cells(3).Value, False))
            Next
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
