Partial Class TableEditWellSegmentForm

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TableEditWellSegmentForm
        '
        Me.ClientSize = New System.Drawing.Size(552, 300)
        Me.Name = "TableEditWellSegmentForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
