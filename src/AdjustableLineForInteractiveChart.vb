' Adapts an adjustable chart line to the interactive chart form. The constructor registers the
' line with the form, formats its adjustable points as whole numbers with thousands separators,
' and gives the function a lower range bound of 0.0. Optional delegates supply the X values where
' a prediction starts and ends. UpdatePredictionStartAndEndPoints evaluates them, maps them
' through the line's function and plot multipliers, and adds the resulting markers to the form's
' marker series on the same vertical axis as this line.
Option Strict On
Option Explicit On
Option Infer Off


Imports VB = Microsoft.VisualBasic
Imports Steema.TeeChart
Imports System.Windows.Forms

Friend Class AdjustableLineForInteractiveChart
    Inherits AdjustableTeeChartLine
    Friend ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints As String = ""

    Private m_ParentInteractiveChart As InteractiveChartForm
    Private m_ParentEntity As EntityInScenario
    ''' <summary>
    ''' Either delegate may be Nothing, in which case that marker is not added.
    ''' </summary>
    Friend PredictionStart_X As ParameterlessFn
    Friend PredictionEnd_X As ParameterlessFn

    Public Delegate Function ParameterlessFn() As Double

    Public Sub New(Parent_InteractiveChart As InteractiveChartForm,
                   Parent_Entity As EntityInScenario,
                   ByRef LineXtoYfn As AdjustableTeeChartLine.XtoYfunction,
                   Xmin As Double,
                   Xmax As Double,
                   Optional FnXtoPlotMultiplier As Double = 1.0#,
                   Optional FnYtoPlotMultiplier As Double = 1.0#)

        MyBase.New(Parent_InteractiveChart.Chart1, LineXtoYfn, Xmin, Xmax, FnXtoPlotMultiplier, FnYtoPlotMultiplier)
        m_ParentEntity = Parent_Entity
        m_ParentInteractiveChart = Parent_InteractiveChart
        ParentInteractiveChart.AddAdjustableLine(Me)
        AdjustablePointsSeries.ValueFormat = "#,##0"

        Me.FunctionRangeLowerBound = New AdjustableTeeChartLine.Bound(Me, 0.0#, AdjustableTeeChartLine.Bound.BoundTypes.RangeLower)
    End Sub

    Public ReadOnly Property ParentInteractiveChart As InteractiveChartForm
        Get
            Return m_ParentInteractiveChart
        End Get
    End Property
    Public ReadOnly Property ParentEntity As EntityInScenario
        Get
            Return m_ParentEntity
        End Get
    End Property
    ''' <summary>
    ''' Chooses the form's marker series on the same vertical axis as this line's points, so the
    ''' markers share the scale of the line they belong to.
    ''' </summary>
    Friend ReadOnly Property PredictionStartAndEndPoints As Styles.Points
        Get
            If AdjustablePointsSeries.VertAxis = Steema.TeeChart.Styles.VerticalAxis.Left Then
                Return ParentInteractiveChart.PredictionStartAndEndPoints_OnLeftAxis
            Else
                Return ParentInteractiveChart.PredictionStartAndEndPoints_OnRightAxis
            End If
        End Get
    End Property
    ''' <summary>
    ''' Adds points without clearing the target series, and does nothing while the line's FastLine
    ''' is hidden. Example: with FunctionXtoPlotMultiplier 1000 and PredictionStart_X returning 2.5,
    ''' the raw plotted X is 2500 before bounding. The Y is XtoYfn(2.5) times
    ''' FunctionYtoPlotMultiplier.
    ''' </summary>
    Friend Sub UpdatePredictionStartAndEndPoints()

        Dim StartPointX As Double
        Dim EndPointX As Double


        If FastLine.Visible Then

            If PredictionStart_X IsNot Nothing Then
                StartPointX = Utilities.CDbl_Bounded(FunctionXtoPlotMultiplier * PredictionStart_X(), 0.0#)
                Dim StartPointy As Double
                StartPointy = Utilities.CDbl_Bounded(FunctionYtoPlotMultiplier * XtoYfn(PredictionStart_X()), 0.0#)


                ' When the plot swaps axes, the function's Y goes on the horizontal axis, so the
                ' logarithmic check moves to that axis. A value of zero or below is skipped on a
                ' log axis because it cannot be drawn there.
                If Not PlotXYisFunctionYX Then
                    If StartPointy > 0.0# OrElse Not PredictionStartAndEndPoints.GetVertAxis.Logarithmic Then PredictionStartAndEndPoints.Add(StartPointX, StartPointy)
                Else
                    If StartPointy > 0.0# OrElse Not PredictionStartAndEndPoints.GetHorizAxis.Logarithmic Then PredictionStartAndEndPoints.Add(StartPointy, StartPointX)
                End If
            End If
            ' Same steps as for the start marker, using the end delegate.
            If PredictionEnd_X IsNot Nothing Then
                EndPointX = Utilities.CDbl_Bounded(FunctionXtoPlotMultiplier * PredictionEnd_X(), 0.0#)
                Dim EndPointy As Double
                EndPointy = Utilities.CDbl_Bounded(FunctionYtoPlotMultiplier * XtoYfn(PredictionEnd_X()), 0.0#)

                If Not PlotXYisFunctionYX Then
                    If EndPointy > 0.0# OrElse Not PredictionStartAndEndPoints.GetVertAxis.Logarithmic Then PredictionStartAndEndPoints.Add(EndPointX, EndPointy)
                Else
                    If EndPointy > 0.0# OrElse Not PredictionStartAndEndPoints.GetHorizAxis.Logarithmic Then PredictionStartAndEndPoints.Add(EndPointy, EndPointX)
                End If
            End If

        End If
    End Sub

End Class
