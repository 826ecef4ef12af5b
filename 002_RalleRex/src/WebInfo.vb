Imports System.IO.Compression
''' <summary>
''' Builds a prepared frame for one request kind and sends it over the socket registered under
''' configname. It also gunzips a byte buffer into a file.
''' </summary>
Public Class WebInfo
    Dim timesum As Integer = 0
    Private dosends As Integer = 0  '0=登入;1=心跳;2=LCC;3=更新
    Dim configname As String
    Dim _mainwin As MainWin
    Dim _wb As ExtendedWebBrowser
    Private _endreceive As Boolean = True
    Private _apidataresult() As Byte
    Dim _isDoLCC As Boolean = False
    Private jsession As String
    Private WithEvents webinfoTimer As New Timers.Timer
    Public Property apidataresult() As Byte()
        Get
            Return _apidataresult
        End Get
        Set(ByVal value() As Byte)
            _apidataresult = value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean flag is exposed as text. The setter uses CBool, so only "True", "False" or
    ''' numeric text is accepted; any other string throws InvalidCastException.
    ''' </summary>
    Public Property endreceive() As String
        Get
            Return CStr(_endreceive)
        End Get
        Set(ByVal value As String)
            _endreceive = CBool(value)
        End Set
    End Property

    Public Function DoYunJia(ByVal config As String, ByVal mw As MainWin, ByVal wb As ExtendedWebBrowser) As String
        Try
            configname = config
            _mainwin = mw
            _wb = wb
            ' Elapsed fires every 1000 ms on a pool thread, so timesum counts seconds from this
            ' call on, until the page has been waited for.
            webinfoTimer.Interval = 1000
            webinfoTimer.Enabled = True
            ' The flag is cleared before sending so that sendwebbyte picks the non-LCC frames.
            _isDoLCC = False
            sendwebbyte(0)
            receivepage("yunjia.html")
        Catch ex As Exception
        End Try
        webinfoTimer.Enabled = False
    End Function
    ''' <summary>
    ''' Unlike DoYunJia, this does not start the timer. The flag must be set before sendwebbyte(1),
    ''' because it decides which kind-1 frame is built.
    ''' </summary>
    Public Sub DoLCC(ByVal config As String, ByVal mw As MainWin, ByVal wb As ExtendedWebBrowser)
        configname = config
        _mainwin = mw
        _wb = wb
        _isDoLCC = True
        sendwebbyte(1)
        receivepage("lcc.html")
    End Sub

    ''' <summary>
    ''' Waits until the connection has handed over the whole answer to the frame just sent (Socket
    ''' appends each tunnel frame to apidataresult and sets endreceive at the last one; timesum
    ''' counts only once DoYunJia has started the timer), then writes the answer's page beside the
    ''' exe, gunzipped when its head says so, and shows that file in the browser.
    ''' </summary>
    Private Sub receivepage(ByVal filename As String)
        Do While Not _endreceive And timesum < 30
            Threading.Thread.Sleep(50)
        Loop
        If Not _endreceive Or _apidataresult Is Nothing Then Exit Sub
        Dim head As String = Text.Encoding.ASCII.GetString(_apidataresult)
        Dim bodystart As Integer = InStr(head, vbCrLf & vbCrLf) + 3
        If bodystart = 3 Then Exit Sub
        Dim body() As Byte = _apidataresult.Skip(bodystart).ToArray()
        If InStr(Left(head, bodystart), "Content-Encoding: gzip", CompareMethod.Text) > 0 Then
            DecompressFileFrombyte(body, exepath & filename)
        Else
            IO.File.WriteAllBytes(exepath & filename, body)
        End If
        _wb.BeginInvoke(New MainWin.showwebwinCallBack(AddressOf _mainwin.showwebwin), _wb, exepath & filename)
    End Sub

    ''' <summary>
    ''' ds together with _isDoLCC selects the frame. For kind 2 or any unlisted value kk stays
    ''' empty. The hex conversion below then fails, and the Catch ends the call without sending
    ''' anything.
    ''' </summary>
    Public Sub sendwebbyte(ByVal ds As Integer)
        Try
            ' This is stored before branching, so it holds the last requested kind even when the
            ' send fails.
            dosends = ds
            Dim kk As String = ""
            If dosends = 0 Then
                kk &= "01:00:03:53:29:00:00:01:aa:2a:00:02:00:00:00:00:00:00:01:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:47:45:54:20:2f:65:54:65:72:6d:53:65:72:76:69:63:65:73:2f:64:79:6e:61:6d:69:63:2f:69:6e:64:65:78:20:48:54:54:50:2f:31:2e:31:0d:0a:41:63:63:65:70:74:3a:20:69:6d:61:67:65:2f:6a:70:65:67:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:6d:73:2d:61:70:70:6c:69:63:61:74:69:6f:6e:2c:20:69:6d:61:67:65:2f:67:69:66:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:61:6d:6c:2b:78:6d:6c:2c:20:69:6d:61:67:65:2f:70:6a:70:65:67:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:6d:73:2d:78:62:61:70:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:73:68:6f:63:6b:77:61:76:65:2d:66:6c:61:73:68:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:76:6e:64:2e:6d:73:2d:65:78:63:65:6c:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:76:6e:64:2e:6d:73:2d:70:6f:77:65:72:70:6f:69:6e:74:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:6d:73:77:6f:72:64:2c:20:2a:2f:2a:0d:0a:41:63:63:65:70:74:2d:4c:61:6e:67:75:61:67:65:3a:20:7a:68:2d:43:4e:0d:0a:41:63:63:65:70:74:2d:45:6e:63:6f:64:69:6e:67:3a:20:67:7a:69:70:2c:20:64:65:66:6c:61:74:65:0d:0a:55:73:65:72:2d:41:67:65:6e:74:3a:20:4d:6f:7a:69:6c:6c:61:2f:34:2e:30:20:28:63:6f:6d:70:61:74:69:62:6c:65:3b:20:4d:53:49:45:20:37:2e:30:3b:20:57:69:6e:64:6f:77:73:20:4e:54:20:36:2e:31:3b:20:54:72:69:64:65:6e:74:2f:36:2e:30:3b:20:53:4c:43:43:32:3b:20:2e:4e:45:54:20:43:4c:52:20:32:2e:30:2e:35:30:37:32:37:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:35:2e:33:30:37:32:39:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:30:2e:33:30:37:32:39:3b:20:2e:4e:45:54:34:2e:30:43:3b:20:49:6e:66:6f:50:61:74:68:2e:31:3b:20:2e:4e:45:54:20:43:4c:52:20:31:2e:31:2e:34:33:32:32:3b:20:54:61:62:6c:65:74:20:50:43:20:32:2e:30:3b:20:42:52:49:2f:32:3b:20:4d:41:4c:43:29:0d:0a:48:6f:73:74:3a:20:31:32:37:2e:30:2e:30:2e:31:3a:34:30:30:30:0d:0a:43:6f:6e:6e:65:63:74:69:6f:6e:3a:20:4b:65:65:70:2d:41:6c:69:76:65:0d:0a:43:6f:6f:6b:69:65:3a:20:42:49:47:69:70:53:65:72:76:65:72:70:6f:6f:6c:5f:54:55:4d:53:5f:31:30:2e:36:2e:31:35:31:2e:31:33:5f:38:33:35:30:3d:31:39:34:34:34:36:38:35:38:2e:34:30:34:38:30:2e:30:30:30:30:3b:20:4a:53:45:53:53:49:4f:4e:49:44:3d:30:30:30:30:78:7a:44:67:37:35:5f:51:51:74:32:56:6a:6c:36:4a:6d:38:71:62:73:76:46:3a:31:32:74:31:38:71:73:66:30:0d:0a:0d:0a:03"
            ElseIf dosends = 1 And _isDoLCC = False Then
                ' Kinds 1 and 3 block the calling thread for 100 ms before building the frame;
                ' kind 0 is sent at once.
                Threading.Thread.Sleep(100)
                kk &= "01:00:03:67:29:00:00:01:aa:2a:00:02:00:00:00:00:00:00:01:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:47:45:54:20:2f:65:54:65:72:6d:53:65:72:76:69:63:65:73:2f:64:79:6e:61:6d:69:63:2f:69:6e:64:65:78:3f:55:73:65:72:4e:61:6d:65:3d:5b:55:53:45:52:4e:41:4d:45:5d:20:48:54:54:50:2f:31:2e:31:0d:0a:41:63:63:65:70:74:3a:20:69:6d:61:67:65:2f:6a:70:65:67:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:6d:73:2d:61:70:70:6c:69:63:61:74:69:6f:6e:2c:20:69:6d:61:67:65:2f:67:69:66:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:61:6d:6c:2b:78:6d:6c:2c:20:69:6d:61:67:65:2f:70:6a:70:65:67:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:6d:73:2d:78:62:61:70:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:78:2d:73:68:6f:63:6b:77:61:76:65:2d:66:6c:61:73:68:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:76:6e:64:2e:6d:73:2d:65:78:63:65:6c:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:76:6e:64:2e:6d:73:2d:70:6f:77:65:72:70:6f:69:6e:74:2c:20:61:70:70:6c:69:63:61:74:69:6f:6e:2f:6d:73:77:6f:72:64:2c:20:2a:2f:2a:0d:0a:41:63:63:65:70:74:2d:4c:61:6e:67:75:61:67:65:3a:20:7a:68:2d:43:4e:0d:0a:41:63:63:65:70:74:2d:45:6e:63:6f:64:69:6e:67:3a:20:67:7a:69:70:2c:20:64:65:66:6c:61:74:65:0d:0a:55:73:65:72:2d:41:67:65:6e:74:3a:20:4d:6f:7a:69:6c:6c:61:2f:34:2e:30:20:28:63:6f:6d:70:61:74:69:62:6c:65:3b:20:4d:53:49:45:20:37:2e:30:3b:20:57:69:6e:64:6f:77:73:20:4e:54:20:36:2e:31:3b:20:54:72:69:64:65:6e:74:2f:36:2e:30:3b:20:53:4c:43:43:32:3b:20:2e:4e:45:54:20:43:4c:52:20:32:2e:30:2e:35:30:37:32:37:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:35:2e:33:30:37:32:39:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:30:2e:33:30:37:32:39:3b:20:2e:4e:45:54:34:2e:30:43:3b:20:49:6e:66:6f:50:61:74:68:2e:31:3b:20:2e:4e:45:54:20:43:4c:52:20:31:2e:31:2e:34:33:32:32:3b:20:54:61:62:6c:65:74:20:50:43:20:32:2e:30:3b:20:42:52:49:2f:32:3b:20:4d:41:4c:43:29:0d:0a:48:6f:73:74:3a:20:31:32:37:2e:30:2e:30:2e:31:3a:34:30:30:30:0d:0a:43:6f:6e:6e:65:63:74:69:6f:6e:3a:20:4b:65:65:70:2d:41:6c:69:76:65:0d:0a:43:6f:6f:6b:69:65:3a:20:42:49:47:69:70:53:65:72:76:65:72:70:6f:6f:6c:5f:54:55:4d:53:5f:31:30:2e:36:2e:31:35:31:2e:31:33:5f:38:33:35:30:3d:31:39:34:34:34:36:38:35:38:2e:34:30:34:38:30:2e:30:30:30:30:3b:20:4a:53:45:53:53:49:4f:4e:49:44:3d:30:30:30:30:78:7a:44:67:37:35:5f:51:51:74:32:56:6a:6c:36:4a:6d:38:71:62:73:76:46:3a:31:32:74:31:38:71:73:66:30:0d:0a:0d:0a:03"
            ElseIf dosends = 1 And _isDoLCC = True Then
                Threading.Thread.Sleep(100)
                kk &= "01:00:02:27:29:00:00:01:aa:2a:00:02:00:00:00:00:00:00:01:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:47:45:54:20:2f:65:54:65:72:6d:53:65:72:76:69:63:65:73:2f:64:79:6e:61:6d:69:63:2f:69:6e:64:65:78:3f:55:73:65:72:4e:61:6d:65:3d:5b:55:53:45:52:4e:41:4d:45:5d:26:62:6f:3d:6c:63:63:20:48:54:54:50:2f:31:2e:31:0d:0a:41:63:63:65:70:74:3a:20:2a:2f:2a:0d:0a:41:63:63:65:70:74:2d:4c:61:6e:67:75:61:67:65:3a:20:7a:68:2d:43:4e:0d:0a:41:63:63:65:70:74:2d:45:6e:63:6f:64:69:6e:67:3a:20:67:7a:69:70:2c:20:64:65:66:6c:61:74:65:0d:0a:55:73:65:72:2d:41:67:65:6e:74:3a:20:4d:6f:7a:69:6c:6c:61:2f:34:2e:30:20:28:63:6f:6d:70:61:74:69:62:6c:65:3b:20:4d:53:49:45:20:37:2e:30:3b:20:57:69:6e:64:6f:77:73:20:4e:54:20:36:2e:31:3b:20:54:72:69:64:65:6e:74:2f:37:2e:30:3b:20:53:4c:43:43:32:3b:20:2e:4e:45:54:20:43:4c:52:20:32:2e:30:2e:35:30:37:32:37:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:35:2e:33:30:37:32:39:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:30:2e:33:30:37:32:39:3b:20:2e:4e:45:54:34:2e:30:43:3b:20:49:6e:66:6f:50:61:74:68:2e:31:3b:20:2e:4e:45:54:20:43:4c:52:20:31:2e:31:2e:34:33:32:32:3b:20:54:61:62:6c:65:74:20:50:43:20:32:2e:30:3b:20:42:52:49:2f:32:3b:20:2e:4e:45:54:34:2e:30:45:3b:20:4d:41:4c:43:29:0d:0a:48:6f:73:74:3a:20:31:32:37:2e:30:2e:30:2e:31:3a:34:30:30:30:0d:0a:43:6f:6e:6e:65:63:74:69:6f:6e:3a:20:4b:65:65:70:2d:41:6c:69:76:65:0d:0a:0d:0a:03"
            ElseIf dosends = 3 And _isDoLCC = False Then
                Threading.Thread.Sleep(100)
                ' The session text is appended after the fixed part as one hex field per
                ' character. Each character code must fit in a byte, or CByte below overflows and
                ' the Catch drops the send.
                kk &= "01:00:03:0e:29:00:00:01:aa:2a:00:02:00:00:00:00:00:00:02:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:00:47:45:54:20:2f:65:54:65:72:6d:53:65:72:76:69:63:65:73:2f:64:79:6e:61:6d:69:63:2f:69:6d:61:67:65:73:2f:6c:69:6e:65:2e:67:69:66:20:48:54:54:50:2f:31:2e:31:0d:0a:41:63:63:65:70:74:3a:20:2a:2f:2a:0d:0a:52:65:66:65:72:65:72:3a:20:68:74:74:70:3a:2f:2f:31:32:37:2e:30:2e:30:2e:31:3a:34:30:30:30:2f:65:54:65:72:6d:53:65:72:76:69:63:65:73:2f:64:79:6e:61:6d:69:63:2f:69:6e:64:65:78:3f:55:73:65:72:4e:61:6d:65:3d:5b:55:53:45:52:4e:41:4d:45:5d:0d:0a:41:63:63:65:70:74:2d:4c:61:6e:67:75:61:67:65:3a:20:7a:68:2d:43:4e:0d:0a:41:63:63:65:70:74:2d:45:6e:63:6f:64:69:6e:67:3a:20:67:7a:69:70:2c:20:64:65:66:6c:61:74:65:0d:0a:55:73:65:72:2d:41:67:65:6e:74:3a:20:4d:6f:7a:69:6c:6c:61:2f:34:2e:30:20:28:63:6f:6d:70:61:74:69:62:6c:65:3b:20:4d:53:49:45:20:37:2e:30:3b:20:57:69:6e:64:6f:77:73:20:4e:54:20:36:2e:31:3b:20:54:72:69:64:65:6e:74:2f:36:2e:30:3b:20:53:4c:43:43:32:3b:20:2e:4e:45:54:20:43:4c:52:20:32:2e:30:2e:35:30:37:32:37:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:35:2e:33:30:37:32:39:3b:20:2e:4e:45:54:20:43:4c:52:20:33:2e:30:2e:33:30:37:32:39:3b:20:2e:4e:45:54:34:2e:30:43:3b:20:49:6e:66:6f:50:61:74:68:2e:31:3b:20:2e:4e:45:54:20:43:4c:52:20:31:2e:31:2e:34:33:32:32:3b:20:54:61:62:6c:65:74:20:50:43:20:32:2e:30:3b:20:42:52:49:2f:32:3b:20:2e:4e:45:54:34:2e:30:45:3b:20:4d:41:4c:43:29:0d:0a:48:6f:73:74:3a:20:31:32:37:2e:30:2e:30:2e:31:3a:34:30:30:30:0d:0a:49:66:2d:4d:6f:64:69:66:69:65:64:2d:53:69:6e:63:65:3a:20:53:75:6e:2c:20:30:37:20:4e:6f:76:20:32:30:31:30:20:32:33:3a:31:33:3a:34:30:20:47:4d:54:0d:0a:43:6f:6e:6e:65:63:74:69:6f:6e:3a:20:4b:65:65:70:2d:41:6c:69:76:65:0d:0a:43:6f:6f:6b:69:65:3a:20:42:49:47:69:70:53:65:72:76:65:72:70:6f:6f:6c:5f:54:55:4d:53:5f:31:30:2e:36:2e:31:35:31:2e:31:33:5f:38:33:35:30:3d:31:39:34:34:34:36:38:35:38:2e:34:30:34:38:30:2e:30:30:30:30:3b:20:4a:53:45:53:53:49:4f:4e:49:44:3d" & Hexstring(jsession) & ":0d:0a:0d:0a:03"

            ElseIf dosends = 3 And _isDoLCC = True Then
                ' Returns before the trailing Debug line, so this path logs nothing.
                Exit Sub
            End If
            ' Sockets are looked up by key rather than held directly. Only the first entry whose
            ' key equals configname receives the frame. If no key matches, nothing is sent and no
            ' error is raised.
            Dim _socketid As IDictionaryEnumerator = Socket.allsocket.GetEnumerator
            Dim _socket As DictionaryEntry
            ' Each colon-separated field becomes one byte, so the array length equals the field
            ' count. For example, "2a" becomes "&H2a", which is 42.
            Dim s() As String = Split(kk, ":")
            Dim oldbytes(UBound(s)) As Byte
            For i As Integer = 0 To UBound(s)
                oldbytes(i) = CByte("&" & "H" & s(i))
            Next
            Do While _socketid.MoveNext
                _socket = DirectCast(_socketid.Current, DictionaryEntry)
                If _socket.Key = configname Then
                    DirectCast(_socket.Value, Socket).Sendcmdbyte(oldbytes, 3, Me, 0)
                    Exit Do
                End If
            Loop
        Catch ex As Exception
        End Try
        ' A timestamp is written after every attempt, including failed ones.
        Debug.WriteLine(Now & "." & Date.Now.Millisecond)
    End Sub
    ''' <summary>
    ''' The whole input must be one gzip stream. The output is collected in memory and then written
    ''' in one go, and FileMode.Create overwrites an existing file. Only ApplicationException is
    ''' caught, so bad gzip data or file errors reach the caller after Finally closes the streams.
    ''' </summary>
    Public Sub DecompressFileFrombyte(ByVal bytes() As Byte, ByVal destinationFile As String)
        Dim compressedStream As IO.Stream = Nothing
        Dim fs As System.IO.FileStream = Nothing
        Dim decompressStream As GZipStream = Nothing
        Dim iSize As Integer
        Try
            compressedStream = New System.IO.MemoryStream(bytes)
            ' leaveOpen is True, so closing the gzip stream leaves the memory stream open. The
            ' Finally block closes it separately.
            decompressStream = New GZipStream(compressedStream, CompressionMode.Decompress, True)

            Dim output As New System.IO.MemoryStream()
            Dim chunk(4095) As Byte
            Do
                Dim numRead As Integer = decompressStream.Read(chunk, 0, chunk.Length)
                ' A zero-length read marks the end of the data.
                If numRead = 0 Then Exit Do
                output.Write(chunk, 0, numRead)
                ' GetBuffer returns the whole backing array, which can be longer than the data.
                ' iSize limits the write to real bytes: 5000 decompressed bytes in an 8192-byte
                ' buffer write exactly 5000. An empty payload gives a zero-length file.
                iSize = iSize + numRead
            Loop
            fs = New System.IO.FileStream(destinationFile, System.IO.FileMode.Create)
            fs.Write(output.GetBuffer(), 0, iSize)
            fs.Flush()
        Catch ex As ApplicationException
            System.Diagnostics.Debug.WriteLine(ex.Message)
        Finally
            If compressedStream IsNot Nothing Then compressedStream.Close()
            If decompressStream IsNot Nothing Then decompressStream.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Each character becomes ":" plus the hex of its code, with no zero padding. For example, "A1"
    ''' gives ":41:31" and a tab gives ":9", which the caller still parses as a byte. An empty
    ''' string gives "".
    ''' </summary>
    Private Function Hexstring(ByVal hds As String) As String
        Dim ki As String = ""
        For i As Integer = 0 To hds.Length - 1
            ki &= ":" & Hex(Asc(Mid(hds, i + 1, 1)))
        Next
        Return ki
    End Function
    Private Sub webinfotime_tick(sender As Object, e As EventArgs) Handles webinfoTimer.Elapsed
        timesum += 1
    End Sub

End Class
