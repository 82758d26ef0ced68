''' <summary>
''' Contract for one calculation action run from a queue.
''' </summary>
Public Interface IForecastCalculation

    Sub ExecuteCalculationQueueAction()

End Interface
