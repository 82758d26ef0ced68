<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormChatbotAI
    Inherits FutureBaseNonModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "FormChatbotAI"
        Me.ResumeLayout(False)
    End Sub

End Class
