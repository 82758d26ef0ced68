<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportSpreadsheetForCalculationsForm
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents ExcelFileLabel As System.Windows.Forms.Label
    Public WithEvents DatabaseLabel As System.Windows.Forms.Label
    Public WithEvents DBItemLabel As System.Windows.Forms.Label
    Public WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExcelFileBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    Friend WithEvents DatabaseBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    Friend WithEvents DBItemBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ExcelFileLabel = New System.Windows.Forms.Label()
        Me.DatabaseLabel = New System.Windows.Forms.Label()
        Me.DBItemLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.ExcelFileBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.DatabaseBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.DBItemBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.SuspendLayout()
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(704, 197)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 6
        Me.CancelButton_Renamed.Text = "Close"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(592, 197)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(97, 31)
        Me.OKButton.TabIndex = 5
        Me.OKButton.Text = "Import"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Labels
        '
        Me.ExcelFileLabel.AutoSize = True
        Me.ExcelFileLabel.Location = New System.Drawing.Point(10, 13)
        Me.ExcelFileLabel.Name = "ExcelFileLabel"
        Me.ExcelFileLabel.Text = "Excel workbook to import"
        Me.DatabaseLabel.AutoSize = True
        Me.DatabaseLabel.Location = New System.Drawing.Point(10, 58)
        Me.DatabaseLabel.Name = "DatabaseLabel"
        Me.DatabaseLabel.Text = "Database"
        Me.DBItemLabel.AutoSize = True
        Me.DBItemLabel.Location = New System.Drawing.Point(10, 103)
        Me.DBItemLabel.Name = "DBItemLabel"
        Me.DBItemLabel.Text = "Name/location in database"
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(10, 148)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Text = "Description"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(188, 145)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(614, 23)
        Me.DescriptionTextBox.TabIndex = 4
        '
        'ExcelFileBrowseControl
        '
        Me.ExcelFileBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelFileBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.ExcelFileBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.ExcelFileBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.ExcelFileBrowseControl.FileDialogTitle = Nothing
        Me.ExcelFileBrowseControl.Location = New System.Drawing.Point(188, 10)
        Me.ExcelFileBrowseControl.Name = "ExcelFileBrowseControl"
        Me.ExcelFileBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.ExcelFileBrowseControl.TabIndex = 1
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = Nothing
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(188, 55)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.DatabaseBrowseControl.TabIndex = 2
        '
        'DBItemBrowseControl
        '
        Me.DBItemBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBItemBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.Spreadsheets
        Me.DBItemBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.SaveTemplate
        Me.DBItemBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.SaveAs
        Me.DBItemBrowseControl.FileDialogTitle = Nothing
        Me.DBItemBrowseControl.Location = New System.Drawing.Point(188, 100)
        Me.DBItemBrowseControl.Name = "DBItemBrowseControl"
        Me.DBItemBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.DBItemBrowseControl.TabIndex = 3
        '
        'ImportSpreadsheetForCalculationsForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(820, 245)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.DBItemBrowseControl)
        Me.Controls.Add(Me.DatabaseBrowseControl)
        Me.Controls.Add(Me.ExcelFileBrowseControl)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ExcelFileLabel)
        Me.Controls.Add(Me.DatabaseLabel)
        Me.Controls.Add(Me.DBItemLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ImportSpreadsheetForCalculationsForm"
        Me.Text = "Import Spreadsheet for Calculations"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
