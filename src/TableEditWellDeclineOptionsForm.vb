Public Class TableEditWellDeclineOptionsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
