<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormChatbotAI
    Inherits FutureBaseNonModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TranscriptTextBox = New TextBox()
        Me.QuestionTextBox = New TextBox()
        Me.SendButton = New Button()
        Me.SuspendLayout()
        Me.TranscriptTextBox.SetBounds(12, 12, 476, 330)
        Me.TranscriptTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.TranscriptTextBox.Multiline = True
        Me.TranscriptTextBox.ReadOnly = True
        Me.TranscriptTextBox.ScrollBars = ScrollBars.Vertical
        Me.QuestionTextBox.SetBounds(12, 352, 395, 50)
        Me.QuestionTextBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.QuestionTextBox.Multiline = True
        Me.SendButton.SetBounds(413, 352, 75, 26)
        Me.SendButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.SendButton.Text = "Ask"
        Me.AcceptButton = Me.SendButton
        Me.ClientSize = New Size(500, 414)
        Me.Controls.AddRange(New Control() {Me.TranscriptTextBox, Me.QuestionTextBox, Me.SendButton})
        Me.Name = "FormChatbotAI"
        Me.Text = "FUTURES Assistant"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents TranscriptTextBox As TextBox
    Friend WithEvents QuestionTextBox As TextBox
    Friend WithEvents SendButton As Button
End Class
