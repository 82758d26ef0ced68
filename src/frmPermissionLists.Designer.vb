Partial Class frmPermissionLists
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.readPublicOption = New System.Windows.Forms.RadioButton
		Me.readListOption = New System.Windows.Forms.RadioButton
		Me.readPrivateOption = New System.Windows.Forms.RadioButton
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.writePrivateOption = New System.Windows.Forms.RadioButton
		Me.writeListOption = New System.Windows.Forms.RadioButton
		Me.writePublicOption = New System.Windows.Forms.RadioButton
		Me.noPermList = New System.Windows.Forms.ListBox
		Me.addButton2 = New System.Windows.Forms.Button
		Me.addAllButton2 = New System.Windows.Forms.Button
		Me.removeButton2 = New System.Windows.Forms.Button
		Me.removeAllButton2 = New System.Windows.Forms.Button
		Me.removeAllButton = New System.Windows.Forms.Button
		Me.removeButton = New System.Windows.Forms.Button
		Me.addAllButton = New System.Windows.Forms.Button
		Me.addButton = New System.Windows.Forms.Button
		Me.cancelButton_Renamed = New System.Windows.Forms.Button
		Me.okButton = New System.Windows.Forms.Button
		Me.readList = New System.Windows.Forms.ListBox
		Me.writeList = New System.Windows.Forms.ListBox
		Me.noPermLabel = New System.Windows.Forms.Label
		Me.readListLabel = New System.Windows.Forms.Label
		Me.writeListLabel = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(readPublicOption)
		Me.Frame2.Controls.Add(readListOption)
		Me.Frame2.Controls.Add(readPrivateOption)
		Me.Frame2.Location = New System.Drawing.Point(24, 88)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(745, 57)
		Me.Frame2.TabIndex = 2
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Read permission given to"
		'
		'readPublicOption
		'
		Me.readPublicOption.Checked = True
		Me.readPublicOption.Location = New System.Drawing.Point(8, 16)
		Me.readPublicOption.Name = "readPublicOption"
		Me.readPublicOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.readPublicOption.Size = New System.Drawing.Size(193, 29)
		Me.readPublicOption.TabIndex = 0
		Me.readPublicOption.TabStop = True
		Me.readPublicOption.Text = "Public (all users)"
		'
		'readListOption
		'
		Me.readListOption.Location = New System.Drawing.Point(280, 16)
		Me.readListOption.Name = "readListOption"
		Me.readListOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.readListOption.Size = New System.Drawing.Size(193, 29)
		Me.readListOption.TabIndex = 1
		Me.readListOption.TabStop = True
		Me.readListOption.Text = "Users on list below"
		'
		'readPrivateOption
		'
		Me.readPrivateOption.Location = New System.Drawing.Point(544, 16)
		Me.readPrivateOption.Name = "readPrivateOption"
		Me.readPrivateOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.readPrivateOption.Size = New System.Drawing.Size(193, 29)
		Me.readPrivateOption.TabIndex = 2
		Me.readPrivateOption.TabStop = True
		Me.readPrivateOption.Text = "Private (current user only)"
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(writePrivateOption)
		Me.Frame1.Controls.Add(writeListOption)
		Me.Frame1.Controls.Add(writePublicOption)
		Me.Frame1.Location = New System.Drawing.Point(24, 16)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(745, 57)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Write/Read permission given to"
		'
		'writePrivateOption
		'
		Me.writePrivateOption.Location = New System.Drawing.Point(544, 16)
		Me.writePrivateOption.Name = "writePrivateOption"
		Me.writePrivateOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.writePrivateOption.Size = New System.Drawing.Size(193, 29)
		Me.writePrivateOption.TabIndex = 2
		Me.writePrivateOption.TabStop = True
		Me.writePrivateOption.Text = "Private (current user only)"
		'
		'writeListOption
		'
		Me.writeListOption.Location = New System.Drawing.Point(280, 16)
		Me.writeListOption.Name = "writeListOption"
		Me.writeListOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.writeListOption.Size = New System.Drawing.Size(193, 29)
		Me.writeListOption.TabIndex = 1
		Me.writeListOption.TabStop = True
		Me.writeListOption.Text = "Users on list below"
		'
		'writePublicOption
		'
		Me.writePublicOption.Checked = True
		Me.writePublicOption.Location = New System.Drawing.Point(8, 16)
		Me.writePublicOption.Name = "writePublicOption"
		Me.writePublicOption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.writePublicOption.Size = New System.Drawing.Size(193, 29)
		Me.writePublicOption.TabIndex = 0
		Me.writePublicOption.TabStop = True
		Me.writePublicOption.Text = "Public (all users)"
		'
		'noPermList
		'
		Me.noPermList.ItemHeight = 15
		Me.noPermList.Location = New System.Drawing.Point(568, 192)
		Me.noPermList.Name = "noPermList"
		Me.noPermList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.noPermList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.noPermList.Size = New System.Drawing.Size(193, 154)
		Me.noPermList.Sorted = True
		Me.noPermList.TabIndex = 16
		'
		'addButton2
		'
		Me.addButton2.Location = New System.Drawing.Point(512, 216)
		Me.addButton2.Name = "addButton2"
		Me.addButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.addButton2.Size = New System.Drawing.Size(35, 22)
		Me.addButton2.TabIndex = 11
		Me.addButton2.Text = ">"
		'
		'addAllButton2
		'
		Me.addAllButton2.Location = New System.Drawing.Point(512, 248)
		Me.addAllButton2.Name = "addAllButton2"
		Me.addAllButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.addAllButton2.Size = New System.Drawing.Size(35, 22)
		Me.addAllButton2.TabIndex = 12
		Me.addAllButton2.Text = ">>"
		'
		'removeButton2
		'
		Me.removeButton2.Location = New System.Drawing.Point(512, 280)
		Me.removeButton2.Name = "removeButton2"
		Me.removeButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.removeButton2.Size = New System.Drawing.Size(35, 22)
		Me.removeButton2.TabIndex = 13
		Me.removeButton2.Text = "<"
		'
		'removeAllButton2
		'
		Me.removeAllButton2.Location = New System.Drawing.Point(512, 312)
		Me.removeAllButton2.Name = "removeAllButton2"
		Me.removeAllButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.removeAllButton2.Size = New System.Drawing.Size(35, 22)
		Me.removeAllButton2.TabIndex = 14
		Me.removeAllButton2.Text = "<<"
		'
		'removeAllButton
		'
		Me.removeAllButton.Location = New System.Drawing.Point(240, 312)
		Me.removeAllButton.Name = "removeAllButton"
		Me.removeAllButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.removeAllButton.Size = New System.Drawing.Size(35, 22)
		Me.removeAllButton.TabIndex = 8
		Me.removeAllButton.Text = "<<"
		'
		'removeButton
		'
		Me.removeButton.Location = New System.Drawing.Point(240, 280)
		Me.removeButton.Name = "removeButton"
		Me.removeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.removeButton.Size = New System.Drawing.Size(35, 22)
		Me.removeButton.TabIndex = 7
		Me.removeButton.Text = "<"
		'
		'addAllButton
		'
		Me.addAllButton.Location = New System.Drawing.Point(240, 248)
		Me.addAllButton.Name = "addAllButton"
		Me.addAllButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.addAllButton.Size = New System.Drawing.Size(35, 22)
		Me.addAllButton.TabIndex = 6
		Me.addAllButton.Text = ">>"
		'
		'addButton
		'
		Me.addButton.Location = New System.Drawing.Point(240, 216)
		Me.addButton.Name = "addButton"
		Me.addButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.addButton.Size = New System.Drawing.Size(35, 22)
		Me.addButton.TabIndex = 5
		Me.addButton.Text = ">"
		'
		'cancelButton_Renamed
		'
		Me.cancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cancelButton_Renamed.Location = New System.Drawing.Point(400, 368)
		Me.cancelButton_Renamed.Name = "cancelButton_Renamed"
		Me.cancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
		Me.cancelButton_Renamed.TabIndex = 0
		Me.cancelButton_Renamed.Text = "Cancel"
		'
		'okButton
		'
		Me.okButton.Location = New System.Drawing.Point(304, 368)
		Me.okButton.Name = "okButton"
		Me.okButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okButton.Size = New System.Drawing.Size(81, 25)
		Me.okButton.TabIndex = 17
		Me.okButton.Text = "OK"
		'
		'readList
		'
		Me.readList.ItemHeight = 15
		Me.readList.Location = New System.Drawing.Point(296, 192)
		Me.readList.Name = "readList"
		Me.readList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.readList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.readList.Size = New System.Drawing.Size(193, 154)
		Me.readList.Sorted = True
		Me.readList.TabIndex = 10
		'
		'writeList
		'
		Me.writeList.ItemHeight = 15
		Me.writeList.Location = New System.Drawing.Point(24, 192)
		Me.writeList.Name = "writeList"
		Me.writeList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.writeList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.writeList.Size = New System.Drawing.Size(193, 154)
		Me.writeList.Sorted = True
		Me.writeList.TabIndex = 4
		'
		'noPermLabel
		'
		Me.noPermLabel.Location = New System.Drawing.Point(568, 160)
		Me.noPermLabel.Name = "noPermLabel"
		Me.noPermLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.noPermLabel.Size = New System.Drawing.Size(185, 17)
		Me.noPermLabel.TabIndex = 15
		Me.noPermLabel.Text = "Other users"
		'
		'readListLabel
		'
		Me.readListLabel.Location = New System.Drawing.Point(296, 160)
		Me.readListLabel.Name = "readListLabel"
		Me.readListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.readListLabel.Size = New System.Drawing.Size(185, 17)
		Me.readListLabel.TabIndex = 9
		Me.readListLabel.Text = "Users with Read-only permission"
		'
		'writeListLabel
		'
		Me.writeListLabel.Location = New System.Drawing.Point(24, 160)
		Me.writeListLabel.Name = "writeListLabel"
		Me.writeListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.writeListLabel.Size = New System.Drawing.Size(193, 17)
		Me.writeListLabel.TabIndex = 3
		Me.writeListLabel.Text = "Users with Write/Read permission"
		'
		'frmPermissionLists
		'
		Me.AcceptButton = Me.okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
		Me.CancelButton = Me.cancelButton_Renamed
		Me.ClientSize = New System.Drawing.Size(790, 409)
		Me.Controls.Add(Frame2)
		Me.Controls.Add(Frame1)
		Me.Controls.Add(noPermList)
		Me.Controls.Add(addButton2)
		Me.Controls.Add(addAllButton2)
		Me.Controls.Add(removeButton2)
		Me.Controls.Add(removeAllButton2)
		Me.Controls.Add(removeAllButton)
		Me.Controls.Add(removeButton)
		Me.Controls.Add(addAllButton)
		Me.Controls.Add(addButton)
		Me.Controls.Add(cancelButton_Renamed)
		Me.Controls.Add(okButton)
		Me.Controls.Add(readList)
		Me.Controls.Add(writeList)
		Me.Controls.Add(noPermLabel)
		Me.Controls.Add(readListLabel)
		Me.Controls.Add(writeListLabel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.Name = "frmPermissionLists"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "User permissions for the current run"
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Private components As System.ComponentModel.IContainer
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Public WithEvents readPublicOption As System.Windows.Forms.RadioButton
	Public WithEvents readListOption As System.Windows.Forms.RadioButton
	Public WithEvents readPrivateOption As System.Windows.Forms.RadioButton
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents writePrivateOption As System.Windows.Forms.RadioButton
	Public WithEvents writeListOption As System.Windows.Forms.RadioButton
	Public WithEvents writePublicOption As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents noPermList As System.Windows.Forms.ListBox
	Public WithEvents addButton2 As System.Windows.Forms.Button
	Public WithEvents addAllButton2 As System.Windows.Forms.Button
	Public WithEvents removeButton2 As System.Windows.Forms.Button
	Public WithEvents removeAllButton2 As System.Windows.Forms.Button
	Public WithEvents removeAllButton As System.Windows.Forms.Button
	Public WithEvents removeButton As System.Windows.Forms.Button
	Public WithEvents addAllButton As System.Windows.Forms.Button
	Public WithEvents addButton As System.Windows.Forms.Button
	Public WithEvents cancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents okButton As System.Windows.Forms.Button
	Public WithEvents readList As System.Windows.Forms.ListBox
	Public WithEvents writeList As System.Windows.Forms.ListBox
	Public WithEvents noPermLabel As System.Windows.Forms.Label
	Public WithEvents readListLabel As System.Windows.Forms.Label
	Public WithEvents writeListLabel As System.Windows.Forms.Label
#End Region 
End Class
