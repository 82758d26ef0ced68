''' <summary>
''' How a well or reservoir produces: by decline curves, by a table against cumulative, at constant
''' PI, from the reservoir, or gas only.
''' </summary>
Public Class ProductionModel

    Public Enum ProductionModelTypes As Integer
        None = 0
        Decline = 1
        Table = 2
        ConstantPI = 3
        Reservoir = 4
        GasOnly = 5
        TableBased = 6
    End Enum
    Public Enum DeclineFitOptions As Integer
        ManualFit = 0
        UserSpecified = 0
        AutoFitHistoricalData = 1
        AutoFitWellTestData = 2
        Automatic = 3
        ftAllParameters = 4
    End Enum
    Public Enum GasOptionsWithDecline As Integer
        GorTrend = 0
        FglrTrend = 1
        DeclineModel = 2
    End Enum

End Class
