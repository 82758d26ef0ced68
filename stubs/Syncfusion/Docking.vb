' Stand-in for Syncfusion.Windows.Forms.Tools.DockingManager: docks controls plainly into a parent with Windows
' Forms docking, and floats them as their own top-level window (a Form child becomes top-level itself).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Syncfusion.Windows.Forms.Tools

    Public Enum DockingStyle
        Top
        Bottom
        Left
        Right
        Fill
        Tabbed
    End Enum

    Public Class DockingManager
        Inherits Component

        Private ReadOnly m_Floating As New Dictionary(Of Control, Form)
        Private ReadOnly m_LastParent As New Dictionary(Of Control, Control)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property HostControl As ContainerControl

        Public ReadOnly Property ThemeStyle As New DockingThemeStyle

        ''' <summary>
        ''' Raised with empty EventArgs, so a handler can't tell which control moved. Syncfusion's
        ''' event passes DockStateChangeEventArgs, which name the controls.
        ''' </summary>
        Public Event DockStateChanged As EventHandler

        ''' <summary>Puts the control in parentControl, docked to the given side with the given height or width (Fill and Tabbed fill the parent).</summary>
        Public Sub DockControl(ctrl As Control, parentControl As Control, style As DockingStyle, size As Integer)
            Dim wasFloating = IsFloating(ctrl)
            Dim host As Form = Nothing
            If m_Floating.TryGetValue(ctrl, host) Then m_Floating.Remove(ctrl)
            Dim asForm = TryCast(ctrl, Form)
            If asForm IsNot Nothing AndAlso asForm.TopLevel Then
                asForm.Hide()
                asForm.TopLevel = False
                asForm.FormBorderStyle = FormBorderStyle.None
            End If
            ctrl.Parent = parentControl
            If host IsNot Nothing AndAlso host IsNot ctrl Then host.Dispose()
            m_LastParent(ctrl) = parentControl
            Select Case style
                Case DockingStyle.Top : ctrl.Dock = DockStyle.Top : ctrl.Height = size
                Case DockingStyle.Bottom : ctrl.Dock = DockStyle.Bottom : ctrl.Height = size
                Case DockingStyle.Left : ctrl.Dock = DockStyle.Left : ctrl.Width = size
                Case DockingStyle.Right : ctrl.Dock = DockStyle.Right : ctrl.Width = size
                ' Tabbed falls into this case and just fills the parent. Syncfusion's
                ' DockingManager instead adds the control as a tab beside the window already
                ' docked there.
                Case Else : ctrl.Dock = DockStyle.Fill
            End Select
            ctrl.Visible = True
            ctrl.BringToFront()
            If wasFloating Then RaiseEvent DockStateChanged(Me, EventArgs.Empty)
        End Sub

        Public Function IsFloating(ctrl As Control) As Boolean
            Return ctrl IsNot Nothing AndAlso m_Floating.ContainsKey(ctrl)
        End Function

        ''' <summary>Takes the control out of its parent and shows it as a window at the given screen bounds; closing a wrapped control's window docks it back.</summary>
        Public Sub FloatControl(ctrl As Control, bounds As Rectangle)
            If IsFloating(ctrl) Then Return
            If ctrl.Parent IsNot Nothing Then m_LastParent(ctrl) = ctrl.Parent
            Dim owner As Form = If(HostControl?.FindForm(), ctrl.FindForm())
            Dim asForm = TryCast(ctrl, Form)
            Dim host As Form
            If asForm IsNot Nothing Then
                ctrl.Parent = Nothing
                asForm.TopLevel = True
                asForm.FormBorderStyle = FormBorderStyle.Sizable
                host = asForm
            Else
                host = New Form With {.Text = ctrl.Text, .ShowInTaskbar = False}
                ctrl.Parent = host
                ctrl.Dock = DockStyle.Fill
                AddHandler host.FormClosing, Sub(s, e)
                                                 Dim lastParent As Control = Nothing
                                                 If IsFloating(ctrl) AndAlso m_LastParent.TryGetValue(ctrl, lastParent) Then
                                                     e.Cancel = True
                                                     DockControl(ctrl, lastParent, DockingStyle.Fill, 0)
                                                 End If
                                             End Sub
            End If
            m_Floating(ctrl) = host
            host.StartPosition = FormStartPosition.Manual
            host.Bounds = bounds
            If owner IsNot Nothing AndAlso owner IsNot host Then host.Owner = owner
            host.Show()
            RaiseEvent DockStateChanged(Me, EventArgs.Empty)
        End Sub

        Public Class DockingThemeStyle
            Public Property ShowCaptionDottedLines As Boolean = True
        End Class
    End Class

End Namespace
