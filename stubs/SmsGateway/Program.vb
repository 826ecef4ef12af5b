' Stand-in for the SMS gateway that the cabin-catching tasks (Catchcabin.sendsms) send their notice
' to: an HTTP server on loopback answering GET /HttpPostSendSms1.aspx?userid=&pwd=&mobiles=&msgcontent=
' by appending the message to the record file (a line: time, user, numbers, text) and answering
' <ErrorNumber>100</ErrorNumber>; a request without numbers or text is not sent and gets another number.
'   SmsGateway.exe <port> [record file, else sms.log in the current folder]
Imports System.Net
Imports System.Web

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 5169)
        Dim record As String = Path.GetFullPath(If(args.Length > 1, args(1), "sms.log"))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("SmsGateway on 127.0.0.1:{0} recording to {1}", port, record)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim answer As Byte() = Encoding.UTF8.GetBytes(Send(context.Request, record))
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.OutputStream.Write(answer, 0, answer.Length)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        End While
    End Sub

    Private Function Send(ByVal request As HttpListenerRequest, ByVal record As String) As String
        If Not request.Url.AbsolutePath.EndsWith("/HttpPostSendSms1.aspx", StringComparison.OrdinalIgnoreCase) Then Return Result(404)
        Dim query As Specialized.NameValueCollection = HttpUtility.ParseQueryString(request.Url.Query, Encoding.UTF8)
        Dim mobiles As String = If(query("mobiles"), "")
        Dim text As String = If(query("msgcontent"), "")
        If mobiles = "" Then Return Result(101)
        If text = "" Then Return Result(102)
        File.AppendAllText(record, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & query("userid") & vbTab & mobiles & vbTab & text & vbLf, Encoding.UTF8)
        Return Result(100)
    End Function

    Private Function Result(ByVal number As Integer) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><Result><ErrorNumber>" & number & "</ErrorNumber></Result>"
    End Function
End Module
