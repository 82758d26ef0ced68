<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OpenPreviousVersionForm
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "OpenPreviousVersionForm"
        Me.ResumeLayout(False)
    End Sub

End Class
