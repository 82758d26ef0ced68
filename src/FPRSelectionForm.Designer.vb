<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FPRSelectionForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "FPRSelectionForm"
        Me.ResumeLayout(False)
    End Sub

End Class
