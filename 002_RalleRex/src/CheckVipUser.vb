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
Partial Public Class CheckVipUser
    ''' <summary>
    ''' Asks the web service whether the user is a VIP and, if so, shows the VIP buttons on the
    ''' main window's thread. A failed call leaves the buttons hidden.
    ''' </summary>
    Private Sub getvip(ByVal state As Object)
        Try
            Dim etservice As New ETservice.itermAPIClient
            If etservice.Queryvip(CStr(state)) Then
                _mwin.Invoke(New MainWin.checkvipcallback(AddressOf _mwin.checkvip), _username)
            End If
            etservice.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
