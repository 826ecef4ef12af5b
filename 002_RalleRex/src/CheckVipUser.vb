Partial Public Class CheckVipUser
    Public _username As String
    Public _mwin As MainWin

    Public Sub New(username As String, mwin As MainWin)
        _username = username
        _mwin = mwin
        ' Fields are set first because getvip runs later on a pool thread.
        Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf getvip), _username)
    End Sub
End Class
'GAP: skeleton, to be written
Partial Public Class CheckVipUser
    Private Sub getvip(ByVal state As Object)
    End Sub
End Class
