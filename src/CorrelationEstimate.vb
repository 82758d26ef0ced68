Imports MathNet.Numerics.Statistics

''' <summary>
''' Measures how closely two dated series move together and how much that figure should count,
''' based on how many dates they share.
''' </summary>
Public Class CorrelationEstimate
    Private m_CorrelationValue As Double = Double.NaN
    Private m_SampleSize As Integer = 0

    ''' <summary>
    ''' Both date arrays must be sorted ascending, and Dates_B must hold at least one date.
    ''' Returns True only when at least two pairs survive filtering and Pearson gives a number.
    ''' </summary>
    Friend Function CalculateFromTimeSeries(Dates_A() As Date, Values_A() As Double, Dates_B() As Date, Values_B() As Double, OmitZeros As Boolean) As Boolean
        Dim Successful = False

        Dim ValueList_A As New List(Of Double)
        Dim ValueList_B As New List(Of Double)

        m_SampleSize = 0

        'Using full inner join
        Dim iDate As Integer
        Dim iDateB As Integer = 0
        Dim iUpper_A As Integer = Dates_A.GetUpperBound(0)
        Dim iUpper_B As Integer = Dates_B.GetUpperBound(0)
        For iDate = 0 To Dates_A.GetUpperBound(0)
            Dim ValueDate As Date = Dates_A(iDate)
            ' iDateB never moves back, so each B date is scanned once. It stops at the last
            ' index so the lookup below stays in range.
            Do While iDateB < iUpper_B And Dates_B(iDateB) < ValueDate
                iDateB += 1
            Loop

            ' A repeated date in A pairs again with the same B entry, because iDateB is not
            ' advanced on a match.
            If Dates_B(iDateB) = ValueDate Then

                Dim ValueA As Double = Values_A(iDate)
                Dim ValueB As Double = Values_B(iDateB)

                '(i) making sure valueA & ValueB are OK and (ii) if OmitZeroes then avoiding zeros.
                If IsInfinityOrNaN(ValueA) Or IsInfinityOrNaN(ValueB) Or (OmitZeros And (ValueA = 0 Or ValueB = 0)) Then
                    'One of the values has a problem so we omit that pair.
                Else
                    'Add matching data pair to the lists
                    m_SampleSize += 1
                    ValueList_A.Add(Values_A(iDate))
                    ValueList_B.Add(Values_B(iDateB))
                End If

            End If
        Next

        ' A single pair cannot give a correlation, so one or zero pairs report failure.
        If m_SampleSize > 1 Then
            m_CorrelationValue = Correlation.Pearson(ValueList_A, ValueList_B)
            If Not Double.IsNaN(m_CorrelationValue) Then Successful = True
        End If

        Return Successful
    End Function

    Friend ReadOnly Property CorrelationValue As Double
        Get
            Return m_CorrelationValue
        End Get
    End Property

    Friend ReadOnly Property Weight As Double
        Get
            Dim CorrelationWeight As Double
            ' Example: 50 pairs give 1/(1+1) = 0.5, and 1000 pairs give 1/1.05, about 0.952.
            If m_SampleSize > 1 Then
                'Chosen because weigth gradually increases to 1 for a sample size of 1000
                CorrelationWeight = 1 / (1 + 50 / m_SampleSize)
            Else
                CorrelationWeight = 0
            End If
            Return CorrelationWeight
        End Get
    End Property

End Class
