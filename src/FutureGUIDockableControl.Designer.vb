<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FutureGUIDockableControl
    Inherits System.Windows.Forms.Form

    'Inherited Form Overrides "Dispose" to clean up the component list.
    ''' <summary>
    ''' If this form is a dock window, the parent dock will be informed of its closure. 
    ''' (technically - upon Dispose())
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            'Bring departure of self to the notice of the Dock that's containing us
            If disposing AndAlso m_parentDock IsNot Nothing Then
                m_parentDock.RemoveDockedControl(Me)
                m_parentDock = Nothing
            End If

            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'FutureGUIDockableControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 416)
        Me.Name = "FutureGUIDockableControl"
        Me.ResumeLayout(False)

    End Sub

End Class
