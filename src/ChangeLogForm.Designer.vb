<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChangeLogForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "ChangeLogForm"
        Me.ResumeLayout(False)
    End Sub

End Class
