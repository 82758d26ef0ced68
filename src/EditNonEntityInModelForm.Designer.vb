<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditNonEntityInModelForm

    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(EditNonEntityInModelForm))
        SuspendLayout()
        '
        'EditNonEntityInModelForm
        '
        ClientSize = New Drawing.Size(933, 519)
        Margin = New Padding(4, 3, 4, 3)
        Name = "EditNonEntityInModelForm"
        Text = "EditNonEntityInModelForm"
        ResumeLayout(False)

    End Sub

End Class
