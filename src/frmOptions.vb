Public Class frmOptions

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
