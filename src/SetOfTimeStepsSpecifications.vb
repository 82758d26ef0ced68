''' <summary>
''' The calculation time steps of a model: a start date and a list of intervals, each ending at its
''' EndDate and cut into primary (report) steps of PrimaryStepLength units, each primary step split
''' into NumberOfSubstepsPerPrimaryStep calculation steps. Stored in TimeStepsSpecifications, one
''' row per interval.
''' </summary>
Public Class SetOfTimeStepsSpecifications

    ''' <summary>
    ''' One interval of the set. Creating it appends it to the given set.
    ''' </summary>
    Public Class TimeStepsSpecification
        Public EndDate As Date
        Public StepLengthUnit As DateInterval = DateInterval.Month
        Public PrimaryStepLength As Double = 1
        Public NumberOfSubstepsPerPrimaryStep As Integer = 1

        Public Sub New(ByVal Parent_Set As SetOfTimeStepsSpecifications)
            Parent_Set.Specifications.Add(Me)
            Parent_Set.ClearArraysOfStepDates()
        End Sub

        ''' <summary>
        ''' The end of the primary step starting at StepStart, not beyond EndDate.
        ''' </summary>
        Friend Function EndOfPrimaryStep(ByVal StepStart As Date) As Date
            Dim Length As Double = If(PrimaryStepLength > 0, PrimaryStepLength, 1)
            Dim StepEnd As Date
            Select Case StepLengthUnit
                Case DateInterval.Day
                    StepEnd = StepStart.AddDays(Length)
                Case DateInterval.WeekOfYear, DateInterval.Weekday
                    StepEnd = StepStart.AddDays(7 * Length)
                Case DateInterval.Year
                    StepEnd = StepStart.AddYears(Math.Max(1, CInt(Length)))
                Case DateInterval.Quarter
                    StepEnd = StepStart.AddMonths(3 * Math.Max(1, CInt(Length)))
                Case Else
                    StepEnd = StepStart.AddMonths(Math.Max(1, CInt(Length)))
            End Select
            If StepEnd > EndDate Then StepEnd = EndDate
            Return StepEnd
        End Function
    End Class

    Public Event StartDateChanged(ByVal sender As Object, ByVal e As FutureEventArgs)

    Private m_StartDate As Date
    Private m_EndDate As Date
    Public ReadOnly Specifications As New List(Of TimeStepsSpecification)
    Private m_DatesOfAllSteps As Date()
    Private m_ThisStepInAllStepsIsPrimary As Boolean()
    Private m_DatesOfAllPrimarySteps As Date()

    Public Sub New()
    End Sub

    Public Property StartDate As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As Date)
            If value = m_StartDate Then Exit Property
            m_StartDate = value
            ClearArraysOfStepDates()
            RaiseEvent StartDateChanged(Me, New FutureEventArgs(Me))
        End Set
    End Property

    ''' <summary>
    ''' The end of the last interval. Setting it moves the last interval's end too.
    ''' </summary>
    Public Property EndDate As Date
        Get
            If Specifications.Count > 0 Then Return Specifications.Last.EndDate
            Return m_EndDate
        End Get
        Set(ByVal value As Date)
            m_EndDate = value
            If Specifications.Count > 0 Then Specifications.Last.EndDate = value
            ClearArraysOfStepDates()
        End Set
    End Property

    Friend Sub ClearArraysOfStepDates()
        m_DatesOfAllSteps = Nothing
        m_ThisStepInAllStepsIsPrimary = Nothing
        m_DatesOfAllPrimarySteps = Nothing
    End Sub

    ''' <summary>
    ''' Index 0 holds the start date; each later index the end of one calculation step, flagged
    ''' when it also ends a primary step. Substeps share their primary step evenly, in whole days.
    ''' </summary>
    Public Sub CreateArraysOfAllStepDates()
        Dim AllDates As New List(Of Date) From {StartDate}
        Dim IsPrimary As New List(Of Boolean) From {True}
        Dim Current As Date = StartDate
        For Each Spec As TimeStepsSpecification In Specifications
            Do While Current < Spec.EndDate
                Dim PrimaryEnd As Date = Spec.EndOfPrimaryStep(Current)
                Dim Substeps As Integer = Math.Max(1, Spec.NumberOfSubstepsPerPrimaryStep)
                Dim TotalDays As Double = (PrimaryEnd - Current).TotalDays
                For k As Integer = 1 To Substeps - 1
                    Dim SubstepEnd As Date = Current.AddDays(Math.Round(TotalDays * k / Substeps))
                    If SubstepEnd > AllDates.Last AndAlso SubstepEnd < PrimaryEnd Then
                        AllDates.Add(SubstepEnd)
                        IsPrimary.Add(False)
                    End If
                Next
                AllDates.Add(PrimaryEnd)
                IsPrimary.Add(True)
                Current = PrimaryEnd
            Loop
        Next
        m_DatesOfAllSteps = AllDates.ToArray
        m_ThisStepInAllStepsIsPrimary = IsPrimary.ToArray
        m_DatesOfAllPrimarySteps = (From i In Enumerable.Range(0, AllDates.Count) Where IsPrimary(i) Select AllDates(i)).ToArray
    End Sub

    Public ReadOnly Property DatesOfAllSteps As Date()
        Get
            If m_DatesOfAllSteps Is Nothing Then CreateArraysOfAllStepDates()
            Return m_DatesOfAllSteps
        End Get
    End Property

    Public ReadOnly Property ThisStepInAllStepsIsPrimary As Boolean()
        Get
            If m_ThisStepInAllStepsIsPrimary Is Nothing Then CreateArraysOfAllStepDates()
            Return m_ThisStepInAllStepsIsPrimary
        End Get
    End Property

    Public ReadOnly Property DatesOfAllPrimarySteps As Date()
        Get
            If m_DatesOfAllPrimarySteps Is Nothing Then CreateArraysOfAllStepDates()
            Return m_DatesOfAllPrimarySteps
        End Get
    End Property

    ''' <summary>
    ''' Upper index of DatesOfAllSteps, i.e. the number of calculation steps.
    ''' </summary>
    Public ReadOnly Property NumberOfAllSteps As Integer
        Get
            Return DatesOfAllSteps.GetUpperBound(0)
        End Get
    End Property

    Public ReadOnly Property NumberOfPrimarySteps As Integer
        Get
            Return DatesOfAllPrimarySteps.GetUpperBound(0)
        End Get
    End Property

    ''' <summary>
    ''' Replaces the intervals with the rows read from TimeStepsSpecifications, ordered by EndDate.
    ''' A table without rows leaves the set unchanged.
    ''' </summary>
    Friend Sub ReadSpecificationsFromDataTable(ByVal Table As DataTable)
        If Table Is Nothing OrElse Table.Rows.Count = 0 Then Exit Sub
        Specifications.Clear()
        StartDate = RemoveDBNullsFromDate(Table.Rows(0)("StartDate"), StartDate)
        For Each Row As DataRow In Table.Rows
            Dim Spec As New TimeStepsSpecification(Me)
            Spec.EndDate = RemoveDBNullsFromDate(Row("EndDate"), StartDate)
            Dim UnitName As String = RemoveDBNullsFromString(Row("StepLengthUnit"), "Month")
            Dim Unit As DateInterval = DateInterval.Month
            If [Enum].TryParse(UnitName, True, Unit) Then Spec.StepLengthUnit = Unit
            Spec.PrimaryStepLength = RemoveDBNulls(Row("PrimaryStepLength"), 1.0)
            Spec.NumberOfSubstepsPerPrimaryStep = CInt(RemoveDBNulls(Row("SubstepsPerPrimaryStep"), 1.0))
        Next
        m_EndDate = EndDate
        ClearArraysOfStepDates()
    End Sub

    Friend Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        Dim Insertion As New SqlInsertion(Database)
        With Insertion
            .TableName = "TimeStepsSpecifications"
            .AddField("Run", RunID, FutureDataType.ftString)
            .AddField("StartDate", StartDate, FutureDataType.ftDate)
            .AddField("EndDate", Nothing, FutureDataType.ftDate)
            .AddField("StepLengthUnit", Nothing, FutureDataType.ftString)
            .AddField("PrimaryStepLength", Nothing, FutureDataType.ftdouble)
            .AddField("SubstepsPerPrimaryStep", Nothing, FutureDataType.ftInteger)
            Dim IntervalStart As Date = StartDate
            For Each Spec As TimeStepsSpecification In Specifications
                .ChangeValue("StartDate", IntervalStart)
                .ChangeValue("EndDate", Spec.EndDate)
                .ChangeValue("StepLengthUnit", Spec.StepLengthUnit.ToString)
                .ChangeValue("PrimaryStepLength", Spec.PrimaryStepLength)
                .ChangeValue("SubstepsPerPrimaryStep", Spec.NumberOfSubstepsPerPrimaryStep)
                .SubmitCurrentValuesToGroup()
                IntervalStart = Spec.EndDate
            Next
            .SubmitGroup()
        End With
    End Sub

    ''' <summary>
    ''' Makes another set the same as this one: start date and a copy of each interval.
    ''' </summary>
    Friend Sub CopySettingTo(ByVal AnotherSet As SetOfTimeStepsSpecifications)
        AnotherSet.Specifications.Clear()
        For Each Spec As TimeStepsSpecification In Specifications
            Dim NewSpec As New TimeStepsSpecification(AnotherSet)
            NewSpec.EndDate = Spec.EndDate
            NewSpec.StepLengthUnit = Spec.StepLengthUnit
            NewSpec.PrimaryStepLength = Spec.PrimaryStepLength
            NewSpec.NumberOfSubstepsPerPrimaryStep = Spec.NumberOfSubstepsPerPrimaryStep
        Next
        AnotherSet.EndDate = EndDate
        AnotherSet.StartDate = StartDate
        AnotherSet.ClearArraysOfStepDates()
    End Sub

End Class
