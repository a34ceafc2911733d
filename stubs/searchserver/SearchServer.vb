' Stand-in for the search service, which cannot be had here, and for the apartment sites that
' it finds. It serves the files of a folder on 127.0.0.1, and answers /search?q=words with a
' page of absolute links to the folder's pages whose text holds every word.
' Usage: searchserver.exe PORT FOLDER
Imports System.Text.RegularExpressions
Imports System.Threading

Public Module SearchServer
    Sub Main(ByVal args() As String)
        Dim server As New SiteServer(CInt(args(0)), args(1))
        Console.WriteLine("Serving {0} on http://127.0.0.1:{1}/", args(1), args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

Public Class SiteServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _folder As String
    Private ReadOnly _root As String

    Public Sub New(ByVal port As Integer, ByVal folder As String)
        _folder = Path.GetFullPath(folder)
        _root = String.Format("http://127.0.0.1:{0}/", port)
        _listener.Prefixes.Add(_root)
        _listener.Start()
        Dim loopThread As New Thread(AddressOf Listen) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Private Sub Listen()
        Try
            Do
                Dim context As HttpListenerContext = _listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub(state) Answer(context))
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim body() As Byte
        Dim relative As String = Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c)
        Dim file As String = Path.Combine(_folder, relative)
        If relative = "search" Then
            Dim words() As String = If(context.Request.QueryString("q"), "").ToLower.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim links = From page In Directory.GetFiles(_folder, "*.html", SearchOption.AllDirectories).OrderBy(Function(f) f)
                        Let text = Regex.Replace(IO.File.ReadAllText(page), "<[^>]*>", " ").ToLower
                        Where words.Length > 0 AndAlso words.All(Function(word) text.Contains(word))
                        Select String.Format("<p><a href=""{0}{1}"">{1}</a></p>", _root, page.Substring(_folder.Length + 1).Replace("\", "/"))
            body = Text.Encoding.UTF8.GetBytes(String.Format("<html><body>{0}</body></html>", String.Concat(links)))
            context.Response.ContentType = "text/html"
        ElseIf IO.File.Exists(file) Then
            body = IO.File.ReadAllBytes(file)
            context.Response.ContentType = If(file.EndsWith(".html"), "text/html", "image/" & Path.GetExtension(file).TrimStart("."c))
        Else
            body = Text.Encoding.UTF8.GetBytes("not found")
            context.Response.StatusCode = 404
        End If
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
