<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFutureProfileChart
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
        Me.StepCurvesCheckBox = New System.Windows.Forms.CheckBox()
        Me.DerivedFormsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommandExitWindow
        '
        Me.CommandExitWindow.Location = New System.Drawing.Point(336, 20)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(111, 13)
        '
        'SSTab1
        '
        Me.SSTab1.Size = New System.Drawing.Size(800, 340)
        '
        'DerivedFormsPanel
        '
        Me.DerivedFormsPanel.Controls.Add(Me.StepCurvesCheckBox)
        Me.DerivedFormsPanel.Location = New System.Drawing.Point(0, 365)
        Me.DerivedFormsPanel.Size = New System.Drawing.Size(800, 28)
        Me.DerivedFormsPanel.Controls.SetChildIndex(Me.Label1, 0)
        Me.DerivedFormsPanel.Controls.SetChildIndex(Me.StepCurvesCheckBox, 0)
        '
        'StepCurvesCheckBox
        '
        Me.StepCurvesCheckBox.AutoSize = True
        Me.StepCurvesCheckBox.Checked = True
        Me.StepCurvesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StepCurvesCheckBox.Location = New System.Drawing.Point(12, 6)
        Me.StepCurvesCheckBox.Name = "StepCurvesCheckBox"
        Me.StepCurvesCheckBox.Size = New System.Drawing.Size(88, 19)
        Me.StepCurvesCheckBox.TabIndex = 4
        Me.StepCurvesCheckBox.Text = "Step Curves"
        Me.StepCurvesCheckBox.UseVisualStyleBackColor = True
        '
        'frmFutureProfileChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmFutureProfileChart"
        Me.Text = "frmFutureProfileChart"
        Me.DerivedFormsPanel.ResumeLayout(False)
        Me.DerivedFormsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StepCurvesCheckBox As System.Windows.Forms.CheckBox
End Class
