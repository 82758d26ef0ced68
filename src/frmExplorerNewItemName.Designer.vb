<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmExplorerNewItemName
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.NewItemNameTextBox = New TextBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.NewItemNameTextBox.SetBounds(12, 14, 316, 23)
        Me.NewItemNameTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.OK_Button.SetBounds(172, 48, 75, 26)
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(253, 48, 75, 26)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(340, 86)
        Me.Controls.AddRange(New Control() {Me.NewItemNameTextBox, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmExplorerNewItemName"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents NewItemNameTextBox As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
