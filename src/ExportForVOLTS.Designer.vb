Partial Class ExportForVOLTS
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents differenceOption As System.Windows.Forms.RadioButton
	Public WithEvents singleRunOption As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents browse As System.Windows.Forms.Button
	Public WithEvents voltsRunBox As System.Windows.Forms.TextBox
	Public WithEvents dbBox As System.Windows.Forms.TextBox
	Public WithEvents cancelbutton_Renamed As System.Windows.Forms.Button
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents run2Label As System.Windows.Forms.Label
	Public WithEvents db2Label As System.Windows.Forms.Label
	Public WithEvents run1Label As System.Windows.Forms.Label
	Public WithEvents db1Label As System.Windows.Forms.Label
	Public WithEvents futureRunBox As System.Windows.Forms.TextBox
	Public WithEvents futureRunBox2 As System.Windows.Forms.TextBox
	Public WithEvents runBrowse As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents runBrowse2 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportForVOLTS))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.differenceOption = New System.Windows.Forms.RadioButton()
		Me.singleRunOption = New System.Windows.Forms.RadioButton()
		Me.browse = New System.Windows.Forms.Button()
		Me.voltsRunBox = New System.Windows.Forms.TextBox()
		Me.dbBox = New System.Windows.Forms.TextBox()
		Me.cancelbutton_Renamed = New System.Windows.Forms.Button()
		Me.okbutton = New System.Windows.Forms.Button()
		Me.run2Label = New System.Windows.Forms.Label()
		Me.db2Label = New System.Windows.Forms.Label()
		Me.run1Label = New System.Windows.Forms.Label()
		Me.db1Label = New System.Windows.Forms.Label()
		Me.futureRunBox = New System.Windows.Forms.TextBox()
		Me.futureRunBox2 = New System.Windows.Forms.TextBox()
		Me.runBrowse = New System.Windows.Forms.Button()
		Me.runBrowse2 = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Frame1.AutoSize = True
		Me.Frame1.Controls.Add(Me.differenceOption)
		Me.Frame1.Controls.Add(Me.singleRunOption)
		Me.Frame1.Location = New System.Drawing.Point(12, 267)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(424, 65)
		Me.Frame1.TabIndex = 10
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Type of profile required"
		'
		'differenceOption
		'
		Me.differenceOption.AutoSize = True
		Me.differenceOption.Location = New System.Drawing.Point(134, 24)
		Me.differenceOption.Name = "differenceOption"
		Me.differenceOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.differenceOption.Size = New System.Drawing.Size(181, 19)
		Me.differenceOption.TabIndex = 12
		Me.differenceOption.TabStop = True
		Me.differenceOption.Text = "Difference between two cases"
		'
		'singleRunOption
		'
		Me.singleRunOption.AutoSize = True
		Me.singleRunOption.Checked = True
		Me.singleRunOption.Location = New System.Drawing.Point(10, 24)
		Me.singleRunOption.Name = "singleRunOption"
		Me.singleRunOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.singleRunOption.Size = New System.Drawing.Size(83, 19)
		Me.singleRunOption.TabIndex = 11
		Me.singleRunOption.TabStop = True
		Me.singleRunOption.Text = "Single case"
		'
		'browse
		'
		Me.browse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.browse.AutoSize = True
		Me.browse.Location = New System.Drawing.Point(420, 181)
		Me.browse.Name = "browse"
		Me.browse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.browse.Size = New System.Drawing.Size(65, 25)
		Me.browse.TabIndex = 9
		Me.browse.Text = "Browse..."
		'
		'voltsRunBox
		'
		Me.voltsRunBox.AcceptsReturn = True
		Me.voltsRunBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.voltsRunBox.Location = New System.Drawing.Point(132, 220)
		Me.voltsRunBox.MaxLength = 0
		Me.voltsRunBox.Name = "voltsRunBox"
		Me.voltsRunBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.voltsRunBox.Size = New System.Drawing.Size(285, 23)
		Me.voltsRunBox.TabIndex = 8
		'
		'dbBox
		'
		Me.dbBox.AcceptsReturn = True
		Me.dbBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dbBox.Location = New System.Drawing.Point(131, 183)
		Me.dbBox.MaxLength = 0
		Me.dbBox.Name = "dbBox"
		Me.dbBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.dbBox.Size = New System.Drawing.Size(285, 23)
		Me.dbBox.TabIndex = 6
		'
		'cancelbutton_Renamed
		'
		Me.cancelbutton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cancelbutton_Renamed.AutoSize = True
		Me.cancelbutton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cancelbutton_Renamed.Location = New System.Drawing.Point(250, 438)
		Me.cancelbutton_Renamed.Name = "cancelbutton_Renamed"
		Me.cancelbutton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cancelbutton_Renamed.Size = New System.Drawing.Size(81, 25)
		Me.cancelbutton_Renamed.TabIndex = 1
		Me.cancelbutton_Renamed.Text = "Cancel"
		'
		'okbutton
		'
		Me.okbutton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.okbutton.AutoSize = True
		Me.okbutton.Location = New System.Drawing.Point(163, 438)
		Me.okbutton.Name = "okbutton"
		Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton.Size = New System.Drawing.Size(81, 25)
		Me.okbutton.TabIndex = 0
		Me.okbutton.Text = "OK"
		'
		'run2Label
		'
		Me.run2Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.run2Label.AutoSize = True
		Me.run2Label.Location = New System.Drawing.Point(5, 392)
		Me.run2Label.MaximumSize = New System.Drawing.Size(113, 0)
		Me.run2Label.Name = "run2Label"
		Me.run2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.run2Label.Size = New System.Drawing.Size(113, 45)
		Me.run2Label.TabIndex = 14
		Me.run2Label.Text = "Case 2 in FUTURES (Difference = Case 1 - Case 2)"
		'
		'db2Label
		'
		Me.db2Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.db2Label.AutoSize = True
		Me.db2Label.Location = New System.Drawing.Point(24, 223)
		Me.db2Label.MaximumSize = New System.Drawing.Size(105, 0)
		Me.db2Label.Name = "db2Label"
		Me.db2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.db2Label.Size = New System.Drawing.Size(94, 30)
		Me.db2Label.TabIndex = 5
		Me.db2Label.Text = "Run name to be used by VOLTS"
		'
		'run1Label
		'
		Me.run1Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.run1Label.AutoSize = True
		Me.run1Label.Location = New System.Drawing.Point(3, 350)
		Me.run1Label.Name = "run1Label"
		Me.run1Label.Size = New System.Drawing.Size(115, 15)
		Me.run1Label.TabIndex = 4
		Me.run1Label.Text = "FUTURES Case name"
		'
		'db1Label
		'
		Me.db1Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.db1Label.AutoSize = True
		Me.db1Label.Location = New System.Drawing.Point(14, 186)
		Me.db1Label.Name = "db1Label"
		Me.db1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.db1Label.Size = New System.Drawing.Size(104, 15)
		Me.db1Label.TabIndex = 3
		Me.db1Label.Text = "FUTURES database"
		'
		'futureRunBox
		'
		Me.futureRunBox.AcceptsReturn = True
		Me.futureRunBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.futureRunBox.Location = New System.Drawing.Point(132, 347)
		Me.futureRunBox.MaxLength = 0
		Me.futureRunBox.Name = "futureRunBox"
		Me.futureRunBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.futureRunBox.Size = New System.Drawing.Size(285, 23)
		Me.futureRunBox.TabIndex = 15
		'
		'futureRunBox2
		'
		Me.futureRunBox2.AcceptsReturn = True
		Me.futureRunBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.futureRunBox2.Location = New System.Drawing.Point(131, 389)
		Me.futureRunBox2.MaxLength = 0
		Me.futureRunBox2.Name = "futureRunBox2"
		Me.futureRunBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.futureRunBox2.Size = New System.Drawing.Size(285, 23)
		Me.futureRunBox2.TabIndex = 16
		'
		'runBrowse
		'
		Me.runBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.runBrowse.AutoSize = True
		Me.runBrowse.Location = New System.Drawing.Point(423, 345)
		Me.runBrowse.Name = "runBrowse"
		Me.runBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.runBrowse.Size = New System.Drawing.Size(65, 25)
		Me.runBrowse.TabIndex = 17
		Me.runBrowse.Text = "Browse..."
		'
		'runBrowse2
		'
		Me.runBrowse2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.runBrowse2.AutoSize = True
		Me.runBrowse2.Location = New System.Drawing.Point(423, 387)
		Me.runBrowse2.Name = "runBrowse2"
		Me.runBrowse2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.runBrowse2.Size = New System.Drawing.Size(65, 25)
		Me.runBrowse2.TabIndex = 18
		Me.runBrowse2.Text = "Browse..."
		'
		'Label1
		'
		Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
		Me.Label1.Location = New System.Drawing.Point(12, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(473, 151)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = resources.GetString("Label1.Text")
		'
		'ExportForVOLTS
		'
		Me.AcceptButton = Me.okbutton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.CancelButton = Me.cancelbutton_Renamed
		Me.ClientSize = New System.Drawing.Size(497, 477)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.runBrowse2)
		Me.Controls.Add(Me.runBrowse)
		Me.Controls.Add(Me.futureRunBox2)
		Me.Controls.Add(Me.futureRunBox)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.browse)
		Me.Controls.Add(Me.voltsRunBox)
		Me.Controls.Add(Me.dbBox)
		Me.Controls.Add(Me.cancelbutton_Renamed)
		Me.Controls.Add(Me.okbutton)
		Me.Controls.Add(Me.run2Label)
		Me.Controls.Add(Me.db2Label)
		Me.Controls.Add(Me.run1Label)
		Me.Controls.Add(Me.db1Label)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MinimumSize = New System.Drawing.Size(470, 410)
		Me.Name = "ExportForVOLTS"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "Create table for export to VOLTS"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
