Public Class frmCredits

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
