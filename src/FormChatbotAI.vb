Public Class FormChatbotAI

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
