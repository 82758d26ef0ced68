<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChangeDbItemGUID
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "ChangeDbItemGUID"
        Me.ResumeLayout(False)
    End Sub

End Class
