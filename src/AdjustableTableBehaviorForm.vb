Public Class AdjustableTableBehaviorForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
