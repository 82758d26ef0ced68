''' <summary>
''' Pairs an item with its DoubleFluidSet weight for use as a weighted entry.
''' </summary>
Public Class ItemWeightPair(Of T)
    Public Item As T
    Public Weight As DoubleFluidSet

    Public Sub New(MyItem As T, MyWeight As DoubleFluidSet)
        Item = MyItem
        Weight = MyWeight
    End Sub
    Public Sub New(MyItem As T)
        Item = MyItem
        Weight = New DoubleFluidSet()
        ' Defaults every slot, 0 through UpperBound inclusive, to weight 1.
        For i = 0 To DoubleFluidSet.UpperBound
            Weight(i) = 1
        Next
    End Sub
End Class
