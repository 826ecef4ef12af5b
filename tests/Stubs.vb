Imports System.Net.Sockets

''' <summary>Finds the checkout and starts the stand-ins of stubs/ for a test.</summary>
Public Module Stubs
    Public ReadOnly Property Root As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            While Not Directory.Exists(Path.Combine(dir, "stubs"))
                dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
            End While
            Return dir
        End Get
    End Property

    Public Function FreePort() As Integer
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Runs a stub's exe under mono; waits until it listens on port when one is given.</summary>
    Public Function Start(ByVal stub As String, ByVal args As String, Optional ByVal port As Integer = 0) As Process
        Dim exe As String = Path.Combine(Root, "stubs", stub, "bin", "Debug", stub & ".exe")
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & args) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            If port = 0 Then Exit For
            Try
                Using c As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return p
    End Function

    ''' <summary>Pumps the window messages (where the program's callbacks run) until done, or ms pass.</summary>
    Public Function Until(ByVal done As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not done() And sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function
End Module
