Public Class EvvezoExtendedColorDialog

    Public Property SelectedColor As Color

    Public ReadOnly Property SelectedColorName As String
        Get
            Return ColorTranslator.ToHtml(SelectedColor)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal StartColor As Color)
        Me.New()
        SelectedColor = StartColor
    End Sub

End Class
