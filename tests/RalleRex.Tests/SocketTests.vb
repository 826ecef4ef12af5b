Imports RalleRex

''' <summary>The connection (Socket) against the stand-in host stubs/EtermHost.</summary>
Public Class SocketTests
    Implements IDisposable

    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _tlsport As Integer = FreePort()
    Private ReadOnly _host As Process = Stubs.Start("EtermHost", _port & " " & _tlsport, _port)
    Private ReadOnly _mw As New MainWin

    Public Sub Dispose() Implements IDisposable.Dispose
        If _socket IsNot Nothing Then _socket.client_close(False)
        _host.Kill()
        _mw.Dispose()
    End Sub

    Private _socket As Socket

    Private Function Connect(ByVal pass As String, Optional ByVal security As String = "0") As Socket
        ' The window's handle lets the socket's callbacks run (on Application.DoEvents). The refusal
        ' test goes without: its message box would wait for a click.
        If pass <> "WRONG" Then
            Dim h As IntPtr = _mw.Handle
        End If
        _socket = New Socket("P1", "127.0.0.1", CStr(If(security = "1", _tlsport, _port)), "1", "agent01", pass, "", "", security, _mw, 0)
        Return _socket
    End Function

    <Fact>
    Public Sub SignsInAndShowsAReplyFormatted()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        Assert.Same(s, Socket.allsocket("P1"))
        s.sendcmd("AV PEKSHA/16JUN", 0)
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("MU5102")))
        Assert.EndsWith(TrgCode, _mw.RichtextboxEx1.Text.TrimEnd())
        ' update_av_info colours the open classes: MU5102's "YA" cell.
        _mw.RichtextboxEx1.Select(_mw.RichtextboxEx1.Text.IndexOf("YA", _mw.RichtextboxEx1.Text.IndexOf("MU5102")), 2)
        Assert.Equal(Color.FromArgb(Val(_cabinAcolor)).ToArgb(), _mw.RichtextboxEx1.SelectionColor.ToArgb())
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
        _mw.crlfun()
        Assert.EndsWith(TrgCode & vbLf & TrgCode, _mw.RichtextboxEx1.Text)
    End Sub

    <Fact>
    Public Sub RefusesAWrongPassword()
        Dim s As Socket = Connect("WRONG")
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
        _mw.refund("i")
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("REFUND   INFORMATION   FORM")))
    End Sub

    <Fact>
    Public Sub SignsInOverTls()
        Dim s As Socket = Connect("PASS01", "1")
        Assert.True(Until(Function() s._etermconn))
    End Sub

    <Fact>
    Public Sub CloseSignsOffAndTurnsTheButtonsBack()
        Dim s As Socket = Connect("PASS01")
        Assert.True(Until(Function() s._etermconn))
        _mw.ToolStripButton1.Enabled = True
        s.client_close(False)
        Assert.False(s._etermconn)
        Assert.False(Socket.allsocket.ContainsKey("P1"))
        Assert.True(Until(Function() Not _mw.ToolStripButton1.Enabled))
    End Sub
End Class
