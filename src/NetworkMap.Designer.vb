<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class NetworkMap
    Inherits FUTURE.ModelViewControl

    'UserControl overrides dispose to clean up the component list.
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetworkMap))
        Me.m_MapGUI = New EntityMapGUI()
        Me.SuspendLayout()
        '
        'm_MapGUI
        '
        Me.m_MapGUI.ActivePrimaryEntityOnMap = Nothing
        Me.m_MapGUI.DisplayedMap = Nothing
        Me.m_MapGUI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_MapGUI.Location = New System.Drawing.Point(0, 0)
        Me.m_MapGUI.Name = "m_MapGUI"
        Me.m_MapGUI.Size = New System.Drawing.Size(800, 450)
        Me.m_MapGUI.TabIndex = 0
        '
        'newNetworkMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.m_MapGUI)
        Me.Name = "newNetworkMap"
        Me.Text = "newNetworkMap"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_MapGUI As EntityMapGUI

End Class
