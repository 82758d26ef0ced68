' TEMPORARY (testsuite helper): orders the test collections by TS_ORDER to check order independence.
Imports Xunit.Abstractions
<Assembly: TestCollectionOrderer("FUTURE.Tests.EnvOrderer", "FUTURE.Tests")>
Public Class EnvOrderer
    Implements ITestCollectionOrderer
    Public Function OrderTestCollections(c As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() IO.File.AppendAllText("/tmp/ts/exit.txt", Now.ToString("HH:mm:ss.fff") & " " & Threading.Thread.CurrentThread.Name & vbLf & Environment.StackTrace & vbLf)
        AddHandler AppDomain.CurrentDomain.FirstChanceException, Sub(s, e) IO.File.AppendAllText("/tmp/ts/fce.txt", Now.ToString("HH:mm:ss.fff") & " [" & Threading.Thread.CurrentThread.ManagedThreadId & " " & Threading.Thread.CurrentThread.Name & "] " & e.Exception.GetType.Name & ": " & e.Exception.Message & vbLf & e.Exception.StackTrace & vbLf)
        If Environment.GetEnvironmentVariable("TS_SHARED") IsNot Nothing Then Devart.Data.SQLite.SQLiteConnection.EnableSharedCache()
        Dim order = Environment.GetEnvironmentVariable("TS_ORDER")
        If order Is Nothing Then Return c
        Dim names = order.Split(","c).ToList
        Return c.OrderBy(Function(x) names.FindIndex(Function(n) x.DisplayName.EndsWith(n))).ToList
    End Function
End Class
