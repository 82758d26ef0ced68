Public Class QuickView
End Class
