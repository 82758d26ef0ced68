<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UncompressProfilesForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "UncompressProfilesForm"
        Me.ResumeLayout(False)
    End Sub

End Class
