' Base behaviour for views hosted in a ModelMainGUIControl. InitializeViewControl binds the host.
' From then on the view follows the host's GUI-refresh state through its event, and it reaches the
' model and the shared context menu through the host. Each time the view becomes visible, any
' earlier merge into the host's base menu is undone and the view's own ViewSpecificContextMenu is
' merged in. Clipboard and cut checks rely on GetSelectedEntities, which derived views must
' override, as they must UpdateGUIRefreshState and ActiveEntity.
Imports System.ComponentModel

Partial Public Class ModelViewControl

    ''' <summary>
    ''' Declared WithEvents so ParentModelGUI_GUIRefreshStateUpdated receives the host's event; it
    ''' is cleared on Disposed so a disposed view stops hearing from the host.
    ''' </summary>
    Protected WithEvents m_ParentModelGUI As ModelMainGUIControl
    Friend Overridable ReadOnly Property GetSelectedEntities() As List(Of EntityInModel)
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Friend ReadOnly Property MergedContextMenu As ContextMenuStrip
        Get
            Return ParentModelGUI.BaseModelContextMenuStrip
        End Get
    End Property
    Friend Overridable Function GetDataForWindowsClipboard() As DataObject
        Dim ListOfEntities As List(Of EntityInModel) = GetSelectedEntities
        ' A missing or empty selection still yields an empty DataObject rather than Nothing, so
        ' callers can pass the result straight on.
        If ListOfEntities Is Nothing OrElse ListOfEntities.Count = 0 Then Return New DataObject()

        Dim ISectionData As DataObject = New DataObject

        ' One name per line, so selecting entities A and B puts "A", a newline and "B" on the
        ' clipboard as text.
        ISectionData.SetText(String.Join(Environment.NewLine, ListOfEntities.Select(Function(x) x.Name)))
        Return ISectionData
    End Function
    Friend Overridable Function IsCutAllowed() As Boolean
        ' The cut is refused with a warning when the selection contains the head node.
        If IsHeadNodeInList(GetSelectedEntities) Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("The head node cannot be deleted.", "Cut Failed",
                                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function
    Protected Sub InitializeViewControl(ByVal hostModelGUI As ModelMainGUIControl, ByVal TopicID As Integer)
        m_ParentModelGUI = hostModelGUI
        ' Takes the host's current state once at start, because the event handler only reports
        ' later changes; the base UpdateGUIRefreshState throws, so derived views have to override
        ' it.
        UpdateGUIRefreshState(hostModelGUI.IsGUIRefreshSuspended)
        ' A TopicID of -1 means no help topic is registered for this view.
        If TopicID <> -1 Then fMainForm.SetHelpTopicID(Me, TopicID)
    End Sub
    Protected Overridable Sub ModelViewControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If m_ParentModelGUI IsNot Nothing Then
            m_ParentModelGUI = Nothing
        End If
    End Sub
    Public ReadOnly Property ParentModelGUI As ModelMainGUIControl
        Get
            Return m_ParentModelGUI
        End Get
    End Property
    Private Sub ParentModelGUI_GUIRefreshStateUpdated(newValue As Boolean) Handles m_ParentModelGUI.GUIRefreshStateUpdated
        UpdateGUIRefreshState(newValue)
    End Sub
    Friend Overridable Sub UpdateGUIRefreshState(newValue As Boolean)
        Throw New NotSupportedException
    End Sub
    Public ReadOnly Property ParentModel As Model
        Get
            If ParentModelGUI IsNot Nothing Then
                Return ParentModelGUI.ModelRepresented
            Else
                Return Nothing
            End If
        End Get
    End Property
    Private Sub ModelViewControl_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            ' Skipped at design time, where there is no host GUI to merge into.
            If Me.DesignMode Then Return
            If Me.IsAncestorSiteInDesignMode Then Return

            If Me.Visible Then
                ' With nothing merged yet, Windows Forms returns False here while Mono throws ArgumentNullException: both mean nothing to revert.
                Try : ToolStripManager.RevertMerge(ParentModelGUI.BaseModelContextMenuStrip) : Catch ex As ArgumentNullException : End Try
                ' The base ViewSpecificContextMenu returns a new empty strip on each call, so
                ' views without an override merge nothing.
                ToolStripManager.Merge(ViewSpecificContextMenu, ParentModelGUI.BaseModelContextMenuStrip)
            End If
        Catch Ex As Exception
            ErrorsFromGUI(True, Ex, "", Nothing)
        End Try
    End Sub
    Friend Overridable Sub ViewSpecificContextMenu_Opening(sender As Object, e As CancelEventArgs)
        'Leave blank.
        'Not MustOverride so that not all views need to establish a tailored Context Menu - but those that do can.
    End Sub
    Friend Overridable ReadOnly Property ViewSpecificContextMenu() As ContextMenuStrip
        Get
            Return New ContextMenuStrip
        End Get
    End Property

    Friend Overridable Property ActiveEntity() As EntityInModel
        Get
            Throw New NotImplementedException
        End Get
        Set
            Throw New NotImplementedException
        End Set
    End Property
End Class
