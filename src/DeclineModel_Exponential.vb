''' <summary>
''' Exponential decline of a rate against time, with its equations.
''' </summary>
Public Class DeclineModel_Exponential

End Class
