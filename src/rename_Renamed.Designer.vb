<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class rename_Renamed
    Inherits FutureBaseModalForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New Label()
        Me.Label2 = New Label()
        Me.newNameBox = New TextBox()
        Me.ReplaceOption = New RadioButton()
        Me.RenameOption = New RadioButton()
        Me.SuspendLayout()
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.newNameBox)
        Me.Controls.Add(Me.ReplaceOption)
        Me.Controls.Add(Me.RenameOption)
        Me.Name = "rename_Renamed"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents newNameBox As TextBox
    Friend WithEvents ReplaceOption As RadioButton
    Friend WithEvents RenameOption As RadioButton
End Class
