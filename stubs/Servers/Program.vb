' Stand-in servers: one small HTTP program on 127.0.0.1 that holds every outside server the
' product talks to and that can't be had here (HMRC's API and sign-in, the licence server, the
' usage-statistics server). Each stand-in is one file with a class implementing IStandIn; the
' program finds them all and hands each request to the first whose TryHandle takes it.
' Usage: mono Servers.exe [port]   (default 8790; the environment variable STANDIN_PORT also sets it)
Imports System.Reflection

Public Interface IStandIn
    ''' <summary>Answers the request and returns True when the path is this stand-in's.</summary>
    Function TryHandle(Ctx As HttpListenerContext) As Boolean
End Interface

Public Module Program
    Public Sub Main(Args As String())
        Dim Port As String = If(Args.Length > 0, Args(0), If(Environment.GetEnvironmentVariable("STANDIN_PORT"), "8790"))
        Dim StandIns As New List(Of IStandIn)
        For Each T As Type In Assembly.GetExecutingAssembly().GetTypes()
            If GetType(IStandIn).IsAssignableFrom(T) AndAlso Not T.IsInterface AndAlso Not T.IsAbstract Then
                StandIns.Add(CType(Activator.CreateInstance(T), IStandIn))
            End If
        Next
        Dim L As New HttpListener
        L.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        L.Start()
        Console.WriteLine("Stand-in servers listening on http://127.0.0.1:" & Port & "/ (" & StandIns.Count & " stand-ins)")
        Do
            Dim Ctx As HttpListenerContext = L.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(Ctx, StandIns))
        Loop
    End Sub

    Private Sub Serve(Ctx As HttpListenerContext, StandIns As List(Of IStandIn))
        Try
            Dim Taken As Boolean = False
            SyncLock StandIns
                For Each S As IStandIn In StandIns
                    If S.TryHandle(Ctx) Then Taken = True : Exit For
                Next
            End SyncLock
            If Not Taken Then Reply(Ctx, 404, "text/plain", "No stand-in serves " & Ctx.Request.Url.AbsolutePath)
        Catch ex As Exception
            Try
                Reply(Ctx, 500, "text/plain", ex.ToString())
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>Writes a whole answer and closes the response.</summary>
    Public Sub Reply(Ctx As HttpListenerContext, Status As Integer, ContentType As String, Body As String)
        Dim B As Byte() = Text.Encoding.UTF8.GetBytes(If(Body, ""))
        Ctx.Response.StatusCode = Status
        If Body IsNot Nothing Then Ctx.Response.ContentType = ContentType
        Ctx.Response.ContentLength64 = B.Length
        If B.Length > 0 Then Ctx.Response.OutputStream.Write(B, 0, B.Length)
        Ctx.Response.OutputStream.Close()
    End Sub

    ''' <summary>The request body as text.</summary>
    Public Function ReadBody(Ctx As HttpListenerContext) As String
        Using R As New IO.StreamReader(Ctx.Request.InputStream, Text.Encoding.UTF8)
            Return R.ReadToEnd()
        End Using
    End Function
End Module
