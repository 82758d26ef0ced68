<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditHCFieldForm
    Inherits FUTURE.EditRunEntityForm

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HCFieldNameTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Field Name"
        '
        'HCFieldNameTextBox
        '
        Me.HCFieldNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HCFieldNameTextBox.Location = New System.Drawing.Point(101, 10)
        Me.HCFieldNameTextBox.Name = "HCFieldNameTextBox"
        Me.HCFieldNameTextBox.Size = New System.Drawing.Size(446, 22)
        Me.HCFieldNameTextBox.TabIndex = 3
        '
        'EditHCFieldForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(560, 84)
        Me.Controls.Add(Me.HCFieldNameTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MinimumSize = New System.Drawing.Size(469, 115)
        Me.Name = "EditHCFieldForm"
        Me.Text = "EditHCFieldForm"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.HCFieldNameTextBox, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents HCFieldNameTextBox As TextBox
End Class
