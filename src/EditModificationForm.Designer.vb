<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditModificationForm
    Inherits FUTURE.EditRunEntityForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ModificationPropertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        Me.ModificationPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ModificationPropertyGrid.Name = "ModificationPropertyGrid"
        Me.ModificationPropertyGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.ModificationPropertyGrid.TabIndex = 0
        Me.ModificationPropertyGrid.ToolbarVisible = False
        Me.ClientSize = New System.Drawing.Size(595, 560)
        Me.Controls.Add(Me.ModificationPropertyGrid)
        Me.Name = "EditModificationForm"
        Me.Text = "EditModificationForm"
        Me.Controls.SetChildIndex(Me.ModificationPropertyGrid, 0)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ModificationPropertyGrid As PropertyGrid
End Class
