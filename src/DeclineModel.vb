''' <summary>
''' Base of the decline curves: a hydrocarbon rate that declines against cumulative hydrocarbon
''' (exponential, harmonic, hyperbolic or C-curve), with an optional plateau before the decline.
''' </summary>
Public MustInherit Class DeclineModel

    Public Enum DeclineEquation As Integer
        ftExponential = 0
        ftHyperbolic = 1
        ftHarmonic = 2
        ftCcurve = 3
    End Enum
    Public Enum HydrocarbonFluids As Integer
        Oil = 0
        Gas = 1
    End Enum
    Public Enum OptionsWhenSettingRatesToHonourPredStartOption As Integer
        MaintainTechUR = 0
        MaintainURwithCutOff = 1
        MaintainPlateauRate = 2
    End Enum
    Public Enum SubsidiaryTrendActionOnNegativeValues As Integer
        HonourFirstPoint = 0
        HonourSecondPoint = 1
    End Enum

End Class
