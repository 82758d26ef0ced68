''' <summary>
''' Collects one named output of a spreadsheet calculation, step by step, into a production profile
''' and then writes it to the run's database. Initialise runs first and creates ResultsProfile,
''' sized to the run's calculation steps. ReadFromSpreadsheet is then called once per step: it
''' stores the values at SsgRange against the calculation's CurrentReadWriteStep and builds
''' cumulatives and operating days from the previous step. WriteResultsToDatabase passes the profile
''' through GetReportingProfile, which resamples it onto report dates when they differ from the
''' calculation steps. Each output is listed both in the parent model's SpreadsheetOutputs and in
''' its parent calculation's.
''' </summary>
Public Class SpreadsheetOutput
    Inherits SpreadsheetInOrOutPut
    Public Sub New(Parent_Calculation As SpreadsheetCalculation, OutputName As String)
        MyBase.New(Parent_Calculation.ParentModel, OutputName)
        ' The calculation field is assigned before the self-registration call, which adds this
        ' output to the calculation's SpreadsheetOutputs.
        m_ParentCalculation = Parent_Calculation
        Call AddMeToCollectionOfParentCalculation()
    End Sub
    ''' <summary>
    ''' This is the model-wide list of outputs, separate from the calculation's own list that
    ''' AddMeToCollectionOfParentCalculation fills.
    ''' </summary>
    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            Return ParentModel.SpreadsheetOutputs
        End Get
    End Property
    Protected Overrides Sub AddMeToCollectionOfParentCalculation()
        ParentCalculation.SpreadsheetOutputs.Add(Me)
    End Sub

    Public Property ParentCalculationName As String
        Get
            Return ParentCalculation.Name
        End Get
        Set(value As String)
            ' Only a different name triggers a lookup, which moves the output to whichever
            ' calculation the model finds under that name; an equal name leaves the parent
            ' unchanged.
            If ParentCalculation.Name <> value Then
                ParentCalculation = ParentModel.SpreadsheetCalculationFoundFromName(value, True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Leaves m_ParentCalculation unset and registers the output with no calculation.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Holds one point per calculation step; Initialise creates it and ReadFromSpreadsheet fills
    ''' it.
    ''' </summary>
    Private m_ResultsProfile As DatabaseProductionProfile
    Public ReadOnly Property ResultsProfile As DatabaseProductionProfile
        Get
            Return m_ResultsProfile
        End Get
    End Property

    Public Function GetReportingProfile() As DatabaseProductionProfile
        ' If the report step array has the same upper bound as the calculation step count,
        ' ResultsProfile itself is returned, not a copy. Otherwise a new profile is built whose
        ' dates are the report steps, and a subset of the results is copied onto them. For
        ' example, 12 calculation steps with report steps 0 to 4 give a five-point profile dated
        ' by ReportStepArray.
        Dim UpperStep As Integer = ParentModel.MeAsForecastRun.ReportStepArray.GetUpperBound(0)
        If UpperStep = ParentModel.MeAsForecastRun.NumberOfCalculationSteps Then
            Return ResultsProfile
        Else
            'Need to reinterpolate and sub-sample the Results Profile which will normally be at the calculation step
            '_____________________________________________________________________________________________________
            'Reporting steps have been used and Report dates shorter than the sub-seqent gap are likely to have reporting periods of zero length
            'AND therefore have all rates as zero
            'Also, Cumulative differences will be zero.
            Dim ProfileToReturn As New DatabaseProductionProfile
            With ProfileToReturn
                .EntityName = Name
                .SetParentRunName(ParentModel.Name)
                ' The resampled profile derives its rates from cumulative differences, unlike the
                ' calculation-step profile that Initialise builds with this flag set to False.
                .RatesCalculatedFromCumulatives = True
                .ReDimArrays(UpperStep, False)
                For i = 0 To UpperStep
                    .Dates(i) = ParentModel.MeAsForecastRun.ReportStepArray(i)
                Next
                ResultsProfile.CopyArraysToProfileWithSubSetOfDates(ProfileToReturn)
            End With
            Return ProfileToReturn
        End If
    End Function


    Protected Overrides Sub Delete_EntitySpecific()
        'Spreadsheet Cases.
        If m_ParentCalculation IsNot Nothing Then
            m_ParentCalculation.SpreadsheetOutputs.Remove(Me)
            m_ParentCalculation = Nothing
        End If
    End Sub

    Enum OutputTypes
        ProfileRatesPerCalendarDay
        Cashflow
    End Enum

    ''' <summary>
    ''' Starts at ProfileRatesPerCalendarDay, the enum's first value, which is the only value the
    ''' setter accepts.
    ''' </summary>
    Private m_OutputType As OutputTypes
    Public Property OutputType As OutputTypes
        Get
            Return m_OutputType
        End Get
        Set(value As OutputTypes)
            ' Every other type is refused here, so the Cashflow branches elsewhere are reached
            ' only if m_OutputType is set directly.
            If value <> OutputTypes.ProfileRatesPerCalendarDay Then Throw New ApplicationException("Temporarily (Jan 2013), only 'Profile' types of Output are tested")
            m_OutputType = value
        End Set
    End Property
    Friend Sub Initialise()
        ' Must run before the first ReadFromSpreadsheet, which writes into ResultsProfile by step
        ' index. The arrays cover steps 0 through NumberOfCalculationSteps, and calling this again
        ' discards earlier results.
        Dim UpperStep As Integer = ParentModel.MeAsForecastRun.NumberOfCalculationSteps
        Select Case OutputType
            Case OutputTypes.ProfileRatesPerCalendarDay
                m_ResultsProfile = New DatabaseProductionProfile
                With ResultsProfile
                    .EntityName = Name
                    .SetParentRunName(ParentModel.Name)
                    ' Rates are stored directly for each step; ReadFromSpreadsheet then builds the
                    ' cumulatives from them.
                    .RatesCalculatedFromCumulatives = False
                    .ReDimArrays(UpperStep, False)
                End With
            Case OutputTypes.Cashflow
                Throw New NotImplementedException("Code not completed.Please contact Vendor Support - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select
    End Sub


    ''' <summary>
    ''' Carries the uptime read at the previous step, because a period's operating days use the
    ''' uptime at its start. It is overwritten only after the current step's cumulatives have been
    ''' added.
    ''' </summary>
    Dim m_UptimeFractionInPreviousStep As Double
    Friend Sub ReadFromSpreadsheet()
        Dim Range As SpreadsheetGear.IRange = SsgRange
        Dim StepNumber As Integer = ParentCalculation.CurrentReadWriteStep
        Select Case OutputType
            Case OutputTypes.ProfileRatesPerCalendarDay
                ' Each point is dated by the calculation, not by the run's current step: with the
                ' default dates all points are read after the last step.
                ' A row of dates holds the outputs down the first column, and otherwise they run
                ' along the first row. Both branches must keep the same slot for each quantity,
                ' with 9 for uptime and 10 for active wells.
                If ParentCalculation.Uses_A_RowOfDates Then
                    With ResultsProfile
                        .Dates(StepNumber) = ParentCalculation.CurrentDate
                        .Oil(StepNumber) = Range(0, 0).Value
                        .Condensate(StepNumber) = Range(1, 0).Value
                        .TotalGas(StepNumber) = Range(2, 0).Value
                        .ProdGas(StepNumber) = Range(3, 0).Value
                        .SolutionGas(StepNumber) = Range(4, 0).Value
                        .Water(StepNumber) = Range(5, 0).Value
                        .LiftGas(StepNumber) = Range(6, 0).Value
                        .InjectionGas(StepNumber) = Range(7, 0).Value
                        .InjectionWater(StepNumber) = Range(8, 0).Value
                        .ActiveWells(StepNumber) = Range(10, 0).Value
                        ' Step 0 has no previous date, so its cumulatives and operating days are
                        ' left as created. From step 1 on, each cumulative grows by the previous
                        ' step's rate times the days between the steps. For example, a rate of 100
                        ' at step 0 with dates 31 days apart adds 3100, and a previous uptime of
                        ' 0.9 adds 27.9 operating days.
                        If StepNumber > 0 Then
                            Dim TimeSpanSincePreviousStep As TimeSpan = .Dates(StepNumber) - .Dates(StepNumber - 1)
                            Dim DaysSincePreviousStep As Double = TimeSpanSincePreviousStep.TotalDays
                            'Rate x DaysSincePreviousStep gives something that is a cumulative change
                            For RateIndex = 0 To 17
                                With .RateAndCumulativeArrays(RateIndex)
                                    .Cumulative(StepNumber) = .Cumulative(StepNumber - 1) + .Rate(StepNumber - 1) * DaysSincePreviousStep
                                End With
                            Next
                            .CumulativeOperatingDays(StepNumber) = .CumulativeOperatingDays(StepNumber - 1) + m_UptimeFractionInPreviousStep * DaysSincePreviousStep
                        End If
                        ' Stored after the accumulation, so the next call applies this step's
                        ' uptime to the period that follows it.
                        m_UptimeFractionInPreviousStep = Range(9, 0).Value
                    End With
                Else  'A Column of Outlets
                    With ResultsProfile
                        .Dates(StepNumber) = ParentCalculation.CurrentDate
                        .Oil(StepNumber) = Range(0, 0).Value
                        .Condensate(StepNumber) = Range(0, 1).Value
                        .TotalGas(StepNumber) = Range(0, 2).Value
                        .ProdGas(StepNumber) = Range(0, 3).Value
                        .SolutionGas(StepNumber) = Range(0, 4).Value
                        .Water(StepNumber) = Range(0, 5).Value
                        .LiftGas(StepNumber) = Range(0, 6).Value
                        .InjectionGas(StepNumber) = Range(0, 7).Value
                        .InjectionWater(StepNumber) = Range(0, 8).Value
                        .ActiveWells(StepNumber) = Range(0, 10).Value
                        ' Same accumulation as the row-of-dates branch, with row and column
                        ' offsets swapped so values are read along the first row.
                        If StepNumber > 0 Then
                            Dim TimeSpanSincePreviousStep As TimeSpan = .Dates(StepNumber) - .Dates(StepNumber - 1)
                            Dim DaysSincePreviousStep As Double = TimeSpanSincePreviousStep.TotalDays
                            'Rate x DaysSincePreviousStep gives something that is a cumulative change
                            For RateIndex = 0 To 17
                                With .RateAndCumulativeArrays(RateIndex)
                                    .Cumulative(StepNumber) = .Cumulative(StepNumber - 1) + .Rate(StepNumber - 1) * DaysSincePreviousStep
                                End With
                            Next
                            .CumulativeOperatingDays(StepNumber) = .CumulativeOperatingDays(StepNumber - 1) + m_UptimeFractionInPreviousStep * DaysSincePreviousStep
                        End If
                        m_UptimeFractionInPreviousStep = Range(0, 9).Value
                    End With
                End If

            Case OutputTypes.Cashflow
                Throw New NotImplementedException("Unfinished code. Please contact Vendor Support - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select


    End Sub
    Public Sub WriteResultsToDatabase()
        ' Both branches write the result of GetReportingProfile, so resampling onto report dates
        ' happens before the write. With compressed profiles the arrays are gathered into one
        ' insert batch, which SubmitGroup sends. Otherwise the profile is written to the model's
        ' run record with time-step merging.
        Select Case OutputType
            Case OutputTypes.ProfileRatesPerCalendarDay
                If ParentModel.UseCompressedProfiles Then
                    Dim InsertBatch As SqlInsertStringForProfileArray = New SqlInsertStringForProfileArray(ParentModel.Database)
                    GetReportingProfile.WriteArraysToDatabase(ParentModel.ID, InsertBatch)
                    InsertBatch.SubmitGroup()
                Else
                    Dim Run = ParentModel.Database.DatabaseRunFromId(ParentModel.ID)
                    GetReportingProfile.WriteToDatabaseRunWithTimeStepMerging(Run, 0)
                End If

            Case OutputTypes.Cashflow
                Throw New NotImplementedException()
        End Select
    End Sub

End Class
