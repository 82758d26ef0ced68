' Shared helpers: numeric root finding and interpolation, tolerance tests, fractional month and
' year arithmetic, conversion of database values, byte packing of Double and Date arrays with
' optional Deflate compression, SpreadsheetGear range filling, combo box population, and error
' reporting with logging. The root finders share IsWithinFractionalTolerance and IsBracketOfC, and
' the single-estimate secant search only builds a bracket before handing it to the bounded secant
' search. ErrorsFromGUI and WriteToLog both fill a LogEntry and call WriteAndClear, whose failures
' go to ErrorsFromWritingToLog, which shows a box instead of logging again. Module state is a
' cached open-run dialog and timestamps that throttle error boxes.
Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms


Imports MathNet.Numerics

Imports SpreadsheetGear

Imports OpenAI.Chat

Imports Devart.Data.SQLite

Imports System.Threading
Imports SpreadsheetGear.Shapes
Imports Devart.Data
Imports System.Reflection
Imports System.Globalization
Imports System.Text
Imports Microsoft.Win32


''' <summary>
''' A VB module is shared and needs no instance, so its Friend and Public members are reachable
''' unqualified across the project; calls here that qualify them with Utilities. are equivalent.
''' </summary>
Friend Module Utilities

    ''' <summary>
    ''' Appended to user-facing failure text by the Newton solver and ErrorsFromGUI; it ends in a
    ''' space so further text can follow directly.
    ''' </summary>
    Friend Const PleaseContactEvvezoMessage As String = "Please contact Evvezo - tel +44 20 7946 0000 or email support@forecast-vendor.example. "
    Friend Const INVALIDPARAMETER As String = "#NA"

    Friend RndGenerator As New System.Random

    ''' <summary>
    ''' Cached open-run dialog: ShowOpenRunDialog creates it on first use, reconfigures and reuses
    ''' it while the user confirms, and closes and clears it after a Cancel so the next call builds
    ''' a new one.
    ''' </summary>
    Private m_OpenRunDialog As OpenRunExplorer

    ''' <summary>
    ''' Times of the last three errors reported with ShowMessageBoxWithError, oldest first. A box is
    ''' shown only when the oldest is more than 10 seconds old, and suppressed errors are recorded
    ''' too, so a burst yields at most three boxes and later errors stay silent until the error
    ''' three back is more than 10 seconds old.
    ''' </summary>
    Private m_TimesOfLastThreeErrorsWithMsgBox() As Date = {Date.MinValue, Date.MinValue, Date.MinValue}
    ''' <summary>
    ''' Last time ErrorsFromWritingToLog showed a box; starting at Date.MinValue lets the first
    ''' failure show at once, later ones only after two minutes.
    ''' </summary>
    Private m_TimeOfLastMsgBoxForErrorInWritingToLog As Date = Date.MinValue

    ''' <summary>
    ''' Signature of the functions the root finders evaluate: one Double in, one Double out.
    ''' </summary>
    Public Delegate Function XtoYfunction(x As Double) As Double

    ''' <summary>
    ''' Fits y = a·x² + b·x + c through the three points and returns a root, preferring the larger
    ''' one when it lies in [x1, x3]; the bracket test assumes x1 ≤ x3. Example: (0, −1), (1, 0),
    ''' (2, 3) lie on x² − 1; the roots are 1 and −1 and 1 is returned. NaN means the parabola has
    ''' no real root.
    ''' </summary>
    Public Function FindHighestBracketedRootOfQuadraticThroughThreePoints(x1 As Double, x2 As Double, x3 As Double, y1 As Double, y2 As Double, y3 As Double) As Double
        ' Coincident abscissas would make the divided differences divide by zero, so a straight
        ' line through two distinct points is used instead.
        If x1 = x2 Then
            Return FindRootOfLineThroughTwoPoints(x2, x3, y2, y3)
        ElseIf x3 = x2 Or x3 = x1 Then
            Return FindRootOfLineThroughTwoPoints(x1, x2, y1, y2)
        End If
        ' Second divided difference, which equals the leading coefficient a of the quadratic; for
        ' the example points ((3 − 0)/1 − (0 + 1)/1)/2 = 1.
        Dim CurvatureTerm As Double = ((y3 - y2) / (x3 - x2) - (y2 - y1) / (x2 - x1)) / (x3 - x1)
        ' A zero leading coefficient, as for collinear points, leaves no quadratic, so the line
        ' through the first two points gives the root.
        If Utilities.IsWithinFractionalTolerance(CurvatureTerm, 0, 0.0000000001) Then
            Return FindRootOfLineThroughTwoPoints(x1, x2, y1, y2)
        End If
        ' Dividing by a gives y/a − x² = (b/a)x + c/a, a straight line in x; C and z2 are that
        ' quantity at the first two points, so LineSlope recovers −b/a and LineConstant recovers
        ' c/a.
        Dim C As Double = y1 / CurvatureTerm - x1 * x1
        Dim z2 As Double = y2 / CurvatureTerm - x2 * x2
        Dim LineSlope As Double = -(z2 - C) / (x2 - x1)
        Dim LineConstant As Double = C + LineSlope * x1
        ' The roots of x² − S·x + K = 0, with S = LineSlope and K = LineConstant, are (S ± √(S² −
        ' 4K))/2; the example gives S = 0, K = −1, discriminant 4, roots 1 and −1.
        Dim QuadraticTerm As Double = LineSlope * LineSlope - 4 * LineConstant
        If QuadraticTerm < 0 Then
            Return Double.NaN
        Else
            Dim D As Double = System.Math.Sqrt(QuadraticTerm)
            Dim root1 As Double = 0.5 * (LineSlope + D)
            Dim root2 As Double = 0.5 * (LineSlope - D)
            ' root1 is the larger root since D ≥ 0; when neither root lies in [x1, x3] the larger
            ' is returned anyway, so a caller that needs a bracketed root has to test the result
            ' itself.
            If root1 >= x1 And root1 <= x3 Then
                Return root1
            ElseIf root2 >= x1 And root2 <= x3 Then
                Return root2
            Else
                Return root1
            End If
        End If
    End Function

    ''' <summary>
    ''' x-intercept of the line through two points. Example: (1, −2) and (3, 2) give 1 − (−2)(2)/4 =
    ''' 2. A vertical or horizontal line has no single root and gives NaN.
    ''' </summary>
    Public Function FindRootOfLineThroughTwoPoints(x1 As Double, x2 As Double, y1 As Double, y2 As Double) As Double

        If x1 = x2 Or y1 = y2 Then
            Return Double.NaN
        Else
            Return x1 - y1 * (x2 - x1) / (y2 - y1)
        End If

    End Function

    ''' <summary>
    ''' Newton–Raphson for f(x) = C: each step moves x by (C − f(x))/f'(x). Example with f = x², f'
    ''' = 2x, C = 4 from x = 1: 1 → 2.5 → 2.05 → about 2.0006, stopping once f(x) is within the
    ''' fractional tolerance of C.
    ''' </summary>
    Friend Function FindXsuchThatfxEqualsC_Newton(ForFunction As XtoYfunction, dFdX As XtoYfunction, C As Double, InitialX As Double, Optional Tolerance As Double = 0.0000000001) As Double

        Dim Counter As Integer
        Dim x As Double = InitialX
        Dim fx As Double = ForFunction(x)

        ' The test is fractional, so with C = 0 only an exact zero of f ends the loop.
        Do Until IsWithinFractionalTolerance(C, fx, Tolerance)
            Dim dfx As Double = dFdX(x)
            ' Gives up with ApplicationException after 51 steps, or on a zero slope where the step
            ' would divide by zero; IsRoutineWarningException classes that exception type as
            ' routine.
            If Counter > 50 Or dfx = 0 Then

                Throw New ApplicationException("Failure of Newton-Raphson method. " & PleaseContactEvvezoMessage)
            End If
            x = x + (C - fx) / dfx
            fx = ForFunction(x)
            Counter += 1
        Loop

        Return x

    End Function


    ''' <summary>
    ''' Only use this where you do not have bounds for C. 
    ''' This function does not require ordered bounds on x, but is not as robust - it is usually
    ''' better to use the FindXsuchThatfxEqualsC_Secant (bounded) function in preference to this one. 
    ''' </summary>
    Friend Function FindXsuchThatfxEqualsC_Secant_SingleEstimateStart(ForFunction As XtoYfunction, C As Double, EstimateOfX As Double, Optional Tolerance As Double = 1.0E-10) As Double

        ' A NaN at the starting estimate is returned as NaN at once, because every comparison with
        ' NaN below would be false.
        Dim fx As Double = ForFunction(EstimateOfX)
        If Double.IsNaN(fx) Then
            Return Double.NaN
        End If
        If IsWithinFractionalTolerance(fx, C, Tolerance) Then Return EstimateOfX

        Dim FactorForNewLowerBoundX As Double
        Dim FactorForNewUpperBoundX As Double
        Dim ClosestLowerX As Double
        Dim ClosestUpperX As Double
        Dim UpperFX As Double
        Dim LowerFX As Double
        Dim HaveFoundUpperBound As Boolean
        Dim Counter As Integer


        ' Which side of C the estimate falls on decides the search: above C it is an upper bound
        ' and x is halved to look for a lower one; below C it is a lower bound and x is doubled.
        ' Because x is scaled multiplicatively, an estimate of 0 never moves.
        If fx > C Then
            ClosestUpperX = EstimateOfX
            UpperFX = fx
            HaveFoundUpperBound = True
            FactorForNewLowerBoundX = 0.5
        ElseIf fx < C Then
            ClosestLowerX = EstimateOfX
            LowerFX = fx
            FactorForNewUpperBoundX = 2
        Else

            ' Reached only when fx and C are unordered, that is when C is NaN, since equal values
            ' already returned above.
            Return Double.NaN
        End If

        If HaveFoundUpperBound Then

            EstimateOfX = EstimateOfX * FactorForNewLowerBoundX
            fx = ForFunction(EstimateOfX)

            ' If halving made f larger, f falls as x grows, so the factor flips to 2 and x jumps
            ' from half to twice the original estimate in one step (0.5 × 2 × 2 = 2).
            If fx > UpperFX Then

                FactorForNewLowerBoundX = 1 / FactorForNewLowerBoundX
                EstimateOfX = EstimateOfX * FactorForNewLowerBoundX * FactorForNewLowerBoundX
                fx = ForFunction(EstimateOfX)
            End If

            ' Walks x by the factor while f stays above C, keeping the last point above C as the
            ' upper bound; more than 20 steps without crossing gives NaN.
            Do While fx > C

                Counter = Counter + 1
                If Counter > 20 Then
                    Return Double.NaN
                End If

                ClosestUpperX = EstimateOfX
                UpperFX = fx
                EstimateOfX = EstimateOfX * FactorForNewLowerBoundX
                fx = ForFunction(EstimateOfX)
            Loop

            ClosestLowerX = EstimateOfX
            LowerFX = fx

        Else

            EstimateOfX = EstimateOfX * FactorForNewUpperBoundX
            fx = ForFunction(EstimateOfX)

            If fx < LowerFX Then

                FactorForNewUpperBoundX = 1 / FactorForNewUpperBoundX

                EstimateOfX = EstimateOfX * FactorForNewUpperBoundX * FactorForNewUpperBoundX
                fx = ForFunction(EstimateOfX)
            End If

            ' Mirror of the loop above. Example f(x) = x, C = 10, estimate 1: doubling gives 2, 4,
            ' 8, 16, so the bracket becomes [8, 16].
            Do While fx < C

                Counter = Counter + 1
                If Counter > 20 Then
                    Return Double.NaN
                End If

                ClosestLowerX = EstimateOfX
                LowerFX = fx
                EstimateOfX *= FactorForNewUpperBoundX
                fx = ForFunction(EstimateOfX)
            Loop

            ClosestUpperX = EstimateOfX
            UpperFX = fx
        End If

        ' Scaling by 0.5 or 2 can leave the lower x above the upper x, for example when f
        ' decreases or x is negative, so the pair is ordered before calling the bounded search,
        ' which rejects unordered bounds.
        If ClosestLowerX < ClosestUpperX Then
            Return FindXsuchThatfxEqualsC_Secant(ForFunction, C, ClosestLowerX, ClosestUpperX)
        Else
            Return FindXsuchThatfxEqualsC_Secant(ForFunction, C, ClosestUpperX, ClosestLowerX)
        End If

    End Function

    ''' <summary>
    ''' False-position search for f(x) = C on an ordered bracket whose end values straddle C;
    ''' returns NaN when the bounds are not ordered, when they do not straddle C, or after more than
    ''' 100 steps.
    ''' </summary>
    Friend Function FindXsuchThatfxEqualsC_Secant(ForFunction As XtoYfunction, C As Double, LowerBoundOnX As Double, UpperBoundOnX As Double, Optional Tolerance As Double = 0.0000000001) As Double

        If LowerBoundOnX >= UpperBoundOnX Then
            Return Double.NaN
        End If

        Dim CurrentLowerX As Double = LowerBoundOnX
        Dim CurrentUpperX As Double = UpperBoundOnX
        Dim NewX As Double

        Dim LowerFX As Double = ForFunction(CurrentLowerX)
        Dim UpperFX As Double = ForFunction(CurrentUpperX)
        ' Either direction of f is accepted, because IsBracketOfC tests both orders of the end
        ' values.
        If Not IsBracketOfC(LowerFX, UpperFX, C) Then
            Return Double.NaN
        End If

        If IsWithinFractionalTolerance(LowerFX, C, Tolerance) Then
            Return CurrentLowerX
        ElseIf IsWithinFractionalTolerance(UpperFX, C, Tolerance) Then
            Return CurrentUpperX
        End If

        Dim Counter As Integer

        ' Stops when the two ends agree to the fractional tolerance and returns their midpoint,
        ' unless a trial value hits C first.
        Do Until IsWithinFractionalTolerance(CurrentLowerX, CurrentUpperX, Tolerance)
            Counter += 1

            ' Point where the chord through (xL, fL) and (xU, fU) reaches C, i.e. xL + (C − fL)(xU
            ' − xL)/(fU − fL). Example f = x², C = 2 on [1, 2]: (1·4 − 2·1 + 2·1)/3 = 4/3.
            NewX = (CurrentLowerX * UpperFX - CurrentUpperX * LowerFX + C * (CurrentUpperX - CurrentLowerX)) / (UpperFX - LowerFX)
            ' The trial point is kept in the middle 80% of the bracket, so every step removes at
            ' least a tenth of it; plain false position can otherwise move only one end for many
            ' steps on a curved function.
            If NewX < CurrentLowerX + 0.1 * (CurrentUpperX - CurrentLowerX) Then
                NewX = CurrentLowerX + 0.1 * (CurrentUpperX - CurrentLowerX)
            ElseIf NewX > CurrentUpperX - 0.1 * (CurrentUpperX - CurrentLowerX) Then
                NewX = CurrentUpperX - 0.1 * (CurrentUpperX - CurrentLowerX)
            End If

            Dim fx As Double = ForFunction(NewX)
            If IsWithinFractionalTolerance(fx, C, Tolerance) Then
                Return NewX
            End If
            ' The end is replaced so that C stays between the two stored values. In the example
            ' f(4/3) ≈ 1.78 is below 2, so 4/3 becomes the lower end and the next chord gives 1.4.
            If IsBracketOfC(LowerFX, fx, C) Then
                CurrentUpperX = NewX
                UpperFX = fx
            Else
                CurrentLowerX = NewX
                LowerFX = fx
            End If

            If Counter > 100 Then
                Return Double.NaN
            End If
        Loop

        Return (CurrentUpperX + CurrentLowerX) * 0.5

    End Function

    ''' <summary>
    ''' True when C lies between y0 and y1 in either order, ends included, so a value exactly at C
    ''' counts; And binds tighter than Or here, and any NaN makes the result False.
    ''' </summary>
    Friend Function IsBracketOfC(y0 As Double, y1 As Double, C As Double) As Boolean
        If y0 <= C And y1 >= C Or y0 >= C And y1 <= C Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Atomic add to a shared Double without a lock: read the total, compute the sum, and store it
    ''' only if the total has not changed meanwhile, otherwise retry with the fresh value. The
    ''' argument must be a field or array element, because VB passes a property ByRef through a
    ''' temporary copy.
    ''' </summary>
    Public Sub IncrementDouble_ThreadSafe(ByRef TotalValue As Double, addend As Double)

        Dim oldValue As Double
        Dim newValue As Double

        Do
            oldValue = TotalValue
            newValue = oldValue + addend
            ' NaN is rejected because NaN never equals itself, so the loop condition would stay
            ' true and the retry loop would never end.
            If Double.IsNaN(TotalValue) Or Double.IsNaN(oldValue) Then
                Throw New FutureException("IncrementDouble_ThreadSafe has undefined (Double.NaN) values. ")
            End If

        Loop While oldValue <> Interlocked.CompareExchange(TotalValue, newValue, oldValue)

    End Sub

    ''' <summary>
    ''' Needs at least one element. The loop keeps ArrayToSearch(LowerBound) &lt; target ≤
    ''' ArrayToSearch(UpperBound) and returns LowerBound once the two are adjacent. Example with
    ''' three ascending dates and the middle one as target: a strict search narrows UpperBound to 1
    ''' and returns 0; a non-strict one returns 1 at the first midpoint.
    ''' </summary>
    Public Function FindIndexLessThanOrEqualToDateToLocateInOrderedArray(ArrayToSearch() As Date,
                 ByVal DateToLocate As Date, StrictlyLessThan As Boolean) As Integer
        'this function will find index of first array point less than or equal to DateToLocate. If StrictlyLessThan, then it is strictly less than, unless DateToLocate< ArrayToSeach[0].
        'If DateToLocate is >= the last point in the array, then the Upper Bound of the array is returned (unlike VBs arrays, which return one less than
        ' being requested if the last value is requested exactly).

        'array is assumed to be ORDERED LOW to HIGH
        Dim LowerBound As Integer
        Dim UpperBound As Integer
        Dim AveBound As Integer
        LowerBound = 0
        UpperBound = ArrayToSearch.GetUpperBound(0)
        ' The end cases are settled first, so the loop can rely on the target lying strictly above
        ' the first element and no higher than the last.
        If DateToLocate < ArrayToSearch(0) Then
            Return -1
        ElseIf DateToLocate = ArrayToSearch(0) Then
            If StrictlyLessThan Then
                Return -1
            Else
                Return 0
            End If
        ElseIf DateToLocate > ArrayToSearch(UpperBound) Then
            Return UpperBound
        ElseIf DateToLocate = ArrayToSearch(UpperBound) Then
            If StrictlyLessThan = True Then
                'go on to find index of second highest
            Else
                Return UpperBound
            End If
        End If

        ' With duplicates a non-strict search returns whichever equal index a midpoint hits first,
        ' e.g. 2 for the value 2 in {1, 2, 2, 2, 3}; a strict search returns the last index before
        ' all of them, here 0.
        While UpperBound > LowerBound + 1
            ' "/" gives a Double that is rounded half to even on conversion, e.g. (0 + 3)/2 = 1.5
            ' → 2 and (0 + 5)/2 = 2.5 → 2; with the bounds at least two apart the midpoint always
            ' falls strictly between them, so each pass shrinks the range.
            AveBound = (UpperBound + LowerBound) / 2
            If ArrayToSearch(AveBound) > DateToLocate Then
                UpperBound = AveBound
            ElseIf ArrayToSearch(AveBound) = DateToLocate Then
                If StrictlyLessThan Then
                    UpperBound = AveBound
                Else
                    Return AveBound
                End If
            Else
                LowerBound = AveBound
            End If
        End While

        Return LowerBound
    End Function

    ''' <summary>
    ''' Same search as the Date overload, over Doubles. For two or more elements a NaN target fails
    ''' every comparison, skips the end cases, moves LowerBound up on every pass and returns the
    ''' next-to-last index.
    ''' </summary>
    Public Function FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(ArrayToSearch() As Double, ByVal DoubleToLocate As Double, StrictlyLessThan As Boolean) As Integer
        'this function will find index of first array point less than or equal to DoubleToLocate. If StrictlyLessThan, then it is strictly less than, unless DoubleToLocate< ArrayToSeach[0].
        'If DoubleToLocate is >= the last point in the array, then the Upper Bound of the array is returned (unlike VBs arrays, which return one less than
        ' being requested if the last value is requested exactly).

        'array is assumed to be ORDERED LOW to HIGH

        Dim LowerBound As Integer
        Dim UpperBound As Integer
        Dim AveBound As Integer
        LowerBound = 0
        UpperBound = ArrayToSearch.GetUpperBound(0)
        If DoubleToLocate < ArrayToSearch(0) Then
            Return -1
        ElseIf DoubleToLocate = ArrayToSearch(0) Then
            If StrictlyLessThan Then
                Return -1
            Else
                Return 0
            End If
        ElseIf DoubleToLocate > ArrayToSearch(UpperBound) Then
            Return UpperBound
        ElseIf DoubleToLocate = ArrayToSearch(UpperBound) Then
            If StrictlyLessThan = True Then
                'go on to find index of second highest
            Else
                Return UpperBound
            End If
        End If

        While UpperBound > LowerBound + 1
            AveBound = (UpperBound + LowerBound) / 2
            If ArrayToSearch(AveBound) > DoubleToLocate Then
                UpperBound = AveBound
            ElseIf ArrayToSearch(AveBound) = DoubleToLocate Then
                If StrictlyLessThan Then
                    UpperBound = AveBound
                Else
                    Return AveBound
                End If
            Else
                LowerBound = AveBound
            End If
        End While

        Return LowerBound
    End Function

    ''' <summary>
    ''' Straight-line value at x, written as a weighted mean of y1 and y2 and extrapolating outside
    ''' [x1, x2]. Example: x = 1.5 between (1, 10) and (2, 20) gives (0.5·20 + 0.5·10)/1 = 15. Equal
    ''' x1 and x2 divide by zero.
    ''' </summary>
    Public Function LinearInterpBetweenTwoPoints(x As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double

        Return ((x - x1) * y2 + (x2 - x) * y1) / (x2 - x1)

    End Function

    ''' <summary>
    ''' x() must be ascending with y() at least as long. Outside the x range the end y value is
    ''' returned, or NaN when LimitToBoundaries is set; an xVal equal to the last x returns the last
    ''' y either way.
    ''' </summary>
    Public Function LinearInterpOnArrays(xVal As Double, x() As Double, y() As Double, Optional LimitToBoundaries As Boolean = False) As Double
        'estimate the value of y at xVal given that the function is y as a function of x

        'if xVal greater than all values in x() then return y for last point
        Dim UBoundForArray As Integer
        Dim IndexForRange As Integer

        If xVal < x(0) Then

            If LimitToBoundaries Then
                Return Double.NaN
            Else
                Return y(0)
            End If
        End If

        UBoundForArray = x.GetUpperBound(0)
        If xVal >= x(UBoundForArray) Then
            If xVal > x(UBoundForArray) And LimitToBoundaries Then
                Return Double.NaN
            Else
                Return y(UBoundForArray)
            End If
        End If

        ' xVal is now at least x(0) and below the last x, so the index found is at most UBound − 1
        ' and index + 1 is valid. Example: x = {0, 10, 20}, y = {0, 100, 400}, xVal = 15 gives
        ' index 1 and 100 + 0.5·300 = 250.
        IndexForRange = FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(x, xVal, False)

        Return LinearInterpBetweenTwoPoints(xVal, x(IndexForRange), y(IndexForRange), x(IndexForRange + 1), y(IndexForRange + 1))

    End Function

    ''' <summary>
    ''' Like IsWithinTolerance but two NaNs count as equal; a NaN on only one side gives False,
    ''' since every comparison in IsWithinTolerance fails for NaN.
    ''' </summary>
    Public Function IsWithinToleranceOrBothNaN(X1 As Double, X2 As Double, Optional Tolerance As Double = 0.000001) As Boolean

        If Double.IsNaN(X1) Then
            If Double.IsNaN(X2) Then
                Return True
            Else
                Return False
            End If

        Else
            Return IsWithinTolerance(X1, X2, Tolerance)
        End If

    End Function

    ''' <summary>
    ''' Passes on exact equality, a relative test or an absolute test with the same Tolerance. The
    ''' relative difference is |X2 − X1|/(|X1| + |X2|), half the difference from the mean: 1000 and
    ''' 1000.0005 give 2.5e-7 and pass. Small values pass on the absolute test: 1e-8 and 2e-8 differ
    ''' by 1e-8 &lt; 1e-6 although their ratio is 1/3.
    ''' </summary>
    Public Function IsWithinTolerance(X1 As Double, X2 As Double, Optional Tolerance As Double = 0.000001) As Boolean

        If X1 = X2 OrElse System.Math.Abs((X2 - X1) / (System.Math.Abs(X1) + System.Math.Abs(X2))) < Tolerance OrElse System.Math.Abs(X2 - X1) < Tolerance Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Relative test only, used by the root finders. Equal values, including two zeros,
    ''' short-circuit before a 0/0 division; against exactly zero any nonzero value gives a ratio of
    ''' 1, so only an exact match passes.
    ''' </summary>
    Public Function IsWithinFractionalTolerance(X1 As Double, X2 As Double, Optional Tolerance As Double = 0.000001) As Boolean
        Return X1 = X2 OrElse Math.Abs((X2 - X1) / (Math.Abs(X1) + Math.Abs(X2))) < Tolerance
    End Function

    ''' <summary>
    ''' Difference relative to the mean magnitude, ranging from 0 to 2: 1 and 3 give 2·2/4 = 1, and
    ''' any two values of opposite sign give 2. Two zeros are handled first to avoid 0/0.
    ''' </summary>
    Public Function FractionalDifference(X1 As Double, X2 As Double) As Double
        If X1 = 0.0 And X2 = 0.0 Then
            Return 0.0
        Else
            Return 2 * Math.Abs(X2 - X1) / (Math.Abs(X1) + Math.Abs(X2))
        End If
    End Function

    Public Function IsInfinityOrNaN(NumberToCheck As Double) As Boolean
        If Double.IsInfinity(NumberToCheck) Or Double.IsNaN(NumberToCheck) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Midnight values drop the time part. In a custom format ':' is replaced by the current
    ''' culture's time separator, while 'T' and '-' are copied as literals.
    ''' </summary>
    Public Function DateAsIso8601String(ByVal DateToFormat As Date) As String
        'Returns a string, in ISO 8601 format, that facilitates sorting of text files
        If DateToFormat.TimeOfDay.TotalSeconds = 0 Then
            Return DateToFormat.ToString("yyyy-MM-dd")
        Else
            Return DateToFormat.ToString("yyyy-MM-ddTHH:mm:ss.fff")
        End If
    End Function

    ''' <summary>
    ''' Increments a trailing number or appends _1: "Well" gives "Well_1", "Well_9" gives "Well_10",
    ''' and "Well007" gives "Well8" since CInt drops the leading zeros. An all-digit name such as
    ''' "42" becomes "43"; a trailing number beyond Integer range makes CInt throw.
    ''' </summary>
    Public Function NameIncrementedByOne(ByVal oldName As String) As String
        If oldName = "" Then Return "_1"

        Dim len0 As Integer
        Dim charPosition As Integer
        Len0 = Len(oldName)
        charPosition = Len0
        ' Scans back from the end over digits, leaving charPosition at the length of the non-digit
        ' prefix.
        Do While charPosition > 0 AndAlso Char.IsDigit(oldName, charPosition - 1)
            charPosition -= 1
        Loop

        If charPosition = Len0 Then '[name doesn't end in a number, so just add '_1']
            Return oldName + "_1"
        Else
            Dim prefix = If(charPosition > 0, oldName.Substring(0, charPosition), "")
            Dim suffix = CInt(oldName.Substring(charPosition))
            Return prefix + CStr(suffix + 1)
        End If
    End Function

    ''' <summary>
    ''' "A" gives "A_Copy-1" and "A_Copy-3" gives "A_Copy-4". Only a trailing number directly after
    ''' "_Copy-" is incremented, so "Report_2" becomes "Report_2_Copy-1".
    ''' </summary>
    Public Function NameWithCopySuffix(ByVal oldName As String) As String


        If oldName = "" Then
            Return "Copy-1"
        Else
            Dim charPosition = Len(oldName)
            Do While charPosition > 0 AndAlso Char.IsDigit(oldName, charPosition - 1)
                charPosition -= 1
            Loop
            ' The six characters just before the trailing digits are compared with "_Copy-"; a
            ' name too short to hold them gets an empty test string.
            Dim startPositionForCopy = charPosition - 6
            Dim testSuffix As String
            If startPositionForCopy >= 0 Then
                testSuffix = oldName.Substring(startPositionForCopy, 6)
            Else
                testSuffix = ""
            End If

            If testSuffix = "_Copy-" Then

                Dim copyNumber = CInt(oldName.Substring(charPosition))
                Dim prefix = oldName.Substring(0, charPosition)
                Return prefix + CStr(copyNumber + 1)
            Else
                Return oldName + "_Copy-1"
            End If
        End If
    End Function

    ''' <summary>
    ''' Converts a cell or field value to Double. Blank text, a lone "." and DBNull (whose ToString
    ''' is empty) give 0, Dates become OLE Automation serial numbers, and text that IsNumeric
    ''' rejects has its separators rewritten before CDbl. Expression must not be Nothing because
    ''' ToString is called first.
    ''' </summary>
    Public Function ftCDbl(Expression As Object) As Double

        Dim OutputDate As Date

        Dim strExpression As String = Expression.ToString
        If Trim(strExpression) = "" OrElse Trim(strExpression) = "." Then
            Return 0
        End If

        If Expression.GetType Is GetType(Date) Then
            OutputDate = Expression
            Return OutputDate.ToOADate
        Else
            If Not IsNumeric(Expression) Then

                Expression = ConvertFromGlobalDecimalSeparatorInString(strExpression)
            End If
            Return CDbl(Expression)
        End If

    End Function


    ''' <summary>
    ''' Rewrites a number written with '.' as decimal point into the current culture's form. With
    ''' ',' as the culture's separator, "1,234.5" loses its ',' group marks and becomes "1234,5".
    ''' Under a '.' culture the text is returned unchanged.
    ''' </summary>
    Public Function ConvertFromGlobalDecimalSeparatorInString(NumberAsString As String) As String

        Dim StandardGlobalDecSep As String = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If StandardGlobalDecSep = "." Then
            Return NumberAsString
        End If
        ' Marks equal to the culture's decimal separator are removed first; otherwise the second
        ' Replace would leave two decimal marks in the text.
        NumberAsString = NumberAsString.Replace(StandardGlobalDecSep, "")
        Return NumberAsString.Replace(".", StandardGlobalDecSep)

    End Function

    ''' <summary>
    ''' CDbl result with infinities and NaN replaced by NullValue, e.g. the Double 1/0 gives 0 by
    ''' default. Values CDbl cannot convert still throw.
    ''' </summary>
    Public Function CDbl_Bounded(Expression As Object, Optional NullValue As Double = 0) As Double

        CDbl_Bounded = CDbl(Expression)
        If Double.IsInfinity(CDbl_Bounded) Or Double.IsNaN(CDbl_Bounded) Then
            CDbl_Bounded = NullValue
        End If

    End Function

    ''' <summary>
    ''' Clamps into [LowerBound, UpperBound], swapping the bounds if given reversed: (5, 10, 0)
    ''' gives 5 and (12, 0, 10) gives 10.
    ''' </summary>
    Public Function ApplyLowerAndUpperBounds(NumberToBound As Double, LowerBound As Double, UpperBound As Double) As Double

        If LowerBound > UpperBound Then
            Dim temp As Double = UpperBound
            UpperBound = LowerBound
            LowerBound = temp
        End If

        If NumberToBound > UpperBound Then
            NumberToBound = UpperBound
        End If
        If NumberToBound < LowerBound Then
            NumberToBound = LowerBound
        End If
        ' NaN fails both comparisons above and reaches here unchanged; it becomes the midpoint,
        ' e.g. 5 for bounds 0 and 10.
        If Double.IsNaN(NumberToBound) Then
            NumberToBound = 0.5 * (LowerBound + UpperBound)
        End If

        Return CDbl(NumberToBound)

    End Function

    ''' <summary>
    ''' Keeps the time of day: the 15th at 14:30 gives the 1st at 14:30.
    ''' </summary>
    Public Function BeginningOfMonth(ADate As Date) As Date
        Return ADate.AddDays(-ADate.Day + 1)
    End Function

    ''' <summary>
    ''' Starts from day 1, so AddMonths never has to clamp a day past the end of a shorter month.
    ''' </summary>
    Public Function BeginningOfNextMonth(ADate As Date) As Date
        Return BeginningOfMonth(ADate).AddMonths(1)
    End Function

    ''' <summary>
    ''' Whole months come from calendar month counts, less one when the finish day of month is
    ''' earlier than the start day; the remainder is the days past BaseDate over the length of the
    ''' month starting there. Example in a non-leap year, 31 Jan to 15 Mar: 2 − 1 = 1 whole month,
    ''' BaseDate is 28 Feb because AddMonths clamps, that month lasts 28 days and 15 days remain,
    ''' giving about 1.536.
    ''' </summary>
    Public Function TotalMonthsBetweenTwoDateTimes(StartDateTime As Date, FinishDateTime As Date) As Double
        'BaseDate will be found iteratively, but it will start with a limit 1 month after 
        'the end of the month containing StartDateTime.
        Dim BaseDate As Date
        Dim StartIntegerMonthCount As Integer = 12 * StartDateTime.Year + StartDateTime.Month
        Dim FinishIntegerMonthCount As Integer = 12 * FinishDateTime.Year + FinishDateTime.Month
        Dim IntegerMonthDifference As Integer
        ' Only day numbers are compared, not times, so finishing on the same day at an earlier
        ' time leaves DaysLeft slightly negative and the total just under a whole number.
        If StartDateTime.Day <= FinishDateTime.Day Then
            IntegerMonthDifference = FinishIntegerMonthCount - StartIntegerMonthCount
        Else
            IntegerMonthDifference = FinishIntegerMonthCount - StartIntegerMonthCount - 1
        End If
        BaseDate = StartDateTime.AddMonths(IntegerMonthDifference)

        Dim TotalDaysInMonth As Double = (BaseDate.AddMonths(1) - BaseDate).TotalDays
        Dim DaysLeft As Double = (FinishDateTime - BaseDate).TotalDays

        Return IntegerMonthDifference + DaysLeft / TotalDaysInMonth

    End Function

    ''' <summary>
    ''' True only for an exception with no inner exception whose type is exactly
    ''' ApplicationException or DeclineCurveParameterClashException (subclasses do not count), that
    ''' is or derives from the invalid-data exception type, or that was raised through VB's
    ''' Err.Raise, detected by its stack trace. ErrorsFromGUI shows these as information and logs
    ''' them as invalid input.
    ''' </summary>
    Friend Function IsRoutineWarningException(ExceptionToCheck As Exception) As Boolean
        Dim tmpVal As Boolean = False

        If ExceptionToCheck IsNot Nothing AndAlso ExceptionToCheck.InnerException Is Nothing Then
            Dim exceptionType As Type = ExceptionToCheck.[GetType]()

            If exceptionType Is GetType(ApplicationException) OrElse exceptionType Is GetType(DeclineCurveParameterClashException) OrElse
                GetType(FUTUREInvalidDataException).IsAssignableFrom(exceptionType) OrElse (ExceptionToCheck.StackTrace IsNot Nothing AndAlso ExceptionToCheck.StackTrace.Contains("Microsoft.VisualBasic.ErrObject.Raise")) Then
                tmpVal = True
            End If
        End If

        Return tmpVal

    End Function

    ''' <summary>
    ''' Central handler for errors caught in UI code: builds a description from Err and the optional
    ''' exception, optionally shows a throttled message box, records a LogEntry classed as bug,
    ''' invalid input, solver problem or input error, and resets the cursor. The outer Catch
    ''' discards any failure inside, so reporting an error never raises a new one.
    ''' </summary>
    Public Sub ErrorsFromGUI(Optional ShowMessageBoxWithError As Boolean = True, Optional ex As Exception = Nothing, Optional AdditionalMessage As String = "", Optional EntityConcerned As EntityInModel = Nothing)

        Dim ErrDescription As String
        Dim ErrNumber As Integer

        Dim ErrSource As String
        Dim StackTrace As String
        Dim CurrentException As Exception

        Dim SpecialInvalidInputOrDataError As Boolean = False
        Dim IsRoutineWarning As Boolean = False
        Dim IsSolverNumericalProblem As Boolean = False

        Try
            ' VB fills Err both in On Error handlers and on entering a Catch block, so this is
            ' normally the current exception's message even when ex is passed.
            ErrDescription = Trim(Err.Description)

            If ex IsNot Nothing Then
                ' A null-reference failure gets a generic text and is logged with the bug entry
                ' type, and no further classification is tried for it.
                Dim bugException = TypeOf (ex) Is NullReferenceException
                If bugException Then
                    ErrDescription = "FUTURES is unexpectedly missing some information ('Object reference not set to an instance of an object'). " & PleaseContactEvvezoMessage
                    SpecialInvalidInputOrDataError = True

                ElseIf IsRoutineWarningException(ex) Then
                    IsRoutineWarning = True
                ElseIf TypeOf (ex) Is LinearSolverNumericalException Then
                    IsSolverNumericalProblem = True
                End If


                ' Messages of the whole inner-exception chain are appended, each after a blank
                ' line, while the stack trace is kept only for the outer exception.
                CurrentException = ex.InnerException
                Do Until CurrentException Is Nothing
                    ErrDescription &= Environment.NewLine & Environment.NewLine & CurrentException.Message
                    CurrentException = CurrentException.InnerException
                Loop
                StackTrace = "StackTrace: " & ex.StackTrace
            End If

            ErrSource = Err.Source
            ErrNumber = Err.Number

            'allow the Future Application to end in the case where the main form is in the process of closing
            If fMainForm Is Nothing OrElse fMainForm.IsClosing Then
                End
            End If

            ' Catches the same null-reference text when only Err carries it, i.e. when no
            ' exception object was passed.
            If ErrDescription = "Object reference not set to an instance of an object." Then
                ErrDescription = "FUTURES has encountered an error ('" & ErrDescription & "'). " &
                    PleaseContactEvvezoMessage

                SpecialInvalidInputOrDataError = True
            End If

            ' An empty description is replaced by a generic text that names Err.Source when there
            ' is one.
            If Len(ErrDescription) = 0 Then
                If Len(ErrSource) = 0 Then
                    ErrDescription = "FUTURES encountered an unknown problem with an external library. " & PleaseContactEvvezoMessage
                Else
                    ErrDescription = "FUTURES encountered a problem in  " & ErrSource & ". " &
                        PleaseContactEvvezoMessage
                End If
            End If
            If AdditionalMessage <> "" Then
                ErrDescription &= " " & Environment.NewLine & Environment.NewLine & AdditionalMessage
            End If

            If ShowMessageBoxWithError Then
                'Use EvvezoTaskDialog.EvvezoMsgBox to display error msgBox
                If (Now - m_TimesOfLastThreeErrorsWithMsgBox(0)).TotalSeconds > 10 Then
                    ' Routine warnings get an information box without the stack trace; everything
                    ' else shows the stack trace as well.
                    If IsRoutineWarning Then
                        EvvezoTaskDialog.EvvezoMsgBox(ErrDescription, MsgBoxStyle.Information, "Invalid input")
                    Else
                        EvvezoTaskDialog.EvvezoMsgBox(ErrDescription & Environment.NewLine & Environment.NewLine & StackTrace, MsgBoxStyle.Exclamation, "Error encountered")
                    End If
                End If
                ' The shift runs whether or not a box was shown, so suppressed errors keep the
                ' 10-second window closed during a burst.
                For i = 0 To 1
                    m_TimesOfLastThreeErrorsWithMsgBox(i) = m_TimesOfLastThreeErrorsWithMsgBox(i + 1)
                Next
                m_TimesOfLastThreeErrorsWithMsgBox(2) = Now
            Else
                FutureApp.ErrorEncounteredAndReportedOnlyToLog = True
            End If

            ' The entry type follows a fixed precedence: bug, then routine warning, then solver
            ' numerical problem, else input error; the text prefix matches the type.
            Dim msgLogItem As New LogEntry

            msgLogItem.AboutEntity = EntityConcerned

            If SpecialInvalidInputOrDataError Then
                msgLogItem.EntryType = LogEntry.EntryTypes.Bug
                msgLogItem.TextOfEntry = "***BUG*** "
            ElseIf IsRoutineWarning Then
                msgLogItem.EntryType = LogEntry.EntryTypes.Invalid_Input
                msgLogItem.TextOfEntry = "Invalid input - "
            ElseIf IsSolverNumericalProblem Then
                msgLogItem.EntryType = LogEntry.EntryTypes.Calculation_Warning
                msgLogItem.TextOfEntry = "Solver numerical problem - "
            Else
                msgLogItem.EntryType = LogEntry.EntryTypes.Input_Error
                msgLogItem.TextOfEntry = "ERROR - "
            End If
            ' Without an exception the entry records Err.Source and Err.Number; with one it
            ' records the stack trace instead.
            If ex Is Nothing Then
                msgLogItem.TextOfEntry &= "Description - " & ErrDescription & "; Source - " & ErrSource & "; Number - " & ErrNumber
            Else
                msgLogItem.TextOfEntry &= "Description - " & ErrDescription & " "c & Environment.NewLine & StackTrace
            End If
            msgLogItem.WriteAndClear()
            msgLogItem = Nothing
            ' Resetting here means a wait cursor set by the failed operation does not stay on.
            Utilities.SetMicePointers(Cursors.Default)

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Each argument goes through ftCDbl, so blanks count as 0 and numeric text and Dates are
    ''' accepted; NaN items never win a comparison and are skipped. Double.MinValue is the start
    ''' value, so no arguments, or only NaN ones, give NaN. Example: Max(3, "7", "") gives 7.
    ''' </summary>
    Public Function Max(ByVal ParamArray Numbers() As Object) As Double

        Dim MaxNumber As Double = Double.MinValue
        For i = 0 To UBound(Numbers)
            If MaxNumber < Utilities.ftCDbl(Numbers(i)) Then
                MaxNumber = Utilities.ftCDbl(Numbers(i))
            End If
        Next
        If MaxNumber > Double.MinValue Then
            Return MaxNumber
        Else
            Return Double.NaN
        End If


    End Function

    ''' <summary>
    ''' Mirror image of Max with Double.MaxValue as start value: Min(3, "7", "") gives 0 because the
    ''' blank counts as 0.
    ''' </summary>
    Public Function Min(ByVal ParamArray Numbers() As Object) As Double

        Dim MinNumber As Double = Double.MaxValue
        For i = 0 To UBound(Numbers)
            If MinNumber > Utilities.ftCDbl(Numbers(i)) Then
                MinNumber = Utilities.ftCDbl(Numbers(i))
            End If
        Next
        If MinNumber < Double.MaxValue Then
            Return MinNumber
        Else
            Return Double.NaN
        End If

    End Function

    ''' <summary>
    ''' Same as Max for a Double array without conversion; an empty array has UBound −1, skips the
    ''' loop and gives NaN.
    ''' </summary>
    Public Function MaxInArray(ByVal Numbers() As Double) As Double

        Dim MaxNumber As Double = Double.MinValue
        For i = 0 To UBound(Numbers)
            If MaxNumber < Numbers(i) Then
                MaxNumber = Numbers(i)
            End If
        Next
        If MaxNumber > Double.MinValue Then
            Return MaxNumber
        Else
            Return Double.NaN
        End If


    End Function

    'Begin code for writing to log 
    Public Sub WriteToLog(Message As String, Optional AlsoWriteStatusBar As Boolean = False, Optional AboutRun As Model = Nothing, Optional EntryType As LogEntry.EntryTypes = LogEntry.EntryTypes.Information)

        ' Does nothing before FutureApp exists; write failures go to ErrorsFromWritingToLog, which
        ' shows a box instead of attempting another log write.
        Try
            If FutureApp Is Nothing Then Exit Sub
            Dim msgLogItem As New LogEntry

            msgLogItem.TextOfEntry = Message
            msgLogItem.AlsoWriteStatusBar = AlsoWriteStatusBar
            msgLogItem.AboutRun = AboutRun
            msgLogItem.EntryType = EntryType
            msgLogItem.WriteAndClear()

        Catch ex As Exception
            ErrorsFromWritingToLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows at most one box per two minutes with the message chain and stack trace; failures in
    ''' between are dropped, and the empty Catch keeps this last-resort handler from throwing.
    ''' </summary>
    Private Sub ErrorsFromWritingToLog(ex As Exception)

        Try

            If (Now - m_TimeOfLastMsgBoxForErrorInWritingToLog).TotalMinutes > 2 Then
                m_TimeOfLastMsgBoxForErrorInWritingToLog = Now
                Dim StackTrace As String
                Dim CurrentException As Exception
                StackTrace = ex.Message
                CurrentException = ex.InnerException
                Do Until CurrentException Is Nothing
                    StackTrace &= Environment.NewLine & Environment.NewLine & CurrentException.Message
                    CurrentException = CurrentException.InnerException
                Loop
                StackTrace &= Environment.NewLine & Environment.NewLine & "StackTrace: " & ex.StackTrace

                EvvezoTaskDialog.EvvezoMsgBox(StackTrace, MsgBoxStyle.Exclamation, "Error encountered")

            End If
        Catch

        End Try

    End Sub

    Public Sub SetToDefaultCursor()

        SetMicePointers(Cursors.Default)

    End Sub

    Public Sub SetToWaitCursor()

        SetMicePointers(Cursors.WaitCursor)

    End Sub

    ''' <summary>
    ''' Applies the cursor to every open form, but only on the thread that owns the main form:
    ''' elsewhere it returns without marshalling, so the call has no effect. On Error Resume Next
    ''' carries on past any form that fails to take the cursor.
    ''' </summary>
    Public Sub SetMicePointers(ByRef IconCode As Cursor)

        On Error Resume Next
        If Module1.fMainForm Is Nothing Then Exit Sub
        If Module1.fMainForm.InvokeRequired Then
            Exit Sub
        End If

        For Each frm As Form In My.Application.OpenForms
            If Not frm.InvokeRequired Then
                frm.Cursor = IconCode
            End If
        Next

    End Sub

    ''' <summary>
    ''' Multiplier scales the parsed value, e.g. "2.5" with Multiplier 1000 gives 2500; text
    ''' IsNumeric rejects gives DefaultValue, NaN unless given.
    ''' </summary>
    Public Function TextToNumericVar(TextString As String, Optional ByRef Multiplier As Double = 1, Optional DefaultValue As Double = Double.NaN) As Double

        If IsNumeric(TextString) Then
            Return Multiplier * ftCDbl(TextString)
        Else
            Return DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Booleans pass through; numbers are True unless CInt rounds them to 0, and CInt rounds half
    ''' to even, so 0.4 and 0.5 give False while 1.5 gives True. DBNull and other values give
    ''' DefaultValue; Nothing throws at GetType.
    ''' </summary>
    Public Function RemoveDBNullsFromBoolean(DBBoolean As Object, Optional DefaultValue As Boolean = False) As Boolean

        If DBBoolean.GetType Is GetType(Boolean) Then
            Return DBBoolean
        ElseIf IsNumeric(DBBoolean) Then
            If CInt(DBBoolean) = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Numeric text is accepted as well as numbers and converted implicitly to Double; anything
    ''' else, DBNull included, gives DefaultValue.
    ''' </summary>
    Friend Function RemoveNonNumericFromDouble(Number As Object, Optional DefaultValue As Double = 0.0) As Double

        If IsNumeric(Number) Then
            Return Number
        Else
            Return DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Non-null values go through ftCDbl, so blank text gives 0 rather than DefaultValue.
    ''' </summary>
    Public Function RemoveDBNulls(DBnumber As Object, Optional ByRef DefaultValue As Double = 0) As Double

        If IsDBNull(DBnumber) Then
            Return DefaultValue
        Else
            Return ftCDbl(DBnumber)
        End If

    End Function

    ''' <summary>
    ''' Anything other than DBNull must already be a Byte array, or the implicit conversion throws.
    ''' </summary>
    Public Function RemoveDBNullsFromDbBLOB(DbBLOB As Object) As Byte()

        If IsDBNull(DbBLOB) Then
            Return Nothing
        Else
            Return DbBLOB
        End If

    End Function

    ''' <summary>
    ''' Uses IsNumeric, so DBNull and non-numeric text both give DefaultValue; conversion rounds
    ''' half to even, e.g. 2.5 gives 2, and values beyond Integer range throw.
    ''' </summary>
    Public Function RemoveDBNullsFromInteger(DBnumber As Object, Optional ByRef DefaultValue As Integer = 0) As Integer

        If IsNumeric(DBnumber) Then
            Return DBnumber
        Else
            Return DefaultValue
        End If

    End Function

    ''' <summary>
    ''' A DateTime passes through; anything else is read as an OLE Automation serial number.
    ''' Nothing, and any value that cannot become a Double or lies outside the OLE date range,
    ''' DBNull included, give DefaultValue.
    ''' </summary>
    Public Function ConvertOADateToDate(OADateValue As Object, Optional DefaultValue As DateTime = #1/1/1900#) As DateTime

        If OADateValue Is Nothing Then
            Return DefaultValue
        End If

        Dim ValType As Type = OADateValue.GetType()

        If ValType Is GetType(DateTime) Then
            Return DirectCast(OADateValue, DateTime)
        Else
            Try
                Return Date.FromOADate(Convert.ToDouble(OADateValue))
            Catch ex As Exception
                Return DefaultValue
            End Try
        End If

    End Function

    ''' <summary>
    ''' Text is parsed with the invariant culture, month before day, and throws if it is not a date;
    ''' DBNull and other types give DefaultValue, and Nothing throws at GetType.
    ''' </summary>
    Public Function RemoveDBNullsFromDate(DBDate As Object, Optional DefaultValue As Date = #1/1/1900#) As Date

        Dim ValType As Type = DBDate.GetType()

        If ValType Is GetType(Date) Then
            Return DBDate
        ElseIf ValType Is GetType(String) Then
            Return Date.Parse(DBDate.ToString(), CultureInfo.InvariantCulture)
        Else
            Return DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Packs each Double into 8 bytes in BitConverter order, e.g. 3 values into 24 bytes,
    ''' optionally Deflate-compressed; ConvertByteArrayToDoubleArray reverses it. An empty array
    ''' gives an empty byte array.
    ''' </summary>
    Public Function ConvertDoubleArrayToByteArray(DoubleArray() As Double, Optional ApplyCompression As Boolean = False) As Byte()
        If DoubleArray Is Nothing Then Return Nothing

        Dim NumberOfDoubles As Integer = DoubleArray.GetLength(0)
        Dim ByteArray(0 To NumberOfDoubles * 8 - 1) As Byte
        Dim CurrentDoubleAsBytes() As Byte
        Dim n As Integer = 0

        For i = 0 To NumberOfDoubles - 1

            ' NaN is stored as 0.0, so NaN values do not survive a round trip.
            If Double.IsNaN(DoubleArray(i)) Then
                CurrentDoubleAsBytes = BitConverter.GetBytes(0.0)
            Else
                CurrentDoubleAsBytes = BitConverter.GetBytes(DoubleArray(i))
            End If

            For j = 0 To 7
                ByteArray(n) = CurrentDoubleAsBytes(j)
                n += 1
            Next

        Next

        If ApplyCompression Then
            Return Compress(ByteArray)
        Else
            Return ByteArray
        End If

    End Function

    ''' <summary>
    ''' Raw Deflate with no header. The inner Using must close before ToArray, because disposing the
    ''' DeflateStream writes the final block; MemoryStream.ToArray still works after the stream is
    ''' closed.
    ''' </summary>
    Public Function Compress(ByteArray() As Byte) As Byte()

        Using ms = New MemoryStream()
            Using ds = New DeflateStream(ms, CompressionLevel.Optimal)
                ds.Write(ByteArray, 0, ByteArray.Count)
            End Using
            Return ms.ToArray()
        End Using

    End Function

    ''' <summary>
    ''' Expects raw Deflate data as made by Compress; other input makes the stream throw.
    ''' </summary>
    Public Function Decompress(ByteArray() As Byte) As Byte()

        Using ms = New MemoryStream()
            Using compressed = New MemoryStream(ByteArray)
                Using ds = New DeflateStream(compressed, CompressionMode.Decompress)
                    ds.CopyTo(ms)
                    Return ms.ToArray()
                End Using
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Uses Date.ToBinary, which keeps the DateTimeKind with the ticks; there is no compression
    ''' option, and ConvertByteArrayToDateArray reverses it.
    ''' </summary>
    Public Function ConvertDateArrayToByteArray(DateArray() As Date) As Byte()

        If DateArray Is Nothing Then Return Nothing

        Dim NumberOfDates As Integer = DateArray.GetLength(0)
        Dim ByteArray(0 To NumberOfDates * 8 - 1) As Byte
        Dim CurrentDoubleAsBytes() As Byte
        Dim n As Integer = 0

        For i = 0 To NumberOfDates - 1

            CurrentDoubleAsBytes = BitConverter.GetBytes(DateArray(i).ToBinary)

            For j = 0 To 7
                ByteArray(n) = CurrentDoubleAsBytes(j)
                n += 1
            Next

        Next

        Return ByteArray

    End Function

    ''' <summary>
    ''' Never returns Nothing: a missing byte array gives an empty list.
    ''' </summary>
    Friend Function ConvertByteArrayToListOfDoubles(ByteArray() As Byte, Optional IsCompressedByteArray As Boolean = False) As List(Of Double)

        Dim ListOfDoubles As New List(Of Double)

        Dim DoubleArrayNullable() As Double = ConvertByteArrayToDoubleArray(ByteArray, IsCompressedByteArray)
        If DoubleArrayNullable IsNot Nothing Then
            ListOfDoubles.AddRange(DoubleArrayNullable)
        End If

        Return ListOfDoubles

    End Function

    ''' <summary>
    ''' For Nothing input returns Nothing, or a zero-filled array when UBoundForReturnForNothing ≥ 0
    ''' (4 gives five zeros). Trailing bytes past a multiple of 8 are ignored by the integer
    ''' division, and an empty input gives an empty array.
    ''' </summary>
    Public Function ConvertByteArrayToDoubleArray(ByteArray() As Byte, IsCompressedByteArray As Boolean,
                                                  Optional UBoundForReturnForNothing As Integer = -1) As Double()

        If ByteArray Is Nothing Then
            If UBoundForReturnForNothing < 0 Then
                Return Nothing
            Else
                Return New Double(UBoundForReturnForNothing) {}
            End If
        End If

        Dim UncompressedTotalByteArray() As Byte
        If IsCompressedByteArray Then
            UncompressedTotalByteArray = Decompress(ByteArray)
        Else
            UncompressedTotalByteArray = ByteArray
        End If

        Dim NumberOfDoubles As Integer = UncompressedTotalByteArray.GetLength(0) \ 8
        Dim DoubleArray(0 To NumberOfDoubles - 1) As Double
        ' The function result is set to the array before it is filled; it is the same array
        ' object, so the filled values are what the caller receives.
        ConvertByteArrayToDoubleArray = DoubleArray
        Dim n As Integer = 0

        For i = 0 To NumberOfDoubles - 1
            DoubleArray(i) = BitConverter.ToDouble(UncompressedTotalByteArray, n)
            n = n + 8
        Next

    End Function

    ''' <summary>
    ''' Inverse of ConvertDateArrayToByteArray; there is no decompression here, unlike the Double
    ''' version.
    ''' </summary>
    Public Function ConvertByteArrayToDateArray(ByteArray() As Byte) As Date()

        If ByteArray Is Nothing Then Return Nothing

        Dim NumberOfDates As Integer = ByteArray.GetLength(0) \ 8
        Dim DateArray(0 To NumberOfDates - 1) As Date
        Dim n As Integer = 0

        For i = 0 To NumberOfDates - 1
            DateArray(i) = Date.FromBinary(BitConverter.ToInt64(ByteArray, n))
            n = n + 8
        Next

        Return DateArray

    End Function

    Public Function RemoveDBNullsFromHTMLColorString(DBstring As Object, DefaultValue As System.Drawing.Color) As System.Drawing.Color

        If IsDBNull(DBstring) Then
            Return DefaultValue
        Else
            Return DiagramUtilities.TryGetColor(CStr(DBstring), DefaultValue)
        End If

    End Function

    Public Function RemoveDBNullsFromString(DBstring As Object, Optional DefaultValue As String = "") As String

        If IsDBNull(DBstring) Then
            Return DefaultValue
        Else
            Return DBstring.ToString()
        End If

    End Function

    ''' <summary>
    ''' A missing id becomes a fresh random GUID string, so each call for the same null field
    ''' returns a different value.
    ''' </summary>
    Friend Function RemoveDBNullsFromIdString(DBstring As Object) As String

        If IsDBNull(DBstring) Then
            Return Guid.NewGuid.ToString
        Else
            Return DBstring
        End If

    End Function

    ''' <summary>
    ''' Zero-based last row: 65,536 rows in the .xls format, 1,048,576 in every other format.
    ''' </summary>
    Public Function MaxExcelRowIndex(ForWorkBook As IWorkbook) As Integer

        Select Case ForWorkBook.FileFormat
        Case FileFormat.Excel8 'Excel 2003
            Return 65536 - 1
        Case Else 'Excel 2007+
            Return 1048576 - 1
        End Select

    End Function

    ''' <summary>
    ''' Zero-based last column: 256 columns in .xls, 16,384 otherwise.
    ''' </summary>
    Public Function MaxExcelColumnIndex(ForWorkBook As IWorkbook) As Integer

        Select Case ForWorkBook.FileFormat
        Case FileFormat.Excel8 'Excel 2003
            Return 256 - 1
        Case Else 'Excel 2007+
            Return 16384 - 1
        End Select

    End Function

    ''' <summary>
    ''' Loop bounds come from the range's row and column counts, so after the offsets are added the
    ''' array must be at least that large. With Transpose the array's first index is read as the
    ''' range column.
    ''' </summary>
    Public Sub FillRangeWithArray(ByRef xRange As IRange, Transpose As Boolean, xArray(,) As Object, Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0)
        'using RowOffSet and Column Offset allows a conventionally setup array to be used to fill a transposed Range etc.
        Dim nDimRows As Integer = xRange.RowCount
        Dim nDimColumns As Integer = xRange.ColumnCount
        Dim RowCounter As Integer
        Dim ColCounter As Integer


        If Transpose Then
            For ColCounter = 0 To nDimColumns - 1
                For RowCounter = 0 To nDimRows - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(ColCounter + ColumnOffset, RowCounter + RowOffset)
                Next
            Next
        Else
            For RowCounter = 0 To nDimRows - 1
                For ColCounter = 0 To nDimColumns - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(RowCounter + ColumnOffset, ColCounter + RowOffset)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads dates from the first column of a multi-row range, or from the first row of a
    ''' single-row range, resizing xArray to match.
    ''' </summary>
    Public Sub FillArrayWithRange_1DimDates(ByRef xArray() As Date, xRange As IRange)

        Dim nDimRows As Integer = xRange.RowCount
        Dim nDimColumns As Integer = xRange.ColumnCount
        Dim RowCounter As Integer
        Dim ColCounter As Integer
        Dim NDimInCalcs As Integer
        Dim HorizConsidered As Boolean

        If nDimRows > 1 Then
            HorizConsidered = True
            NDimInCalcs = nDimRows - 1
        Else
            HorizConsidered = False
            NDimInCalcs = nDimColumns - 1

        End If

        ReDim xArray(0 To NDimInCalcs)

        For i = 0 To NDimInCalcs
            If HorizConsidered Then
                RowCounter = i
            Else
                ColCounter = i
            End If

            ' Numeric cells, and cells whose number format contains "mm" compared ignoring case,
            ' are converted from serial numbers through the workbook, which applies its own date
            ' system; other cells are assigned as they are, relying on implicit conversion.
            If InStr(xRange(RowCounter, ColCounter).NumberFormat, "mm", CompareMethod.Text) = 0 And xRange(RowCounter, ColCounter).ValueType <> SpreadsheetGear.ValueType.Number Then
                xArray(i) = xRange(RowCounter, ColCounter).Value
            Else
                xArray(i) = DirectCast(xRange.Worksheet, ISheet).Workbook.NumberToDateTime(xRange(RowCounter, ColCounter).Value)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes only when the range is one column (Transpose) or one row (otherwise); any other shape
    ''' writes nothing. The counter that is not looped stays 0, pinning the other index.
    ''' </summary>
    Public Sub FillRangeWithArray_1_DimDates(ByRef xRange As IRange, Transpose As Boolean, xArray() As Date)
        Dim nDimRows As Integer = xRange.RowCount
        Dim nDimColumns As Integer = xRange.ColumnCount
        Dim RowCounter As Integer
        Dim ColCounter As Integer

        If Transpose Then
            If nDimColumns = 1 Then
                For RowCounter = 0 To nDimRows - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(RowCounter)
                Next
            End If
        Else
            If nDimRows = 1 Then
                For ColCounter = 0 To nDimColumns - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(ColCounter)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loop bounds come from the array here, not the range. With Transpose xArray(r, c) goes to
    ''' cell (r, c); without it the array's first index is taken as the column, so xArray(c, r) goes
    ''' to cell (r, c).
    ''' </summary>
    Public Sub FillRangeWithArray_2_DimDouble(ByRef xRange As IRange, Transpose As Boolean, xArray(,) As Double)
        Dim RowCounter As Integer
        Dim ColCounter As Integer

        If Transpose Then
            For RowCounter = 0 To xArray.GetUpperBound(0)
                For ColCounter = 0 To xArray.GetUpperBound(1)
                    xRange(RowCounter, ColCounter).Value() = xArray(RowCounter, ColCounter)
                Next
            Next
        Else
            For ColCounter = 0 To xArray.GetUpperBound(0)
                For RowCounter = 0 To xArray.GetUpperBound(1)
                    xRange(RowCounter, ColCounter).Value() = xArray(ColCounter, RowCounter)
                Next
            Next
        End If

    End Sub


    ''' <summary>
    ''' Same as the Date version for Doubles: one-column or one-row ranges only, otherwise nothing
    ''' is written.
    ''' </summary>
    Public Sub FillRangeWithArray_1_DimDouble(ByRef xRange As IRange, Transpose As Boolean, xArray() As Double)
        Dim nDimRows As Integer = xRange.RowCount
        Dim nDimColumns As Integer = xRange.ColumnCount
        Dim RowCounter As Integer
        Dim ColCounter As Integer

        If Transpose Then
            If nDimColumns = 1 Then
                For RowCounter = 0 To nDimRows - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(RowCounter)
                Next
            End If
        Else
            If nDimRows = 1 Then
                For ColCounter = 0 To nDimColumns - 1
                    xRange(RowCounter, ColCounter).Value() = xArray(ColCounter)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the whole array down the first column or across the first row, starting Offset cells
    ''' in; loop bounds come from the array, not the range.
    ''' </summary>
    Public Sub FillRangeWithArray_1_DimObject(ByRef xRange As IRange, FillColumn As Boolean, xArray() As Object, Optional Offset As Integer = 0)

        If FillColumn Then

            For i = 0 To xArray.GetUpperBound(0)
                xRange(i + Offset, 0).Value() = xArray(i)
            Next i
        Else
            For i = 0 To xArray.GetUpperBound(0)
                xRange(0, i + Offset).Value() = xArray(i)
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Saves in place; if that throws for any reason, saves a copy beside the file instead:
    ''' "Book.xlsx" becomes "Copy of Book.xlsx", then "Copy(1) of Book.xlsx", "Copy(2) of Book.xlsx"
    ''' while those names are taken. A failure of SaveAs itself propagates; otherwise the book is
    ''' closed afterwards when CloseBook is set, whichever save succeeded.
    ''' </summary>
    Public Sub BackgroundSaveExcelWorkbookSGG(xlWorkbook As IWorkbook, Optional CloseBook As Boolean = True, Optional DisplayMessageOnCompletion As Boolean = True)

        Dim filepath As String
        Dim originalFilename As String
        Dim newFilename As String
        Dim i As Integer

        Try

            xlWorkbook.Save()
            If DisplayMessageOnCompletion Then
                EvvezoTaskDialog.EvvezoMsgBox("Data successfully written to '" & xlWorkbook.FullName & "'", MsgBoxStyle.Information, "Evvezo FUTURES")
            End If
        Catch e As Exception
            'Probably tried to save open file           
            With My.Computer.FileSystem.GetFileInfo(xlWorkbook.FullName)
                filepath = .DirectoryName
                originalFilename = .Name
            End With
            newFilename = "Copy of " & originalFilename

            Do While My.Computer.FileSystem.FileExists(filepath & "\" & newFilename)
                i += 1
                newFilename = "Copy(" & i.ToString & ") of " & originalFilename
            Loop
            xlWorkbook.SaveAs(filepath & "\" & newFilename, xlWorkbook.FileFormat)
            EvvezoTaskDialog.EvvezoMsgBox("Because of sharing violation, the file has been saved as '" & newFilename & "'", MsgBoxStyle.Information, "Evvezo FUTURES")
        End Try

        If CloseBook Then
            xlWorkbook.Close()
        End If

    End Sub


    Public Function ShowOpenRunDialog(RunLongNameTextBox As TextBox,
                                        dbAddress As String, recentFolderType As FUTUREDatabase.RecentFolderTypes,
                                      dbItemFilter As EvvezoBrowser.TypesToOpen, Optional ShowBackupFolder As Boolean = False) As DialogResult
        ' Err.Raise leaves ErrObject.Raise in the stack trace, so IsRoutineWarningException treats
        ' this error as routine.
        If String.IsNullOrWhiteSpace(dbAddress) Then
            Err.Raise(7000, "ShowOpenRunDialog", "Database address must be specified")
        End If

        Dim OpenRunDialog As OpenRunExplorer
        ' Creates the dialog on first use; otherwise reconfigures the cached instance with the new
        ' database, folder type and filter.
        If m_OpenRunDialog Is Nothing Then
            m_OpenRunDialog = New OpenRunExplorer(dbAddress, recentFolderType, dbItemFilter, ShowBackupFolder)
        Else
            m_OpenRunDialog.ApplyInitialSettings(dbAddress, recentFolderType, dbItemFilter, ShowBackupFolder)
        End If
        OpenRunDialog = m_OpenRunDialog

        With OpenRunDialog


            .OpenRunEvvezoBrowser.SortListView(-1, SortOrder.Descending)
            .ShowDialog(fMainForm)


            Dim dbRunMRU As DatabaseItem
            If .OpenRunEvvezoBrowser.SelectedDatabaseItem IsNot Nothing Then _
                dbRunMRU = .OpenRunEvvezoBrowser.SelectedDatabaseItem.GetCurrentDbItemWithMyLongName

            ' The text box is written only when the dialog was not cancelled and an item was
            ' selected; it gets the folder path, a backslash and the item name.
            If Not .DialogResult = DialogResult.Cancel And dbRunMRU IsNot Nothing Then
                RunLongNameTextBox.Text = .OpenRunEvvezoBrowser.FolderPath + "\" + dbRunMRU.Name
            End If

            Dim thisDialogResult = .DialogResult
            ' Cancel closes and drops the cached dialog so the next call starts fresh; any other
            ' result only hides it, keeping its state for reuse.
            If thisDialogResult = DialogResult.Cancel Then
                m_OpenRunDialog.Close()
                m_OpenRunDialog = Nothing
            Else
                m_OpenRunDialog.Hide()
            End If


            Return thisDialogResult
        End With

    End Function

    ''' <summary>
    ''' Clears the list, then adds the keys of the run's EntitiesWithProfiles; a Nothing run leaves
    ''' it empty.
    ''' </summary>
    Public Sub FillEntityNameComboBox(DbRun As DatabaseRun, NameBoxItems As ComboBox.ObjectCollection)

        If NameBoxItems.Count > 0 Then
            NameBoxItems.Clear()
        End If

        If DbRun IsNot Nothing Then
            NameBoxItems.AddRange(DbRun.EntitiesWithProfiles.Keys.ToArray)
        End If

    End Sub

    ''' <summary>
    ''' Same as FillEntityNameComboBox, for the item list of a grid combo box cell.
    ''' </summary>
    Public Sub FillEntityNameComboBoxCell(DbRun As DatabaseRun, CellObjectCollection As DataGridViewComboBoxCell.ObjectCollection)

        If CellObjectCollection.Count > 0 Then
            CellObjectCollection.Clear()
        End If

        If DbRun IsNot Nothing Then
            CellObjectCollection.AddRange(DbRun.EntitiesWithProfiles.Keys.ToArray)
        End If

    End Sub


    ''' <summary>
    ''' Hue in degrees (0 to 360) of a known color name; an unknown name yields a color whose hue is
    ''' 0, the same as red.
    ''' </summary>
    Public Function ColorRank(ByVal colorName As String) As Single
        Return System.Drawing.Color.FromName(colorName).GetHue
    End Function


    ''' <summary>
    ''' Resolves the database by address and the run by long name, then fills as the other overload;
    ''' an unknown database leaves the list empty after clearing.
    ''' </summary>
    Public Sub FillEntityNameComboBox(DatabaseAddress As String, NameBoxItems As ComboBox.ObjectCollection, RunLongName As String)

        If NameBoxItems.Count > 0 Then
            NameBoxItems.Clear()
        End If

        Dim DBOfRun As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseAddress)
        If DBOfRun IsNot Nothing Then
            FillEntityNameComboBox(DBOfRun.DatabaseRunFromLongName(RunLongName), NameBoxItems)
        End If

    End Sub

    ''' <summary>
    ''' The list starts with a blank entry, then one LongName per row of PipelineTables. The first
    ''' DatabasePipeline only supplies the field list for the query; each row gets its own instance.
    ''' </summary>
    Public Sub FillPipelineNameComboBox(DB As FUTUREDatabase, NameBoxItems As IList)
        Dim DbLine As DatabasePipeline
        NameBoxItems.Clear()
        NameBoxItems.Add("")

        DbLine = New DatabasePipeline(DB)

        Dim RS As FutureRecordSet
        Dim sql As String
        sql = "SELECT " & DbLine.SqlFieldsForReadPropertiesFromDatabase & " FROM PipelineTables"
        RS = DB.OpenReadOnlyRecordSet(sql)

        Do Until RS.EOF
            DbLine = New DatabasePipeline(DB)
            DbLine.ReadPropertiesFromRecordSet(RS)
            NameBoxItems.Add(DbLine.LongName)

            RS.MoveNext()
        Loop

    End Sub

    ''' <summary>
    ''' Returns the file in the current user's application-data folder if it exists; otherwise
    ''' searches the files directly inside every folder under that folder's parent and returns the
    ''' most recently written match, or Nothing when there is none.
    ''' </summary>
    Friend Function GetCurrentOrPreviousFileInUserApplicationDataDirectory(FileName As String) As String

        Dim CurrentFolder As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        Dim CurrentFileAddress As String = My.Computer.FileSystem.CombinePath(CurrentFolder, FileName)
        If My.Computer.FileSystem.FileExists(CurrentFileAddress) Then Return CurrentFileAddress

        Dim parentDirectory As String = IO.Directory.GetParent(CurrentFolder).FullName
        Dim FoldersInParentDirectory As IEnumerable(Of DirectoryInfo) = New IO.DirectoryInfo(parentDirectory).EnumerateDirectories

        Dim ModificationDate = Date.MinValue

        For Each xDirectoryInfo As IO.DirectoryInfo In FoldersInParentDirectory
            For Each xFileInfo As IO.FileInfo In xDirectoryInfo.EnumerateFiles
                ' UTC write times are compared, so daylight-saving changes between writes do not
                ' alter which file is newest; ModificationDate starts at Date.MinValue so the
                ' first match is always taken.
                If xFileInfo.Name = FileName And xFileInfo.LastWriteTimeUtc > ModificationDate Then
                    GetCurrentOrPreviousFileInUserApplicationDataDirectory = xFileInfo.FullName
                    ModificationDate = xFileInfo.LastWriteTimeUtc
                End If
            Next
        Next


    End Function


    ''' <summary>
    ''' "C:\a\b.txt" gives "C:\a", and "/data/a/b.txt" gives "/data/a". A path with neither a
    ''' backslash nor a slash passes -1 to Left, which throws.
    ''' </summary>
    Public Function Directory(ByRef FileAddress As String) As String
        Dim i As Integer

        ' Uses whichever separator comes last, so "C:\a/b\c.txt" gives "C:\a/b".
        i = Math.Max(InStrRev(FileAddress, "\"), InStrRev(FileAddress, "/"))

        Directory = Left(FileAddress, i - 1)

    End Function

    ''' <summary>
    ''' Returns Address unchanged if no file exists there; otherwise changes the character before
    ''' the last '.' until the path is free. "out.txt" becomes "out_1.txt", then "out_2.txt";
    ''' "out_9.txt" becomes "out_10.txt" and then "out_11.txt", since only the last digit is read
    ''' each time.
    ''' </summary>
    Public Function GiveUnusedFileAddress(ByRef Address As String) As String

        Dim trialAddress As String
        trialAddress = Address
        Dim digitPosition As Integer
        Dim nString As String
        Dim prefixText As String
        Do While File.Exists(trialAddress)
            ' digitPosition is the 1-based index of the character before the last '.', and
            ' prefixText holds the extension including the dot; with no dot, or a dot in first
            ' place, the last character of the path is used and nothing follows it.
            digitPosition = InStrRev(trialAddress, ".") - 1
            If digitPosition > 0 Then
                prefixText = Right(trialAddress, Len(trialAddress) - digitPosition)
            Else
                prefixText = ""
                digitPosition = Len(trialAddress)
            End If


            nString = Mid(trialAddress, digitPosition, 1)


            If IsNumeric(nString) Then
                trialAddress = Left(trialAddress, digitPosition - 1) & CInt(nString) + 1 & prefixText
            Else
                trialAddress = Left(trialAddress, digitPosition) & "_1" & prefixText
            End If
        Loop

        GiveUnusedFileAddress = trialAddress

    End Function


    ''' <summary>
    ''' Keeps the scroll bar in step with a frame moved by setting a negative Top. User scrolling
    ''' reaches at most Maximum − LargeChange + 1, so that is the clamp: with Maximum 100 and
    ''' LargeChange 20, Top −90 gives 81, Top −30 gives 30, and a Top above Minimum gives Minimum.
    ''' </summary>
    Public Sub SetScrolls(ByRef frame As PictureBox, ByRef scr As VScrollBar)

        If frame.Top < -(scr.Maximum - scr.LargeChange + 1) Then
            scr.Value = scr.Maximum - scr.LargeChange + 1
        ElseIf frame.Top > scr.Minimum Then
            scr.Value = scr.Minimum
        Else
            scr.Value = -frame.Top
        End If

    End Sub

    ''' <summary>
    ''' Cuts at the first NUL, as in padded fixed-length buffers: "abc" followed by NULs gives
    ''' "abc".
    ''' </summary>
    Public Function TrimFixedLengthString(ByRef StringToTrim As String) As String
        Dim SubStringLength As Integer
        SubStringLength = InStr(StringToTrim, Chr(0)) - 1
        If SubStringLength < 1 Then 'occurs if chr(0) not found or if found in first place
            TrimFixedLengthString = StringToTrim
        Else
            TrimFixedLengthString = Left(StringToTrim, SubStringLength)
        End If
    End Function

    ''' <summary>
    ''' Lists wells of every reservoir in the model that are available for this work sequence,
    ''' always keeping currentSelection even if it would be excluded.
    ''' </summary>
    Public Sub FillWellComboBox(xComboBox As ComboBox, currentSelection As String, currentWorkSeqProps As WorkSequenceProperties)
        xComboBox.Items.Clear()

        Dim WellIsInSelection As Boolean
        For Each xRes As Reservoir In currentWorkSeqProps.ModelEntity.ParentModel.Reservoirs
            For Each xWell As Well In xRes.WellSegments

                Dim xWellProps As WellProperties = xWell.EntityInSpecifiedScenario(currentWorkSeqProps.ParentScenario)

                ' Excluded: wells with implementation work already assigned, wells with historical
                ' production at run start, and wells whose status is AncestorDisabled or lower in
                ' the NodeStates order.
                If xWellProps.ImplementationWork IsNot Nothing Or xWell.HistoricalProductionExistsAtRunStart Or xWellProps.Status <= NodeStates.AncestorDisabled Then
                    WellIsInSelection = False
                Else
                    WellIsInSelection = True
                End If

                If xWell.Name = currentSelection Then WellIsInSelection = True

                If WellIsInSelection Then
                    xComboBox.Items.Add(xWell.Name)
                End If
            Next

        Next


    End Sub

    ''' <summary>
    ''' Planned changes without implementation work in this scenario, plus currentSelection whatever
    ''' its state.
    ''' </summary>
    Public Sub FillPlannedChangeComboBox(xComboBox As ComboBox, currentSelection As String, currentWorkSequenceProps As WorkSequenceProperties)
        xComboBox.Items.Clear()

        Dim PlannedChangeIsInSelection As Boolean
        For Each xPC As PlannedChange In currentWorkSequenceProps.ParentScenario.ParentModel.PlannedChanges

            Dim xPCProps As PlannedChangeProperties = xPC.EntityInSpecifiedScenario(currentWorkSequenceProps.ParentScenario)

            PlannedChangeIsInSelection = False

            If xPCProps.ImplementationWork Is Nothing Then PlannedChangeIsInSelection = True

            If xPC.Name = currentSelection Then PlannedChangeIsInSelection = True

            If PlannedChangeIsInSelection Then
                xComboBox.Items.Add(xPC.Name)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A blank item always comes first. Sorting applies only above 15 projects, and the blank item
    ''' still sorts first. With no projects the box is disabled and the label says so; BeginUpdate
    ''' and EndUpdate stop repainting while the list is rebuilt.
    ''' </summary>
    Friend Sub FillProjectComboBox(ProjectsComboBox As ComboBox, ProjectLabel As Label, ForModel As Model)
        Dim NumberOfProjects As Integer

        ProjectsComboBox.BeginUpdate()

        ProjectsComboBox.Items.Clear()

        NumberOfProjects = ForModel.Projects.Count

        ProjectsComboBox.Items.Add("")
        If NumberOfProjects > 0 Then
            ProjectsComboBox.Enabled = True
            If NumberOfProjects > 15 Then
                ProjectsComboBox.Sorted = True
            Else
                ProjectsComboBox.Sorted = False
            End If

            ProjectsComboBox.Items.AddRange(ForModel.Projects.Select(Function(xProj As Project) xProj.Name).ToArray)

            ProjectLabel.Text = "Project"
        Else
            ProjectsComboBox.Enabled = False
            ProjectLabel.Text = "Project (none)"
        End If

        ProjectsComboBox.EndUpdate()

    End Sub


    ''' <summary>
    ''' Same pattern for project groups, except the box and label are hidden rather than disabled
    ''' when the model does not show project-group overriding controls.
    ''' </summary>
    Friend Sub FillProjectGroupComboBox(ProjectGroupComboBox As ComboBox, ProjectGroupLabel As Label, ForModel As Model)

        ProjectGroupComboBox.BeginUpdate()

        ProjectGroupComboBox.Items.Clear()

        ProjectGroupComboBox.Items.Add("")
        If ForModel.ShowProjectGroupOverridingControlsToUser Then
            ProjectGroupComboBox.Visible = True


            If ForModel.ProjectGroups.Count > 15 Then
                ProjectGroupComboBox.Sorted = True
            Else
                ProjectGroupComboBox.Sorted = False
            End If

            ProjectGroupComboBox.Items.AddRange(ForModel.ProjectGroups.Select(Function(xProjGrp As ProjectGroup) xProjGrp.Name).ToArray)

            ProjectGroupLabel.Visible = True
        Else
            ProjectGroupComboBox.Visible = False
            ProjectGroupLabel.Visible = False
        End If

        ProjectGroupComboBox.EndUpdate()

    End Sub


    ''' <summary>
    ''' Curbs without implementation work in this scenario, plus currentSelection whatever its
    ''' state.
    ''' </summary>
    Public Sub FillCurbComboBox(xComboBox As ComboBox, currentSelection As String, currentWorkSequenceProps As WorkSequenceProperties)
        xComboBox.Items.Clear()

        Dim CurbIsInSelection As Boolean
        For Each xCurb As Curb In currentWorkSequenceProps.ParentScenario.ParentModel.Curbs

            Dim xCurbProps As CurbProperties = xCurb.EntityInSpecifiedScenario(currentWorkSequenceProps.ParentScenario)

            CurbIsInSelection = False

            If xCurbProps.ImplementationWork Is Nothing Then CurbIsInSelection = True

            If xCurb.Name = currentSelection Then CurbIsInSelection = True

            If CurbIsInSelection Then
                xComboBox.Items.Add(xCurb.Name)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Throws ApplicationException when no database is found at dbAddress; the run is looked up by
    ''' long name.
    ''' </summary>
    Public Function GetDBRun(dbAddress As String, runLongName As String) As DatabaseRun

        Dim fdb As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(dbAddress)
        If fdb Is Nothing Then
            Throw New ApplicationException("'Problems encountered opening database file '" & dbAddress & "'.")
        End If
        Return fdb.DatabaseRunFromLongName(runLongName, True)

    End Function

    ''' <summary>
    ''' Maps a path on a mapped drive letter to its UNC form using the drive's RemotePath value
    ''' under the current user's Network key. Example: "Z:\data\f.txt" with RemotePath
    ''' "\\server\share" gives "\\server\share\data\f.txt". Paths already starting with "\\" and
    ''' unmapped drives are returned unchanged.
    ''' </summary>
    Public Function UNCPath(ByVal path As String) As String
        If path.StartsWith("\\") Then
            Return path
        End If

        Dim drive As Char = path.Chars(0)

        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Network\\" & drive)

        If regKey IsNot Nothing Then
            UNCPath = regKey.GetValue("RemotePath").ToString() + path.Remove(0, 2).ToString()


            If String.IsNullOrWhiteSpace(UNCPath) Then
                UNCPath = path
            End If
        Else
            UNCPath = path
        End If

    End Function

    ''' <summary>
    ''' GetTempFileName creates an empty .tmp file. With useSameExtension that file is deleted and
    ''' the returned name gets the source's extension instead, keeping the same base name. The copy
    ''' overwrites any existing file, and the wait cursor shown meanwhile is restored only when the
    ''' main form exists.
    ''' </summary>
    Public Function CreateTempCopyOfFile(sourceFileName As String, useSameExtension As Boolean) As String

        If Not My.Computer.FileSystem.FileExists(sourceFileName) Then Throw New ApplicationException("File Not Found")

        Dim SavedCursor As Cursor
        If fMainForm IsNot Nothing Then
            SavedCursor = fMainForm.Cursor
            SetMicePointers(Cursors.WaitCursor)
        End If

        CreateTempCopyOfFile = IO.Path.GetTempFileName

        If useSameExtension Then
            With My.Computer.FileSystem
                If .FileExists(CreateTempCopyOfFile) Then
                    .DeleteFile(CreateTempCopyOfFile)
                End If
            End With
            Dim OriginalExtension As String = IO.Path.GetExtension(sourceFileName)
            CreateTempCopyOfFile = IO.Path.ChangeExtension(CreateTempCopyOfFile, OriginalExtension)
        End If

        My.Computer.FileSystem.CopyFile(sourceFileName, CreateTempCopyOfFile, True)

        If fMainForm IsNot Nothing Then _
            SetMicePointers(SavedCursor)

    End Function

    ''' <summary>
    ''' The extension decides the SpreadsheetGear format, ignoring case; anything unlisted is
    ''' treated as the .xls format.
    ''' </summary>
    Public Function SpreadsheetGearFileFormatFromFileName(FileName As String) As FileFormat

        Select Case My.Computer.FileSystem.GetFileInfo(FileName).Extension.ToLower
        Case ".xlsx"
            Return FileFormat.OpenXMLWorkbook
        Case ".xlsm"
            Return FileFormat.OpenXMLWorkbookMacroEnabled
        Case ".xls"
            Return FileFormat.Excel8
        Case ".csv"
            Return FileFormat.CSV
        Case ".txt"
            Return FileFormat.UnicodeText
        Case Else
            'and possibly others
            Return FileFormat.Excel8
        End Select

    End Function


    ''' <summary>
    ''' Tries to open the file for reading. Any IOException counts as open, and that includes
    ''' FileNotFoundException and DirectoryNotFoundException, so a missing file also gives True;
    ''' other exceptions such as UnauthorizedAccessException are rethrown. The stream is closed in
    ''' Finally either way.
    ''' </summary>
    Public Function IsFileOpen(fileToCheck As String) As Boolean

        Dim FT As FileStream
        Try
            FT = File.OpenRead(fileToCheck)
            Return False
        Catch ex As IOException
            Return True
        Catch ex As Exception
            Throw
        Finally
            If FT IsNot Nothing Then
                FT.Close()
                FT = Nothing
            End If
        End Try

    End Function

    Public Function IsOnNetworkDrive(FileAddress As String) As Boolean
        Dim NetworkDrive As Boolean = False

        Try

            If My.Computer.FileSystem.GetDriveInfo(FileAddress).DriveType = IO.DriveType.Network Then
                NetworkDrive = True
            End If
        Catch ex As ArgumentException
            ' UNC paths make the drive lookup throw ArgumentException, and that case is treated as
            ' a network location too.
            NetworkDrive = True
        End Try

        Return NetworkDrive

    End Function


    ''' <summary>
    ''' Serializes the set as XML in UTF-16, overwriting the file; GetSetOfStringsFromFile reads it
    ''' back with the same encoding.
    ''' </summary>
    Friend Sub WriteSetOfStringsToFile(SetOfStrings As HashSet(Of String), FileAddress As String)

        Dim xSerializer = New System.Xml.Serialization.XmlSerializer(GetType(HashSet(Of String)))
        Using writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileAddress, False, Text.Encoding.Unicode)
            xSerializer.Serialize(writer, SetOfStrings)
        End Using

    End Sub

    ''' <summary>
    ''' Reads a file written by WriteSetOfStringsToFile; the deserialized object is returned as a
    ''' HashSet(Of String).
    ''' </summary>
    Friend Function GetSetOfStringsFromFile(FileAddress As String) As HashSet(Of String)

        Dim xSerializer = New System.Xml.Serialization.XmlSerializer(GetType(HashSet(Of String)))
        Using reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileAddress, Text.Encoding.Unicode)
            GetSetOfStringsFromFile = xSerializer.Deserialize(reader)
        End Using

    End Function

    ''' <summary>
    ''' Month number plus the fraction of the month elapsed, time of day included: the 16th of April
    ''' at midnight gives 4 + 15/30 = 4.5.
    ''' </summary>
    Public Function MonthWithFraction(forDate As Date) As Double

        Dim ForYear As Integer
        Dim i As Integer
        Dim FirstDayOfMonth As Date
        Dim ElapsedDaysForMonth As Double 'days
        Dim TotalDaysInMonth As Double 'days

        ForYear = forDate.Year
        i = forDate.Month

        FirstDayOfMonth = DateSerial(ForYear, i, 1)
        ElapsedDaysForMonth = (forDate - FirstDayOfMonth).TotalDays
        TotalDaysInMonth = DateTime.DaysInMonth(ForYear, i)
        MonthWithFraction = i + ElapsedDaysForMonth / TotalDaysInMonth

    End Function

    ''' <summary>
    ''' Year plus elapsed twelfths: the 16th of April at midnight gives Year + 3.5/12, about Year +
    ''' 0.292.
    ''' </summary>
    Public Function YearWithFraction(forDate As Date) As Double

        YearWithFraction = forDate.Year + (MonthWithFraction(forDate) - 1.0#) / 12.0#

    End Function

    ''' <summary>
    ''' Inverse of MonthWithFraction: 4.5 gives the 1st of April plus 30 × 0.5 days, the 16th at
    ''' midnight. Whole months give the 1st, and values outside [1, 13) throw. elapsedDaysForMonth
    ''' holds the month's total length.
    ''' </summary>
    Public Function DateFromYearAndMonthWithFraction(Year As Integer, Month As Double) As Date

        If Month < 1.0# Or Month >= 13.0# Then
            Throw New ApplicationException("For consistency with integer numbers of months, Month must be between 1.0 and 12.999...")
        ElseIf Month = Int(Month) Then
            Return DateSerial(Year, Month, 1)
        Else
            Dim startOfMonth = DateSerial(Year, Int(Month), 1)
            Dim elapsedDaysForMonth = DateTime.DaysInMonth(Year, Int(Month))
            Dim fractionOfMonth As Double = Month - Int(Month)
            Return startOfMonth.AddDays(elapsedDaysForMonth * fractionOfMonth)
        End If

    End Function

    ''' <summary>
    ''' Whole-month additions use AddMonths, which clamps the day to the month end. Otherwise the
    ''' start becomes a fractional month, is shifted and normalized: month 4.5 plus 10 is 14.5,
    ''' which becomes 2.5 in the next year.
    ''' </summary>
    Public Function AddMonthsWithFraction(StartDate As Date, MonthsToAdd As Double) As Date

        If MonthsToAdd.IsInteger() Then
            Return StartDate.AddMonths(MonthsToAdd)
        End If

        Dim Year As Integer = StartDate.Year
        Dim Month As Double = MonthWithFraction(StartDate)
        Month += MonthsToAdd
        ' Int floors, so negative totals wrap back correctly: 4.5 − 6 = −1.5 gives Int(−2.5/12) =
        ' −1, one year back and month 10.5.
        Dim YearsToAdd As Integer = Int((Month - 1) / 12)
        If YearsToAdd <> 0 Then
            Year += YearsToAdd
            Month -= 12 * YearsToAdd
        End If

        Return DateFromYearAndMonthWithFraction(Year, Month)

    End Function

    ''' <summary>
    ''' A fractional year becomes months, so 1.5 years is 18 months and takes the whole-month
    ''' AddMonths path there.
    ''' </summary>
    Public Function AddYearWithFraction(StartDate As Date, YearsToAdd As Double) As Date

        If YearsToAdd.IsInteger() Then
            Return StartDate.AddYears(YearsToAdd)
        Else
            Return AddMonthsWithFraction(StartDate, YearsToAdd * 12)
        End If

    End Function

    ''' <summary>
    ''' Joins with the delimiter between items; Nothing or an empty list gives an empty string and a
    ''' single item is returned as it is.
    ''' </summary>
    Public Function Concat(list As List(Of String), delimiter As String) As String

        If list Is Nothing OrElse list.Count = 0 Then
            Return String.Empty
        End If

        If list.Count = 1 Then
            Return list(0)
        End If

        Dim result = list(0)
        For i = 1 To list.Count - 1
            result &= delimiter & list(i)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Comparison usable for sorting: Nothing sorts before any entity and two Nothings are equal;
    ''' otherwise names are compared with String.Compare, which is culture-sensitive and
    ''' case-sensitive.
    ''' </summary>
    Public Function CompareEntityNames(xEntity As IEntityWithGUI, yEntity As IEntityWithGUI) As Integer

        If xEntity Is Nothing Then
            If yEntity Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If yEntity Is Nothing Then
                Return 1
            Else
                Return String.Compare(xEntity.Name, yEntity.Name)
            End If
        End If

    End Function

    ''' <summary>
    ''' An empty color from TryGetColor becomes Nothing.
    ''' </summary>
    Friend Function GetNullableColorFromString(colorName As String) As System.Drawing.Color?

        Dim tmpColor As System.Drawing.Color = DiagramUtilities.TryGetColor(colorName)
        If tmpColor.IsEmpty Then
            Return Nothing
        Else
            Return tmpColor
        End If

    End Function

    ''' <summary>
    ''' Parses with the current culture; failure gives Nothing rather than a default number.
    ''' </summary>
    Friend Function GetNullableDoubleFromString(stringValue As String) As Double?

        Dim tmpDoubleValue As Double
        If Double.TryParse(stringValue, tmpDoubleValue) Then
            Return tmpDoubleValue
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Tries a date string first, then a number read as an OLE Automation date; a number outside
    ''' the OLE range, or text that is neither, gives Nothing.
    ''' </summary>
    Friend Function ConvertStringToDateTime(stringToConvert As String) As Nullable(Of DateTime)

        Dim dateTimeValue As DateTime
        Dim numericValue As Double

        If DateTime.TryParse(stringToConvert, dateTimeValue) Then
            Return dateTimeValue
        ElseIf Double.TryParse(stringToConvert, numericValue) Then
            Try
                dateTimeValue = DateTime.FromOADate(numericValue)
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Return dateTimeValue
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reads a public property by name. Any failure, such as a missing property (a Nothing
    ''' PropertyInfo), an ambiguous name or a value not convertible to T, returns False and leaves
    ''' propValue as it was.
    ''' </summary>
    Public Function TryGetPropertyValue(Of T)(obj As Object, PropName As String, ByRef propValue As T) As Boolean
        Try
            Dim propInfo As PropertyInfo = obj.GetType().GetProperty(PropName)
            propValue = propInfo.GetValue(obj, BindingFlags.GetProperty, Nothing, Nothing, Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern for writing: False on a missing or read-only property, a value of the wrong
    ''' type or an exception from the setter.
    ''' </summary>
    Public Function TrySetPropertyValue(obj As Object, PropName As String, value As Object) As Boolean
        Try
            Dim propInfo As PropertyInfo = obj.GetType.GetProperty(PropName)
            propInfo.SetValue(obj, value, BindingFlags.SetProperty, Nothing, Nothing, Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UseShellExecute hands the address to the shell, which opens it with the registered handler
    ''' such as the default browser; without it Process.Start would try to run the text as an
    ''' executable.
    ''' </summary>
    Public Sub OpenURL(webAddress As String)

        Process.Start(New ProcessStartInfo(webAddress) With {
                      .UseShellExecute = True
        })

    End Sub

    ''' <summary>
    ''' Sum of SubEntities counts across the list, one level deep only.
    ''' </summary>
    Friend Function GetSubEntitiesCount(entityList As List(Of EntityInModel)) As Integer
        Dim entityCount As Integer = 0

        For Each entity As EntityInModel In entityList
            entityCount += entity.SubEntities.Count
        Next

        Return entityCount
    End Function

    Friend Function IsHeadNodeInList(entityList As List(Of EntityInModel)) As Boolean

        For Each xEntity As EntityInModel In entityList
            Dim xNode As Node = TryCast(xEntity, Node)
            If xNode IsNot Nothing AndAlso xNode.IsHeadNode Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' A sender that is not a ToolStripItem becomes Nothing and yields Nothing.
    ''' </summary>
    Friend Function GetEntityTypeFromToolStripItemText(sender As Object) As Type
        Return GetEntityTypeFromToolStripItemText(TryCast(sender, ToolStripItem))
    End Function

    ''' <summary>
    ''' The item text is upper-cased with spaces removed, then tested in a fixed order where the
    ''' first match wins: "Well Network" gives Network because NETWORK is tested before WELL, and
    ''' "Project Group" reaches PROJECTGROUP only inside the PROJECT test. Unmatched text gives
    ''' Nothing.
    ''' </summary>
    Friend Function GetEntityTypeFromToolStripItemText(senderToolStripItem As ToolStripItem) As Type
        If senderToolStripItem IsNot Nothing Then
            Dim itemText As String = senderToolStripItem.Text.ToUpper.Replace(" ", "")
            If itemText.Contains("CATEGORIZATION") OrElse itemText.Contains("CATEGORISATION") Then
                Return GetType(Categorisation)
            ElseIf itemText.Contains("ACTIVITYGROUP") Then
                Return GetType(ActivityGroup)
            ElseIf itemText.Contains("FIELD") Then
                Return GetType(HCField)
            ElseIf itemText.Contains("RESERVOIR") Then
                Return GetType(Reservoir)
            ElseIf itemText.Contains("TANKFLOW") Then
                Return GetType(InterTankFlow)
            ElseIf itemText.Contains("NETWORK") Then
                Return GetType(Network)
            ElseIf itemText.Contains("INJECTIONLINK") Then
                Return GetType(Connector)
            ElseIf itemText.Contains("NODE") Then
                Return GetType(Node)
            ElseIf itemText.Contains("WELL") Then
                Return GetType(Well)
            ElseIf itemText.Contains("PLANNEDCHANGE") Then
                Return GetType(PlannedChange)
            ElseIf itemText.Contains("CURB") Then
                Return GetType(Curb)
            ElseIf itemText.Contains("REPORTINGGROUP") Then
                Return GetType(ReportingGroup)
            ElseIf itemText.Contains("SEQUENCE") Then
                Return GetType(WorkSequence)
            ElseIf itemText.Contains("PAYMENT") Then
                Return GetType(RecurrentPayment)
            ElseIf itemText.Contains("SPREADSHEETCALCULATION") Then
                Return GetType(SpreadsheetCalculation)
            ElseIf itemText.Contains("CATEGORY") OrElse itemText.Contains("CATEGORIES") Then
                Return GetType(Category)
            ElseIf itemText.Contains("PROJECT") Then
                If itemText.Contains("PROJECTGROUP") Then Return GetType(ProjectGroup) Else Return GetType(Project)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps an entity type name, either the display form with spaces or the type name, to its model
    ''' type, database table and name column; an unknown name gives EntityInModel with empty table
    ''' and field names.
    ''' </summary>
    Public Class EntityInfo

        Public ReadOnly Property entityTypeName As String
        Public ReadOnly Property entityType As Type
        Public ReadOnly Property DBTableName As String
        Public ReadOnly Property DBFieldName As String


        Public Sub New(entityTypeName As String)

            Me.entityTypeName = entityTypeName

            Select Case entityTypeName
            Case "Field", "HCField"
                entityType = GetType(HCField)
                DBTableName = "GUIHCFields"
                DBFieldName = "HCField"
            Case "Reservoir"
                entityType = GetType(Reservoir)
                DBTableName = "GUIReservoirs"
                DBFieldName = "Reservoir"
            Case "Node"
                entityType = GetType(Node)
                DBTableName = "GUIPlatforms"
                DBFieldName = "Node"
            Case "Well"
                entityType = GetType(Well)
                DBTableName = "GUIWells"
                DBFieldName = "Well"
            Case "Reporting Group", "ReportingGroup"
                entityType = GetType(ReportingGroup)
                DBTableName = "ReportingGroup"
                DBFieldName = "GroupLabel"
            Case "Project"
                entityType = GetType(Project)
                DBTableName = "Projects"
                DBFieldName = "Project"
            Case "Project Group", "ProjectGroup"
                entityType = GetType(ProjectGroup)
                DBTableName = "ProjectGroups"
                DBFieldName = "ProjectGroup"
            Case "User Calculation", "SpreadsheetCalculation"
                entityType = GetType(SpreadsheetCalculation)
                DBTableName = "SpreadsheetOutputs"
                DBFieldName = "Name"
            Case "Category"
                entityType = GetType(Category)
                DBTableName = "Categories"
                DBFieldName = "Name"
            Case "Inter-Tank Flow", "InterTankFlow"
                entityType = GetType(InterTankFlow)
                DBTableName = "InterTankFlowProperties"
                DBFieldName = "Name"
            Case "Network"
                entityType = GetType(Network)
                DBTableName = "GUINetworks"
                DBFieldName = "Network"
            Case "Work Sequence", "WorkSequence"
                entityType = GetType(WorkSequence)
                DBTableName = "WorkSequences"
                DBFieldName = "WorkSequenceName"
            Case "Planned Change", "PlannedChange"
                entityType = GetType(PlannedChange)
                DBTableName = "GUIPlannedChanges"
                DBFieldName = "NameOfChange"
            Case "Curb"
                entityType = GetType(Curb)
                DBTableName = "CurbProperties"
                DBFieldName = "Name"
            Case "Recurrent Payment", "RecurrentPayment"
                entityType = GetType(RecurrentPayment)
                DBTableName = "RecurrentPayments"
                DBFieldName = "PaymentName"
            Case "Activity Group", "ActivityGroup"
                entityType = GetType(ActivityGroup)
                DBTableName = "ActivityGroups"
                DBFieldName = "Name"
            Case "Production-Injection Link", "Connector"
                entityType = GetType(Connector)
                DBTableName = "ConnectorProperties"
                DBFieldName = "Name"
            Case Else
                entityType = GetType(EntityInModel)
                DBTableName = ""
                DBFieldName = ""
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' Two Nothings are equal and one Nothing is not; otherwise elements are compared pairwise in
    ''' order with default equality, so the same items in another order differ.
    ''' </summary>
    Friend Function AreEnumerablesEqual(Of T)(value1 As IEnumerable(Of T), value2 As IEnumerable(Of T)) As Boolean
        If value1 Is Nothing AndAlso value2 Is Nothing Then
            Return True
        ElseIf value1 Is Nothing OrElse value2 Is Nothing Then
            Return False
        Else
            Return value1.SequenceEqual(value2)
        End If
    End Function

    ''' <summary>
    ''' When the title bar uses the accent color (ColorPrevalence 1), the AccentColor value is
    ''' unpacked into a color; otherwise, or when a value is missing or unreadable, white is
    ''' returned.
    ''' </summary>
    Friend Function GetTitleBarColor() As System.Drawing.Color

        Try
            Dim ColorPrevalence = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\DWM", "ColorPrevalence", Nothing), Integer)
            If ColorPrevalence = 1 Then
                Dim tmpBytes() As Byte = BitConverter.GetBytes(CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\DWM", "AccentColor", Nothing), Integer))
                ' Bytes come in BitConverter order, least significant first on little-endian
                ' hardware: byte 3 is taken as alpha and bytes 0, 1 and 2 as red, green and blue.
                Return System.Drawing.Color.FromArgb(tmpBytes(3), tmpBytes(0), tmpBytes(1), tmpBytes(2))
            Else
                Return System.Drawing.Color.White
            End If

        Catch ex As Exception
            Return System.Drawing.Color.White
        End Try

    End Function


    ''' <summary>
    ''' Scales the point size by newDPI/oldDPI, keeping name, style and unit: 9 pt going from 96 to
    ''' 144 DPI becomes 13.5 pt. A new Font is created on each call.
    ''' </summary>
    Private Function GetResizedFont(originalFont As Font, oldDPI As Integer, newDPI As Integer) As Font

        Return New Font(originalFont.Name, originalFont.Size * newDPI / oldDPI, originalFont.Style, originalFont.Unit)

    End Function

    Friend Sub AdjustFontSize(xTabControlAdv As Syncfusion.Windows.Forms.Tools.TabControlAdv, oldDPI As Integer, newDPI As Integer)

        With xTabControlAdv.ThemeStyle.TabStyle

            .ActiveFont = GetResizedFont(.ActiveFont, oldDPI, newDPI)
            .InactiveFont = GetResizedFont(.InactiveFont, oldDPI, newDPI)

        End With

    End Sub

    Friend Sub AdjustFontSize(xToolStripItem As ToolStripItem, oldDPI As Integer, newDPI As Integer)
        xToolStripItem.Font = GetResizedFont(xToolStripItem.Font, oldDPI, newDPI)
    End Sub

    Friend Sub AdjustFontSize(xToolStripControlHost As ToolStripControlHost, oldDPI As Integer, newDPI As Integer)
        xToolStripControlHost.Font = GetResizedFont(xToolStripControlHost.Font, oldDPI, newDPI)
    End Sub

    ''' <summary>
    ''' Scales the strip's item font and, for each panel item on it, the panel and every item
    ''' inside; other item kinds on the strip are left as they are.
    ''' </summary>
    Friend Sub AdjustFontSize(xToolStripEx As Syncfusion.Windows.Forms.Tools.ToolStripEx, oldDPI As Integer, newDPI As Integer)

        With xToolStripEx

            .ThemeStyle.ItemFont = GetResizedFont(.ThemeStyle.ItemFont, oldDPI, newDPI)

            For Each xItem As ToolStripItem In .Items

                Dim xToolStripPanelItem As Syncfusion.Windows.Forms.Tools.ToolStripPanelItem = TryCast(xItem, Syncfusion.Windows.Forms.Tools.ToolStripPanelItem)
                If xToolStripPanelItem IsNot Nothing Then

                    AdjustFontSize(xToolStripPanelItem, oldDPI, newDPI)

                    For Each xToolStripItem As ToolStripItem In xToolStripPanelItem.Items
                        AdjustFontSize(xToolStripItem, oldDPI, newDPI)
                    Next
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Scales the ribbon's title and theme fonts and its height, e.g. 150 pixels going from 96 to
    ''' 144 DPI becomes 225, then every strip on every tab panel.
    ''' </summary>
    Friend Sub AdjustFontSize(xRibbonControlAdv As Syncfusion.Windows.Forms.Tools.RibbonControlAdv, oldDPI As Integer, newDPI As Integer)

        With xRibbonControlAdv
            .TitleFont = GetResizedFont(.TitleFont, oldDPI, newDPI)
            .Height = CInt(.Height * newDPI / oldDPI)

            With .ThemeStyle
                .ContextMenuItemFont = GetResizedFont(.ContextMenuItemFont, oldDPI, newDPI)
                .TitleBarFont = GetResizedFont(.TitleBarFont, oldDPI, newDPI)
                .TabFont = GetResizedFont(.TabFont, oldDPI, newDPI)
                .ContextMenuHeaderFont = GetResizedFont(.ContextMenuHeaderFont, oldDPI, newDPI)

                .BackStageStyle.ItemFont = GetResizedFont(.BackStageStyle.ItemFont, oldDPI, newDPI)
                .BackStageStyle.TitleBarFont = GetResizedFont(.BackStageStyle.TitleBarFont, oldDPI, newDPI)

                .MoreCommandsStyle.ItemFont = GetResizedFont(.MoreCommandsStyle.ItemFont, oldDPI, newDPI)
            End With

            For Each xToolStripTabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem In .Header.MainItems
                For Each xToolStripEx As Syncfusion.Windows.Forms.Tools.ToolStripEx In xToolStripTabItem.Panel.Controls
                    AdjustFontSize(xToolStripEx, oldDPI, newDPI)
                Next
            Next

        End With

    End Sub

    ''' <summary>
    ''' True when the machine name is in a fixed list; List.Contains compares case-sensitively.
    ''' </summary>
    Friend Function IsThisDeveloperPC() As Boolean
        If New List(Of String) From {"DEVMACHINE-A", "DEVMACHINE-B", "DEVMACHINE-C"}.Contains(My.Computer.Name) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Clipboard access needs an STA thread such as the UI thread. With no text the result is a 1×1
    ''' array holding an empty string, the same shape ParseStringTo2DArray returns for ragged input.
    ''' </summary>
    Friend Function GetClipboardTextAs2DStringArray() As String(,)

        Dim Output2DArray(,) As String

        If Clipboard.ContainsText Then
            Output2DArray = ParseStringTo2DArray(Clipboard.GetText)
        Else
            ReDim Output2DArray(0, 0)
            Output2DArray(0, 0) = ""
        End If

        Return Output2DArray

    End Function

    ''' <summary>
    ''' Splits text into a (column, row) array: rows on Environment.NewLine, cells on tabs. "a",
    ''' tab, "b", newline, "c", tab, "d", newline gives (0,0)=a, (1,0)=b, (0,1)=c, (1,1)=d once the
    ''' empty last row is dropped. The first row fixes the column count; any row with a different
    ''' count replaces the whole result with a single empty cell.
    ''' </summary>
    Friend Function ParseStringTo2DArray(InputString As String) As String(,)


        Dim Output2DArray(,) As String = New String(0, 0) {}
        Dim RowsFromClipboard() As String
        Dim CellsInThisRow() As String
        Dim j As Integer
        Dim k As Integer
        Dim NumberOfColumns As Integer
        Dim NumberOfRows As Integer
        Dim RowSeparators() As String = New String() {Environment.NewLine}
        Dim ColSeparators As Char = Convert.ToChar(9)

        RowsFromClipboard = InputString.Split(RowSeparators, StringSplitOptions.None)

        'ignore the last RowsFromClipboard() if empty (probably always the case???)
        NumberOfRows = RowsFromClipboard.GetUpperBound(0)
        If RowsFromClipboard(NumberOfRows) = "" Then NumberOfRows -= 1

        'if no rows copied into array, then need to set NumberOfRows to '0' rather than the faulty '-1'
        'Otherwise we get problems and possibly access violations
        If NumberOfRows = -1 Then NumberOfRows = 0

        'Use next line to get number of columns from the first row for until we
        'find that a row contains a different number of columns than the first row
        NumberOfColumns = RowsFromClipboard(0).Split({ColSeparators}, StringSplitOptions.None).GetUpperBound(0)

        ' Empty input splits into one empty row, so the result is a 1×1 array holding an empty
        ' string.
        ReDim Output2DArray(NumberOfColumns, NumberOfRows)

        For j = 0 To NumberOfRows
            CellsInThisRow = RowsFromClipboard(j).Split({ColSeparators}, StringSplitOptions.None)

            ' A ragged row discards every row already copied, not just itself.
            If CellsInThisRow.GetUpperBound(0) <> NumberOfColumns Then
                ReDim Output2DArray(0, 0)
                Output2DArray(0, 0) = ""
                Exit For
            End If

            For k = 0 To NumberOfColumns
                Output2DArray(k, j) = CellsInThisRow(k)
            Next

        Next

        Return Output2DArray

    End Function

    ''' <summary>
    ''' Builds a filter in the bracketed-column syntax of DataColumn expressions, such as "[Name] =
    ''' 'a' OR [Name] = 'b''s'": keywords are trimmed and single quotes doubled, while the column
    ''' name is used as given. An empty keyword list throws on Last.
    ''' </summary>
    Friend Function CreateEqualityFilter(columnName As String, keywords As IEnumerable(Of String), Optional useAND As Boolean = False) As String

        Dim filterText As StringBuilder = New StringBuilder()
        Dim logicalOperator As String
        If useAND Then
            logicalOperator = "AND"
        Else
            logicalOperator = "OR"
        End If

        ' keywords(i) indexes the sequence through ElementAtOrDefault, so each access may
        ' enumerate it from the start.
        For i = 0 To keywords.Count - 2
            filterText.Append(String.Format("[{0}] = '{1}' {2} ", columnName, keywords(i).Trim().Replace("'", "''"), logicalOperator))
        Next

        filterText.Append(String.Format("[{0}] = '{1}'", columnName, keywords.Last.Trim.Replace("'", "''")))

        Return filterText.ToString
    End Function

    ''' <summary>
    ''' Same as CreateEqualityFilter with LIKE '%…%' substring matches, each keyword escaped by
    ''' FormatKeyword.
    ''' </summary>
    Friend Function CreateContainsFilter(columnName As String, keywords As IEnumerable(Of String), Optional useAND As Boolean = False) As String

        Dim filterText As StringBuilder = New StringBuilder()
        Dim formattedKeyword As String
        Dim logicalOperator As String
        If useAND Then
            logicalOperator = "AND"
        Else
            logicalOperator = "OR"
        End If

        For i = 0 To keywords.Count - 2
            formattedKeyword = FormatKeyword(keywords(i).Trim())
            filterText.Append(String.Format("[{0}] LIKE '%{1}%' {2} ", columnName, formattedKeyword, logicalOperator))
        Next

        formattedKeyword = FormatKeyword(keywords.Last.Trim)
        filterText.Append(String.Format("[{0}] LIKE '%{1}%'", columnName, formattedKeyword))

        Return filterText.ToString
    End Function

    Friend Function FormatKeyword(keyword As String) As String
        ' Escape [ ] signs by encapsulating them with [ ]
        ' Common: [All] vs [All[] 
        ' Escape % and * by substituting them with [%] and [*], respectively.
        ' Escape ' by doubling it.

        Dim sb As StringBuilder = New StringBuilder()

        If keyword.Contains("["c) OrElse keyword.Contains("]"c) Then

            Dim c As Char

            For i As Integer = 0 To keyword.Length - 1

                c = keyword.Chars(i)

                If c = "["c OrElse c = "]"c Then
                    sb.Append("["c).Append(c).Append("]"c)
                Else
                    sb.Append(c)
                End If
            Next
        Else
            sb.Append(keyword)
        End If

        ' Brackets are wrapped before '*' and '%' are replaced, so the brackets those replacements
        ' add are not wrapped again: "50%[x]" becomes "50[%][[]x[]]".
        sb.Replace("*", "[*]")
        sb.Replace("%", "[%]")
        sb.Replace("'", "''")

        Return sb.ToString
    End Function

    ' Entity model type -> presentation model type
    Public Function GetPMType(ModelEntityType As Type) As Type
        ' Select Case compares Type objects for exact equality, so a subclass of a listed type is
        ' not matched and throws NotImplementedException.
        Select Case ModelEntityType
        Case GetType(ActivityGroup)
            Return GetType(ActivityGroupPresentationModel)
        Case GetType(Connector)
            Return GetType(ConnectorPresentationModel)
        Case GetType(Curb)
            Return GetType(CurbPresentationModel)
        Case GetType(InterTankFlow)
            Return GetType(InterTankFlowPresentationModel)
        Case GetType(Network)
            Return GetType(NetworkPresentationModel)
        Case GetType(PlannedChange)
            Return GetType(PlannedChangePresentationModel)
        Case GetType(Reservoir)
            Return GetType(ReservoirPresentationModel)
        Case GetType(WorkSequence)
            Return GetType(WorkSequencePresentationModel)
        Case Else
            Throw New NotImplementedException(String.Format("Presentation Model Type is not yet defined for type '{0}'", ModelEntityType.Name))
        End Select
    End Function

    ''' <summary>
    ''' The presentation model type comes from the runtime type of the scenario entity's model
    ''' entity; Activator needs a public parameterless constructor, and Initialize then binds the
    ''' new instance to xScenEntity.
    ''' </summary>
    Public Function CreatePresentationModel(xScenEntity As EntityInScenario) As ScenarioEntityPresentationModel

        Dim xPM As ScenarioEntityPresentationModel = Activator.CreateInstance(GetPMType(xScenEntity.ModelEntity.GetType))
        xPM.Initialize(xScenEntity)
        Return xPM

    End Function

    ''' <summary>
    ''' One log record: set its fields, call WriteAndClear once, and the references it holds are
    ''' then released.
    ''' </summary>
    Friend Class LogEntry

        Friend EntryType As EntryTypes = EntryTypes.Information
        Friend TextOfEntry As String
        Friend AlsoWriteStatusBar As Boolean = False
        ''' <summary>
        ''' Captured when the entry is created, so the stored time is when the problem was reported,
        ''' not when the write completed.
        ''' </summary>
        Private m_DateTimeOfEntry As DateTime = Now

        Friend Enum EntryTypes
            Information
            Invalid_Input
            Calculation_Warning
            Calculation_Problem
            Calculation_Error
            Input_Error
            Bug
        End Enum

        Private m_AboutRun As Model
        ''' <summary>
        ''' An entity's ParentModel takes precedence over a run set directly. Setting a run that is
        ''' a forecast run captures the start of its current time step for the entry.
        ''' </summary>
        Friend Property AboutRun As Model
            Get
                If m_AboutEntity IsNot Nothing Then
                    Return m_AboutEntity.ParentModel
                Else
                    Return m_AboutRun
                End If
            End Get
            Set(value As Model)
                m_AboutRun = value
                If m_AboutRun IsNot Nothing AndAlso m_AboutRun.MeAsForecastRun IsNot Nothing Then
                    m_TimeStepStart = m_AboutRun.MeAsForecastRun.Date_StartOfCurrentTimeStep
                Else
                    m_TimeStepStart = Nothing
                End If
            End Set
        End Property

        Private m_AboutEntity As EntityInModel
        ''' <summary>
        ''' Setting an entity also sets AboutRun from its ParentModel, which captures the time step;
        ''' setting Nothing leaves any earlier run in place.
        ''' </summary>
        Friend Property AboutEntity As EntityInModel
            Get
                Return m_AboutEntity
            End Get
            Set(value As EntityInModel)
                m_AboutEntity = value
                If m_AboutEntity IsNot Nothing Then
                    AboutRun = m_AboutEntity.ParentModel
                End If
            End Set
        End Property

        Private m_TimeStepStart As Date
        ''' <summary>
        ''' Typed Object so an unset time step yields Nothing instead of a default Date; "&lt;&gt;
        ''' Nothing" compares against the default Date value.
        ''' </summary>
        Friend ReadOnly Property TimeStepStart As Object
            Get
                If m_TimeStepStart <> Nothing Then
                    Return m_TimeStepStart
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Without an entity the getter returns Nothing, VB's default for a String function;
        ''' AboutEntity_Type behaves the same.
        ''' </summary>
        Friend ReadOnly Property AboutEntity_Name As String
            Get
                If m_AboutEntity IsNot Nothing Then
                    Return m_AboutEntity.Name
                End If
            End Get
        End Property

        Friend ReadOnly Property AboutEntity_Type As String
            Get
                If m_AboutEntity IsNot Nothing Then
                    Return m_AboutEntity.GetType.Name
                End If
            End Get
        End Property

        ''' <summary>
        ''' Writes the entry to the log of the undo-changes database and, for a run with a database,
        ''' to the run's own log as well; raises the run's problem flags according to EntryType and
        ''' may update the status bar. Failures go to ErrorsFromWritingToLog, and the fields are
        ''' cleared in either case.
        ''' </summary>
        Friend Sub WriteAndClear()

            Try
                If FutureApp Is Nothing Then Exit Sub

                Dim EntryText As String = TextOfEntry
                Dim EntryLength As Integer = EntryText.Length
                ' Text is cut to its first 4,000 characters, e.g. 4,500 characters lose the last
                ' 500.
                If EntryLength > 4000 Then
                    EntryText = EntryText.Remove(4000, EntryLength - 4000)
                End If

                ' Calculation_Warning, Calculation_Problem and the error types each set a
                ' different flag on the forecast run; Information and Invalid_Input set none.
                If AboutRun IsNot Nothing AndAlso AboutRun.MeAsForecastRun IsNot Nothing Then
                    Dim xForecastRun As ForecastRun = AboutRun.MeAsForecastRun
                    Select Case EntryType
                    Case EntryTypes.Calculation_Warning
                        xForecastRun.MinorProblemsEncounteredDuringCalculations = True
                    Case EntryTypes.Calculation_Problem
                        xForecastRun.ProblemsEncounteredDuringCalculation = True
                    Case EntryTypes.Calculation_Error, EntryTypes.Input_Error, EntryTypes.Bug
                        xForecastRun.ErrorEncounteredDuringCalculation = True
                    End Select
                End If

                ' This copy is submitted at once with SubmitGroup.
                Dim values As SqlInsertion = FutureApp.DBForUndoChanges.GetSqlInsertionForLogEntries()
                values.ChangeValue("DateTimeOfEntry", m_DateTimeOfEntry)
                If AboutRun IsNot Nothing AndAlso AboutRun.Database IsNot Nothing Then
                    values.ChangeValue("Run", AboutRun.ID)
                Else
                    values.ChangeValue("Run", Nothing)
                End If
                values.ChangeValue("SessionID", FutureApp.SessionID)
                values.ChangeValue("TextOfEntry", EntryText)
                values.ChangeValue("EntryType", EntryType.ToString)
                values.ChangeValue("EntityName", AboutEntity_Name)
                values.ChangeValue("EntityType", AboutEntity_Type)
                values.ChangeValue("TimeStepStart", TimeStepStart)
                values.SubmitCurrentValuesToGroup()
                values.SubmitGroup()
                values = Nothing


                ' In the forecast-run branch the values are only added to the run's group and
                ' SubmitGroup is not called here; the other branch submits its group immediately.
                If AboutRun IsNot Nothing AndAlso AboutRun.Database IsNot Nothing Then
                    If AboutRun.MeAsForecastRun IsNot Nothing Then
                        'write to forecast run database as has live database
                        Dim rr As SqlInsertion = AboutRun.MeAsForecastRun.SqlInsertionForLogEntries
                        rr.ChangeValue("DateTimeOfEntry", m_DateTimeOfEntry)
                        rr.ChangeValue("Run", AboutRun.ID)
                        rr.ChangeValue("SessionID", FutureApp.SessionID)
                        rr.ChangeValue("TextOfEntry", EntryText)
                        rr.ChangeValue("EntryType", EntryType.ToString)
                        rr.ChangeValue("EntityName", AboutEntity_Name)
                        rr.ChangeValue("EntityType", AboutEntity_Type)
                        rr.ChangeValue("TimeStepStart", TimeStepStart)
                        rr.SubmitCurrentValuesToGroup()
                    Else
                        Dim rr As SqlInsertion = AboutRun.Database.GetSqlInsertionForLogEntries()
                        rr.ChangeValue("DateTimeOfEntry", m_DateTimeOfEntry)
                        rr.ChangeValue("Run", AboutRun.ID)
                        rr.ChangeValue("SessionID", FutureApp.SessionID)
                        rr.ChangeValue("TextOfEntry", EntryText)
                        rr.ChangeValue("EntryType", EntryType.ToString)
                        rr.ChangeValue("EntityName", AboutEntity_Name)
                        rr.ChangeValue("EntityType", AboutEntity_Type)
                        rr.ChangeValue("TimeStepStart", TimeStepStart)
                        rr.SubmitCurrentValuesToGroup()


                        'write to archive database as well for propery database archiving
                        rr.SubmitGroup()
                    End If
                End If

                If AlsoWriteStatusBar Then
                    If fMainForm IsNot Nothing Then
                        fMainForm.UpdateStatusBarText(EntryText)
                    End If
                End If

            Catch ex As Exception
                Utilities.ErrorsFromWritingToLog(ex)
            End Try

            ' These lines run after success or failure; a second WriteAndClear without a new
            ' TextOfEntry then fails on Length and is reported through ErrorsFromWritingToLog.
            m_AboutRun = Nothing
            m_AboutEntity = Nothing
            TextOfEntry = Nothing

        End Sub

    End Class

End Module
