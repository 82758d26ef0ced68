Public Class MapDiagramControlsDialog

    Friend SetAsDefault As Boolean

    Public Sub New(ByVal Settings As MapAlignmentSettings)
        InitializeComponent()
    End Sub

End Class
