''' <summary>
''' Gives thirteen named composition fields of one type indexed access, so callers can loop by
''' number from 0 to 12 over gas specific gravity, C1 to C7, CO2, N2, H2S, other gas and oil
''' specific gravity. The default Item property maps each index to exactly one field, and Delete
''' uses it to clear them all. Name and Tag sit outside the indexed range.
''' </summary>
Public Class CompositionSet(Of T)
    'adapter to view variables as a collection.
    Public Const UpperBound As Integer = 12
    Public Gas_SpecificGravity As T
    Public Gas_C1 As T
    Public Gas_C2 As T
    Public Gas_C3 As T
    Public Gas_C4 As T
    Public Gas_C5 As T
    Public Gas_C6 As T
    Public Gas_C7 As T
    Public Gas_CO2 As T
    Public Gas_N2 As T
    Public Gas_H2Sppm As T
    Public Gas_Other As T
    Public Oil_SpecificGravity As T
    Public Name As String
    Public Tag As Object
    Public Sub Delete()
        ' Value-type fields are left holding their current values.
        If Not GetType(T).IsValueType Then
            For Index As Integer = 0 To UpperBound
                Me(Index) = Nothing
            Next
        End If
    End Sub
    Default Public Property Item(ByVal Index As Integer) As T
        Get
            ' An index outside 0 to 12 matches no case, so the getter returns the default of T.
            Dim Result As T
            Select Case Index
                Case 0 : Result = Gas_SpecificGravity
                Case 1 : Result = Gas_C1
                Case 2 : Result = Gas_C2
                Case 3 : Result = Gas_C3
                Case 4 : Result = Gas_C4
                Case 5 : Result = Gas_C5
                Case 6 : Result = Gas_C6
                Case 7 : Result = Gas_C7
                Case 8 : Result = Gas_CO2
                Case 9 : Result = Gas_N2
                Case 10 : Result = Gas_H2Sppm
                Case 11 : Result = Gas_Other
                Case 12 : Result = Oil_SpecificGravity
            End Select
            Return Result
        End Get
        Set(ByVal Value As T)
            ' An index outside 0 to 12 matches no case and is ignored without an error.
            Select Case Index
                Case 0 : Gas_SpecificGravity = Value
                Case 1 : Gas_C1 = Value
                Case 2 : Gas_C2 = Value
                Case 3 : Gas_C3 = Value
                Case 4 : Gas_C4 = Value
                Case 5 : Gas_C5 = Value
                Case 6 : Gas_C6 = Value
                Case 7 : Gas_C7 = Value
                Case 8 : Gas_CO2 = Value
                Case 9 : Gas_N2 = Value
                Case 10 : Gas_H2Sppm = Value
                Case 11 : Gas_Other = Value
                Case 12 : Oil_SpecificGravity = Value
            End Select
        End Set
    End Property

End Class
