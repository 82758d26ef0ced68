Public Class rename_Renamed

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Cancelled As Boolean

End Class
