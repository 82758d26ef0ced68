<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateWellsFromExcel
    Inherits CreateEntitiesFromExcel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DataBox
        '
        Me.DataBox.Text = "Sheet1!A2:E200"
        '
        'CreateWellsFromExcel
        '
        Me.ClientSize = New System.Drawing.Size(645, 229)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "CreateWellsFromExcel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
