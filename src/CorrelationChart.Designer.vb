<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CorrelationChart
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "CorrelationChart"
        Me.ResumeLayout(False)
    End Sub

End Class
