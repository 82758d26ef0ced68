Public Class SearchRunForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
