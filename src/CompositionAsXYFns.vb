''' <summary>
''' Builds one xyFunction per composition component from a DatabaseCompositionProfile, pairing each
''' component's values with a common index series chosen by IndexVariable. Populate first replaces
''' all thirteen slots with new xyFunctions. It then fills column 0 of a shared two-column buffer
''' with the index values. For each component in turn it rewrites column 1 and passes the buffer to
''' that component's LoadData. IndexVariable defaults to dates and must be set before Populate is
''' called to take effect.
''' </summary>
Friend Class CompositionAsXYFns
    Inherits CompositionSet(Of xyFunction)
    'an adapter to map from a CompositionArray to the xyFunctions
    Friend IndexVariable As TableIndexVariables = TableIndexVariables.ftOADate
    Friend Sub Populate(ByVal FromCompositionProfile As DatabaseCompositionProfile)
        ' Rows follow the profile's time steps; column 0 receives the index series and column 1
        ' receives each component's values in turn.
        Dim CumulativeValues(FromCompositionProfile.UpperBound, 1) As Double 'y[n], x[n]
        Dim Index As Integer

        With FromCompositionProfile
            ' The unqualified UpperBound is this class's constant 12, not the profile's, so this
            ' creates 13 new functions and drops any earlier ones.
            For Index = 0 To UpperBound
                Me(Index) = New xyFunction
            Next
            'load idex values
            Select Case IndexVariable
                Case TableIndexVariables.ftOADate
                    For Index = 0 To .UpperBound
                        ' Dates become OLE Automation day numbers so they can serve as a numeric
                        ' index series.
                        CumulativeValues(Index, 0) = .Dates(Index).ToOADate
                    Next
                Case TableIndexVariables.ftOil
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.Oil.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftProdGas
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.ProdGas.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftWater
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.Water.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftInjectionGas
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.InjectionGas.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftInjectionWater
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.InjectionWater.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftLiquid
                    For Index = 0 To .UpperBound
                        ' Liquid is oil plus water cumulative at the same step, for example 100 +
                        ' 50 gives 150.
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.Oil.Cumulative(Index) + .ParentDbProductionProfile.Water.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftFluid
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.Oil.Cumulative(Index) + .ParentDbProductionProfile.Water.Cumulative(Index) + .ParentDbProductionProfile.TotalGas.Cumulative(Index)
                    Next
                Case TableIndexVariables.ftOperatingDays
                    For Index = 0 To .UpperBound
                        CumulativeValues(Index, 0) = .ParentDbProductionProfile.CumulativeOperatingDays(Index)
                    Next
            End Select

            ' Indices 0 to 12 cover every field of CompositionSet; the same buffer goes to each
            ' LoadData with only column 1 rewritten.
            For CompIndex As Integer = 0 To 12
                For Index = 0 To .UpperBound
                    CumulativeValues(Index, 1) = .CompositionArrays(CompIndex)(Index)
                Next
                Me(CompIndex).LoadData(CumulativeValues)
            Next

        End With 'FromCompositionProfile
    End Sub
End Class 'CompositionAsXYFns
