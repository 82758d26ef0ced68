Public Class CorrelationChart

    Public Sub New(ByVal WellValues As IEnumerable(Of Double), ByVal ReservoirValues As IEnumerable(Of Double), ByVal FieldValues As IEnumerable(Of Double), ByVal WellsMean As Double, ByVal ReservoirsMean As Double, ByVal FieldsMean As Double)
        InitializeComponent()
    End Sub

End Class
