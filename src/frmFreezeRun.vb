Public Class frmFreezeRun

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub Initialize(ByVal Item As DatabaseItem)
    End Sub

    Friend Sub Initialize(ByVal Db As FUTUREDatabase)
    End Sub

End Class
