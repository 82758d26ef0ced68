' Wraps one TeeChart series together with the entity, case and model names that LegendFilter
' compares, and attaches or detaches that series according to its filtered state. A new instance
' adds itself to its parent chart's ListOfLegendSeries and starts filtered, so its series stays
' off the chart until IsFiltered is set to False. Either SetNames overload fills the names that
' the filters test.
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles

Namespace Charting

    Friend Class LegendSeries
        Implements IDisposable

#Region "Fields"

        Private m_SourceFlowPressureRelation As DatabaseFlowPressureRelation

        Friend ParentTeeChart As EvvezoTeeChart
        ''' <summary>
        ''' Owned by this instance and disposed with it; while unfiltered it sits in the parent
        ''' chart's Series collection.
        ''' </summary>
        Friend ChartSeries As New Series

        ''' <summary>
        ''' Starts True, so the constructor's ApplyFilteringToChart call takes the detach branch.
        ''' The series stays off the chart until something such as LegendFilter.ShowAll or
        ''' UpdateCharts clears the flag.
        ''' </summary>
        Private m_IsFiltered As Boolean = True

        Private disposedValue As Boolean

        Public Property RowIndex As Integer

        Public Property ColumnIndex As Integer

        Public Property PropertyName As String

#End Region

#Region "Series Information"

        ''' <summary>
        ''' This is the unique entity identifier of the series.
        ''' </summary>
        Private m_EntityName As String

        ''' <summary>
        ''' This is the name of the forecast or run that is relevant to the series.
        ''' </summary>
        Private m_CaseName As String

        ''' <summary>
        ''' This is the name of the model that is relevant to the series.
        ''' </summary>
        Private m_ModelName As String

        Public Sub SetNames(ByVal seriesEntityName As String, ByVal seriesModelName As String, ByVal seriesCaseName As String)
            Me.m_EntityName = seriesEntityName
            Me.m_ModelName = seriesModelName
            Me.m_CaseName = seriesCaseName
        End Sub

        ''' <summary>
        ''' Nothing, or a profile without a ParentRun, leaves all three names unchanged. A forecast
        ''' run takes the case from CaseName and the model from its parent run's Name, or from its
        ''' own Name when it has no parent. Any other run supplies its own Name for both, so a run
        ''' named R1 gives case R1 and model R1.
        ''' </summary>
        Public Sub SetNames(sourceProdProfile As DatabaseProductionProfile)
            If sourceProdProfile IsNot Nothing Then
                Dim Run As DatabaseRun = sourceProdProfile.ParentRun
                If Run Is Nothing Then
                    Return
                End If

                With sourceProdProfile
                    Me.m_EntityName = .EntityName
                    With Run
                        If .RunType = DatabaseRun.RunTypes.Forecast Then
                            Me.m_CaseName = .CaseName
                        Else
                            Me.m_CaseName = .Name
                        End If
                    End With

                    With Run
                        If .RunType = DatabaseRun.RunTypes.Forecast AndAlso .ParentRun IsNot Nothing Then
                            Me.m_ModelName = .ParentRun.Name
                        Else
                            Me.m_ModelName = .Name
                        End If
                    End With

                End With

            End If

        End Sub

        Public Property SourceFlowPressureRelation As DatabaseFlowPressureRelation
            Get
                Return Me.m_SourceFlowPressureRelation
            End Get
            Set(value As DatabaseFlowPressureRelation)
                Me.m_SourceFlowPressureRelation = value
            End Set
        End Property

        Public ReadOnly Property EntityName As String
            Get
                Return Me.m_EntityName
            End Get
        End Property

        Public ReadOnly Property CaseName As String
            Get
                Return Me.m_CaseName
            End Get
        End Property

        Public ReadOnly Property ModelName As String
            Get
                Return Me.m_ModelName
            End Get
        End Property

        Public Property UseStairs As Boolean

        ''' <summary>
        ''' The setter acts only on a real change, so reassigning the same value never re-adds or
        ''' removes the series.
        ''' </summary>
        Public Property IsFiltered As Boolean
            Get
                Return Me.m_IsFiltered
            End Get
            Set(newFilter As Boolean)
                If Me.m_IsFiltered <> newFilter Then
                    'If the value was changed from its previous setting, then:
                    Me.m_IsFiltered = newFilter
                    ApplyFilteringToChart()
                End If
            End Set
        End Property

#End Region

#Region "Constructors"
        Public Sub New(ByVal Parent_Chart As EvvezoTeeChart)

            ParentTeeChart = Parent_Chart
            ' Registering here is what lets LegendFilter find this series, since it reads only
            ' ListOfLegendSeries.
            ParentTeeChart.ListOfLegendSeries.Add(Me)

            '------ Set the new series' properties-------
            RowIndex = -1
            ColumnIndex = -1
            ApplyFilteringToChart()
        End Sub
#End Region

#Region "Chart-related Methods"

        ''' <summary>
        ''' Attach or detach the series to the chart according to its status.
        ''' </summary>
        Private Sub ApplyFilteringToChart()

            ' Removal goes through ChartSeries.Chart, the chart the series is actually in, and
            ' then clears that reference. The next unfilter then sees it as detached and adds it
            ' to the parent chart; the Chart Is Nothing check keeps it from being added twice.
            If Me.IsFiltered Then
                If ChartSeries.Chart IsNot Nothing Then
                    ChartSeries.Chart.Series.Remove(Me.ChartSeries)

                    ChartSeries.Chart = Nothing
                End If
            Else
                If ChartSeries.Chart Is Nothing Then
                    Me.ParentTeeChart.Chart.Series.Add(Me.ChartSeries)
                End If

            End If

        End Sub

        Protected Overridable Overloads Sub Dispose(disposing As Boolean)
            ' disposedValue makes repeat calls do nothing; only a disposing call releases the
            ' owned series and drops both references.
            If Not disposedValue Then
                If disposing Then
                    If ChartSeries IsNot Nothing Then
                        ChartSeries.Dispose()
                        Me.ChartSeries = Nothing
                    End If
                    ParentTeeChart = Nothing
                End If

                disposedValue = True
            End If
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Both image properties pass the owned ChartSeries to this helper on each read.
        ''' </summary>
        Private m_SeriesImage As New SteemaSeriesImage

        Friend ReadOnly Property GrayImage As Image
            Get
                Return Me.m_SeriesImage.GrayImage(Me.ChartSeries)
            End Get
        End Property

        Friend ReadOnly Property ColoredImage As Image
            Get
                Return Me.m_SeriesImage.ColoredImage(Me.ChartSeries)
            End Get
        End Property

    End Class

End Namespace
