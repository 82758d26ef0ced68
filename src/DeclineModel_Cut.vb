''' <summary>
''' Decline of the hydrocarbon cut (oil fraction of liquid) against cumulative oil.
''' </summary>
Public Class DeclineModel_Cut
    Inherits DeclineModel

End Class
