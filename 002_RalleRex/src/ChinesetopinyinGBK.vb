'GAP: skeleton, to be written
Public Class ChinesetopinyinGBK
    Public Function convert(ByVal str As String) As String
        Return str
    End Function
End Class
