<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DebugTestForm
    Inherits System.Windows.Forms.Form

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
        ForecastProfilesSelection1 = New EvvezoForecastProfilesSelection()
        Button1 = New Button()
        SuspendLayout()
        ' 
        ' ForecastProfilesSelection1
        ' 
        ForecastProfilesSelection1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ForecastProfilesSelection1.Location = New Point(51, 36)
        ForecastProfilesSelection1.Name = "ForecastProfilesSelection1"
        ForecastProfilesSelection1.ParentDBRun = Nothing
        ForecastProfilesSelection1.Size = New Size(328, 177)
        ForecastProfilesSelection1.TabIndex = 1
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(551, 79)
        Button1.Name = "Button1"
        Button1.Size = New Size(136, 93)
        Button1.TabIndex = 2
        Button1.Text = "Button1"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(800, 450)
        Controls.Add(Button1)
        Controls.Add(ForecastProfilesSelection1)
        Name = "Form1"
        Text = "Form1"
        ResumeLayout(False)
    End Sub

    Friend WithEvents ForecastProfilesSelection1 As EvvezoForecastProfilesSelection
    Friend WithEvents Button1 As Button
End Class
