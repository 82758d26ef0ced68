Partial Class CreateCurbsFromExcel
    Inherits CreateEntitiesFromExcel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        SuspendLayout()
        '
        'TextWorkbook
        '
        MainTableLayoutPanel.SetColumnSpan(TextWorkbook, 2)
        '
        'LabelColumnContent
        '
        MainTableLayoutPanel.SetColumnSpan(LabelColumnContent, 4)
        '
        'LabelOverview
        '
        MainTableLayoutPanel.SetColumnSpan(LabelOverview, 4)
        '
        'CreateCurbsFromExcel
        '
        AutoScaleDimensions = New SizeF(96F, 96F)
        ClientSize = New Size(404, 161)
        Location = New Point(0, 0)
        Name = "CreateCurbsFromExcel"
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
