' Stand-in for the reservation host that RalleRex's terminal connects to (a profile's SERVER_IP and
' PORT): signs users in, answers availability (AV), makes bookings (SS/SD, NM, CT/OSI, TK, SSR, @I),
' shows them (RT) and changes them (RT, then XE, SD... @I), shows tickets (DETR), pages (PN/PB), and
' takes receipt statements and tunnelled web requests, from the data file it reads (data.txt). Listens
' on 127.0.0.1 only: a plain port and a TLS port (for SECURITY 1; the certificate host.pfx is made with
' openssl beside the exe when missing).
'   EtermHost.exe <port> <TLS port> [data file]
' Framing: see Session.vb.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 9200)
        Dim tlsport As Integer = If(args.Length > 1, CInt(args(1)), 9201)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        HostData.Load(If(args.Length > 2, args(2), Path.Combine(here, "data.txt")))
        Dim cert As X509Certificate2 = Certificate(Path.Combine(here, "host.pfx"))
        Dim plain As New TcpListener(IPAddress.Loopback, port)
        Dim tls As New TcpListener(IPAddress.Loopback, tlsport)
        plain.Start()
        tls.Start()
        Console.WriteLine("EtermHost on 127.0.0.1:{0}, TLS on 127.0.0.1:{1}", port, tlsport)
        Dim t As New Threading.Thread(Sub() Accept(tls, cert)) With {.IsBackground = True}
        t.Start()
        Accept(plain, Nothing)
    End Sub

    Private Sub Accept(ByVal listener As TcpListener, ByVal cert As X509Certificate2)
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(
                Sub()
                    Try
                        Dim address As String = CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString()
                        Dim stream As IO.Stream = client.GetStream()
                        If cert IsNot Nothing Then
                            Dim ssl As New SslStream(stream)
                            ssl.AuthenticateAsServer(cert)
                            stream = ssl
                        End If
                        Dim s As New Session(stream, address)
                        s.Run()
                    Catch ex As Exception
                        Console.Error.WriteLine(ex.Message)
                    Finally
                        client.Close()
                    End Try
                End Sub) With {.IsBackground = True}
            t.Start()
        End While
    End Sub

    Private Function Certificate(ByVal pfx As String) As X509Certificate2
        If Not IO.File.Exists(pfx) Then
            Dim made As String = pfx & "." & Process.GetCurrentProcess().Id
            Run("req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=127.0.0.1 -keyout """ & made & ".pem"" -out """ & made & ".pem""")
            Run("pkcs12 -export -in """ & made & ".pem"" -out """ & made & """ -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
            IO.File.Delete(made & ".pem")
            If IO.File.Exists(pfx) Then IO.File.Delete(made) Else IO.File.Move(made, pfx)
        End If
        Return New X509Certificate2(pfx, "")
    End Function

    Private Sub Run(ByVal args As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("openssl", args) With {.UseShellExecute = False, .RedirectStandardError = True})
        p.StandardError.ReadToEnd()
        p.WaitForExit()
    End Sub
End Module
