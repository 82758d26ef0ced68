Public Class ExportPaymentsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
