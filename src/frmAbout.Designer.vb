<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAbout
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.InfoTextBox = New TextBox()
        Me.OK_Button = New Button()
        Me.SuspendLayout()
        Me.InfoTextBox.SetBounds(12, 12, 476, 240)
        Me.InfoTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.ScrollBars = ScrollBars.Vertical
        Me.OK_Button.SetBounds(413, 262, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = DialogResult.OK
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New Size(500, 300)
        Me.Controls.AddRange(New Control() {Me.InfoTextBox, Me.OK_Button})
        Me.Name = "frmAbout"
        Me.Text = "About Evvezo FUTURES"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents InfoTextBox As TextBox
    Friend WithEvents OK_Button As Button
End Class
