<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EvvezoExtendedColorDialog
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "EvvezoExtendedColorDialog"
        Me.ResumeLayout(False)
    End Sub

End Class
