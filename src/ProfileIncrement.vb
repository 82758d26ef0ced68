Public Class ProfileIncrement
End Class
