Partial Class LoadImage
	Inherits FutureBaseModalForm


	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ImageFileBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    Friend WithEvents DatabaseBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    Friend WithEvents DBItemBrowseControl As FUTURE.EvvezoDropdownBrowseMRU
    Public WithEvents Label9 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ImageFileBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.DatabaseBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.DBItemBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.SuspendLayout()
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.AutoSize = True
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(410, 197)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 5
        Me.CancelButton_Renamed.Text = "Close"
        '
        'OKButton
        '
        Me.OKButton.AutoSize = True
        Me.OKButton.Location = New System.Drawing.Point(298, 197)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(97, 31)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "Import"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 10)
        Me.Label8.MaximumSize = New System.Drawing.Size(130, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(122, 15)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Location of image file"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 76)
        Me.Label7.MaximumSize = New System.Drawing.Size(130, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(121, 45)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "FUTURES database in which the image will be stored"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 148)
        Me.Label9.MaximumSize = New System.Drawing.Size(130, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(104, 30)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Name/location of image in database"
        '
        'ImageFileBrowseControl
        '
        Me.ImageFileBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImageFileBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.ImageFileBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.ImageFileBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.ImageFileBrowseControl.FileDialogTitle = Nothing
        Me.ImageFileBrowseControl.Location = New System.Drawing.Point(188, 10)
        Me.ImageFileBrowseControl.Name = "ImageFileBrowseControl"
        Me.ImageFileBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.ImageFileBrowseControl.TabIndex = 11
        '
        'DatabaseBrowseControl
        '
        Me.DatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatabaseBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.DatabaseBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DatabaseBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.DatabaseBrowseControl.FileDialogTitle = Nothing
        Me.DatabaseBrowseControl.Location = New System.Drawing.Point(188, 79)
        Me.DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        Me.DatabaseBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.DatabaseBrowseControl.TabIndex = 12
        '
        'DBItemBrowseControl
        '
        Me.DBItemBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBItemBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.DBItemBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.DBItemBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.DBItemBrowseControl.FileDialogTitle = Nothing
        Me.DBItemBrowseControl.Location = New System.Drawing.Point(188, 148)
        Me.DBItemBrowseControl.Name = "DBItemBrowseControl"
        Me.DBItemBrowseControl.Size = New System.Drawing.Size(614, 24)
        Me.DBItemBrowseControl.TabIndex = 13
        '
        'LoadImage
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(820, 245)
        Me.Controls.Add(Me.DBItemBrowseControl)
        Me.Controls.Add(Me.DatabaseBrowseControl)
        Me.Controls.Add(Me.ImageFileBrowseControl)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "LoadImage"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Load Image to Database"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
