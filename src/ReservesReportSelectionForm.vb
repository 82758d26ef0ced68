Public Class ReservesReportSelectionForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
