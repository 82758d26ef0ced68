<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditNetworkForm
    Inherits FUTURE.EditRunEntityForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NetworkNameTextBox = New System.Windows.Forms.TextBox()
        Me.NetworkTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.BoundaryPressureTextBox = New System.Windows.Forms.TextBox()
        Me.PressureUnitsLabel = New System.Windows.Forms.Label()
        Me.LineDisplayComboBox = New System.Windows.Forms.ComboBox()
        Me.RemarksTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 15)
        Me.Label1.Text = "Network Name"
        Me.Label2.Location = New System.Drawing.Point(12, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 15)
        Me.Label2.Text = "Network Type"
        Me.Label3.Location = New System.Drawing.Point(12, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 15)
        Me.Label3.Text = "Boundary Pressure"
        Me.Label4.Location = New System.Drawing.Point(12, 145)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 15)
        Me.Label4.Text = "Map Lines"
        Me.Label5.Location = New System.Drawing.Point(12, 174)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 15)
        Me.Label5.Text = "Remarks"
        Me.NetworkNameTextBox.Location = New System.Drawing.Point(140, 55)
        Me.NetworkNameTextBox.Name = "NetworkNameTextBox"
        Me.NetworkNameTextBox.Size = New System.Drawing.Size(200, 23)
        Me.NetworkNameTextBox.TabIndex = 0
        Me.NetworkTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NetworkTypeComboBox.Items.AddRange(New Object() {"Production", "Water Injection", "Gas Injection"})
        Me.NetworkTypeComboBox.Location = New System.Drawing.Point(140, 84)
        Me.NetworkTypeComboBox.Name = "NetworkTypeComboBox"
        Me.NetworkTypeComboBox.Size = New System.Drawing.Size(200, 23)
        Me.NetworkTypeComboBox.TabIndex = 1
        Me.BoundaryPressureTextBox.Location = New System.Drawing.Point(140, 113)
        Me.BoundaryPressureTextBox.Name = "BoundaryPressureTextBox"
        Me.BoundaryPressureTextBox.Size = New System.Drawing.Size(100, 23)
        Me.BoundaryPressureTextBox.TabIndex = 2
        Me.PressureUnitsLabel.AutoSize = True
        Me.PressureUnitsLabel.Location = New System.Drawing.Point(246, 116)
        Me.PressureUnitsLabel.Name = "PressureUnitsLabel"
        Me.LineDisplayComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LineDisplayComboBox.Items.AddRange(New Object() {"Straight", "Squared"})
        Me.LineDisplayComboBox.Location = New System.Drawing.Point(140, 142)
        Me.LineDisplayComboBox.Name = "LineDisplayComboBox"
        Me.LineDisplayComboBox.Size = New System.Drawing.Size(200, 23)
        Me.LineDisplayComboBox.TabIndex = 3
        Me.RemarksTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemarksTextBox.Location = New System.Drawing.Point(140, 171)
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(440, 110)
        Me.RemarksTextBox.TabIndex = 4
        Me.ClientSize = New System.Drawing.Size(595, 340)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NetworkNameTextBox)
        Me.Controls.Add(Me.NetworkTypeComboBox)
        Me.Controls.Add(Me.BoundaryPressureTextBox)
        Me.Controls.Add(Me.PressureUnitsLabel)
        Me.Controls.Add(Me.LineDisplayComboBox)
        Me.Controls.Add(Me.RemarksTextBox)
        Me.Name = "EditNetworkForm"
        Me.Text = "EditNetworkForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents NetworkNameTextBox As TextBox
    Friend WithEvents NetworkTypeComboBox As ComboBox
    Friend WithEvents BoundaryPressureTextBox As TextBox
    Friend WithEvents PressureUnitsLabel As Label
    Friend WithEvents LineDisplayComboBox As ComboBox
    Friend WithEvents RemarksTextBox As TextBox
End Class
