<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFreezeRun
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "frmFreezeRun"
        Me.ResumeLayout(False)
    End Sub

End Class
