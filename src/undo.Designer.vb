Partial Class undo
    Inherits FutureBaseModalForm
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents List1 As System.Windows.Forms.ListBox
    Public WithEvents cancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents okButton As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.cancelButton_Renamed = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'List1
        '
        Me.List1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List1.ItemHeight = 15
        Me.List1.Location = New System.Drawing.Point(19, 36)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.List1.Size = New System.Drawing.Size(433, 169)
        Me.List1.TabIndex = 0
        '
        'cancelButton_Renamed
        '
        Me.cancelButton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cancelButton_Renamed.AutoSize = True
        Me.cancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton_Renamed.Location = New System.Drawing.Point(250, 305)
        Me.cancelButton_Renamed.Name = "cancelButton_Renamed"
        Me.cancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelButton_Renamed.Size = New System.Drawing.Size(97, 31)
        Me.cancelButton_Renamed.TabIndex = 2
        Me.cancelButton_Renamed.Text = "Close"
        '
        'okButton
        '
        Me.okButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.okButton.AutoSize = True
        Me.okButton.Location = New System.Drawing.Point(134, 305)
        Me.okButton.Name = "okButton"
        Me.okButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okButton.Size = New System.Drawing.Size(98, 31)
        Me.okButton.TabIndex = 1
        Me.okButton.Text = "Undo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 10)
        Me.Label2.MaximumSize = New System.Drawing.Size(361, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(240, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Changes applied to current FUTURES model:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 236)
        Me.Label1.MaximumSize = New System.Drawing.Size(361, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Label1"
        '
        'undo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.cancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(475, 358)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.cancelButton_Renamed)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "undo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Changes to undo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
