<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial MustInherit Class EvvezoDropDownBrowseButtonControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.ButtonControl = New System.Windows.Forms.Button()
        Me.ComboBoxControl = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonControl
        '
        Me.ButtonControl.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonControl.Location = New System.Drawing.Point(176, 0)
        Me.ButtonControl.Name = "ButtonControl"
        Me.ButtonControl.Size = New System.Drawing.Size(24, 23)
        Me.ButtonControl.TabIndex = 1
        Me.ButtonControl.Text = "..."
        Me.ButtonControl.UseVisualStyleBackColor = True
        '
        'ComboBoxControl
        '
        Me.ComboBoxControl.Dock = System.Windows.Forms.DockStyle.Left
        Me.ComboBoxControl.FormattingEnabled = True
        Me.ComboBoxControl.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxControl.Name = "ComboBoxControl"
        Me.ComboBoxControl.Size = New System.Drawing.Size(170, 23)
        Me.ComboBoxControl.TabIndex = 2
        '
        'EvvezoDropDownBrowseButtonControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBoxControl)
        Me.Controls.Add(Me.ButtonControl)
        Me.Name = "EvvezoDropDownBrowseButtonControl"
        Me.Size = New System.Drawing.Size(200, 23)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonControl As System.Windows.Forms.Button
    Friend WithEvents ComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
