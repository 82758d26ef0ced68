<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CreateEntitiesFromExcel
    Inherits FutureBaseModalForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelOverview = New System.Windows.Forms.Label()
        Me.LabelWorkbook = New System.Windows.Forms.Label()
        Me.TextWorkbook = New System.Windows.Forms.TextBox()
        Me.BrowseWorkbookButton = New System.Windows.Forms.Button()
        Me.LabelRange = New System.Windows.Forms.Label()
        Me.LabelDataBox = New System.Windows.Forms.Label()
        Me.DataBox = New System.Windows.Forms.TextBox()
        Me.BrowseRangeButton = New System.Windows.Forms.Button()
        Me.LabelColumnContent = New System.Windows.Forms.Label()
        Me.ButtonsFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.ButtonsFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 4
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.Controls.Add(Me.LabelOverview, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.LabelWorkbook, 0, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.TextWorkbook, 1, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.BrowseWorkbookButton, 3, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.LabelRange, 0, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.LabelDataBox, 0, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.DataBox, 1, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.BrowseRangeButton, 3, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.LabelColumnContent, 0, 5)
        Me.MainTableLayoutPanel.Controls.Add(Me.ButtonsFlowLayoutPanel, 0, 6)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.Padding = New System.Windows.Forms.Padding(6)
        Me.MainTableLayoutPanel.RowCount = 7
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        ' Row 2 is left empty for derived forms, which add their own controls there and make it an
        ' absolute row of this height.
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize, 32.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(645, 229)
        Me.MainTableLayoutPanel.TabIndex = 0
        '
        'LabelOverview
        '
        Me.LabelOverview.AutoSize = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.LabelOverview, 4)
        Me.LabelOverview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelOverview.Margin = New System.Windows.Forms.Padding(3, 3, 3, 9)
        Me.LabelOverview.Name = "LabelOverview"
        Me.LabelOverview.TabIndex = 0
        Me.LabelOverview.Text = "This option creates new entities in the currently active model from a list in Excel."
        '
        'LabelWorkbook
        '
        Me.LabelWorkbook.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelWorkbook.AutoSize = True
        Me.LabelWorkbook.Name = "LabelWorkbook"
        Me.LabelWorkbook.TabIndex = 1
        Me.LabelWorkbook.Text = "Excel workbook"
        '
        'TextWorkbook
        '
        Me.MainTableLayoutPanel.SetColumnSpan(Me.TextWorkbook, 2)
        Me.TextWorkbook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextWorkbook.Name = "TextWorkbook"
        Me.TextWorkbook.TabIndex = 2
        '
        'BrowseWorkbookButton
        '
        Me.BrowseWorkbookButton.AutoSize = True
        Me.BrowseWorkbookButton.Name = "BrowseWorkbookButton"
        Me.BrowseWorkbookButton.TabIndex = 3
        Me.BrowseWorkbookButton.Text = "Browse..."
        Me.BrowseWorkbookButton.UseVisualStyleBackColor = True
        '
        'LabelRange
        '
        Me.LabelRange.AutoSize = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.LabelRange, 4)
        Me.LabelRange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelRange.Margin = New System.Windows.Forms.Padding(3, 9, 3, 3)
        Me.LabelRange.Name = "LabelRange"
        Me.LabelRange.TabIndex = 4
        Me.LabelRange.Text = "Excel range containing the list - e.g. 'Sheet1'!A2:A200 or named range. Do NOT include header."
        '
        'LabelDataBox
        '
        Me.LabelDataBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelDataBox.AutoSize = True
        Me.LabelDataBox.Name = "LabelDataBox"
        Me.LabelDataBox.TabIndex = 5
        Me.LabelDataBox.Text = "Range"
        '
        'DataBox
        '
        Me.MainTableLayoutPanel.SetColumnSpan(Me.DataBox, 2)
        Me.DataBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataBox.Name = "DataBox"
        Me.DataBox.TabIndex = 6
        Me.DataBox.Text = "Sheet1!A2:A200"
        '
        'BrowseRangeButton
        '
        Me.BrowseRangeButton.AutoSize = True
        Me.BrowseRangeButton.Name = "BrowseRangeButton"
        Me.BrowseRangeButton.TabIndex = 7
        Me.BrowseRangeButton.Text = "Select..."
        Me.BrowseRangeButton.UseVisualStyleBackColor = True
        '
        'LabelColumnContent
        '
        Me.LabelColumnContent.AutoSize = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.LabelColumnContent, 4)
        Me.LabelColumnContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelColumnContent.Margin = New System.Windows.Forms.Padding(3, 9, 3, 3)
        Me.LabelColumnContent.Name = "LabelColumnContent"
        Me.LabelColumnContent.TabIndex = 8
        Me.LabelColumnContent.Text = "Data should be in a single column containing the names of the entities to be created."
        '
        'ButtonsFlowLayoutPanel
        '
        Me.ButtonsFlowLayoutPanel.AutoSize = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.ButtonsFlowLayoutPanel, 4)
        Me.ButtonsFlowLayoutPanel.Controls.Add(Me.CancelButton_Renamed)
        Me.ButtonsFlowLayoutPanel.Controls.Add(Me.OKButton)
        Me.ButtonsFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonsFlowLayoutPanel.Name = "ButtonsFlowLayoutPanel"
        Me.ButtonsFlowLayoutPanel.TabIndex = 9
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 1
        Me.CancelButton_Renamed.Text = "Cancel"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(98, 31)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CreateEntitiesFromExcel
        '
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(645, 229)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Name = "CreateEntitiesFromExcel"
        Me.Text = "Create Entities from Excel list"
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.MainTableLayoutPanel.PerformLayout()
        Me.ButtonsFlowLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Protected Friend WithEvents LabelOverview As System.Windows.Forms.Label
    Protected Friend WithEvents LabelWorkbook As System.Windows.Forms.Label
    Protected Friend WithEvents TextWorkbook As System.Windows.Forms.TextBox
    Protected Friend WithEvents BrowseWorkbookButton As System.Windows.Forms.Button
    Protected Friend WithEvents LabelRange As System.Windows.Forms.Label
    Protected Friend WithEvents LabelDataBox As System.Windows.Forms.Label
    Protected Friend WithEvents DataBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents BrowseRangeButton As System.Windows.Forms.Button
    Protected Friend WithEvents LabelColumnContent As System.Windows.Forms.Label
    Protected Friend WithEvents ButtonsFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Protected Friend WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Protected Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
