Public Class frmAbout

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
