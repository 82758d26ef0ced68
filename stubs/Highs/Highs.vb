' Stand-in for the HiGHS linear solver's .NET wrapper (Highs namespace): it keeps the calls FUTURE makes
' (HighsModel, HighsLpSolver.setOptionValue/passLp/run/GetModelStatus/getSolution) and solves the
' linear programme itself with a plain two-phase bounded-variable simplex on a dense tableau (Dantzig's
' rule, with Bland's rule through degenerate stretches against cycling). Both solver options run it.
Namespace Highs

    Public Enum HighsObjectiveSense
        kMinimize = 1
        kMaximize = -1
    End Enum

    Public Enum HighsMatrixFormat
        kColwise = 1
        kRowwise = 2
    End Enum

    Public Enum HighsModelStatus
        kNotset = 0
        kModelError = 2
        kOptimal = 7
        kInfeasible = 8
        kUnbounded = 10
        kIterationLimit = 14
    End Enum

    Public Enum HighsStatus
        kError = -1
        kOk = 0
        kWarning = 1
    End Enum

    ''' <summary>A linear programme: column costs and bounds, row bounds and the constraint matrix.</summary>
    Public Class HighsModel
        Public sense As HighsObjectiveSense = HighsObjectiveSense.kMinimize
        Public offset As Double
        Public colcost As Double()
        Public collower As Double()
        Public colupper As Double()
        Public rowlower As Double()
        Public rowupper As Double()
        Public a_format As HighsMatrixFormat = HighsMatrixFormat.kColwise
        Public astart As Integer()
        Public aindex As Integer()
        Public avalue As Double()
    End Class

    Public Class HighsSolution
        Public colvalue As Double()
    End Class

    Public Class HighsLpSolver

        ' Bounds at or beyond this magnitude are infinite, as in HiGHS.
        Private Const Infinite As Double = 1.0E+20
        Private Const Eps As Double = 1.0E-9
        Private ReadOnly m_Options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private m_Model As HighsModel
        Private m_Status As HighsModelStatus = HighsModelStatus.kNotset
        Private m_Solution As New HighsSolution

        Public Function setOptionValue(name As String, value As String) As HighsStatus
            m_Options(name) = value
            Return HighsStatus.kOk
        End Function

        Public Function passLp(model As HighsModel) As HighsStatus
            m_Model = model
            m_Status = HighsModelStatus.kNotset
            Return HighsStatus.kOk
        End Function

        Public Function GetModelStatus() As HighsModelStatus
            Return m_Status
        End Function

        Public Function getSolution() As HighsSolution
            Return m_Solution
        End Function

        Private Shared Function Bound(values As Double(), i As Integer, def As Double) As Double
            If values Is Nothing OrElse i >= values.Length Then Return def
            Dim v = values(i)
            If v >= Infinite Then Return Double.PositiveInfinity
            If v <= -Infinite Then Return Double.NegativeInfinity
            Return v
        End Function

        Public Function run() As HighsStatus
            Dim m = m_Model
            If m Is Nothing Then m_Status = HighsModelStatus.kModelError : Return HighsStatus.kError
            Dim nCol As Integer = If(m.colcost Is Nothing, 0, m.colcost.Length)
            Dim nRow As Integer = If(m.rowlower Is Nothing, 0, m.rowlower.Length)
            Dim smallValue As Double = 0
            Dim sv As String = Nothing
            If m_Options.TryGetValue("small_matrix_value", sv) Then Double.TryParse(sv, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, smallValue)

            ' Dense rows of A from the given matrix.
            Dim Mat(nRow - 1)() As Double
            For r = 0 To nRow - 1 : Mat(r) = New Double(nCol - 1) {} : Next
            If m.astart IsNot Nothing Then
                Dim nOuter = If(m.a_format = HighsMatrixFormat.kRowwise, nRow, nCol)
                Dim nnz = If(m.aindex Is Nothing, 0, m.aindex.Length)
                For o = 0 To nOuter - 1
                    Dim kEnd = If(o + 1 < m.astart.Length, m.astart(o + 1), nnz)
                    For k = m.astart(o) To kEnd - 1
                        Dim v = m.avalue(k)
                        If Math.Abs(v) <= smallValue Then Continue For
                        If m.a_format = HighsMatrixFormat.kRowwise Then Mat(o)(m.aindex(k)) += v Else Mat(m.aindex(k))(o) += v
                    Next
                Next
            End If

            ' Each column x becomes shift + sign * (y_p - y_n) with y >= 0; y_n exists only for free
            ' columns, and y_p of a column bounded on both sides has upper bound up - lo.
            Dim shift(nCol - 1) As Double, sign(nCol - 1) As Double, posIdx(nCol - 1) As Integer, negIdx(nCol - 1) As Integer
            Dim ubList As New List(Of Double)
            For j = 0 To nCol - 1
                Dim lo = Bound(m.collower, j, 0), up = Bound(m.colupper, j, Double.PositiveInfinity)
                If lo > up Then m_Status = HighsModelStatus.kInfeasible : Return HighsStatus.kOk
                negIdx(j) = -1 : sign(j) = 1 : posIdx(j) = ubList.Count
                If Not Double.IsInfinity(lo) Then
                    shift(j) = lo : ubList.Add(up - lo)
                ElseIf Not Double.IsInfinity(up) Then
                    shift(j) = up : sign(j) = -1 : ubList.Add(Double.PositiveInfinity)
                Else
                    negIdx(j) = posIdx(j) + 1 : ubList.Add(Double.PositiveInfinity) : ubList.Add(Double.PositiveInfinity)
                End If
            Next
            Dim nY = ubList.Count

            ' Constraint list over y: coefficients, kind (-1 <=, 0 =, 1 >=) and right-hand side.
            Dim rows As New List(Of Tuple(Of Double(), Integer, Double))
            For r = 0 To nRow - 1
                Dim coef(nY - 1) As Double, constant As Double = 0
                For j = 0 To nCol - 1
                    Dim a = Mat(r)(j)
                    If a = 0 Then Continue For
                    constant += a * shift(j)
                    coef(posIdx(j)) += a * sign(j)
                    If negIdx(j) >= 0 Then coef(negIdx(j)) -= a
                Next
                Dim lo = Bound(m.rowlower, r, Double.NegativeInfinity), up = Bound(m.rowupper, r, Double.PositiveInfinity)
                If lo > up + Eps Then m_Status = HighsModelStatus.kInfeasible : Return HighsStatus.kOk
                If Not Double.IsInfinity(lo) AndAlso Not Double.IsInfinity(up) AndAlso Math.Abs(up - lo) <= Eps Then
                    rows.Add(Tuple.Create(coef, 0, lo - constant))
                Else
                    If Not Double.IsInfinity(lo) Then rows.Add(Tuple.Create(coef, 1, lo - constant))
                    If Not Double.IsInfinity(up) Then rows.Add(Tuple.Create(coef, -1, up - constant))
                End If
            Next

            ' Objective over y, always minimised.
            Dim dir As Double = If(m.sense = HighsObjectiveSense.kMaximize, -1, 1)
            Dim cost(nY - 1) As Double, costConst As Double = m.offset
            For j = 0 To nCol - 1
                Dim c = If(j < m.colcost.Length, m.colcost(j), 0)
                costConst += c * shift(j)
                cost(posIdx(j)) += dir * c * sign(j)
                If negIdx(j) >= 0 Then cost(negIdx(j)) -= dir * c
            Next

            Dim y(nY - 1) As Double
            m_Status = SolveStandard(rows, cost, ubList.ToArray, nY, y)
            If m_Status <> HighsModelStatus.kOptimal Then Return HighsStatus.kOk

            Dim x(nCol - 1) As Double
            For j = 0 To nCol - 1
                x(j) = shift(j) + sign(j) * y(posIdx(j)) - If(negIdx(j) >= 0, y(negIdx(j)), 0)
            Next
            m_Solution = New HighsSolution With {.colvalue = x}
            Return HighsStatus.kOk
        End Function

        ''' <summary>
        ''' Minimises cost·y subject to the rows and 0 &lt;= y &lt;= ub by the two-phase bounded-variable
        ''' tableau simplex. A variable standing at its upper bound is complemented (y = ub - y'), so
        ''' every nonbasic variable stands at zero.
        ''' </summary>
        Private Shared Function SolveStandard(rows As List(Of Tuple(Of Double(), Integer, Double)), cost As Double(), ub As Double(), nY As Integer, y As Double()) As HighsModelStatus
            Dim nR = rows.Count
            ' Columns: y, one slack/surplus for each inequality, one artificial for each >= or = row.
            Dim nSlack = rows.Where(Function(rw) rw.Item2 <> 0).Count
            Dim nArt = 0
            For Each rw In rows
                Dim needsArt = If(rw.Item3 >= 0, rw.Item2 >= 0, rw.Item2 <= 0)
                If needsArt Then nArt += 1
            Next
            Dim nTot = nY + nSlack + nArt
            Dim T(nR)() As Double ' last row is the objective; last column the right-hand side
            For i = 0 To nR : T(i) = New Double(nTot) {} : Next
            Dim basis(nR - 1) As Integer
            Dim isArt(nTot) As Boolean, flipped(nTot) As Boolean, colUb(nTot) As Double
            For j = 0 To nTot : colUb(j) = If(j < nY, ub(j), Double.PositiveInfinity) : Next
            Dim s = nY, aCol = nY + nSlack
            For i = 0 To nR - 1
                Dim coef = rows(i).Item1, kind = rows(i).Item2, rhs = rows(i).Item3
                Dim flip As Double = If(rhs < 0, -1, 1)
                For j = 0 To nY - 1 : T(i)(j) = flip * coef(j) : Next
                T(i)(nTot) = flip * rhs
                Dim slackCol = -1
                If kind <> 0 Then
                    slackCol = s : T(i)(s) = flip * If(kind < 0, 1, -1) : s += 1
                End If
                If slackCol >= 0 AndAlso T(i)(slackCol) > 0 Then
                    basis(i) = slackCol
                Else
                    T(i)(aCol) = 1 : isArt(aCol) = True : basis(i) = aCol : aCol += 1
                End If
            Next

            ' Phase one: minimise the sum of artificials.
            If nArt > 0 Then
                For j = 0 To nTot : T(nR)(j) = 0 : Next
                For i = 0 To nR - 1
                    If isArt(basis(i)) Then
                        For j = 0 To nTot
                            If Not isArt(j) Then T(nR)(j) -= T(i)(j)
                        Next
                    End If
                Next
                If Iterate(T, basis, nR, nTot, isArt, flipped, colUb, False) <> HighsModelStatus.kOptimal Then Return HighsModelStatus.kIterationLimit
                If -T(nR)(nTot) > 0.000001 * (1 + rows.Sum(Function(r) Math.Abs(r.Item3))) Then Return HighsModelStatus.kInfeasible
                ' Drive remaining artificials (all at zero) out of the basis where possible.
                For i = 0 To nR - 1
                    If isArt(basis(i)) Then
                        For j = 0 To nTot - 1
                            If Not isArt(j) AndAlso Math.Abs(T(i)(j)) > Eps Then Pivot(T, basis, i, j, nR, nTot) : Exit For
                        Next
                    End If
                Next
            End If

            ' Phase two: the real objective in reduced form, in terms of the complemented columns.
            For j = 0 To nTot : T(nR)(j) = 0 : Next
            For j = 0 To nY - 1
                T(nR)(j) = If(flipped(j), -cost(j), cost(j))
                If flipped(j) Then T(nR)(nTot) -= cost(j) * colUb(j)
            Next
            For i = 0 To nR - 1
                Dim cb = T(nR)(basis(i))
                If cb <> 0 Then
                    For j = 0 To nTot : T(nR)(j) -= cb * T(i)(j) : Next
                End If
            Next
            Dim status = Iterate(T, basis, nR, nTot, isArt, flipped, colUb, True)
            If status <> HighsModelStatus.kOptimal Then Return status
            For j = 0 To nY - 1 : y(j) = If(flipped(j), colUb(j), 0) : Next
            For i = 0 To nR - 1
                Dim b = basis(i)
                If b < nY Then y(b) = If(flipped(b), colUb(b) - T(i)(nTot), T(i)(nTot))
            Next
            Return HighsModelStatus.kOptimal
        End Function

        ''' <summary>Runs simplex steps until optimal, unbounded or out of iterations.</summary>
        Private Shared Function Iterate(T As Double()(), basis As Integer(), nR As Integer, nTot As Integer, isArt As Boolean(),
                                        flipped As Boolean(), colUb As Double(), phaseTwo As Boolean) As HighsModelStatus
            Dim maxIter = 50 * (nR + nTot) + 1000
            Dim useBland As Boolean = False, degenerate As Integer = 0
            For iter = 1 To maxIter
                ' The most negative reduced cost enters (Dantzig); after a run of degenerate
                ' pivots Bland's rule (lowest index) takes over until one improves, so it cannot cycle.
                Dim enter = -1
                For j = 0 To nTot - 1
                    If phaseTwo AndAlso isArt(j) Then Continue For
                    If T(nR)(j) < -Eps AndAlso (enter < 0 OrElse T(nR)(j) < T(nR)(enter)) Then
                        enter = j
                        If useBland Then Exit For
                    End If
                Next
                If enter < 0 Then Return HighsModelStatus.kOptimal
                ' The entering variable rises until it reaches its own bound or a basic variable
                ' reaches zero (positive entry) or its upper bound (negative entry).
                Dim leave = -1, leaveAtUpper = False, best = colUb(enter)
                For i = 0 To nR - 1
                    Dim a = T(i)(enter), ratio As Double, atUpper As Boolean
                    If a > Eps Then
                        ratio = T(i)(nTot) / a : atUpper = False
                    ElseIf a < -Eps AndAlso Not Double.IsInfinity(colUb(basis(i))) Then
                        ratio = (colUb(basis(i)) - T(i)(nTot)) / -a : atUpper = True
                    Else
                        Continue For
                    End If
                    If ratio < best - Eps OrElse (leave >= 0 AndAlso Math.Abs(ratio - best) <= Eps AndAlso basis(i) < basis(leave)) Then
                        best = ratio : leave = i : leaveAtUpper = atUpper
                    End If
                Next
                If Double.IsInfinity(best) Then Return HighsModelStatus.kUnbounded
                If best <= Eps Then degenerate += 1 Else degenerate = 0
                useBland = degenerate > 50
                If leave < 0 Then
                    Complement(T, nR, nTot, enter, colUb(enter), flipped)
                Else
                    If leaveAtUpper Then
                        ' The leaving variable goes to its upper bound: complement it in its row.
                        Dim rowL = T(leave), b = basis(leave)
                        For j = 0 To nTot - 1
                            If j <> b Then rowL(j) = -rowL(j)
                        Next
                        rowL(nTot) = colUb(b) - rowL(nTot)
                        flipped(b) = Not flipped(b)
                    End If
                    Pivot(T, basis, leave, enter, nR, nTot)
                End If
            Next
            Return HighsModelStatus.kIterationLimit
        End Function

        ''' <summary>Substitutes y = u - y' for the nonbasic column c, moving it to its other bound.</summary>
        Private Shared Sub Complement(T As Double()(), nR As Integer, nTot As Integer, c As Integer, u As Double, flipped As Boolean())
            For i = 0 To nR
                Dim a = T(i)(c)
                If a = 0 Then Continue For
                T(i)(nTot) -= a * u
                T(i)(c) = -a
            Next
            flipped(c) = Not flipped(c)
        End Sub

        Private Shared Sub Pivot(T As Double()(), basis As Integer(), r As Integer, c As Integer, nR As Integer, nTot As Integer)
            ' Only the nonzero entries of the pivot row change the other rows.
            Dim rowR = T(r), p = rowR(c)
            Dim nz(nTot) As Integer, nNz = 0
            For j = 0 To nTot
                If rowR(j) <> 0 Then rowR(j) /= p : nz(nNz) = j : nNz += 1
            Next
            For i = 0 To nR
                If i = r Then Continue For
                Dim rowI = T(i), f = rowI(c)
                If f = 0 Then Continue For
                For k = 0 To nNz - 1
                    Dim j = nz(k)
                    rowI(j) -= f * rowR(j)
                Next
                rowI(c) = 0
            Next
            basis(r) = c
        End Sub
    End Class
End Namespace
