Imports System.IO
Imports FUTURE

''' <summary>
''' FormChatbotAI asks the AI service named in the settings (here the stand-in of stubs/AIService,
''' started on a free 127.0.0.1 port) and adds its answer to the transcript.
''' </summary>
<Collection("GUI")>
Public Class ChatbotTests

    <Fact>
    Public Sub AskingReturnsTheServiceAnswer()
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
        Dim Service As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "AIService", "bin", "Debug", "net48", "AIService.exe"))
        Using Server As Process = Process.Start(New ProcessStartInfo("mono", """" & Service & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                Server.StandardOutput.ReadLine() ' it says so once it listens
                RunInProgram(
                    Sub(Folder)
                        MyFutureUserSettings.AIServiceAddress = "http://127.0.0.1:" & Port & "/v1"
                        MyFutureUserSettings.AIServiceKey = "any"
                        ' Help > Chat Bot; the question typed, Ask, and the answer waited for (the window the
                        ' main form owns is met there as a dialog).
                        fMainForm.ChatBotToolStripButton.PerformClick()
                        Using Chat As FormChatbotAI = fMainForm.OwnedForms.OfType(Of FormChatbotAI).Single
                            TypeIn(Chat.QuestionTextBox, "What does a decline curve give?")
                            AsUser(Sub()
                                       Press(Chat, "Ask")
                                       ' Waited for no longer than the test's minute, so that a lost answer fails this test only.
                                       Dim Asked As Date = Date.Now
                                       Do Until Chat.SendButton.Enabled OrElse Date.Now > Asked.AddSeconds(50)
                                           Windows.Forms.Application.DoEvents()
                                       Loop
                                   End Sub, Sub(f) Assert.Same(Chat, f))
                            Assert.EndsWith("FUTURES assistant: This is a local stand-in for the AI service, not an AI model, so it has no answer. " &
                                            "The question it was asked: What does a decline curve give?" & Environment.NewLine & Environment.NewLine, Chat.TranscriptTextBox.Text)
                        End Using
                    End Sub)
            Finally
                Server.Kill()
            End Try
        End Using
    End Sub

End Class
