<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmOptions
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.utilityFolderBox = New TextBox()
        Me.SuspendLayout()
        Me.Controls.Add(Me.utilityFolderBox)
        Me.Name = "frmOptions"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents utilityFolderBox As TextBox
End Class
