''' <summary>
''' Defines a model entity that subtracts one forecast's profiles from another's and stores the
''' result as its own run in the model database. MinuendForecast and SubtrahendForecast are held as
''' references and can be set directly or by name through the parent model. A caller first records a
''' run row with WriteRunInformationToDatabase, which creates the RunId, and then calls
''' CalculateAndWriteProfilesToDatabaseForMeAndMyIncrementalSalesForecasts, which writes the
''' entity-by-entity differences under that RunId. When both forecasts are roll-ups, the same
''' subtraction is repeated for each matching incremental-sales forecast through short-lived
''' DifferenceForecast objects.
''' </summary>
Public Class DifferenceForecast
    Inherits EntityInModel
    Private m_MinuendForecast As ForecastDefinition
    Private m_SubtrahendForecast As ForecastDefinition
    ''' <summary>
    ''' This entity's own switch; the Enabled getter combines it with the two forecasts' flags, so
    ''' it can be True while Enabled reads False.
    ''' </summary>
    Private m_Enabled As Boolean
    ''' <summary>
    ''' Empty until WriteRunInformationToDatabase runs; each call replaces it with a fresh GUID, so
    ''' profiles must be written after the run row that carries the same id.
    ''' </summary>
    Private m_RunId As String
    ''' <summary>
    ''' Both constructors turn on automatic schema and CopyTo handling; this one leaves parent and
    ''' name to the base class defaults.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            ' The same list that IndexOf reads and reorders.
            Return ParentModel.DifferenceForecasts
        End Get
    End Property

    ''' <summary>
    ''' Same test that decides whether incremental-sales differences are also produced: only when
    ''' both forecasts are roll-ups.
    ''' </summary>
    Friend ReadOnly Property IsWithIncrementalSales As Boolean
        Get
            If MinuendForecast.IsRollup And SubtrahendForecast.IsRollup Then Return True
            Return False
        End Get
    End Property

    Public ReadOnly Property RunId() As String
        Get
            Return m_RunId
        End Get
    End Property

    Public Property MinuendForecast() As ForecastDefinition
        Get
            Return m_MinuendForecast
        End Get
        Set(ByVal value As ForecastDefinition)
            m_MinuendForecast = value
        End Set
    End Property

    Public Property SubtrahendForecast() As ForecastDefinition
        Get
            Return m_SubtrahendForecast
        End Get
        Set(ByVal value As ForecastDefinition)
            m_SubtrahendForecast = value
        End Set
    End Property

    Friend Overrides ReadOnly Property HasScenarioProperties() As Boolean
        Get
            Return False
        End Get
    End Property

    Sub New(ByVal Parent_Model As Model, ByVal CalculationName As String)
        MyBase.new(Parent_Model, CalculationName)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    ''' <summary>
    ''' Clearing both references means that afterwards the name properties return "" and Enabled
    ''' falls back to m_Enabled alone.
    ''' </summary>
    Protected Overrides Sub Delete_EntitySpecific()
        m_MinuendForecast = Nothing
        m_SubtrahendForecast = Nothing
    End Sub

    Public Property MinuendForecastName() As String
        Get
            If m_MinuendForecast IsNot Nothing Then
                Return m_MinuendForecast.Name
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' The forecast is resolved through the parent model, so the name must belong to a
            ' forecast in that model.
            MinuendForecast = ParentModel.ForecastFoundFromName(value)
        End Set
    End Property

    Public Property SubtrahendForecastName() As String
        Get
            If m_SubtrahendForecast IsNot Nothing Then
                Return m_SubtrahendForecast.Name
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SubtrahendForecast = ParentModel.ForecastFoundFromName(value)
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            ' With both forecasts set, the result is True only if all three flags are True, e.g.
            ' own flag True but subtrahend disabled gives False.
            If SubtrahendForecast IsNot Nothing And MinuendForecast IsNot Nothing Then
                If m_Enabled And SubtrahendForecast.Enabled And MinuendForecast.Enabled Then Return True
                Return False
            End If
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            ' Enabling cascades to both forecasts so the difference has enabled inputs; disabling
            ' clears only this entity's flag and leaves the forecasts as they are.
            If value Then
                m_Enabled = True
                If SubtrahendForecast IsNot Nothing Then SubtrahendForecast.Enabled = True
                If MinuendForecast IsNot Nothing Then MinuendForecast.Enabled = True
            Else
                m_Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/Sets the order index of this object in the ParentModel.DifferenceForecasts list.  When settng also rearanges order of list.
    ''' </summary>

    Public Property IndexOf() As Integer
        Get
            Return ParentModel.DifferenceForecasts.IndexOf(Me)
        End Get
        Set(ByVal value As Integer)
            With ParentModel.DifferenceForecasts
                ' Out-of-range values are ignored. Example: with 3 items and value 2, Remove
                ' leaves 2 items and Insert(2, Me) appends, so this entity ends up last.
                If value >= 0 And value < .Count Then
                    .Remove(Me)
                    .Insert(value, Me)
                End If
            End With
        End Set
    End Property

    Friend Sub WriteRunInformationToDatabase()
        ' A new GUID per call, so calling twice creates a second run row with a different id.
        m_RunId = System.Guid.NewGuid.ToString
        Dim SqlSet As New SqlInsertion(ParentModel.Database)
        SqlSet.TableName = "Runs"
        SqlSet.AddField("CaseName", Name, FutureDataType.ftString)
        SqlSet.AddField("ParentRun", ParentModel.ID, FutureDataType.ftString)
        SqlSet.AddField("Run", RunId, FutureDataType.ftString)
        ' Run name joins model and entity names, e.g. model "Base" and entity "Diff1" give
        ' "Base_Diff1".
        SqlSet.AddField("RunName", ParentModel.Name & "_" & Name, FutureDataType.ftString)
        SqlSet.AddField("FolderID", ParentModel.FolderID, FutureDataType.ftdouble)
        SqlSet.AddField("Description", Remarks.ToString, FutureDataType.ftMemo)
        SqlSet.AddField("DBformat", FUTUREDatabase.DBformat, FutureDataType.ftInteger)
        SqlSet.AddField("StartDate", ParentModel.StartDate, FutureDataType.ftDate)
        SqlSet.AddField("EndDate", ParentModel.EndDate, FutureDataType.ftDate)
        SqlSet.AddField("RunUnits", ParentModel.Units, FutureDataType.ftString)
        SqlSet.AddField("CurrencyString", ParentModel.CurrencyString, FutureDataType.ftString)
        SqlSet.AddField("CurrentCopy_DateCreated", ParentModel.DateCreated, FutureDataType.ftDate)
        SqlSet.AddField("DateOfComputation", ParentModel.DateOfLastComputation, FutureDataType.ftDate)
        ' Both write-complete dates start at this fixed value; after profiles are written,
        ' CalculateAndWriteProfilesToDatabase submits the profiles-write-complete command for this
        ' RunId.
        SqlSet.AddField("DatePropsWriteComplete", New Date(1900, 1, 1), FutureDataType.ftDate)
        SqlSet.AddField("DateProfilesWriteComplete", New Date(1900, 1, 1), FutureDataType.ftDate)
        SqlSet.AddField("Author", FutureApp.UserName, FutureDataType.ftString)
        SqlSet.AddField("FutureVersion", FutureApp.VersionString, FutureDataType.ftString)
        SqlSet.AddField("UseCompressedProfiles", ParentModel.UseCompressedProfiles, FutureDataType.ftBoolean)
        SqlSet.AddField("RunType", "Forecast", FutureDataType.ftString)
        SqlSet.AddField("UdfName", ParentModel.UdfName, FutureDataType.ftString)
        SqlSet.AddField("UdfType", ParentModel.UdfType.ToString, FutureDataType.ftString)
        SqlSet.AddField("UdfFieldToMetricFactor", ParentModel.UdfFieldToMetricFactor, FutureDataType.ftdouble)
        SqlSet.SubmitSingleRecordImmediately()
    End Sub

    Friend Sub CalculateAndWriteProfilesToDatabaseForMeAndMyIncrementalSalesForecasts()
        ' Expects both forecasts to be set and to have runs; a missing one stops here with an
        ' exception before anything is written.
        Dim MinuendForecastRun As ForecastRun = MinuendForecast.ForecastRun
        Dim SubtrahendForecastRun As ForecastRun = SubtrahendForecast.ForecastRun

        ' Writes this entity's own difference profiles under the RunId already set by
        ' WriteRunInformationToDatabase.
        CalculateAndWriteProfilesToDatabase(MinuendForecast.ForecastRun, SubtrahendForecast.ForecastRun)
        If MinuendForecastRun.Forecast.IsRollup And SubtrahendForecastRun.Forecast.IsRollup Then
            For Each IncrementForecast As ForecastOfIncrementalSales In MinuendForecastRun.SalesIncrementForecasts
                Dim nameOfEntityInRollUp As String = IncrementForecast.SalesEntityInRollUp.Name
                Dim SmallerIncrementForecast As ForecastOfIncrementalSales = Nothing
                ' Increment forecasts are paired by the name of their roll-up sales entity, taking
                ' the first subtrahend match.
                For Each SIF As ForecastOfIncrementalSales In SubtrahendForecastRun.SalesIncrementForecasts
                    If SIF.SalesEntityInRollUp.Name = nameOfEntityInRollUp Then
                        SmallerIncrementForecast = SIF
                        Exit For
                    End If
                Next
                ' A minuend increment without a counterpart aborts the whole loop, so increments
                ' already processed stay written and later ones are skipped.
                If SmallerIncrementForecast Is Nothing Then
                    Throw New FUTUREException("Unable to find '" & nameOfEntityInRollUp & "_Increment" & "' profiles for roll-up forecast '" & SubtrahendForecast.Name & "'. ")
                End If
                ' A temporary entity named e.g. "Diff1_FieldA_Increment" gets its own run row and
                ' RunId, then writes the increment difference under it.
                Dim differenceIncrementForecast As New DifferenceForecast(ParentModel, Name & "_" & nameOfEntityInRollUp & "_Increment")
                differenceIncrementForecast.WriteRunInformationToDatabase()
                differenceIncrementForecast.CalculateAndWriteProfilesToDatabase(IncrementForecast, SmallerIncrementForecast)
                ' Set before Delete so removing the temporary entity records no undo step; its
                ' database rows were already written.
                differenceIncrementForecast.OmitUndoWhenDeleting = True
                differenceIncrementForecast.Delete(Nothing)
            Next
        End If
    End Sub
    Private Sub CalculateAndWriteProfilesToDatabase(ByVal MinuendForecastRun As ForecastRun, ByVal SubtrahendForecastRun As ForecastRun)

        Dim MinuendOutputEntities As List(Of EntityInModelWithForecastProfile) = MinuendForecastRun.AllEntityInModelWithForecastProfile
        Dim SubtrahendOutputEntities As List(Of EntityInModelWithForecastProfile) = SubtrahendForecastRun.AllEntityInModelWithForecastProfile
        Dim minuendEntityWithProfile As EntityInModelWithForecastProfile
        Dim subtrahendEntityWithProfile As EntityInModelWithForecastProfile
        Dim SqlInsertArray As SqlInsertStringForProfileArray
        ' Compressed profiles are batched into one insert object, with a composition-aware variant
        ' when oil and gas composition is tracked; otherwise SqlInsertArray stays Nothing and each
        ' profile writes directly.
        If ParentModel.UseCompressedProfiles Then
            If ParentModel.TrackOilAndGasComposition Then
                SqlInsertArray = New SqlInsertStringForProfileAndCompositionArray(ParentModel.Database)
            Else
                SqlInsertArray = New SqlInsertStringForProfileArray(ParentModel.Database)
            End If
        End If

        For Each minuendEntityWithProfile In MinuendOutputEntities
            Try
                ' Entities whose profiles come from summing wells are skipped and get no
                ' difference row.
                If minuendEntityWithProfile.UsesSumOfWellsForProfiles Then Continue For
                ' Matched by name; a minuend entity with no subtrahend counterpart is written
                ' unchanged, as minuend minus nothing.
                subtrahendEntityWithProfile = SubtrahendForecastRun.EntityWithProfileFoundFromName(minuendEntityWithProfile.Name)
                Dim UpperBoundOfOutputProfileArrays As Integer = ParentModel.TimeSteps.DatesOfAllPrimarySteps.GetUpperBound(0)
                Dim incrementalProfile As New DatabaseProductionProfile
                incrementalProfile.EntityName = minuendEntityWithProfile.Name
                ' Arrays are sized to the model's primary time steps, so both inputs are added
                ' onto the same date grid.
                incrementalProfile.ReDimArrays(UpperBoundOfOutputProfileArrays, False)
                incrementalProfile.DatesArray = ParentModel.TimeSteps.DatesOfAllPrimarySteps

                If subtrahendEntityWithProfile IsNot Nothing Then
                    ' Rates are flagged as derived from cumulatives only when both inputs are,
                    ' e.g. True and False give False.
                    incrementalProfile.RatesCalculatedFromCumulatives = minuendEntityWithProfile.ReportingProfile.RatesCalculatedFromCumulatives And subtrahendEntityWithProfile.ReportingProfile.RatesCalculatedFromCumulatives
                Else
                    incrementalProfile.RatesCalculatedFromCumulatives = minuendEntityWithProfile.ReportingProfile.RatesCalculatedFromCumulatives
                End If

                ' Difference is built as minuend times 1 plus subtrahend times -1, e.g. cumulative
                ' 100 minus 60 gives 40 at that step.
                incrementalProfile.AddAnotherProfileToMe(minuendEntityWithProfile.ReportingProfile, 1)
                If subtrahendEntityWithProfile IsNot Nothing Then
                    incrementalProfile.AddAnotherProfileToMe(subtrahendEntityWithProfile.ReportingProfile, -1)
                End If

                If ParentModel.UseCompressedProfiles Then
                    incrementalProfile.WriteArraysToDatabase(RunId, SqlInsertArray)
                Else
                    incrementalProfile.WriteToCumulativesAndPressuresTableWithTimestepMerging(ParentModel.Database, RunId, 0)
                End If
            Catch ex As Exception
                ' A failure for one entity is logged as a calculation warning and the loop moves
                ' on, so one bad entity leaves the others written.
                Dim LogEntry As New Utilities.LogEntry
                If minuendEntityWithProfile IsNot Nothing Then
                    LogEntry.AboutEntity = minuendEntityWithProfile
                    LogEntry.TextOfEntry = "Problem encountered with Difference Forecast '" & Name & "' when calculating profile for entity '" & minuendEntityWithProfile.Name & "'. "
                Else
                    LogEntry.AboutRun = MinuendForecastRun
                    LogEntry.TextOfEntry = "Problem (Entity = Nothing) encountered with Difference Forecast '" & Name & "'. Please contact Support - tel +00 00 0000 0000 or email support@vendor.example. "
                End If
                LogEntry.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning
                LogEntry.WriteAndClear()
                LogEntry = Nothing
            End Try
        Next

        ' Sends the batched compressed rows once after all entities; with uncompressed profiles
        ' there is nothing to send.
        If SqlInsertArray IsNot Nothing Then SqlInsertArray.SubmitGroup()

        ' Runs after all profile writes, even when some entities logged warnings.
        DatabaseRun.SubmitProfilesWriteCompleteCommand(ParentModel.Database, RunId)

    End Sub

End Class
