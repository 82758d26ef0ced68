''' <summary>
''' Holds one distribution in one of four forms; only the fields for the current DistributionType
''' are meaningful, and the others keep whatever earlier definitions left there.
''' </summary>
Public Class RandomVariable
    '********************************************************************************
    'Represents a random variable or probability distribution.
    'The distribution can be equal to a Log-Normal or Normal distribution, OR the distribution can be any arbitrary probability distribution
    'How the distribution is defined will depend on its distribution type. 
    'If the distribution type is Normal, then the distribution is defined with two numbers - a mean and an SD
    'If the distribution type is Log-Normal, then the distribution is defined in terms of the distribution parameters and shift. 
    'the values of the two distribution parameters are used in Math.Net equation calls to lognormal distributions. 
    '
    'If the distribution type is a trapezium representation of a general probability distribution, then there is a collection of PdfTrapezia defining the distribution in Pdf(x) space
    '
    'The use of Math.Net libraries means we are required to use certain conventions: - 
    'Formulae for a lognormal random variable, X: LOG(X)+Shift ~ Normal distribution with parameters mu and sigma squared. 
    'E(X) = EXP(mu+(0.5*sigma^2))
    'Variance(X) = (EXP(sigma squared)-1)*EXP(2*mu+(sigma squared))
    '********************************************************************************
    Friend Enum DistributionTypes
        Normal = 0
        LogNormal = 1
        Trapezium = 2
        CdfArray = 3
    End Enum
    Friend Mean As Double
    Friend SD As Double
    Private m_LogNormalMu As Double
    Private m_LogNormalSigma As Double
    Private Trapezia As List(Of PdfTrapezium)
    ''' <summary>
    ''' LogNormal is the default, so DefineFromTwoPointsInCDF fits a log-normal unless the type was
    ''' set to Normal first or a non-positive point forces Normal.
    ''' </summary>
    Friend DistributionType As DistributionTypes = DistributionTypes.LogNormal
    Private m_CdfFromArray As xyFunction
    '=================================================================================================
    Friend Sub DefineFromTwoPointsInCDF(ByVal x1 As Double, ByVal cdf1 As Double, ByVal x2 As Double, ByVal cdf2 As Double)
        '=================================================================================================
        'Presentation note:
        'if cdf1=xyStats.CDF_For_Minus_1_sigma and cdf2=xyStats.CDF_For_Plus_1_sigma then x1 and x2 are xyStats.Minus_1_Sigma_value and xyStats.Plus_1_Sigma_value
        'respectively, and the distribution found is approximately a normal distribution.
        '---------------------------------
        Dim dbl_z1, dbl_z2 As Double
        Dim NormalX1, NormalX2 As Double ' This would equal the Lognormal LogX1 value or x1 for x1 normal random variable, and similarly for x2
        Dim NormalSlope, NormalIntercept As Double
        ' Log of a non-positive value is undefined, so the fit falls back to Normal; the switch
        ' stays on this instance for later calls.
        If (x1 <= 0 Or x2 <= 0) And DistributionType = DistributionTypes.LogNormal Then
            Me.DistributionType = DistributionTypes.Normal
        End If
        ' Equal probabilities give equal z values and a division by zero when the slope is solved.
        If cdf1 = cdf2 Then Throw New ApplicationException("The two probabilities cannot be equal")
        'Define z1 and z2 such that it must be true (NormalMean+NormalSD*z1==NormalX1 AND .... z2==NormalX2)
        Select Case Me.DistributionType
            Case DistributionTypes.Normal
                NormalX1 = x1
                NormalX2 = x2
            Case DistributionTypes.LogNormal
                NormalX1 = Math.Log(x1)
                NormalX2 = Math.Log(x2)
            Case Else
                ' Only Normal and LogNormal can be fitted from two points; set the type before
                ' calling.
                Throw New NotImplementedException("Unexpected distribution type - " & Me.DistributionType.ToString)
        End Select
        'For a standardised normal distribution - i.e. mean of zero and standard d eviation of +1:
        '   InvCDF(z1)=cdf1 and InvCDF(z2)=cdf2
        'where Inv-cdf is the inverse of the cumulative density function for a standard normal (mean 0, SD 1) distribution. 
        dbl_z1 = MathNet.Numerics.Distributions.Normal.InvCDF(0, 1, cdf1)
        dbl_z2 = MathNet.Numerics.Distributions.Normal.InvCDF(0, 1, cdf2)
        'Hence, NormalX1=NormalMean+NormalSD*z1 and NormalX2=NormalMean+NormalSD*z2
        'So solve for NormalSD and NormalMean: - 
        NormalSlope = (NormalX2 - NormalX1) / (dbl_z2 - dbl_z1)
        ' Keeps SD non-negative when x falls as the probability rises; the intercept is then
        ' fitted through the first point only.
        If NormalSlope < 0 Then NormalSlope = -NormalSlope
        NormalIntercept = NormalX1 - dbl_z1 * NormalSlope
        Select Case Me.DistributionType
            Case DistributionTypes.Normal
                SD = NormalSlope
                Mean = NormalIntercept
            Case DistributionTypes.LogNormal
                'Remember that for lognormal, NormalMean == LogNormalMu AND NormalSD==LogNormalSigma
                m_LogNormalMu = NormalIntercept
                m_LogNormalSigma = NormalSlope
                ' Example: mu 0, sigma 1 gives Mean EXP(0.5)=1.6487 and SD SQRT((e-1)*e)=2.161.
                Dim dblSigmaSquared = NormalSlope * NormalSlope
                Me.Mean = Math.Exp(NormalIntercept + (0.5 * dblSigmaSquared))
                Me.SD = Math.Sqrt((Math.Exp(dblSigmaSquared) - 1) * Math.Exp((2 * NormalIntercept) + dblSigmaSquared))
            Case Else
                Throw New NotImplementedException("Unexpected distribution type - " & Me.DistributionType.ToString)
        End Select
    End Sub
    ''' <summary>
    ''' Only Normal and Trapezium can be shifted; SD and trapezium areas are unchanged by a shift,
    ''' so only locations move.
    ''' </summary>
    Friend Sub Apply_x_Shift(Shift As Double)
        'there may yet be other distribution types added, 5/7/2010
        Select Case Me.DistributionType
            Case DistributionTypes.Normal
                Me.Mean += Shift
            Case DistributionTypes.Trapezium
                Me.Mean += Shift
                ' The Trapezia list can be the same object as another variable's after
                ' CopyAllSettingsTo, so this also moves that variable's trapezia but not its Mean.
                For Each Trapezium In Trapezia
                    Trapezium.Apply_x_Shift(Shift)
                Next
            Case Else
                Throw New NotImplementedException("It is not yet possible to apply a shift to this distribution. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select
    End Sub
    ''' <summary>
    ''' xVals and CdfVals run in parallel, with at least two points, in ascending x and ascending
    ''' probability; the count comes from xVals.
    ''' </summary>
    Friend Sub DefineTrapeziumFromPointsInCDF(ByVal xVals() As Double, ByVal CdfVals() As Double)
        'Presentation note:
        'the x points will usually be the following values from the cumulative normal distribution N(0,1): -
        '   x1 = -2.326356096 ...... p1 = 0.01
        '   x2 = 0 .................... p2 = 0.5
        '   x3 = +2.326356096 ...... p3 = 0.99

        'The returned array is a set of trapezia (think of a trapezium as being a rectangle with possibly a triangle on top)
        'Each trapezium is defined in terms of its width and its height
        'The third dimension implied in this is the cumulative probability. The x2 width trapezium is called the second trapezium defined in 
        '     terms of width x2-x1 and height
        'The rectangle is of width x1 and height p1. The triangle is of height p2-p1, width x2-x1, and location above the rectangle of height p1
        'The trapezia together form a model of the probability distribution in Pdf(x)-space.
        'This model, and other details, is saved in the PdfTrapezia collection in the RandomVariable class

        Dim NumVals As Integer
        Dim dblaChanges() As Double
        Dim dblaNewCdfVals() As Double
        Dim i As Integer
        Dim dblTinyAmount As Double
        Dim SD0 As Boolean
        NumVals = xVals.Count

        SD0 = True
        For i = 1 To NumVals - 1
            If Not (Utilities.IsWithinTolerance(xVals(i), xVals(0), 0.000001)) Then
                SD0 = False
                Exit For
            End If
        Next
        ' All points at one x collapse to a zero-width Normal at that value.
        If SD0 Then
            DistributionType = RandomVariable.DistributionTypes.Normal
            Mean = xVals(0)
            SD = 0
            Exit Sub
        End If

        'Since we've already dealt with the general case, we now only have to deal with the needed to add one or two data points
        If NumVals = 2 Then
            'trapezium distribution is defined in just two quantiles
            ReDim dblaChanges(0 To 2)
            ReDim dblaNewCdfVals(0 To 2)

            dblaChanges(0) = xVals(0)
            dblaChanges(2) = xVals(1)
            dblaNewCdfVals(0) = CdfVals(0)
            dblaNewCdfVals(2) = CdfVals(1)
            'Add a third point
            dblaChanges(1) = 0.5 * (xVals(0) + xVals(1))
            dblaNewCdfVals(1) = 0.5 * (CdfVals(0) + CdfVals(1))
        Else
            dblaChanges = xVals
            dblaNewCdfVals = CdfVals
        End If

        ' The first point is forced positive, e.g. -5 becomes 0.000001.
        If dblaChanges(0) <= 0 Then dblaChanges(0) = 0.000001
        For i = 1 To UBound(dblaChanges)
            ' Example: previous x 200 gives 0.02; x=199.97 falls below 199.98 and fails, while
            ' x=200.01 is raised to 200.02.
            dblTinyAmount = 0.0001 * Math.Abs(dblaChanges(i - 1))
            'Ensure that the difference between the two points is bigger than 0.0001*Abs(x(i-1)) or 0.0001 if that is zero
            If dblTinyAmount = 0 Then dblTinyAmount = 0.0001
            If dblaChanges(i) <= dblaChanges(i - 1) - dblTinyAmount Then 'phrase differently to include checks on NaN operations
                ' On failure Mean and SD are NaN, but DistributionType and any earlier Trapezia
                ' are left as they were.
                SD = Double.NaN
                Mean = Double.NaN
                Exit Sub
            ElseIf dblaChanges(i) <= dblaChanges(i - 1) + dblTinyAmount Then 'phrase differently to include checks on NaN operations
                dblaChanges(i) = dblaChanges(i - 1) + dblTinyAmount
            End If
        Next
        Call DefineTrapeziumFromThreeOrMorePointsInCDF(dblaChanges, dblaNewCdfVals)
    End Sub
    ''' <summary>
    ''' Builds a piecewise-linear pdf: a rising triangle up to xVals(0) holding CdfVals(0), one
    ''' trapezium per later point holding the probability step, and a falling tail triangle holding
    ''' what is left up to 1.
    ''' </summary>
    Private Sub DefineTrapeziumFromThreeOrMorePointsInCDF(ByVal xVals() As Double, ByVal CdfVals() As Double)
        '****************************************************************************************************
        DistributionType = RandomVariable.DistributionTypes.Trapezium
        ' A new list is needed before any PdfTrapezium is built, because each constructor appends
        ' itself and chains its P0 from the list's last element.
        Trapezia = New List(Of RandomVariable.PdfTrapezium)
        '*************************************
        Dim i As Integer
        Dim CurrentTrapezium As PdfTrapezium
        Dim dblAdHocFirstTrapeziumLength As Double
        Dim x0, x1, y0, y1 As Double
        Dim runningIntegralOfTimes_x_f, runningIntegralOfTimes_x2_f As Double
        'Calculate the details for the first trapezium. 
        'We do not know what, if any, probability exists below the lesser crossover value, xVals(0). 
        'In this model, we assume that, if at all, the least likely amount of probability has a 
        'frequency of the crossover value that is most likely to correspond to the maximum sensible
        'losing value. Since we do not know, the algorithm is that we must test a reasonable assumption
        'on our results and backtrack and redo if a modification is needed. 

        dblAdHocFirstTrapeziumLength = Math.Sqrt(CdfVals(1) / CdfVals(0))
        ' Equivalent to x0 = xVals(0) - (xVals(1)-xVals(0))/(L-1). Example: cdf 0.01 and 0.5 give
        ' L=7.071; x 10 and 20 give x0 = 10 - 10/6.071 = 8.353.
        x0 = ((dblAdHocFirstTrapeziumLength * xVals(0)) - xVals(1)) / (dblAdHocFirstTrapeziumLength - 1)  '      ************************    ' This is a key line!
        x1 = xVals(0) 'This defines the initial guess for the start of the first trapezium
        ' A non-negative first point keeps the support starting just below zero.
        If x1 >= 0 And x0 < 0 Then x0 = -0.000001
        y0 = 0
        ' Triangle area 0.5*(x1-x0)*y1 equals CdfVals(0); in the example 0.02/1.647 = 0.01214.
        y1 = 2 * CdfVals(0) / (x1 - x0)
        CurrentTrapezium = New PdfTrapezium(Me, x0, x1, y0, y1)
        For i = 1 To UBound(xVals)
            'set previous trapezium
            x0 = CurrentTrapezium.X1
            y0 = CurrentTrapezium.Pdf1
            x1 = xVals(i)
            'y1.(x1-x0) + 0.5 (y1-y0)(x1-x0) = P1-P0
            y1 = (2 * (CdfVals(i) - CdfVals(i - 1)) / (x1 - x0)) - y0
            If y1 <= 0 Then
                'revise next area to make slope negative changing definition of previous slope
                Dim AngularFrequency = 2 * (CdfVals(i) - CdfVals(i - 1)) / (x1 - x0)
                ' y0 and y1 still sum to 2*step/width, so the area and P values stay right, but
                ' the pdf now jumps at x0 instead of joining the previous trapezium.
                y0 = 0.75 * AngularFrequency
                y1 = 0.25 * AngularFrequency
            End If
            CurrentTrapezium = New PdfTrapezium(Me, x0, x1, y0, y1)
        Next
        'Always allow one more trapezium - this may make the problem slightly overdetermined but in aid of avoiding 
        'problems in the inverse-cdf calculations AND aiding the fit to more general datasets
        x0 = CurrentTrapezium.X1
        y0 = CurrentTrapezium.Pdf1
        y1 = 0
        ' Tail width comes from area 0.5*y0*width = 1-P1; e.g. P1 0.99 and y0 0.002 give width 10.
        ' P1 at or above 1 makes x1 not exceed x0, and the constructor throws.
        x1 = x0 + (2 * (1 - CurrentTrapezium.P1) / (y0))
        CurrentTrapezium = New PdfTrapezium(Me, x0, x1, y0, y1)
        'Calculate mean and SD
        For Each TrapeziumInDistribution In Trapezia
            runningIntegralOfTimes_x_f += TrapeziumInDistribution.IntegralOf_x_f
            runningIntegralOfTimes_x2_f += TrapeziumInDistribution.IntegralOf_x2_f
        Next
        Mean = runningIntegralOfTimes_x_f
        If runningIntegralOfTimes_x2_f >= (Mean * Mean) Then
            SD = Math.Sqrt(runningIntegralOfTimes_x2_f - (Mean * Mean))
        Else
            ' Rounding can push the variance slightly negative; SD is then reported as zero.
            SD = 0
        End If
    End Sub

    ''' <summary>
    ''' Trapezia and m_CdfFromArray are passed as references, not copies; for other types the target
    ''' keeps its own old values of those fields.
    ''' </summary>
    Friend Sub CopyAllSettingsTo(ByVal AnotherRandomVariable As RandomVariable)
        With AnotherRandomVariable
            'This sub is so that the settings in this random variable can be copied to the randomly selected one
            'For each new iteration, the random variable is redefined from the settings of the base case one
            .DistributionType = Me.DistributionType
            .Mean = Me.Mean
            .SD = Me.SD
            .m_LogNormalMu = Me.m_LogNormalMu
            .m_LogNormalSigma = Me.m_LogNormalSigma
            Select Case Me.DistributionType
                Case DistributionTypes.Trapezium
                    .Trapezia = Me.Trapezia
                Case DistributionTypes.CdfArray
                    .m_CdfFromArray = Me.m_CdfFromArray
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Variables with zero Mean and zero SD are dropped. With one left it is copied unchanged,
    ''' before the correlation range check; with none left the result is Normal with Mean and SD
    ''' zero.
    ''' </summary>
    Friend Sub DefineAsSumOfRandomVariables(ByVal RandomVariables As List(Of RandomVariable), ByVal CorrelationCoefficient As Double)
        'positive correlation coefficient signifies need to use Copula theory
        Dim dblVariance, dblSumOfSDs, dblSumOfVariances As Double
        Dim nonZeroRVs As New List(Of RandomVariable)
        For Each RV In RandomVariables
            If Not (RV.Mean = 0 And RV.SD = 0) Then
                nonZeroRVs.Add(RV)
            End If
        Next
        If nonZeroRVs.Count = 1 Then
            'sum only has one data element (that is not zero) - assign this to the new variable directly
            nonZeroRVs(0).CopyAllSettingsTo(Me)
            Exit Sub
        End If
        If CorrelationCoefficient > 1 Or CorrelationCoefficient < -1 Then Throw New ApplicationException("Correlation co-efficients must be between -1 and +1")

        'Assume that the RVs have no bias i.e. the mean of each RV in the sum is not to be adjusted
        Me.Mean = 0 'p143 book 9 13 July 2011
        If CorrelationCoefficient > 0 Then
            For Each RV In nonZeroRVs
                Me.Mean += RV.Mean
                dblSumOfSDs += RV.SD
                dblSumOfVariances += (RV.SD * RV.SD)
            Next
            ' Example: SDs 3 and 4 with r 0.5 give 0.5*49 + 0.5*25 = 37, SD 6.083, matching
            ' 9+16+2*0.5*3*4.
            dblVariance = (CorrelationCoefficient * (dblSumOfSDs * dblSumOfSDs)) + ((1.0 - CorrelationCoefficient) * dblSumOfVariances)
        Else
            For Each RV In nonZeroRVs
                Me.Mean += RV.Mean
                ' r=0 also lands here and gives the plain sum of variances; r=-1 gives zero
                ' variance.
                dblVariance += (1 + CorrelationCoefficient) * (RV.SD * RV.SD) ' Since correlation co-efficient is negative
            Next
        End If
        If Not dblVariance >= 0 Then Throw New FUTUREException("The variance of a sum of random variables must be non-negative. ")
        Me.SD = Math.Sqrt(dblVariance)

        ' Only negative r gives a Normal result; r from 0 to 1 builds the sampled CDF array, whose
        ' values are then rescaled to this Mean and SD.
        If CorrelationCoefficient < 0 Or nonZeroRVs.Count = 0 Then
            DistributionType = DistributionTypes.Normal
        Else
            DistributionType = DistributionTypes.CdfArray
            Call ConstructCdfArrayForSumOfRVs(nonZeroRVs, CorrelationCoefficient)
        End If
    End Sub
    ''' <summary>
    ''' One-factor Gaussian copula: each sample's normal score is sqrt(r)*common + sqrt(1-r)*own, so
    ''' any two scores correlate at r. Each score is mapped through the standard normal CDF and the
    ''' variable's own InvCDF, so every variable keeps its own distribution.
    ''' </summary>
    Private Sub ConstructCdfArrayForSumOfRVs(ByVal RandomVariables As List(Of RandomVariable), ByVal CorrelationCoefficient As Double)
        '****************************************************************************************************
        Dim dblSumRVs(0 To 1000) As Double
        Dim dblAllProbs(0 To 1000) As Double
        Dim rv As RandomVariable
        Dim y, z, mean_SumRVs As Double
        ' A fixed seed makes the sampled array identical on every call with the same inputs.
        Dim rnd As New Random(1359892)
        If CorrelationCoefficient < 0 Or RandomVariables.Count = 0 Then
            Throw New FUTUREException("Bug in copula calculations. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End If
        'Presentation/ spec note: ------------------------------
        'Normally, the definition for a correlation co-efficient is 
        '   rho= [ E(xy) - E(x)E(y) ] / [Var(x)Var(y)]
        'In the more probability theory - matrix Cholensky decomposition view, however, 
        'the definition is
        '   rho = [ E(xy) ] / [Var(x)Var(y)]
        'Both ways are correct -- it depends on how the analysis is set up.
        Dim dblsqrtR = Math.Sqrt(CorrelationCoefficient)
        Dim dblsqrtOneMinusR = Math.Sqrt(1 - CorrelationCoefficient)

        Dim Norm01 As New MathNet.Numerics.Distributions.Normal()
        'Sum the 1001 scenario sample orderings
        Dim diff, sum_sum, sum_diff, sum_sumsq, var_sum, sd_sum, Slope, Intercept As Double
        Dim y2, CorrelationTerm, RV_Sample_standard_normal_Y As Double
        For i As Integer = 0 To 1001 - 1
            sum_sum = 0
            ' Midpoints avoid probabilities 0 and 1: i=0 gives 0.0004995 and i=1000 gives 0.9995.
            dblAllProbs(i) = (CDbl(i) + 0.5) * (1 / 1001)
            z = dblAllProbs(i)
            ' The common factor is stratified rather than random, so its whole range is covered
            ' evenly across the 1001 samples.
            CorrelationTerm = dblsqrtR * Norm01.InverseCumulativeDistribution(z)
            For Each rv In RandomVariables
                y = rnd.NextDouble  ' Get respective x value for this y
                RV_Sample_standard_normal_Y = dblsqrtOneMinusR * Norm01.InverseCumulativeDistribution(y) + CorrelationTerm
                'Find the inverse_CDF value from this individual distribution
                y2 = Norm01.CumulativeDistribution(RV_Sample_standard_normal_Y)
                sum_sum += rv.InvCDF(y2)
            Next
            dblSumRVs(i) = sum_sum
            ' Deviations from the analytic mean are summed instead of raw values to limit
            ' cancellation in the variance.
            diff = sum_sum - Me.Mean
            sum_diff += diff
            sum_sumsq += diff * diff
        Next
        'Calculate variance and standard deviation for the summed distribution
        'Calculate mean_SumRVs and var_sumRVs
        mean_SumRVs = Me.Mean + (sum_diff / 1001)
        ' Sample variance with an n-1 divisor: (sum of d^2 - (sum of d)^2/n)/(n-1).
        var_sum = (sum_sumsq - sum_diff * sum_diff / 1001) / (1001 - 1)
        ' Also catches NaN. The result falls back to Normal with the Mean and SD already set by
        ' the caller.
        If Not var_sum > 0 Then
            'For a sum of RVs to have no variance, then all the RVs must be normally distributed and all must have zero variance. 
            'i.e. all the distributions equal the mean value of the distribution, for all distributions.
            '2 Aug 2010: but this can happen in cases where each RV may have a non-zero variance but is 100% negatively correlated with another RV in the sum.
            DistributionType = DistributionTypes.Normal
            Exit Sub
        End If
        sd_sum = Math.Sqrt(var_sum)
        ' Linear map taking the sample mean and SD to the analytic ones; e.g. sample mean 100, SD
        ' 20, target SD 25 gives slope 1.25 and intercept -25, so 120 maps to 125.
        Slope = SD / sd_sum
        Intercept = Mean - (Slope * mean_SumRVs)
        For i As Integer = 0 To 1001 - 1
            'adjust summed distribution values to match desired variance and mean for final summed distribution
            'y = mx + c where y is the final value of the summed values, mx is the final adjusted value of x here, and c = Intercept
            dblSumRVs(i) = Slope * dblSumRVs(i) + Intercept
        Next
        'Define final aggregated distribution in terms of Cdf
        'Array.Sort sorts in ascending order
        Array.Sort(dblSumRVs)
        m_CdfFromArray = New xyFunction()
        m_CdfFromArray.LoadData(dblSumRVs, dblAllProbs)
    End Sub
    ''' <summary>
    ''' Trapezium variables are not handled here and throw.
    ''' </summary>
    Friend Function CDF(ByVal x As Double) As Double
        Select Case DistributionType
            Case DistributionTypes.Normal
                Return MathNet.Numerics.Distributions.Normal.CDF(Mean, SD, x)
            Case DistributionTypes.LogNormal
                Return MathNet.Numerics.Distributions.LogNormal.CDF(m_LogNormalMu, m_LogNormalSigma, x)
            Case DistributionTypes.CdfArray
                Return m_CdfFromArray.f(x, False, False, Double.NaN)
            Case Else
                Throw New NotImplementedException("Unexpected distribution type - " & Me.DistributionType.ToString)
        End Select
    End Function
    Friend Function InvCDF(ByVal Probability As Double) As Double
        'The inverse cumulative distribution function gives the x value for any probability between 0 and 1
        Select Case DistributionType
            Case DistributionTypes.Normal
                InvCDF = MathNet.Numerics.Distributions.Normal.InvCDF(Mean, SD, Probability)
            Case DistributionTypes.LogNormal
                InvCDF = MathNet.Numerics.Distributions.LogNormal.InvCDF(m_LogNormalMu, m_LogNormalSigma, Probability)
            Case DistributionTypes.Trapezium
                ' Trapezia are in ascending x order, so the first one whose P0 to P1 range holds
                ' the probability answers; a probability outside every range throws.
                For Each Trapezium In Trapezia
                    Dim invCdfVal = Trapezium.InvCDF(Probability)
                    If Not Double.IsNaN(invCdfVal) Then
                        'If the trapezium is a triangle, more than one p1 = p0 are solutions. In those cases, take the trapezium in which x is greatest
                        Return invCdfVal
                    End If
                Next
                Throw New ApplicationException("Unable to calculate inverse cumulative density function.")
            Case DistributionTypes.CdfArray
                Return m_CdfFromArray.InvF(Probability, False, False)
            Case Else
                Throw New NotImplementedException("Unexpected distribution type - " & Me.DistributionType.ToString)
        End Select
    End Function

    ''' <summary>
    ''' Returns {x, cdf, pdf}; probabilities step from 1 down to 0, so with 11 points they are 1.0,
    ''' 0.9 … 0.0; Normal and LogNormal use the midpoints of those steps instead. Fewer than 2
    ''' points would divide by zero, so 11 is used instead.
    ''' </summary>
    Friend Function GetValuesForPlot(Optional ByVal numPoints As Integer = 11) As Double()()
        'It should be OK to hardcode this to 11 as a default, since if the user wants the easy chance model, then they just get the triangle.
        If numPoints < 2 Then numPoints = 11
        Dim ProbArray(0 To numPoints - 1) As Double
        Dim xArray(0 To numPoints - 1) As Double
        Dim DistValArray(0 To numPoints - 1) As Double
        Dim ProbVal, xVal As Double
        For i = 0 To numPoints - 1
            ProbVal = 1 - i / (numPoints - 1)
            ' Normal and LogNormal are unbounded, so probabilities 1 and 0 are avoided.
            If DistributionType = DistributionTypes.Normal Or DistributionType = DistributionTypes.LogNormal Then ProbVal = 1 - (i + 0.5) / numPoints
            ProbArray(i) = ProbVal
            xArray(i) = InvCDF(ProbVal)
        Next
        'Calculate derivative of the CDF function for each point
        Dim CubicSplineMethod = MathNet.Numerics.Interpolation.CubicSpline.InterpolateNatural(xArray, ProbArray)
        For i = 0 To numPoints - 1
            xVal = xArray(i)
            DistValArray(i) = CubicSplineMethod.Differentiate(xVal)
        Next
        GetValuesForPlot = {xArray, ProbArray, DistValArray}
    End Function
    ''' <summary>
    ''' One linear pdf piece f(x)=m*x+c on [x0,x1]; P0 is the cumulative probability at x0, taken
    ''' from the previous piece, and P1 adds this piece's area. Constructing one appends it to the
    ''' parent's list.
    ''' </summary>
    Friend Class PdfTrapezium
        'Class representing a trapezium in Pdf(x)-space
        Private m_x0, m_x1, m_f0, m_f1 As Double
        Private m_P0, m_P1 As Double
        Private m_m, m_c As Double
        Private m_ParentRandomVariable As RandomVariable
        Friend Sub Apply_x_Shift(Shift As Double)
            m_x0 += Shift
            m_x1 += Shift
            ' The slope is unchanged, and the intercept is recomputed so that f(x0) is still f0;
            ' P0 and P1 keep their values because a shift keeps the area.
            m_c = m_f0 - m_m * m_x0
        End Sub
        Friend ReadOnly Property ParentRandomVariable As RandomVariable
            Get
                Return m_ParentRandomVariable
            End Get
        End Property
        Friend ReadOnly Property X0 As Double
            Get
                Return m_x0
            End Get
        End Property
        Friend ReadOnly Property X1 As Double
            Get
                Return m_x1
            End Get
        End Property
        Friend ReadOnly Property Pdf0 As Double
            Get
                Return m_f0
            End Get
        End Property
        Friend ReadOnly Property Pdf1 As Double
            Get
                Return m_f1
            End Get
        End Property
        Friend ReadOnly Property P0 As Double
            Get
                Return m_P0
            End Get
        End Property
        Friend ReadOnly Property P1 As Double
            Get
                Return m_P1
            End Get
        End Property
        Public Sub New(ByVal ParentRv As RandomVariable, ByVal x0_val As Double, ByVal x1_val As Double, ByVal f0_val As Double, ByVal f1_val As Double)
            ' Strict ordering also keeps the slope division below finite.
            If x1_val <= x0_val Then Throw New ApplicationException("x1 in PdfTrapezium needs to be strictly greater than x0. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
            m_x0 = x0_val
            m_x1 = x1_val
            m_f0 = f0_val
            m_f1 = f1_val
            m_m = (m_f1 - m_f0) / (m_x1 - m_x0)
            m_c = m_f0 - m_m * m_x0
            If ParentRv.Trapezia.Count = 0 Then
                m_P0 = 0
            Else
                ' P0 chains from the last piece added, so pieces must be created in ascending x
                ' order.
                m_P0 = ParentRv.Trapezia.Last.P1
            End If
            ParentRv.Trapezia.Add(Me)
            m_ParentRandomVariable = ParentRv
            'To summarise, y1.dblLength + y0.dblLength≈P1-P0
            'where y0 and y1 are prob(dblCrossoverValues) and dblLength is the trapezium's length
            'Hence substituting directly into Trapezium's area, P1-P0=0.5*(m_f1+m_f0)*(m_x1 - m_x0)
            m_P1 = m_P0 + 0.5 * (m_f1 + m_f0) * (m_x1 - m_x0)
        End Sub
        ''' <summary>
        ''' Check: f constant 0.1 on [0,10] gives 0.5*0.1*100 = 5, the mean of a uniform 0 to 10.
        ''' </summary>
        Friend ReadOnly Property IntegralOf_x_f() As Double
            Get
                'Evaluated using symbolab.com:
                'Integral OF x_f between x0 and x1 = 1/3 (m_f1-m_f0) (m_x1^2 + m_x1 m_x0 + m_x0^2) + 1/2 m_f0 (m_x1^2-m_x0^2) -1/2 (m_f1-m_f0) (m_x1+m_x0) m_x0
                Dim Integral_x2_dx As Double = (m_f1 - m_f0) * (m_x1 * m_x1 + m_x1 * m_x0 + m_x0 * m_x0) / 3
                Dim Integral_x_dx As Double = 0.5 * m_f0 * (m_x1 * m_x1 - m_x0 * m_x0)
                Dim Integral_dx As Double = -0.5 * (m_f1 - m_f0) * (m_x1 + m_x0) * m_x0
                Return Integral_x2_dx + Integral_x_dx + Integral_dx
            End Get
        End Property
        ''' <summary>
        ''' Check: f constant 0.1 on [0,10] gives 100/3; minus a mean of 25 this is variance 8.33 =
        ''' 100/12.
        ''' </summary>
        Friend ReadOnly Property IntegralOf_x2_f() As Double
            Get
                Dim Integral_x3_dx As Double = 0.25 * (m_f1 - m_f0) * (m_x1 * m_x1 * m_x1 + m_x1 * m_x1 * m_x0 + m_x1 * m_x0 * m_x0 + m_x0 * m_x0 * m_x0)
                Dim Integral_x2_dx As Double = m_f0 * (m_x1 * m_x1 * m_x1 - m_x0 * m_x0 * m_x0) / 3
                Dim Integral_x_dx As Double = -m_x0 * (m_f1 - m_f0) * (m_x1 * m_x1 + m_x1 * m_x0 + m_x0 * m_x0) / 3
                Return Integral_x3_dx + Integral_x2_dx + Integral_x_dx
            End Get
        End Property
        Friend Function CDF(ByVal x As Double) As Double
            ' No tolerance at the ends here, unlike InvCDF.
            If x < m_x0 Or x > m_x1 Then Return Double.NaN
            Return m_P0 + 0.5 * m_m * (x * x - m_x0 * m_x0) + m_c * (x - m_x0)
        End Function
        Friend Function InvCDF(ByVal Probability As Double) As Double
            'returns x given p<= probability <=p1, using inverse cdf solution paths in integrals and functions of x
            Dim A, B, C, discriminant As Double
            Dim Tolerance As Double
            ' Probabilities within 0.000001 of an end are snapped to it; others return NaN so the
            ' caller tries the next trapezium.
            If Probability < m_P0 Or Probability > m_P1 Then
                If Utilities.IsWithinTolerance(Probability, m_P0, 0.000001) Then
                    Probability = m_P0
                ElseIf Utilities.IsWithinTolerance(Probability, m_P1, 0.000001) Then
                    Probability = m_P1
                Else
                    Return Double.NaN
                End If
            End If
            If Utilities.IsWithinTolerance(m_m, 0, 0.000000000000000001) Then
                'y=mx+c with m=0 only under certain conditions, but these conditions include the trapezium being a rectangle
                'In that case there is a simple analytic solution to the problem
                Return (Probability - m_P0) / m_c + m_x0
            Else
                'solve Pa = Pa(x) for Pa=p and obtain the x solutions. One of these solutions should be within the range for this trapezium.
                A = 0.5 * m_m : B = m_c : C = -0.5 * m_m * X0 * X0 - m_c * X0 + m_P0 - Probability
                ' A negative discriminant gives NaN; both range tests then fail and the
                ' proportional fallback below is used.
                discriminant = Math.Sqrt(B * B - 4 * A * C)
                Dim ProposedInvCdfValue As Double = (-B + discriminant) / (2 * A)
                Tolerance = 0.0000000001
                ' The '+' root is tried first with a tight tolerance; the '-' root is accepted
                ' with the looser one.
                If Not (ProposedInvCdfValue > X0 * (1 - Tolerance) And ProposedInvCdfValue < X1 * (1 + Tolerance)) Then
                    ProposedInvCdfValue = (-B - discriminant) / (2 * A)
                    Tolerance = 0.000001
                End If
                If Not (ProposedInvCdfValue > X0 * (1 - Tolerance) And ProposedInvCdfValue < X1 * (1 + Tolerance)) Then
                    Utilities.WriteToLog("Problem encountered with Trapezium distribution InverseCdf calculation. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ", False, Nothing, Utilities.LogEntry.EntryTypes.Calculation_Problem)
                    Dim ProbRatio As Double = (Probability - m_P0) / (m_P1 - m_P0)
                    'Now locate the x values proportionately to the ProbRatio
                    ProposedInvCdfValue = X0 + ProbRatio * (X1 - X0)
                End If
                Return ProposedInvCdfValue
            End If
        End Function
    End Class
End Class

Friend Class SetOfRandomVariables
    'This class is designed in a way to store a set of random variables which can then be used individually OR aggregated
    'as sum of the RVs in this SetOfRandomVariables object
    Friend IndividualRVs As New List(Of RandomVariable)
    Friend Name As String = "Set of probability distributions"

    Public Sub New(ByVal NameString As String)
        Name = NameString
    End Sub

    ''' <summary>
    ''' Every variable is taken at the same cumulative probability, as if fully dependent. NaN
    ''' results are skipped, so such a variable adds nothing, and an empty set gives 0.
    ''' </summary>
    Friend Function SumOfRVsAtCumProb(ByVal AtCumProb As Double) As Double

        For Each RV In IndividualRVs
            Dim YieldAtCumProb = RV.InvCDF(AtCumProb)
            If Not Double.IsNaN(YieldAtCumProb) Then
                SumOfRVsAtCumProb += YieldAtCumProb
            End If
        Next
    End Function
    ''' <summary>
    ''' Searches only probabilities from 0.001 to 0.999 and relies on the sum rising with
    ''' probability; targets beyond the sums at those ends throw.
    ''' </summary>
    Friend Function CumProbForSumOfRVs(ByVal SumToMatch As Double) As Double
        Dim Min As Double = 0.001
        Dim Max As Double = 0.999
        If SumOfRVsAtCumProb(Min) > SumToMatch Then Throw New ApplicationException("At all probability values, the individual distributions sum up to be greater than the desired total for " & Name)
        If SumOfRVsAtCumProb(Max) < SumToMatch Then Throw New ApplicationException("At all probability values, the individual distributions sum up to be less than the desired total for " & Name)
        Return Utilities.FindXsuchThatfxEqualsC_Secant(AddressOf SumOfRVsAtCumProb, SumToMatch, Min, Max, 0.0000000001)
    End Function
    Friend Sub Delete()
        IndividualRVs.Clear()
    End Sub
End Class

Friend Class ObjectInDistribution
    Implements IComparable
    'A distribution of a number of objects of type Type_To_Be_Distributed
    'Each distribution is made up of a proportion of various of the elements
    'The Type_To_Be_Distributed is sorted so that the lowest value is first. 
    'This is very important, since otherwise it would make a calculation of what element is at a given cumulative probability impossible

    Public Property Weight As Double
    Public Property Value As Double
    Public Property CumulativeWeight_LowerBound As Double
    Public ReadOnly Property CumulativeWeight_UpperBound As Double
        Get
            Return CumulativeWeight_LowerBound + Weight
        End Get
    End Property


    ''' <summary>
    ''' Orders by Value only, and Weight plays no part. The argument must be an ObjectInDistribution
    ''' or DirectCast throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim CompareItemValue As Double = DirectCast(obj, ObjectInDistribution).Value
        If Me.Value < CompareItemValue Then Return (-1)
        If Me.Value = CompareItemValue Then Return 0
        Return 1
    End Function
End Class

''' <summary>
''' Fixed capacity of UpperBound+1 items. Call UpdateOrdering after the last Add and before any
''' lookup.
''' </summary>
Friend Class Distribution(Of T As ObjectInDistribution)
    Dim Contents() As T
    Dim m_SumOfWeights As Double
    Dim m_Count As Integer
    Public Sub New(ByVal UpperBound As Integer)
        ReDim Contents(0 To UpperBound)
    End Sub
    Friend Sub Add(NewItem As T)
        Contents(m_Count) = NewItem
        m_Count += 1
    End Sub
    Friend Sub UpdateOrdering()
        ' Trims the array to the items added, so any later Add throws.
        ReDim Preserve Contents(0 To m_Count - 1)
        Array.Sort(Contents)
        m_SumOfWeights = 0
        For Each Item In Contents
            ' Example: weights 2, 3 and 5 after sorting give lower bounds 0, 2 and 5 and a total
            ' of 10.
            Item.CumulativeWeight_LowerBound = m_SumOfWeights
            m_SumOfWeights += Item.Weight
        Next
    End Sub
    Friend Function GetObjectAtCumulativeProbability(CumProb As Double) As T
        If Not (CumProb >= 0 And CumProb <= 1) Then Throw New ApplicationException("Cumulative probability must be between 0 and 1.")
        ' Returns the last item whose lower bound does not exceed CumProb*total; with the weights
        ' above, 0.45 gives 4.5, the second item, and 1 gives 10, the third.
        Dim SumOfWeightsTargetValue = CumProb * m_SumOfWeights
        Dim LowerBoundIndex As Integer = 0, UpperBoundIndex As Integer = Contents.Count - 1, CurrentGuess As Integer
        'The binary chop search algorithm is a simplistic recursion function with its edge/ end case in this case set as a while statement
        While LowerBoundIndex < UpperBoundIndex - 1
            CurrentGuess = (UpperBoundIndex + LowerBoundIndex) \ 2
            If Contents(CurrentGuess).CumulativeWeight_LowerBound <= SumOfWeightsTargetValue Then
                LowerBoundIndex = CurrentGuess
            Else
                UpperBoundIndex = CurrentGuess
            End If
        End While
        ' The loop never tests the upper index itself, so it is checked here; this also covers a
        ' single item.
        If Contents(UpperBoundIndex).CumulativeWeight_LowerBound <= SumOfWeightsTargetValue Then
            LowerBoundIndex = UpperBoundIndex
        End If
        'This means the correct solution is Contents(LowerBoundIndex)
        Return Contents(LowerBoundIndex)
    End Function

End Class
