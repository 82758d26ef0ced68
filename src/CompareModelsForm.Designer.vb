<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CompareModelsForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "CompareModelsForm"
        Me.ResumeLayout(False)
    End Sub

End Class
