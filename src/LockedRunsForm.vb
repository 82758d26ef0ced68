Public Class LockedRunsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
