' Split container that collapses one panel (Panel1 unless PanelToCollapse is set to Panel2) to a
' thin strip and later restores it, toggled by double-click or by the IsCollapsed property.
' Collapse saves the panel's minimum size, the splitter width and the splitter's fixed state.
' Through StoreSplitterParameter it also saves either the fixed panel's size or the splitter's
' position as a ratio, then pins the splitter at GetCollapsedDistance and doubles its width.
' Expand puts those values back and computes the distance with GetNewSplitterDistance, so a resize
' while collapsed keeps the fixed panel's size or the ratio. Collapse and Expand check
' m_IsCollapsed first, and the IsCollapsed setter updates the flag only after calling them, so
' repeated requests do nothing. While IsCollapsingEnabled is False, the setter ignores requests.
Partial Public Class EvvezoCollapsibleSplitContainer
    Inherits SplitContainer


    Public Sub New()
        ' Required for Windows Form Designer support

        Me.InitializeComponent()

    End Sub

    Private m_IsCollapsed As Boolean = False
    ''' <summary>
    ''' Field initializers run after the base SplitContainer constructor, so Panel1 already exists
    ''' here.
    ''' </summary>
    Private m_PanelToCollapse As SplitterPanel = Me.Panel1
    Private m_IsCollapsingEnabled As Boolean = True
    Private m_ExpandedPanelMinSize As Integer = 0
    ''' <summary>
    ''' Overwritten with the real width on each collapse; this starting value is only used if Expand
    ''' ran before any Collapse.
    ''' </summary>
    Private m_ExpandedSplitterWidth As Integer = 5

    Private m_WasSplitterFixed As Boolean

    Private xToolTip As New ToolTip
    ''' <summary>
    ''' Only one of these two is refreshed per collapse, chosen by FixedPanel, and
    ''' GetNewSplitterDistance reads the same one back.
    ''' </summary>
    Private m_FixedPanelSize As Integer = 0
    Private m_splitterRatio As Double = 0

    ''' <summary>
    ''' Turning collapsing off expands a collapsed panel and clears the collapsed flag.
    ''' </summary>
    Public Property IsCollapsingEnabled As Boolean
        Get
            IsCollapsingEnabled = m_IsCollapsingEnabled
        End Get
        Set(AValue As Boolean)
            If Not AValue Then
                Me.Expand()
                m_IsCollapsed = False
            End If
            m_IsCollapsingEnabled = AValue
        End Set

    End Property

    ''' <summary>
    ''' The flag is written after Collapse or Expand because both methods read the old value to skip
    ''' a repeated request.
    ''' </summary>
    Public Property IsCollapsed As Boolean
        Get
            IsCollapsed = m_IsCollapsed
        End Get
        Set(ByVal value As Boolean)
            If IsCollapsingEnabled Then
                If value Then
                    Me.Collapse()
                Else
                    Me.Expand()
                End If
                m_IsCollapsed = value
            End If
        End Set
    End Property

    Public Property PanelToCollapse As SplitterPanel
        Get
            Return m_PanelToCollapse
        End Get
        Set(ByVal value As SplitterPanel)
            ' A panel whose Parent is not this container is ignored, and the previous choice is
            ' kept.
            If (value.Parent Is Me) Then
                m_PanelToCollapse = value
            End If
        End Set
    End Property

    Private Function GetMinimumCollapsedPadding() As Integer

        Select Case BorderStyle
            Case System.Windows.Forms.BorderStyle.Fixed3D
                GetMinimumCollapsedPadding = 4
            Case Else
                GetMinimumCollapsedPadding = 1
        End Select

    End Function

    ''' <summary>
    ''' For Panel1 this is the padding from the near edge. For Panel2 it is measured from the far
    ''' edge: for example, vertical, width 300, splitter width 5 and no Fixed3D border give 300 - 1
    ''' - 5 = 294.
    ''' </summary>
    Private Function GetCollapsedDistance() As Integer

        Dim minimumCollapsedPadding As Integer = Me.GetMinimumCollapsedPadding
        If (PanelToCollapse Is Me.Panel1) Then
            GetCollapsedDistance = minimumCollapsedPadding
        Else
            If (Me.Orientation = Orientation.Vertical) Then
                GetCollapsedDistance = Me.Width - minimumCollapsedPadding - Me.SplitterWidth
            Else
                GetCollapsedDistance = Me.Height - minimumCollapsedPadding - Me.SplitterWidth
            End If
        End If

    End Function

    Private Sub Collapse()

        If Not IsCollapsed Then

            'Set up the panel to collapse
            If (PanelToCollapse Is Me.Panel1) Then
                m_ExpandedPanelMinSize = Me.Panel1MinSize
                ' The minimum size is zeroed first because SplitterDistance rejects values that
                ' would make the panel smaller than its minimum size, which the collapsed distance
                ' usually would.
                Me.Panel1MinSize = 0
            Else
                m_ExpandedPanelMinSize = Me.Panel2MinSize
                Me.Panel2MinSize = 0
            End If

            ' This must run before SplitterDistance changes, because it reads the current expanded
            ' distance.
            Me.StoreSplitterParameter()

            'Set up the splitter
            m_WasSplitterFixed = IsSplitterFixed
            m_ExpandedSplitterWidth = Me.SplitterWidth
            Me.SplitterDistance = Me.GetCollapsedDistance
            IsSplitterFixed = True
            Me.SplitterWidth = 2 * m_ExpandedSplitterWidth

        End If

    End Sub

    Private Sub StoreSplitterParameter()

        If Me.Orientation = Orientation.Vertical Then

            Select Case Me.FixedPanel

                Case Windows.Forms.FixedPanel.Panel1
                    m_FixedPanelSize = Me.Panel1.Width
                Case Windows.Forms.FixedPanel.Panel2
                    m_FixedPanelSize = Me.Panel2.Width
                Case Else
                    ' Example: width 405, splitter width 5 and distance 100 give a ratio of 100 /
                    ' 400 = 0.25.
                    m_splitterRatio = Me.SplitterDistance / (Me.Width - Me.SplitterWidth)

            End Select

        Else
            Select Case Me.FixedPanel

                Case Windows.Forms.FixedPanel.Panel1
                    m_FixedPanelSize = Me.Panel1.Height
                Case Windows.Forms.FixedPanel.Panel2
                    m_FixedPanelSize = Me.Panel2.Height
                Case Else
                    m_splitterRatio = Me.SplitterDistance / (Me.Height - Me.SplitterWidth)

            End Select
        End If

    End Sub

    Private Sub Expand()

        If IsCollapsed Then

            'Set up the splitter
            Me.IsSplitterFixed = m_WasSplitterFixed
            ' The width is restored before the distance is computed because GetNewSplitterDistance
            ' subtracts the current SplitterWidth.
            Me.SplitterWidth = m_ExpandedSplitterWidth

            'Set up the panel to collapse
            If (PanelToCollapse Is Me.Panel1) Then
                Me.Panel1MinSize = m_ExpandedPanelMinSize
            Else
                Me.Panel2MinSize = m_ExpandedPanelMinSize
            End If

            Me.SplitterDistance = GetNewSplitterDistance()

        End If

    End Sub

    ''' <summary>
    ''' With no fixed panel, the saved ratio is applied to the current size. The 0.25 ratio above on
    ''' a container widened to 805 gives CInt(0.25 * 800) = 200.
    ''' </summary>
    Private Function GetNewSplitterDistance() As Integer

        GetNewSplitterDistance = 0

        Select Case Me.FixedPanel
            Case Windows.Forms.FixedPanel.Panel1
                GetNewSplitterDistance = m_FixedPanelSize
            Case Windows.Forms.FixedPanel.Panel2
                If Me.Orientation = Orientation.Vertical Then
                    GetNewSplitterDistance = Me.Width - m_FixedPanelSize - Me.SplitterWidth
                Else
                    GetNewSplitterDistance = Me.Height - m_FixedPanelSize - Me.SplitterWidth
                End If
            Case Else
                If Me.Orientation = Orientation.Vertical Then
                    GetNewSplitterDistance = CInt(m_splitterRatio * (Me.Width - Me.SplitterWidth))
                Else
                    GetNewSplitterDistance = CInt(m_splitterRatio * (Me.Height - Me.SplitterWidth))
                End If

        End Select

        ' A fixed panel larger than the container gives a negative result, which is clamped to 0.
        If GetNewSplitterDistance < 0 Then GetNewSplitterDistance = 0

    End Function

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)

        MyBase.OnDoubleClick(e)

        ' This goes through the property setter, so double-clicking does nothing while collapsing
        ' is disabled.
        Me.IsCollapsed = Not Me.IsCollapsed

    End Sub

    Protected Overrides Sub OnMouseHover(ByVal e As System.EventArgs)

        MyBase.OnMouseHover(e)

        If IsCollapsingEnabled Then
            If Me.IsCollapsed Then
                xToolTip.SetToolTip(Me, "Double-click to expand")
            Else
                xToolTip.SetToolTip(Me, "Double-click to collapse")
            End If
        Else
            xToolTip.RemoveAll()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)

        xToolTip.Hide(Me)

    End Sub

    Private Sub EvvezoCollapsibleSplitContainer_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        xToolTip.Dispose()
    End Sub
End Class
