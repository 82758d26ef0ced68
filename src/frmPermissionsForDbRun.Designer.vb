Partial Class frmPermissionsForDbRun

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPermissionsForDbRun))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DBBox = New System.Windows.Forms.TextBox()
        Me.browse1 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.readPublicOption = New System.Windows.Forms.RadioButton()
        Me.readListOption = New System.Windows.Forms.RadioButton()
        Me.readPrivateOption = New System.Windows.Forms.RadioButton()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.writePrivateOption = New System.Windows.Forms.RadioButton()
        Me.writeListOption = New System.Windows.Forms.RadioButton()
        Me.writePublicOption = New System.Windows.Forms.RadioButton()
        Me.noPermList = New System.Windows.Forms.ListBox()
        Me.addButton2 = New System.Windows.Forms.Button()
        Me.addAllButton2 = New System.Windows.Forms.Button()
        Me.removeButton2 = New System.Windows.Forms.Button()
        Me.removeAllButton2 = New System.Windows.Forms.Button()
        Me.removeAllButton = New System.Windows.Forms.Button()
        Me.removeButton = New System.Windows.Forms.Button()
        Me.addAllButton = New System.Windows.Forms.Button()
        Me.addButton = New System.Windows.Forms.Button()
        Me.cancelButton_Renamed = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.readList = New System.Windows.Forms.ListBox()
        Me.writeList = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.noPermLabel = New System.Windows.Forms.Label()
        Me.readListLabel = New System.Windows.Forms.Label()
        Me.writeListLabel = New System.Windows.Forms.Label()
        Me.runNameBox = New System.Windows.Forms.TextBox()
        Me.runBrowse = New System.Windows.Forms.Button()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DBBox
        '
        Me.DBBox.AcceptsReturn = True
        Me.DBBox.Location = New System.Drawing.Point(135, 59)
        Me.DBBox.MaxLength = 0
        Me.DBBox.Name = "DBBox"
        Me.DBBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DBBox.Size = New System.Drawing.Size(553, 20)
        Me.DBBox.TabIndex = 2
        '
        'browse1
        '
        Me.browse1.Location = New System.Drawing.Point(704, 59)
        Me.browse1.Name = "browse1"
        Me.browse1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.browse1.Size = New System.Drawing.Size(65, 25)
        Me.browse1.TabIndex = 3
        Me.browse1.TabStop = False
        Me.browse1.Text = "Browse..."
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.readPublicOption)
        Me.Frame2.Controls.Add(Me.readListOption)
        Me.Frame2.Controls.Add(Me.readPrivateOption)
        Me.Frame2.Location = New System.Drawing.Point(24, 208)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(745, 57)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Read permission given to"
        '
        'readPublicOption
        '
        Me.readPublicOption.AutoSize = True
        Me.readPublicOption.Checked = True
        Me.readPublicOption.Location = New System.Drawing.Point(8, 22)
        Me.readPublicOption.Name = "readPublicOption"
        Me.readPublicOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.readPublicOption.Size = New System.Drawing.Size(101, 17)
        Me.readPublicOption.TabIndex = 0
        Me.readPublicOption.TabStop = True
        Me.readPublicOption.Text = "Public (all users)"
        '
        'readListOption
        '
        Me.readListOption.AutoSize = True
        Me.readListOption.Location = New System.Drawing.Point(280, 22)
        Me.readListOption.Name = "readListOption"
        Me.readListOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.readListOption.Size = New System.Drawing.Size(113, 17)
        Me.readListOption.TabIndex = 1
        Me.readListOption.TabStop = True
        Me.readListOption.Text = "Users on list below"
        '
        'readPrivateOption
        '
        Me.readPrivateOption.AutoSize = True
        Me.readPrivateOption.Location = New System.Drawing.Point(544, 22)
        Me.readPrivateOption.Name = "readPrivateOption"
        Me.readPrivateOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.readPrivateOption.Size = New System.Drawing.Size(145, 17)
        Me.readPrivateOption.TabIndex = 2
        Me.readPrivateOption.TabStop = True
        Me.readPrivateOption.Text = "Private (current user only)"
        '
        'Frame1
        '
        Me.Frame1.AutoSize = True
        Me.Frame1.Controls.Add(Me.writePrivateOption)
        Me.Frame1.Controls.Add(Me.writeListOption)
        Me.Frame1.Controls.Add(Me.writePublicOption)
        Me.Frame1.Location = New System.Drawing.Point(24, 136)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(745, 58)
        Me.Frame1.TabIndex = 8
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Write/Read permission given to"
        '
        'writePrivateOption
        '
        Me.writePrivateOption.AutoSize = True
        Me.writePrivateOption.Location = New System.Drawing.Point(544, 22)
        Me.writePrivateOption.Name = "writePrivateOption"
        Me.writePrivateOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.writePrivateOption.Size = New System.Drawing.Size(145, 17)
        Me.writePrivateOption.TabIndex = 2
        Me.writePrivateOption.TabStop = True
        Me.writePrivateOption.Text = "Private (current user only)"
        '
        'writeListOption
        '
        Me.writeListOption.AutoSize = True
        Me.writeListOption.Location = New System.Drawing.Point(280, 22)
        Me.writeListOption.Name = "writeListOption"
        Me.writeListOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.writeListOption.Size = New System.Drawing.Size(199, 17)
        Me.writeListOption.TabIndex = 1
        Me.writeListOption.TabStop = True
        Me.writeListOption.Text = "Users on list below (and current user)"
        '
        'writePublicOption
        '
        Me.writePublicOption.AutoSize = True
        Me.writePublicOption.Checked = True
        Me.writePublicOption.Location = New System.Drawing.Point(8, 22)
        Me.writePublicOption.Name = "writePublicOption"
        Me.writePublicOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.writePublicOption.Size = New System.Drawing.Size(101, 17)
        Me.writePublicOption.TabIndex = 0
        Me.writePublicOption.TabStop = True
        Me.writePublicOption.Text = "Public (all users)"
        '
        'noPermList
        '
        Me.noPermList.Location = New System.Drawing.Point(568, 312)
        Me.noPermList.Name = "noPermList"
        Me.noPermList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.noPermList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.noPermList.Size = New System.Drawing.Size(193, 147)
        Me.noPermList.Sorted = True
        Me.noPermList.TabIndex = 23
        '
        'addButton2
        '
        Me.addButton2.Location = New System.Drawing.Point(512, 336)
        Me.addButton2.Name = "addButton2"
        Me.addButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.addButton2.Size = New System.Drawing.Size(35, 22)
        Me.addButton2.TabIndex = 18
        Me.addButton2.Text = ">"
        '
        'addAllButton2
        '
        Me.addAllButton2.Location = New System.Drawing.Point(512, 368)
        Me.addAllButton2.Name = "addAllButton2"
        Me.addAllButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.addAllButton2.Size = New System.Drawing.Size(35, 22)
        Me.addAllButton2.TabIndex = 19
        Me.addAllButton2.Text = ">>"
        '
        'removeButton2
        '
        Me.removeButton2.Location = New System.Drawing.Point(512, 400)
        Me.removeButton2.Name = "removeButton2"
        Me.removeButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.removeButton2.Size = New System.Drawing.Size(35, 22)
        Me.removeButton2.TabIndex = 20
        Me.removeButton2.Text = "<"
        '
        'removeAllButton2
        '
        Me.removeAllButton2.Location = New System.Drawing.Point(512, 432)
        Me.removeAllButton2.Name = "removeAllButton2"
        Me.removeAllButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.removeAllButton2.Size = New System.Drawing.Size(35, 22)
        Me.removeAllButton2.TabIndex = 21
        Me.removeAllButton2.Text = "<<"
        '
        'removeAllButton
        '
        Me.removeAllButton.Location = New System.Drawing.Point(240, 432)
        Me.removeAllButton.Name = "removeAllButton"
        Me.removeAllButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.removeAllButton.Size = New System.Drawing.Size(35, 22)
        Me.removeAllButton.TabIndex = 15
        Me.removeAllButton.Text = "<<"
        '
        'removeButton
        '
        Me.removeButton.Location = New System.Drawing.Point(240, 400)
        Me.removeButton.Name = "removeButton"
        Me.removeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.removeButton.Size = New System.Drawing.Size(35, 22)
        Me.removeButton.TabIndex = 14
        Me.removeButton.Text = "<"
        '
        'addAllButton
        '
        Me.addAllButton.Location = New System.Drawing.Point(240, 368)
        Me.addAllButton.Name = "addAllButton"
        Me.addAllButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.addAllButton.Size = New System.Drawing.Size(35, 22)
        Me.addAllButton.TabIndex = 13
        Me.addAllButton.Text = ">>"
        '
        'addButton
        '
        Me.addButton.Location = New System.Drawing.Point(240, 336)
        Me.addButton.Name = "addButton"
        Me.addButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.addButton.Size = New System.Drawing.Size(35, 22)
        Me.addButton.TabIndex = 12
        Me.addButton.Text = ">"
        '
        'cancelButton_Renamed
        '
        Me.cancelButton_Renamed.AutoSize = True
        Me.cancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton_Renamed.Location = New System.Drawing.Point(400, 488)
        Me.cancelButton_Renamed.Name = "cancelButton_Renamed"
        Me.cancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.cancelButton_Renamed.TabIndex = 0
        Me.cancelButton_Renamed.Text = "Cancel"
        '
        'okButton
        '
        Me.okButton.AutoSize = True
        Me.okButton.Location = New System.Drawing.Point(304, 488)
        Me.okButton.Name = "okButton"
        Me.okButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okButton.Size = New System.Drawing.Size(81, 25)
        Me.okButton.TabIndex = 24
        Me.okButton.Text = "OK"
        '
        'readList
        '
        Me.readList.Location = New System.Drawing.Point(296, 312)
        Me.readList.Name = "readList"
        Me.readList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.readList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.readList.Size = New System.Drawing.Size(193, 147)
        Me.readList.Sorted = True
        Me.readList.TabIndex = 17
        '
        'writeList
        '
        Me.writeList.Location = New System.Drawing.Point(24, 312)
        Me.writeList.Name = "writeList"
        Me.writeList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.writeList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.writeList.Size = New System.Drawing.Size(193, 147)
        Me.writeList.Sorted = True
        Me.writeList.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 9)
        Me.Label2.MaximumSize = New System.Drawing.Size(745, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(708, 26)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 59)
        Me.Label1.MaximumSize = New System.Drawing.Size(105, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(63, 26)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Location of database"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 99)
        Me.Label3.MaximumSize = New System.Drawing.Size(105, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(82, 26)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Run or Spectre name"
        '
        'noPermLabel
        '
        Me.noPermLabel.AutoSize = True
        Me.noPermLabel.Location = New System.Drawing.Point(568, 287)
        Me.noPermLabel.Name = "noPermLabel"
        Me.noPermLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.noPermLabel.Size = New System.Drawing.Size(61, 13)
        Me.noPermLabel.TabIndex = 22
        Me.noPermLabel.Text = "Other users"
        '
        'readListLabel
        '
        Me.readListLabel.AutoSize = True
        Me.readListLabel.Location = New System.Drawing.Point(296, 287)
        Me.readListLabel.Name = "readListLabel"
        Me.readListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.readListLabel.Size = New System.Drawing.Size(159, 13)
        Me.readListLabel.TabIndex = 16
        Me.readListLabel.Text = "Users with Read-only permission"
        '
        'writeListLabel
        '
        Me.writeListLabel.AutoSize = True
        Me.writeListLabel.Location = New System.Drawing.Point(24, 287)
        Me.writeListLabel.Name = "writeListLabel"
        Me.writeListLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.writeListLabel.Size = New System.Drawing.Size(167, 13)
        Me.writeListLabel.TabIndex = 10
        Me.writeListLabel.Text = "Users with Write/Read permission"
        '
        'runNameBox
        '
        Me.runNameBox.AcceptsReturn = True
        Me.runNameBox.Location = New System.Drawing.Point(135, 101)
        Me.runNameBox.MaxLength = 0
        Me.runNameBox.Name = "runNameBox"
        Me.runNameBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.runNameBox.Size = New System.Drawing.Size(553, 20)
        Me.runNameBox.TabIndex = 5
        '
        'runBrowse
        '
        Me.runBrowse.Location = New System.Drawing.Point(704, 99)
        Me.runBrowse.Name = "runBrowse"
        Me.runBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.runBrowse.Size = New System.Drawing.Size(65, 25)
        Me.runBrowse.TabIndex = 6
        Me.runBrowse.TabStop = False
        Me.runBrowse.Text = "Browse..."
        '
        'frmPermissionsForDbRun
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScroll = True
        Me.CancelButton = Me.cancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(790, 521)
        Me.Controls.Add(Me.runBrowse)
        Me.Controls.Add(Me.runNameBox)
        Me.Controls.Add(Me.DBBox)
        Me.Controls.Add(Me.browse1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.noPermList)
        Me.Controls.Add(Me.addButton2)
        Me.Controls.Add(Me.addAllButton2)
        Me.Controls.Add(Me.removeButton2)
        Me.Controls.Add(Me.removeAllButton2)
        Me.Controls.Add(Me.removeAllButton)
        Me.Controls.Add(Me.removeButton)
        Me.Controls.Add(Me.addAllButton)
        Me.Controls.Add(Me.addButton)
        Me.Controls.Add(Me.cancelButton_Renamed)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.readList)
        Me.Controls.Add(Me.writeList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.noPermLabel)
        Me.Controls.Add(Me.readListLabel)
        Me.Controls.Add(Me.writeListLabel)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPermissionsForDbRun"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Change user permissions for a run or Spectre"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
	
	Public WithEvents DBBox As System.Windows.Forms.TextBox
	Public WithEvents browse1 As System.Windows.Forms.Button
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
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents noPermLabel As System.Windows.Forms.Label
	Public WithEvents readListLabel As System.Windows.Forms.Label
    Public WithEvents runNameBox As System.Windows.Forms.TextBox
    Public WithEvents runBrowse As System.Windows.Forms.Button
    Public WithEvents writeListLabel As System.Windows.Forms.Label
	Public ToolTip1 As System.Windows.Forms.ToolTip
End Class
