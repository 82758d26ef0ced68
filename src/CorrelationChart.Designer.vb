<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CorrelationChart
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CorrelationTChart = New Steema.TeeChart.TChart()
        Me.SuspendLayout()
        Me.CorrelationTChart.Dock = DockStyle.Fill
        Me.ClientSize = New Size(640, 440)
        Me.Controls.Add(Me.CorrelationTChart)
        Me.Name = "CorrelationChart"
        Me.Text = "Correlations"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents CorrelationTChart As Steema.TeeChart.TChart
End Class
