<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadProductionTableFromDatabase
    Inherits FUTURE.LoadProductionTable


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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadProductionTableFromDatabase))
        Me.SourceDBGroupBox = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelSourceDB = New System.Windows.Forms.Label()
        Me.SourceDBBrowseButton = New System.Windows.Forms.Button()
        Me.SourceDBTextBox = New System.Windows.Forms.TextBox()
        Me.SourceDBQueryTextBox = New System.Windows.Forms.TextBox()
        Me.LabelDBTable = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sourceUnitsFrame.SuspendLayout
        Me.TypeOfDataFrame.SuspendLayout
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SourceDBGroupBox.SuspendLayout
        Me.TableLayoutPanel2.SuspendLayout
        Me.SuspendLayout
        '
        'sourceUnitsFrame
        '
        Me.sourceUnitsFrame.Location = New System.Drawing.Point(0, 269)
        Me.sourceUnitsFrame.Size = New System.Drawing.Size(581, 47)
        '
        'TypeOfDataFrame
        '
        Me.TypeOfDataFrame.Location = New System.Drawing.Point(0, 222)
        Me.TypeOfDataFrame.Size = New System.Drawing.Size(581, 47)
        '
        'SourceDBGroupBox
        '
        Me.SourceDBGroupBox.Controls.Add(Me.TableLayoutPanel2)
        Me.SourceDBGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceDBGroupBox.Location = New System.Drawing.Point(0, 105)
        Me.SourceDBGroupBox.Name = "SourceDBGroupBox"
        Me.SourceDBGroupBox.Size = New System.Drawing.Size(581, 112)
        Me.SourceDBGroupBox.TabIndex = 0
        Me.SourceDBGroupBox.TabStop = false
        Me.SourceDBGroupBox.Text = "Production Database"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelSourceDB, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SourceDBBrowseButton, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SourceDBTextBox, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SourceDBQueryTextBox, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelDBTable, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 18)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(575, 91)
        Me.TableLayoutPanel2.TabIndex = 7
        '
        'LabelSourceDB
        '
        Me.LabelSourceDB.AutoSize = true
        Me.LabelSourceDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSourceDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelSourceDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelSourceDB.Location = New System.Drawing.Point(3, 0)
        Me.LabelSourceDB.Name = "LabelSourceDB"
        Me.LabelSourceDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelSourceDB.Size = New System.Drawing.Size(211, 26)
        Me.LabelSourceDB.TabIndex = 2
        Me.LabelSourceDB.Text = "Address of database "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"from which the data will be ta"& _ 
    "ken"
        '
        'SourceDBBrowseButton
        '
        Me.SourceDBBrowseButton.AutoSize = true
        Me.SourceDBBrowseButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceDBBrowseButton.Location = New System.Drawing.Point(508, 3)
        Me.SourceDBBrowseButton.Name = "SourceDBBrowseButton"
        Me.SourceDBBrowseButton.Size = New System.Drawing.Size(64, 23)
        Me.SourceDBBrowseButton.TabIndex = 4
        Me.SourceDBBrowseButton.Text = "Browse..."
        Me.SourceDBBrowseButton.UseVisualStyleBackColor = true
        '
        'SourceDBTextBox
        '
        Me.SourceDBTextBox.AcceptsReturn = true
        Me.SourceDBTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourceDBTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SourceDBTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceDBTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SourceDBTextBox.Location = New System.Drawing.Point(220, 3)
        Me.SourceDBTextBox.MaxLength = 0
        Me.SourceDBTextBox.Name = "SourceDBTextBox"
        Me.SourceDBTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceDBTextBox.Size = New System.Drawing.Size(282, 22)
        Me.SourceDBTextBox.TabIndex = 3
        '
        'SourceDBQueryTextBox
        '
        Me.SourceDBQueryTextBox.AcceptsReturn = true
        Me.SourceDBQueryTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourceDBQueryTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SourceDBQueryTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceDBQueryTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SourceDBQueryTextBox.Location = New System.Drawing.Point(220, 48)
        Me.SourceDBQueryTextBox.MaxLength = 0
        Me.SourceDBQueryTextBox.Name = "SourceDBQueryTextBox"
        Me.SourceDBQueryTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceDBQueryTextBox.Size = New System.Drawing.Size(282, 22)
        Me.SourceDBQueryTextBox.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.SourceDBQueryTextBox, "Do NOT include headers. Named ranges and sheet names ")
        '
        'LabelDBTable
        '
        Me.LabelDBTable.AutoSize = true
        Me.LabelDBTable.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelDBTable.Location = New System.Drawing.Point(3, 45)
        Me.LabelDBTable.Name = "LabelDBTable"
        Me.LabelDBTable.Size = New System.Drawing.Size(211, 26)
        Me.LabelDBTable.TabIndex = 5
        Me.LabelDBTable.Text = "Name of query/view or table containing"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"the production and injectio"& _ 
    "n data"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(581, 105)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'LoadProductionTableFromDatabase
        '
        Me.AutoScroll = true
        Me.Controls.Add(Me.SourceDBGroupBox)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(630, 700)
        Me.Name = "LoadProductionTableFromDatabase"
        Me.ShowInTaskbar = false
        Me.Text = "Load Production Table From Database"
        Me.sourceUnitsFrame.ResumeLayout(false)
        Me.sourceUnitsFrame.PerformLayout
        Me.TypeOfDataFrame.ResumeLayout(false)
        Me.TypeOfDataFrame.PerformLayout
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SourceDBGroupBox.ResumeLayout(false)
        Me.TableLayoutPanel2.ResumeLayout(false)
        Me.TableLayoutPanel2.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents SourceDBGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents LabelSourceDB As System.Windows.Forms.Label
    Public WithEvents SourceDBTextBox As System.Windows.Forms.TextBox
    Public WithEvents SourceDBBrowseButton As System.Windows.Forms.Button
    Public WithEvents LabelDBTable As System.Windows.Forms.Label
    Public WithEvents SourceDBQueryTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class
