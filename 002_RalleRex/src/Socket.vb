'GAP: skeleton, to be written (connection issue)
Public Class Socket
    Public Shared allsocket As New Hashtable
    Public _etermconn As Boolean
    Public _pid As String
    Public _rid As String
    Public _getlefttime As Integer

    Public Sub New(ByVal name As String, ByVal ip As String, ByVal port As String, ByVal ispwd As String, ByVal user As String, ByVal pass As String, ByVal bindip As String, ByVal bak As String, ByVal security As String, ByVal mainwin As MainWin, ByVal counter As Integer)
    End Sub

    Public Function getconfigname() As String
        Return ""
    End Function

    Public Sub client_close(ByVal notify As Boolean)
    End Sub

    Public Sub sendcmd(ByVal cmd As String, ByVal target As Object)
    End Sub

    Public Sub sendcmd(ByVal cmd As String, ByVal kind As Integer, ByVal receiver As Object)
    End Sub

    Public Sub Sendcmdbyte(ByVal data As Byte(), ByVal kind As Object, ByVal receiver As Object, Optional ByVal n As Integer = 0)
    End Sub
End Class
