'GAP: skeleton, to be written
Public Class GetEflyPolicy
    Public Function Getpolicy(ByVal passport As String, ByVal dep As String, ByVal arr As String, ByVal carrier As String, ByVal flightno As String, ByVal cabin As String, ByVal flightdate As String, ByVal returndate As String, ByVal price As String, ByVal user As String) As String
        Return ""
    End Function
End Class
