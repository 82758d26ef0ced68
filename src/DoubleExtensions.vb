''' <summary>
''' Tests on Double values.
''' </summary>
Public Module DoubleExtensions

    ''' <summary>
    ''' True for values below zero, negative zero and negative infinity; False for NaN.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsNegative(Value As Double) As Boolean
        Return BitConverter.DoubleToInt64Bits(Value) < 0 AndAlso Not Double.IsNaN(Value)
    End Function

    ''' <summary>
    ''' True for finite whole numbers.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsInteger(Value As Double) As Boolean
        Return Not Double.IsInfinity(Value) AndAlso Math.Floor(Value) = Value
    End Function

End Module
