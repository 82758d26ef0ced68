''' <summary>
''' Base for tool windows, which unlike dialogs keep their minimize button and taskbar entry.
''' </summary>
Public Class FutureBaseNonModalForm

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after the designer code so these settings take precedence.
        Initialize()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Initialize()

        FormTools.ApplyOSFont(Me)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.AutoScaleDimensions = New SizeF(96, 96)
        Me.AutoScroll = True
        ' Without a main form, the application icon is used and the default start position stays.
        If fMainForm Is Nothing Then
            Me.Icon = My.Resources.Evvezo_Future
        Else
            Me.Icon = fMainForm.Icon
            Me.StartPosition = FormStartPosition.CenterParent
        End If

    End Sub

End Class
