Public Class CompareModelsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
