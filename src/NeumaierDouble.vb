''' <summary>
''' Stores a number as an unrounded pair, MainTerm plus a LowerTerm that collects rounding error, so
''' that Value is their sum. Addition uses Neumaier compensated summation to recover the bits a
''' rounded sum of main terms drops, and then ValidateTerms snaps near-cancelled results to zero or
''' folds an oversized lower term into the main one. Multiplication and division carry the lower
''' term forward to first order and do not validate. FromDouble zeroes inputs below MINIMUM_COEFF.
''' </summary>
Structure NeumaierDouble
    Private MainTerm As Double
    Private LowerTerm As Double


    '..........[ Constants and Shared Functions ]....................
    Public Const MINIMUM_COEFF As Double = 0.000000000001
    ''' <summary>
    ''' Used both as the lower-to-main ratio under which division may use its first-order correction
    ''' and as the relative size under which a sum counts as cancelled against its previous value.
    ''' </summary>
    Public Const MINIMUM_REL_COEFF As Double = 0.0000000001
    Public Const MINIMUM_REL_NEUMAIER_TOTAL As Double = 0.001
    ''' <summary>
    ''' In ValidateTerms, a total under 1e-3 of the lower term is zeroed, and a lower term above
    ''' 1e-3 of the main term is merged into it.
    ''' </summary>
    Public Const MAXIMUM_REL_LOWER As Double = 0.001

    Public Shared Function FromDouble(ByVal Value As Double) As NeumaierDouble
        ' Magnitudes under 1e-12 start as an exact zero, and LowerTerm keeps its default of 0.
        If System.Math.Abs(Value) < NeumaierDouble.MINIMUM_COEFF Then
            Value = 0.0
        End If
        Dim NNewNeumaier As NeumaierDouble
        NNewNeumaier.MainTerm = Value
        Return NNewNeumaier
    End Function
    '..........[ Neumaier Operators ]..............................
    'These must be declared as shared members of the structure

    'NumaierDouble+NeumaierDouble
    <System.Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Operator +(ByVal ND1 As NeumaierDouble, ByVal ND2 As NeumaierDouble) As NeumaierDouble
        Dim NNewNumaier As NeumaierDouble
        NNewNumaier.MainTerm = ND1.MainTerm + ND2.MainTerm
        NNewNumaier.LowerTerm = ND1.LowerTerm + ND2.LowerTerm

        ' c recovers the part of the smaller main term lost when the sum was rounded. For example, 1e17 + 1
        ' rounds to 1e17, so c = 1 - (1e17 - 1e17) = 1, and that 1 is kept in LowerTerm.
        Dim c As Double
        ' Subtracting the larger-magnitude operand from the rounded sum gives the part of the
        ' smaller one that was kept, so c is what rounding dropped.
        If System.Math.Abs(ND1.MainTerm) >= System.Math.Abs(ND2.MainTerm) Then
            c = ND2.MainTerm - (NNewNumaier.MainTerm - ND1.MainTerm)
        Else
            c = ND1.MainTerm - (NNewNumaier.MainTerm - ND2.MainTerm)
        End If
        NNewNumaier.LowerTerm += c

        ' ND1's value is the reference for cancellation. Example: 1e6 + -(1e6 - 1e-5) totals 1e-5,
        ' which is below 1e-10 * 1e6 = 1e-4, so the result becomes zero.
        NNewNumaier.ValidateTerms(ND1.Value)
        Return NNewNumaier
    End Operator



    'NumaierDouble+Double
    <System.Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Operator +(ByVal ND1 As NeumaierDouble, ByVal D2 As Double) As NeumaierDouble
        Dim NNewNeumaier As NeumaierDouble
        NNewNeumaier.MainTerm = ND1.MainTerm + D2
        NNewNeumaier.LowerTerm = ND1.LowerTerm
        Dim c As Double
        ' Same compensation as the two-term sum, with the plain double standing in for the second
        ' main term.
        If System.Math.Abs(ND1.MainTerm) >= System.Math.Abs(D2) Then
            c = D2 - (NNewNeumaier.MainTerm - ND1.MainTerm)
        Else
            c = ND1.MainTerm - (NNewNeumaier.MainTerm - D2)
        End If
        NNewNeumaier.LowerTerm += c
        NNewNeumaier.ValidateTerms(ND1.Value)
        Return NNewNeumaier
    End Operator

    'NeumaierDouble*Neumaier - the product cannot be represented exactly by two
    'doubles, but I'm working assuming that the first term is at least MINIMUM_REL_COEFF
    'times larger than the two
    <System.Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Operator *(ByVal ND1 As NeumaierDouble, ByVal ND2 As NeumaierDouble) As NeumaierDouble
        Dim NNewNeumaier As NeumaierDouble
        NNewNeumaier.MainTerm = ND1.MainTerm * ND2.MainTerm
        ' Expanding (a+b)(c+d), a*c becomes the main term and the three cross terms go into the
        ' lower term.
        NNewNeumaier.LowerTerm = ND1.MainTerm * ND2.LowerTerm + ND2.MainTerm * ND1.LowerTerm + ND1.LowerTerm * ND2.LowerTerm
        Return NNewNeumaier
    End Operator

    'NeumaierDouble*Double
    <System.Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Operator *(ByVal ND1 As NeumaierDouble, ByVal D2 As Double) As NeumaierDouble
        Dim NNewNeumaier As NeumaierDouble
        NNewNeumaier.MainTerm = ND1.MainTerm * D2
        NNewNeumaier.LowerTerm = ND1.LowerTerm * D2
        Return NNewNeumaier
    End Operator

    Private ReadOnly Property IsSmallLowerTerm() As Boolean
        Get
            ' The check passes when the lower term is under 1e-10 of the main term, which is small
            ' enough for division's first-order expansion.
            If System.Math.Abs(Me.LowerTerm) < NeumaierDouble.MINIMUM_REL_COEFF * System.Math.Abs(Me.MainTerm) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Shared Operator -(ByVal ND As NeumaierDouble) As NeumaierDouble
        Dim NNewNeumaier As NeumaierDouble
        NNewNeumaier.MainTerm = -ND.MainTerm
        NNewNeumaier.LowerTerm = -ND.LowerTerm
        Return NNewNeumaier
    End Operator

    'NeumaierDouble/NeumaierDouble
    '-the division here cannot be easily simplified, SO USE x/Y=x*1/Y
    Public Shared Operator /(ByVal Dividend As NeumaierDouble, ByVal Divisor As NeumaierDouble) As NeumaierDouble
        ' Division becomes multiplication by a reciprocal, which the Double/NeumaierDouble
        ' operator computes.
        Return Dividend * (1 / Divisor)
    End Operator

    'Double/NeumaierDouble
    Public Shared Operator /(ByVal Dividend As Double, ByVal Divisor As NeumaierDouble) As NeumaierDouble
        Dim NNewNeumaier As New NeumaierDouble
        If Divisor.IsSmallLowerTerm Then
            NNewNeumaier.MainTerm = Dividend / Divisor.MainTerm
            ' Uses D/(m+l) ≈ D/m - D*l/m². Example: 1/(2 + 1e-12) gives a main term of 0.5 and a
            ' lower term of -2.5e-13.
            NNewNeumaier.LowerTerm = -Dividend * Divisor.LowerTerm / (Divisor.MainTerm * Divisor.MainTerm)
        Else
            ' When the lower term is too large for the expansion, the full value is divided and
            ' the result has no lower term.
            NNewNeumaier.MainTerm = Dividend / Divisor.Value
        End If
        Return NNewNeumaier
    End Operator

    'Here the previous value can be just one of the operands so that it does not matter whether the 
    'validation happens before or after the replacement.
    Private Sub ValidateTerms(ByVal PreviousValue As Double)
        Dim ERBlank As Boolean = False
        Dim Total As Double = System.Math.Abs(Me.Value)
        ' An exact zero needs none of the checks below.
        If Total = 0.0 Then
            Exit Sub
        End If
        Dim M As Double = System.Math.Abs(Me.MainTerm)
        Dim L As Double = System.Math.Abs(Me.LowerTerm)

        ' The result is zeroed when it is absolutely tiny, tiny relative to the previous operand,
        ' or much smaller than its own lower term.
        If Total < NeumaierDouble.MINIMUM_COEFF Then
            ERBlank = True
        ElseIf Total < NeumaierDouble.MINIMUM_REL_COEFF * System.Math.Abs(PreviousValue) Then
            ERBlank = True
        ElseIf Total < NeumaierDouble.MAXIMUM_REL_LOWER * L Then
            ERBlank = True
        End If

        If ERBlank Then
            Me.MainTerm = 0.0
            Me.LowerTerm = 0.0
        ElseIf L > NeumaierDouble.MAXIMUM_REL_LOWER * M Then
            Me.MainTerm += Me.LowerTerm
            Me.LowerTerm = 0.0
        End If
    End Sub

    Public ReadOnly Property Value() As Double
        Get
            Return Me.MainTerm + Me.LowerTerm
        End Get
    End Property


    Public Sub SetToZero()
        Me.MainTerm = 0.0
        Me.LowerTerm = 0.0
    End Sub

    ''' <summary>
    ''' Unlike FromDouble, no MINIMUM_COEFF cut-off is applied here.
    ''' </summary>
    Public Sub SetToValue(ByVal Value As Double)
        Me.MainTerm = Value
        Me.LowerTerm = 0.0
    End Sub

End Structure
