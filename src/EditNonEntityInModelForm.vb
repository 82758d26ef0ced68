''' <summary>
''' Asks what to do when the form closes by any route other than one that first sets
''' IsClosingFromOkOrCancelButton: Yes runs the AcceptButton's click, Cancel sets Cancel on the
''' event so the form stays open, and No lets it close; errors go to ErrorsFromGUI.
''' </summary>
Public Class EditNonEntityInModelForm

    Protected IsClosingFromOkOrCancelButton As Boolean

    Private Sub EditNonEntityInModelForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
     Handles Me.FormClosing
        Try
            If IsClosingFromOkOrCancelButton Then Exit Sub

            Select Case EvvezoTaskDialog.EvvezoMsgBox("Do you want to OK the current changes?", vbYesNoCancel, "Evvezo FUTURES")
                Case MsgBoxResult.Yes
                    Me.AcceptButton.PerformClick()
                Case MsgBoxResult.Cancel
                    CType(e, System.ComponentModel.CancelEventArgs).Cancel = True
                    Exit Sub
                Case MsgBoxResult.No
                    Exit Sub

            End Select

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

End Class
