' Builds a drop-down of series filters from the entity, case and model names of the LegendSeries
' in the registered charts, and shows or hides each series according to the chosen filter. Callers
' Register charts and then call Initialize. Initialize collects the distinct names, generates
' candidate filters, prunes those that would hide every series, and binds the rest to
' FilterComboBox. A change of selection or of visibility runs UpdateCharts, which sets IsFiltered
' on each LegendSeries so its series detaches from or attaches to its chart. When there is no real
' choice, all series are shown and the control hides itself.
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles

Namespace Charting
Public Class LegendFilter

#Region "Constants"

    ''' <summary>
    ''' Above this many entity-by-forecast combinations the list counts as long: the (All) entry is
    ''' dropped and model filters are always added. For example, 3 entities and 8 forecasts give 24,
    ''' which is long, while 2 entities and 10 forecasts give exactly 20, which is not.
    ''' </summary>
    Private Const LongListThreshold As Integer = 20

#End Region

#Region "Fields"

    ''' <summary>
    ''' Filled only through Register, and walked in order by Initialize, ShowAll, UpdateCharts and
    ''' PruneUnusedFilters.
    ''' </summary>
    Private ReadOnly m_Charts As New List(Of EvvezoTeeChart)
    Private ReadOnly m_Filters As New List(Of SeriesFilter)
    ''' <summary>
    ''' While True, UpdateCharts does nothing, so selection and visibility events raised during
    ''' rebinding leave the charts alone. Because it starts True, nothing is applied before the
    ''' first Initialize completes.
    ''' </summary>
    Private m_Initializing As Boolean = True

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting the combo index raises SelectedIndexChanged, which reaches both the private handler
    ''' that refilters the charts and any Changed subscribers.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return Me.FilterComboBox.SelectedIndex
        End Get
        Set(value As Integer)
            If value <> Me.FilterComboBox.SelectedIndex Then
                Me.FilterComboBox.SelectedIndex = value
            End If
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Me.m_Filters.Count
        End Get
    End Property

#End Region

#Region "Events"

    ''' <summary>
    ''' Handlers go straight onto the combo box event, so subscribers receive the combo box as
    ''' sender and also run on selection changes made while Initialize rebinds the list.
    ''' </summary>
    Public Custom Event Changed As EventHandler
        AddHandler(value As EventHandler)
            AddHandler Me.FilterComboBox.SelectedIndexChanged, value
        End AddHandler
        RemoveHandler(value As EventHandler)
            RemoveHandler Me.FilterComboBox.SelectedIndexChanged, value
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Private Sub FilterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
    FilterComboBox.SelectedIndexChanged
        Try
            UpdateCharts()
        Catch ex As Exception
            ' Exceptions thrown while updating the charts are ignored.
        End Try

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Add a chart for filtering. 
    ''' </summary>
    ''' <param name="chart">The chart to add</param>
    Public Sub Register(ByVal chart As EvvezoTeeChart)
        Me.m_Charts.Add(chart)
    End Sub

    ''' <summary>
    ''' Must run after the Register calls, and again whenever the charts gain or lose series.
    ''' </summary>
    Public Sub Initialize()
        Me.m_Initializing = True
        With Me.FilterComboBox
            ' The data source is cleared first because a bound ComboBox does not allow
            ' Items.Clear.
            .DataSource = Nothing
            .Items.Clear()
            .DisplayMember = NameOf(SeriesFilter.Caption)
            .ValueMember = NameOf(SeriesFilter.ComparisonValue)
            .DataSource = Me.m_Filters
        End With
        Me.m_Filters.Clear()

        Dim EntityList As New List(Of String)
        Dim ForecastList As New List(Of String)
        Dim ModelList As New List(Of String)

        ' Series reach ListOfLegendSeries through the LegendSeries constructor. Each list below
        ' keeps one copy of every non-blank name.
        For Each chart As EvvezoTeeChart In Me.m_Charts
            For Each LegendInfo As LegendSeries In chart.ListOfLegendSeries
                Dim entityCaption As String = LegendInfo.EntityName

                If Not String.IsNullOrWhiteSpace(entityCaption) Then
                    If Not EntityList.Contains(entityCaption) Then
                        EntityList.Add(entityCaption)
                    End If
                End If

                Dim runCaption As String = LegendInfo.CaseName

                If Not String.IsNullOrWhiteSpace(runCaption) Then
                    If Not ForecastList.Contains(runCaption) Then
                        ForecastList.Add(runCaption)
                    End If
                End If

                Dim modelCaption As String = LegendInfo.ModelName

                If Not String.IsNullOrWhiteSpace(ModelCaption) Then
                    If Not ModelList.Contains(ModelCaption) Then
                        ModelList.Add(ModelCaption)
                    End If
                End If
            Next
        Next

        EntityList.Sort()
        ForecastList.Sort()
        ModelList.Sort()

        If EntityList.Count < 1 OrElse ForecastList.Count < 1 Then
            'If there are no distinct choices for a filter, then
            'make the legend filter not visible. 
            ShowAll()
            Me.Visible = False
            Return
        End If

        'The rule below is a rule of thumb for how long we want the filter list to be.
        'Given that multiple series may not always render at the same time, either the rules
        'are clunky or there needs to be estimates of actual rendering.
        Dim LongList As Boolean
        ' A single entity never counts as long, whatever the number of forecasts.
        If EntityList.Count > 1 And (EntityList.Count * ForecastList.Count) > LongListThreshold Then
            LongList = True
        Else
            LongList = False
        End If

        If Not LongList Then
            Me.m_Filters.Add(New NullFilter())
        End If

        ' A category yields filters only when it has at least two values.
        If EntityList.Count > 1 Then
            For Each entityCaption As String In EntityList
                Me.m_Filters.Add(New EntityFilter(entityCaption))
            Next
        End If

        If ForecastList.Count > 1 Then
            For Each runCaption As String In ForecastList
                Me.m_Filters.Add(New ForecastFilter(runCaption))
            Next
        End If

        ' Combined filters need both categories to vary; 3 entities and 2 forecasts add 6 entries,
        ' captioned like "A - F1".
        If EntityList.Count > 1 AndAlso ForecastList.Count > 1 Then
            For Each entityCaption As String In EntityList
                For Each runCaption As String In ForecastList
                    Me.m_Filters.Add(New EntityForecastFilter(entityCaption, runCaption))
                Next
            Next
        End If

        ' In a long list, model filters are added even for a single model.
        If ModelList.Count > 1 Or LongList Then
            For Each ModelCaption As String In ModelList
                Me.m_Filters.Add(New ModelFilter(ModelCaption))
            Next
        End If

        PruneUnusedFilters()

        If Me.m_Filters.Count <= 1 Then
            ' The list up above created a logic table that got to one item, meaning there are no
            ' choices within the filters.
            ShowAll()
            Me.Visible = False
            Return
        End If

        With Me.FilterComboBox
            .DisplayMember = "Caption"
            .ValueMember = "ComparisonValue"
            ' A BindingSource wraps the filter list, and index 0 is selected while m_Initializing
            ' is still True, so the resulting SelectedIndexChanged refilters nothing.
            Dim SourceBinder As New BindingSource()
            SourceBinder.DataSource = Me.m_Filters
            .DataSource = SourceBinder
            .SelectedIndex = 0
        End With

        ' The flag is cleared before Visible is set because becoming visible fires
        ' OnVisibleChanged, which refilters. The explicit UpdateCharts below covers a control that
        ' was already visible, where no change event fires.
        Me.m_Initializing = False
        Me.Visible = True

        UpdateCharts()
    End Sub

    ''' <summary>
    ''' Clears IsFiltered on every series so each is attached to its chart; used whenever the
    ''' control hides itself.
    ''' </summary>
    Private Sub ShowAll()
        For Each chart As EvvezoTeeChart In Me.m_Charts
            For Each item As LegendSeries In chart.ListOfLegendSeries
                item.IsFiltered = False
            Next
            chart.InitializeLegend(True)
        Next
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        UpdateCharts()
    End Sub

    ''' <summary>
    ''' The LegendSeries.IsFiltered setter attaches or detaches a series only when the value
    ''' changes, so repeated calls leave unchanged series alone.
    ''' </summary>
    Private Sub UpdateCharts()

        If Me.m_Initializing = False AndAlso
        Me.Visible AndAlso
        Me.FilterComboBox.SelectedIndex >= 0 Then
            ' We cast here because the Items property of a combo box is evolved from
            ' before generics, and we always populate a combo box from a typed list anyhow.
            Dim filter As SeriesFilter =
            DirectCast(Me.FilterComboBox.Items(Me.FilterComboBox.SelectedIndex), SeriesFilter)

            For Each chart As EvvezoTeeChart In Me.m_Charts
                For Each item As LegendSeries In chart.ListOfLegendSeries
                    item.IsFiltered = filter.IsFiltered(item)
                Next
                chart.InitializeLegend(True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Special code is necessary to prune out unused combinations.
    ''' </summary>
    ''' <remarks>
    ''' The filter entries are used to figure out if the set needs to be filtered
    ''' in the first place. However, for filter display purposes, we only want to
    ''' show filters which actually let at least one series through.
    ''' </remarks>
    Private Sub PruneUnusedFilters()
        ' Series from all charts are pooled, so a filter survives if it passes at least one series
        ' in any chart.
        Dim ActualList As New List(Of LegendSeries)

        For Each chart As EvvezoTeeChart In Me.m_Charts
            For Each item As LegendSeries In chart.ListOfLegendSeries
                ActualList.Add(item)
            Next
        Next

        If ActualList.Count = 0 Then
            Return
        End If

        ' The loop runs backward so RemoveAt does not shift filters not yet checked.
        For i As Integer = Me.m_Filters.Count - 1 To 0 Step -1
            Dim ItemFound As Boolean = False

            For Each Info As LegendSeries In ActualList
                ' A series with a blank name passes every single-name filter, so one series
                ' without an entity name keeps every EntityFilter. NullFilter passes everything
                ' and is never removed.
                If Me.m_Filters(i).IsFiltered(Info) = False Then
                    ItemFound = True
                    Exit For
                End If
            Next

            If ItemFound = False Then
                Me.m_Filters.RemoveAt(i)
            End If
        Next
    End Sub

#End Region

#Region "Sub Classes"

    ''' <summary>
    ''' Caption is displayed and ComparisonValue is bound as the combo value. IsFiltered returns
    ''' True when a series should be hidden.
    ''' </summary>
    Private MustInherit Class SeriesFilter

#Region "Properties"

        Public Property Caption As String
        Public Property ComparisonValue As String

        Public MustOverride Function IsFiltered(info As LegendSeries) As Boolean

#End Region

#Region "Constructors"

        Public Sub New(ByVal captionText As String, ByVal comparisonText As String)
            Me.Caption = captionText
            Me.ComparisonValue = comparisonText
        End Sub

#End Region

        ''' <summary>
        ''' Blank or Nothing text is never filtered, so series lacking the compared name stay
        ''' visible. Otherwise the series is hidden unless its text equals ComparisonValue, with
        ''' case sensitivity following the project's Option Compare setting.
        ''' </summary>
        Protected Function IsFiltered(ByVal text As String) As Boolean

            If String.IsNullOrWhiteSpace(text) Then
                Return False
            Else
                Return text <> Me.ComparisonValue

            End If

        End Function

    End Class

    ''' <summary>
    ''' The (All) entry hides nothing; Initialize adds it first unless the list is long.
    ''' </summary>
    Private Class NullFilter
        Inherits SeriesFilter

        Public Sub New()
            MyBase.New("(All)", String.Empty)
        End Sub

        Public Overrides Function IsFiltered(info As LegendSeries) As Boolean
            Return False
        End Function

    End Class

    Private Class EntityFilter
        Inherits SeriesFilter

        Public Sub New(ByVal text As String)
            MyBase.New(text, text)
        End Sub

        Public Overrides Function IsFiltered(info As LegendSeries) As Boolean

            Return IsFiltered(info.EntityName)

        End Function

    End Class

    Private Class ForecastFilter
        Inherits SeriesFilter

        Public Sub New(ByVal text As String)
            MyBase.New(text, text)
        End Sub

        Public Overrides Function IsFiltered(info As LegendSeries) As Boolean

            Return IsFiltered(info.CaseName)

        End Function
    End Class

    Private Class ModelFilter
        Inherits SeriesFilter

        Public Sub New(ByVal text As String)
            MyBase.New(text, text)
        End Sub

        Public Overrides Function IsFiltered(info As LegendSeries) As Boolean

            Return IsFiltered(info.ModelName)

        End Function
    End Class

    ''' <summary>
    ''' The compared text always contains " - ", so the blank exemption never applies. A series with
    ''' entity "A" and no case name yields "A - ", which differs from "A - F1", so it is hidden.
    ''' </summary>
    Private Class EntityForecastFilter
        Inherits SeriesFilter

        Public Sub New(ByVal entityName As String, ByVal forecastName As String)
            MyBase.New(entityName & " - " & forecastName, entityName & " - " & forecastName)
        End Sub

        Public Overrides Function IsFiltered(info As LegendSeries) As Boolean

            Return IsFiltered(info.EntityName & " - " & info.CaseName)

        End Function
    End Class

#End Region

End Class
End Namespace
