<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MapDiagramControlsDialog
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "MapDiagramControlsDialog"
        Me.ResumeLayout(False)
    End Sub

End Class
