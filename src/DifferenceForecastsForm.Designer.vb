<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DifferenceForecastsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "DifferenceForecastsForm"
        Me.ResumeLayout(False)
    End Sub

End Class
