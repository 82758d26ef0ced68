''' <summary>
''' Decline of a hydrocarbon rate (oil or gas) against cumulative hydrocarbon.
''' </summary>
Public Class DeclineModel_Rate
    Inherits DeclineModel

End Class
