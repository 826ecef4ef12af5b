'GAP: skeleton, to be written
Public Class MouseWheelRedirector
    Public Shared Sub Attach(ByVal control As Control)
    End Sub

    Public Shared Sub Detach(ByVal control As Control)
    End Sub
End Class
