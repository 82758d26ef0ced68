Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' FormChatbotAI asks the AI service named in the settings (here the stand-in of stubs/AIService,
''' started on a free 127.0.0.1 port) and shows its answer in the transcript.
''' </summary>
<Collection("GUI")>
Public Class ChatbotTests

    <Fact>
    Public Sub AskingShowsTheServiceAnswer()
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
        Dim Service As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "AIService", "bin", "Debug", "net48", "AIService.exe"))
        Using Server As Process = Process.Start(New ProcessStartInfo("mono", """" & Service & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                Server.StandardOutput.ReadLine() ' it says so once it listens
                ChartMapTests.RunInProgram(
                    Sub(Folder)
                        MyFutureUserSettings.AIServiceAddress = "http://127.0.0.1:" & Port & "/v1"
                        MyFutureUserSettings.AIServiceKey = "any"
                        Using Chat As New FormChatbotAI
                            Chat.Show()
                            Chat.QuestionTextBox.Text = "What does a decline curve give?"
                            Chat.SendButton.PerformClick()
                            Dim Deadline As Date = Now.AddSeconds(30)
                            Do
                                Application.DoEvents()
                                Threading.Thread.Sleep(20)
                            Loop Until Chat.SendButton.Enabled OrElse Now > Deadline
                            Assert.Contains("FUTURES assistant: This is a local stand-in for the AI service, not an AI model, so it has no answer. " &
                                            "The question it was asked: What does a decline curve give?", Chat.TranscriptTextBox.Text)
                        End Using
                    End Sub)
            Finally
                Server.Kill()
            End Try
        End Using
    End Sub

End Class
