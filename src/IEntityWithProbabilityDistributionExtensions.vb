''' <summary>
''' Helpers that return a distribution through a ByRef argument and report whether one exists.
''' </summary>
Friend Module IEntityWithProbabilityDistributionExtensions

    ''' <summary>
    ''' With InitializeDistribution False, the distribution is read as currently held, without
    ''' calling SetUpReservesDistribution. outputRV is always assigned, so it is Nothing when False
    ''' is returned.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TryGetReservesDistribution(xEntity As IEntityWithProbabilityDistribution,
                                               ByRef outputRV As RandomVariable,
                                               Optional InitializeDistribution As Boolean = True) As Boolean
        'Returns a boolean indicating whether a distribution is available. The distribution is returned in outputRV
        If InitializeDistribution Then xEntity.SetUpReservesDistribution()
        outputRV = xEntity.ReservesDistribution
        If outputRV Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as TryGetReservesDistribution, using SetUpRatesDistribution and
    ''' RatesDistribution.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TryGetRatesDistribution(xEntity As IEntityWithProbabilityDistribution,
                                            ByRef outputRV As RandomVariable,
                                            Optional InitializeDistribution As Boolean = True) As Boolean
        'Returns a boolean indicating whether a distribution is available. The distribution is returned in outputRV
        If InitializeDistribution Then xEntity.SetUpRatesDistribution()
        outputRV = xEntity.RatesDistribution
        If outputRV Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as TryGetReservesDistribution, using SetUpDurationsDistribution and
    ''' DurationsDistribution.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TryGetDurationsDistribution(xEntity As IEntityWithProbabilityDistribution,
                                                ByRef outputRV As RandomVariable,
                                                Optional InitializeDistribution As Boolean = True) As Boolean
        'Returns a boolean indicating whether a distribution is available. The distribution is returned in outputRV
        If InitializeDistribution Then xEntity.SetUpDurationsDistribution()
        outputRV = xEntity.DurationsDistribution
        If outputRV Is Nothing Then Return False
        Return True
    End Function
End Module
