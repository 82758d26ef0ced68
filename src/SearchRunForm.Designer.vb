<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SearchRunForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "SearchRunForm"
        Me.ResumeLayout(False)
    End Sub

End Class
