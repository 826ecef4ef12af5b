Imports System.Threading
Public Class Anapnr
    Dim _cct As Object, _pnrno As String, _bindconfig As Socket, rtsub As rtpnra, iasync As IAsyncResult
    ''' <summary>
    ''' Seconds counted since construction, raised by one on each anaTimer Elapsed event and read by
    ''' checkpnrinfo.
    ''' </summary>
    Dim _timesum As Integer
    Public Delegate Sub rtpnra(ByVal pnrno As String)
    Public Delegate Sub checkpnrinfocallback(ByVal pnrcont As String)
    Dim WithEvents anaTimer As New System.Timers.Timer()
    Sub New(ByVal bindconfig As Socket, ByVal cct As Object, ByVal pnrno As String)
        _cct = cct
        _pnrno = pnrno
        _bindconfig = bindconfig
        '分析计时器
        anaTimer.Enabled = True     '使能计时器
        anaTimer.Interval = 1000    '每隔一秒钟相应一次，可以做其他事情，也可不做  
        _timesum = 0                '_timesum对象可以这最开始的时候设置成时间，也可以双 "+" 计数
        ' rtpnr takes no parameter, so VB's relaxed delegate conversion binds it to rtpnra and
        ' drops the pnrno argument; rtpnr reads _pnrno instead.
        rtsub = New rtpnra(AddressOf rtpnr)
        ' BeginInvoke runs the send on a thread-pool thread, so the constructor returns without
        ' waiting on the connection. Nothing waits for the call to end: the reply comes back
        ' through checkpnrinfo.
        iasync = rtsub.BeginInvoke(_pnrno, Nothing, Nothing)
    End Sub
    Public Sub rtpnr()
        Debug.WriteLine("_pnrno")
        _bindconfig.sendcmd("rt" + _pnrno, Me)
    End Sub
    Public Sub checkpnrinfo(ByVal pnrcont As String)
        Debug.WriteLine(pnrcont)
        ' Replies that contain neither marker are not forwarded.
        If InStr(pnrcont, ". *") > 0 Or (InStr(pnrcont, ".  ")) > 0 Then  'pnr信息已经拿回来了
            ' Strips the ESC+SI and ESC+SO control pairs and every "xx" so the form gets plain
            ' text.
            pnrcont = pnrcont.Replace(Chr(27) + Chr(15), "")
            pnrcont = pnrcont.Replace(Chr(27) + Chr(14), "")
            pnrcont = pnrcont.Replace("xx", "")
            returnmain(pnrcont) '信息写到主窗口,并写到数据库
        End If
        If _timesum > 10 Then
        End If
    End Sub
    Public Sub returnmain(ByVal pnrcont As String)
        ' The check compares exact runtime types, so any other object, including a subclass of
        ' either form, receives nothing. Invoke marshals updatedata onto the thread that owns that
        ' form.
        If _cct.GetType Is GetType(Cctool) Then
            _cct.Invoke(New Cctool.updatedatacallback(AddressOf _cct.updatedata), pnrcont)
        End If
        If _cct.GetType Is GetType(PNRSMS) Then
            _cct.Invoke(New PNRSMS.updatedatacallback(AddressOf _cct.updatedata), pnrcont)
        End If
    End Sub
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, not on the form's thread.
    ''' </summary>
    Private Sub anaTimer_tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles anaTimer.Elapsed
        '...执行已按分配的周期发生的工作...'
        _timesum = _timesum + 1
    End Sub
End Class
