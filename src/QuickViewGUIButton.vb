''' <summary>
''' A toolbar split button that stands for one QuickView. The view's name is the button text, and
''' the drop-down's five menu items are re-raised as events that carry the represented view, so the
''' code handling those events does the actual replace, rename, delete or reorder. Initialize binds
''' the view; the one-argument constructor also calls it. Initialize stores the view in the field
''' and in Tag, then syncs the text and the position in the strip. RemoveStoredQV clears both
''' references, so later clicks raise their events with Nothing.
''' </summary>
Friend Class QuickViewGUIButton
    Inherits ToolStripSplitButton
    Implements IEntityGUI

    ' Base properties and subs for any FUTURE entity GUI presence

    Private WithEvents ReplaceViewToolStripItem As New ToolStripMenuItem("Replace saved view")
    Private WithEvents RenameViewToolStripItem As New ToolStripMenuItem("Rename")
    Private WithEvents DeleteViewToolStripItem As New ToolStripMenuItem("Delete")
    Private WithEvents MoveUpToolStripItem As New ToolStripMenuItem("Move Up")
    Private WithEvents MoveDownToolStripItem As New ToolStripMenuItem("Move Down")

    Private WithEvents m_QuickView As QuickView

    Friend Event ReplaceViewMenuItemClicked(ByVal QVtoUpdate As QuickView)
    Friend Event RenameViewMenuItemClicked(ByVal QVtoUpdate As QuickView)
    Friend Event DeleteViewMenuItemClicked(ByVal QVtoUpdate As QuickView)
    Friend Event MoveUpMenuItemClicked(ByVal QVtoUpdate As QuickView)
    Friend Event MoveDownMenuItemClicked(ByVal QVtoUpdate As QuickView)


    Public Sub New()
        DisplayStyle = ToolStripItemDisplayStyle.Text
        AutoSize = True
        ' The drop-down is cast to ToolStripDropDownMenu so its image and check margins can be
        ' hidden, leaving text-only menu items.
        Dim theQVButtonDropDown = DirectCast(Me.DropDown, ToolStripDropDownMenu)
        theQVButtonDropDown.ShowImageMargin = False
        theQVButtonDropDown.ShowCheckMargin = False
        With DropDownItems
            .Add(ReplaceViewToolStripItem)
            .Add(RenameViewToolStripItem)
            .Add(DeleteViewToolStripItem)
            .Add(New ToolStripSeparator)
            .Add(MoveUpToolStripItem)
            .Add(MoveDownToolStripItem)
        End With
    End Sub

    Public Sub New(ByVal QVRepresented As QuickView)
        Me.New()
        ' A Nothing argument leaves the button unbound, with no text, until Initialize is called.
        If QVRepresented IsNot Nothing Then
            Initialize(QVRepresented, Nothing)
        End If
    End Sub

    Public ReadOnly Property myQuickView As QuickView
        Get
            Return m_QuickView
        End Get
    End Property

    Public ReadOnly Property EntityRepresented As IEntityWithGUI Implements IEntityGUI.EntityRepresented
        Get
            Return m_QuickView
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityGUI.DetailsTextForGUI
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Initialize(entityToRepresent As IEntityWithGUI, parentDiagram As MindFusion.Diagramming.DiagramPage) Implements IEntityGUI.Initialize
        ' CType throws InvalidCastException if the entity is not a QuickView, before any state is
        ' changed.
        m_QuickView = CType(entityToRepresent, QuickView)
        Tag = m_QuickView
        RefreshPropertiesFromEntity()
    End Sub

    Public Sub RefreshPropertiesFromEntity() Implements IEntityGUI.RefreshPropertiesFromEntity
        ' This needs a bound view: if it is called before Initialize or after RemoveStoredQV,
        ' m_QuickView.Name throws NullReferenceException.
        Text = m_QuickView.Name

        If Parent IsNot Nothing Then
            Dim currentIndex As Integer = Parent.Items.IndexOf(Me)
            ' The strip position is the view's Index plus two. A view with Index 3 belongs at
            ' position 5, so if the button sits at 4 it is removed and reinserted at 5.
            Dim newIndex As Integer = m_QuickView.Index + 2
            If currentIndex <> newIndex Then
                With Owner.Items
                    .Remove(Me)
                    .Insert(newIndex, Me)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' This always refuses, and it leaves returnMessage unchanged.
    ''' </summary>
    Public Function AllowDelete(ByRef returnMessage As String) As Boolean Implements IEntityGUI.AllowDelete
        Return False
    End Function

    Public Sub Delete() Implements IEntityGUI.Delete
    End Sub

    ''' <summary>
    ''' Clears Tag along with the field so this button no longer points to the view in either place.
    ''' </summary>
    Friend Sub RemoveStoredQV()
        m_QuickView = Nothing
        Tag = Nothing
    End Sub

    Private Sub ReplaceViewToolStripItem_Click(sender As Object, e As EventArgs) Handles ReplaceViewToolStripItem.Click
        RaiseEvent ReplaceViewMenuItemClicked(Me.myQuickView)
    End Sub

    Private Sub RenameViewToolStripItem_Click(sender As Object, e As EventArgs) Handles RenameViewToolStripItem.Click
        RaiseEvent RenameViewMenuItemClicked(Me.myQuickView)
    End Sub

    Private Sub DeleteViewToolStripItem_Click(sender As Object, e As EventArgs) Handles DeleteViewToolStripItem.Click
        RaiseEvent DeleteViewMenuItemClicked(Me.myQuickView)
    End Sub

    Private Sub MoveUpToolStripItem_Click(sender As Object, e As EventArgs) Handles MoveUpToolStripItem.Click
        RaiseEvent MoveUpMenuItemClicked(Me.myQuickView)
    End Sub

    Private Sub MoveDownToolStripItem_Click(sender As Object, e As EventArgs) Handles MoveDownToolStripItem.Click
        RaiseEvent MoveDownMenuItemClicked(Me.myQuickView)
    End Sub
End Class
