' Modal dialog that lists the active model's recorded user edits, newest first, and undoes a
' chosen run of them. On load, the list is filled in reverse order from UserEdits. The mouse and
' key handlers widen any selection so that it always runs from the newest edit down to the lowest
' one picked. OK then undoes items from index 0 through the highest selected index, raises a
' single completion event on the model, and closes the form only if that whole sequence succeeds.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Friend Class undo
    Inherits FutureBaseModalForm

    Private m_run As Model

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
    End Sub

    Private Sub cancelButton_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cancelButton_Renamed.Click
        Me.Close()

    End Sub

    Private Sub undo_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Label1.Text = ""
        List1.Items.Clear()
        List1.Enabled = False
        okButton.Enabled = False

        ' Cached in m_run so okButton_Click acts on the same model that filled the list.
        m_run = FUTURE.Module1.fMainForm.GetActiveModel(False)
        If m_run IsNot Nothing Then
            List1.DisplayMember = "ToString"
            'Prevents flicker as the list updates, faster as well.
            List1.BeginUpdate()
            ' Counting down puts the newest edit at index 0; with three edits the list reads
            ' UserEdits(2), UserEdits(1), UserEdits(0).
            For i As Integer = m_run.UserEdits.Count To 1 Step -1
                List1.Items.Add(m_run.UserEdits(i - 1))
            Next
            List1.EndUpdate()

            If List1.Items.Count > 0 Then
                List1.Enabled = True
                okButton.Enabled = True
            Else
                Label1.Text = "No changes since last save or calculate"
            End If
        Else
            ' With no model, the list and OK stay disabled, so okButton_Click cannot reach m_run.
            Label2.Text = "No active model"
        End If
    End Sub

    Private Sub List1_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles List1.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        SelectOtherItemsInList()
    End Sub

    Private Sub List1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles List1.KeyUp
        ' Keyboard selection follows the same rule as the mouse.
        SelectOtherItemsInList()
    End Sub

    Private Sub SelectOtherItemsInList()
        ' Make sure we have something selected - start at the bottom!
        Dim maxIndex As Short = List1.Items.Count - 1
        Dim i As Short
        ' After a full loop with nothing selected, i ends at -1, which the first Case handles.
        For i = maxIndex To 0 Step -1
            If List1.GetSelected(CInt(i)) Then Exit For
        Next i

        Select Case i
            Case -1
                Label1.Text = "No changes selected"

            Case 0
                Label1.Text = "Undo the one change described above?"

            ' Selecting index 2 also selects 0 and 1, and the label asks to undo 3 changes.
            Case Is > 0
                For j As Short = 0 To i - 1
                    List1.SetSelected(CInt(j), True)
                Next j
                Label1.Text = "Undo the " & CStr(i + 1) & " changes described above?"
        End Select

    End Sub

    Private Sub okButton_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles okButton.Click
        Dim HaveUndone As Boolean
        Try
            Dim i, j As Integer
            HaveUndone = False

            If List1.SelectedItems.Count = 0 Then
                EvvezoTaskDialog.EvvezoMsgBox("Please select one or more recent changes to undo.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Exit Sub
            End If

            Utilities.SetMicePointers(Cursors.WaitCursor)

            'Undo starting at first selected.
            j = 0
            ' j becomes the highest selected index; because selection is kept as a prefix, items
            ' 0..j are exactly the selected ones.
            For i = 1 To List1.SelectedIndices.Count
                If j < List1.SelectedIndices(i - 1) Then j = List1.SelectedIndices(i - 1)
            Next
            ' Undoing from index 0 reverses edits newest first, the opposite order to how they
            ' were made.
            For i = 0 To j
                CType(List1.Items(i), UserEdit).Undo()
            Next
            'Tell the model that things have changed.
            m_run.RaiseUserActionCompletedEvent(Me)
            HaveUndone = True

        Catch ex As System.Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetMicePointers(Cursors.Default)
            ' If an exception occurred, HaveUndone is still False, so the dialog stays open while
            ' the cursor is still reset.
            If HaveUndone Then
                Me.Close()
            End If
        End Try

    End Sub

End Class
