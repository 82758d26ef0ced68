''' <summary>
''' Oil and water decline: an oil rate decline and a cut decline combined as LiquidCalculationType says.
''' </summary>
Public Class DeclineModel_OilWater

    Public Enum LiquidCalculationTypes As Integer
        IndependentCutAndRateDeclines = 0
        RateDeclineWithLiquidTrend = 1
        CutDeclineWithLiquidTrend = 2
        OilRateIndependentOfLiquidCut = 3
        GorDeclineFractionalFlow = 4
        UsingPrimaryAndSecondaryCutDeclineModels = 5
    End Enum

End Class
