Imports RalleRex

''' <summary>The connection (Socket) against the stand-in host stubs/EtermHost.</summary>
Public Class SocketTests
    Implements IDisposable

    ' Closing saves the screen beside the exe, so the exe's folder must not be another test's.
    Private ReadOnly dir As String = AppFolder.Make()
    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test gets its own ports, EtermHost
    ''' process and window.
    ''' </summary>
    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _tlsport As Integer = FreePort()
    ''' <summary>
    ''' The host gets both the plain and the TLS port, and Connect picks between them by the
    ''' security flag.
    ''' </summary>
    Private ReadOnly _host As Process = Stubs.Start("EtermHost", _port & " " & _tlsport, _port)
    Private ReadOnly _mw As New MainWin

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The socket is closed first and the folder deleted last, after the close has written into
        ' it.
        If _socket IsNot Nothing Then _socket.client_close(False)
        _host.Kill()
        _mw.Dispose()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Holds the last connection made, so Dispose can close it.
    ''' </summary>
    Private _socket As Socket

    Private Function Connect(ByVal pass As String, Optional ByVal security As String = "0") As Socket
        ' The window's handle lets the socket's callbacks run (on Application.DoEvents). The refusal
        ' test goes without: its message box would wait for a click.
        If pass <> "WRONG" Then
            Dim h As IntPtr = _mw.Handle
        End If
        ' Every connection is named P1, the key under which Socket.allsocket registers it.
        _socket = New Socket("P1", "127.0.0.1", CStr(If(security = "1", _tlsport, _port)), "1", "agent01", pass, "", "", security, _mw, 0)
        Return _socket
    End Function

    <Fact>
    Public Sub SignsInAndShowsAReplyFormatted()
        Dim s As Socket = Connect("PASS01")
        ' Sign-in finishes asynchronously, so each test waits for _etermconn before sending.
        Assert.True(Until(Function() s._etermconn))
        Assert.Same(s, Socket.allsocket("P1"))
        s.sendcmd("AV PEKSHA/16JUN", 0)
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("MU5102")))
        Assert.EndsWith(TrgCode, _mw.RichtextboxEx1.Text.TrimEnd())
        ' update_av_info colours the open classes: MU5102's "YA" cell.
        _mw.RichtextboxEx1.Select(_mw.RichtextboxEx1.Text.IndexOf("YA", _mw.RichtextboxEx1.Text.IndexOf("MU5102")), 2)
        Assert.Equal(Color.FromArgb(Val(_cabinAcolor)).ToArgb(), _mw.RichtextboxEx1.SelectionColor.ToArgb())
        ' sendcmd records the last command sent in Module1.nowcmd.
        Assert.Equal("AV PEKSHA/16JUN", Module1.nowcmd)
    End Sub

    <Fact>
    Public Sub PromptsStandOnLinesOfTheirOwn()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        s.sendcmd("RT HX1234", 0)
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("QTB")))
        ' The booking's last line, the QTE/QTB links and the prompt; then 清屏's new prompt.
        Assert.Matches("T3T2\n +\[QTE[^\n]*\n" & Text.RegularExpressions.Regex.Escape(TrgCode) & "$", _mw.RichtextboxEx1.Text)
        ' crlfun adds a fresh prompt on a new line below the last one, so the text ends with two
        ' prompts.
        _mw.crlfun()
        Assert.EndsWith(TrgCode & vbLf & TrgCode, _mw.RichtextboxEx1.Text)
    End Sub

    <Fact>
    Public Sub RefusesAWrongPassword()
        Dim s As Socket = Connect("WRONG")
        ' The refusal removes the connection from Socket.allsocket, and it never reports
        ' connected.
        Assert.True(Until(Function() Not Socket.allsocket.ContainsKey("P1")))
        Assert.False(s._etermconn)
    End Sub

    <Fact>
    Public Sub SignsInByAddressFromTheBoundAddress()
        Dim h As IntPtr = _mw.Handle
        _socket = New Socket("P1", "127.0.0.1", CStr(_port), "0", "", "", "127.0.0.2", "", "0", _mw, 0)
        Assert.True(Until(Function() _socket._etermconn))
    End Sub

    <Fact>
    Public Sub RefundKeySendsItsFrameAndShowsTheForm()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        _mw.startsocket = s
        ' refund("i") sends the refund frame, and the host answers with the refund form.
        _mw.refund("i")
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("REFUND   INFORMATION   FORM")))
    End Sub

    <Fact>
    Public Sub SignsInOverTls()
        Dim s As Socket = Connect("PASS01", "1")
        Assert.True(Until(Function() s._etermconn))
    End Sub

    <Fact>
    Public Sub TlsWriteSendsOnlyThePartOfTheBufferAsked()
        Dim client As New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
        client.ReceiveTimeout = 10000
        client.Connect("127.0.0.1", _tlsport)
        Try
            ' Authenticate returns 1 once the TLS handshake completes.
            Dim ssl As New opensslStream(client)
            Assert.Equal(1, ssl.Authenticate("SSL"))
            ' A sign-in frame after four other bytes of the buffer.
            Dim data As Byte() = Text.Encoding.Default.GetBytes("agent01" & vbCr & "PASS01" & vbCr & "0")
            ' Worked example: the data agent01, CR, PASS01, CR, 0 is 16 bytes, so buf has upper
            ' bound 31 and holds 32 bytes. The frame from index 4 is 28 bytes, the value put in
            ' buf(7).
            Dim buf(15 + data.Length) As Byte
            buf(4) = 1 : buf(7) = 12 + data.Length : buf(11) = 1 : buf(14) = AscW("l"c) : buf(buf.Length - 1) = 3
            data.CopyTo(buf, 15)
            ' Only the 28 bytes from offset 4 are written, and the reply's byte 10 must then be
            ' "o".
            ssl.Write(buf, 4, buf.Length - 4)
            Dim reply As Byte() = sslread.readdata(ssl)
            Assert.True(reply.Length > 10)
            Assert.Equal(AscW("o"c), CInt(reply(10)))
        Finally
            client.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SendingBeforeTheConnectDoesNothing()
        ' With no connection, the double-click, the send button and transmit must all return
        ' without throwing.
        Dim h As IntPtr = _mw.Handle
        _mw.RichtextboxEx1.Text = TrgCode & "AV PEKSHA"
        _mw.RichtextboxEx1.Select(_mw.RichtextboxEx1.TextLength, 0)
        ' A double-click on the screen, 提交 and the send key.
        GetType(MainWin).GetMethod("RichtextboxEx1_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(_mw, {_mw.RichtextboxEx1, EventArgs.Empty})
        _mw.ToolStripButton3.PerformClick()
        _mw.transmit()
    End Sub

    <Fact>
    Public Sub SendingWithTheCaretAtTheStartSendsTheEmptyTextBeforeIt()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        _mw.startsocket = s
        ' With the caret at 0, ToolStripButton3 and transmit each send the empty text before it.
        ' The two replies each carry FORMAT, so splitting gives three parts.
        _mw.RichtextboxEx1.Select(0, 0)
        _mw.ToolStripButton3.PerformClick()
        _mw.RichtextboxEx1.Select(0, 0)
        _mw.transmit()
        Assert.True(Until(Function() Split(_mw.RichtextboxEx1.Text, "FORMAT").Length = 3))
    End Sub

    <Fact>
    Public Sub AFareItemCommandLinksItsOwnItem()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        ' The item number 2 appears as 02 in the link's FSG item.
        s.sendcmd("XS FSQ 2", 0)
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("FORMAT")))
        Assert.Contains("[XS:FSG02//16]", _mw.RichtextboxEx1.Text)
    End Sub

    <Fact>
    Public Sub CloseSignsOffAndTurnsTheButtonsBack()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        _mw.ToolStripButton1.Enabled = True
        ' client_close clears _etermconn and the registry before returning. The button is turned
        ' off later, so only that step is waited for.
        s.client_close(False)
        Assert.False(s._etermconn)
        Assert.False(Socket.allsocket.ContainsKey("P1"))
        Assert.True(Until(Function() Not _mw.ToolStripButton1.Enabled))
    End Sub
End Class
