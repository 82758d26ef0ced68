<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveAsExplorer
    Inherits FutureBaseModalForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SaveAsEvvezoBrowser = New FUTURE.EvvezoBrowser()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.FolderTitleLabel = New System.Windows.Forms.Label()
        Me.FullPathLabel = New System.Windows.Forms.Label()
        Me.NameTitleLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.TypeTitleLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveAsEvvezoBrowser
        '
        Me.SaveAsEvvezoBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SaveAsEvvezoBrowser.Location = New System.Drawing.Point(0, 0)
        Me.SaveAsEvvezoBrowser.Name = "SaveAsEvvezoBrowser"
        Me.SaveAsEvvezoBrowser.Size = New System.Drawing.Size(784, 381)
        Me.SaveAsEvvezoBrowser.TabIndex = 0
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.FolderTitleLabel)
        Me.BottomPanel.Controls.Add(Me.FullPathLabel)
        Me.BottomPanel.Controls.Add(Me.NameTitleLabel)
        Me.BottomPanel.Controls.Add(Me.NameTextBox)
        Me.BottomPanel.Controls.Add(Me.TypeTitleLabel)
        Me.BottomPanel.Controls.Add(Me.TypeComboBox)
        Me.BottomPanel.Controls.Add(Me.OK_Button)
        Me.BottomPanel.Controls.Add(Me.Cancel_Button)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 381)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(784, 100)
        Me.BottomPanel.TabIndex = 1
        '
        'FolderTitleLabel
        '
        Me.FolderTitleLabel.AutoSize = True
        Me.FolderTitleLabel.Location = New System.Drawing.Point(12, 10)
        Me.FolderTitleLabel.Name = "FolderTitleLabel"
        Me.FolderTitleLabel.Size = New System.Drawing.Size(43, 15)
        Me.FolderTitleLabel.TabIndex = 0
        Me.FolderTitleLabel.Text = "Folder:"
        '
        'FullPathLabel
        '
        Me.FullPathLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FullPathLabel.AutoEllipsis = True
        Me.FullPathLabel.Location = New System.Drawing.Point(80, 10)
        Me.FullPathLabel.Name = "FullPathLabel"
        Me.FullPathLabel.Size = New System.Drawing.Size(692, 15)
        Me.FullPathLabel.TabIndex = 1
        '
        'NameTitleLabel
        '
        Me.NameTitleLabel.AutoSize = True
        Me.NameTitleLabel.Location = New System.Drawing.Point(12, 38)
        Me.NameTitleLabel.Name = "NameTitleLabel"
        Me.NameTitleLabel.Size = New System.Drawing.Size(42, 15)
        Me.NameTitleLabel.TabIndex = 2
        Me.NameTitleLabel.Text = "Name:"
        '
        'NameTextBox
        '
        Me.NameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameTextBox.Location = New System.Drawing.Point(80, 35)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(530, 23)
        Me.NameTextBox.TabIndex = 3
        '
        'TypeTitleLabel
        '
        Me.TypeTitleLabel.AutoSize = True
        Me.TypeTitleLabel.Location = New System.Drawing.Point(12, 68)
        Me.TypeTitleLabel.Name = "TypeTitleLabel"
        Me.TypeTitleLabel.Size = New System.Drawing.Size(34, 15)
        Me.TypeTitleLabel.TabIndex = 4
        Me.TypeTitleLabel.Text = "Type:"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.Location = New System.Drawing.Point(80, 65)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(200, 23)
        Me.TypeComboBox.TabIndex = 5
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(616, 65)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(697, 65)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Cancel"
        '
        'frmSaveAsExplorer
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(784, 481)
        Me.Controls.Add(Me.SaveAsEvvezoBrowser)
        Me.Controls.Add(Me.BottomPanel)
        Me.Name = "frmSaveAsExplorer"
        Me.Text = "Save As"
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SaveAsEvvezoBrowser As EvvezoBrowser
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents FolderTitleLabel As Label
    Friend WithEvents FullPathLabel As Label
    Friend WithEvents NameTitleLabel As Label
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents TypeTitleLabel As Label
    Friend WithEvents TypeComboBox As ComboBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
