''' <summary>
''' One dock of the main window (Databases, Models, Charts or Reports tab). Each
''' FutureGUIDockableControl shown on it gets a tab of its own; the selected tab holds the active
''' docked control. A control can be floated in its own window from its tab's context menu; closing
''' that window docks it back here.
''' </summary>
Public Class FutureGUIDock
    Inherits UserControl

    Friend WithEvents DockingManager1 As Syncfusion.Windows.Forms.Tools.DockingManager
    Private WithEvents m_TabControl As TabControl
    Private ReadOnly m_DockedControls As New List(Of FutureGUIDockableControl)

    ''' <summary>
    ''' Raised when the caption of the active docked control changes, or another control becomes
    ''' the active one.
    ''' </summary>
    Public Event ActiveCaptionChanged(sender As Object, e As FutureEventArgs)

    ''' <summary>
    ''' Raised when the last docked control leaves this dock.
    ''' </summary>
    Public Event LastDockableControlClosed(sender As Object, e As FutureEventArgs)

    Public Sub New()
        ' The tabs are hidden while the dock is empty, so a panel put in the dock behind them
        ' (such as the main form's start buttons) shows instead.
        m_TabControl = New TabControl With {.Dock = DockStyle.Fill, .Visible = False}
        Me.Controls.Add(m_TabControl)
        DockingManager1 = New Syncfusion.Windows.Forms.Tools.DockingManager With {.HostControl = Me}

        Dim tabMenu As New ContextMenuStrip
        tabMenu.Items.Add("Float", Nothing, AddressOf FloatMenuItem_Click)
        tabMenu.Items.Add("Close", Nothing, AddressOf CloseMenuItem_Click)
        m_TabControl.ContextMenuStrip = tabMenu
    End Sub

#Region "Docked controls"

    Private Function GetTabPage(ByVal dockedControl As FutureGUIDockableControl) As TabPage
        For Each page As TabPage In m_TabControl.TabPages
            If page.Tag Is dockedControl Then Return page
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the control a tab of its own and selects it. A control already here is only selected.
    ''' </summary>
    Public Sub AddDockedControl(ByVal controlToDock As FutureGUIDockableControl)
        If Not m_DockedControls.Contains(controlToDock) Then
            Dim page As New TabPage(controlToDock.Text) With {.Tag = controlToDock}
            m_TabControl.TabPages.Add(page)
            m_DockedControls.Add(controlToDock)
            m_TabControl.Visible = True
            m_TabControl.BringToFront()
            ' Its tab and this dock are shown first: the control loads as it is shown, and a
            ' chart's legend filter shows its series only when it loads visible.
            m_TabControl.SelectedTab = page
            fMainForm.ActiveDock = Me
            DockingManager1.DockControl(controlToDock, page, Syncfusion.Windows.Forms.Tools.DockingStyle.Fill, 0)
        End If
        ActiveDockedControl = controlToDock
    End Sub

    ''' <summary>
    ''' Takes the control and its tab off this dock. The control itself is not closed.
    ''' </summary>
    Public Sub RemoveDockedControl(ByVal controlToRemove As FutureGUIDockableControl)
        If Not m_DockedControls.Remove(controlToRemove) Then Return
        Dim page As TabPage = GetTabPage(controlToRemove)
        If page IsNot Nothing Then
            If controlToRemove.Parent Is page Then page.Controls.Remove(controlToRemove)
            m_TabControl.TabPages.Remove(page)
            page.Dispose()
        End If
        RaiseEvent ActiveCaptionChanged(Me, New FutureEventArgs(ActiveDockedControl))
        If m_DockedControls.Count = 0 Then
            m_TabControl.Visible = False
            RaiseEvent LastDockableControlClosed(Me, New FutureEventArgs(controlToRemove))
        End If
    End Sub

    ''' <summary>
    ''' A copy of the list, so callers can close controls while going through it.
    ''' </summary>
    Public Function GetDockedControls() As List(Of FutureGUIDockableControl)
        Return New List(Of FutureGUIDockableControl)(m_DockedControls)
    End Function

    Public ReadOnly Property IsDockEmpty As Boolean
        Get
            Return m_DockedControls.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' The control on the selected tab. Setting it selects that control's tab and shows it.
    ''' </summary>
    Public Property ActiveDockedControl As FutureGUIDockableControl
        Get
            If m_TabControl.SelectedTab Is Nothing Then Return Nothing
            Return TryCast(m_TabControl.SelectedTab.Tag, FutureGUIDockableControl)
        End Get
        Set(value As FutureGUIDockableControl)
            If value Is Nothing Then Return
            Dim page As TabPage = GetTabPage(value)
            If page Is Nothing Then Return
            m_TabControl.SelectedTab = page
            If Not DockingManager1.IsFloating(value) Then
                value.Visible = True
                value.BringToFront()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Closes every docked control. A control that cancels its closing stays on the dock.
    ''' </summary>
    Public Sub CloseAllDockedControls()
        For Each dockedControl As FutureGUIDockableControl In GetDockedControls()
            dockedControl.Close()
        Next
    End Sub

    ''' <summary>
    ''' Called by a docked control when its Text changes.
    ''' </summary>
    Friend Sub UpdateCaption(ByVal dockedControl As FutureGUIDockableControl, ByVal newCaption As String)
        Dim page As TabPage = GetTabPage(dockedControl)
        If page Is Nothing Then Return
        page.Text = newCaption
        If dockedControl Is ActiveDockedControl Then RaiseEvent ActiveCaptionChanged(Me, New FutureEventArgs(newCaption))
    End Sub

#End Region

#Region "Events"

    Private Sub m_TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles m_TabControl.SelectedIndexChanged
        RaiseEvent ActiveCaptionChanged(Me, New FutureEventArgs(ActiveDockedControl))
    End Sub

    ''' <summary>
    ''' A floating control docked back by the DockingManager (for instance into this dock at the
    ''' top) returns to its own tab.
    ''' </summary>
    Private Sub DockingManager1_DockStateChanged(sender As Object, e As EventArgs) Handles DockingManager1.DockStateChanged
        For Each dockedControl As FutureGUIDockableControl In GetDockedControls()
            Dim page As TabPage = GetTabPage(dockedControl)
            If page IsNot Nothing AndAlso Not DockingManager1.IsFloating(dockedControl) AndAlso dockedControl.Parent IsNot page Then
                DockingManager1.DockControl(dockedControl, page, Syncfusion.Windows.Forms.Tools.DockingStyle.Fill, 0)
                ActiveDockedControl = dockedControl
            End If
        Next
    End Sub

    Private Sub FloatMenuItem_Click(sender As Object, e As EventArgs)
        Dim active As FutureGUIDockableControl = ActiveDockedControl
        If active Is Nothing OrElse DockingManager1.IsFloating(active) Then Return
        Dim bounds As Rectangle = m_TabControl.RectangleToScreen(m_TabControl.DisplayRectangle)
        DockingManager1.FloatControl(active, bounds)
    End Sub

    Private Sub CloseMenuItem_Click(sender As Object, e As EventArgs)
        Try
            ActiveDockedControl?.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

End Class
