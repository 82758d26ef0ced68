Public Class DatabaseCompositionProfile

End Class
