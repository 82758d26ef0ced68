''' <summary>
''' The share of an incremental-profile well's rates passed to one recipient well in the current
''' step. It is listed in the ProfileIncrements of both the source and the recipient, so each
''' recipient can see every increment it receives.
''' </summary>
Public Class ProfileIncrement

    Public ReadOnly SourceWell As Well
    Public ReadOnly ReceivingPhysicalWell As Well
    ''' <summary>
    ''' The recipient's potential weighted by the phases the source carries; the source is split in
    ''' proportion to it.
    ''' </summary>
    Public WeightedPreIncrementPhysicalFluidProductionRate As Double
    Public FractionOfSource As Double
    Public FractionLimit As Double = 1
    Public OilRateIncrementBound As Double
    Public ProdGasRateIncrementBound As Double
    Public WaterRateIncrementBound As Double
    Public CondensateRateIncrementBound As Double
    Public SolGasRateIncrementBound As Double
    Public VoidageRateIncrementBound As Double

    Public Sub New(ByVal Source As Well, ByVal Recipient As Well)
        SourceWell = Source
        ReceivingPhysicalWell = Recipient
        Source.ProfileIncrements.Add(Me)
        If Recipient IsNot Source Then Recipient.ProfileIncrements.Add(Me)
    End Sub

End Class
