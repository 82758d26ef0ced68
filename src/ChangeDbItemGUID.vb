Public Class ChangeDbItemGUID

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
