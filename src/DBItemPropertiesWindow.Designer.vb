<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DBItemPropertiesWindow
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.NameTextBox = New TextBox()
        Me.PropertiesTextBox = New TextBox()
        Me.OK_Button = New Button()
        Me.Cancel_Button = New Button()
        Me.SuspendLayout()
        Me.NameTextBox.SetBounds(12, 12, 416, 23)
        Me.NameTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.PropertiesTextBox.SetBounds(12, 44, 416, 200)
        Me.PropertiesTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.PropertiesTextBox.Multiline = True
        Me.PropertiesTextBox.ReadOnly = True
        Me.PropertiesTextBox.ScrollBars = ScrollBars.Both
        Me.PropertiesTextBox.WordWrap = False
        Me.OK_Button.SetBounds(272, 254, 75, 26)
        Me.OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.Cancel_Button.SetBounds(353, 254, 75, 26)
        Me.Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New Size(440, 292)
        Me.Controls.AddRange(New Control() {Me.NameTextBox, Me.PropertiesTextBox, Me.OK_Button, Me.Cancel_Button})
        Me.Name = "DBItemPropertiesWindow"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents PropertiesTextBox As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
