''' <summary>
''' Asks for the name of a new database item; the caller reads NewItemNameTextBox after OK.
''' </summary>
Public Class frmExplorerNewItemName

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' A blank name is not accepted; the dialog stays open.
        If String.IsNullOrWhiteSpace(NewItemNameTextBox.Text) Then Exit Sub
        NewItemNameTextBox.Text = Trim(NewItemNameTextBox.Text)
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
