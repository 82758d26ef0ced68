<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmUsersAndAdmins
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents deleteUserButton As System.Windows.Forms.Button
	Public WithEvents newUserButton As System.Windows.Forms.Button
	Public WithEvents browse1 As System.Windows.Forms.Button
	Public WithEvents dbBox As System.Windows.Forms.TextBox
	Public WithEvents cancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents okButton As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents dgvUsers As EvvezoDataGridView
	Friend WithEvents clmUserName As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmAdministrator As System.Windows.Forms.DataGridViewCheckBoxColumn
	Friend WithEvents clmApprover As System.Windows.Forms.DataGridViewCheckBoxColumn
	Friend WithEvents clmEndorser As System.Windows.Forms.DataGridViewCheckBoxColumn
	Friend WithEvents clmSubmitWells As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents clmSubmitNodes As System.Windows.Forms.DataGridViewCheckBoxColumn
	Friend WithEvents clmSubmitMods As System.Windows.Forms.DataGridViewCheckBoxColumn
	Friend WithEvents clmCalculate As System.Windows.Forms.DataGridViewCheckBoxColumn
    Public WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUsersAndAdmins))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.deleteUserButton = New System.Windows.Forms.Button()
        Me.newUserButton = New System.Windows.Forms.Button()
        Me.browse1 = New System.Windows.Forms.Button()
        Me.dbBox = New System.Windows.Forms.TextBox()
        Me.cancelButton_Renamed = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvUsers = New EvvezoDataGridView()
        Me.clmUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmAdministrator = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmApprover = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmEndorser = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmSubmitWells = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmSubmitNodes = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmSubmitMods = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmCalculate = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'deleteUserButton
        '
        Me.deleteUserButton.AutoSize = True
        Me.deleteUserButton.Location = New System.Drawing.Point(115, 116)
        Me.deleteUserButton.Name = "deleteUserButton"
        Me.deleteUserButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.deleteUserButton.Size = New System.Drawing.Size(98, 31)
        Me.deleteUserButton.TabIndex = 6
        Me.deleteUserButton.Text = "Delete user"
        '
        'newUserButton
        '
        Me.newUserButton.AutoSize = True
        Me.newUserButton.Location = New System.Drawing.Point(12, 116)
        Me.newUserButton.Name = "newUserButton"
        Me.newUserButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newUserButton.Size = New System.Drawing.Size(97, 31)
        Me.newUserButton.TabIndex = 5
        Me.newUserButton.Text = "New user..."
        '
        'browse1
        '
        Me.browse1.Location = New System.Drawing.Point(891, 68)
        Me.browse1.Name = "browse1"
        Me.browse1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.browse1.Size = New System.Drawing.Size(78, 25)
        Me.browse1.TabIndex = 3
        Me.browse1.Text = "Browse..."
        '
        'dbBox
        '
        Me.dbBox.AcceptsReturn = True
        Me.dbBox.Location = New System.Drawing.Point(164, 70)
        Me.dbBox.MaxLength = 0
        Me.dbBox.Name = "dbBox"
        Me.dbBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dbBox.Size = New System.Drawing.Size(721, 23)
        Me.dbBox.TabIndex = 2
        '
        'cancelButton_Renamed
        '
        Me.cancelButton_Renamed.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton_Renamed.Location = New System.Drawing.Point(493, 426)
        Me.cancelButton_Renamed.Name = "cancelButton_Renamed"
        Me.cancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelButton_Renamed.Size = New System.Drawing.Size(97, 31)
        Me.cancelButton_Renamed.TabIndex = 10
        Me.cancelButton_Renamed.Text = "Cancel"
        '
        'okButton
        '
        Me.okButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.okButton.Location = New System.Drawing.Point(390, 426)
        Me.okButton.Name = "okButton"
        Me.okButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okButton.Size = New System.Drawing.Size(97, 31)
        Me.okButton.TabIndex = 9
        Me.okButton.Text = "OK"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(140, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Database (.ftrl or .ftrs file)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(234, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(480, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "N.B. If no users are specified as having a certain privilege, then all users have" &
    " this privilege."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(957, 50)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'dgvUsers
        '
        Me.dgvUsers.AllowUserToAddRows = False
        Me.dgvUsers.AllowUserToDeleteRows = False
        Me.dgvUsers.AllowUserToResizeRows = False
        Me.dgvUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmUserName, Me.clmAdministrator, Me.clmApprover, Me.clmEndorser, Me.clmSubmitWells, Me.clmSubmitNodes, Me.clmSubmitMods, Me.clmCalculate})
        Me.dgvUsers.IsBuiltInContextMenuEnabled = False
        Me.dgvUsers.Location = New System.Drawing.Point(12, 166)
        Me.dgvUsers.Name = "dgvUsers"
        Me.dgvUsers.Size = New System.Drawing.Size(957, 254)
        Me.dgvUsers.TabIndex = 8
        '
        'clmUserName
        '
        Me.clmUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmUserName.HeaderText = "User Name"
        Me.clmUserName.Name = "clmUserName"
        '
        'clmAdministrator
        '
        Me.clmAdministrator.HeaderText = "Administrator"
        Me.clmAdministrator.Name = "clmAdministrator"
        '
        'clmApprover
        '
        Me.clmApprover.HeaderText = "Approve"
        Me.clmApprover.Name = "clmApprover"
        Me.clmApprover.ToolTipText = "Can approve wells, nodes and modifications"
        '
        'clmEndorser
        '
        Me.clmEndorser.HeaderText = "Endorse"
        Me.clmEndorser.Name = "clmEndorser"
        Me.clmEndorser.ToolTipText = "Can endorse wells, nodes and modifications (after approval)"
        '
        'clmSubmitWells
        '
        Me.clmSubmitWells.HeaderText = "Submit Wells"
        Me.clmSubmitWells.Name = "clmSubmitWells"
        Me.clmSubmitWells.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmSubmitWells.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'clmSubmitNodes
        '
        Me.clmSubmitNodes.HeaderText = "Submit Nodes"
        Me.clmSubmitNodes.Name = "clmSubmitNodes"
        '
        'clmSubmitMods
        '
        Me.clmSubmitMods.HeaderText = "Submit Modifications"
        Me.clmSubmitMods.Name = "clmSubmitMods"
        '
        'clmCalculate
        '
        Me.clmCalculate.HeaderText = "Calculate Forecasts"
        Me.clmCalculate.Name = "clmCalculate"
        '
        'frmUsersAndAdmins
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.cancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(981, 469)
        Me.Controls.Add(Me.dgvUsers)
        Me.Controls.Add(Me.deleteUserButton)
        Me.Controls.Add(Me.newUserButton)
        Me.Controls.Add(Me.browse1)
        Me.Controls.Add(Me.dbBox)
        Me.Controls.Add(Me.cancelButton_Renamed)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "frmUsersAndAdmins"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Users and application administrator privileges"
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
