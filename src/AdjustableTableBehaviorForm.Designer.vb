<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AdjustableTableBehaviorForm
    Inherits FutureBaseNonModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "AdjustableTableBehaviorForm"
        Me.ResumeLayout(False)
    End Sub

End Class
