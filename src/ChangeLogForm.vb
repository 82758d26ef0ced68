Public Class ChangeLogForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
