Public Class DifferenceForecastsForm

    Public Sub New(ByVal ForModel As Model)
        InitializeComponent()
    End Sub

End Class
