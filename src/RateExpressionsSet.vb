''' <summary>
''' Groups seventeen LinearExpressions for flow and power quantities: oil, water, several gas
''' streams, lift gas, user-defined fluid, greenhouse gases, power, condensate, solution gas,
''' voidage and replacement. Every operation applies to all seventeen. Clear empties the expressions
''' and keeps them usable. Delete releases them and sets every field to Nothing, so the set must not
''' be used afterwards. The two AddToMe overloads add another set scaled either by one coefficient
''' or by per-fluid coefficients from a DoubleFluidSet. There is no copy constructor or indexer, so
''' a set starts empty and is built up through AddToMe.
''' </summary>
Friend Class RateExpressionsSet
    ''' <summary>
    ''' AddToMe pairs expressions by field, not by the names passed to these constructors.
    ''' </summary>
    Friend Oil As LinearExpression = New LinearExpression("Oil rate")
    Friend Water As LinearExpression = New LinearExpression("Water rate")
    Friend InjectionWater As LinearExpression = New LinearExpression("Injection water rate")
    Friend TotalGas As LinearExpression = New LinearExpression("Total gas rate")
    Friend ProdGas As LinearExpression = New LinearExpression("Produced gas rate")
    Friend InjectionGas As LinearExpression = New LinearExpression("Injection gas rate")
    Friend LiftGas As LinearExpression = New LinearExpression("Lift gas supplied")
    Friend UserDefinedFluid As LinearExpression = New LinearExpression("User-defined fluid rate")
    Friend GHG As LinearExpression = New LinearExpression("Greenhouse gases rate")
    Friend PowerSupplied As LinearExpression = New LinearExpression("Power supplied")
    Friend PowerUsed As LinearExpression = New LinearExpression("Power used")
    Friend PowerGenerated As LinearExpression = New LinearExpression("Power generated")
    Friend LiftGasUsed As LinearExpression = New LinearExpression("Lift gas used")
    Friend Condensate As LinearExpression = New LinearExpression("Condensate rate")
    Friend SolutionGas As LinearExpression = New LinearExpression("Solution gas rate")
    Friend Voidage As LinearExpression = New LinearExpression("Voidage")
    Friend Replacement As LinearExpression = New LinearExpression("Replacement")

    ''' <summary>
    ''' Resets each expression through its own Clear but keeps the objects, so the set can be filled
    ''' again.
    ''' </summary>
    Friend Sub Clear()
        Oil.Clear()
        Water.Clear()
        InjectionWater.Clear()
        TotalGas.Clear()
        ProdGas.Clear()
        InjectionGas.Clear()
        LiftGas.Clear()
        UserDefinedFluid.Clear()
        GHG.Clear()
        PowerSupplied.Clear()
        PowerUsed.Clear()
        PowerGenerated.Clear()
        LiftGasUsed.Clear()
        Condensate.Clear()
        SolutionGas.Clear()
        Voidage.Clear()
        Replacement.Clear()
    End Sub

    ''' <summary>
    ''' Deletes every expression first, then drops the references. A later Clear, AddToMe or second
    ''' Delete on this set meets a null reference.
    ''' </summary>
    Friend Sub Delete()
        Oil.Delete()
        Water.Delete()
        InjectionWater.Delete()
        TotalGas.Delete()
        ProdGas.Delete()
        InjectionGas.Delete()
        LiftGas.Delete()
        UserDefinedFluid.Delete()
        GHG.Delete()
        PowerSupplied.Delete()
        PowerUsed.Delete()
        PowerGenerated.Delete()
        LiftGasUsed.Delete()
        Condensate.Delete()
        SolutionGas.Delete()
        Voidage.Delete()
        Replacement.Delete()

        Oil = Nothing
        Water = Nothing
        InjectionWater = Nothing
        TotalGas = Nothing
        ProdGas = Nothing
        InjectionGas = Nothing
        LiftGas = Nothing
        UserDefinedFluid = Nothing
        GHG = Nothing
        PowerSupplied = Nothing
        PowerUsed = Nothing
        PowerGenerated = Nothing
        LiftGasUsed = Nothing
        Condensate = Nothing
        SolutionGas = Nothing
        Voidage = Nothing
        Replacement = Nothing
    End Sub

    ''' <summary>
    ''' Adds Coefficient times each rate of AnotherSet to the matching rate here; a Nothing
    ''' AnotherSet changes nothing. With Coefficient 0.25, Oil gains a quarter of AnotherSet.Oil,
    ''' and so does every other rate.
    ''' </summary>
    Friend Sub AddToMe(ByVal Coefficient As Double, ByVal AnotherSet As RateExpressionsSet)
        If AnotherSet Is Nothing Then Exit Sub
        Oil.AddLinearExpression(Coefficient, AnotherSet.Oil)
        Water.AddLinearExpression(Coefficient, AnotherSet.Water)
        InjectionWater.AddLinearExpression(Coefficient, AnotherSet.InjectionWater)
        TotalGas.AddLinearExpression(Coefficient, AnotherSet.TotalGas)
        ProdGas.AddLinearExpression(Coefficient, AnotherSet.ProdGas)
        InjectionGas.AddLinearExpression(Coefficient, AnotherSet.InjectionGas)
        LiftGas.AddLinearExpression(Coefficient, AnotherSet.LiftGas)
        UserDefinedFluid.AddLinearExpression(Coefficient, AnotherSet.UserDefinedFluid)
        GHG.AddLinearExpression(Coefficient, AnotherSet.GHG)
        PowerSupplied.AddLinearExpression(Coefficient, AnotherSet.PowerSupplied)
        PowerUsed.AddLinearExpression(Coefficient, AnotherSet.PowerUsed)
        PowerGenerated.AddLinearExpression(Coefficient, AnotherSet.PowerGenerated)
        LiftGasUsed.AddLinearExpression(Coefficient, AnotherSet.LiftGasUsed)
        Condensate.AddLinearExpression(Coefficient, AnotherSet.Condensate)
        SolutionGas.AddLinearExpression(Coefficient, AnotherSet.SolutionGas)
        Voidage.AddLinearExpression(Coefficient, AnotherSet.Voidage)
        Replacement.AddLinearExpression(Coefficient, AnotherSet.Replacement)
    End Sub
    ''' <summary>
    ''' Pairs each rate with the DoubleFluidSet member for its fluid, so streams can be weighted
    ''' differently. InjectionWater uses the Water coefficient, and ProdGas uses ProducedGas. With
    ''' Oil 0.8 and Water 0.3, Oil gains 0.8 × AnotherSet.Oil, while Water and InjectionWater each
    ''' gain 0.3 times their counterparts.
    ''' </summary>
    Friend Sub AddToMe(ByVal Coefficient As DoubleFluidSet, ByVal AnotherSet As RateExpressionsSet)
        If AnotherSet Is Nothing Then Exit Sub
        Oil.AddLinearExpression(Coefficient.Oil, AnotherSet.Oil)
        Water.AddLinearExpression(Coefficient.Water, AnotherSet.Water)
        InjectionWater.AddLinearExpression(Coefficient.Water, AnotherSet.InjectionWater)
        TotalGas.AddLinearExpression(Coefficient.TotalGas, AnotherSet.TotalGas)
        ProdGas.AddLinearExpression(Coefficient.ProducedGas, AnotherSet.ProdGas)
        InjectionGas.AddLinearExpression(Coefficient.InjectionGas, AnotherSet.InjectionGas)
        LiftGas.AddLinearExpression(Coefficient.LiftGas, AnotherSet.LiftGas)
        ' LiftGasUsed has its own coefficient, separate from the one applied to LiftGas.
        LiftGasUsed.AddLinearExpression(Coefficient.LiftGasUsed, AnotherSet.LiftGasUsed)
        UserDefinedFluid.AddLinearExpression(Coefficient.UserDefinedFluid, AnotherSet.UserDefinedFluid)
        GHG.AddLinearExpression(Coefficient.GHG, AnotherSet.GHG)
        PowerSupplied.AddLinearExpression(Coefficient.PowerSupplied, AnotherSet.PowerSupplied)
        PowerUsed.AddLinearExpression(Coefficient.PowerUsed, AnotherSet.PowerUsed)
        PowerGenerated.AddLinearExpression(Coefficient.PowerGenerated, AnotherSet.PowerGenerated)
        Condensate.AddLinearExpression(Coefficient.Condensate, AnotherSet.Condensate)
        SolutionGas.AddLinearExpression(Coefficient.SolutionGas, AnotherSet.SolutionGas)
        Voidage.AddLinearExpression(Coefficient.Voidage, AnotherSet.Voidage)
        Replacement.AddLinearExpression(Coefficient.Replacement, AnotherSet.Replacement)
    End Sub

End Class
