Public Class OpenPreviousVersionForm

    Friend DBRunToRestore As DatabaseRun

    Public Sub New(ByVal Run As DatabaseRun)
        InitializeComponent()
    End Sub

End Class
