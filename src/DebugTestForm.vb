''' <summary>
''' Its button shows a message box with the count of forecasts selected in
''' ForecastProfilesSelection1.
''' </summary>
Public Class DebugTestForm

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        MessageBox.Show(ForecastProfilesSelection1.GetSelectedForecasts.Count.ToString)
    End Sub
End Class
