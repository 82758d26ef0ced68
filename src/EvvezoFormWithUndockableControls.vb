''' <summary>
''' A form whose controls can be moved into a separate window (EvvezoFormForUndockedControl) and
''' back. A control takes part by using UndockableControlContextMenuStrip as its context menu; the
''' placeholder left behind uses the same menu to restore the control.
''' </summary>
Public Class EvvezoFormWithUndockableControls
    Inherits Form

    Friend WithEvents UndockableControlContextMenuStrip As ContextMenuStrip
    Private WithEvents UndockToolStripMenuItem As ToolStripMenuItem
    Private WithEvents RestoreToolStripMenuItem As ToolStripMenuItem

    Public Sub New()
        UndockableControlContextMenuStrip = New ContextMenuStrip
        UndockToolStripMenuItem = New ToolStripMenuItem("Show in separate window")
        RestoreToolStripMenuItem = New ToolStripMenuItem("Restore to original window")
        UndockableControlContextMenuStrip.Items.AddRange({UndockToolStripMenuItem, RestoreToolStripMenuItem})
    End Sub

    ''' <summary>
    ''' The window holding the control the menu was opened on, if it is a placeholder of an
    ''' undocked control (its Tag is that window).
    ''' </summary>
    Private ReadOnly Property UndockedWindowOfSourceControl As EvvezoFormForUndockedControl
        Get
            Dim source As Control = UndockableControlContextMenuStrip.SourceControl
            If source Is Nothing Then Return Nothing
            Return TryCast(source.Tag, EvvezoFormForUndockedControl)
        End Get
    End Property

    Private Sub UndockableControlContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles UndockableControlContextMenuStrip.Opening
        Dim isPlaceholder As Boolean = UndockedWindowOfSourceControl IsNot Nothing
        UndockToolStripMenuItem.Visible = Not isPlaceholder
        RestoreToolStripMenuItem.Visible = isPlaceholder
    End Sub

    Private Sub UndockToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndockToolStripMenuItem.Click
        Try
            Dim source As Control = UndockableControlContextMenuStrip.SourceControl
            If source IsNot Nothing Then
                Dim undockedWindow As New EvvezoFormForUndockedControl(source)
                undockedWindow.Show()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RestoreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreToolStripMenuItem.Click
        Try
            UndockedWindowOfSourceControl?.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
