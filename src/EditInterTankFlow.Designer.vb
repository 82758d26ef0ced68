<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditInterTankFlow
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
        Me.FlowNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SourceReservoirComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.EndReservoirComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.StartPointComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PressureDropTextBox = New System.Windows.Forms.TextBox()
        Me.PressureUnitsLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OilIndexTextBox = New System.Windows.Forms.TextBox()
        Me.OilUnitsLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GasIndexTextBox = New System.Windows.Forms.TextBox()
        Me.GasUnitsLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.WaterIndexTextBox = New System.Windows.Forms.TextBox()
        Me.WaterUnitsLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RemarksTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.Text = "Flow Name"
        Me.FlowNameTextBox.Location = New System.Drawing.Point(160, 55)
        Me.FlowNameTextBox.Name = "FlowNameTextBox"
        Me.FlowNameTextBox.Size = New System.Drawing.Size(200, 23)
        Me.FlowNameTextBox.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.Text = "Source Reservoir"
        Me.SourceReservoirComboBox.Location = New System.Drawing.Point(160, 84)
        Me.SourceReservoirComboBox.Name = "SourceReservoirComboBox"
        Me.SourceReservoirComboBox.Size = New System.Drawing.Size(200, 23)
        Me.SourceReservoirComboBox.TabIndex = 1
        Me.SourceReservoirComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label3.Location = New System.Drawing.Point(12, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.Text = "End Reservoir"
        Me.EndReservoirComboBox.Location = New System.Drawing.Point(160, 113)
        Me.EndReservoirComboBox.Name = "EndReservoirComboBox"
        Me.EndReservoirComboBox.Size = New System.Drawing.Size(200, 23)
        Me.EndReservoirComboBox.TabIndex = 2
        Me.EndReservoirComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label4.Location = New System.Drawing.Point(12, 145)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.Text = "Calculation Start"
        Me.StartPointComboBox.Location = New System.Drawing.Point(160, 142)
        Me.StartPointComboBox.Name = "StartPointComboBox"
        Me.StartPointComboBox.Size = New System.Drawing.Size(200, 23)
        Me.StartPointComboBox.TabIndex = 3
        Me.StartPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartPointComboBox.Items.AddRange(New Object() {"From Initial Equilibrium", "From Prediction Start"})
        Me.Label5.Location = New System.Drawing.Point(12, 174)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 15)
        Me.Label5.Text = "Hydrostatic Pressure Drop"
        Me.PressureDropTextBox.Location = New System.Drawing.Point(160, 171)
        Me.PressureDropTextBox.Name = "PressureDropTextBox"
        Me.PressureDropTextBox.Size = New System.Drawing.Size(100, 23)
        Me.PressureDropTextBox.TabIndex = 4
        Me.PressureUnitsLabel.Location = New System.Drawing.Point(266, 174)
        Me.PressureUnitsLabel.Name = "PressureUnitsLabel"
        Me.PressureUnitsLabel.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 203)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 15)
        Me.Label6.Text = "Oil Flow Index"
        Me.OilIndexTextBox.Location = New System.Drawing.Point(160, 200)
        Me.OilIndexTextBox.Name = "OilIndexTextBox"
        Me.OilIndexTextBox.Size = New System.Drawing.Size(100, 23)
        Me.OilIndexTextBox.TabIndex = 5
        Me.OilUnitsLabel.Location = New System.Drawing.Point(266, 203)
        Me.OilUnitsLabel.Name = "OilUnitsLabel"
        Me.OilUnitsLabel.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 232)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 15)
        Me.Label7.Text = "Gas Flow Index"
        Me.GasIndexTextBox.Location = New System.Drawing.Point(160, 229)
        Me.GasIndexTextBox.Name = "GasIndexTextBox"
        Me.GasIndexTextBox.Size = New System.Drawing.Size(100, 23)
        Me.GasIndexTextBox.TabIndex = 6
        Me.GasUnitsLabel.Location = New System.Drawing.Point(266, 232)
        Me.GasUnitsLabel.Name = "GasUnitsLabel"
        Me.GasUnitsLabel.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 261)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 15)
        Me.Label8.Text = "Water Flow Index"
        Me.WaterIndexTextBox.Location = New System.Drawing.Point(160, 258)
        Me.WaterIndexTextBox.Name = "WaterIndexTextBox"
        Me.WaterIndexTextBox.Size = New System.Drawing.Size(100, 23)
        Me.WaterIndexTextBox.TabIndex = 7
        Me.WaterUnitsLabel.Location = New System.Drawing.Point(266, 261)
        Me.WaterUnitsLabel.Name = "WaterUnitsLabel"
        Me.WaterUnitsLabel.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 290)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(145, 15)
        Me.Label9.Text = "Remarks"
        Me.RemarksTextBox.Location = New System.Drawing.Point(160, 287)
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(420, 110)
        Me.RemarksTextBox.TabIndex = 8
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ClientSize = New System.Drawing.Size(595, 450)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FlowNameTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SourceReservoirComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.EndReservoirComboBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.StartPointComboBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PressureDropTextBox)
        Me.Controls.Add(Me.PressureUnitsLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.OilIndexTextBox)
        Me.Controls.Add(Me.OilUnitsLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GasIndexTextBox)
        Me.Controls.Add(Me.GasUnitsLabel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.WaterIndexTextBox)
        Me.Controls.Add(Me.WaterUnitsLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.RemarksTextBox)
        Me.Name = "EditInterTankFlow"
        Me.Text = "EditInterTankFlow"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents FlowNameTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents SourceReservoirComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents EndReservoirComboBox As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents StartPointComboBox As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents PressureDropTextBox As TextBox
    Friend WithEvents PressureUnitsLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents OilIndexTextBox As TextBox
    Friend WithEvents OilUnitsLabel As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents GasIndexTextBox As TextBox
    Friend WithEvents GasUnitsLabel As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents WaterIndexTextBox As TextBox
    Friend WithEvents WaterUnitsLabel As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents RemarksTextBox As TextBox
End Class
