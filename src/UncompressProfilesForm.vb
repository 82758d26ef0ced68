Public Class UncompressProfilesForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
