<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadWellTestData
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents treatmentFrame As System.Windows.Forms.GroupBox
    Public WithEvents OptionKeep As System.Windows.Forms.RadioButton
    Public WithEvents optionOverwrite As System.Windows.Forms.RadioButton
    Public WithEvents optionDeleteWell As System.Windows.Forms.RadioButton
    Friend WithEvents WellTestSpectreNameLabel As System.Windows.Forms.Label
    Friend WithEvents HistoricalSpectreLabel As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents QueryNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OFMDatabaseBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents FuturesDBBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents WelltestSpectreBrowseControl As EvvezoDropdownBrowseMRU
    Friend WithEvents HistoricalSpectreBrowseControl As EvvezoDropdownBrowseMRU
    Public WithEvents OptionDeleteAll As System.Windows.Forms.RadioButton
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents CommandButtonOK As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DB2Label As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadWellTestData))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.CommandButtonOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DB2Label = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.treatmentFrame = New System.Windows.Forms.GroupBox()
        Me.OptionKeep = New System.Windows.Forms.RadioButton()
        Me.optionOverwrite = New System.Windows.Forms.RadioButton()
        Me.optionDeleteWell = New System.Windows.Forms.RadioButton()
        Me.OptionDeleteAll = New System.Windows.Forms.RadioButton()
        Me.WellTestSpectreNameLabel = New System.Windows.Forms.Label()
        Me.HistoricalSpectreLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.QueryNameTextBox = New System.Windows.Forms.TextBox()
        Me.OFMDatabaseBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.FuturesDBBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.WelltestSpectreBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.HistoricalSpectreBrowseControl = New FUTURE.EvvezoDropdownBrowseMRU()
        Me.treatmentFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(381, 505)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(97, 30)
        Me.CancelButton_Renamed.TabIndex = 2
        Me.CancelButton_Renamed.Text = "Cancel"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CommandButtonOK.Location = New System.Drawing.Point(277, 505)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandButtonOK.Size = New System.Drawing.Size(98, 30)
        Me.CommandButtonOK.TabIndex = 1
        Me.CommandButtonOK.Text = "OK"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(731, 58)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'Line1
        '
        Me.Line1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line1.BackColor = System.Drawing.SystemColors.ControlText
        Me.Line1.Location = New System.Drawing.Point(82, 234)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(591, 1)
        Me.Line1.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(731, 32)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "This option loads welltest data into a FUTURES format database."
        '
        'DB2Label
        '
        Me.DB2Label.Location = New System.Drawing.Point(19, 254)
        Me.DB2Label.Name = "DB2Label"
        Me.DB2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DB2Label.Size = New System.Drawing.Size(252, 45)
        Me.DB2Label.TabIndex = 5
        Me.DB2Label.Text = "Address of FUTURES database to which the welltest data will be loaded"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(19, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(232, 53)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Address of database from which the welltest data will be taken"
        '
        'treatmentFrame
        '
        Me.treatmentFrame.Controls.Add(Me.OptionKeep)
        Me.treatmentFrame.Controls.Add(Me.optionOverwrite)
        Me.treatmentFrame.Controls.Add(Me.optionDeleteWell)
        Me.treatmentFrame.Controls.Add(Me.OptionDeleteAll)
        Me.treatmentFrame.Location = New System.Drawing.Point(23, 406)
        Me.treatmentFrame.Name = "treatmentFrame"
        Me.treatmentFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.treatmentFrame.Size = New System.Drawing.Size(711, 80)
        Me.treatmentFrame.TabIndex = 28
        Me.treatmentFrame.TabStop = False
        Me.treatmentFrame.Text = "Treatment of existing data in the WellTest Spectre"
        '
        'OptionKeep
        '
        Me.OptionKeep.Location = New System.Drawing.Point(547, 20)
        Me.OptionKeep.Name = "OptionKeep"
        Me.OptionKeep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionKeep.Size = New System.Drawing.Size(155, 50)
        Me.OptionKeep.TabIndex = 15
        Me.OptionKeep.TabStop = True
        Me.OptionKeep.Text = "Keep (ignore loaded data if it conflicts)"
        '
        'optionOverwrite
        '
        Me.optionOverwrite.Location = New System.Drawing.Point(355, 20)
        Me.optionOverwrite.Name = "optionOverwrite"
        Me.optionOverwrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionOverwrite.Size = New System.Drawing.Size(151, 50)
        Me.optionOverwrite.TabIndex = 14
        Me.optionOverwrite.TabStop = True
        Me.optionOverwrite.Text = "Delete where there is new data"
        '
        'optionDeleteWell
        '
        Me.optionDeleteWell.Location = New System.Drawing.Point(144, 20)
        Me.optionDeleteWell.Name = "optionDeleteWell"
        Me.optionDeleteWell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionDeleteWell.Size = New System.Drawing.Size(156, 50)
        Me.optionDeleteWell.TabIndex = 13
        Me.optionDeleteWell.TabStop = True
        Me.optionDeleteWell.Text = "Delete all for these wells"
        '
        'OptionDeleteAll
        '
        Me.OptionDeleteAll.Checked = True
        Me.OptionDeleteAll.Location = New System.Drawing.Point(19, 20)
        Me.OptionDeleteAll.Name = "OptionDeleteAll"
        Me.OptionDeleteAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionDeleteAll.Size = New System.Drawing.Size(93, 50)
        Me.OptionDeleteAll.TabIndex = 12
        Me.OptionDeleteAll.TabStop = True
        Me.OptionDeleteAll.Text = "Delete all"
        '
        'WellTestSpectreNameLabel
        '
        Me.WellTestSpectreNameLabel.Location = New System.Drawing.Point(19, 299)
        Me.WellTestSpectreNameLabel.Name = "WellTestSpectreNameLabel"
        Me.WellTestSpectreNameLabel.Size = New System.Drawing.Size(234, 39)
        Me.WellTestSpectreNameLabel.TabIndex = 29
        Me.WellTestSpectreNameLabel.Text = "Name of WellTest Spectre (in which the data will be stored)"
        '
        'HistoricalSpectreLabel
        '
        Me.HistoricalSpectreLabel.Location = New System.Drawing.Point(19, 350)
        Me.HistoricalSpectreLabel.Name = "HistoricalSpectreLabel"
        Me.HistoricalSpectreLabel.Size = New System.Drawing.Size(234, 39)
        Me.HistoricalSpectreLabel.TabIndex = 32
        Me.HistoricalSpectreLabel.Text = "Name of Historical Spectre (for cumulatives vs well-test rates)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(19, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(232, 53)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Name of query/view containing the production and injection data"
        '
        'QueryNameTextBox
        '
        Me.QueryNameTextBox.AcceptsReturn = True
        Me.QueryNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QueryNameTextBox.Location = New System.Drawing.Point(277, 191)
        Me.QueryNameTextBox.MaxLength = 0
        Me.QueryNameTextBox.Name = "QueryNameTextBox"
        Me.QueryNameTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QueryNameTextBox.Size = New System.Drawing.Size(381, 23)
        Me.QueryNameTextBox.TabIndex = 35
        Me.QueryNameTextBox.Text = "EVVEZOFUTUREWELLTESTDOWNLOAD"
        '
        'OFMDatabaseBrowseControl
        '
        Me.OFMDatabaseBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OFMDatabaseBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.OFMDatabaseBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.OFMDatabaseBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.OFMDatabaseBrowseControl.FileDialogTitle = "Open"
        Me.OFMDatabaseBrowseControl.Location = New System.Drawing.Point(277, 148)
        Me.OFMDatabaseBrowseControl.Name = "OFMDatabaseBrowseControl"
        Me.OFMDatabaseBrowseControl.Size = New System.Drawing.Size(466, 24)
        Me.OFMDatabaseBrowseControl.TabIndex = 37
        '
        'FuturesDBBrowseControl
        '
        Me.FuturesDBBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FuturesDBBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.FuturesDBBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.FuturesDBBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.FuturesDBBrowseControl.FileDialogTitle = "Open"
        Me.FuturesDBBrowseControl.Location = New System.Drawing.Point(277, 263)
        Me.FuturesDBBrowseControl.Name = "FuturesDBBrowseControl"
        Me.FuturesDBBrowseControl.Size = New System.Drawing.Size(466, 24)
        Me.FuturesDBBrowseControl.TabIndex = 38
        '
        'WelltestSpectreBrowseControl
        '
        Me.WelltestSpectreBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WelltestSpectreBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.WelltestSpectreBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.WelltestSpectreBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.WelltestSpectreBrowseControl.FileDialogTitle = "Open"
        Me.WelltestSpectreBrowseControl.Location = New System.Drawing.Point(277, 306)
        Me.WelltestSpectreBrowseControl.Name = "WelltestSpectreBrowseControl"
        Me.WelltestSpectreBrowseControl.Size = New System.Drawing.Size(466, 24)
        Me.WelltestSpectreBrowseControl.TabIndex = 39
        '
        'HistoricalSpectreBrowseControl
        '
        Me.HistoricalSpectreBrowseControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistoricalSpectreBrowseControl.DBItemFilter = FUTURE.EvvezoBrowser.TypesToOpen.All
        Me.HistoricalSpectreBrowseControl.DBRecentFolderType = FUTURE.FUTUREDatabase.RecentFolderTypes.OpenRun
        Me.HistoricalSpectreBrowseControl.FileBrowserMode = FUTURE.ftrBrowserMode.Open
        Me.HistoricalSpectreBrowseControl.FileDialogTitle = "Open"
        Me.HistoricalSpectreBrowseControl.Location = New System.Drawing.Point(277, 346)
        Me.HistoricalSpectreBrowseControl.Name = "HistoricalSpectreBrowseControl"
        Me.HistoricalSpectreBrowseControl.Size = New System.Drawing.Size(466, 24)
        Me.HistoricalSpectreBrowseControl.TabIndex = 40
        '
        'LoadWellTestData
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(755, 547)
        Me.Controls.Add(Me.HistoricalSpectreBrowseControl)
        Me.Controls.Add(Me.WelltestSpectreBrowseControl)
        Me.Controls.Add(Me.FuturesDBBrowseControl)
        Me.Controls.Add(Me.OFMDatabaseBrowseControl)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.QueryNameTextBox)
        Me.Controls.Add(Me.HistoricalSpectreLabel)
        Me.Controls.Add(Me.WellTestSpectreNameLabel)
        Me.Controls.Add(Me.treatmentFrame)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DB2Label)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Name = "LoadWellTestData"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Load welltest data"
        Me.treatmentFrame.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
