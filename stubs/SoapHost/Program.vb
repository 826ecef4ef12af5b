' Stand-in for the program's two web services, both answered over SOAP 1.1 on loopback:
' - the ETservice "itermAPI" WCF service (ETservice/*.vb): QueryLeftsms, ClientSendsms, GetPolicy,
'   Queryvip;
' - the ASMX fare service "Qservice" (garmetoapi/Reference.vb): GetAirWebprice.
'   SoapHost.exe <port> <data folder>
' The data folder holds (comma-separated lines; # starts a comment):
'   accounts.txt  SMS accounts: user,password,balance. Each send lowers the balance.
'   sent.txt      the messages it was asked to send (time, user, numbers, signature, count, text),
'                 tab-separated, one a line; appended to.
'   vip.txt       user names that Queryvip answers True for, one a line.
'   policy.txt    commission rates: carrier,cabin,base rate,add-on rate,flat amount (* = any).
'   fares.txt     airline site fares: flight,price,departure,arrival,cabin,time.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Xml.Linq

Module Program
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Tempuri As XNamespace = "http://tempuri.org/"
    ' The key MainWin.GarmetoWeb encrypts its fare query with (MyDES: DES-CBC, key = IV, hex).
    Private Const FareKey As String = "YOUR_KEY"
    Private data As String
    Private ReadOnly gate As New Object

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8733)
        data = Path.GetFullPath(If(args.Length > 1, args(1), "."))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("SoapHost on 127.0.0.1:{0} with data in {1}", port, data)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(AddressOf Serve, context)
        End While
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim context As HttpListenerContext = CType(state, HttpListenerContext)
        Dim status As Integer = 200
        Dim reply As XElement
        Try
            Dim request As XDocument
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                request = XDocument.Load(reader)
            End Using
            ' The operation is chosen by the name of the first element in the SOAP body, and the
            ' SOAPAction header is never read, whereas WCF and ASMX services by default route a
            ' call by its SOAPAction.
            Dim call1 As XElement = request.Root.Element(Soap + "Body").Elements().First()
            Dim op As String = call1.Name.LocalName
            Dim result As String
            SyncLock gate
                result = Answer(op, call1)
            End SyncLock
            Console.WriteLine("{0} -> {1}", op, result)
            reply = New XElement(Tempuri + (op & "Response"), New XElement(Tempuri + (op & "Result"), result))
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            status = 500
            ' The fault carries the exception's own message for every operation, whereas a WCF
            ' service by default replaces it with a generic internal-error text unless exception
            ' details are switched on.
            reply = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
        End Try
        Dim envelope As New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", reply)))
        Dim bytes As Byte() = New UTF8Encoding(False).GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        context.Response.StatusCode = status
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function Answer(ByVal op As String, ByVal c As XElement) As String
        Dim arg = Function(name As String) CStr(c.Element(Tempuri + name))
        Select Case op
            Case "QueryLeftsms"
                Dim account As String() = FindAccount(arg("username"), arg("password"))
                If account Is Nothing Then Return "短信用户名或密码不正确!"
                Return account(2)
            Case "ClientSendsms"
                Return Send(arg("username"), arg("password"), arg("tel"), arg("content"), arg("signname"), CInt(arg("smscount")))
            Case "Queryvip"
                Return ReadLines("vip.txt").Any(Function(l) l.Equals(arg("username"), StringComparison.OrdinalIgnoreCase)).ToString().ToLower()
            Case "GetPolicy"
                Return Policy(arg("airway"), arg("routetype"), arg("cabin"))
            Case "GetAirWebprice"
                Return Fares(Decrypt(CStr(c.Elements().First())))
        End Select
        Throw New NotSupportedException("operation " & op & " is not served")
    End Function

    Private Function ReadLines(ByVal name As String) As List(Of String)
        Dim file As String = Path.Combine(data, name)
        If Not IO.File.Exists(file) Then Return New List(Of String)
        Return IO.File.ReadAllLines(file).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToList()
    End Function

    Private Function FindAccount(ByVal user As String, ByVal pass As String) As String()
        For Each line As String In ReadLines("accounts.txt")
            Dim f As String() = line.Split(","c)
            If f(0) = user AndAlso f(1) = pass Then Return f
        Next
        Return Nothing
    End Function

    Private Function Send(ByVal user As String, ByVal pass As String, ByVal tel As String, ByVal content As String, ByVal sign As String, ByVal count As Integer) As String
        Dim account As String() = FindAccount(user, pass)
        If account Is Nothing Then Return "短信用户名或密码不正确!"
        Dim numbers As String() = tel.Split(","c).Select(Function(t) t.Trim()).ToArray()
        If numbers.Any(Function(t) t.Length < 11 OrElse Not t.All(AddressOf Char.IsDigit)) Then Return "手机号码有误!"
        If count <= 0 Then Return "短信条数有误!"
        If CInt(account(2)) < count Then Return "短信余额不足!"
        Dim lines As List(Of String) = IO.File.ReadAllLines(Path.Combine(data, "accounts.txt")).ToList()
        For i As Integer = 0 To lines.Count - 1
            Dim f As String() = lines(i).Trim().Split(","c)
            If f.Length >= 3 AndAlso f(0) = user AndAlso f(1) = pass Then lines(i) = user & "," & pass & "," & (CInt(f(2)) - count)
        Next
        IO.File.WriteAllLines(Path.Combine(data, "accounts.txt"), lines)
        IO.File.AppendAllText(Path.Combine(data, "sent.txt"), String.Join(vbTab, {Now.ToString("yyyy-MM-dd HH:mm:ss"), user, tel, sign, count.ToString(), content.Replace(vbCr, " ").Replace(vbLf, " ")}) & vbLf)
        Return "Send Success!"
    End Function

    ' "<carrier>#<base>/<carrier>#<add-on>#<flat>", as MainWin.showtooltip reads it. A round trip
    ' ("rt", cabins joined with "#") gives each leg's rate joined with "^".
    Private Function Policy(ByVal airway As String, ByVal routetype As String, ByVal cabins As String) As String
        Dim legs As String() = cabins.Split("#"c)
        Dim rates As New List(Of String())
        For Each cabin As String In legs
            Dim found As String() = Nothing
            For Each line As String In ReadLines("policy.txt")
                Dim f As String() = line.Split(","c)
                If (f(0) = "*" OrElse airway.StartsWith(f(0), StringComparison.OrdinalIgnoreCase)) AndAlso (f(1) = "*" OrElse f(1).Equals(cabin, StringComparison.OrdinalIgnoreCase)) Then
                    found = f
                    Exit For
                End If
            Next
            If found Is Nothing Then Return ""
            rates.Add(found)
        Next
        Dim join = Function(i As Integer) String.Join("^", rates.Select(Function(f) f(i)))
        If routetype <> "rt" OrElse legs.Length = 1 Then join = Function(i As Integer) rates(0)(i)
        Dim carrier As String = Left(airway, 2)
        Return carrier & "#" & join(2) & "/" & carrier & "#" & join(3) & "#" & join(4)
    End Function

    ' query: "<flight>|<from>|<to>|<yyyy-MM-dd>||OW|..."; answers every fare of the flight's
    ' airline on that route, records joined with ";": flight,price,from,to,cabin,date time.
    Private Function Fares(ByVal query As String) As String
        Dim q As String() = query.Split("|"c)
        Dim airline As String = Left(q(0), 2)
        Dim found As New List(Of String)
        For Each line As String In ReadLines("fares.txt")
            Dim f As String() = line.Split(","c)
            If f(0).StartsWith(airline, StringComparison.OrdinalIgnoreCase) AndAlso f(2) = q(1) AndAlso f(3) = q(2) Then
                found.Add(String.Join(",", {f(0), f(1), f(2), f(3), f(4), q(3) & " " & f(5)}))
            End If
        Next
        If found.Count = 0 Then Return "暂不支持!"
        Return String.Join(";", found)
    End Function

    Private Function Decrypt(ByVal hex As String) As String
        Dim bytes(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Dim key As Byte() = Encoding.ASCII.GetBytes(FareKey)
        Using des As New DESCryptoServiceProvider()
            Return Encoding.Default.GetString(des.CreateDecryptor(key, key).TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function
End Module
