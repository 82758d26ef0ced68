Imports Steema.TeeChart.Styles

''' <summary>
''' Base of the interactive decline charts of a well: history and test points, and per editable
''' scenario one or more AdjustableLineForInteractiveChart whose points the user drags to refit
''' the production model. Derived forms build their curves in SetUpCurvesAndAxes and refresh the
''' points and limits in UpdateCurveSetUp_DerivedClassSpecific. The form can sit embedded in a
''' host control of another form, or float on its own.
''' </summary>
Friend Class InteractiveChartForm
    Inherits FormWithScenarioSelection

    Public Enum DisplayModes
        FullChart
        SimplifiedChart
    End Enum

    Friend WithEvents Chart1 As Charting.EvvezoTeeChart
    ''' <summary>Short description of the chart, shown as its header.</summary>
    Protected ChartShortName As String = ""
    ''' <summary>Whether history X values are plotted as dates.</summary>
    Protected m_DateTimeCanBeUsed As Boolean = True
    ''' <summary>Lines the user had hidden before a scenario change hid the rest.</summary>
    Friend ReadOnly HiddenAdjustableLinesSetToNotVisible As New List(Of AdjustableLineForInteractiveChart)
    Private ReadOnly m_AdjustableLines As New List(Of AdjustableLineForInteractiveChart)
    Friend PredictionStartAndEndPoints_OnLeftAxis As Points
    Friend PredictionStartAndEndPoints_OnRightAxis As Points

    Private m_HostControlWhenEmbedded As Control
    Private m_Embedded As Boolean
    Private m_DisplayModeWhenEmbedded As DisplayModes = DisplayModes.FullChart
    Private m_PointWasDragged As Boolean

    Public Sub New()
        MyBase.New()
        Chart1 = New Charting.EvvezoTeeChart With {.Dock = DockStyle.Fill}
        Controls.Add(Chart1)
        Chart1.BringToFront()
    End Sub

#Region "Overridables"
    Public Overridable Sub SetUpCurvesAndAxes()
    End Sub

    Public Overridable Sub UpdateCurveSetUp_DerivedClassSpecific()
    End Sub

    Friend Overridable Sub SetFutureDefaultPropertiesToSeries(ByVal MySeries As Series)
    End Sub

    Protected Overridable Function AddLineFromOtherWellProperties(ByVal FromWellProps As WellProperties) As AdjustableTeeChartLine
        Return Nothing
    End Function

    Protected Overridable Function GetSubHeaderText() As String
        Return ""
    End Function
#End Region

#Region "Entity and curves"
    ''' <summary>The production source of the entity in the active scenario.</summary>
    Protected ReadOnly Property DataProductionSource As IProductionSource
        Get
            Return TryCast(MyScenarioEntity, IProductionSource)
        End Get
    End Property

    Friend ReadOnly Property NetworkType As Network.NetworkTypeList
        Get
            Dim MyNode As Node = TryCast(MyModelEntity, Node)
            If MyNode Is Nothing OrElse MyNode.ParentNetwork Is Nothing Then Return Network.NetworkTypeList.ftProduction
            Return MyNode.ParentNetwork.NetworkType
        End Get
    End Property

    Friend ReadOnly Property AdjustableLines As List(Of AdjustableLineForInteractiveChart)
        Get
            Return m_AdjustableLines
        End Get
    End Property

    Friend Sub AddAdjustableLine(NewLine As AdjustableLineForInteractiveChart)
        m_AdjustableLines.Add(NewLine)
        AddHandler NewLine.PointDragged, AddressOf AdjustableLine_PointDragged
    End Sub

    ''' <summary>
    ''' Clears the chart and rebuilds it for the new entity: the derived form's curves first, then
    ''' the refresh of points, limits and sub-header.
    ''' </summary>
    Friend Overrides Sub SetModelEntity(ByVal NewModelEntity As EntityInModel)
        MyBase.SetModelEntity(NewModelEntity)
        ClearChart()
        If NewModelEntity Is Nothing Then Exit Sub

        SetUpCurvesAndAxes()
        For Each MySeries As Series In Chart1.Series
            SetFutureDefaultPropertiesToSeries(MySeries)
        Next
        Chart1.Header.Text = ChartShortName
        UpdateCurveSetUp()
    End Sub

    Private Sub ClearChart()
        For Each MyLine In m_AdjustableLines
            RemoveHandler MyLine.PointDragged, AddressOf AdjustableLine_PointDragged
        Next
        m_AdjustableLines.Clear()
        HiddenAdjustableLinesSetToNotVisible.Clear()
        Chart1.Series.Clear()
        Chart1.Chart.Tools.Clear()
        Chart1.Axes.Custom.Clear()
        PredictionStartAndEndPoints_OnLeftAxis = Nothing
        PredictionStartAndEndPoints_OnRightAxis = Nothing
    End Sub

    ''' <summary>Refreshes the adjustable lines, the prediction markers and the sub-header.</summary>
    Friend Sub UpdateCurveSetUp()
        If MyModelEntity Is Nothing OrElse MyModelEntity.IsDeleted Then Exit Sub
        UpdateCurveSetUp_DerivedClassSpecific()
        UpdatePredictionStartAndEndPoints()
        Chart1.SubHeader.Text = If(DataProductionSource Is Nothing, "", GetSubHeaderText())
        ApplyDisplayMode()
        Chart1.Invalidate()
    End Sub

    ''' <summary>
    ''' Creates the series that mark where each line's prediction starts and ends: one on the left
    ''' axis and, when asked, one on the right axis (otherwise both names refer to the left one).
    ''' </summary>
    Protected Sub SetUpPredictionStartAndEndPointSeries(ByVal UseRightAxisToo As Boolean)
        PredictionStartAndEndPoints_OnLeftAxis = NewPredictionPointsSeries(VerticalAxis.Left)
        If UseRightAxisToo Then
            PredictionStartAndEndPoints_OnRightAxis = NewPredictionPointsSeries(VerticalAxis.Right)
        Else
            PredictionStartAndEndPoints_OnRightAxis = PredictionStartAndEndPoints_OnLeftAxis
        End If
    End Sub

    Private Function NewPredictionPointsSeries(ByVal Axis As VerticalAxis) As Points
        Dim MySeries As New Points(Chart1.Chart) With {.Title = "Prediction start and end", .VertAxis = Axis, .Color = Color.Black}
        MySeries.Legend.Visible = False
        MySeries.Pointer.Style = PointerStyles.Triangle
        Return MySeries
    End Function

    Private Sub UpdatePredictionStartAndEndPoints()
        If PredictionStartAndEndPoints_OnLeftAxis Is Nothing Then Exit Sub
        PredictionStartAndEndPoints_OnLeftAxis.Clear()
        PredictionStartAndEndPoints_OnRightAxis.Clear()
        For Each MyLine In m_AdjustableLines
            MyLine.UpdatePredictionStartAndEndPoints()
        Next
    End Sub

    ''' <summary>Adds the pairs whose Y is positive, so a logarithmic axis can show them all.</summary>
    Protected Sub AddArraysToTChartSeriesOnlyWhenPositiveYval(ByVal MySeries As Series, ByVal Xvalues() As Double, ByVal Yvalues() As Double)
        If Xvalues Is Nothing OrElse Yvalues Is Nothing Then Exit Sub
        For i As Integer = 0 To Math.Min(Xvalues.Length, Yvalues.Length) - 1
            If Yvalues(i) > 0 Then MySeries.Add(Xvalues(i), Yvalues(i))
        Next
    End Sub

    Protected Sub AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(ByVal MySeries As Series, ByVal Dates() As Date, ByVal Yvalues() As Double)
        If Dates Is Nothing Then Exit Sub
        AddArraysToTChartSeriesOnlyWhenPositiveYval(MySeries, Array.ConvertAll(Dates, Function(D) D.ToOADate), Yvalues)
    End Sub

    ''' <summary>While a point is dragged, the other lines follow the model it changes.</summary>
    Private Sub AdjustableLine_PointDragged(ByVal sender As AdjustableTeeChartLine, ByVal Point As AdjustablePoint)
        m_PointWasDragged = True
        For Each MyLine In m_AdjustableLines
            If MyLine IsNot sender Then MyLine.ApplyFunction()
        Next
        UpdatePredictionStartAndEndPoints()
        If DataProductionSource IsNot Nothing Then Chart1.SubHeader.Text = GetSubHeaderText()
    End Sub

    ''' <summary>When a drag ends, the rest of the program is told the entity has changed.</summary>
    Private Sub Chart1_MouseUp(sender As Object, e As MouseEventArgs) Handles Chart1.MouseUp
        Try
            If Not m_PointWasDragged Then Exit Sub
            m_PointWasDragged = False
            If MyModelEntity IsNot Nothing Then MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Overrides Sub ActOnGuiNeedsUpdating(ByVal sender As Object, ByVal e As EventArgs)
        Try
            UpdateCurveSetUp()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Overrides Sub ParentModel_ActiveScenarioChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.ParentModel_ActiveScenarioChanged(sender, e)
        Try
            UpdateCurveSetUp()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Friend Sub ShowChartEditorModal()
        Chart1.ShowChartEditorModal()
    End Sub
#End Region

#Region "Embedding"
    ''' <summary>The control the form fills while Embedded.</summary>
    Friend Property HostControlWhenEmbedded As Control
        Get
            Return m_HostControlWhenEmbedded
        End Get
        Set(value As Control)
            m_HostControlWhenEmbedded = value
            ' Mono's modal loop disables the window of every other open form, embedded ones too, so
            ' each showing of the host form enables this one again.
            If value IsNot Nothing AndAlso value.FindForm() IsNot Nothing Then AddHandler value.FindForm().VisibleChanged, AddressOf HostForm_VisibleChanged
            If m_Embedded Then Embedded = True
        End Set
    End Property

    Private Sub HostForm_VisibleChanged(sender As Object, e As EventArgs)
        If m_Embedded AndAlso DirectCast(sender, Form).Visible Then Enabled = False : Enabled = True
    End Sub

    ''' <summary>
    ''' True puts the form, borderless, inside HostControlWhenEmbedded; False makes it a window of
    ''' its own again.
    ''' </summary>
    Friend Property Embedded As Boolean
        Get
            Return m_Embedded
        End Get
        Set(value As Boolean)
            m_Embedded = value AndAlso m_HostControlWhenEmbedded IsNot Nothing
            Hide()
            If m_Embedded Then
                TopLevel = False
                FormBorderStyle = FormBorderStyle.None
                Parent = m_HostControlWhenEmbedded
                Dock = DockStyle.Fill
            Else
                Parent = Nothing
                Dock = DockStyle.None
                FormBorderStyle = FormBorderStyle.Sizable
                TopLevel = True
                If m_HostControlWhenEmbedded IsNot Nothing Then Owner = m_HostControlWhenEmbedded.FindForm()
            End If
            ApplyDisplayMode()
            Show()
        End Set
    End Property

    Friend Property DisplayModeWhenEmbedded As DisplayModes
        Get
            Return m_DisplayModeWhenEmbedded
        End Get
        Set(value As DisplayModes)
            m_DisplayModeWhenEmbedded = value
            ApplyDisplayMode()
        End Set
    End Property

    ''' <summary>A simplified chart (small, embedded) shows no titles, sub-header or legend.</summary>
    Private Sub ApplyDisplayMode()
        Dim Full As Boolean = Not m_Embedded OrElse m_DisplayModeWhenEmbedded = DisplayModes.FullChart
        Chart1.Header.Visible = Full
        Chart1.SubHeader.Visible = Full AndAlso Chart1.SubHeader.Text <> ""
        Chart1.Legend.Visible = Full
        Chart1.Axes.Left.Title.Visible = Full
        Chart1.Axes.Bottom.Title.Visible = Full
    End Sub

    ''' <summary>Closing an undocked chart that has a host puts it back into the host.</summary>
    Private Sub InteractiveChartForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Not m_Embedded AndAlso m_HostControlWhenEmbedded IsNot Nothing _
            AndAlso Not m_HostControlWhenEmbedded.IsDisposed Then
            e.Cancel = True
            Embedded = True
        End If
    End Sub
#End Region

End Class
