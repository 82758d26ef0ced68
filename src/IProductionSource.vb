''' <summary>
''' A production source that exposes its production model, its current solution GOR, and its
''' cumulative volumes and operating days at the start of the prediction.
''' </summary>
Public Interface IProductionSource

    ReadOnly Property ProductionModel() As ProductionModel

    ReadOnly Property CurrentSolutionGOR() As Double

    ' This function will call a function on the parent Production Model
    Function CumOilAtPredStart() As Double
    Function CumWaterAtPredStart() As Double
    Function CumLiquidAtPredStart() As Double
    Function CumTotalGasAtPredStart() As Double
    Function CumProdGasAtPredStart() As Double
    Function CumLiftGasAtPredStart() As Double
    Function CumWaterInjAtPredStart() As Double
    Function CumGasInjAtPredStart() As Double
    Function CumOpDaysAtPredStart() As Double

End Interface
