<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFutureDistributionChart
    Inherits frmFutureBaseChart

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
        Me.plotAsExceedanceCheckBox = New System.Windows.Forms.CheckBox()
        Me.DerivedFormsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommandExitWindow
        '
        Me.CommandExitWindow.Location = New System.Drawing.Point(400, 20)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(1009, 6)
        '
        'SSTab1
        '
        Me.SSTab1.Size = New System.Drawing.Size(864, 368)
        '
        'DerivedFormsPanel
        '
        Me.DerivedFormsPanel.Controls.Add(Me.plotAsExceedanceCheckBox)
        Me.DerivedFormsPanel.Location = New System.Drawing.Point(0, 393)
        Me.DerivedFormsPanel.Size = New System.Drawing.Size(864, 38)
        Me.DerivedFormsPanel.Controls.SetChildIndex(Me.Label1, 0)
        Me.DerivedFormsPanel.Controls.SetChildIndex(Me.plotAsExceedanceCheckBox, 0)
        '
        'plotAsExceedanceCheckBox
        '
        Me.plotAsExceedanceCheckBox.AutoSize = True
        Me.plotAsExceedanceCheckBox.Location = New System.Drawing.Point(12, 6)
        Me.plotAsExceedanceCheckBox.Name = "plotAsExceedanceCheckBox"
        Me.plotAsExceedanceCheckBox.Size = New System.Drawing.Size(202, 19)
        Me.plotAsExceedanceCheckBox.TabIndex = 1
        Me.plotAsExceedanceCheckBox.Text = "Plot As Probability of Exceedance"
        Me.plotAsExceedanceCheckBox.UseVisualStyleBackColor = True
        '
        'frmFutureDistributionChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(864, 488)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmFutureDistributionChart"
        Me.Text = "Form1"
        Me.DerivedFormsPanel.ResumeLayout(False)
        Me.DerivedFormsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents plotAsExceedanceCheckBox As CheckBox
End Class
