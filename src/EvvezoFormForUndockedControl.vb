''' <summary>
''' Moves a control out of its form into a separate top-level window and leaves a bordered label in
''' its old place with the same size, location, dock and anchor. The constructor walks the Parent
''' chain to find the containing form, which must be an EvvezoFormWithUndockableControls. It makes
''' that form the owner, gives the label that form's context menu, and tags the label with this
''' window so the menu can reach it. While undocked, the window's title tracks the old form's text
''' and its visibility tracks the old form's visibility. On closing, the control takes back its old
''' layout from the label, then the label is disposed and all references are cleared.
''' </summary>
Public Class EvvezoFormForUndockedControl

    Private m_UndockedControl As Control
    Private m_OldParent As Control
    Private m_PlaceHolder As Label
    Private WithEvents m_OldForm As EvvezoFormWithUndockableControls

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Function GetParentForm(ByVal OfControl As Control) As Form
        Dim aParent As Control = OfControl.Parent
        If aParent Is Nothing OrElse TypeOf aParent Is Form Then
            Return aParent
        End If
        Return GetParentForm(aParent)
    End Function

    Public Sub New(ByVal ControlBeingUndocked As Control)
        Me.New
        Parent = Nothing
        TopLevel = True
        ShowInTaskbar = False

        'Make placeholder for the restored control
        m_PlaceHolder = New Label
        m_PlaceHolder.Visible = False
        m_PlaceHolder.BorderStyle = BorderStyle.FixedSingle
        With ControlBeingUndocked
            .Visible = False
            m_PlaceHolder.Parent = .Parent

            m_OldParent = .Parent
            m_OldForm = GetParentForm(ControlBeingUndocked)
            Owner = m_OldForm
            m_PlaceHolder.Size = .Size
            m_PlaceHolder.Location = .Location
            m_PlaceHolder.Dock = .Dock
            m_PlaceHolder.Anchor = .Anchor
            m_PlaceHolder.Text = "Now in separate window. To restore, right-click here or close separate window"
            m_PlaceHolder.ContextMenuStrip = m_OldForm.UndockableControlContextMenuStrip
            m_PlaceHolder.Tag = Me

            SetMyTextFromOldFormText()

            ClientSize = .Size
            FormTools.ConstrainSizeToVisibleScreenArea(Me)
            .Parent = Me
            .Anchor = AnchorStyles.None
            .Dock = DockStyle.Fill
            .Visible = True
        End With
        m_PlaceHolder.Visible = True
        m_UndockedControl = ControlBeingUndocked
    End Sub

    Private Sub SetMyTextFromOldFormText()
        Me.Text = "Undocked from " & m_OldForm.Text
    End Sub

    Public ReadOnly Property UndockedControl As Control
        Get
            Return m_UndockedControl
        End Get
    End Property

    Private Sub RedockControl()
        With UndockedControl
            .Visible = False
            .Parent = m_OldParent
            .Size = m_PlaceHolder.Size
            .Location = m_PlaceHolder.Location
            .Dock = m_PlaceHolder.Dock
            .Anchor = m_PlaceHolder.Anchor
            .Visible = True
        End With
        With m_PlaceHolder
            .Visible = False
            .Parent = Nothing
            .Dispose()
        End With
        m_PlaceHolder = Nothing
    End Sub

    Private Sub EvvezoFormForUndockedControl_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            RedockControl()
            m_OldForm = Nothing
            m_OldParent = Nothing
            m_UndockedControl = Nothing
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub m_OldForm_TextChanged(sender As Object, e As EventArgs) Handles m_OldForm.TextChanged
        Try
            SetMyTextFromOldFormText()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub m_OldForm_VisibleChanged(sender As Object, e As EventArgs) Handles m_OldForm.VisibleChanged
        Try
            If Not IsDisposed Then
                Visible = m_OldForm.Visible
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
