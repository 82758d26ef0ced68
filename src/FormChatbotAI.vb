''' <summary>
''' FUTURES assistant window: each question is posted to the AI assistant service (address, key
''' and model from the user settings, see Tools/Options) through the shared AssistantClient, on a
''' conversation thread kept while the window is open, and the answer is added to the transcript.
''' </summary>
Public Class FormChatbotAI

    Private m_AssistantId As String
    Private m_ThreadId As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Shared Function GetClient() As OpenAI.Assistants.AssistantClient
        If m_sharedOpenAIClient Is Nothing Then
            If String.IsNullOrWhiteSpace(MyFutureUserSettings.AIServiceAddress) OrElse String.IsNullOrWhiteSpace(MyFutureUserSettings.AIServiceKey) Then
                Throw New ApplicationException("The address and key of the AI service are not set. Enter them in Tools/Options.")
            End If
            m_sharedOpenAIClient = New OpenAI.Assistants.AssistantClient(New System.ClientModel.ApiKeyCredential(MyFutureUserSettings.AIServiceKey),
                                                                         New OpenAI.OpenAIClientOptions With {.Endpoint = New Uri(MyFutureUserSettings.AIServiceAddress)})
        End If
        Return m_sharedOpenAIClient
    End Function

    ''' <summary>
    ''' Posts the question on the window's thread (creating the assistant and thread on first use),
    ''' runs the assistant, waits for the run to end and returns the newest reply.
    ''' </summary>
    Private Function Ask(ByVal Question As String) As String
        Dim Client As OpenAI.Assistants.AssistantClient = GetClient()
        If m_AssistantId Is Nothing Then
            m_AssistantId = Client.CreateAssistant(MyFutureUserSettings.AIModel, New OpenAI.Assistants.AssistantCreationOptions With {
                .Name = "FUTURES assistant",
                .Instructions = "You help users of Evvezo FUTURES, a program for forecasting oil and gas production from wells, reservoirs and networks."}).Value.Id
        End If
        If m_ThreadId Is Nothing Then m_ThreadId = Client.CreateThread().Value.Id
        Client.CreateMessage(m_ThreadId, OpenAI.Assistants.MessageRole.User, {OpenAI.Assistants.MessageContent.FromText(Question)})
        Dim Run As OpenAI.Assistants.ThreadRun = Client.CreateRun(m_ThreadId, m_AssistantId).Value
        Do Until Run.Status.IsTerminal
            Threading.Thread.Sleep(500)
            Run = Client.GetRun(m_ThreadId, Run.Id).Value
        Loop
        If Run.Status <> OpenAI.Assistants.RunStatus.Completed Then Throw New ApplicationException("The AI service ended the request with status '" & Run.Status.ToString & "'.")
        Dim Reply As OpenAI.Assistants.ThreadMessage = Client.GetMessages(m_ThreadId, New OpenAI.Assistants.MessageCollectionOptions With {.Order = OpenAI.Assistants.MessageCollectionOrder.Descending}).
            First(Function(x) x.Role = OpenAI.Assistants.MessageRole.Assistant)
        Return String.Concat(From Content In Reply.Content Select Content.Text)
    End Function

    Private Async Sub SendButton_Click(sender As Object, e As EventArgs) Handles SendButton.Click
        Dim Question As String = Trim(QuestionTextBox.Text)
        If Question = "" Then Exit Sub
        SendButton.Enabled = False
        TranscriptTextBox.AppendText("You: " & Question & Environment.NewLine)
        QuestionTextBox.Clear()
        Try
            Dim Answer As String = Await Task.Run(Function() Ask(Question))
            TranscriptTextBox.AppendText("FUTURES assistant: " & Answer & Environment.NewLine & Environment.NewLine)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SendButton.Enabled = True
        End Try
    End Sub

End Class
