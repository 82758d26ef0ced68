' Stand-in for the OpenAI Assistants service (the v1 REST interface the OpenAI package calls), which can't be
' reached here. It serves on 127.0.0.1 the calls FormChatbotAI makes: create an assistant, a thread and a
' message, start a run, read the run, list the thread's messages. No AI model stands behind it: each run's
' answer says so and repeats the question. Everything is kept in memory until the program stops.
' Start: mono AIService.exe [port]   (port 5199 if none); point the setting AIServiceAddress at
' http://127.0.0.1:<port>/v1 (any AIServiceKey is accepted).
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Module AIService

    Private ReadOnly Json As New JavaScriptSerializer()
    Private ReadOnly Assistants As New Dictionary(Of String, Dictionary(Of String, Object))
    Private ReadOnly Threads As New Dictionary(Of String, Dictionary(Of String, Object))
    ''' <summary>Messages of each thread, oldest first.</summary>
    Private ReadOnly Messages As New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
    Private ReadOnly Runs As New Dictionary(Of String, Dictionary(Of String, Object))

    Sub Main(args As String())
        Dim Port As Integer = If(args.Length > 0, CInt(args(0)), 5199)
        Dim Listener As New HttpListener()
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Console.WriteLine("AI service stand-in serving on http://127.0.0.1:" & Port & "/v1")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Request As HttpListenerRequest = Context.Request
            Try
                Dim Body As New Dictionary(Of String, Object)
                Using Reader As New StreamReader(Request.InputStream, Encoding.UTF8)
                    Dim Text As String = Reader.ReadToEnd()
                    If Text.Trim <> "" Then Body = Json.Deserialize(Of Dictionary(Of String, Object))(Text)
                End Using
                Dim Result As Object = Handle(Request.HttpMethod, Request.Url.AbsolutePath, Request.QueryString, Body)
                If Result Is Nothing Then
                    Reply(Context, 404, ErrorObject("Nothing at " & Request.HttpMethod & " " & Request.Url.AbsolutePath))
                Else
                    Reply(Context, 200, Result)
                End If
            Catch ex As Exception
                Reply(Context, 400, ErrorObject(ex.Message))
            End Try
        Loop
    End Sub

    ''' <summary>Answers one call; Nothing when the route or the object named in it doesn't exist.</summary>
    Private Function Handle(Method As String, Path As String, Query As Specialized.NameValueCollection, Body As Dictionary(Of String, Object)) As Object
        Dim Parts As List(Of String) = Path.Trim("/"c).Split("/"c).ToList
        If Parts(0) = "v1" Then Parts.RemoveAt(0)
        Dim Route As String = Method & " " & String.Join("/", Parts.Select(Function(p, i) If(i Mod 2 = 1, "*", p)))
        Dim ThreadId As String = If(Parts.Count > 1, Parts(1), Nothing)
        If Route = "POST assistants" Then
            ' Tools and metadata sent in the body are dropped, so every assistant is stored with
            ' empty ones, whereas the OpenAI service keeps those it is given.
            Dim Assistant As New Dictionary(Of String, Object) From {
                {"id", NewId("asst_")}, {"object", "assistant"}, {"created_at", UnixTime()}, {"name", Value(Body, "name")},
                {"description", Value(Body, "description")}, {"model", Value(Body, "model")},
                {"instructions", Value(Body, "instructions")}, {"tools", New Object() {}}, {"metadata", New Dictionary(Of String, Object)}}
            Assistants(Assistant("id")) = Assistant
            Return Assistant
        ElseIf Route = "POST threads" Then
            ' The request body is not read, so messages or metadata sent with a new thread are
            ' lost, unlike the OpenAI service, which adds them to the thread.
            Dim Thread As New Dictionary(Of String, Object) From {
                {"id", NewId("thread_")}, {"object", "thread"}, {"created_at", UnixTime()}, {"metadata", New Dictionary(Of String, Object)}}
            Threads(Thread("id")) = Thread
            Messages(Thread("id")) = New List(Of Dictionary(Of String, Object))
            Return Thread
        ElseIf Not Threads.ContainsKey(If(ThreadId, "")) Then
            Return Nothing
        ElseIf Route = "POST threads/*/messages" Then
            Return AddMessage(ThreadId, If(Value(Body, "role"), "user"), ContentText(Body("content")), Nothing, Nothing)
        ElseIf Route = "GET threads/*/messages" Then
            Return ListOf(Messages(ThreadId), Query)
        ElseIf Route = "POST threads/*/runs" Then
            Dim AssistantId As String = Value(Body, "assistant_id")
            If Not Assistants.ContainsKey(If(AssistantId, "")) Then Return Nothing
            Dim Assistant = Assistants(AssistantId)
            ' Tools and additional instructions sent with the run are ignored, and only model and
            ' instructions override the assistant's, whereas the OpenAI service applies all of
            ' them to the run.
            Dim Run As New Dictionary(Of String, Object) From {
                {"id", NewId("run_")}, {"object", "thread.run"}, {"created_at", UnixTime()}, {"thread_id", ThreadId},
                {"assistant_id", AssistantId}, {"status", "queued"}, {"last_error", Nothing}, {"started_at", Nothing},
                {"completed_at", Nothing}, {"model", If(Value(Body, "model"), Assistant("model"))},
                {"instructions", If(Value(Body, "instructions"), If(Assistant("instructions"), ""))},
                {"tools", New Object() {}}, {"metadata", New Dictionary(Of String, Object)}, {"parallel_tool_calls", True}}
            Runs(Run("id")) = Run
            Return Run
        ElseIf Route = "GET threads/*/runs/*" Then
            If Not Runs.ContainsKey(Parts(3)) OrElse Runs(Parts(3))("thread_id") <> ThreadId Then Return Nothing
            Dim Run = Runs(Parts(3))
            If Run("status") = "queued" Then
                ' The run is carried out when it is first looked at: the answer goes on the thread.
                Dim Question = Messages(ThreadId).LastOrDefault(Function(m) m("role") = "user")
                Dim Asked As String = If(Question Is Nothing, "(no question)", Question("content")(0)("text")("value"))
                AddMessage(ThreadId, "assistant", "This is a local stand-in for the AI service, not an AI model, so it has no answer. " &
                           "The question it was asked: " & Asked, Run("assistant_id"), Run("id"))
                Run("status") = "completed"
                Run("started_at") = UnixTime()
                Run("completed_at") = UnixTime()
            End If
            Return Run
        End If
        Return Nothing
    End Function

    Private Function AddMessage(ThreadId As String, Role As String, Text As String, AssistantId As String, RunId As String) As Dictionary(Of String, Object)
        Dim Content As New Dictionary(Of String, Object) From {
            {"type", "text"}, {"text", New Dictionary(Of String, Object) From {{"value", Text}, {"annotations", New Object() {}}}}}
        Dim Message As New Dictionary(Of String, Object) From {
            {"id", NewId("msg_")}, {"object", "thread.message"}, {"created_at", UnixTime()}, {"thread_id", ThreadId},
            {"status", "completed"}, {"completed_at", UnixTime()}, {"role", Role}, {"content", New Object() {Content}},
            {"assistant_id", AssistantId}, {"run_id", RunId}, {"attachments", New Object() {}}, {"metadata", New Dictionary(Of String, Object)}}
        Messages(ThreadId).Add(Message)
        Return Message
    End Function

    ''' <summary>The text of a message's content as sent: a plain string, or a list of parts of type "text".</summary>
    Private Function ContentText(Content As Object) As String
        If TypeOf Content Is String Then Return Content
        Return String.Concat(From Part As Dictionary(Of String, Object) In CType(Content, IEnumerable)
                             Where Value(Part, "type") = "text" Select If(TypeOf Part("text") Is String, Part("text"), Part("text")("value")))
    End Function

    ''' <summary>A page of a list, by the query's order (desc, the default, is newest first), after and limit.</summary>
    Private Function ListOf(Items As List(Of Dictionary(Of String, Object)), Query As Specialized.NameValueCollection) As Object
        ' Only order, after and limit are read. Before and run_id are ignored, and limit is used
        ' as given, where the OpenAI service also filters by those two and holds limit to 1
        ' through 100.
        Dim Ordered As List(Of Dictionary(Of String, Object)) = If(Query("order") = "asc", Items.ToList, Enumerable.Reverse(Items).ToList)
        If Query("after") IsNot Nothing Then Ordered = Ordered.SkipWhile(Function(m) m("id") <> Query("after")).Skip(1).ToList
        Dim Limit As Integer = If(Query("limit") Is Nothing, 20, CInt(Query("limit")))
        Dim Page = Ordered.Take(Limit).ToList
        Return New Dictionary(Of String, Object) From {
            {"object", "list"}, {"data", Page}, {"first_id", Page.FirstOrDefault?("id")},
            {"last_id", Page.LastOrDefault?("id")}, {"has_more", Ordered.Count > Limit}}
    End Function

    Private Function Value(Body As Dictionary(Of String, Object), Key As String) As Object
        Return If(Body.ContainsKey(Key), Body(Key), Nothing)
    End Function

    Private Function NewId(Prefix As String) As String
        Return Prefix & Guid.NewGuid.ToString("N").Substring(0, 24)
    End Function

    Private Function UnixTime() As Long
        Return DateTimeOffset.UtcNow.ToUnixTimeSeconds()
    End Function

    Private Function ErrorObject(Message As String) As Object
        Return New Dictionary(Of String, Object) From {
            {"error", New Dictionary(Of String, Object) From {{"message", Message}, {"type", "invalid_request_error"}, {"param", Nothing}, {"code", Nothing}}}}
    End Function

    Private Sub Reply(Context As HttpListenerContext, Status As Integer, Result As Object)
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Json.Serialize(Result))
        Context.Response.StatusCode = Status
        Context.Response.ContentType = "application/json"
        Context.Response.ContentLength64 = Bytes.Length
        Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Context.Response.Close()
    End Sub

End Module
