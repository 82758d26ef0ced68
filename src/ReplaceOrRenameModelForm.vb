''' <summary>
''' Asked when saving a model over a run of the same name: replace the run, or save under the new
''' name in newNameBox. Cancelled is True when the user gives up the save.
''' </summary>
Public Class ReplaceOrRenameModelForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Cancelled As Boolean

    Private Sub ReplaceOrRenameModelForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        SetMicePointers(Cursors.Default)
    End Sub

    Private Sub RenameOption_CheckedChanged(sender As Object, e As EventArgs) Handles RenameOption.CheckedChanged
        newNameBox.Enabled = RenameOption.Checked
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Renaming needs a name.
        If RenameOption.Checked AndAlso String.IsNullOrWhiteSpace(newNameBox.Text) Then Exit Sub
        newNameBox.Text = Trim(newNameBox.Text)
        Cancelled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ReplaceOrRenameModelForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> DialogResult.OK Then Cancelled = True
    End Sub

End Class
