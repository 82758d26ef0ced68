''' <summary>
''' Holds one LinearExpression per gas composition component (C1 to C7, CO2, N2, H2S, Other) plus
''' one for gas mass and one for oil mass, and applies each operation to all thirteen fields in the
''' same way. A set starts either empty or as a scaled copy of another set. AddToMe combines it with
''' another set, using either one plain coefficient or per-fluid coefficients, and Clear resets it.
''' Delete releases every expression and leaves every field Nothing, so it must come last: after it,
''' Clear, AddToMe, the indexer and SumOfGasComponents meet null references. The integer indexer
''' reaches only the seven numbered components.
''' </summary>
Friend Class CompositionExpressionsSet
    Friend C1 As LinearExpression = New LinearExpression("C1")
    Friend C2 As LinearExpression = New LinearExpression("C2")
    Friend C3 As LinearExpression = New LinearExpression("C3")
    Friend C4 As LinearExpression = New LinearExpression("C4")
    Friend C5 As LinearExpression = New LinearExpression("C5")
    Friend C6 As LinearExpression = New LinearExpression("C6")
    Friend C7 As LinearExpression = New LinearExpression("C7")
    Friend CO2 As LinearExpression = New LinearExpression("CO2")
    Friend N2 As LinearExpression = New LinearExpression("N2")
    Friend H2S As LinearExpression = New LinearExpression("H2S")
    Friend Other As LinearExpression = New LinearExpression("Other")
    Friend GasMass As LinearExpression = New LinearExpression("GasMass")
    Friend OilMass As LinearExpression = New LinearExpression("OilMass")

    ''' <summary>
    ''' Adds the eleven composition expressions with weight 1.0 each into a LinearExpression built
    ''' anew on every read. GasMass and OilMass are left out, so the sum covers composition only.
    ''' </summary>
    Friend ReadOnly Property SumOfGasComponents As LinearExpression
        Get
            Dim Result As LinearExpression = New LinearExpression("Sum of gas components")
            Result.AddLinearExpression(1.0#, C1)
            Result.AddLinearExpression(1.0#, C2)
            Result.AddLinearExpression(1.0#, C3)
            Result.AddLinearExpression(1.0#, C4)
            Result.AddLinearExpression(1.0#, C5)
            Result.AddLinearExpression(1.0#, C6)
            Result.AddLinearExpression(1.0#, C7)
            Result.AddLinearExpression(1.0#, CO2)
            Result.AddLinearExpression(1.0#, N2)
            Result.AddLinearExpression(1.0#, H2S)
            Result.AddLinearExpression(1.0#, Other)
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Relies on the thirteen field initializers, giving a set of empty expressions each named
    ''' after its field.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds each field as CoefficientOfOrigin times the matching field of Origin, under the same
    ''' name. For example, a coefficient of 2 gives C1 = 2 × Origin.C1. Origin must not be Nothing,
    ''' because its fields are read directly. The field initializers still run before this body, and
    ''' their expressions are then replaced.
    ''' </summary>
    Public Sub New(ByVal CoefficientOfOrigin As Double, ByVal Origin As CompositionExpressionsSet)
        C1 = New LinearExpression("C1", CoefficientOfOrigin, Origin.C1)
        C2 = New LinearExpression("C2", CoefficientOfOrigin, Origin.C2)
        C3 = New LinearExpression("C3", CoefficientOfOrigin, Origin.C3)
        C4 = New LinearExpression("C4", CoefficientOfOrigin, Origin.C4)
        C5 = New LinearExpression("C5", CoefficientOfOrigin, Origin.C5)
        C6 = New LinearExpression("C6", CoefficientOfOrigin, Origin.C6)
        C7 = New LinearExpression("C7", CoefficientOfOrigin, Origin.C7)
        CO2 = New LinearExpression("CO2", CoefficientOfOrigin, Origin.CO2)
        N2 = New LinearExpression("N2", CoefficientOfOrigin, Origin.N2)
        H2S = New LinearExpression("H2S", CoefficientOfOrigin, Origin.H2S)
        Other = New LinearExpression("Other", CoefficientOfOrigin, Origin.Other)
        GasMass = New LinearExpression("GasMass", CoefficientOfOrigin, Origin.GasMass)
        OilMass = New LinearExpression("OilMass", CoefficientOfOrigin, Origin.OilMass)
    End Sub

    ''' <summary>
    ''' Maps 1 to C1 through 7 to C7, both for reading and for writing. Any other index, such as 0
    ''' or 8, throws FUTUREException. CO2, N2, H2S, Other and the two masses are reachable only
    ''' through their fields.
    ''' </summary>
    Default Friend Property C(ByVal Index As Integer) As LinearExpression
        Get
            Select Case Index
                Case 1
                    Return C1
                Case 2
                    Return C2
                Case 3
                    Return C3
                Case 4
                    Return C4
                Case 5
                    Return C5
                Case 6
                    Return C6
                Case 7
                    Return C7
                Case Else
                    Throw New FUTUREException("Index for gas composition 'C' should be an integer between 1 (methane) and 7. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
            End Select
        End Get
        Set(ByVal value As LinearExpression)
            Select Case Index
                Case 1
                    C1 = value
                Case 2
                    C2 = value
                Case 3
                    C3 = value
                Case 4
                    C4 = value
                Case 5
                    C5 = value
                Case 6
                    C6 = value
                Case 7
                    C7 = value
                Case Else
                    Throw New FUTUREException("Index for gas composition 'C' should be an integer between 1 (methane) and 7. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Calls Delete on every expression before dropping the references. Afterwards the fields are
    ''' Nothing, so the set cannot be reused and a second Delete throws.
    ''' </summary>
    Friend Sub Delete()
        C1.Delete()
        C2.Delete()
        C3.Delete()
        C4.Delete()
        C5.Delete()
        C6.Delete()
        C7.Delete()
        CO2.Delete()
        N2.Delete()
        H2S.Delete()
        Other.Delete()
        GasMass.Delete()
        OilMass.Delete()
        C1 = Nothing
        C2 = Nothing
        C3 = Nothing
        C4 = Nothing
        C5 = Nothing
        C6 = Nothing
        C7 = Nothing
        CO2 = Nothing
        N2 = Nothing
        H2S = Nothing
        Other = Nothing
        GasMass = Nothing
        OilMass = Nothing
    End Sub

    ''' <summary>
    ''' Empties each expression through its own Clear but keeps the same objects, so unlike Delete
    ''' the set stays usable.
    ''' </summary>
    Friend Sub Clear()
        C1.Clear()
        C2.Clear()
        C3.Clear()
        C4.Clear()
        C5.Clear()
        C6.Clear()
        C7.Clear()
        CO2.Clear()
        N2.Clear()
        H2S.Clear()
        Other.Clear()
        GasMass.Clear()
        OilMass.Clear()
    End Sub

    ''' <summary>
    ''' Adds Coefficient times each field of AnotherSet to the matching field of this set. A Nothing
    ''' AnotherSet leaves this set unchanged. For example, a coefficient of -1 subtracts AnotherSet
    ''' field by field.
    ''' </summary>
    Friend Sub AddToMe(ByVal Coefficient As Double, ByVal AnotherSet As CompositionExpressionsSet)
        If AnotherSet Is Nothing Then Exit Sub
        C1.AddLinearExpression(Coefficient, AnotherSet.C1)
        C2.AddLinearExpression(Coefficient, AnotherSet.C2)
        C3.AddLinearExpression(Coefficient, AnotherSet.C3)
        C4.AddLinearExpression(Coefficient, AnotherSet.C4)
        C5.AddLinearExpression(Coefficient, AnotherSet.C5)
        C6.AddLinearExpression(Coefficient, AnotherSet.C6)
        C7.AddLinearExpression(Coefficient, AnotherSet.C7)
        CO2.AddLinearExpression(Coefficient, AnotherSet.CO2)
        N2.AddLinearExpression(Coefficient, AnotherSet.N2)
        H2S.AddLinearExpression(Coefficient, AnotherSet.H2S)
        Other.AddLinearExpression(Coefficient, AnotherSet.Other)
        GasMass.AddLinearExpression(Coefficient, AnotherSet.GasMass)
        OilMass.AddLinearExpression(Coefficient, AnotherSet.OilMass)
    End Sub

    ''' <summary>
    ''' Scales the eleven composition fields and GasMass by the fluid set's TotalGas, and scales
    ''' only OilMass by its Oil value. With TotalGas 0.5 and Oil 2, C1 gains 0.5 × AnotherSet.C1 and
    ''' OilMass gains 2 × AnotherSet.OilMass. Coefficient is read only after the Nothing check on
    ''' AnotherSet has passed.
    ''' </summary>
    Friend Sub AddToMe(ByVal Coefficient As DoubleFluidSet, ByVal AnotherSet As CompositionExpressionsSet)
        If AnotherSet Is Nothing Then Exit Sub
        ' TotalGas is read once and reused for the twelve gas-related fields.
        Dim Coef As Double = Coefficient.TotalGas
        C1.AddLinearExpression(Coef, AnotherSet.C1)
        C2.AddLinearExpression(Coef, AnotherSet.C2)
        C3.AddLinearExpression(Coef, AnotherSet.C3)
        C4.AddLinearExpression(Coef, AnotherSet.C4)
        C5.AddLinearExpression(Coef, AnotherSet.C5)
        C6.AddLinearExpression(Coef, AnotherSet.C6)
        C7.AddLinearExpression(Coef, AnotherSet.C7)
        CO2.AddLinearExpression(Coef, AnotherSet.CO2)
        N2.AddLinearExpression(Coef, AnotherSet.N2)
        H2S.AddLinearExpression(Coef, AnotherSet.H2S)
        Other.AddLinearExpression(Coef, AnotherSet.Other)
        GasMass.AddLinearExpression(Coef, AnotherSet.GasMass)
        OilMass.AddLinearExpression(Coefficient.Oil, AnotherSet.OilMass)
    End Sub

End Class
