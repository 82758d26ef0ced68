<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExportPaymentsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "ExportPaymentsForm"
        Me.ResumeLayout(False)
    End Sub

End Class
