''' <summary>
''' In a roll-up forecast, the sales that one sales point gains from the current tranche: the sum of
''' the wells' path profiles through that sales point. It is a run of its own, sharing the time
''' steps and forecast definition of the roll-up run it belongs to, and is written under the case
''' name "[case]_[sales point]_Increment".
''' </summary>
Public Class ForecastOfIncrementalSales
    Inherits ForecastRun

    Private m_SalesEntityInRollUp As Node
    Private m_RollUpRun As ForecastRun
    Private m_IncrementalSalesProfile As DatabaseProductionProfile

    Friend Sub New(ByVal SalesPoint As Node)
        MyBase.New(SalesPoint.ParentModel.MeAsForecastRun.Forecast)
        m_SalesEntityInRollUp = SalesPoint
        m_RollUpRun = SalesPoint.ParentModel.MeAsForecastRun
    End Sub

    ''' <summary>
    ''' The sales point, in the roll-up run.
    ''' </summary>
    Public ReadOnly Property SalesEntityInRollUp As Node
        Get
            Return m_SalesEntityInRollUp
        End Get
    End Property

    Public ReadOnly Property IncrementalSalesProfile As DatabaseProductionProfile
        Get
            Return m_IncrementalSalesProfile
        End Get
    End Property

    Public Overrides ReadOnly Property Forecast As ForecastDefinition
        Get
            Return m_RollUpRun.Forecast
        End Get
    End Property

    Public Overrides ReadOnly Property CaseName As String
        Get
            Return m_RollUpRun.CaseName & "_" & m_SalesEntityInRollUp.Name & "_Increment"
        End Get
    End Property

    Friend Overrides ReadOnly Property TimeStepArray As Date()
        Get
            Return m_RollUpRun.TimeStepArray
        End Get
    End Property

    Friend Overrides ReadOnly Property ReportStepArray As Date()
        Get
            Return m_RollUpRun.ReportStepArray
        End Get
    End Property

    Public Overrides ReadOnly Property NumberOfReportingSteps As Integer
        Get
            Return m_RollUpRun.NumberOfReportingSteps
        End Get
    End Property

    ''' <summary>
    ''' Sums the path profiles of the wells of the tranche through the sales point.
    ''' </summary>
    Friend Sub CalculateIncrementalSalesReportingProfileFromWells()
        m_IncrementalSalesProfile = New DatabaseProductionProfile
        With m_IncrementalSalesProfile
            .EntityName = m_SalesEntityInRollUp.Name & "_Increment"
            .ReDimArrays(m_RollUpRun.NumberOfCalculationSteps, False)
            .DatesTakenFromParentForecastRunTimeStepArray = True
            If m_SalesEntityInRollUp.PathProfilesForWellsInTranche IsNot Nothing Then
                For Each PathProfile As DatabaseProductionProfile In m_SalesEntityInRollUp.PathProfilesForWellsInTranche.Values
                    .AddAnotherProfileToMe(PathProfile, 1)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes this run's Runs row under the roll-up's model, then the incremental sales profile.
    ''' </summary>
    Friend Sub WritePropertiesAndIncrementalProfilesToDatabase()
        WritePropertiesToDatabase(ID, ParentModel.Name & "_" & CaseName, ParentModel.FolderID)
        If m_IncrementalSalesProfile IsNot Nothing Then
            m_IncrementalSalesProfile.WriteToDatabaseRunWithTimeStepMerging(Database.DatabaseRunFromId(ID), 0)
        End If
    End Sub

    Public Overrides Sub Delete()
        If m_IncrementalSalesProfile IsNot Nothing Then m_IncrementalSalesProfile.Delete()
        m_IncrementalSalesProfile = Nothing
        m_SalesEntityInRollUp = Nothing
        MyBase.Delete()
    End Sub

End Class
