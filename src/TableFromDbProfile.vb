Public Class TableFromDbProfile

    Public Enum TableJoinOptions As Integer
        StandardJoin = 0
        SpecifyPoints = 1
    End Enum

End Class
