<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LockedRunsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "LockedRunsForm"
        Me.ResumeLayout(False)
    End Sub

End Class
