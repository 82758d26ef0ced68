Partial Class LoadVFPTables
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents browseTextFileButton As System.Windows.Forms.Button
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents VFPFileNameTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DatabaseBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents PipelineBrowseControl As EvvezoDropdownBrowseMRU
    Public WithEvents Label9 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        browseTextFileButton = New System.Windows.Forms.Button
        CancelButton_Renamed = New System.Windows.Forms.Button
        OKButton = New System.Windows.Forms.Button
        VFPFileNameTextBox = New System.Windows.Forms.TextBox
        Label8 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Label9 = New System.Windows.Forms.Label
        DatabaseBrowseControl = New EvvezoDropdownBrowseMRU
        PipelineBrowseControl = New EvvezoDropdownBrowseMRU
        SuspendLayout()
        browseTextFileButton.AutoSize = True
        browseTextFileButton.Location = New System.Drawing.Point(727, 12)
        browseTextFileButton.Name = "browseTextFileButton"
        browseTextFileButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        browseTextFileButton.Size = New System.Drawing.Size(75, 25)
        browseTextFileButton.TabIndex = 8
        browseTextFileButton.Text = "Browse..."
        CancelButton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        CancelButton_Renamed.AutoSize = True
        CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        CancelButton_Renamed.Location = New System.Drawing.Point(413, 197)
        CancelButton_Renamed.Name = "CancelButton_Renamed"
        CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        CancelButton_Renamed.TabIndex = 5
        CancelButton_Renamed.Text = "Close"
        OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        OKButton.AutoSize = True
        OKButton.Location = New System.Drawing.Point(310, 197)
        OKButton.Name = "OKButton"
        OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        OKButton.Size = New System.Drawing.Size(97, 31)
        OKButton.TabIndex = 4
        OKButton.Text = "Import"
        VFPFileNameTextBox.AcceptsReturn = True
        VFPFileNameTextBox.Location = New System.Drawing.Point(188, 14)
        VFPFileNameTextBox.MaxLength = 0
        VFPFileNameTextBox.Name = "VFPFileNameTextBox"
        VFPFileNameTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        VFPFileNameTextBox.Size = New System.Drawing.Size(529, 23)
        VFPFileNameTextBox.TabIndex = 3
        Label8.AutoSize = True
        Label8.Location = New System.Drawing.Point(10, 10)
        Label8.MaximumSize = New System.Drawing.Size(130, 0)
        Label8.Name = "Label8"
        Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8.Size = New System.Drawing.Size(110, 45)
        Label8.TabIndex = 7
        Label8.Text = "Location of file(s) containing the VFP table(s)"
        Label7.AutoSize = True
        Label7.Location = New System.Drawing.Point(10, 76)
        Label7.MaximumSize = New System.Drawing.Size(130, 0)
        Label7.Name = "Label7"
        Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7.Size = New System.Drawing.Size(130, 45)
        Label7.TabIndex = 6
        Label7.Text = "Location of database in which the data will be stored"
        Label9.AutoSize = True
        Label9.Location = New System.Drawing.Point(10, 148)
        Label9.MaximumSize = New System.Drawing.Size(130, 0)
        Label9.Name = "Label9"
        Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label9.Size = New System.Drawing.Size(129, 30)
        Label9.TabIndex = 0
        Label9.Text = "Name for table(s) to be created in database"
        DatabaseBrowseControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DatabaseBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        DatabaseBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        DatabaseBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        DatabaseBrowseControl.FileDialogTitle = "Open"
        DatabaseBrowseControl.Location = New System.Drawing.Point(188, 79)
        DatabaseBrowseControl.Name = "DatabaseBrowseControl"
        DatabaseBrowseControl.Size = New System.Drawing.Size(614, 24)
        DatabaseBrowseControl.TabIndex = 11
        PipelineBrowseControl.DBItemFilter = EvvezoBrowser.TypesToOpen.All
        PipelineBrowseControl.DBRecentFolderType = FUTUREDatabase.RecentFolderTypes.OpenRun
        PipelineBrowseControl.FileBrowserMode = ftrBrowserMode.Open
        PipelineBrowseControl.FileDialogTitle = "Open"
        PipelineBrowseControl.Location = New System.Drawing.Point(188, 148)
        PipelineBrowseControl.Name = "PipelineBrowseControl"
        PipelineBrowseControl.Size = New System.Drawing.Size(614, 24)
        PipelineBrowseControl.TabIndex = 12
        AcceptButton = OKButton
        AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        CancelButton = CancelButton_Renamed
        ClientSize = New System.Drawing.Size(820, 245)
        Controls.Add(PipelineBrowseControl)
        Controls.Add(DatabaseBrowseControl)
        Controls.Add(browseTextFileButton)
        Controls.Add(CancelButton_Renamed)
        Controls.Add(OKButton)
        Controls.Add(VFPFileNameTextBox)
        Controls.Add(Label8)
        Controls.Add(Label7)
        Controls.Add(Label9)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Location = New System.Drawing.Point(3, 29)
        MaximizeBox = False
        Name = "LoadVFPTables"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        Text = "Load VFP Table to Database"
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
