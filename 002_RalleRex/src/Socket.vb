Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' The connection of one profile to the reservation host. New connects in the background (TLS when
''' SECURITY is 1), signs in and then reads the host's frames; each reply goes where its command asked:
''' the screen (MainWin.Appendtxt), the web page (MainWin.webdata) or a receiver object. The connection
''' is kept in allsocket under the profile name.
''' Frames, both ways: 01 00, the frame's total length (two bytes, big-endian), the payload, 03.
''' Terminal payload: 00 00 00 01, pid, rid (the numbers the host gives at sign-in; 00 00 before),
''' a type byte, the data.
'''   to the host:   l  sign-in: user CR password CR counter (no password: sign-in by the address,
'''                     from BINDIP)
'''                  c  a command          s  a receipt statement     q  sign-off (no data)
'''                  p  a key: MainWin.refund's prepared frames
'''   from the host: o  signed in: the welcome     e  refused or ended: the reason (the host closes)
'''                  r  a reply
''' Web payload (WebInfo's prepared frames start it with 29h): answered by frames
''' 29 00 00 01 aa 2a, m (more follows) or r (last), the data.
''' Every frame sent is answered, in order. Text goes in the system code page (Encoding.Default, as the
''' program reads it); reply lines end with CR, a terminal reply with CR and the prompt byte 10h, shown
''' as TrgCode. On screen a reply starts on a new line and its lines end with CR LF.
''' </summary>
Public Class Socket
    Public Shared allsocket As New Hashtable
    Public _etermconn As Boolean
    Public _pid As String = "0"
    Public _rid As String = "0"
    Public _getlefttime As Integer

    Private _name, _ip, _port, _ispwd, _user, _pass, _bindip, _security As String
    Private _counter As Integer
    Private _mainwin As MainWin
    Private _client As System.Net.Sockets.Socket
    Private _stream As System.Net.Sockets.NetworkStream
    Private _ssl As opensslStream
    Private ReadOnly _ssllock As New Object
    Private ReadOnly _sendlock As New Object
    Private ReadOnly _waiting As New Queue(Of Object())      ' {command, where its reply goes}
    Private ReadOnly _received As New List(Of Byte)
    Private _closed As Boolean
    Private _cmdcount As Integer

    Public Sub New(ByVal name As String, ByVal ip As String, ByVal port As String, ByVal ispwd As String, ByVal user As String, ByVal pass As String, ByVal bindip As String, ByVal bak As String, ByVal security As String, ByVal mainwin As MainWin, ByVal counter As Integer)
        _name = name
        _ip = ip
        _port = port
        _ispwd = ispwd
        _user = user
        _pass = pass
        _bindip = bindip
        _security = security
        _mainwin = mainwin
        _counter = counter
        allsocket(name) = Me
        Dim reader As New Thread(AddressOf receive)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Public Function getconfigname() As String
        Return _name
    End Function

    ''' <summary>
    ''' Ends the connection: signs off first unless the host ended it (byhost), tells the waiting
    ''' tasks, then saves the screen and turns the connect buttons back (MainWin.SKCLOSE).
    ''' </summary>
    Public Sub client_close(ByVal byhost As Boolean)
        SyncLock _sendlock
            If _closed Then Exit Sub
            _closed = True
            If Not byhost And _etermconn Then write(frame(AscW("q"c), New Byte() {}), Nothing, "")
            _etermconn = False
            For Each w As Object() In _waiting
                If TypeOf w(1) Is CmdTask Then CType(w(1), CmdTask).tempstr = "invalid:" & _cmdcount
            Next
            _waiting.Clear()
        End SyncLock
        Try
            _client.Shutdown(Sockets.SocketShutdown.Both)
        Catch ex As Exception
        End Try
        If _client IsNot Nothing Then _client.Close()
        SyncLock allsocket
            If allsocket(_name) Is Me Then allsocket.Remove(_name)
        End SyncLock
        tell(New MainWin.showprocessCallBack(AddressOf _mainwin.showprocess), -1, _mainwin.ProgressBar2)
        tell(New MainWin.BKCallBack(AddressOf _mainwin.BK), Color.Gray, _mainwin.RichtextboxEx1)
        tell(New MainWin.SKCLOSECallBack(AddressOf _mainwin.SKCLOSE), _mainwin.RichtextboxEx1, _mainwin.ToolStripSplitButton1, _mainwin.ToolStripButton1)
    End Sub

    ''' <summary>Runs a MainWin callback on its UI thread, without waiting; not when the window is gone.</summary>
    Private Sub tell(ByVal callback As [Delegate], ByVal ParamArray args() As Object)
        Try
            _mainwin.BeginInvoke(callback, args)
        Catch ex As InvalidOperationException
        End Try
    End Sub

    ''' <summary>Sends a command; target 0: its reply to the screen, 6: to the web page, else to that object.</summary>
    Public Sub sendcmd(ByVal cmd As String, ByVal target As Object)
        send(AscW("c"c), cmd, target)
    End Sub

    ''' <summary>Kind 2: cmd is a receipt statement, its reply goes to receiver.</summary>
    Public Sub sendcmd(ByVal cmd As String, ByVal kind As Integer, ByVal receiver As Object)
        send(If(kind = 2, AscW("s"c), AscW("c"c)), cmd, receiver)
    End Sub

    ''' <summary>Sends a prepared frame; the reply goes to receiver as for sendcmd.</summary>
    Public Sub Sendcmdbyte(ByVal data As Byte(), ByVal kind As Object, ByVal receiver As Object, Optional ByVal n As Integer = 0)
        If Not _etermconn Then Exit Sub
        If TypeOf receiver Is WebInfo Then
            CType(receiver, WebInfo).apidataresult = New Byte() {}
            CType(receiver, WebInfo).endreceive = "False"
        End If
        write(data, receiver, "")
    End Sub

    Private Sub send(ByVal type As Integer, ByVal text As String, ByVal target As Object)
        If Not _etermconn Then
            If TypeOf target Is CmdTask Then CType(target, CmdTask).tempstr = "invalid:" & _cmdcount
            Exit Sub
        End If
        _cmdcount += 1
        write(frame(type, Encoding.Default.GetBytes(text)), target, text)
    End Sub

    Private Function frame(ByVal type As Integer, ByVal data As Byte()) As Byte()
        Dim f(11 + data.Length) As Byte
        f(0) = 1
        f(7) = 1
        f(8) = CByte("&H" & _pid)
        f(9) = CByte("&H" & _rid)
        f(10) = CByte(type)
        data.CopyTo(f, 11)
        f(f.Length - 1) = 3
        Return f
    End Function

    ''' <summary>Writes the frame's length into it and sends it; its reply will go to target.</summary>
    Private Sub write(ByVal data As Byte(), ByVal target As Object, ByVal cmd As String)
        Try
            SyncLock _sendlock
                data(2) = CByte(data.Length \ 256)
                data(3) = CByte(data.Length Mod 256)
                If target IsNot Nothing Then _waiting.Enqueue(New Object() {cmd, target})
                If _ssl IsNot Nothing Then
                    SyncLock _ssllock
                        _ssl.Write(data, 0, data.Length)
                    End SyncLock
                Else
                    _stream.Write(data, 0, data.Length)
                End If
            End SyncLock
        Catch ex As Exception When TypeOf ex Is IO.IOException Or TypeOf ex Is ObjectDisposedException
            client_close(True)
        End Try
    End Sub

    ' ---- the reading thread: connect, sign in, then hand on each frame until the connection ends ----

    Private Sub receive()
        Try
            _client = New System.Net.Sockets.Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream, Sockets.ProtocolType.Tcp)
            If _ispwd = "0" And _bindip <> "" Then _client.Bind(New IPEndPoint(IPAddress.Parse(_bindip), 0))
            _client.Connect(_ip, CInt(_port))
            tell(New MainWin.showprocessCallBack(AddressOf _mainwin.showprocess), 50, _mainwin.ProgressBar2)
            If _security = "1" Then
                _ssl = New opensslStream(_client)
                If _ssl.Authenticate("SSL") <> 1 Then Throw New IO.IOException("SSL_connect")
            Else
                _stream = New System.Net.Sockets.NetworkStream(_client)
            End If
            write(frame(AscW("l"c), Encoding.Default.GetBytes(_user & vbCr & If(_ispwd = "0", "", _pass) & vbCr & _counter)), Nothing, "")
            Do
                Dim f As Byte() = readframe()
                If f Is Nothing Then Exit Do
                Try
                    handle(f)
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                End Try
            Loop
        Catch ex As Exception
            If Not _closed Then tell(New MainWin.showmsgboxCallBack(AddressOf _mainwin.showmsgbox), ex.Message)
        End Try
        client_close(True)
    End Sub

    Private Function readframe() As Byte()
        Do
            If _received.Count >= 4 AndAlso _received.Count >= _received(2) * 256 + _received(3) Then
                Dim f As Byte() = _received.GetRange(0, _received(2) * 256 + _received(3)).ToArray()
                _received.RemoveRange(0, f.Length)
                Return f
            End If
            Dim chunk As Byte()
            If _ssl IsNot Nothing Then
                ' OpenSSL's connection is not to be read and written at once: wait for data first.
                _client.Poll(-1, Sockets.SelectMode.SelectRead)
                SyncLock _ssllock
                    chunk = sslread.readdata(_ssl)
                End SyncLock
            Else
                Dim buf(65535) As Byte
                ReDim Preserve buf(_stream.Read(buf, 0, buf.Length) - 1)
                chunk = buf
            End If
            If chunk.Length = 0 Then Return Nothing
            _received.AddRange(chunk)
        Loop
    End Function

    Private Sub handle(ByVal f As Byte())
        Dim type As Char = ChrW(f(10))
        Dim text As String = Encoding.Default.GetString(f, 11, f.Length - 12)
        If f(4) = &H29 Then
            Dim w As Object()
            SyncLock _sendlock
                w = If(_waiting.Count > 0, _waiting.Peek(), Nothing)
                If type = "r"c And w IsNot Nothing Then _waiting.Dequeue()
            End SyncLock
            If w IsNot Nothing AndAlso TypeOf w(1) Is WebInfo Then
                Dim web As WebInfo = CType(w(1), WebInfo)
                web.apidataresult = web.apidataresult.Concat(f.Skip(11).Take(f.Length - 12)).ToArray()
                If type = "r"c Then web.endreceive = "True"
            End If
        ElseIf type = "o"c Then
            _pid = Hex(f(8))
            _rid = Hex(f(9))
            _etermconn = True
            tell(New MainWin.showprocessCallBack(AddressOf _mainwin.showprocess), 100, _mainwin.ProgressBar2)
            tell(New MainWin.BKCallBack(AddressOf _mainwin.BK), Color.FromArgb(Val(_backcolor)), _mainwin.RichtextboxEx1)
            deliver("", 0, text)
        ElseIf type = "e"c Then
            tell(New MainWin.showmsgboxCallBack(AddressOf _mainwin.showmsgbox), text)
            client_close(True)
        Else
            Dim w As Object() = Nothing
            SyncLock _sendlock
                If _waiting.Count > 0 Then w = _waiting.Dequeue()
            End SyncLock
            If w Is Nothing Then
                deliver("", 0, text)
            Else
                deliver(CStr(w(0)), w(1), text)
            End If
        End If
    End Sub

    ''' <summary>Hands a reply to where its command asked.</summary>
    Private Sub deliver(ByVal cmd As String, ByVal target As Object, ByVal text As String)
        If TypeOf target Is Receiptdata Then
            CType(target, Receiptdata).receiptmessage = text
        ElseIf TypeOf target Is Anapnr Then
            CType(target, Anapnr).checkpnrinfo(text)
        ElseIf TypeOf target Is Catchcabin Then
            CType(target, Catchcabin).ccresult = text
        ElseIf TypeOf target Is DetrPrint Then
            ' The ticket display without the prompt byte, which its parsing would keep in the ticket number.
            CType(target, DetrPrint).detrresult(Replace(text, ChrW(16), ""))
        ElseIf TypeOf target Is CmdTask Then
            ' The task's grid gets a row: the command and the reply's lines (13 columns at most),
            ' without the "," and "^" that rsaddline splits on.
            Dim task As CmdTask = CType(target, CmdTask)
            Dim row As New List(Of String) From {cmd}
            For Each line As String In Split(Replace(text, ChrW(16), ""), vbCr)
                If Trim(line) <> "" And row.Count < 13 Then row.Add(Replace(Replace(line, ",", " "), "^", " "))
            Next
            tell(New MainWin.rsaddlineCallBack(AddressOf _mainwin.rsaddline), Join(row.ToArray(), ",") & "^" & task.tempi)
            task.tempstr = "ok:" & _cmdcount
        ElseIf CInt(target) = 6 Then
            tell(New MainWin.webdataCallBack(AddressOf _mainwin.webdata), text)
        Else
            tell(New MethodInvoker(
                Sub()
                    Module1.nowcmd = cmd
                    _mainwin.Appendtxt(vbLf & Replace(Replace(text, vbCr, vbCrLf), ChrW(16), TrgCode), _mainwin.RichtextboxEx1)
                    _mainwin.changeselstart(_mainwin.RichtextboxEx1)
                End Sub))
        End If
    End Sub
End Class
