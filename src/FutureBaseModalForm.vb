''' <summary>
''' Base for dialogs: no minimize button and no taskbar entry.
''' </summary>
Public Class FutureBaseModalForm

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after the designer code, so these settings override whatever the designer set.
        Initialize()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Initialize()

        FormTools.ApplyOSFont(Me)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.AutoScaleDimensions = New SizeF(96, 96)
        Me.AutoScroll = True
        Me.MinimizeBox = False

        Me.ShowInTaskbar = False
        ' Without a main form there is no parent to centre on, so only the application icon is
        ' set.
        If fMainForm Is Nothing Then
            Me.Icon = My.Resources.Evvezo_Future
        Else
            Me.Icon = fMainForm.Icon
            Me.StartPosition = FormStartPosition.CenterParent
        End If

    End Sub

End Class
