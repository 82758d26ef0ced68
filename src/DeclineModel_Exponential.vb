''' <summary>
''' Names of the decline equations as the edit forms compare them with a model's Equation.
''' </summary>
Public Class DeclineModel_Exponential

    Public Enum Equations As Integer
        ExponentialDeclineEquation = DeclineModel.DeclineEquation.ftExponential
        HyperbolicDeclineEquation = DeclineModel.DeclineEquation.ftHyperbolic
        HarmonicDeclineEquation = DeclineModel.DeclineEquation.ftHarmonic
        CcurveEquation = DeclineModel.DeclineEquation.ftCcurve
    End Enum

End Class
