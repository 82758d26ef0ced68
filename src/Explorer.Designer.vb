<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Explorer
    Inherits FutureGUIDockableControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ExplorerEvvezoBrowser = New FUTURE.EvvezoBrowser()
        Me.SuspendLayout()
        '
        'ExplorerEvvezoBrowser
        '
        Me.ExplorerEvvezoBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExplorerEvvezoBrowser.Location = New System.Drawing.Point(0, 0)
        Me.ExplorerEvvezoBrowser.Name = "ExplorerEvvezoBrowser"
        Me.ExplorerEvvezoBrowser.Size = New System.Drawing.Size(740, 416)
        Me.ExplorerEvvezoBrowser.TabIndex = 0
        '
        'Explorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 416)
        Me.Controls.Add(Me.ExplorerEvvezoBrowser)
        Me.Name = "Explorer"
        Me.Text = "Database Explorer"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ExplorerEvvezoBrowser As EvvezoBrowser
End Class
