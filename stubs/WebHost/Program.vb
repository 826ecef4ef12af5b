' Stand-in for the web servers the programs download from (the update server that holds the MSI
' and version.html, and the other plain pages): an HTTP server on loopback that serves the files
' of one folder by their names, whatever path the request puts before the name (so a folder that
' holds version.html answers .../any/path/version.html).
'   WebHost.exe <port> <folder>
Imports System.Net

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Dim folder As String = Path.GetFullPath(If(args.Length > 1, args(1), "."))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("WebHost on 127.0.0.1:{0} serving {1}", port, folder)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Serve(context, folder)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
            context.Response.Close()
        End While
    End Sub

    Private Sub Serve(ByVal context As HttpListenerContext, ByVal folder As String)
        Dim name As String = Path.GetFileName(Uri.UnescapeDataString(context.Request.Url.AbsolutePath))
        Dim file As String = Path.Combine(folder, name)
        If name = "" OrElse Not IO.File.Exists(file) Then
            context.Response.StatusCode = 404
            Return
        End If
        Dim data As Byte() = IO.File.ReadAllBytes(file)
        context.Response.ContentLength64 = data.Length
        context.Response.OutputStream.Write(data, 0, data.Length)
    End Sub
End Module
