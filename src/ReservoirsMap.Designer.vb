<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class ReservoirsMap
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

    Friend WithEvents m_MapGUI As EntityMapGUI

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReservoirsMap))
        Me.m_MapGUI = New FUTURE.EntityMapGUI()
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
        'ReservoirsMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.m_MapGUI)
        Me.Name = "ReservoirsMap"
        Me.Text = "newReservoirsMap"
        Me.ResumeLayout(False)

    End Sub
End Class
