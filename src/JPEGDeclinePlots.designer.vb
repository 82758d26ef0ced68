Partial Class JPEGDeclinePlots
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JPEGDeclinePlots))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.optionNodes = New System.Windows.Forms.RadioButton
		Me.optionGroups = New System.Windows.Forms.RadioButton
		Me.optionReservoirs = New System.Windows.Forms.RadioButton
		Me.optionWells = New System.Windows.Forms.RadioButton
		Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.FglrCheck = New System.Windows.Forms.CheckBox
        Me.LinearRatesVsTimeCheck = New System.Windows.Forms.CheckBox
        Me.GasRateVsCumCheck = New System.Windows.Forms.CheckBox
        Me.OilRateVsCumCheck = New System.Windows.Forms.CheckBox
        Me.BswGorCheck = New System.Windows.Forms.CheckBox
        Me.LogRatesVsTimeCheck = New System.Windows.Forms.CheckBox
        Me.WellListJPEG = New System.Windows.Forms.ListBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.FolderNameTextBox = New System.Windows.Forms.TextBox
        Me.OKbutton = New System.Windows.Forms.Button
        Me.CancelButton_Renamed = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.listLabel = New System.Windows.Forms.Label
        Me.TypeOfFileGroupBox = New System.Windows.Forms.GroupBox
        Me.PdfRadioButton = New System.Windows.Forms.RadioButton
        Me.JpegRadioButton = New System.Windows.Forms.RadioButton
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TypeOfFileGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.optionNodes)
        Me.Frame2.Controls.Add(Me.optionGroups)
        Me.Frame2.Controls.Add(Me.optionReservoirs)
        Me.Frame2.Controls.Add(Me.optionWells)
        Me.Frame2.Location = New System.Drawing.Point(16, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(513, 109)
        Me.Frame2.TabIndex = 11
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Choose from list of"
        '
        'optionNodes
        '
        Me.optionNodes.Location = New System.Drawing.Point(272, 16)
        Me.optionNodes.Name = "optionNodes"
        Me.optionNodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionNodes.Size = New System.Drawing.Size(225, 41)
        Me.optionNodes.TabIndex = 15
        Me.optionNodes.TabStop = True
        Me.optionNodes.Text = "Nodes (plots for all wells flowing directly or indirectly into chosen nodes)"
        '
        'optionGroups
        '
        Me.optionGroups.Location = New System.Drawing.Point(272, 55)
        Me.optionGroups.Name = "optionGroups"
        Me.optionGroups.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionGroups.Size = New System.Drawing.Size(217, 41)
        Me.optionGroups.TabIndex = 14
        Me.optionGroups.TabStop = True
        Me.optionGroups.Text = "Reporting groups (plots for all wells belonging to chosen groups)"
        '
        'optionReservoirs
        '
        Me.optionReservoirs.Location = New System.Drawing.Point(16, 55)
        Me.optionReservoirs.Name = "optionReservoirs"
        Me.optionReservoirs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionReservoirs.Size = New System.Drawing.Size(217, 45)
        Me.optionReservoirs.TabIndex = 13
        Me.optionReservoirs.TabStop = True
        Me.optionReservoirs.Text = "Reservoirs (plots for all wells belonging to chosen reservoirs)"
        '
        'optionWells
        '
        Me.optionWells.Checked = True
        Me.optionWells.Location = New System.Drawing.Point(16, 24)
        Me.optionWells.Name = "optionWells"
        Me.optionWells.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionWells.Size = New System.Drawing.Size(113, 25)
        Me.optionWells.TabIndex = 12
        Me.optionWells.TabStop = True
        Me.optionWells.Text = "Wells"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.FglrCheck)
        Me.Frame1.Controls.Add(Me.LinearRatesVsTimeCheck)
        Me.Frame1.Controls.Add(Me.GasRateVsCumCheck)
        Me.Frame1.Controls.Add(Me.OilRateVsCumCheck)
        Me.Frame1.Controls.Add(Me.BswGorCheck)
        Me.Frame1.Controls.Add(Me.LogRatesVsTimeCheck)
        Me.Frame1.Location = New System.Drawing.Point(328, 123)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(185, 208)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Select Chart Types"
        '
        'FglrCheck
        '
        Me.FglrCheck.Location = New System.Drawing.Point(6, 174)
        Me.FglrCheck.Name = "FglrCheck"
        Me.FglrCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FglrCheck.Size = New System.Drawing.Size(171, 25)
        Me.FglrCheck.TabIndex = 13
        Me.FglrCheck.Text = "FGLR vs Cumulative Liquid"
        '
        'LinearRatesVsTimeCheck
        '
        Me.LinearRatesVsTimeCheck.Location = New System.Drawing.Point(6, 50)
        Me.LinearRatesVsTimeCheck.Name = "LinearRatesVsTimeCheck"
        Me.LinearRatesVsTimeCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearRatesVsTimeCheck.Size = New System.Drawing.Size(163, 25)
        Me.LinearRatesVsTimeCheck.TabIndex = 12
        Me.LinearRatesVsTimeCheck.Text = "Linear Rates vs Time"
        '
        'GasRateVsCumCheck
        '
        Me.GasRateVsCumCheck.Location = New System.Drawing.Point(6, 143)
        Me.GasRateVsCumCheck.Name = "GasRateVsCumCheck"
        Me.GasRateVsCumCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GasRateVsCumCheck.Size = New System.Drawing.Size(171, 25)
        Me.GasRateVsCumCheck.TabIndex = 11
        Me.GasRateVsCumCheck.Text = "Gas Rate vs Cumulative Gas"
        '
        'OilRateVsCumCheck
        '
        Me.OilRateVsCumCheck.Location = New System.Drawing.Point(6, 112)
        Me.OilRateVsCumCheck.Name = "OilRateVsCumCheck"
        Me.OilRateVsCumCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OilRateVsCumCheck.Size = New System.Drawing.Size(171, 25)
        Me.OilRateVsCumCheck.TabIndex = 10
        Me.OilRateVsCumCheck.Text = "Oil Rate vs Cumulative Oil"
        '
        'BswGorCheck
        '
        Me.BswGorCheck.Location = New System.Drawing.Point(6, 81)
        Me.BswGorCheck.Name = "BswGorCheck"
        Me.BswGorCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BswGorCheck.Size = New System.Drawing.Size(163, 25)
        Me.BswGorCheck.TabIndex = 9
        Me.BswGorCheck.Text = "BSW, GOR vs Cumulative Oil"
        '
        'LogRatesVsTimeCheck
        '
        Me.LogRatesVsTimeCheck.Checked = True
        Me.LogRatesVsTimeCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LogRatesVsTimeCheck.Location = New System.Drawing.Point(6, 19)
        Me.LogRatesVsTimeCheck.Name = "LogRatesVsTimeCheck"
        Me.LogRatesVsTimeCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LogRatesVsTimeCheck.Size = New System.Drawing.Size(163, 25)
        Me.LogRatesVsTimeCheck.TabIndex = 8
        Me.LogRatesVsTimeCheck.Text = "Logarithmic Rates vs Time"
        '
        'WellListJPEG
        '
        Me.WellListJPEG.ItemHeight = 14
        Me.WellListJPEG.Items.AddRange(New Object() {"WellListJPEG"})
        Me.WellListJPEG.Location = New System.Drawing.Point(136, 130)
        Me.WellListJPEG.Name = "WellListJPEG"
        Me.WellListJPEG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WellListJPEG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.WellListJPEG.Size = New System.Drawing.Size(161, 270)
        Me.WellListJPEG.Sorted = True
        Me.WellListJPEG.TabIndex = 6
        '
        'Command1
        '
        Me.Command1.Location = New System.Drawing.Point(456, 440)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(65, 25)
        Me.Command1.TabIndex = 5
        Me.Command1.Text = "Browse..."
        '
        'FolderNameTextBox
        '
        Me.FolderNameTextBox.AcceptsReturn = True
        Me.FolderNameTextBox.Location = New System.Drawing.Point(16, 442)
        Me.FolderNameTextBox.MaxLength = 0
        Me.FolderNameTextBox.Name = "FolderNameTextBox"
        Me.FolderNameTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FolderNameTextBox.Size = New System.Drawing.Size(433, 20)
        Me.FolderNameTextBox.TabIndex = 3
        '
        'OKbutton
        '
        Me.OKbutton.Location = New System.Drawing.Point(177, 468)
        Me.OKbutton.Name = "OKbutton"
        Me.OKbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKbutton.Size = New System.Drawing.Size(81, 25)
        Me.OKbutton.TabIndex = 1
        Me.OKbutton.Text = "OK"
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(273, 468)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.CancelButton_Renamed.TabIndex = 0
        Me.CancelButton_Renamed.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 421)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(304, 18)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Select the FOLDER where the decline plots will be written:"
        '
        'listLabel
        '
        Me.listLabel.Location = New System.Drawing.Point(14, 130)
        Me.listLabel.Name = "listLabel"
        Me.listLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listLabel.Size = New System.Drawing.Size(113, 68)
        Me.listLabel.TabIndex = 2
        Me.listLabel.Text = "Name of well (Use 'Ctrl' and mouse for multiple selection)"
        '
        'TypeOfFileGroupBox
        '
        Me.TypeOfFileGroupBox.Controls.Add(Me.PdfRadioButton)
        Me.TypeOfFileGroupBox.Controls.Add(Me.JpegRadioButton)
        Me.TypeOfFileGroupBox.Location = New System.Drawing.Point(328, 340)
        Me.TypeOfFileGroupBox.Name = "TypeOfFileGroupBox"
        Me.TypeOfFileGroupBox.Size = New System.Drawing.Size(184, 60)
        Me.TypeOfFileGroupBox.TabIndex = 12
        Me.TypeOfFileGroupBox.TabStop = False
        Me.TypeOfFileGroupBox.Text = "Type of file required"
        '
        'PdfRadioButton
        '
        Me.PdfRadioButton.AutoSize = False
        Me.PdfRadioButton.Location = New System.Drawing.Point(100, 26)
        Me.PdfRadioButton.Name = "PdfRadioButton"
        Me.PdfRadioButton.Size = New System.Drawing.Size(44, 18)
        Me.PdfRadioButton.TabIndex = 1
        Me.PdfRadioButton.Text = "PDF"
        '
        'JpegRadioButton
        '
        Me.JpegRadioButton.AutoSize = False
        Me.JpegRadioButton.Checked = True
        Me.JpegRadioButton.Location = New System.Drawing.Point(24, 26)
        Me.JpegRadioButton.Name = "JpegRadioButton"
        Me.JpegRadioButton.Size = New System.Drawing.Size(50, 18)
        Me.JpegRadioButton.TabIndex = 0
        Me.JpegRadioButton.TabStop = True
        Me.JpegRadioButton.Text = "JPEG"
        '
        'JPEGDeclinePlots
        '
        Me.AcceptButton = Me.OKbutton
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(540, 506)
        Me.Controls.Add(Me.TypeOfFileGroupBox)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.WellListJPEG)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.FolderNameTextBox)
        Me.Controls.Add(Me.OKbutton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.listLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JPEGDeclinePlots"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Select Wells for JPEG / PDF Decline Charts"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.TypeOfFileGroupBox.ResumeLayout(False)
        Me.TypeOfFileGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents optionNodes As System.Windows.Forms.RadioButton
    Public WithEvents optionGroups As System.Windows.Forms.RadioButton
    Public WithEvents optionReservoirs As System.Windows.Forms.RadioButton
    Public WithEvents optionWells As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents OilRateVsCumCheck As System.Windows.Forms.CheckBox
    Public WithEvents BswGorCheck As System.Windows.Forms.CheckBox
    Public WithEvents LogRatesVsTimeCheck As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents WellListJPEG As System.Windows.Forms.ListBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents FolderNameTextBox As System.Windows.Forms.TextBox
    Public WithEvents OKbutton As System.Windows.Forms.Button
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TypeOfFileGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PdfRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents JpegRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents GasRateVsCumCheck As System.Windows.Forms.CheckBox
    Public WithEvents LinearRatesVsTimeCheck As System.Windows.Forms.CheckBox
    Public WithEvents FglrCheck As System.Windows.Forms.CheckBox
    Public WithEvents listLabel As System.Windows.Forms.Label
#End Region 
End Class
