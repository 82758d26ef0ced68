Partial Public Class UserEdit
    Implements IDisposable

    ''' <summary>
    ''' Closes a group edit opened by a Using block: a group that gathered edits is submitted as
    ''' one undo step, and one that gathered none is deleted so that it leaves no empty step.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_ParentModel Is Nothing Then Exit Sub ' already deleted
        Me.TimeAtEndOfEdit = Now
        If Me.LowerEdits.Count > 0 OrElse Me.HasIndividualEdit Then
            Me.SubmitGroupToDbForUndoChanges()
        Else
            Me.Delete()
        End If
    End Sub

End Class
