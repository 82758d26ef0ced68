' Stand-in for Steema TeeChart (Steema.TeeChart.Tools): hover tips showing point marks and a tool
' that lets the user drag a series point with the mouse. Written from the FUTURE callers; not the
' vendor's code.
Imports System.Windows.Forms
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart.Tools

    Public Enum DragPointStyles
        Both
        X
        Y
    End Enum

    ''' <summary>Shows the mark text of the point under the mouse as a tool tip.</summary>
    Public Class MarksTip
        Inherits Tool
        Private ReadOnly m_Tip As New ToolTip()
        Private m_LastText As String
        Public Property Style As MarksStyles = MarksStyles.Value

        Public Sub New(c As Chart)
            MyBase.New(c)
        End Sub

        Public Property MouseDelay As Integer
            Get
                Return m_Tip.InitialDelay
            End Get
            Set(value As Integer)
                m_Tip.InitialDelay = value
            End Set
        End Property

        Public Property HideDelay As Integer
            Get
                Return m_Tip.AutoPopDelay
            End Get
            Set(value As Integer)
                m_Tip.AutoPopDelay = value
            End Set
        End Property

        Friend Overrides Sub MouseMove(e As MouseEventArgs)
            Dim ctl = TryCast(m_Chart.Parent, Control)
            If ctl Is Nothing Then Return
            Dim text As String = Nothing
            For i = m_Chart.Series.Count - 1 To 0 Step -1
                Dim s = m_Chart.Series(i)
                If Not s.Visible Then Continue For
                Dim idx = s.Clicked(e.X, e.Y)
                If idx >= 0 Then text = s.GetMarkText(idx) : Exit For
            Next
            If text = m_LastText Then Return
            m_LastText = text
            If text Is Nothing Then m_Tip.Hide(ctl) Else m_Tip.Show(text, ctl, e.X + 12, e.Y + 12, m_Tip.AutoPopDelay)
        End Sub
    End Class

    ''' <summary>Lets the user drag a point of Series; raises Drag after each move.</summary>
    Public Class DragPoint
        Inherits Tool
        Public Delegate Sub DragPointEventHandler(sender As DragPoint, index As Integer)
        Public Event Drag As DragPointEventHandler
        Public Property Series As Series
        Public Property Style As DragPointStyles = DragPointStyles.Both
        Private m_Index As Integer = -1

        Public Sub New(c As Chart)
            MyBase.New(c)
        End Sub

        Friend Overrides Function MouseDown(e As MouseEventArgs) As Boolean
            If Series Is Nothing OrElse Not Series.Visible OrElse e.Button <> MouseButtons.Left Then Return False
            m_Index = Series.Clicked(e.X, e.Y)
            Return m_Index >= 0
        End Function

        Friend Overrides Sub MouseMove(e As MouseEventArgs)
            If m_Index < 0 OrElse m_Index >= Series.Count Then Return
            If Style <> DragPointStyles.Y Then Series.XValues(m_Index) = Series.GetHorizAxis().CalcPosPoint(e.X)
            If Style <> DragPointStyles.X Then Series.YValues(m_Index) = Series.GetVertAxis().CalcPosPoint(e.Y)
            RaiseEvent Drag(Me, m_Index)
            Series.Invalidate()
        End Sub

        Friend Overrides Sub MouseUp(e As MouseEventArgs)
            m_Index = -1
        End Sub
    End Class

End Namespace
