Public Class FPRSelectionForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
