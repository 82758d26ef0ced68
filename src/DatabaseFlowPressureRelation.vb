Public Class DatabaseFlowPressureRelation

End Class
