<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelectWellForm
    Inherits SelectEntityForm

    ' Form overrides dispose to clean up the component list.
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

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.FilterGroupBox = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.currentNodeOption = New System.Windows.Forms.RadioButton()
        Me.listAllOption = New System.Windows.Forms.RadioButton()
        Me.currentReservoirOption = New System.Windows.Forms.RadioButton()
        Me.FilterGroupBox.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        Me.ParentControlsPanel.Location = New System.Drawing.Point(0, 103)
        Me.ParentControlsPanel.Size = New System.Drawing.Size(302, 279)
        Me.FilterGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterGroupBox.AutoSize = False ' Mono grows the auto-sized box over the list below it
        Me.FilterGroupBox.Controls.Add(Me.TableLayoutPanel2)
        Me.FilterGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.FilterGroupBox.Name = "FilterGroupBox"
        Me.FilterGroupBox.Size = New System.Drawing.Size(296, 100)
        Me.FilterGroupBox.TabIndex = 0
        Me.FilterGroupBox.TabStop = False
        Me.FilterGroupBox.Text = "Filter Wells"
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.currentNodeOption, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.listAllOption, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.currentReservoirOption, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(290, 78)
        Me.TableLayoutPanel2.TabIndex = 5
        Me.currentNodeOption.AutoEllipsis = True
        Me.currentNodeOption.Checked = True
        Me.currentNodeOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.currentNodeOption.Location = New System.Drawing.Point(3, 3)
        Me.currentNodeOption.Name = "currentNodeOption"
        Me.currentNodeOption.Size = New System.Drawing.Size(284, 20)
        Me.currentNodeOption.TabIndex = 0
        Me.currentNodeOption.TabStop = True
        Me.currentNodeOption.Text = "Current node"
        Me.listAllOption.AutoEllipsis = True
        Me.listAllOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listAllOption.Location = New System.Drawing.Point(3, 55)
        Me.listAllOption.Name = "listAllOption"
        Me.listAllOption.Size = New System.Drawing.Size(284, 20)
        Me.listAllOption.TabIndex = 2
        Me.listAllOption.Text = "List all"
        Me.currentReservoirOption.AutoEllipsis = True
        Me.currentReservoirOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.currentReservoirOption.Location = New System.Drawing.Point(3, 29)
        Me.currentReservoirOption.Name = "currentReservoirOption"
        Me.currentReservoirOption.Size = New System.Drawing.Size(284, 20)
        Me.currentReservoirOption.TabIndex = 1
        Me.currentReservoirOption.TabStop = True
        Me.currentReservoirOption.Text = "Current reservoir"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(302, 394)
        Me.Controls.Add(Me.FilterGroupBox)
        Me.Name = "SelectWellForm"
        Me.Text = "Select Wells To Edit"
        Me.Controls.SetChildIndex(Me.ParentControlsPanel, 0)
        Me.Controls.SetChildIndex(Me.FilterGroupBox, 0)
        Me.FilterGroupBox.ResumeLayout(False)
        Me.FilterGroupBox.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FilterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents listAllOption As System.Windows.Forms.RadioButton
    Friend WithEvents currentNodeOption As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents currentReservoirOption As RadioButton
End Class
