''' <summary>
''' Accumulates a DoubleFluidSet weight per entity, summing the weights when an item is added again
''' rather than storing a second entry.
''' </summary>
Public Class WeightedSet(Of T As Entity)
    Public InternalDictionary As Dictionary(Of T, DoubleFluidSet)
    Public Sub New()
        InternalDictionary = New Dictionary(Of T, DoubleFluidSet)
    End Sub
    Public Sub Add(NewEntry As ItemWeightPair(Of T))
        Dim Key As T = NewEntry.Item
        If InternalDictionary.ContainsKey(Key) Then
            InternalDictionary(Key) += NewEntry.Weight
        Else
            InternalDictionary.Add(NewEntry.Item, NewEntry.Weight)
        End If
    End Sub
    Public Sub Delete()
        If InternalDictionary IsNot Nothing Then
            InternalDictionary.Clear()
            ' Once the field is Nothing, a later Add would dereference Nothing, so the set must
            ' not be used after Delete.
            InternalDictionary = Nothing
        End If
    End Sub

End Class
